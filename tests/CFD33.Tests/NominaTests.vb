''' <summary>
''' Payroll 1.2 complement: built with CFDx.Nomina, sealed with CreaFacturaXMLNomina12.
''' </summary>
<Collection("Licencia")>
Public Class NominaTests

    ''' <summary>
    ''' Namespaces used to find elements by qualified name: the payroll 1.2 complement, the CFDI 3.3
    ''' root, and XML Schema instance for the schemaLocation check.
    ''' </summary>
    Private Shared ReadOnly Nom As XNamespace = "http://www.sat.gob.mx/nomina12"
    Private Shared ReadOnly Cfdi As XNamespace = "http://www.sat.gob.mx/cfd/3"
    Private Shared ReadOnly Xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"

    ''' <summary>
    ''' Gives a fresh CFDx from NuevaFactura("N") with one concept of quantity 1 and value 100; both
    ''' tests attach the payroll complement to it.
    ''' </summary>
    Private Shared Function FacturaNomina() As CFDx
        Dim cfd As CFDx = NuevaFactura("N")
        cfd.AgregaConcepto("84111505", 1, "ACT", "", "Pago de nómina", 100)
        Return cfd
    End Function

    ''' <summary>
    ''' The cadena assertion expects these fields in this order: Curp, TipoContrato, TipoRegimen
    ''' written as 02, NumEmpleado, PeriodicidadPago, ClaveEntFed.
    ''' </summary>
    Private Shared Function Receptor() As NominaReceptor
        Return New NominaReceptor With {.Curp = "XEXX010101HNEXXXA4", .TipoContrato = "01", .TipoRegimen = c_TipoRegimen.Item02,
            .NumEmpleado = "120", .PeriodicidadPago = "04", .ClaveEntFed = "DIF"}
    End Function

    ''' <summary>
    ''' The totals agree with the lines. Sueldos 9000 + SeparacionIndemnizacion 1000 +
    ''' JubilacionPensionRetiro 500 = 10500, the expected TotalPercepciones. Gravado 9000 + 1000 =
    ''' 10000 and exento 0 + 500 = 500 also add to 10500.
    ''' </summary>
    Private Shared Function Percepciones() As NominaPercepciones
        Return New NominaPercepciones With {
            .TotalSueldos = 9000, .TotalSeparacionIndemnizacion = 1000, .TotalJubilacionPensionRetiro = 500,
            .TotalGravado = 10000, .TotalExento = 500,
            .Percepcion = {
                New NominaPercepcionesPercepcion With {.TipoPercepcion = "001", .Clave = "P01", .Concepto = "Sueldo", .ImporteGravado = 9000, .ImporteExento = 0},
                New NominaPercepcionesPercepcion With {.TipoPercepcion = "025", .Clave = "P02", .Concepto = "Indemnizacion", .ImporteGravado = 1000, .ImporteExento = 500}}}
    End Function

    <Fact>
    Public Sub NominaCompletaSeSellaConTotalesYCadena()
        Dim cfd As CFDx = FacturaNomina()
        ' The two deductions add to 800 + 200.5 = 1000.5, which is expected as TotalDeducciones.
        Dim deducciones As New NominaDeducciones With {.TotalOtrasDeducciones = 200.5D, .TotalImpuestosRetenidos = 800,
            .Deduccion = {
                New NominaDeduccionesDeduccion With {.TipoDeduccion = "002", .Clave = "D01", .Concepto = "ISR", .Importe = 800},
                New NominaDeduccionesDeduccion With {.TipoDeduccion = "004", .Clave = "D02", .Concepto = "Otros", .Importe = 200.5D}}}
        Dim otros As New List(Of NominaOtroPago) From {
            New NominaOtroPago With {.TipoOtroPago = "002", .Clave = "O01", .Concepto = "Subsidio", .Importe = 150.25D}}
        Dim incapacidades As New List(Of NominaIncapacidad) From {
            New NominaIncapacidad With {.DiasIncapacidad = 2, .TipoIncapacidad = "02"}}
        ' Arguments go in this order: type, payment date, period start, period end, 15 days paid,
        ' emisor, receptor, then percepciones, otros pagos, deducciones and incapacidades. The
        ' cadena shows the three dates in this same order.
        cfd.Nomina(c_TipoNomina.O, New Date(2026, 11, 30), New Date(2026, 11, 16), New Date(2026, 11, 30), 15,
                   New NominaEmisor With {.RegistroPatronal = "B5510768108"}, Receptor(), Percepciones(), otros, deducciones, incapacidades)

        ' Sella writes the sealed original string into this variable. The last assertion requires
        ' it to match the one recomputed from the document.
        Dim cadena As String = ""
        Dim doc As XDocument = Sella(cfd, cadena, nomina:=True)

        ' The payroll node lives under cfdi:Complemento, not directly under the root.
        Dim nomina As XElement = doc.Root.Element(Cfdi + "Complemento").Element(Nom + "Nomina")
        Assert.NotNull(nomina)
        Assert.Equal(10500D, CDec(nomina.Attribute("TotalPercepciones")))
        Assert.Equal(1000.5D, CDec(nomina.Attribute("TotalDeducciones")))
        Assert.Equal(150.25D, CDec(nomina.Attribute("TotalOtrosPagos")))
        Assert.Equal(2, nomina.Element(Nom + "Percepciones").Elements(Nom + "Percepcion").Count)
        Assert.Equal(2, nomina.Element(Nom + "Deducciones").Elements(Nom + "Deduccion").Count)
        Assert.Single(nomina.Element(Nom + "OtrosPagos").Elements(Nom + "OtroPago"))
        Assert.Single(nomina.Element(Nom + "Incapacidades").Elements(Nom + "Incapacidad"))
        ' The trailing space checks that the namespace is followed by its schema location in the
        ' space-separated pair list.
        Assert.Contains("http://www.sat.gob.mx/nomina12 ", CStr(doc.Root.Attribute(Xsi + "schemaLocation")))

        Dim cadenaNomina As String = cfd.GetCadenaOriginalNomina(doc)
        ' Fields are in schema order: header, emisor, receptor, percepciones totals then each
        ' line, deducciones totals with TotalOtrasDeducciones first, then each deduction, otro
        ' pago, and incapacidad days before type. Decimals carry no padding: 10500, not 10500.00,
        ' and 200.5.
        Assert.Contains("|1.2|O|2026-11-30|2026-11-16|2026-11-30|15|10500|1000.5|150.25|B5510768108" &
                        "|XEXX010101HNEXXXA4|01|02|120|04|DIF|9000|1000|500|10000|500|001|P01|Sueldo|9000|0|025|P02|Indemnizacion|1000|500" &
                        "|200.5|800|002|D01|ISR|800|004|D02|Otros|200.5|002|O01|Subsidio|150.25|2|02", cadenaNomina)
        ' The string made during sealing must equal the one rebuilt from the saved XML.
        Assert.Equal(cadena, cadenaNomina)
    End Sub

    <Fact>
    Public Sub SinDeduccionesNiOtrosPagosNiIncapacidadesLosOmite()
        Dim cfd As CFDx = FacturaNomina()
        ' The groups are passed empty instead of Nothing, and Deducciones has an empty array and
        ' no totals set.
        cfd.Nomina(c_TipoNomina.O, New Date(2026, 11, 30), New Date(2026, 11, 16), New Date(2026, 11, 30), 15,
                   New NominaEmisor With {.RegistroPatronal = "B5510768108"}, Receptor(), Percepciones(),
                   New List(Of NominaOtroPago), New NominaDeducciones With {.Deduccion = {}}, New List(Of NominaIncapacidad))

        Dim doc As XDocument = Sella(cfd, nomina:=True)

        Dim nomina As XElement = doc.Root.Element(Cfdi + "Complemento").Element(Nom + "Nomina")
        Assert.NotNull(nomina)
        Assert.Equal(10500D, CDec(nomina.Attribute("TotalPercepciones")))
        ' An empty group leaves out both its total attribute on Nomina and its child element,
        ' while Percepciones, which has lines, stays.
        Assert.Null(nomina.Attribute("TotalDeducciones"))
        Assert.Null(nomina.Attribute("TotalOtrosPagos"))
        Assert.Null(nomina.Element(Nom + "Deducciones"))
        Assert.Null(nomina.Element(Nom + "OtrosPagos"))
        Assert.Null(nomina.Element(Nom + "Incapacidades"))
        Assert.NotNull(nomina.Element(Nom + "Percepciones"))
    End Sub

End Class
