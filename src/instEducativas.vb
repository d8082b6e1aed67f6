' Instituciones educativas privadas 1.0 (iedu.xsd), namespace http://www.sat.gob.mx/iedu

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/iedu"), XmlRoot([Namespace]:="http://www.sat.gob.mx/iedu", IsNullable:=False)>
Public Class instEducativas
    <XmlAttribute()> Public Property version As String
    <XmlAttribute()> Public Property nombreAlumno As String
    <XmlAttribute()> Public Property CURP As String
    ''' <summary>
    ''' nivelEducativo has no Specified flag, so it is always written, with its default value when
    ''' unset; the string attributes are omitted when Nothing.
    ''' </summary>
    <XmlAttribute()> Public Property nivelEducativo As instEducativasNivelEducativo
    <XmlAttribute()> Public Property autRVOE As String
End Class
