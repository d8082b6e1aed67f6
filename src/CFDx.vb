' Builds a version 3.3 electronic invoice (CFDI) as XML, seals it with the issuer's private key
' and certificate, validates it against local XSD files and can send it to external stamping web
' services. Callers fill the invoice through Comprobante, the Agrega* methods and the complement
' methods, which store data in private fields and lists. CreaFacturaXML or CreaFacturaXMLNomina12
' then run CreaXML, serialize the result, append schemaLocation pairs, seal it through SellarXML
' and check it through ValidaXML. Each complement is serialized to a temporary file, reloaded as
' an XmlElement and placed under Complemento, and the same presence tests choose its namespace
' prefix, schemaLocation entry and XSD. The invoice-level lists are never reset, so reusing an
' instance carries earlier lines into the next build.
Imports System.IO
Imports CFD33.TorroRia
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports Chilkat
Imports System.Text
Imports System.Xml.Schema
Imports System.Xml.Linq
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Xsl

''' <summary>
''' Exposed to COM under these fixed class, interface and events GUIDs; changing any of them breaks
''' clients registered against the current values.
''' </summary>
<ComClass(CFDx.ClassId, CFDx.InterfaceId, CFDx.EventsId)>
Public Class CFDx

#Region "COM GUIDs"
    Public Const ClassId As String = "416efab1-dcba-469b-858e-58402e05f2b1"
    Public Const InterfaceId As String = "13b10a99-96bd-4d99-a06c-e645f8728cb1"
    Public Const EventsId As String = "fbf84e1c-5a5c-47fa-99a6-9cb51d1d0e93"
#End Region

    ''' <summary>
    ''' Backing field for DirectorioDeTrabajo. It stays empty until it is set or first read, when
    ''' the getter fills it with the application base directory.
    ''' </summary>
    Private _DirectorioDeTrabajo As String
    ''' <summary>
    ''' The invoice object that Comprobante fills and CreaXML completes with issuer, receiver,
    ''' concepts, taxes, related CFDIs and complements. CreaXML returns this same object for
    ''' serialization.
    ''' </summary>
    Private cComprobante As New Comprobante
    Private cEmisor As New ComprobanteEmisor
    Private cCFDIRelacionados As New ComprobanteCfdiRelacionados
    ''' <summary>
    ''' Array snapshot of the CFDIRelacionado list, refreshed by each AgregaCFDIRelacionado.
    ''' CFDIRelacionados copies whatever snapshot exists at the moment it is called.
    ''' </summary>
    Private cCFDIRelacionado() As ComprobanteCfdiRelacionadosCfdiRelacionado
    Private cReceptor As New ComprobanteReceptor
    ''' <summary>
    ''' Snapshot of the Conceptos list, rebuilt by every AgregaConcepto and assigned as the
    ''' invoice's concepts by CreaXML.
    ''' </summary>
    Private cConceptos() As ComprobanteConcepto
    ''' <summary>
    ''' Holds the pending taxes for the next concept. The two *DelProducto methods fill it, and
    ''' AgregaConcepto replaces it with a fresh object once that concept has taken it.
    ''' </summary>
    Private cImpuestosDelProducto As New ComprobanteConceptoImpuestos
    ''' <summary>
    ''' Invoice-level taxes. CreaXML leaves Impuestos out when neither the transfer array nor the
    ''' retention array has been set.
    ''' </summary>
    Private cImpuestos As New ComprobanteImpuestos
    Private cComplemento As New ComprobanteComplemento
    Private cSchemma As String
    Private Tasa As Double
    ''' <summary>
    ''' Local-taxes complement. Its arrays and totals are copied from the two local-tax lists only
    ''' when CreaXML calls AgregaImpuestosLocales.
    ''' </summary>
    Private cImpLoc As New ImpuestosLocales
    ''' <summary>
    ''' Donations complement. A non-empty noAutorizacion makes CreaXML include it and makes
    ''' ValidaXML load its XSD.
    ''' </summary>
    Private cDonatarias As New Donatarias
    ''' <summary>
    ''' Partial construction services complement. A non-empty NumPerLicoAut switches it on for
    ''' building, namespaces and validation.
    ''' </summary>
    Private cServicioParcial As New parcialesconstruccion
    Private cDomicilioInmueble As New parcialesconstruccionInmueble
    ''' <summary>
    ''' Notaries complement, assembled by AgregaNodoNotariosPublicos from the cDatos* parts and
    ''' cDescInmuebles. A NumNotaria other than 0 in cDatosNotario switches it on.
    ''' </summary>
    Private cNotarios As New NotariosPublicos
    Private cDescInmuebles() As NotariosPublicosDescInmueble
    Private cDatosNotario As New NotariosPublicosDatosNotario
    Private cDatosOperacion As New NotariosPublicosDatosOperacion
    Private cDatosEnajenante As New NotariosPublicosDatosEnajenante
    Private cDatosAdquiriente As New NotariosPublicosDatosAdquiriente
    ''' <summary>
    ''' Stays Nothing until AgregaTipoOperacionDivisa runs. As with cNomina and cPagos, its Nothing
    ''' check decides whether the complement, its prefix, its schemaLocation and its XSD are used.
    ''' </summary>
    Private cDivisas As Divisas
    Private cINE As INE
    Private cEntidadINE() As INEEntidad
    Private cContabilidadINE() As INEEntidadContabilidad
    ''' <summary>
    ''' Presence flags for complements that are not detected through their objects. The INE and
    ''' legend flags are set by their AgregaDatos* methods; the school and third-party flags are set
    ''' by the DevuelveNodo* methods that serialize them.
    ''' </summary>
    Private mTieneINE As Boolean = False
    Private mTieneEscuela As Boolean = False
    Private mTienePorTerceros As Boolean = False
    Private cLeyendaFiscal As LeyendasFiscales
    Private cLeyendas() As LeyendasFiscalesLeyenda
    Private mTieneLeyenda As Boolean = False
    Private cNomina As Nomina
    Private cPagos As Pagos

    ''' <summary>
    ''' Hold the last seal and original string produced by SellarXML. Callers can read them through
    ''' the public properties after a build.
    ''' </summary>
    Private _SelloDigital As String
    Private _CadenaOriginal As String


    ''' <summary>
    ''' Each list accumulates items, and the matching array field is rebuilt with ToArray after
    ''' every addition. The arrays handed to the invoice objects are therefore snapshots, not live
    ''' views of the lists.
    ''' </summary>
    Private CFDIRelacionado As New List(Of ComprobanteCfdiRelacionadosCfdiRelacionado)
    ''' <summary>
    ''' Per-concept lists that AgregaConcepto clears once the concept is added. Taxes must therefore
    ''' be added before the concept they belong to.
    ''' </summary>
    Private TrasladosDelProducto As New List(Of ComprobanteConceptoImpuestosTraslado)
    Private RetencionesDelProducto As New List(Of ComprobanteConceptoImpuestosRetencion)
    Private Conceptos As New List(Of ComprobanteConcepto)
    ''' <summary>
    ''' Invoice-level lists. Their totals are recomputed from the whole list on every addition.
    ''' </summary>
    Private Traslados As New List(Of ComprobanteImpuestosTraslado)
    Private Retenciones As New List(Of ComprobanteImpuestosRetencion)

    ''' <summary>
    ''' Collects validation messages from settings_ValidationEventHandler. ValidaXML clears it
    ''' before each run and treats any text left in it as a failure.
    ''' </summary>
    Private TotErrores As New StringBuilder
    ''' <summary>
    ''' Pending payment taxes and related documents. AgregaPago consumes and clears them, so they
    ''' must be added before the payment they belong to.
    ''' </summary>
    Private PagosImpuestosTraslado As New List(Of PagosPagoImpuestosTraslado)
    Private PagosImpuestosRetencion As New List(Of PagosPagoImpuestosRetencion)
    Private PagosImpuestosDoctoRelacionado As New List(Of PagosPagoDoctoRelacionado)
    ''' <summary>
    ''' All payments added so far. Every AgregaPago rebuilds cPagos from the whole list.
    ''' </summary>
    Dim Pagos As New List(Of PagosPago)

    ''' <summary>
    ''' Filled by AgregaComplemento. It is separate from the Complemento object that CreaXML
    ''' creates.
    ''' </summary>
    Dim _comprobantecomplemento As New ComprobanteComplemento
    ''' <summary>
    ''' Local tax lines. A non-empty list in either one turns on the local-taxes complement wherever
    ''' the code checks their counts.
    ''' </summary>
    Dim ImpuestosLocalesRetencionesList As New List(Of ImpuestosLocalesRetencionesLocales)
    Dim ImpuestosLocalesTrasladosList As New List(Of ImpuestosLocalesTrasladosLocales)
    ''' <summary>
    ''' Property lines for the notaries complement. AgregaInmueble mirrors them into cDescInmuebles.
    ''' </summary>
    Dim Inmuebles As New List(Of NotariosPublicosDescInmueble)
    ''' <summary>
    ''' Working lists for INE. ContabilidadINE holds the accounting ids of the entity being built
    ''' and is emptied by LimpiarIdContabilidadINE; EntidadINE holds the finished entities.
    ''' </summary>
    Dim ContabilidadINE As New List(Of INEEntidadContabilidad)
    Dim EntidadINE As New List(Of INEEntidad)
    ''' <summary>
    ''' Legend lines. They reach the complement only when AgregaDatosLeyendaFiscal takes a snapshot
    ''' of them.
    ''' </summary>
    Dim Leyenda As New List(Of LeyendasFiscalesLeyenda)

    Public ReadOnly Property Schemma As Hashtable
        Get
            ' A new table is built on each read. Comprobante takes the CFDv33 entry as the
            ' starting schemaLocation, and the AgregaSchemaLocation* methods later append their
            ' pairs to it.
            Dim lSchemma As New Hashtable
            lSchemma.Add("CFDv33", "http://www.sat.gob.mx/cfd/3 http://www.sat.gob.mx/sitio_internet/cfd/3/cfdv33.xsd")
            Return lSchemma
        End Get
    End Property

    Property SelloDigital As String
        Get
            Return _SelloDigital
        End Get
        Set(value As String)
            _SelloDigital = value
        End Set
    End Property

    Property CadenaOriginal As String
        Get
            Return _CadenaOriginal
        End Get
        Set(value As String)
            _CadenaOriginal = value
        End Set
    End Property
    Property DirectorioDeTrabajo As String
        Get
            ' Len returns 0 for Nothing as well as for an empty string. An unset directory
            ' therefore falls back to the application base directory, where the XSD and xslt
            ' subfolders are looked up.
            If Len(_DirectorioDeTrabajo) = 0 Then
                Dim directorio As String = AppDomain.CurrentDomain.BaseDirectory
                _DirectorioDeTrabajo = directorio
            End If
            Return _DirectorioDeTrabajo
        End Get
        Set(value As String)
            _DirectorioDeTrabajo = value
        End Set
    End Property

    Public Function getVersion() As String
        Return "1.00"
    End Function

    ''' <summary>
    ''' Posts the sealed XML with the token in the x-auth-token header, then appends the response to
    ''' the first cfdi:Complemento in the file. Returns "" on success, the appending error text, or
    ''' the HTTP status of a failed request, or its message when no response came. Exceptions other
    ''' than WebException are not caught.
    ''' </summary>
    Private Function TimbraDIVERZA(RutaXML As String, urlws As String, Token As String) As String
        Try
            TimbraDIVERZA = ""
            Dim strxmlcomprobante As String = ""
            Dim oXML2 As New XmlDocument

            ' The request body is the OuterXml of the parsed document, not the raw bytes of the
            ' file.
            oXML2.Load(RutaXML)
            strxmlcomprobante = oXML2.OuterXml
            oXML2 = Nothing
            Dim oWebClient As New System.Net.WebClient()
            oWebClient.Headers.Add("x-auth-token", Token)
            ' The string body sent by UploadString is encoded as UTF-8.
            oWebClient.Encoding = System.Text.Encoding.GetEncoding("UTF-8")

            Dim strRequest As String = oWebClient.UploadString(urlws, "POST", strxmlcomprobante)
            TimbraDIVERZA = AgregaNodoTimbreFiscalString(strRequest, RutaXML)
            Return TimbraDIVERZA

        Catch eWebException As System.Net.WebException
            Dim httpResponse As System.Net.HttpWebResponse = CType(eWebException.Response, System.Net.HttpWebResponse)
            If httpResponse Is Nothing Then Return eWebException.Message
            TimbraDIVERZA = String.Format("Codigo HTTP: {0} {1}", httpResponse.StatusCode, httpResponse.StatusDescription)

        End Try

    End Function


    ''' <summary>
    ''' Sends the sealed file at RutaXML to the stamping service through the demo proxy and writes
    ''' the stamped XML back over the same file. It returns "000" on success, the first incidence
    ''' code for any code other than 707, or "Error:" plus the message on any exception. The ByRef
    ''' parameters carry the stamp data out.
    ''' </summary>
    Private Function TimbraFINKOK_DEMO(RutaXML As String, Usr As String, Password As String, ByRef uuid As String, ByRef SelloSAT As String, ByRef noCertificadoSAT As String, ByRef FechaTimbrado As String, ByRef xmlTimbrado As String, ByRef MensajeIncidencia As String, ByRef CodigoIncidencia As String) As String

        Try

            ' All outputs are reset first, so a failed call never leaves values from an earlier
            ' call in the caller's variables.
            SelloSAT = ""
            noCertificadoSAT = ""
            FechaTimbrado = ""
            uuid = ""
            xmlTimbrado = ""
            MensajeIncidencia = ""
            CodigoIncidencia = ""
            Dim oXML2 As New XmlDocument
            ' With no resolver, loading the file does not fetch external DTDs or entities it
            ' references.
            oXML2.XmlResolver = Nothing

            Dim WsTimbrado As New com.finkok.demo_facturacion.StampSOAP()
            Dim oStamp As New com.finkok.demo_facturacion.stamp
            Dim oStampResponse As New com.finkok.demo_facturacion.stampResponse

            oXML2.Load(RutaXML)
            ' The proxy field takes bytes; stringToBase64ByteArray yields the UTF-8 bytes of the
            ' document text.
            oStamp.xml = stringToBase64ByteArray(oXML2.OuterXml)
            oStamp.username = Usr
            oStamp.password = Password

            Dim URI1 As String
            Dim UserName As String = System.Environment.UserName
            ' The request object is dumped to SOAP_EnvelopTimbrado.xml in the Documents folder of
            ' the current Windows user, with the path built from the user name.
            URI1 = "C:\Users\" & UserName & "\Documents\"


            Dim sw1 As StreamWriter = New StreamWriter(URI1 & "SOAP_EnvelopTimbrado.xml")
            Dim xs1 As New XmlSerializer(oStamp.GetType())
            ' The password is blanked only for the dump and is restored before the real call, so
            ' the written copy has an empty password field.
            oStamp.password = ""
            xs1.Serialize(sw1, oStamp)
            sw1.Close()
            oStamp.password = Password
            oStampResponse = WsTimbrado.stamp(oStamp)

            ' Only the first incidence is examined, and an empty incidence list counts as success
            ' code 000.
            If oStampResponse.stampResult.Incidencias.Length > 0 Then
                CodigoIncidencia = oStampResponse.stampResult.Incidencias(0).CodigoError
                MensajeIncidencia = oStampResponse.stampResult.Incidencias(0).MensajeIncidencia
            Else
                CodigoIncidencia = "000"
            End If
            If CodigoIncidencia = "000" Then
                uuid = oStampResponse.stampResult.UUID
                xmlTimbrado = oStampResponse.stampResult.xml
                FechaTimbrado = oStampResponse.stampResult.Fecha
                SelloSAT = oStampResponse.stampResult.SatSeal
                noCertificadoSAT = oStampResponse.stampResult.NoCertificadoSAT
                ' The stamped XML returned by the service replaces the file at RutaXML.
                oXML2.LoadXml(xmlTimbrado)
                oXML2.Save(RutaXML)
                oXML2 = Nothing
            ElseIf CodigoIncidencia = "707" Then
                CodigoIncidencia = "000"
                Dim oStampResponsed As New com.finkok.demo_facturacion.stampedResponse
                Dim oStamped As New com.finkok.demo_facturacion.stamped
                oStamped.xml = stringToBase64ByteArray(oXML2.OuterXml)
                oStamped.username = Usr
                oStamped.password = Password

                oStampResponsed = WsTimbrado.stamped(oStamped)
                uuid = oStampResponsed.stampedResult.UUID
                xmlTimbrado = oStampResponsed.stampedResult.xml
                FechaTimbrado = oStampResponsed.stampedResult.Fecha
                SelloSAT = oStampResponsed.stampedResult.SatSeal
                noCertificadoSAT = oStampResponsed.stampedResult.NoCertificadoSAT
                oXML2.LoadXml(xmlTimbrado)
                oXML2.Save(RutaXML)
                oXML2 = Nothing
            Else
                ' Any other incidence code is returned as it is, with MensajeIncidencia holding
                ' its text, and the file at RutaXML is left untouched.
                Return CodigoIncidencia
            End If

            Return CodigoIncidencia
        Catch ex As Exception
            Return ("Error:" + ex.Message.ToString)
        End Try

    End Function


    ''' <summary>
    ''' Same flow and return codes as the demo method above, but through the non-demo proxy classes.
    ''' Both methods write the same dump file name.
    ''' </summary>
    Private Function TimbraFINKOK(RutaXML As String, Usr As String, Password As String, ByRef uuid As String, ByRef SelloSAT As String, ByRef noCertificadoSAT As String, ByRef FechaTimbrado As String, ByRef xmlTimbrado As String, ByRef MensajeIncidencia As String, ByRef CodigoIncidencia As String) As String

        Try

            SelloSAT = ""
            noCertificadoSAT = ""
            FechaTimbrado = ""
            uuid = ""
            xmlTimbrado = ""
            MensajeIncidencia = ""
            CodigoIncidencia = ""
            Dim oXML2 As New XmlDocument
            oXML2.XmlResolver = Nothing

            Dim WsTimbrado As New com.finkok.facturacion.StampSOAP()
            Dim oStamp As New com.finkok.facturacion.stamp
            Dim oStampResponse As New com.finkok.facturacion.stampResponse

            oXML2.Load(RutaXML)
            oStamp.xml = stringToBase64ByteArray(oXML2.OuterXml)
            oStamp.username = Usr
            oStamp.password = Password

            Dim URI1 As String
            Dim UserName As String = System.Environment.UserName
            URI1 = "C:\Users\" & UserName & "\Documents\"


            Dim sw1 As StreamWriter = New StreamWriter(URI1 & "SOAP_EnvelopTimbrado.xml")
            Dim xs1 As New XmlSerializer(oStamp.GetType())
            ' As in the demo method, the dump gets an empty password and the real password is
            ' restored before the call.
            oStamp.password = ""
            xs1.Serialize(sw1, oStamp)
            sw1.Close()
            oStamp.password = Password
            oStampResponse = WsTimbrado.stamp(oStamp)

            If oStampResponse.stampResult.Incidencias.Length > 0 Then
                CodigoIncidencia = oStampResponse.stampResult.Incidencias(0).CodigoError
                MensajeIncidencia = oStampResponse.stampResult.Incidencias(0).MensajeIncidencia
            Else
                CodigoIncidencia = "000"
            End If
            If CodigoIncidencia = "000" Then
                uuid = oStampResponse.stampResult.UUID
                xmlTimbrado = oStampResponse.stampResult.xml
                FechaTimbrado = oStampResponse.stampResult.Fecha
                SelloSAT = oStampResponse.stampResult.SatSeal
                noCertificadoSAT = oStampResponse.stampResult.NoCertificadoSAT
                oXML2.LoadXml(xmlTimbrado)
                oXML2.Save(RutaXML)
                oXML2 = Nothing
            ElseIf CodigoIncidencia = "707" Then
                CodigoIncidencia = "000"
                Dim oStampResponsed As New com.finkok.facturacion.stampedResponse
                Dim oStamped As New com.finkok.facturacion.stamped
                oStamped.xml = stringToBase64ByteArray(oXML2.OuterXml)
                oStamped.username = Usr
                oStamped.password = Password

                oStampResponsed = WsTimbrado.stamped(oStamped)
                uuid = oStampResponsed.stampedResult.UUID
                xmlTimbrado = oStampResponsed.stampedResult.xml
                FechaTimbrado = oStampResponsed.stampedResult.Fecha
                SelloSAT = oStampResponsed.stampedResult.SatSeal
                noCertificadoSAT = oStampResponsed.stampedResult.NoCertificadoSAT
                oXML2.LoadXml(xmlTimbrado)
                oXML2.Save(RutaXML)
                oXML2 = Nothing
            Else
                Return CodigoIncidencia
            End If

            Return CodigoIncidencia
        Catch ex As Exception
            Return ("Error:" + ex.Message.ToString)
        End Try

    End Function

    ''' <summary>
    ''' Encodes the UTF-8 bytes to Base64 and decodes them straight back, so the returned array
    ''' equals Encoding.UTF8.GetBytes(input). For example, "ab" gives the two bytes 0x61 and 0x62.
    ''' </summary>
    Function stringToBase64ByteArray(ByVal input As String) As Byte()
        Dim abBinaryData As Byte() = System.Text.Encoding.UTF8.GetBytes(input)
        Dim base64String As String = System.Convert.ToBase64String(abBinaryData)
        Dim abResult As Byte() = System.Convert.FromBase64String(base64String)

        Return abResult
    End Function

    ''' <summary>
    ''' Completes cComprobante from the stored parts and returns that same object. Complement
    ''' elements are appended in a fixed order: partial services, donations, notaries, currency,
    ''' payroll, INE, local taxes, payments, then legends. Each is added only when its trigger is
    ''' set, and Complemento is replaced by that list even when the list is empty.
    ''' </summary>
    Private Function CreaXML() As Comprobante
        With cComprobante
            .Emisor = cEmisor
            .Receptor = cReceptor
            .Conceptos = cConceptos
            ' Impuestos stays Nothing when neither AgregaImpuestoRetenido nor
            ' AgregaImpuestoTraslado has run, so the element is left out.
            .Impuestos = IIf(cImpuestos.Retenciones Is Nothing And cImpuestos.Traslados Is Nothing, Nothing, cImpuestos)

            Dim lcomplemento As New List(Of XmlElement)
            If cServicioParcial.NumPerLicoAut <> "" Then
                lcomplemento.Add(DevuelveNodoServiciosParciales())
            End If
            If cDonatarias.noAutorizacion <> "" Then
                lcomplemento.Add(DevuelveNodoDonatarias())
            End If
            ' AgregaNodoNotariosPublicos must run first, because it copies the separate notary
            ' parts into cNotarios, which DevuelveNodoNotarios then serializes. Its returned array
            ' is not used here.
            If cDatosNotario.NumNotaria <> 0 Then
                AgregaNodoNotariosPublicos()
                lcomplemento.Add(DevuelveNodoNotarios())
            End If
            If Not cDivisas Is Nothing Then
                lcomplemento.Add(DevuelveNodoDivisas())
            End If
            If Not cNomina Is Nothing Then
                lcomplemento.Add(DevuelveNodoNominas())
            End If
            If mTieneINE = True Then
                lcomplemento.Add(DevuelveNodoINE())
            End If
            ' The same order rule applies to local taxes: AgregaImpuestosLocales copies the two
            ' lists and their totals into cImpLoc before DevuelveNodoImpuestosLocales serializes
            ' it.
            If ImpuestosLocalesTrasladosList.Count <> 0 Or ImpuestosLocalesRetencionesList.Count <> 0 Then
                AgregaImpuestosLocales(cImpLoc.version)
                lcomplemento.Add(DevuelveNodoImpuestosLocales())
            End If
            If Not cPagos Is Nothing Then
                lcomplemento.Add(DevuelveNodoPagos())
            End If
            If mTieneLeyenda = True Then
                lcomplemento.Add(DevuelveNodoLeyendas())
            End If
            .Complemento = New ComprobanteComplemento With {.Any = lcomplemento.ToArray}

            ' Related CFDIs are attached only after CFDIRelacionados has copied a non-empty
            ' snapshot; calling AgregaCFDIRelacionado alone does not attach them.
            If cCFDIRelacionados.CfdiRelacionado IsNot Nothing Then
                If cCFDIRelacionados.CfdiRelacionado.Length > 0 Then
                    .CfdiRelacionados = cCFDIRelacionados
                End If

            End If
        End With

        Return cComprobante
    End Function

    ''' <summary>
    ''' Sets the header attributes of the invoice and resets Sello, NoCertificado and Certificado to
    ''' empty; SellarXML fills them in later. Call it before AgregaConcepto, because concept amounts
    ''' read Moneda to choose their rounding.
    ''' </summary>
    Sub Comprobante(serie As String, folio As String, fecha As Date, _
                    FormaPago As String, SubTotal As Double, Total As Double, _
                    tipoDeComprobante As String, MetodoPago As String, LugarDeExpedicion As String, Optional TipoDeCambio As Double = 0, _
                    Optional condicionesDePago As String = "", Optional descuento As Double = 0, Optional Moneda As String = "MXN", Optional Confirmacion As String = "")
        With cComprobante
            .Version = "3.3"
            .SchemaLocation = Schemma("CFDv33")
            .Serie = serie
            .Folio = folio
            .Fecha = fecha
            .Sello = ""
            ' FormaPago and MetodoPago are flagged as present only when non-empty, so an empty
            ' value leaves the attribute out.
            .FormaPagoSpecified = IIf(FormaPago = "", False, True)
            .FormaPago = FormaPago
            .NoCertificado = ""
            .Certificado = ""
            .CondicionesDePago = condicionesDePago
            .Moneda = Moneda

            ' Currency XXX rounds amounts to whole units and any other currency to two decimals. A
            ' subtotal of 99.999 becomes 100 under XXX and 100.00 otherwise.
            .SubTotal = IIf(Moneda = "XXX", FormatNumber(SubTotal, 0), FormatNumber(SubTotal, 2))

            ' A zero or negative discount leaves DescuentoSpecified false, so the attribute is
            ' left out.
            If descuento > 0 Then
                .DescuentoSpecified = True
                .Descuento = FormatNumber(descuento, 2)
            End If

            ' The rate is always stored but is emitted only when it is above 1; the default 0 and
            ' a rate of exactly 1 are both omitted.
            .TipoCambio = FormatNumber(TipoDeCambio, 2)
            If TipoDeCambio > 1 Then
                .TipoCambioSpecified = True
            End If

            .Total = IIf(Moneda = "XXX", FormatNumber(Total, 0), FormatNumber(Total, 2))

            .TipoDeComprobante = tipoDeComprobante
            .MetodoPagoSpecified = IIf(MetodoPago = "", False, True)
            .MetodoPago = MetodoPago

            .LugarExpedicion = LugarDeExpedicion

            .Confirmacion = Confirmacion

        End With
    End Sub

    Sub AgregaEmisor(RFC As String, Nombre As String, RegimenFiscal As String)
        cEmisor.Rfc = RFC
        cEmisor.Nombre = Nombre
        cEmisor.RegimenFiscal = RegimenFiscal

    End Sub


    ''' <summary>
    ''' Adds one UUID and refreshes the array snapshot. For the UUIDs to reach the invoice,
    ''' CFDIRelacionados must be called after the last one is added.
    ''' </summary>
    Sub AgregaCFDIRelacionado(UUID As String)
        CFDIRelacionado.Add(New ComprobanteCfdiRelacionadosCfdiRelacionado With {.UUID = UUID})
        cCFDIRelacionado = CFDIRelacionado.ToArray
    End Sub

    ''' <summary>
    ''' Maps the two-digit code to the enum; a code outside 01 to 06 leaves TipoRelacion unchanged.
    ''' It also copies the current UUID snapshot, so UUIDs added later are not included unless it is
    ''' called again.
    ''' </summary>
    Sub CFDIRelacionados(TipoRelacion As String)
        Select Case TipoRelacion
            Case "01"
                cCFDIRelacionados.TipoRelacion = c_TipoRelacion.Item01
            Case "02"
                cCFDIRelacionados.TipoRelacion = c_TipoRelacion.Item02
            Case "03"
                cCFDIRelacionados.TipoRelacion = c_TipoRelacion.Item03
            Case "04"
                cCFDIRelacionados.TipoRelacion = c_TipoRelacion.Item04
            Case "05"
                cCFDIRelacionados.TipoRelacion = c_TipoRelacion.Item05
            Case "06"
                cCFDIRelacionados.TipoRelacion = c_TipoRelacion.Item06
        End Select
        cCFDIRelacionados.CfdiRelacionado = cCFDIRelacionado

    End Sub
    ''' <summary>
    ''' Empty optional values are stored as empty strings. RemoveAllemptys strips empty attributes
    ''' from the serialized document before the original string is built.
    ''' </summary>
    Sub AgregaReceptor(UsoCFDI As String, RFC As String, Optional Nombre As String = "", Optional NumRegIdTrib As String = "", Optional ResidenciaFiscal As String = "")
        With cReceptor
            .Rfc = RFC
            .Nombre = Nombre
            .NumRegIdTrib = NumRegIdTrib
            .ResidenciaFiscal = ResidenciaFiscal
            .UsoCFDI = UsoCFDI
        End With
    End Sub

    ''' <summary>
    ''' Queues one transfer tax for the next AgregaConcepto. With TipoFactor "Exento", Importe and
    ''' TasaOCuota are marked absent while Base is still emitted. The rate is rounded to six
    ''' decimals and the amounts to two.
    ''' </summary>
    Sub AgregaImpuestoTrasladoDelProducto(Impuesto As String, Base As Double, _
                          Importe As Double, _
                          TasaOCuota As Double, _
                          TipoFactor As String)
        With TrasladosDelProducto
            .Add(New ComprobanteConceptoImpuestosTraslado With _
                 {
                    .Impuesto = Impuesto,
                    .ImporteSpecified = IIf(TipoFactor = "Exento", False, True),
                    .Importe = FormatNumber(Importe, 2),
                    .Base = FormatNumber(Base, 2),
                    .TipoFactor = TipoFactor,
                    .TasaOCuotaSpecified = IIf(TipoFactor = "Exento", False, True),
                    .TasaOCuota = FormatNumber(TasaOCuota, 6)
                 })
        End With


        With cImpuestosDelProducto
            .Traslados = TrasladosDelProducto.ToArray
        End With
    End Sub
    ''' <summary>
    ''' Queues one retention for the next concept. Unlike transfers there is no exempt case, so all
    ''' four values are always set.
    ''' </summary>
    Sub AgregaImpuestoRetenidoDelProducto(Impuesto As String, Base As Double, _
                              Importe As Double, _
                              TasaOCuota As Double, _
                              TipoFactor As String)
        With RetencionesDelProducto
            .Add(New ComprobanteConceptoImpuestosRetencion With {.Impuesto = Impuesto, _
                                        .Importe = FormatNumber(Importe, 2), _
                                        .TipoFactor = TipoFactor, _
                                        .TasaOCuota = FormatNumber(TasaOCuota, 6), _
                                        .Base = FormatNumber(Base, 2)})

        End With
        With cImpuestosDelProducto
            .Retenciones = RetencionesDelProducto.ToArray

        End With
    End Sub
    ''' <summary>
    ''' Adds one concept, takes the queued per-concept taxes, then resets them so the next concept
    ''' starts with none. Importe is computed from the unrounded price: Cantidad 3 and ValorUnitario
    ''' 0.333 give ValorUnitario 0.33 but Importe 0.999, rounded to 1.00.
    ''' </summary>
    Sub AgregaConcepto(ClaveProdServ As String, Cantidad As Double, _
                      ClaveUnidad As String, Unidad As String, _
                       Descripcion As String, ValorUnitario As Double, Optional NoIdentificacion As String = "", Optional Descuento As Double = 0, _
                       Optional NumeroPedimentoAduana As String = "", Optional CuentaPredialNumero As String = "", Optional ComplementoConcepto As ComprobanteConceptoComplementoConcepto = Nothing)
        Dim InformacionAduanera As New List(Of ComprobanteConceptoInformacionAduanera)
        Dim CuentaPredial As New ComprobanteConceptoCuentaPredial
        ' Customs information holds at most one pedimento; when none is given, the array is empty.
        If NumeroPedimentoAduana <> "" Then
            InformacionAduanera.Add(New ComprobanteConceptoInformacionAduanera With {.NumeroPedimento = NumeroPedimentoAduana})
        End If
        ' CuentaPredial is set to Nothing when no number is given.
        If CuentaPredialNumero <> "" Then
            CuentaPredial.Numero = CuentaPredialNumero
        Else
            CuentaPredial = Nothing
        End If
        With Conceptos
            .Add(New ComprobanteConcepto With _
            {.ClaveProdServ = ClaveProdServ,
            .NoIdentificacion = NoIdentificacion,
                .Cantidad = Cantidad,
             .ClaveUnidad = ClaveUnidad,
             .Unidad = Unidad,
             .Descripcion = Descripcion,
             .ValorUnitario = IIf(cComprobante.Moneda = "XXX", FormatNumber(ValorUnitario, 0), FormatNumber(ValorUnitario, 2)),
             .Importe = IIf(cComprobante.Moneda = "XXX", FormatNumber(Cantidad * ValorUnitario, 0), FormatNumber(Cantidad * ValorUnitario, 2)),
             .Descuento = FormatNumber(Descuento, 2),
                .DescuentoSpecified = IIf(Descuento > 0, True, False),
             .InformacionAduanera = InformacionAduanera.ToArray,
            .CuentaPredial = CuentaPredial,
             .ComplementoConcepto = ComplementoConcepto,
             .Impuestos = IIf(cImpuestosDelProducto.Retenciones Is Nothing And cImpuestosDelProducto.Traslados Is Nothing, Nothing, cImpuestosDelProducto)})
            cConceptos = Conceptos.ToArray
            ' A new object is created instead of clearing the old one, because the concept just
            ' added still references the previous object.
            cImpuestosDelProducto = New ComprobanteConceptoImpuestos
            TrasladosDelProducto.Clear()
            RetencionesDelProducto.Clear()
        End With

    End Sub

    ''' <summary>
    ''' Adds an invoice-level retention and recomputes TotalImpuestosRetenidos over all retentions;
    ''' for example, 100.00 and 50.50 give 150.50. The total is flagged as present only when it is
    ''' positive.
    ''' </summary>
    Sub AgregaImpuestoRetenido(Impuesto As String, Importe As Double)
        With Retenciones
            .Add(New ComprobanteImpuestosRetencion With {.Impuesto = Impuesto, _
                                        .Importe = FormatNumber(Importe, 2)})
        End With
        With Me.cImpuestos
            .Retenciones = Retenciones.ToArray
            .TotalImpuestosRetenidos = FormatNumber(Retenciones.Sum(Function(n As ComprobanteImpuestosRetencion) n.Importe), 2)
            .TotalImpuestosRetenidosSpecified = IIf(.TotalImpuestosRetenidos > 0, True, False)
        End With
    End Sub

    ''' <summary>
    ''' Adds an invoice-level transfer. Unlike retentions, the total is flagged as present even when
    ''' it sums to zero.
    ''' </summary>
    Sub AgregaImpuestoTraslado(Impuesto As String, Importe As Double, TasaOCuota As Double, TipoFactor As String)
        With Traslados
            .Add(New ComprobanteImpuestosTraslado With {.Impuesto = Impuesto, _
                                        .Importe = FormatNumber(Importe, 2), _
                                        .TipoFactor = TipoFactor, _
                                        .TasaOCuota = FormatNumber(TasaOCuota, 6)})

        End With
        With Me.cImpuestos
            .Traslados = Traslados.ToArray
            .TotalImpuestosTrasladados = FormatNumber(Traslados.Sum(Function(n As ComprobanteImpuestosTraslado) n.Importe), 2)
            .TotalImpuestosTrasladadosSpecified = True
        End With
    End Sub

    ''' <summary>
    ''' Builds, serializes, seals and validates the invoice into RutaFile. It returns True only when
    ''' sealing produced no error and validation passed; otherwise Errores carries the seal or
    ''' validation text. CadenaOriginal and NoCertificado are filled by SellarXML.
    ''' </summary>
    Function CreaFacturaXML(RutaFile As String, KeyFile As String, Pass As String, CerFile As String, ByRef Errores As String, ByRef CadenaOriginal As String, ByRef NoCertificado As String) As Boolean
        Dim Bien As Boolean = False

        Dim lComprobante As Comprobante
        lComprobante = CreaXML()

        Dim strFile As String
        strFile = RutaFile
        Dim fileDestino As String = strFile
        ' Any existing file is deleted first, and the writer then creates it anew.
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        ' Prefixes are declared on the root only for complements that are present, so the
        ' serialized complements can drop their own declarations.
        Dim name As New XmlSerializerNamespaces
        name.Add("cfdi", "http://www.sat.gob.mx/cfd/3")
        name.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        If mTieneEscuela = True Then
            name.Add("iedu", "http://www.sat.gob.mx/iedu")
        End If
        If mTienePorTerceros = True Then
            name.Add("terceros", "http://www.sat.gob.mx/terceros")
        End If
        If Not cDonatarias.noAutorizacion Is Nothing Then
            name.Add("donat", "http://www.sat.gob.mx/donat")
        End If
        If ImpuestosLocalesTrasladosList.Count <> 0 Or ImpuestosLocalesRetencionesList.Count <> 0 Then
            name.Add("implocal", "http://www.sat.gob.mx/implocal")
        End If
        If cServicioParcial.NumPerLicoAut <> "" Then
            name.Add("servicioparcial", "http://www.sat.gob.mx/servicioparcialconstruccion")
        End If
        If cDatosNotario.NumNotaria <> 0 Then
            name.Add("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        End If
        If Not cDivisas Is Nothing Then
            name.Add("divisas", "http://www.sat.gob.mx/divisas")
        End If
        If mTieneINE = True Then
            name.Add("ine", "http://www.sat.gob.mx/ine")
        End If
        If mTieneLeyenda = True Then
            name.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales")
        End If

        If Not cPagos Is Nothing Then
            name.Add("pago10", "http://www.sat.gob.mx/Pagos")
        End If


        ' The unsealed invoice is written to disk here, and the following steps reopen that file.
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Comprobante))
        serializer.Serialize(writer, lComprobante, name)
        writer.Close()

        ' Each AgregaSchemaLocation* call loads the file, appends its namespace and XSD pair to
        ' schemaLocation and saves it again. This is why these calls come after the writer is
        ' closed.
        If ImpuestosLocalesTrasladosList.Count <> 0 Or ImpuestosLocalesRetencionesList.Count <> 0 Then
            AgregaSchemaLocationImpuestosLocales(strFile)
        End If

        If mTieneEscuela = True Then
            AgregaSchemaLocationEscuela(strFile)
        End If
        If mTienePorTerceros = True Then
            AgregaSchemaLocationTerceros11(strFile)
        End If

        If cServicioParcial.NumPerLicoAut <> "" Then
            AgregaSchemaLocationServicioParcial(strFile)
        End If

        If Not cDonatarias.noAutorizacion Is Nothing Then
            AgregaSchemaLocationDonatarias(strFile)
        End If
        If cDatosNotario.NumNotaria <> 0 Then
            AgregaSchemaLocationNotariosPublicos(strFile)
        End If
        If Not cDivisas Is Nothing Then
            AgregaSchemaLocationDivisas(strFile)
        End If
        If mTieneINE = True Then
            AgregaSchemaLocationINE(strFile)
        End If
        If mTieneLeyenda = True Then
            AgregaSchemaLocationLeyendasFiscales(strFile)
        End If
        If Not cPagos Is Nothing Then
            AgregaSchemaLocationComplementoPago(strFile)
        End If
        ' Sealing and validation work on the in-memory document. The file is overwritten with the
        ' sealed version only when both succeed; otherwise it keeps the unsealed content.
        Dim Doc As XDocument = XDocument.Load(strFile)
        Errores = SellarXML(KeyFile, Pass, CerFile, Doc, CadenaOriginal, NoCertificado)
        If Errores = String.Empty Then
            If Me.ValidaXML(Doc, Errores) = True Then
                Bien = True
                Doc.Save(strFile)
            End If
        End If
        Return Bien
    End Function

    ''' <summary>
    ''' Payroll variant of CreaFacturaXML. It declares only the nomina12, xsi and cfdi prefixes,
    ''' plus the legends prefix when flagged, and it seals and validates the same way.
    ''' </summary>
    Function CreaFacturaXMLNomina12(RutaFile As String, KeyFile As String, Pass As String, CerFile As String, ByRef Errores As String, ByRef CadenaOriginal As String, ByRef NoCertificado As String) As Boolean
        Dim Bien As Boolean = False

        Dim lComprobante As Comprobante
        lComprobante = CreaXML()

        Dim strFile As String
        strFile = RutaFile
        Dim fileDestino As String = strFile
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        name.Add("nomina12", "http://www.sat.gob.mx/nomina12")
        name.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance")
        name.Add("cfdi", "http://www.sat.gob.mx/cfd/3")
        If mTieneLeyenda = True Then
            name.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales")
        End If
        Dim serializer As New Xml.Serialization.XmlSerializer(GetType(Comprobante))
        serializer.Serialize(writer, lComprobante, name)
        writer.Close()

        If ImpuestosLocalesTrasladosList.Count <> 0 Or ImpuestosLocalesRetencionesList.Count <> 0 Then
            AgregaSchemaLocationImpuestosLocales(strFile)
        End If
        ' Added unconditionally, so this method expects Nomina to have been called; ValidaXML adds
        ' the payroll XSD only when cNomina is set.
        AgregaSchemaLocationNomina12(strFile)

        If mTieneLeyenda = True Then
            AgregaSchemaLocationLeyendasFiscales(strFile)
        End If

        Dim Doc As XDocument = XDocument.Load(strFile)
        Errores = SellarXML(KeyFile, Pass, CerFile, Doc, CadenaOriginal, NoCertificado)
        If Errores = String.Empty Then
            If Me.ValidaXML(Doc, Errores) = True Then
                Bien = True
                Doc.Save(strFile)
            End If
        End If
        Return Bien
    End Function

    ''' <summary>
    ''' Sends the file to the stamping service at RutaWS. On a valid answer it fills the ByRef stamp
    ''' data, builds CadenaOriginalSAT, inserts the returned stamp under Complemento, saves the file
    ''' and writes a QR image. Otherwise it returns the service's error list; an empty return means
    ''' success.
    ''' </summary>
    Private Function TimbrarDN(RutaWS As String, UsuarioWS As String, PasswordWS As String, NombreArchivoXML As String, RutaCBB As String, _
                            RFCEmisor As String, RFCReceptor As String, Total As String, ByRef Version As String, _
                            ByRef FechaTimbrado As String, ByRef SelloCFD As String, ByRef NoCertificadoSAT As String, _
                            ByRef SelloSAT As String, ByRef UUID As String, ByRef CadenaOriginalSAT As String) As String
        Dim oWs As New com.facturadorelectronico.app.wsTimbrado
        Dim oXml As New XmlDocument
        Dim Resultado As String = String.Empty
        oWs.Url = RutaWS
        oXml.Load(NombreArchivoXML)
        Dim oNode As XmlNode = oWs.obtenerTimbrado(oXml.OuterXml, UsuarioWS, PasswordWS)

        ' esValido must parse as a Boolean, and the stamp data is read from the attributes of the
        ' response's first child.
        If Boolean.Parse(oNode.Attributes("esValido").Value) Then
            Version = oNode.FirstChild.Attributes("version").Value
            FechaTimbrado = oNode.FirstChild.Attributes("FechaTimbrado").Value
            SelloCFD = oNode.FirstChild.Attributes("selloCFD").Value
            NoCertificadoSAT = oNode.FirstChild.Attributes("noCertificadoSAT").Value
            SelloSAT = oNode.FirstChild.Attributes("selloSAT").Value
            UUID = oNode.FirstChild.Attributes("UUID").Value

            ' Joins the five stamp fields between double pipes: version V, UUID U, date F, seal S
            ' and certificate N give ||V|U|F|S|N||.
            CadenaOriginalSAT = "||" + Version + "|" + UUID + "|" + FechaTimbrado + "|" + SelloCFD + "|" + NoCertificadoSAT + "||"


            ' A new cfdi:Complemento is appended after the root's last child. The stamp then goes
            ' into the first element with that qualified name in document order.
            Dim oElement As XmlElement = oXml.CreateElement("cfdi:Complemento", "http://www.sat.gob.mx/cfd/3")
            Dim oP As XmlNode = oXml.DocumentElement
            oP.InsertAfter(oElement, oP.LastChild)

            Dim oTimbreFiscal As XmlNode = oXml.GetElementsByTagName("cfdi:Complemento")(0)
            oTimbreFiscal.AppendChild(oXml.ImportNode(oNode.FirstChild, True))

            oXml.Save(NombreArchivoXML)

            ' The QR text carries the issuer RFC, receiver RFC, total and UUID as query
            ' parameters, and CrearLogoCBB writes it as a PNG at RutaCBB.
            Dim CbbString As String = "?re=" & RFCEmisor & "&rr=" & RFCReceptor & "&tt=" & Total & "&id=" & UUID
            CrearLogoCBB(CbbString, RutaCBB)
        Else
            ' Each Error element anywhere in the response adds a "codigo - mensaje" line after a
            ' leading line feed.
            Dim sb As New StringBuilder
            sb.Append(vbLf)

            For Each oError As XmlNode In oNode.SelectNodes("//Error")
                sb.Append(oError.Attributes("codigo").Value & " - " & oError.Attributes("mensaje").Value & vbNewLine)
            Next

            Resultado = sb.ToString
        End If

        Return Resultado
    End Function

    ''' <summary>
    ''' Encodes Cadena as a QR code and saves it as a PNG at Ruta. It returns False instead of
    ''' throwing when encoding or saving fails.
    ''' </summary>
    Public Shared Function CrearLogoCBB(Cadena As String, Ruta As String) As Boolean
        Try
            Dim qrCodeEncoder As New MessagingToolkit.QRCode.Codec.QRCodeEncoder()

            Dim barcodeCode As Drawing.Bitmap
            ' Ajustes físicos visuales del código bidimensional
            qrCodeEncoder.QRCodeEncodeMode = MessagingToolkit.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE

            ' Definiendo el tamaño de representación visual (*)
            qrCodeEncoder.QRCodeScale = 4

            ' QRCodeErrorCorrect (L7%, M15%, Q25%, H30%)
            qrCodeEncoder.QRCodeErrorCorrect = MessagingToolkit.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.M

            ' Definiendo la versión del QR (Modelo 1, Modelo 2) // (*)
            qrCodeEncoder.QRCodeVersion = 7

            barcodeCode = qrCodeEncoder.Encode(Cadena, System.Text.Encoding.UTF8())

            barcodeCode.Save(Ruta, System.Drawing.Imaging.ImageFormat.Png)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes every attribute with an empty value except Sello, walking backwards from the last
    ''' attribute. PreviousAttribute is read before removal so the walk can continue afterwards.
    ''' Keeping Sello lets SetAttributeValue in SellarXML fill it at its current position instead of
    ''' appending a new attribute. With includeChildNodes, each descendant is cleaned as well;
    ''' Descendants already covers every depth, so the inner calls do not recurse again.
    ''' </summary>
    Private Function RemoveAllemptys(el As XElement, Optional includeChildNodes As Boolean = False) As XElement
        Dim lattr As XAttribute = el.LastAttribute
        While Not (lattr Is Nothing)
            Dim prev As XAttribute = lattr.PreviousAttribute
            If lattr.Value = "" Then
                ' The XName is compared with a string, which matches only an attribute named Sello
                ' that has no namespace.
                If lattr.Name <> "Sello" Then
                    lattr.Remove()
                End If
            End If
            lattr = prev
        End While

        If includeChildNodes = True Then
            For Each elchild As XElement In el.Descendants()
                RemoveAllemptys(elchild)
            Next

        End If
        Return el
    End Function
    ''' <summary>
    ''' Validates the document against cfdv33.xsd plus the XSD of each complement present, all
    ''' loaded from the XSD folder of DirectorioDeTrabajo. Any error or warning makes it return
    ''' False, with the collected messages in Errores; when the document is valid, Errores is left
    ''' unchanged.
    ''' </summary>
    Function ValidaXML(ByVal xml As XDocument, ByRef Errores As String, Optional xsdNameSpace As String = "") As Boolean
        Dim bien As Boolean = True

        Dim vSettings As New XmlReaderSettings
        ' xsdNameSpace only sets the target namespace for cfdv33.xsd; an empty value falls back to
        ' the CFDI 3 namespace.
        If String.IsNullOrEmpty(xsdNameSpace) Then
            xsdNameSpace = "http://www.sat.gob.mx/cfd/3"
        End If
        Dim Path As String = Me.DirectorioDeTrabajo
        Dim vNSAddress As String = ""
        vNSAddress = IO.Path.Combine(Path, "XSD\cfdv33.xsd")
        vSettings.Schemas.Add(xsdNameSpace, vNSAddress)

        If ImpuestosLocalesTrasladosList.Count <> 0 Or ImpuestosLocalesRetencionesList.Count <> 0 Then
            Dim vNSAddressImpuestosLocales As String = IO.Path.Combine(Path, "XSD\implocal.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/implocal", vNSAddressImpuestosLocales)
        End If

        If mTieneEscuela = True Then
            Dim vNSAddressEscuela As String = IO.Path.Combine(Path, "XSD\iedu.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/iedu", vNSAddressEscuela)
        End If

        If mTienePorTerceros = True Then
            Dim vNSAddressTerceros As String = IO.Path.Combine(Path, "XSD\terceros11.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/terceros", vNSAddressTerceros)
        End If

        If cServicioParcial.NumPerLicoAut <> "" Then
            Dim vNSAddressServicio As String = IO.Path.Combine(Path, "XSD\servicioparcialconstruccion.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/servicioparcialconstruccion", vNSAddressServicio)
        End If

        If cDonatarias.noAutorizacion <> "" Then
            Dim vNSAddressDonatarias As String = IO.Path.Combine(Path, "XSD\donat11.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/donat", vNSAddressDonatarias)
        End If
        If cDatosNotario.NumNotaria <> 0 Then
            Dim vNSAddressNotarios As String = IO.Path.Combine(Path, "XSD\notariospublicos.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/notariospublicos", vNSAddressNotarios)
        End If
        If Not cDivisas Is Nothing Then
            Dim vNSAddressDivisas As String = IO.Path.Combine(Path, "XSD\Divisas.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/divisas", vNSAddressDivisas)
        End If
        If mTieneINE = True Then
            Dim vNSAddressINE As String = IO.Path.Combine(Path, "XSD\ine11.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/ine", vNSAddressINE)
        End If
        If mTieneLeyenda = True Then
            Dim vNsaddressLeyendas As String = IO.Path.Combine(Path, "XSD\leyendasFisc.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/leyendasFiscales", vNsaddressLeyendas)
        End If
        If Not cNomina Is Nothing Then
            Dim NsAddressNomina As String = IO.Path.Combine(Path, "XSD\nomina12.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/nomina12", NsAddressNomina)
        End If
        If Not cPagos Is Nothing Then
            Dim vNSAddressPagos As String = IO.Path.Combine(Path, "XSD\Pagos10.xsd")
            vSettings.Schemas.Add("http://www.sat.gob.mx/Pagos", vNSAddressPagos)
        End If


        vSettings.ValidationType = ValidationType.Schema
        ' Warnings are routed to the same handler, so a warning alone is enough to fail
        ' validation.
        vSettings.ValidationFlags = XmlSchemaValidationFlags.ReportValidationWarnings
        AddHandler vSettings.ValidationEventHandler, AddressOf settings_ValidationEventHandler
        ' The document is saved to a temporary file and read back through a validating reader. The
        ' empty loop only drives the reader so that every node is checked.
        Dim temp As String = IO.Path.GetTempFileName
        xml.Save(temp)
        TotErrores.Clear()
        Using vReader As XmlReader = XmlReader.Create(temp, vSettings)
            Do While vReader.Read
            Loop
        End Using
        If TotErrores.ToString <> "" Then
            bien = False
            Errores = TotErrores.ToString
        End If
        If System.IO.File.Exists(temp) = True Then
            System.IO.File.Delete(temp)
        End If
        Return bien
    End Function
    ''' <summary>
    ''' Appends each message on its own line; the sender is ignored.
    ''' </summary>
    Private Sub settings_ValidationEventHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        TotErrores.Append(e.Message + vbNewLine)
    End Sub

    ''' <summary>
    ''' Produces the original string by applying the XSLT at fileXSLT. RemoveAllemptys works on the
    ''' document's own root, so empty attributes are removed from XMLstring itself. The root is
    ''' written to one temporary file and transformed into another; the output is then read as text
    ''' and both files are deleted.
    ''' </summary>
    Public Function GetCadenaOriginal(XMLstring As XDocument, fileXSLT As String) As String
        Dim elem As XElement = XMLstring.Root
        elem = RemoveAllemptys(elem, True)
        Dim tempFile As String = Path.GetTempFileName
        Dim salida As String = Path.GetTempFileName
        elem.Save(tempFile)
        Dim myXslTrans As System.Xml.Xsl.XslCompiledTransform = New Xsl.XslCompiledTransform()
        myXslTrans.Load(fileXSLT)
        myXslTrans.Transform(tempFile, salida)
        myXslTrans = Nothing

        Dim sr1 As StreamReader = New StreamReader(salida)
        Dim Cadena As String = sr1.ReadToEnd
        sr1.Close()
        System.IO.File.Delete(salida)
        System.IO.File.Delete(tempFile)
        fileXSLT = Nothing
        salida = Nothing
        tempFile = Nothing
        myXslTrans = Nothing
        sr1.Dispose()
        Return Cadena
    End Function
    ''' <summary>
    ''' Uses xslt\nomina11.xslt from the working directory instead of the 3.3 template.
    ''' </summary>
    Public Function GetCadenaOriginalNomina(XMLstring As XDocument) As String
        Dim XSLT As String = IO.Path.Combine(DirectorioDeTrabajo, "xslt\nomina11.xslt")
        Return GetCadenaOriginal(XMLstring, XSLT)

    End Function
    ''' <summary>
    ''' Delegates to opensslkey with the key path and password and returns its result unchanged.
    ''' </summary>
    Public Function DevuelveXMLKeyBase64(KeyFile As String, Pass As String) As String
        Return opensslkey.DevuelveDecodeDERKey(KeyFile, Pass)
    End Function
    Public Function DevuelveLlavePrivadaBaseXML(KeyFile As String, Pass As String) As String
        Return opensslkey.DevuelveXMLDeLlavePrivada(KeyFile, Pass)

    End Function

    ''' <summary>
    ''' Returns an empty string when Chilkat can load the file as an encrypted PKCS#8 key with Pass,
    ''' otherwise a fixed error text. The key is not checked against any certificate.
    ''' </summary>
    Public Function ValidaKey(KeyFile As String, Pass As String) As String
        Dim oPriv As New PrivateKey
        Dim Bien As Boolean
        ValidaKey = ""
        Bien = oPriv.LoadPkcs8EncryptedFile(KeyFile, Pass)
        If Bien = False Then
            ValidaKey = "Error verifique el password y el archivo key"
        End If
        oPriv = Nothing
    End Function

    ''' <summary>
    ''' Returns a pipe-separated status and detail: OK with the subject country, an expiry text with
    ''' ValidTo, a load failure with nothing after the pipe, or the exception text followed by a
    ''' pipe.
    ''' </summary>
    Public Function DatosCer(cerfile As String) As String
        Dim ActioRegresa As String = ""
        Dim oCert As New Chilkat.Cert

        Try

            If oCert.LoadFromFile(cerfile) = False Then
                ActioRegresa = "No fue posible leer el certificado|"
            ElseIf oCert.Expired = True Then
                ActioRegresa = "El Certificado ya está Caducado|" & oCert.ValidTo
            Else
                ActioRegresa = "OK|" & oCert.SubjectC
            End If
            oCert = Nothing
            Return ActioRegresa
        Catch ex As Exception
            ActioRegresa = ex.ToString & "|"
            Return ActioRegresa
        End Try

    End Function

    ''' <summary>
    ''' Returns an empty string for a certificate that loads and has not expired; otherwise it
    ''' returns Chilkat's error text or an expiry message with ValidTo.
    ''' </summary>
    Public Function ValidaCer(cerfile As String) As String
        Dim Errores As String = ""
        Dim oCert As New Chilkat.Cert
        If oCert.LoadFromFile(cerfile) = False Then
            Errores = oCert.LastErrorText
        End If

        If oCert.Expired = True Then
            Errores = "El Certificado ya está Caducado: " & oCert.ValidTo
        End If

        oCert = Nothing

        Return Errores
    End Function

    ''' <summary>
    ''' Returns ValidTo. When the file cannot be loaded or an exception occurs, it returns the
    ''' default Date (Nothing), which equals Date.MinValue.
    ''' </summary>
    Public Function CaducaCer(cerfile As String) As Date
        Try
            Dim oCert As New Chilkat.Cert
            If oCert.LoadFromFile(cerfile) = False Then Return Nothing
            CaducaCer = oCert.ValidTo
            oCert = Nothing
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Rewrites Chilkat's XML error log from a failed key load, emptying the path and Username
    ''' elements so the returned text carries neither the file path nor the user name. Input that is
    ''' not XML yields "Error Formateado" plus the parse message.
    ''' </summary>
    Private Function RegresaErrorFormateado(cadena As String) As String
        Dim oXML As New XmlDocument
        Try
            RegresaErrorFormateado = ""
            oXML.LoadXml(cadena)
            Dim xnList As XmlNodeList = oXML.SelectNodes("/ChilkatLog/LoadPkcs8EncryptedFile/path")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            xnList = oXML.SelectNodes("/ChilkatLog/LoadPkcs8EncryptedFile/Username")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            Dim Cadenareg As String = oXML.OuterXml.ToString()
            oXML = Nothing
            Return Cadenareg
        Catch ex As Exception
            Return ("Error Formateado " & ex.Message.ToString)
        End Try
        Exit Function
    End Function


    ''' <summary>
    ''' Applies the same treatment to a failed certificate load, also emptying the local file path,
    ''' working directory and Windows path entries under createFromFile/loadFileX.
    ''' </summary>
    Private Function RegresaErrorFormateadoCERT(cadena As String) As String
        Dim oXML As New XmlDocument
        Try
            RegresaErrorFormateadoCERT = ""
            oXML.LoadXml(cadena)
            Dim xnList As XmlNodeList = oXML.SelectNodes("/ChilkatLog/LoadFromFile/path")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            xnList = oXML.SelectNodes("/ChilkatLog/LoadFromFile/Username")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            xnList = oXML.SelectNodes("/ChilkatLog/LoadFromFile/createFromFile/loadFileX/localFilePath")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            xnList = oXML.SelectNodes("/ChilkatLog/LoadFromFile/createFromFile/loadFileX/currentWorkingDirectory")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            xnList = oXML.SelectNodes("/ChilkatLog/LoadFromFile/createFromFile/loadFileX/localWindowsFilePath")
            For Each xn As XmlNode In xnList
                If (Not (xn) Is Nothing) Then
                    xn.RemoveAll()
                End If
            Next
            Dim Cadenareg As String = oXML.OuterXml.ToString()
            oXML = Nothing
            Return Cadenareg
        Catch ex As Exception
            Return "Error Formateado " & ex.Message.ToString
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' Seals the document in place and returns an empty string, or the first error text.
    ''' AgregaCertificado writes NoCertificado and Certificado before the original string is built,
    ''' because that string is derived from the document's attributes. The string is then signed
    ''' with the PKCS#8 key and the signature becomes Sello. Finally, the certificate's public key
    ''' verifies the signature.
    ''' </summary>
    Private Function SellarXML(KeyFile As String, Pass As String, CerFile As String, ByRef XMLstring As XDocument, ByRef CadOriginal As String, ByRef Ncer As String) As String
        SellarXML = String.Empty
        SellarXML = AgregaCertificado(CerFile, XMLstring, Ncer)
        If SellarXML <> String.Empty Then
            Return SellarXML
        End If

        Dim Path As String = Me.DirectorioDeTrabajo
        Dim XSLT As String = IO.Path.Combine(Path, "xslt\cadenaoriginal_3_3.xslt")
        Dim CadenaOriginal As String = Me.GetCadenaOriginal(XMLstring, XSLT)
        CadOriginal = CadenaOriginal
        Me._CadenaOriginal = CadOriginal
        ' SHA-256 is chosen when the current year is at or past the threshold, MD5 otherwise.
        Dim Algoritmo As String = "md-5"
        Dim anio As Integer = Year(Now())
        If anio >= 2011 Then
            Algoritmo = "SHA-256"
        End If

        Dim Bien As Boolean
        ' Carga la llave privada cifrada PKCS8 (tanto DER como formato PEM)
        Dim oPriv As New PrivateKey
        ' On a wrong password or file, the Chilkat error log is returned with the paths and user
        ' name removed.
        Bien = oPriv.LoadPkcs8EncryptedFile(KeyFile, Pass)
        If Bien = False Then
            SellarXML = RegresaErrorFormateado(oPriv.LastErrorXml)
            Return SellarXML
        End If
        Dim Privatekeyxml As String
        ' The key is exported as XML so it can be imported into the Rsa object used for signing.
        Privatekeyxml = oPriv.GetXml

        Dim oRsa As New Rsa
        Bien = oRsa.UnlockComponent("CHILKAT_UNLOCK_CODE")
        If Bien = False Then
            ' A fixed substring is removed from the error text before it is returned; the later
            ' Rsa failures do the same.
            SellarXML = oRsa.LastErrorText.Replace("equipo.example:operador", "")
            Return SellarXML
        End If

        Bien = oRsa.ImportPrivateKey(Privatekeyxml)
        If Bien = False Then
            SellarXML = oRsa.LastErrorText.Replace("equipo.example:operador", "")
            Return SellarXML
        End If

        ' UTF-8 input, Base64 output and big-endian byte order produce the signature in the form
        ' written into Sello.
        oRsa.Charset = "utf-8"
        oRsa.EncodingMode = "base64"
        oRsa.LittleEndian = False
        Dim oCert As New Chilkat.Cert
        Bien = oCert.LoadFromFile(CerFile)
        If Bien = False Then
            SellarXML = RegresaErrorFormateadoCERT(oCert.LastErrorXml)
            Return SellarXML
        End If
        Dim selloDigital As String
        selloDigital = oRsa.SignStringENC(CadenaOriginal, Algoritmo)

        Me._SelloDigital = selloDigital

        ' Sello is set after the original string was computed, so the signed string cannot contain
        ' the seal value.
        XMLstring.Root.SetAttributeValue("Sello", selloDigital)
        Dim elem As XElement = XMLstring.Root
        ' Strips empty attributes again, this time across the sealed document.
        elem = RemoveAllemptys(XMLstring.Root, True)

        Dim oPub As PublicKey
        oPub = oCert.ExportPublicKey
        Dim oRsa1 As New Rsa
        ' The signature is checked with the certificate's public key, not the private key, so a
        ' key and certificate that do not belong together fail here.
        Bien = oRsa1.ImportPublicKey(oPub.GetXml)
        If Bien = False Then
            SellarXML = oRsa1.LastErrorText.Replace("equipo.example:operador", "")
            Return SellarXML
        End If

        oRsa1.Charset = "utf-8"
        oRsa.EncodingMode = "base64"
        oRsa1.LittleEndian = False
        Bien = oRsa1.VerifyStringENC(CadenaOriginal, Algoritmo, selloDigital)
        If Bien = False Then
            SellarXML = oRsa1.LastErrorText.Replace("equipo.example:operador", "")
            Return SellarXML
        End If

        KeyFile = Nothing
        CerFile = Nothing
        Pass = Nothing
        oPriv = Nothing
        oRsa = Nothing
        oRsa1 = Nothing
        oPub = Nothing
        Algoritmo = Nothing
        oCert.Dispose()
        elem = Nothing
    End Function

    ''' <summary>
    ''' Appends a deep import of Nodo's first child to the first cfdi:Complemento in the file and
    ''' saves it; returns an empty string or the exception message. The lookup uses the qualified
    ''' name, so it depends on the cfdi prefix used when the invoice was written.
    ''' </summary>
    Function AgregaNodoTimbreFiscal(Nodo As XmlNode, RutaArchivoXML As String) As String
        Try
            AgregaNodoTimbreFiscal = ""

            Dim oXML2 As New XmlDocument
            oXML2.Load(RutaArchivoXML)


            Dim oTimbreFiscal As XmlNode = oXML2.GetElementsByTagName("cfdi:Complemento")(0)
            oTimbreFiscal.AppendChild(oXML2.ImportNode(Nodo.FirstChild, True))

            oXML2.Save(RutaArchivoXML)

        Catch ex As Exception
            Return ex.Message.ToString
        End Try
    End Function

    ''' <summary>
    ''' Parses the stamp response text as an XML fragment, appends its first node to the first
    ''' cfdi:Complemento of the file, then saves. The parser context predeclares the xsi prefix, so
    ''' a fragment that uses xsi: without declaring it still parses. Returns an empty string or the
    ''' exception message.
    ''' </summary>
    Function AgregaNodoTimbreFiscalString(strNodoTimbre As String, RutaArchivoXML As String) As String
        Try
            AgregaNodoTimbreFiscalString = ""
            Dim oXML2 As New XmlDocument
            oXML2.Load(RutaArchivoXML)
            Dim nt As NameTable = New NameTable

            ' Uso el gestor para nombres de espacio
            Dim nsmgr As New XmlNamespaceManager(nt)

            nsmgr.AddNamespace("xsi", "http://www.w3.org/2001/XMLSchema-instance")

            ' Uso el manejador para leer el fichero
            Dim xmlFrag As String = strNodoTimbre
            Dim oSettings As New XmlReaderSettings
            oSettings.ConformanceLevel = ConformanceLevel.Fragment

            ' Uso el ParserContext para especificar los espacios de nombre.
            Dim parser As XmlParserContext = Nothing
            parser = New XmlParserContext(Nothing, nsmgr, "", XmlSpace.None)
            Dim ReaderStrings As XmlReader = Nothing
            ReaderStrings = XmlReader.Create(New StringReader(xmlFrag), oSettings, parser)
            Dim Desde As New XmlDocument
            Desde.Load(ReaderStrings)


            Dim oTimbreFiscal As XmlNode = oXML2.GetElementsByTagName("cfdi:Complemento")(0)
            oTimbreFiscal.AppendChild(oXML2.ImportNode(Desde.FirstChild, True))

            oXML2.Save(RutaArchivoXML)
            Desde = Nothing
            oXML2 = Nothing
        Catch ex As Exception
            Return ex.Message.ToString
        End Try
    End Function

    ''' <summary>
    ''' Parses the string into a new XmlDocument and returns it as the node; empty or
    ''' whitespace-only input throws ArgumentNullException. With no resolver, external references in
    ''' the text are not fetched.
    ''' </summary>
    Public Shared Function XmlStringToXmlNode(xmlInputString As String) As XmlNode
        If String.IsNullOrEmpty(xmlInputString.Trim()) Then
            Throw New ArgumentNullException("xmlInputString")
        End If

        Dim doc As XmlDocument = New XmlDocument()
        doc.XmlResolver = Nothing

        Using sReader As System.IO.StringReader = New System.IO.StringReader(xmlInputString)
            doc.Load(sReader)
        End Using

        Return (doc)
    End Function

    ''' <summary>
    ''' Loads the certificate and decodes its hexadecimal serial two digits at a time into
    ''' characters, which are written as NoCertificado. The Base64 DER body, without line breaks, is
    ''' written as Certificado. For serial "3330", the pairs 33 and 30 give "30". Returns Chilkat's
    ''' error text when the file cannot be loaded.
    ''' </summary>
    Private Function AgregaCertificado(CerFile As String, ByRef XMLstring As XDocument, ByRef NoCer As String) As String
        Dim oCert As New Chilkat.Cert
        AgregaCertificado = String.Empty
        Dim Bien As Boolean
        Bien = oCert.LoadFromFile(CerFile)
        If Bien = False Then
            AgregaCertificado = oCert.LastErrorText
            Return AgregaCertificado
        End If
        Dim sn As Object = oCert.SerialNumber
        Dim c As String = ""
        Dim c1 As String = ""
        Dim i As Object
        For i = 1 To Len(sn) Step 2
            c = Chr(Val("&H" & Mid(sn, i, 2)))
            c1 = c1 & c
        Next
        sn = c1
        NoCer = c1
        XMLstring.Root.SetAttributeValue("NoCertificado", c1)
        XMLstring.Root.SetAttributeValue("Certificado", oCert.GetEncoded.Replace(vbCrLf, ""))
        sn = Nothing
        c = Nothing
        c1 = Nothing
        i = Nothing
    End Function

    ''' <summary>
    ''' Returns the certificate body as one Base64 line, or Chilkat's error text in the same string
    ''' when loading fails.
    ''' </summary>
    Public Function DevuelveCertificado(CerFile As String) As String
        Dim oCert As New Chilkat.Cert
        DevuelveCertificado = String.Empty
        Dim Bien As Boolean
        Bien = oCert.LoadFromFile(CerFile)
        If Bien = False Then
            DevuelveCertificado = oCert.LastErrorText
            Return DevuelveCertificado
        End If
        DevuelveCertificado = oCert.GetEncoded.Replace(vbCrLf, "")
    End Function

    ''' <summary>
    ''' Fills the certificate number, RFC and validity dates; returns 0 on success and 1 on a load
    ''' failure or exception. RFC is taken from the OID.2.5.4.45 part of the subject, up to the
    ''' first slash: "OID.2.5.4.45=AAA000000AA0 / BBB000000BB0" gives "AAA000000AA0". RFC is left
    ''' unchanged when that part is missing.
    ''' </summary>
    Function datosCertificado(ByRef RFC As String, ByRef NumCertificado As String _
                              , ByRef Validfrom As String, ByRef ValidTo As String, cerFile As String) As Integer
        Dim oCert As New Chilkat.Cert
        Dim sn As String
        Dim c As String = ""

        Try
            If oCert.LoadFromFile(cerFile) = False Then
                datosCertificado = 1
                Exit Function
            End If
            NumCertificado = ""
            sn = oCert.SerialNumber
            ' Uses the same pairwise hex decoding of the serial as AgregaCertificado.
            For i As Long = 1 To Len(sn) Step 2
                c = Chr(Val("&H" & Mid(sn, i, 2)))
                NumCertificado &= c
            Next
            Dim DNs() As String = oCert.SubjectDN.Split(",")
            For i As Integer = 0 To DNs.Length - 1
                Dim DN() As String = DNs(i).Split("=")
                If Trim(DN(0)) = "OID.2.5.4.45" Then
                    Dim rs() As String = DN(1).Split("/")
                    RFC = Trim(rs(0))
                    Exit For
                End If
            Next
            Validfrom = oCert.ValidFrom
            ValidTo = oCert.ValidTo
            Return 0
        Catch ex As Exception
            Return 1
        End Try
    End Function
    ''' <summary>
    ''' Returns the decoded serial as AgregaCertificado does, "error" when the file cannot be
    ''' loaded, or an "Error:" text with ValidTo when the certificate has expired.
    ''' </summary>
    Public Function DevuelveNoCertificado(cerFile As String) As String
        Dim c As String = ""
        Dim c1 As String = ""

        Dim i As Long
        Dim oCert As New Chilkat.Cert
        DevuelveNoCertificado = String.Empty
        Dim Bien As Boolean
        Bien = oCert.LoadFromFile(cerFile)
        If Bien = False Then
            DevuelveNoCertificado = "error"
            Exit Function
        End If
        If oCert.Expired = True Then
            DevuelveNoCertificado = "Error: El Certificado ya está Caducado: " & oCert.ValidTo
            Exit Function
        End If
        Dim sn As String = oCert.SerialNumber
        For i = 1 To Len(sn) Step 2
            c = Chr(Val("&H" & Mid(sn, i, 2)))
            c1 = c1 & c
        Next
        sn = c1
        DevuelveNoCertificado = c1
        sn = Nothing
        c = Nothing
        c1 = Nothing
    End Function


    ''' <summary>
    ''' Sets the donations data with version 1.1; a non-empty noAutorizacion switches the complement
    ''' on.
    ''' </summary>
    Public Sub AgregaComplementoDonataria(noAutorizacion As String, fechaAutorizacion As Date, leyenda As String)
        With cDonatarias
            .version = "1.1"
            .noAutorizacion = noAutorizacion
            .fechaAutorizacion = fechaAutorizacion
            .leyenda = leyenda
        End With

    End Sub

    ''' <summary>
    ''' Returns the donations element as an array, with the legends element added when flagged.
    ''' Returns Nothing when there is no authorization number.
    ''' </summary>
    Private Function AgregaNodoDonatarias() As Object
        Dim oDoc As New XmlDocument
        Try
            With cDonatarias
                If .noAutorizacion = "" Then Return Nothing
                Dim filename As String = SerializarDonataria(cDonatarias)
                oDoc.Load(filename)
                If System.IO.File.Exists(filename) Then
                    System.IO.File.Delete(filename)
                End If
            End With
        Catch ex As Exception

        End Try

        ' Removes the element's own xmlns:donat declaration; the element keeps its namespace, and
        ' the invoice root declares the same prefix.
        oDoc.GetElementsByTagName("donat:Donatarias")(0).Attributes.RemoveNamedItem("xmlns:donat")

        Dim lcomplemento As New List(Of XmlElement)

        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas)
        End If
        Return lcomplemento.ToArray

    End Function

    ''' <summary>
    ''' Serializes the donations data to a temporary file, reloads it and returns its root element
    ''' for CreaXML's complement list.
    ''' </summary>
    Private Function DevuelveNodoDonatarias() As XmlElement
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarDonataria(cDonatarias)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("donat:Donatarias")(0).Attributes.RemoveNamedItem("xmlns:donat")

        Return oDoc.DocumentElement
    End Function

    ''' <summary>
    ''' GetTempFileName creates the file, so it is deleted before the writer recreates it. The path
    ''' is returned for the caller to load and delete, and the namespaces object gives the root the
    ''' donat prefix.
    ''' </summary>
    Private Function SerializarDonataria(donataria As Donatarias) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("donat", "http://www.sat.gob.mx/donat")
        serializer = New XmlSerializer(GetType(Donatarias))
        serializer.Serialize(writer, donataria, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function


    ''' <summary>
    ''' Appends the donations namespace and XSD pair to the root's schemaLocation, located by local
    ''' name, and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationDonatarias(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocDonatarias As String = "http://www.sat.gob.mx/donat http://www.sat.gob.mx/sitio_internet/cfd/donat/donat11.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocDonatarias)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Creates the payroll complement from the given parts. TotalPercepciones is the sum of the
    ''' three perception totals (1000 in wages plus 500 in severance give 1500) and is emitted only
    ''' when positive. TotalDeducciones likewise adds other deductions and withheld taxes.
    ''' OtrosPagos and Incapacidades must be lists, possibly empty, because their Count is read.
    ''' </summary>
    Public Sub Nomina(TipoNomina As c_TipoNomina, FechaPago As Date, FechaInicialPago As Date, FechaFinalPago As Date, NumDiasPagados As Double, _
                    Emisor As NominaEmisor, Receptor As NominaReceptor, Percepciones As NominaPercepciones, OtrosPagos As List(Of NominaOtroPago), Deducciones As NominaDeducciones, _
                        Incapacidades As List(Of NominaIncapacidad))

        cNomina = New Nomina
        With cNomina
            .Version = "1.2"
            .TipoNomina = TipoNomina
            .FechaPago = FechaPago
            .FechaInicialPago = FechaInicialPago
            .FechaFinalPago = FechaFinalPago
            .NumDiasPagados = NumDiasPagados
            If Percepciones.TotalJubilacionPensionRetiro + Percepciones.TotalSeparacionIndemnizacion + Percepciones.TotalSueldos > 0 Then
                .TotalPercepciones = Percepciones.TotalJubilacionPensionRetiro + Percepciones.TotalSeparacionIndemnizacion + Percepciones.TotalSueldos
                .TotalPercepcionesSpecified = True
            Else : .TotalPercepcionesSpecified = False
            End If
            If Deducciones.TotalOtrasDeducciones + Deducciones.TotalImpuestosRetenidos > 0 Then
                .TotalDeducciones = Deducciones.TotalOtrasDeducciones + Deducciones.TotalImpuestosRetenidos
                .TotalDeduccionesSpecified = True
            Else : .TotalDeduccionesSpecified = False
            End If
            .Emisor = Emisor
            .Receptor = Receptor
            .Percepciones = Percepciones
            ' When other payments are present, their array is kept even if the amounts sum to
            ' zero; in that case the total is left out.
            If OtrosPagos.Count > 0 Then
                If OtrosPagos.Sum(Function(n As NominaOtroPago) n.Importe) > 0 Then
                    .TotalOtrosPagos = OtrosPagos.Sum(Function(n As NominaOtroPago) n.Importe)
                    .TotalOtrosPagosSpecified = True
                Else : .TotalOtrosPagosSpecified = False
                End If

                .OtrosPagos = OtrosPagos.ToArray()
            Else
                .TotalOtrosPagos = 0
                .TotalOtrosPagosSpecified = False
                .OtrosPagos = Nothing
            End If
            ' Deducciones is dropped when it holds no Deduccion entries, even though its totals
            ' were counted above.
            If Deducciones.Deduccion.Count > 0 Then
                .Deducciones = Deducciones
            Else
                .Deducciones = Nothing
            End If
            If Incapacidades.Count > 0 Then
                .Incapacidades = Incapacidades.ToArray
            Else
                .Incapacidades = Nothing
            End If

        End With
    End Sub

    ''' <summary>
    ''' Appends the payroll pair to schemaLocation; CreaFacturaXMLNomina12 calls this on every
    ''' build.
    ''' </summary>
    Private Sub AgregaSchemaLocationNomina12(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocNomina As String = "http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocNomina)
        doc.Save(cfdi)
    End Sub


    ''' <summary>
    ''' Returns the payroll element in array form, with the legends element added when flagged.
    ''' </summary>
    Private Function AgregaNodoNomina12() As Object
        Dim oDoc As New XmlDocument
        Try
            Dim filename As String = SerializarNomina12(cNomina)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("nomina12:Nomina")(0).Attributes.RemoveNamedItem("xmlns:nomina12")

        Dim lcomplemento As New List(Of XmlElement)
        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas())
        End If

        Return lcomplemento.ToArray
    End Function

    ''' <summary>
    ''' Serializes cNomina and returns its root without the local xmlns:nomina12 declaration.
    ''' </summary>
    Private Function DevuelveNodoNominas() As XmlElement
        Dim oDoc As New XmlDocument

        Try

            Dim filename As String = SerializarNomina12(cNomina)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("nomina12:Nomina")(0).Attributes.RemoveNamedItem("xmlns:nomina12")

        Return oDoc.DocumentElement

    End Function
    ''' <summary>
    ''' Temporary-file serializer for the payroll data, using the nomina12 prefix.
    ''' </summary>
    Private Function SerializarNomina12(nomina As Nomina) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("nomina12", "http://www.sat.gob.mx/nomina12")
        serializer = New XmlSerializer(GetType(Nomina))
        serializer.Serialize(writer, nomina, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function

    ''' <summary>
    ''' Queues one related document for the next AgregaPago. TipoCambioDR is emitted only above 1
    ''' and each of the three amounts only when positive, so a remaining balance of 0 leaves
    ''' ImpSaldoInsoluto out.
    ''' </summary>
    Public Sub AgregaPagoImpuestoDoctoRelacionado(IdDocumento As String, Serie As String, Folio As String, MonedaDR As String, TipoCambioDR As Double, MetodoDePagoDR As String, NumParcialidad As String, _
                                            ImpSaldoAnt As Double, ImpPagado As Double, ImpSaldoInsoluto As Double)
        With PagosImpuestosDoctoRelacionado
            .Add(New PagosPagoDoctoRelacionado With {.IdDocumento = IdDocumento,
                                                    .Serie = Serie, _
                                                    .Folio = Folio,
                                                    .MonedaDR = MonedaDR,
                                                    .TipoCambioDR = FormatNumber(TipoCambioDR, 2),
                                                    .TipoCambioDRSpecified = IIf(TipoCambioDR > 1, True, False),
                                                    .MetodoDePagoDR = MetodoDePagoDR,
                                                    .NumParcialidad = NumParcialidad,
                                                    .ImpSaldoAnt = FormatNumber(ImpSaldoAnt, 2),
                                                    .ImpSaldoAntSpecified = IIf(ImpSaldoAnt > 0, True, False),
                                                    .ImpPagado = FormatNumber(ImpPagado, 2),
                                                    .ImpPagadoSpecified = IIf(ImpPagado > 0, True, False),
                                                    .ImpSaldoInsoluto = FormatNumber(ImpSaldoInsoluto, 2),
                                                    .ImpSaldoInsolutoSpecified = IIf(ImpSaldoInsoluto > 0, True, False)})

        End With
    End Sub
    ''' <summary>
    ''' Queues a payment-level retention for the next AgregaPago.
    ''' </summary>
    Public Sub AgregaPagoImpuestoRetenido(Impuesto As String, Importe As Double)
        With PagosImpuestosRetencion
            .Add(New PagosPagoImpuestosRetencion With {.Impuesto = Impuesto,
                                                       .Importe = FormatNumber(Importe, 2)
                                                       })
        End With

    End Sub
    ''' <summary>
    ''' Queues a payment-level transfer for the next AgregaPago, with the rate rounded to six
    ''' decimals.
    ''' </summary>
    Public Sub AgregaPagoImpuestoTraslado(Impuesto As String, Importe As Double, TasaOCuota As Double, TipoFactor As String)
        With PagosImpuestosTraslado
            .Add(New PagosPagoImpuestosTraslado With {.Impuesto = Impuesto,
                                                    .Importe = FormatNumber(Importe, 2),
                                                       .TipoFactor = TipoFactor,
                                                       .TasaOCuota = FormatNumber(TasaOCuota, 6)})

        End With
    End Sub
    ''' <summary>
    ''' Builds one payment from its arguments and the queued taxes and documents. It then rebuilds
    ''' cPagos (version 1.0) from every payment so far and clears the queues. The first call makes
    ''' cPagos non-Nothing, which turns on the payments complement, its prefix, its schemaLocation
    ''' and its XSD.
    ''' </summary>
    Public Sub AgregaPago(FechaPago As Date, FormaDePagoP As String, MonedaP As String, TipoCambioP As Double, Monto As Double, _
                    NumOperacion As String, RfcEmisorCtaOrd As String, CtaOrdenante As String, RfcEmisorCtaBen As String, CtaBeneficiario As String, Optional NomBancoOrdExt As String = "", Optional TipoCadPago As String = "", Optional CertPago As String = "", _
            Optional CadPago As String = "", Optional SelloPago As String = "")
        Dim Impuestos As New PagosPagoImpuestos
        Dim ImpuestosList As New List(Of PagosPagoImpuestos)
        ' Empty queues become Nothing rather than empty arrays.
        Impuestos.Retenciones = IIf(PagosImpuestosRetencion.Count = 0, Nothing, PagosImpuestosRetencion.ToArray)
        Impuestos.Traslados = IIf(PagosImpuestosTraslado.Count = 0, Nothing, PagosImpuestosTraslado.ToArray)
        ' Totals are summed from the queued amounts, which are already rounded to two decimals,
        ' and are emitted only when positive.
        If PagosImpuestosRetencion.Count = 0 Then
            Impuestos.TotalImpuestosRetenidos = 0
        Else : Impuestos.TotalImpuestosRetenidos = FormatNumber(Impuestos.Retenciones.Sum(Function(n As PagosPagoImpuestosRetencion) n.Importe), 2)
        End If

        Impuestos.TotalImpuestosRetenidosSpecified = IIf(Impuestos.TotalImpuestosRetenidos > 0, True, False)
        If PagosImpuestosTraslado.Count = 0 Then
            Impuestos.TotalImpuestosTrasladados = 0
        Else : Impuestos.TotalImpuestosTrasladados = FormatNumber(Impuestos.Traslados.Sum(Function(n As PagosPagoImpuestosTraslado) n.Importe), 2)
        End If

        Impuestos.TotalImpuestosTrasladadosSpecified = IIf(Impuestos.TotalImpuestosTrasladados > 0, True, False)
        ImpuestosList.Add(Impuestos)
        ' The payment's Impuestos array holds this single object, or is Nothing when neither
        ' retentions nor transfers were queued.
        Dim ImpuestosP() As PagosPagoImpuestos = If(Impuestos.Retenciones Is Nothing And Impuestos.Traslados Is Nothing, Nothing, ImpuestosList.ToArray())

        Dim DoctoRelacionado() As PagosPagoDoctoRelacionado = If(PagosImpuestosDoctoRelacionado.Count = 0, Nothing, PagosImpuestosDoctoRelacionado.ToArray)

        ' TipoCambioP is written with two decimals and emitted for any currency other than MXN;
        ' TipoCadPago is emitted only when non-empty.
        With Pagos
            .Add(New PagosPago With {.FechaPago = FechaPago,
            .FormaDePagoP = FormaDePagoP,
            .MonedaP = MonedaP,
            .TipoCambioP = FormatNumber(TipoCambioP, 2),
            .TipoCambioPSpecified = IIf(MonedaP <> "MXN", True, False),
            .Monto = FormatNumber(Monto, 2),
            .NumOperacion = NumOperacion,
            .RfcEmisorCtaOrd = RfcEmisorCtaOrd,
            .NomBancoOrdExt = NomBancoOrdExt,
            .CtaOrdenante = CtaOrdenante,
            .RfcEmisorCtaBen = RfcEmisorCtaBen,
            .CtaBeneficiario = CtaBeneficiario,
            .TipoCadPago = TipoCadPago,
            .TipoCadPagoSpecified = IIf(TipoCadPago <> "", True, False),
            .CertPago = CertPago,
            .CadPago = CadPago,
            .SelloPago = SelloPago,
            .Impuestos = ImpuestosP,
            .DoctoRelacionado = DoctoRelacionado})

            ' A new Pagos object is made on each call, so it always reflects the whole list.
            cPagos = New Pagos
            cPagos.Version = "1.0"
            cPagos.Pago = Pagos.ToArray
            PagosImpuestosTraslado.Clear()
            PagosImpuestosRetencion.Clear()
            PagosImpuestosDoctoRelacionado.Clear()

        End With
    End Sub

    ''' <summary>
    ''' Appends the payments namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationComplementoPago(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocPagos As String = "http://www.sat.gob.mx/Pagos http://www.sat.gob.mx/sitio_internet/cfd/Pagos/Pagos10.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocPagos)
        doc.Save(cfdi)
    End Sub
    ''' <summary>
    ''' Returns the payments element in array form, with the legends element added when flagged.
    ''' </summary>
    Private Function AgregaNodoComplementoPago() As Object
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarComplementoPago(cPagos)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("pago10:Pagos")(0).Attributes.RemoveNamedItem("xmlns:pago10")

        Dim lcomplemento As New List(Of XmlElement)
        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas())
        End If
        Return lcomplemento.ToArray
    End Function

    ''' <summary>
    ''' Serializes cPagos and returns its root without the local pago10 declaration.
    ''' </summary>
    Private Function DevuelveNodoPagos() As XmlElement
        Dim oDoc As New XmlDocument

        Try
            Dim filename As String = SerializarComplementoPago(cPagos)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("pago10:Pagos")(0).Attributes.RemoveNamedItem("xmlns:pago10")
        Return oDoc.DocumentElement

    End Function
    ''' <summary>
    ''' Temporary-file serializer for the payments data, using the pago10 prefix.
    ''' </summary>
    Private Function SerializarComplementoPago(pago As Pagos) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("pago10", "http://www.sat.gob.mx/Pagos")
        serializer = New XmlSerializer(GetType(Pagos))
        serializer.Serialize(writer, pago, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function

    ''' <summary>
    ''' Temporary-file serializer for the local-taxes data, using the implocal prefix.
    ''' </summary>
    Private Function SerializarImpuestosLocales(_ImpLocal As ImpuestosLocales) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("implocal", "http://www.sat.gob.mx/implocal")
        serializer = New XmlSerializer(GetType(ImpuestosLocales))
        serializer.Serialize(writer, _ImpLocal, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function
    ''' <summary>
    ''' Loads the file at xmlComplem and replaces _comprobantecomplemento.Any with its root element
    ''' alone, discarding any earlier content.
    ''' </summary>
    Private Sub AgregaComplemento(xmlComplem As String)
        Dim oDoc As New XmlDocument


        oDoc.Load(xmlComplem)

        Dim lcomplemento As New List(Of XmlElement)
        lcomplemento.Add(oDoc.DocumentElement)
        _comprobantecomplemento.Any = lcomplemento.ToArray
        oDoc = Nothing
    End Sub

    ''' <summary>
    ''' Appends the local-taxes namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationImpuestosLocales(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocImpLocales As String = "http://www.sat.gob.mx/implocal http://www.sat.gob.mx/sitio_internet/cfd/implocal/implocal.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocImpLocales)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Fills cImpLoc from the two local-tax lists and serializes it. An empty _version becomes 1.0,
    ''' and with both lists empty it returns Nothing before touching the arrays. Totals are sums of
    ''' the already rounded amounts; retentions of 12.50 and 7.25 give 19.75. CreaXML relies on the
    ''' copy into cImpLoc and ignores the returned array.
    ''' </summary>
    Private Function AgregaImpuestosLocales(_version As String) As Object

        Dim oDoc As New XmlDocument
        Try
            With cImpLoc
                .version = IIf((String.IsNullOrEmpty(_version)), "1.0", _version)
                If ImpuestosLocalesTrasladosList.Count = 0 AndAlso ImpuestosLocalesRetencionesList.Count = 0 Then
                    Return Nothing
                End If
                If ImpuestosLocalesRetencionesList.Count > 0 Then
                    .RetencionesLocales = ImpuestosLocalesRetencionesList.ToArray()
                    .TotaldeRetenciones = ImpuestosLocalesRetencionesList.Sum(Function(x) x.Importe)
                End If


                If ImpuestosLocalesTrasladosList.Count > 0 Then
                    .TrasladosLocales = ImpuestosLocalesTrasladosList.ToArray
                    .TotaldeTraslados = ImpuestosLocalesTrasladosList.Sum(Function(x) x.Importe)
                End If

                Dim filename As String = SerializarImpuestosLocales(cImpLoc)
                oDoc.Load(filename)
                If System.IO.File.Exists(filename) Then
                    System.IO.File.Delete(filename)
                End If
            End With
        Catch ex As Exception
            ' A failure is shown in a message box rather than returned.
            MsgBox(ex.Message)
        End Try
        oDoc.GetElementsByTagName("implocal:ImpuestosLocales")(0).Attributes.RemoveNamedItem("xmlns:implocal")
        Dim lcomplemento As New List(Of XmlElement)
        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas())
        End If
        Return lcomplemento.ToArray
    End Function

    ''' <summary>
    ''' Serializes cImpLoc as last filled by AgregaImpuestosLocales and returns its root without the
    ''' implocal declaration.
    ''' </summary>
    Private Function DevuelveNodoImpuestosLocales() As XmlElement
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarImpuestosLocales(cImpLoc)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("implocal:ImpuestosLocales")(0).Attributes.RemoveNamedItem("xmlns:implocal")

        Return oDoc.DocumentElement

    End Function

    ''' <summary>
    ''' Math.Round uses banker's rounding, so 0.125 becomes 0.12. The first local tax line also
    ''' turns the complement on.
    ''' </summary>
    Public Sub AgregaImpuestoLocalRetencion(TipoRetencion As String, Tasa As Double, ImporteRetencion As Double)
        ImpuestosLocalesRetencionesList.Add(New ImpuestosLocalesRetencionesLocales With {.ImpLocRetenido = TipoRetencion, .TasadeRetencion = Tasa, .Importe = Math.Round(ImporteRetencion, 2)})
    End Sub

    ''' <summary>
    ''' Local transfers use the same two-decimal banker's rounding.
    ''' </summary>
    Public Sub AgregaImpuestoLocalTraslado(TipoTraslado As String, Tasa As Double, ImporteTraslado As Double)
        ImpuestosLocalesTrasladosList.Add(New ImpuestosLocalesTrasladosLocales With {.ImpLocTrasladado = TipoTraslado, .TasadeTraslado = Tasa, .Importe = Math.Round(ImporteTraslado, 2)})
    End Sub
    ''' <summary>
    ''' Returns the partial-services element in array form, with the legends element added when
    ''' flagged; returns Nothing when there is no permit number.
    ''' </summary>
    Private Function AgregaNodoServicioParcial() As Object
        Dim oDoc As New XmlDocument
        Try
            With cServicioParcial

                If cServicioParcial.NumPerLicoAut = "" Then Return Nothing
                Dim filename As String = SerializarServicioParcial(cServicioParcial)
                oDoc.Load(filename)
                If System.IO.File.Exists(filename) Then
                    System.IO.File.Delete(filename)
                End If
            End With
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("servicioparcial:parcialesconstruccion")(0).Attributes.RemoveNamedItem("xmlns:servicioparcial")

        Dim lcomplemento As New List(Of XmlElement)

        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas)
        End If
        Return lcomplemento.ToArray

    End Function

    ''' <summary>
    ''' Serializes cServicioParcial and returns its root without the local servicioparcial
    ''' declaration.
    ''' </summary>
    Private Function DevuelveNodoServiciosParciales() As XmlElement
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarServicioParcial(cServicioParcial)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("servicioparcial:parcialesconstruccion")(0).Attributes.RemoveNamedItem("xmlns:servicioparcial")

        Return oDoc.DocumentElement
    End Function

    ''' <summary>
    ''' Stores the property address first, then the version and permit number; a non-empty
    ''' NumPerLicoAut switches the complement on.
    ''' </summary>
    Public Sub AgregaServicioParcial(Version As String, NumPerLicoAut As String, Calle As String, Municipio As String, Estado As String, CodigoPostal As String, Optional NoExterior As String = "", _
                        Optional NoInterior As String = "", Optional Colonia As String = "", Optional Localidad As String = "", Optional Referencia As String = "")
        AgregaDomicilioInmueble(Calle, Municipio, Estado, CodigoPostal, NoExterior, NoInterior, Colonia, Localidad, Referencia)


        cServicioParcial.Version = Version
        cServicioParcial.NumPerLicoAut = NumPerLicoAut
        cServicioParcial.Inmueble = cDomicilioInmueble

    End Sub

    Private Sub AgregaDomicilioInmueble(Calle As String, Municipio As String, Estado As String, CodigoPostal As String, Optional NoExterior As String = "", _
                        Optional NoInterior As String = "", Optional Colonia As String = "", Optional Localidad As String = "", Optional Referencia As String = "")
        With cDomicilioInmueble
            .Calle = Calle
            .Municipio = Municipio
            ' The state code becomes an enum member name by prefixing "Item", so "05" looks up
            ' Item05; a code with no such member throws ArgumentException.
            .Estado = [Enum].Parse(GetType(parcialesconstruccionInmuebleEstado), "Item" & Estado)
            .CodigoPostal = CodigoPostal
            .NoExterior = NoExterior
            .NoInterior = NoInterior
            .Colonia = Colonia
            .Localidad = Localidad
            .Referencia = Referencia
        End With
    End Sub

    ''' <summary>
    ''' Temporary-file serializer for the partial-services data, using the servicioparcial prefix.
    ''' </summary>
    Private Function SerializarServicioParcial(ServicioParcial As parcialesconstruccion) As String

        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("servicioparcial", "http://www.sat.gob.mx/servicioparcialconstruccion")
        serializer = New XmlSerializer(GetType(parcialesconstruccion))
        serializer.Serialize(writer, ServicioParcial, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino

    End Function

    ''' <summary>
    ''' Appends the partial-services namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationServicioParcial(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocServicioParcial As String = "http://www.sat.gob.mx/servicioparcialconstruccion http://www.sat.gob.mx/sitio_internet/cfd/servicioparcialconstruccion/servicioparcialconstruccion.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocServicioParcial)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Appends the notaries namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationNotariosPublicos(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocNotario As String = "http://www.sat.gob.mx/notariospublicos http://www.sat.gob.mx/sitio_internet/cfd/notariospublicos/notariospublicos.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocNotario)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Copies the notary, operation, property, acquirer and seller parts into cNotarios with
    ''' version 1.0 and serializes it. CreaXML calls it for that copy before calling
    ''' DevuelveNodoNotarios.
    ''' </summary>
    Private Function AgregaNodoNotariosPublicos() As Object
        Dim oDoc As New XmlDocument
        Try
            With cNotarios
                .Version = "1.0"
                .DatosNotario = cDatosNotario
                .DatosOperacion = cDatosOperacion
                .DescInmuebles = cDescInmuebles
                .DatosAdquiriente = cDatosAdquiriente
                .DatosEnajenante = cDatosEnajenante

                Dim filename As String = SerializarNotarios(cNotarios)
                oDoc.Load(filename)
                If System.IO.File.Exists(filename) Then
                    System.IO.File.Delete(filename)
                End If
            End With
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("notariospublicos:NotariosPublicos")(0).Attributes.RemoveNamedItem("xmlns:notariospublicos")

        Dim lcomplemento As New List(Of XmlElement)

        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas())
        End If
        Return lcomplemento.ToArray

    End Function

    ''' <summary>
    ''' Serializes cNotarios as last assembled and returns its root without the local declaration.
    ''' </summary>
    Private Function DevuelveNodoNotarios() As XmlElement
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarNotarios(cNotarios)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("notariospublicos:NotariosPublicos")(0).Attributes.RemoveNamedItem("xmlns:notariospublicos")



        Return oDoc.DocumentElement
    End Function

    ''' <summary>
    ''' Temporary-file serializer for the notaries data, using the notariospublicos prefix.
    ''' </summary>
    Private Function SerializarNotarios(notario As NotariosPublicos) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("notariospublicos", "http://www.sat.gob.mx/notariospublicos")
        serializer = New XmlSerializer(GetType(NotariosPublicos))
        serializer.Serialize(writer, notario, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function

    ''' <summary>
    ''' Stores the notary data; a NumNotaria other than 0 switches the complement on.
    ''' EntidadFederativa is parsed as "Item" plus the code, like the other state fields.
    ''' </summary>
    Public Sub AgregaNotario(NumNotaria As String, CURP As String, EntidadFederativa As String, Adscripcion As String)
        With cDatosNotario
            .NumNotaria = NumNotaria
            .CURP = CURP
            .EntidadFederativa = [Enum].Parse(GetType(t_EntidadFederativa), "Item" & EntidadFederativa)
            .Adscripcion = Adscripcion
        End With
    End Sub
    ''' <summary>
    ''' Stores the operation amounts as given, without rounding.
    ''' </summary>
    Public Sub AgregaDatosDeOperacion(NumInstrumentoNotarial As String, FechaInstNotarial As String, Subtotal As Double, _
                                     IVA As Double, MontoOperacion As Double)

        With cDatosOperacion
            .NumInstrumentoNotarial = NumInstrumentoNotarial
            .FechaInstNotarial = FechaInstNotarial
            .Subtotal = Subtotal
            .IVA = IVA
            .MontoOperacion = MontoOperacion
        End With
    End Sub
    ''' <summary>
    ''' Adds one property and refreshes the cDescInmuebles snapshot; Estado is parsed as "Item" plus
    ''' the code.
    ''' </summary>
    Public Sub AgregaInmueble(TipoInmueble As String, Calle As String, NoInterior As String, _
                                 NoExterior As String, Colonia As String, Localidad As String, Referencia As String, Municipio As String, Estado As String, Pais As String, CodigoPostal As String)

        Inmuebles.Add(New NotariosPublicosDescInmueble With {.TipoInmueble = TipoInmueble,
        .Calle = Calle,
        .NoInterior = NoInterior,
        .NoExterior = NoExterior,
        .Colonia = Colonia,
        .Localidad = Localidad,
        .Referencia = Referencia,
        .Municipio = Municipio,
        .Estado = [Enum].Parse(GetType(t_EntidadFederativa), "Item" & Estado),
        .Pais = Pais,
        .CodigoPostal = CodigoPostal})

        cDescInmuebles = Inmuebles.ToArray

    End Sub

    ''' <summary>
    ''' Stores the co-ownership flag and the seller data object as Item; the acquirer method below
    ''' does the same for the buyer.
    ''' </summary>
    Public Sub AgregaDatosEnajenante(CoproSocConyugalE As NotariosPublicosDatosEnajenanteCoproSocConyugalE, Obj As Object)
        cDatosEnajenante.CoproSocConyugalE = CoproSocConyugalE
        cDatosEnajenante.Item = Obj
    End Sub
    Public Sub AgregaDatosAdquiriente(CoproSocConyugalE As NotariosPublicosDatosAdquirienteCoproSocConyugalE, Obj As Object)
        cDatosAdquiriente.CoproSocConyugalE = CoproSocConyugalE
        cDatosAdquiriente.Item = Obj


    End Sub


    ''' <summary>
    ''' Temporary-file serializer for the school data, using the iedu prefix.
    ''' </summary>
    Private Function SerializarIEDU(Escuela As instEducativas) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("iedu", "http://www.sat.gob.mx/iedu")
        serializer = New XmlSerializer(GetType(instEducativas))
        serializer.Serialize(writer, Escuela, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function

    ''' <summary>
    ''' Serializes the school data and returns its element in a one-item array. It also sets
    ''' mTieneEscuela, which adds the iedu prefix, schemaLocation and XSD at build time. CreaXML
    ''' does not place this element, so the caller must attach it.
    ''' </summary>
    Public Function DevuelveNodoIEDU(Escuela As instEducativas) As Object
        Dim oDoc As New XmlDocument

        Try
            mTieneEscuela = True

            Dim filename As String = SerializarIEDU(Escuela)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("iedu:instEducativas")(0).Attributes.RemoveNamedItem("xmlns:iedu")

        Dim lcomplemento As New List(Of XmlElement)

        lcomplemento.Add(oDoc.DocumentElement)

        Return lcomplemento.ToArray

    End Function
    ''' <summary>
    ''' Appends the school namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationEscuela(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocEscuela As String = "http://www.sat.gob.mx/iedu http://www.sat.gob.mx/sitio_internet/cfd/iedu/iedu.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocEscuela)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Appends the third-party namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationTerceros11(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocTerceros As String = "http://www.sat.gob.mx/terceros http://www.sat.gob.mx/sitio_internet/cfd/terceros/terceros11.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocTerceros)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Temporary-file serializer for the third-party data, using the terceros prefix.
    ''' </summary>
    Private Function SerializarPorTerceros(PorTerceros As PorCuentadeTerceros) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("terceros", "http://www.sat.gob.mx/terceros")
        serializer = New XmlSerializer(GetType(PorCuentadeTerceros))
        serializer.Serialize(writer, PorTerceros, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function

    ''' <summary>
    ''' Serializes the third-party data into a one-item array and sets mTienePorTerceros. As with
    ''' the school data, CreaXML does not place this element itself.
    ''' </summary>
    Public Function DevuelveNodoPorTerceros(PorTerceros As PorCuentadeTerceros) As Object
        Dim oDoc As New XmlDocument

        Try
            mTienePorTerceros = True
            Dim filename As String = SerializarPorTerceros(PorTerceros)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("terceros:PorCuentadeTerceros")(0).Attributes.RemoveNamedItem("xmlns:terceros")

        Dim lcomplemento As New List(Of XmlElement)

        lcomplemento.Add(oDoc.DocumentElement)

        Return lcomplemento.ToArray

    End Function

    'Divisas

    Private Sub AgregaSchemaLocationDivisas(cfdi As String)
        ' Appends the currency namespace and XSD pair to schemaLocation and saves the file.
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocDivisas As String = "http://www.sat.gob.mx/divisas http://www.sat.gob.mx/sitio_internet/cfd/divisas/divisas.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocDivisas)
        doc.Save(cfdi)
    End Sub
    ''' <summary>
    ''' Creates the currency complement with version 1.0; from then on cDivisas is non-Nothing and
    ''' the complement is included.
    ''' </summary>
    Public Sub AgregaTipoOperacionDivisa(tipoOperacion As DivisasTipoOperacion)
        cDivisas = New Divisas
        With cDivisas
            .version = "1.0"
            .tipoOperacion = tipoOperacion
        End With
    End Sub
    ''' <summary>
    ''' Returns the currency element in array form, with the legends element added when flagged.
    ''' </summary>
    Private Function AgregaNodoDivisas() As Object
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarDivisas(cDivisas)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If

        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("divisas:Divisas")(0).Attributes.RemoveNamedItem("xmlns:divisas")

        Dim lcomplemento As New List(Of XmlElement)
        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas)
        End If

        Return lcomplemento.ToArray

    End Function
    ''' <summary>
    ''' Serializes cDivisas and returns its root without the local divisas declaration.
    ''' </summary>
    Private Function DevuelveNodoDivisas() As XmlElement
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarDivisas(cDivisas)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("divisas:Divisas")(0).Attributes.RemoveNamedItem("xmlns:divisas")
        Return oDoc.DocumentElement
    End Function
    ''' <summary>
    ''' Temporary-file serializer for the currency data, using the divisas prefix.
    ''' </summary>
    Private Function SerializarDivisas(divisa As Divisas) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("divisas", "http://www.sat.gob.mx/divisas")
        serializer = New XmlSerializer(GetType(Divisas))
        serializer.Serialize(writer, divisa, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function


    'INE

    Private Sub AgregaSchemaLocationINE(cfdi As String)
        ' Appends the INE namespace and XSD pair to schemaLocation and saves the file.
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocINE As String = "http://www.sat.gob.mx/ine http://www.sat.gob.mx/sitio_internet/cfd/ine/ine11.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocINE)
        doc.Save(cfdi)
    End Sub

    ''' <summary>
    ''' Adds an accounting id for the entity being built and refreshes the snapshot that the next
    ''' AgregaEntidadINE takes.
    ''' </summary>
    Public Sub AgregaIdContabilidadINE(IdContabilidad As Integer)
        ContabilidadINE.Add(New INEEntidadContabilidad With {.IdContabilidad = IdContabilidad})
        cContabilidadINE = ContabilidadINE.ToArray
    End Sub


    ''' <summary>
    ''' Call this between entities so the next one does not inherit these ids. The snapshot becomes
    ''' Nothing, so an entity added right after has no Contabilidad.
    ''' </summary>
    Public Sub LimpiarIdContabilidadINE()
        ContabilidadINE.Clear()
        cContabilidadINE = Nothing
    End Sub

    ''' <summary>
    ''' Adds an entity holding the current accounting snapshot; later additions to ContabilidadINE
    ''' do not change it.
    ''' </summary>
    Public Sub AgregaEntidadINE(ClaveEntidad As t_ClaveEntidad, Ambito As INEEntidadAmbito, AmbitoSpecified As Boolean)
        EntidadINE.Add(New INEEntidad With {.ClaveEntidad = ClaveEntidad, .Ambito = Ambito, .AmbitoSpecified = AmbitoSpecified, .Contabilidad = Me.cContabilidadINE})
        cEntidadINE = EntidadINE.ToArray()
    End Sub

    ''' <summary>
    ''' Creates the INE complement with version 1.1 from the current entity snapshot and sets
    ''' mTieneINE. Entities added afterwards are included only if this is called again.
    ''' </summary>
    Public Sub AgregaDatosINE(TipoProceso As INETipoProceso, TipoComite As INETipoComite, TipoComiteSpecified As Boolean, IdContabilidad As Integer, IdContabilidadSpecified As Boolean)
        mTieneINE = True
        cINE = New INE
        With cINE
            .Version = "1.1"
            .TipoProceso = TipoProceso
            .TipoComite = TipoComite
            .TipoComiteSpecified = TipoComiteSpecified
            .IdContabilidad = IdContabilidad
            .IdContabilidadSpecified = IdContabilidadSpecified
            .Entidad = Me.cEntidadINE
        End With

    End Sub
    ''' <summary>
    ''' Returns the INE element in array form, with the legends element added when flagged.
    ''' </summary>
    Private Function AgregaNodoINE() As Object
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarINE(cINE)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("ine:INE")(0).Attributes.RemoveNamedItem("xmlns:ine")

        Dim lcomplemento As New List(Of XmlElement)

        lcomplemento.Add(oDoc.DocumentElement)
        If mTieneLeyenda = True Then
            lcomplemento.Add(DevuelveNodoLeyendas)
        End If

        Return lcomplemento.ToArray

    End Function
    ''' <summary>
    ''' Serializes cINE and returns its root without the local ine declaration.
    ''' </summary>
    Private Function DevuelveNodoINE() As XmlElement
        Dim oDoc As New XmlDocument
        Try

            Dim filename As String = SerializarINE(cINE)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("ine:INE")(0).Attributes.RemoveNamedItem("xmlns:ine")

        Return oDoc.DocumentElement

    End Function
    ''' <summary>
    ''' Temporary-file serializer for the INE data, using the ine prefix.
    ''' </summary>
    Private Function SerializarINE(ine As INE) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("ine", "http://www.sat.gob.mx/ine")
        serializer = New XmlSerializer(GetType(INE))
        serializer.Serialize(writer, ine, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function

    ''' <summary>
    ''' Appends the legends namespace and XSD pair to schemaLocation and saves the file.
    ''' </summary>
    Private Sub AgregaSchemaLocationLeyendasFiscales(cfdi As String)
        Dim doc As XDocument = XDocument.Load(cfdi)
        Dim nodeSchema As XAttribute = doc.Root.Attributes.FirstOrDefault(Function(x) x.Name.LocalName.Equals("schemaLocation"))
        Dim SchemaLocleyendaFiscal As String = "http://www.sat.gob.mx/leyendasFiscales http://www.sat.gob.mx/sitio_internet/cfd/leyendasFiscales/leyendasFisc.xsd"
        nodeSchema.SetValue(nodeSchema.Value & " " & SchemaLocleyendaFiscal)
        doc.Save(cfdi)
    End Sub
    ''' <summary>
    ''' Adds one legend with disposicionFiscal upper-cased ("lisr" becomes "LISR") and refreshes the
    ''' snapshot.
    ''' </summary>
    Public Sub AgregaLeyenda(disposicionFiscal As String, norma As String, textoLeyenda As String)
        Leyenda.Add(New LeyendasFiscalesLeyenda With {.disposicionFiscal = disposicionFiscal.ToUpper, _
                                                      .norma = norma, _
                                                      .textoLeyenda = textoLeyenda})
        cLeyendas = Leyenda.ToArray
    End Sub
    ''' <summary>
    ''' Creates the legends complement (version 1.0) from the current snapshot and sets
    ''' mTieneLeyenda. Legends added afterwards need another call.
    ''' </summary>
    Sub AgregaDatosLeyendaFiscal()
        mTieneLeyenda = True
        cLeyendaFiscal = New LeyendasFiscales
        With cLeyendaFiscal
            .version = "1.0"
            .Leyenda = cLeyendas

        End With
    End Sub
    ''' <summary>
    ''' Serializes cLeyendaFiscal and returns its root without the local leyendasFisc declaration;
    ''' CreaXML appends it last.
    ''' </summary>
    Private Function DevuelveNodoLeyendas() As XmlElement
        Dim oDoc As New XmlDocument
        Try
            Dim filename As String = SerializarLeyenda(cLeyendaFiscal)
            oDoc.Load(filename)
            If System.IO.File.Exists(filename) Then
                System.IO.File.Delete(filename)
            End If
        Catch ex As Exception

        End Try

        oDoc.GetElementsByTagName("leyendasFisc:LeyendasFiscales")(0).Attributes.RemoveNamedItem("xmlns:leyendasFisc")
        Return oDoc.DocumentElement
    End Function

    ''' <summary>
    ''' Temporary-file serializer for the legends data, using the leyendasFisc prefix.
    ''' </summary>
    Private Function SerializarLeyenda(leyenda As LeyendasFiscales) As String
        Dim fileDestino As String = IO.Path.GetTempFileName
        If System.IO.File.Exists(fileDestino) Then
            System.IO.File.Delete(fileDestino)
        End If
        Dim writer As New System.Xml.XmlTextWriter(fileDestino, System.Text.Encoding.UTF8)
        Dim name As New XmlSerializerNamespaces
        Dim serializer As System.Xml.Serialization.XmlSerializer = Nothing
        name.Add("leyendasFisc", "http://www.sat.gob.mx/leyendasFiscales")
        serializer = New XmlSerializer(GetType(LeyendasFiscales))
        serializer.Serialize(writer, leyenda, name)
        writer.Close()
        serializer = Nothing
        writer = Nothing
        name = Nothing
        Return fileDestino
    End Function


End Class
