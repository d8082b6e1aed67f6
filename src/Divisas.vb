' Divisas 1.0 (Divisas.xsd), namespace http://www.sat.gob.mx/divisas

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/divisas"), XmlRoot([Namespace]:="http://www.sat.gob.mx/divisas", IsNullable:=False)>
Public Class Divisas
    <XmlAttribute()> Public Property version As String
    ''' <summary>
    ''' Enum attribute with no Specified flag, so it is always written as the member name; an unset
    ''' value gives "compra", the first member.
    ''' </summary>
    <XmlAttribute()> Public Property tipoOperacion As DivisasTipoOperacion
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/divisas")>
Public Enum DivisasTipoOperacion
    compra
    venta
End Enum
