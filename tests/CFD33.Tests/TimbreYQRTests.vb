''' <summary>
''' Exercises the CBB QR image writer, the UTF-8 byte helper and the TimbreFiscalDigital insertion
''' into a sealed invoice saved to a temporary file. Each insertion method reports success as an
''' empty string and failure as error text instead of throwing. That holds whether the stamp comes
''' as a string or as an XmlNode, and when the target file does not exist. Temporary files are
''' deleted in Finally blocks so failed assertions leave nothing behind.
''' </summary>
Public Class QRYBase64Tests

    <Fact>
    Public Sub CrearLogoCBBEscribeUnPngOFallaSiNoCabe()
        ' GetTempFileName creates an empty file, and CrearLogoCBB overwrites it.
        Dim png As String = Path.GetTempFileName
        Try
            ' A new uppercase GUID per run keeps the encoded payload from being constant.
            Dim cadena As String = "?re=EKU9003173C9&rr=XAXX010101000&tt=0000000116.000000&id=" & Guid.NewGuid.ToString.ToUpper
            Assert.True(CFDx.CrearLogoCBB(cadena, png))
            Dim bytes As Byte() = File.ReadAllBytes(png)
            ' These are the standard 8-byte PNG file signature.
            Assert.Equal(New Byte() {&H89, &H50, &H4E, &H47, &HD, &HA, &H1A, &HA}, bytes.Take(8).ToArray)
            ' Both the stream and the image are disposed before Finally deletes the file. A QR
            ' symbol is square, so width must equal height.
            Using fs As New FileStream(png, FileMode.Open, FileAccess.Read), imagen = System.Drawing.Image.FromStream(fs)
                Assert.True(imagen.Width > 0)
                Assert.Equal(imagen.Width, imagen.Height)
            End Using

            ' A 400-character payload is expected to yield False rather than an exception.
            Assert.False(CFDx.CrearLogoCBB(New String("a"c, 400), png))
        Finally
            File.Delete(png)
        End Try
    End Sub

    <Fact>
    Public Sub StringToBase64ByteArrayDaLosBytesUtf8()
        ' Despite the method name, the expected result is the plain UTF-8 bytes, with each ñ
        ' taking two bytes, not Base64 text.
        Assert.Equal(System.Text.Encoding.UTF8.GetBytes("Año ñ"), New CFDx().stringToBase64ByteArray("Año ñ"))
    End Sub

End Class

<Collection("Licencia")>
Public Class TimbreFiscalTests

    Private Const Tfd As String = "http://www.sat.gob.mx/TimbreFiscalDigital"
    ''' <summary>
    ''' The namespace and xsd pair that must survive insertion exactly as written.
    ''' </summary>
    Private Const Esquema As String = "http://www.sat.gob.mx/TimbreFiscalDigital http://www.sat.gob.mx/sitio_internet/cfd/TimbreFiscalDigital/TimbreFiscalDigitalv11.xsd"

    ''' <summary>
    ''' With declaraXsi False the xsi prefix is used without being declared. The string path must
    ''' still give a schemaLocation in the xsi namespace, as the later assertion checks.
    ''' </summary>
    Private Shared Function Timbre(uuid As String, declaraXsi As Boolean) As String
        Return "<tfd:TimbreFiscalDigital xmlns:tfd=""" & Tfd & """" &
            If(declaraXsi, " xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance""", "") &
            " xsi:schemaLocation=""" & Esquema & """ Version=""1.1"" UUID=""" & uuid &
            """ FechaTimbrado=""2026-12-01T10:31:00"" RfcProvCertif=""SAT970701NN3"" SelloCFD=""abc"" NoCertificadoSAT=""30001000000500003456"" SelloSAT=""def""/>"
    End Function

    ''' <summary>
    ''' Reads only the first Complemento and returns its stamps in document order.
    ''' </summary>
    Private Shared Function Timbres(ruta As String) As List(Of XElement)
        Dim cfdi As XNamespace = "http://www.sat.gob.mx/cfd/3"
        Return XDocument.Load(ruta).Descendants(cfdi + "Complemento").First.Elements(XNamespace.Get(Tfd) + "TimbreFiscalDigital").ToList
    End Function

    <Fact>
    Public Sub ElTimbreSeAgregaDentroDelComplemento()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        Dim doc As XDocument = Sella(cfd)
        Dim ruta As String = Path.GetTempFileName
        Try
            doc.Save(ruta)
            Dim uuid1 As String = Guid.NewGuid.ToString.ToUpper, uuid2 As String = Guid.NewGuid.ToString.ToUpper

            ' An empty return means the stamp was written into the file.
            Assert.Equal("", cfd.AgregaNodoTimbreFiscalString(Timbre(uuid1, False), ruta))
            Dim t = Timbres(ruta)
            Assert.Single(t)
            Assert.Equal(uuid1, t(0).Attribute("UUID").Value)
            Assert.Equal("1.1", t(0).Attribute("Version").Value)
            Assert.Equal(Esquema, t(0).Attribute(XNamespace.Get("http://www.w3.org/2001/XMLSchema-instance") + "schemaLocation").Value)

            ' A second stamp is appended after the first, and the UUID order is asserted.
            Assert.Equal("", cfd.AgregaNodoTimbreFiscal(CFDx.XmlStringToXmlNode(Timbre(uuid2, True)), ruta))
            Assert.Equal({uuid1, uuid2}, Timbres(ruta).Select(Function(e) e.Attribute("UUID").Value).ToArray)

            ' The private stamping call gives the error text, not a crash, when no HTTP response comes.
            Dim timbra = GetType(CFDx).GetMethod("TimbraDIVERZA", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' Port 1 on localhost is used so no HTTP response arrives.
            Assert.NotEqual("", CStr(timbra.Invoke(cfd, {ruta, "http://localhost:1/", "token"})))

            ' A fresh GUID name in the temp folder points to a file that does not exist. Both
            ' methods must return error text and must not create it.
            Dim falta As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".xml")
            Assert.NotEqual("", cfd.AgregaNodoTimbreFiscalString(Timbre(uuid1, False), falta))
            Assert.NotEqual("", cfd.AgregaNodoTimbreFiscal(CFDx.XmlStringToXmlNode(Timbre(uuid2, True)), falta))
            Assert.False(File.Exists(falta))

            ' Whitespace-only input is rejected with ArgumentNullException.
            Assert.Throws(Of ArgumentNullException)(Function() CFDx.XmlStringToXmlNode("   "))
        Finally
            File.Delete(ruta)
        End Try
    End Sub

End Class
