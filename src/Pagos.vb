' Pagos 1.0 (Pagos10.xsd), namespace http://www.sat.gob.mx/Pagos

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos"), XmlRoot([Namespace]:="http://www.sat.gob.mx/Pagos", IsNullable:=False)>
Public Class Pagos
    ''' <summary>
    ''' Each payment is a repeated &lt;Pago&gt; element directly under the root.
    ''' </summary>
    <XmlElement("Pago")>
    Public Property Pago() As PagosPago()
    <XmlAttribute()> Public Property Version As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos")>
Public Class PagosPago
    ''' <summary>
    ''' DoctoRelacionado and Impuestos both repeat directly inside &lt;Pago&gt;, so each
    ''' PagosPagoImpuestos item becomes its own &lt;Impuestos&gt; element. Its Retenciones and
    ''' Traslados then use wrappers.
    ''' </summary>
    <XmlElement("DoctoRelacionado")>
    Public Property DoctoRelacionado() As PagosPagoDoctoRelacionado()
    <XmlElement("Impuestos")>
    Public Property Impuestos() As PagosPagoImpuestos()
    ''' <summary>
    ''' FechaPago has no DataType, so it is written as xs:dateTime with its time part.
    ''' </summary>
    <XmlAttribute()> Public Property FechaPago As Date
    <XmlAttribute()> Public Property FormaDePagoP As String
    <XmlAttribute()> Public Property MonedaP As String
    <XmlAttribute()> Public Property TipoCambioP As Decimal
    ''' <summary>
    ''' TipoCambioP is written only when this flag is True. TipoCadPagoSpecified gates the string
    ''' TipoCadPago the same way, so setting the text alone leaves it out.
    ''' </summary>
    <XmlIgnore()> Public Property TipoCambioPSpecified As Boolean
    <XmlAttribute()> Public Property Monto As Decimal
    <XmlAttribute()> Public Property NumOperacion As String
    <XmlAttribute()> Public Property RfcEmisorCtaOrd As String
    <XmlAttribute()> Public Property NomBancoOrdExt As String
    <XmlAttribute()> Public Property CtaOrdenante As String
    <XmlAttribute()> Public Property RfcEmisorCtaBen As String
    <XmlAttribute()> Public Property CtaBeneficiario As String
    <XmlAttribute()> Public Property TipoCadPago As String
    <XmlIgnore()> Public Property TipoCadPagoSpecified As Boolean
    <XmlAttribute()> Public Property CertPago As String
    <XmlAttribute()> Public Property CadPago As String
    <XmlAttribute()> Public Property SelloPago As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos")>
Public Class PagosPagoDoctoRelacionado
    <XmlAttribute()> Public Property IdDocumento As String
    <XmlAttribute()> Public Property Serie As String
    <XmlAttribute()> Public Property Folio As String
    <XmlAttribute()> Public Property MonedaDR As String
    <XmlAttribute()> Public Property TipoCambioDR As Decimal
    <XmlIgnore()> Public Property TipoCambioDRSpecified As Boolean
    <XmlAttribute()> Public Property MetodoDePagoDR As String
    <XmlAttribute()> Public Property NumParcialidad As String
    ''' <summary>
    ''' TipoCambioDR and the three amounts appear only when their Specified flags are True, and none
    ''' is derived here. With ImpSaldoAnt 1000 and ImpPagado 400, whoever fills the object must set
    ''' ImpSaldoInsoluto to 600 and flag all three.
    ''' </summary>
    <XmlAttribute()> Public Property ImpSaldoAnt As Decimal
    <XmlIgnore()> Public Property ImpSaldoAntSpecified As Boolean
    <XmlAttribute()> Public Property ImpPagado As Decimal
    <XmlIgnore()> Public Property ImpPagadoSpecified As Boolean
    <XmlAttribute()> Public Property ImpSaldoInsoluto As Decimal
    <XmlIgnore()> Public Property ImpSaldoInsolutoSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos")>
Public Class PagosPagoImpuestos
    <XmlArrayItem("Retencion", IsNullable:=False)>
    Public Property Retenciones() As PagosPagoImpuestosRetencion()
    <XmlArrayItem("Traslado", IsNullable:=False)>
    Public Property Traslados() As PagosPagoImpuestosTraslado()
    ''' <summary>
    ''' Both totals are omitted unless their Specified flags are True, and they are not summed from
    ''' the Retenciones or Traslados items.
    ''' </summary>
    <XmlAttribute()> Public Property TotalImpuestosRetenidos As Decimal
    <XmlIgnore()> Public Property TotalImpuestosRetenidosSpecified As Boolean
    <XmlAttribute()> Public Property TotalImpuestosTrasladados As Decimal
    <XmlIgnore()> Public Property TotalImpuestosTrasladadosSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos")>
Public Class PagosPagoImpuestosRetencion
    <XmlAttribute()> Public Property Impuesto As String
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/Pagos")>
Public Class PagosPagoImpuestosTraslado
    <XmlAttribute()> Public Property Impuesto As String
    <XmlAttribute()> Public Property TipoFactor As String
    <XmlAttribute()> Public Property TasaOCuota As Decimal
    <XmlAttribute()> Public Property Importe As Decimal
End Class
