' Servicios parciales de construccion 1.0 (servicioparcialconstruccion.xsd), namespace http://www.sat.gob.mx/servicioparcialconstruccion

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/servicioparcialconstruccion"), XmlRoot([Namespace]:="http://www.sat.gob.mx/servicioparcialconstruccion", IsNullable:=False)>
Public Class parcialesconstruccion
    ''' <summary>
    ''' Has no XmlAttribute, so it is written as a child element in the same namespace. The test
    ''' expects the original chain to list Version and NumPerLicoAut before the Inmueble values.
    ''' </summary>
    Public Property Inmueble As parcialesconstruccionInmueble
    <XmlAttribute()> Public Property Version As String
    <XmlAttribute()> Public Property NumPerLicoAut As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/servicioparcialconstruccion")>
Public Class parcialesconstruccionInmueble
    ''' <summary>
    ''' Properties left Nothing are not written by XmlSerializer. The test sets only five of these,
    ''' so the other address parts are absent from the element.
    ''' </summary>
    <XmlAttribute()> Public Property Calle As String
    <XmlAttribute()> Public Property NoExterior As String
    <XmlAttribute()> Public Property NoInterior As String
    <XmlAttribute()> Public Property Colonia As String
    <XmlAttribute()> Public Property Localidad As String
    <XmlAttribute()> Public Property Referencia As String
    <XmlAttribute()> Public Property Municipio As String
    ''' <summary>
    ''' Estado is the only enum-typed attribute here, so its text comes from the enum member rather
    ''' than free text. The test expects "09".
    ''' </summary>
    <XmlAttribute()> Public Property Estado As parcialesconstruccionInmuebleEstado
    <XmlAttribute()> Public Property CodigoPostal As String
End Class
