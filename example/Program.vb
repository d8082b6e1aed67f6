' Builds a two-concept CFDI 3.3 invoice and seals it.
' Arguments: output XML path, .key file, key password, .cer file.
Module Program

    ''' <summary>
    ''' Expects four arguments in the order the header comment gives; with fewer, reading args(0) to
    ''' args(3) throws IndexOutOfRangeException after the invoice data has been built but before
    ''' CreaFacturaXML runs.
    ''' </summary>
    Sub Main(args As String())
        Dim cfd As New CFDx
        ' The figures agree with each other: 1 × 100 + 2 × 100 gives the subtotal 300. The product
        ' taxes 16 and 32 are 0.16 of bases 100 and 200, they add to 48, and 300 + 48 gives the
        ' total 348.
        cfd.Comprobante("A", "1", New Date(2026, 12, 1, 10, 30, 0), "01", 300, 348, "I", "PUE", "06000")
        cfd.AgregaEmisor("EKU9003173C9", "EMPRESA DE PRUEBA SA DE CV", "601")
        cfd.AgregaReceptor("G03", "XAXX010101000", "PUBLICO EN GENERAL")
        cfd.AgregaImpuestoTrasladoDelProducto("002", 100, 16, 0.16, "Tasa")
        cfd.AgregaConcepto("01010101", 1, "E48", "Servicio", "Consultoria", 100)
        cfd.AgregaImpuestoTrasladoDelProducto("002", 200, 32, 0.16, "Tasa")
        cfd.AgregaConcepto("43211500", 2, "H87", "Pieza", "Teclado", 100)
        cfd.AgregaImpuestoTraslado("002", 48, 0.16, "Tasa")

        Dim errores As String = "", cadena As String = "", noCertificado As String = ""
        Dim bien As Boolean = cfd.CreaFacturaXML(args(0), args(1), args(2), args(3), errores, cadena, noCertificado)
        Console.WriteLine("CreaFacturaXML: " & bien)
        Console.WriteLine("Errores: " & errores)
        Console.WriteLine("NoCertificado: " & noCertificado)
        Console.WriteLine("CadenaOriginal: " & cadena)
    End Sub

End Module
