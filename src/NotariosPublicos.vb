' Notarios publicos 1.0 (notariospublicos.xsd), namespace http://www.sat.gob.mx/notariospublicos

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos"), XmlRoot([Namespace]:="http://www.sat.gob.mx/notariospublicos", IsNullable:=False)>
Public Class NotariosPublicos
    ''' <summary>
    ''' Produces a &lt;DescInmuebles&gt; wrapper holding one &lt;DescInmueble&gt; per item; the four
    ''' Datos properties below are single optional children.
    ''' </summary>
    <XmlArrayItem("DescInmueble", IsNullable:=False)>
    Public Property DescInmuebles() As NotariosPublicosDescInmueble()
    Public Property DatosOperacion As NotariosPublicosDatosOperacion
    Public Property DatosNotario As NotariosPublicosDatosNotario
    Public Property DatosEnajenante As NotariosPublicosDatosEnajenante
    Public Property DatosAdquiriente As NotariosPublicosDatosAdquiriente
    <XmlAttribute()> Public Property Version As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDescInmueble
    <XmlAttribute()> Public Property TipoInmueble As String
    <XmlAttribute()> Public Property Calle As String
    <XmlAttribute()> Public Property NoExterior As String
    <XmlAttribute()> Public Property NoInterior As String
    <XmlAttribute()> Public Property Colonia As String
    <XmlAttribute()> Public Property Localidad As String
    <XmlAttribute()> Public Property Referencia As String
    <XmlAttribute()> Public Property Municipio As String
    ''' <summary>
    ''' Estado has no Specified flag, like EntidadFederativa in DatosNotario, so it is always
    ''' written, with its default value when unset.
    ''' </summary>
    <XmlAttribute()> Public Property Estado As t_EntidadFederativa
    <XmlAttribute()> Public Property Pais As String
    <XmlAttribute()> Public Property CodigoPostal As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosOperacion
    ''' <summary>
    ''' The three amounts are always written and none is computed from the others, so Subtotal + IVA
    ''' is never checked against MontoOperacion.
    ''' </summary>
    <XmlAttribute()> Public Property NumInstrumentoNotarial As Integer
    <XmlAttribute(DataType:="date")> Public Property FechaInstNotarial As Date
    <XmlAttribute()> Public Property MontoOperacion As Decimal
    <XmlAttribute()> Public Property Subtotal As Decimal
    <XmlAttribute()> Public Property IVA As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosNotario
    <XmlAttribute()> Public Property CURP As String
    <XmlAttribute()> Public Property NumNotaria As Integer
    <XmlAttribute()> Public Property EntidadFederativa As t_EntidadFederativa
    <XmlAttribute()> Public Property Adscripcion As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenante
    ''' <summary>
    ''' Item is a choice between two elements. The runtime type of the assigned object picks the
    ''' element name, so a DatosUnEnajenante instance is written as &lt;DatosUnEnajenante&gt;. Any
    ''' other type makes serialization throw InvalidOperationException. On reading, the element name
    ''' decides which type is created.
    ''' </summary>
    <XmlElement("DatosUnEnajenante", GetType(NotariosPublicosDatosEnajenanteDatosUnEnajenante)), XmlElement("DatosEnajenantesCopSC", GetType(NotariosPublicosDatosEnajenanteDatosEnajenantesCopSC))>
    Public Property Item As Object
    ''' <summary>
    ''' Always written, with no Specified flag; an unset value serializes as "Si", the first enum
    ''' member.
    ''' </summary>
    <XmlAttribute()> Public Property CoproSocConyugalE As NotariosPublicosDatosEnajenanteCoproSocConyugalE
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenanteDatosUnEnajenante
    <XmlAttribute()> Public Property Nombre As String
    <XmlAttribute()> Public Property ApellidoPaterno As String
    <XmlAttribute()> Public Property ApellidoMaterno As String
    <XmlAttribute()> Public Property RFC As String
    <XmlAttribute()> Public Property CURP As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenanteDatosEnajenantesCopSC
    ''' <summary>
    ''' Each co-owner is a repeated &lt;DatosEnajenanteCopSC&gt; element inside
    ''' &lt;DatosEnajenantesCopSC&gt;, with no further wrapper.
    ''' </summary>
    <XmlElement("DatosEnajenanteCopSC")>
    Public Property DatosEnajenanteCopSC() As NotariosPublicosDatosEnajenanteDatosEnajenantesCopSCDatosEnajenanteCopSC()
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosEnajenanteDatosEnajenantesCopSCDatosEnajenanteCopSC
    <XmlAttribute()> Public Property Nombre As String
    <XmlAttribute()> Public Property ApellidoPaterno As String
    <XmlAttribute()> Public Property ApellidoMaterno As String
    <XmlAttribute()> Public Property RFC As String
    <XmlAttribute()> Public Property CURP As String
    ''' <summary>
    ''' Porcentaje is always written and is not checked against the other co-owners, so nothing here
    ''' makes the shares add up to 100.
    ''' </summary>
    <XmlAttribute()> Public Property Porcentaje As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Enum NotariosPublicosDatosEnajenanteCoproSocConyugalE
    Si
    No
End Enum

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquiriente
    ''' <summary>
    ''' Same choice mechanism as DatosEnajenante.Item: assigning a DatosUnAdquiriente or a
    ''' DatosAdquirientesCopSC instance decides the element name.
    ''' </summary>
    <XmlElement("DatosUnAdquiriente", GetType(NotariosPublicosDatosAdquirienteDatosUnAdquiriente)), XmlElement("DatosAdquirientesCopSC", GetType(NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC))>
    Public Property Item As Object
    <XmlAttribute()> Public Property CoproSocConyugalE As NotariosPublicosDatosAdquirienteCoproSocConyugalE
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquirienteDatosUnAdquiriente
    <XmlAttribute()> Public Property Nombre As String
    <XmlAttribute()> Public Property ApellidoPaterno As String
    <XmlAttribute()> Public Property ApellidoMaterno As String
    <XmlAttribute()> Public Property RFC As String
    <XmlAttribute()> Public Property CURP As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC
    <XmlElement("DatosAdquirienteCopSC")>
    Public Property DatosAdquirienteCopSC() As NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC()
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Class NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC
    <XmlAttribute()> Public Property Nombre As String
    <XmlAttribute()> Public Property ApellidoPaterno As String
    <XmlAttribute()> Public Property ApellidoMaterno As String
    <XmlAttribute()> Public Property RFC As String
    <XmlAttribute()> Public Property CURP As String
    <XmlAttribute()> Public Property Porcentaje As Decimal
End Class

''' <summary>
''' A distinct type from the enajenante enum, though both serialize as Si or No, and an unset value
''' likewise gives "Si".
''' </summary>
<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/notariospublicos")>
Public Enum NotariosPublicosDatosAdquirienteCoproSocConyugalE
    Si
    No
End Enum
