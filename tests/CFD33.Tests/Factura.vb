Imports Chilkat

''' <summary>
''' Shared by the tests: the fixture paths, a basic one-concept invoice, and sealing behind the
''' stand-in's licence check (tests that seal belong to the "Licencia" collection).
''' </summary>
Public Module Factura

    Public ReadOnly Fixtures As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Fixtures")
    Public ReadOnly Cer As String = Path.Combine(Fixtures, "cert.cer")
    Public ReadOnly CerCaducado As String = Path.Combine(Fixtures, "expired.cer")
    Public ReadOnly Key As String = Path.Combine(Fixtures, "key.key")
    Public Const Pass As String = "12345678a"

    ''' <summary>
    ''' An invoice with its header, issuer, receiver and one 100.00 concept with 16% VAT.
    ''' </summary>
    Public Function NuevaFactura(Optional tipo As String = "I") As CFDx
        Dim cfd As New CFDx
        cfd.Comprobante("A", "1", New Date(2026, 12, 1, 10, 30, 0), "01", 100, 116, tipo, "PUE", "06000")
        cfd.AgregaEmisor("EKU9003173C9", "EMPRESA DE PRUEBA SA DE CV", "601")
        cfd.AgregaReceptor("G03", "XAXX010101000", "PUBLICO EN GENERAL")
        Return cfd
    End Function

    Public Sub AgregaConceptoBasico(cfd As CFDx, Optional complemento As ComprobanteConceptoComplementoConcepto = Nothing)
        cfd.AgregaImpuestoTrasladoDelProducto("002", 100, 16, 0.16, "Tasa")
        cfd.AgregaConcepto("01010101", 1, "E48", "Servicio", "Consultoria", 100, ComplementoConcepto:=complemento)
        cfd.AgregaImpuestoTraslado("002", 16, 0.16, "Tasa")
    End Sub

    ''' <summary>
    ''' Seals with the stand-in unlocked by this test's own call, then locks it again. Returns the
    ''' saved document, or fails the test with Errores.
    ''' </summary>
    Public Function Sella(cfd As CFDx, Optional ByRef cadena As String = "", Optional nomina As Boolean = False) As XDocument
        Dim ruta As String = Path.GetTempFileName
        Dim errores As String = "", noCertificado As String = ""
        Rsa.UnlockedByTest = True
        Try
            Dim bien As Boolean
            If nomina Then
                bien = cfd.CreaFacturaXMLNomina12(ruta, Key, Pass, Cer, errores, cadena, noCertificado)
            Else
                bien = cfd.CreaFacturaXML(ruta, Key, Pass, Cer, errores, cadena, noCertificado)
            End If
            Assert.True(bien, errores)
            Assert.Equal("", errores)
            Return XDocument.Load(ruta)
        Finally
            Rsa.UnlockedByTest = False
            File.Delete(ruta)
        End Try
    End Function

End Module
