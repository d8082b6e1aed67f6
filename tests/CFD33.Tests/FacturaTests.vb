Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports <xmlns:cfdi="http://www.sat.gob.mx/cfd/3">

''' <summary>
''' Shares the Licencia collection with the other sealing tests so that xUnit runs them one at a
''' time. Rsa.UnlockedByTest is Shared, and parallel tests would see each other's setting.
''' </summary>
<Collection("Licencia")>
Public Class FacturaTests

    <Fact>
    Public Sub SinLicenciaNoSellaPeroYaCalculaLaCadena()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        Dim ruta As String = Path.GetTempFileName
        Dim errores As String = "", cadena As String = "", noCertificado As String = ""

        ' Without the unlock, sealing fails but still fills noCertificado and the chain, and it
        ' saves the file with an empty Sello.
        Assert.False(cfd.CreaFacturaXML(ruta, Key, Pass, Cer, errores, cadena, noCertificado))

        Assert.Contains("refused", errores)
        Assert.Equal("30001000000500003416", noCertificado)
        Assert.StartsWith("||3.3|A|1|2026-12-01T10:30:00|01|30001000000500003416|", cadena)
        Assert.Equal("", XDocument.Load(ruta).Root.@Sello)
        File.Delete(ruta)
    End Sub

    <Fact>
    Public Sub SellaLaFacturaConSusImpuestosYRelacionados()
        Dim cfd As New CFDx
        ' Serie, Folio, FormaPago and MetodoPago are empty, and the loop below checks that they
        ' leave no attributes.
        cfd.Comprobante("", "", New Date(2026, 12, 1, 10, 30, 0), "", 300, 338, "I", "", "06000")
        cfd.AgregaEmisor("EKU9003173C9", "EMPRESA DE PRUEBA SA DE CV", "601")
        cfd.AgregaReceptor("G03", "XAXX010101000")
        cfd.AgregaCFDIRelacionado("5FB2822E-396D-4725-8521-CDC4BDD20CCF")
        cfd.AgregaCFDIRelacionado("A1B2C3D4-396D-4725-8521-CDC4BDD20CCF")
        cfd.CFDIRelacionados("04")
        cfd.AgregaImpuestoTrasladoDelProducto("002", 100, 16, 0.16, "Tasa")
        cfd.AgregaImpuestoRetenidoDelProducto("001", 100, 10, 0.1, "Tasa")
        cfd.AgregaConcepto("01010101", 1, "E48", "Servicio", "Consultoria", 100)
        cfd.AgregaImpuestoTrasladoDelProducto("002", 200, 32, 0.16, "Tasa")
        cfd.AgregaConcepto("43211500", 2, "H87", "Pieza", "Teclado", 100)
        ' Transfers are listed per rate entry, not merged: two 002 entries of 16 and 32 give a
        ' TotalImpuestosTrasladados of 48.00.
        cfd.AgregaImpuestoTraslado("002", 16, 0.16, "Tasa")
        cfd.AgregaImpuestoTraslado("002", 32, 0.16, "Tasa")
        cfd.AgregaImpuestoRetenido("001", 10)
        Dim cadena As String = ""

        Dim doc As XDocument = Sella(cfd, cadena)

        Dim raiz As XElement = doc.Root
        Assert.Equal("30001000000500003416", raiz.@NoCertificado)
        Dim cert As New X509Certificate2(File.ReadAllBytes(Cer))
        Assert.Equal(Convert.ToBase64String(cert.RawData), raiz.@Certificado)
        Dim llave = CType(cert.PublicKey.Key, RSACryptoServiceProvider)
        ' The seal must verify as an RSA SHA-256 signature over the chain's UTF-8 bytes, using the
        ' certificate's public key.
        Assert.True(llave.VerifyData(Text.Encoding.UTF8.GetBytes(cadena), "SHA256", Convert.FromBase64String(raiz.@Sello)))
        Assert.Equal(cadena, cfd.CadenaOriginal)
        Assert.Equal(raiz.@Sello, cfd.SelloDigital)
        For Each omitido In {"Serie", "Folio", "FormaPago", "MetodoPago", "Descuento", "TipoCambio", "CondicionesDePago"}
            Assert.Null(raiz.Attribute(omitido))
        Next
        Assert.Equal(2, raiz.<cfdi:Conceptos>.<cfdi:Concepto>.Count)
        Dim impuestos As XElement = raiz.<cfdi:Impuestos>.Single
        Assert.Equal("48.00", impuestos.@TotalImpuestosTrasladados)
        Assert.Equal("10.00", impuestos.@TotalImpuestosRetenidos)
        Assert.Equal("04", raiz.<cfdi:CfdiRelacionados>.@TipoRelacion)
        Assert.Equal(2, raiz.<cfdi:CfdiRelacionados>.<cfdi:CfdiRelacionado>.Count)
        ' With Serie and Folio empty, the date follows 3.3 directly.
        Assert.StartsWith("||3.3|2026-12-01T10:30:00|30001000000500003416|300.00|MXN|338.00|I|06000|04|5FB2822E", cadena)
        Assert.EndsWith("|001|10.00|10.00|002|Tasa|0.160000|16.00|002|Tasa|0.160000|32.00|48.00||", cadena)
    End Sub

    <Fact>
    Public Sub ValidaXMLReportaUnAtributoRequeridoQueFalta()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        Dim doc As XDocument = Sella(cfd)
        Dim errores As String = ""
        doc.Root.<cfdi:Emisor>.Single.Attribute("RegimenFiscal").Remove()

        Assert.False(cfd.ValidaXML(doc, errores))
        Assert.Contains("RegimenFiscal", errores)
    End Sub

    <Fact>
    Public Sub UnaContrasenaEquivocadaNoSella()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        Dim ruta As String = Path.GetTempFileName
        Dim errores As String = "", cadena As String = "", noCertificado As String = ""
        Chilkat.Rsa.UnlockedByTest = True
        Try
            ' A wrong password must fail even with the licence check passed.
            Assert.False(cfd.CreaFacturaXML(ruta, Key, "otra", Cer, errores, cadena, noCertificado))
        Finally
            Chilkat.Rsa.UnlockedByTest = False
        End Try

        Assert.Contains("LoadPkcs8EncryptedFile", errores)
        ' The error names LoadPkcs8EncryptedFile but must not carry the key file's path.
        Assert.DoesNotContain(Key, errores)
        Assert.Equal("", XDocument.Load(ruta).Root.@Sello)
        File.Delete(ruta)
    End Sub

End Class
