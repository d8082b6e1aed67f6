' INE 1.1 (ine11.xsd), namespace http://www.sat.gob.mx/ine

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine"), XmlRoot([Namespace]:="http://www.sat.gob.mx/ine", IsNullable:=False)>
Public Class INE
    ''' <summary>
    ''' Each INEEntidad becomes a repeated &lt;Entidad&gt; element directly under the root, with no
    ''' wrapper; Contabilidad items repeat the same way inside an Entidad.
    ''' </summary>
    <XmlElement("Entidad")>
    Public Property Entidad() As INEEntidad()
    <XmlAttribute()> Public Property Version As String
    <XmlAttribute()> Public Property TipoProceso As INETipoProceso
    <XmlAttribute()> Public Property TipoComite As INETipoComite
    ''' <summary>
    ''' TipoComite and IdContabilidad appear only when their Specified flags are True, so an unset
    ''' IdContabilidad is omitted instead of written as 0.
    ''' </summary>
    <XmlIgnore()> Public Property TipoComiteSpecified As Boolean
    <XmlAttribute()> Public Property IdContabilidad As Integer
    <XmlIgnore()> Public Property IdContabilidadSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Class INEEntidad
    <XmlElement("Contabilidad")>
    Public Property Contabilidad() As INEEntidadContabilidad()
    ''' <summary>
    ''' ClaveEntidad has no Specified flag and is always written, while Ambito is written only when
    ''' AmbitoSpecified is True.
    ''' </summary>
    <XmlAttribute()> Public Property ClaveEntidad As t_ClaveEntidad
    <XmlAttribute()> Public Property Ambito As INEEntidadAmbito
    <XmlIgnore()> Public Property AmbitoSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Class INEEntidadContabilidad
    <XmlAttribute()> Public Property IdContabilidad As Integer
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum INEEntidadAmbito
    Local
    Federal
End Enum

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum INETipoProceso
    Ordinario
    ''' <summary>
    ''' Members are serialized by name exactly as spelled, including the ñ, so renaming a member
    ''' changes the XML text.
    ''' </summary>
    Precampaña
    Campaña
End Enum

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/ine")>
Public Enum INETipoComite
    ''' <summary>
    ''' XmlEnum maps each member to a value that contains a space: EjecutivoNacional is written as
    ''' "Ejecutivo Nacional" and read back from that text.
    ''' </summary>
    <XmlEnum("Ejecutivo Nacional")> EjecutivoNacional
    <XmlEnum("Ejecutivo Estatal")> EjecutivoEstatal
    <XmlEnum("Directivo Estatal")> DirectivoEstatal
End Enum
