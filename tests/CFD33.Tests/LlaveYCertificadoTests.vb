Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Outside the Licencia collection, and none of its tests set Rsa.UnlockedByTest.
''' </summary>
Public Class LlaveYCertificadoTests

    ''' <summary>
    ''' Keys are compared by the Modulus of their RSA XML, which a private key shares with its
    ''' certificate's public key.
    ''' </summary>
    Private Shared Function Modulo(xml As String) As String
        Return XElement.Parse(xml).Element("Modulus").Value
    End Function

    <Fact>
    Public Sub LaLlaveSeValidaYSeDescifraConElPassword()
        Dim cfd As New CFDx
        Assert.Equal("", cfd.ValidaKey(Key, Pass))
        Assert.Equal("Error verifique el password y el archivo key", cfd.ValidaKey(Key, "otro"))

        Dim der As Byte() = Convert.FromBase64String(cfd.DevuelveXMLKeyBase64(Key, Pass))
        ' DER starts with the ASN.1 SEQUENCE tag 0x30, so the returned base64 decodes to an
        ' encoded structure.
        Assert.Equal(&H30, der(0))

        Dim xml As String = cfd.DevuelveLlavePrivadaBaseXML(Key, Pass)
        Assert.Equal("RSAKeyValue", XElement.Parse(xml).Name.LocalName)
        Assert.Equal(Modulo(New X509Certificate2(Cer).PublicKey.Key.ToXmlString(False)), Modulo(xml))
    End Sub

    <Fact>
    Public Sub ElCertificadoSeLeeSeValidaYDaSusDatos()
        Dim cfd As New CFDx
        Dim texto As String = Path.GetTempFileName
        Try
            File.WriteAllText(texto, "esto no es un certificado")

            ' Result is status, a bar, then the subject's country. Failures keep the bar with
            ' nothing after it.
            Assert.Equal("OK|MX", cfd.DatosCer(Cer))
            Assert.StartsWith("El Certificado ya está Caducado|", cfd.DatosCer(CerCaducado))
            Assert.Equal("No fue posible leer el certificado|", cfd.DatosCer(texto))

            Assert.Equal("", cfd.ValidaCer(Cer))
            Assert.StartsWith("El Certificado ya está Caducado: ", cfd.ValidaCer(CerCaducado))

            Assert.Equal(2036, cfd.CaducaCer(Cer).Year)

            Dim base64 As String = cfd.DevuelveCertificado(Cer)
            ' GetEncoded inserts line breaks, and the test expects both line-break characters
            ' removed, leaving the exact file bytes.
            Assert.DoesNotContain(vbLf, base64)
            Assert.DoesNotContain(vbCr, base64)
            Assert.Equal(File.ReadAllBytes(Cer), Convert.FromBase64String(base64))

            Dim rfc As String = "", numero As String = "", desde As String = "", hasta As String = ""
            ' Returns 0 and fills the four ByRef strings for a readable certificate, and 1 for the
            ' text file.
            Assert.Equal(0, cfd.datosCertificado(rfc, numero, desde, hasta, Cer))
            Assert.Equal("EKU9003173C9", rfc)
            Assert.Equal("30001000000500003416", numero)
            Assert.NotEqual("", desde)
            Assert.Contains("2036", hasta)
            Assert.Equal(1, cfd.datosCertificado(rfc, numero, desde, hasta, texto))

            Assert.Equal("30001000000500003416", cfd.DevuelveNoCertificado(Cer))
            Assert.Equal("error", cfd.DevuelveNoCertificado(texto))
            ' An expired certificate gives an "Error:" message instead of its number, unlike the
            ' unreadable file's bare "error".
            Assert.StartsWith("Error:", cfd.DevuelveNoCertificado(CerCaducado))
        Finally
            File.Delete(texto)
        End Try
    End Sub

End Class
