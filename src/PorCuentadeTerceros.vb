' Por cuenta de terceros 1.1 (terceros11.xsd), namespace http://www.sat.gob.mx/terceros

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/terceros"), XmlRoot([Namespace]:="http://www.sat.gob.mx/terceros", IsNullable:=False)>
Public Class PorCuentadeTerceros
    ''' <summary>
    ''' Impuestos is omitted when Nothing, and so are version and rfc, since string attributes need
    ''' no Specified flag for that.
    ''' </summary>
    Public Property Impuestos As PorCuentadeTercerosImpuestos
    <XmlAttribute()> Public Property version As String
    <XmlAttribute()> Public Property rfc As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/terceros")>
Public Class PorCuentadeTercerosImpuestos
End Class
