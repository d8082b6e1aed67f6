' Leyendas fiscales 1.0 (leyendasFisc.xsd), namespace http://www.sat.gob.mx/leyendasFiscales

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/leyendasFiscales"), XmlRoot([Namespace]:="http://www.sat.gob.mx/leyendasFiscales", IsNullable:=False)>
Public Class LeyendasFiscales
    ''' <summary>
    ''' Each leyenda becomes a repeated &lt;Leyenda&gt; element under the root. String attributes
    ''' such as disposicionFiscal and norma are omitted when they are Nothing.
    ''' </summary>
    <XmlElement("Leyenda")>
    Public Property Leyenda() As LeyendasFiscalesLeyenda()
    <XmlAttribute()> Public Property version As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/leyendasFiscales")>
Public Class LeyendasFiscalesLeyenda
    <XmlAttribute()> Public Property disposicionFiscal As String
    <XmlAttribute()> Public Property norma As String
    <XmlAttribute()> Public Property textoLeyenda As String
End Class
