' Donatarias 1.1 (donat11.xsd), namespace http://www.sat.gob.mx/donat

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/donat"), XmlRoot([Namespace]:="http://www.sat.gob.mx/donat", IsNullable:=False)>
Public Class Donatarias
    <XmlAttribute()> Public Property version As String
    <XmlAttribute()> Public Property noAutorizacion As String
    ''' <summary>
    ''' DataType:="date" makes XmlSerializer write only the date part, dropping the time of the Date
    ''' value.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public Property fechaAutorizacion As Date
    <XmlAttribute()> Public Property leyenda As String
End Class
