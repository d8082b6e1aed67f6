' Impuestos locales 1.0 (implocal.xsd), namespace http://www.sat.gob.mx/implocal

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/implocal"), XmlRoot([Namespace]:="http://www.sat.gob.mx/implocal", IsNullable:=False)>
Public Class ImpuestosLocales
    ''' <summary>
    ''' RetencionesLocales and TrasladosLocales are repeated elements placed directly under the
    ''' root, with no wrapper element.
    ''' </summary>
    <XmlElement("RetencionesLocales")>
    Public Property RetencionesLocales() As ImpuestosLocalesRetencionesLocales()
    <XmlElement("TrasladosLocales")>
    Public Property TrasladosLocales() As ImpuestosLocalesTrasladosLocales()
    <XmlAttribute()> Public Property version As String
    ''' <summary>
    ''' Both totals are always written and are not derived from the items. For traslados of 3.00 and
    ''' 2.00, whoever fills the object must set TotaldeTraslados to 5.00 itself.
    ''' </summary>
    <XmlAttribute()> Public Property TotaldeRetenciones As Decimal
    <XmlAttribute()> Public Property TotaldeTraslados As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/implocal")>
Public Class ImpuestosLocalesRetencionesLocales
    <XmlAttribute()> Public Property ImpLocRetenido As String
    <XmlAttribute()> Public Property TasadeRetencion As Decimal
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/implocal")>
Public Class ImpuestosLocalesTrasladosLocales
    <XmlAttribute()> Public Property ImpLocTrasladado As String
    <XmlAttribute()> Public Property TasadeTraslado As Decimal
    <XmlAttribute()> Public Property Importe As Decimal
End Class
