' CFDI 3.3 (cfdv33.xsd), namespace http://www.sat.gob.mx/cfd/3

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"), XmlRoot([Namespace]:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)>
Public Class Comprobante
    ''' <summary>
    ''' Each complex property becomes a child element in the cfd/3 namespace, and a property left as
    ''' Nothing is left out of the XML entirely.
    ''' </summary>
    Public Property CfdiRelacionados As ComprobanteCfdiRelacionados
    Public Property Emisor As ComprobanteEmisor
    Public Property Receptor As ComprobanteReceptor
    ''' <summary>
    ''' Produces a &lt;Conceptos&gt; wrapper with one &lt;Concepto&gt; child per array item; a
    ''' Nothing array omits the wrapper as well.
    ''' </summary>
    <XmlArrayItem("Concepto", IsNullable:=False)>
    Public Property Conceptos() As ComprobanteConcepto()
    Public Property Impuestos As ComprobanteImpuestos
    Public Property Complemento As ComprobanteComplemento
    ''' <summary>
    ''' Written as xsi:schemaLocation because the attribute is placed in the XMLSchema-instance
    ''' namespace rather than the cfd/3 one.
    ''' </summary>
    <XmlAttribute("schemaLocation", [Namespace]:="http://www.w3.org/2001/XMLSchema-instance")>
    Public Property SchemaLocation As String
    <XmlAttribute()> Public Property Version As String
    <XmlAttribute()> Public Property Serie As String
    <XmlAttribute()> Public Property Folio As String
    ''' <summary>
    ''' With no DataType given, Date is written as xs:dateTime, so the time part is kept, unlike the
    ''' DataType:="date" attributes in the complement classes.
    ''' </summary>
    <XmlAttribute()> Public Property Fecha As Date
    <XmlAttribute()> Public Property Sello As String
    <XmlAttribute()> Public Property FormaPago As String
    ''' <summary>
    ''' XmlSerializer writes FormaPago only when this flag is True, even if FormaPago holds text,
    ''' and the flag itself never reaches the XML. MetodoPagoSpecified gates MetodoPago the same
    ''' way.
    ''' </summary>
    <XmlIgnore()> Public Property FormaPagoSpecified As Boolean
    <XmlAttribute()> Public Property NoCertificado As String
    <XmlAttribute()> Public Property Certificado As String
    <XmlAttribute()> Public Property CondicionesDePago As String
    ''' <summary>
    ''' Decimals without a Specified flag, such as SubTotal and Total, are always written.
    ''' XmlConvert keeps the value's scale, so 300D gives "300" while 300.00D gives "300.00".
    ''' </summary>
    <XmlAttribute()> Public Property SubTotal As Decimal
    <XmlAttribute()> Public Property Descuento As Decimal
    ''' <summary>
    ''' Descuento is emitted only when this is True; otherwise it is dropped rather than written as
    ''' 0. TipoCambioSpecified does the same for TipoCambio.
    ''' </summary>
    <XmlIgnore()> Public Property DescuentoSpecified As Boolean
    <XmlAttribute()> Public Property Moneda As String
    <XmlAttribute()> Public Property TipoCambio As Decimal
    <XmlIgnore()> Public Property TipoCambioSpecified As Boolean
    <XmlAttribute()> Public Property Total As Decimal
    <XmlAttribute()> Public Property TipoDeComprobante As String
    <XmlAttribute()> Public Property MetodoPago As String
    <XmlIgnore()> Public Property MetodoPagoSpecified As Boolean
    <XmlAttribute()> Public Property LugarExpedicion As String
    <XmlAttribute()> Public Property Confirmacion As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteCfdiRelacionados
    ''' <summary>
    ''' XmlElement on an array writes each item as a sibling &lt;CfdiRelacionado&gt; directly under
    ''' &lt;CfdiRelacionados&gt;, with no extra wrapper, unlike the XmlArrayItem arrays.
    ''' </summary>
    <XmlElement("CfdiRelacionado")>
    Public Property CfdiRelacionado() As ComprobanteCfdiRelacionadosCfdiRelacionado()
    <XmlAttribute()> Public Property TipoRelacion As c_TipoRelacion
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteCfdiRelacionadosCfdiRelacionado
    <XmlAttribute()> Public Property UUID As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteEmisor
    <XmlAttribute()> Public Property Rfc As String
    <XmlAttribute()> Public Property Nombre As String
    <XmlAttribute()> Public Property RegimenFiscal As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteReceptor
    <XmlAttribute()> Public Property Rfc As String
    <XmlAttribute()> Public Property Nombre As String
    <XmlAttribute()> Public Property ResidenciaFiscal As String
    <XmlAttribute()> Public Property NumRegIdTrib As String
    <XmlAttribute()> Public Property UsoCFDI As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConcepto
    Public Property Impuestos As ComprobanteConceptoImpuestos
    ''' <summary>
    ''' Repeated &lt;InformacionAduanera&gt; elements sit directly inside &lt;Concepto&gt;, while
    ''' CuentaPredial below is a single optional element.
    ''' </summary>
    <XmlElement("InformacionAduanera")>
    Public Property InformacionAduanera() As ComprobanteConceptoInformacionAduanera()
    Public Property CuentaPredial As ComprobanteConceptoCuentaPredial
    Public Property ComplementoConcepto As ComprobanteConceptoComplementoConcepto
    <XmlAttribute()> Public Property ClaveProdServ As String
    <XmlAttribute()> Public Property NoIdentificacion As String
    ''' <summary>
    ''' Cantidad, ValorUnitario and Importe are always written. Nothing here ties Importe to
    ''' Cantidad × ValorUnitario: for 2 × 100, whoever fills the object must store 200.
    ''' </summary>
    <XmlAttribute()> Public Property Cantidad As Decimal
    <XmlAttribute()> Public Property ClaveUnidad As String
    <XmlAttribute()> Public Property Unidad As String
    <XmlAttribute()> Public Property Descripcion As String
    <XmlAttribute()> Public Property ValorUnitario As Decimal
    <XmlAttribute()> Public Property Importe As Decimal
    <XmlAttribute()> Public Property Descuento As Decimal
    <XmlIgnore()> Public Property DescuentoSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoImpuestos
    ''' <summary>
    ''' Two independent wrappers, &lt;Traslados&gt; and &lt;Retenciones&gt;; either one is left out
    ''' when its array is Nothing.
    ''' </summary>
    <XmlArrayItem("Traslado", IsNullable:=False)>
    Public Property Traslados() As ComprobanteConceptoImpuestosTraslado()
    <XmlArrayItem("Retencion", IsNullable:=False)>
    Public Property Retenciones() As ComprobanteConceptoImpuestosRetencion()
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoImpuestosTraslado
    <XmlAttribute()> Public Property Base As Decimal
    <XmlAttribute()> Public Property Impuesto As String
    <XmlAttribute()> Public Property TipoFactor As String
    ''' <summary>
    ''' Base is always written, but TasaOCuota and Importe appear only when their Specified flags
    ''' are True. A traslado with both flags False carries only Base, Impuesto and TipoFactor.
    ''' </summary>
    <XmlAttribute()> Public Property TasaOCuota As Decimal
    <XmlIgnore()> Public Property TasaOCuotaSpecified As Boolean
    <XmlAttribute()> Public Property Importe As Decimal
    <XmlIgnore()> Public Property ImporteSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoImpuestosRetencion
    ''' <summary>
    ''' Unlike the traslado, every attribute of a retención is always written, so unset decimals
    ''' appear as 0.
    ''' </summary>
    <XmlAttribute()> Public Property Base As Decimal
    <XmlAttribute()> Public Property Impuesto As String
    <XmlAttribute()> Public Property TipoFactor As String
    <XmlAttribute()> Public Property TasaOCuota As Decimal
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoInformacionAduanera
    <XmlAttribute()> Public Property NumeroPedimento As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoCuentaPredial
    <XmlAttribute()> Public Property Numero As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteConceptoComplementoConcepto
    ''' <summary>
    ''' XmlAnyElement lets this hold arbitrary XmlElement nodes, which are written out unchanged in
    ''' their own namespaces. An element produced from one of the complement classes can be placed
    ''' here or in Comprobante.Complemento.
    ''' </summary>
    <XmlAnyElement()>
    Public Property Any() As XmlElement()
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteImpuestos
    <XmlArrayItem("Retencion", IsNullable:=False)>
    Public Property Retenciones() As ComprobanteImpuestosRetencion()
    <XmlArrayItem("Traslado", IsNullable:=False)>
    Public Property Traslados() As ComprobanteImpuestosTraslado()
    ''' <summary>
    ''' The totals are plain values and are not computed from the arrays. With
    ''' TotalImpuestosTrasladadosSpecified False the attribute is omitted even when Traslado items
    ''' exist; items of 16 and 32 still need 48 set and flagged.
    ''' </summary>
    <XmlAttribute()> Public Property TotalImpuestosRetenidos As Decimal
    <XmlIgnore()> Public Property TotalImpuestosRetenidosSpecified As Boolean
    <XmlAttribute()> Public Property TotalImpuestosTrasladados As Decimal
    <XmlIgnore()> Public Property TotalImpuestosTrasladadosSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteImpuestosRetencion
    <XmlAttribute()> Public Property Impuesto As String
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteImpuestosTraslado
    ''' <summary>
    ''' The document-level traslado has no Base attribute and no Specified flags, so all four
    ''' attributes are always written.
    ''' </summary>
    <XmlAttribute()> Public Property Impuesto As String
    <XmlAttribute()> Public Property TipoFactor As String
    <XmlAttribute()> Public Property TasaOCuota As Decimal
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
Public Class ComprobanteComplemento
    <XmlAnyElement()>
    Public Property Any() As XmlElement()
End Class
