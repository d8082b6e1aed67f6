''' <summary>
''' Each complement through CFDx as a caller uses it: the sealed document holds the element with
''' its values, schemaLocation pairs its namespace with its XSD, ValidaXML passed (Sella asserts
''' it) and the original chain carries the values in the SAT order.
''' </summary>
<Collection("Licencia")>
Public Class ComplementosTests

    ''' <summary>
    ''' Namespace that the parent of each complement must belong to. Nodo compares the parent's full
    ''' name against it.
    ''' </summary>
    Private Shared ReadOnly cfdi As XNamespace = "http://www.sat.gob.mx/cfd/3"
    Private Shared ReadOnly xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"

    ''' <summary>
    ''' The single complement element, checked to sit under cfdi:Complemento (or another cfdi
    ''' parent) and to have its namespace paired with its XSD in the root's schemaLocation.
    ''' </summary>
    Private Shared Function Nodo(doc As XDocument, ns As XNamespace, nombre As String, xsd As String, Optional padre As String = "Complemento") As XElement
        ' Single throws on zero or on two matches, so every test also proves that its Agrega calls
        ' produced exactly one complement element.
        Dim elemento As XElement = doc.Descendants(ns + nombre).Single()
        Assert.Equal(cfdi + padre, elemento.Parent.Name)
        ' schemaLocation is a space-separated list of namespace/XSD pairs, so a namespace sits at
        ' an even index and its XSD file right after it.
        Dim partes() As String = doc.Root.Attribute(xsi + "schemaLocation").Value.Split(" "c)
        Dim i As Integer = Array.IndexOf(partes, ns.NamespaceName)
        ' i > 0 rejects -1 (namespace absent) and also index 0, so the complement's pair may not
        ' be the first in the list. An odd index would mean the namespace turned up in an XSD
        ' position.
        Assert.True(i > 0 AndAlso i Mod 2 = 0, "schemaLocation sin " & ns.NamespaceName)
        ' Only the file name at the end of the URL is checked, not the folder it is served from.
        Assert.EndsWith("/" & xsd, partes(i + 1))
        Return elemento
    End Function

    <Fact>
    Public Sub Donatarias()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        ' The Date is written as the bare date "2017-01-01" in fechaAutorizacion, and version 1.1
        ' is filled in without being passed.
        cfd.AgregaComplementoDonataria("01", New Date(2017, 1, 1), "Leyenda")
        Dim cadena As String = ""

        Dim d As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/donat", "Donatarias", "donat11.xsd")

        Assert.Equal({"1.1", "01", "2017-01-01", "Leyenda"}, {d.@version, d.@noAutorizacion, d.@fechaAutorizacion, d.@leyenda})
        ' 16.00 is the invoice's transferred-tax total from AgregaConceptoBasico, the last value
        ' before the complement, and the chain closes with "||".
        Assert.EndsWith("|16.00|1.1|01|2017-01-01|Leyenda||", cadena)
    End Sub

    <Fact>
    Public Sub ImpuestosLocalesConSusTotales()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        ' Each list gets a single entry, so the totals asserted below (3.45 retained, 2.17
        ' transferred) equal these amounts.
        cfd.AgregaImpuestoLocalRetencion("ISH", 3, 3.45)
        cfd.AgregaImpuestoLocalTraslado("Cedular", 2, 2.17)
        Dim cadena As String = ""

        Dim l As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/implocal", "ImpuestosLocales", "implocal.xsd")

        Assert.Equal({"1.0", "3.45", "2.17"}, {l.@version, l.@TotaldeRetenciones, l.@TotaldeTraslados})
        Dim r As XElement = l.Elements(l.Name.Namespace + "RetencionesLocales").Single()
        Assert.Equal({"ISH", "3", "3.45"}, {r.@ImpLocRetenido, r.@TasadeRetencion, r.@Importe})
        Dim t As XElement = l.Elements(l.Name.Namespace + "TrasladosLocales").Single()
        Assert.Equal({"Cedular", "2", "2.17"}, {t.@ImpLocTrasladado, t.@TasadeTraslado, t.@Importe})
        ' Both totals precede the lists, and the retention precedes the transfer, whatever order
        ' the Agrega calls were made in.
        Assert.EndsWith("|16.00|1.0|3.45|2.17|ISH|3|3.45|Cedular|2|2.17||", cadena)
    End Sub

    <Fact>
    Public Sub ServicioParcialDeConstruccion()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        ' NoExterior is passed by name after CodigoPostal, yet the chain below places it right
        ' after Calle. The complement's own order decides the chain, not the order of the
        ' arguments.
        cfd.AgregaServicioParcial("1.0", "LIC-123", "Reforma", "Cuauhtemoc", "09", "06000", NoExterior:="10")
        Dim cadena As String = ""

        Dim p As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/servicioparcialconstruccion", "parcialesconstruccion", "servicioparcialconstruccion.xsd")

        Assert.Equal({"1.0", "LIC-123"}, {p.@Version, p.@NumPerLicoAut})
        Dim i As XElement = p.Elements(p.Name.Namespace + "Inmueble").Single()
        Assert.Equal({"Reforma", "10", "Cuauhtemoc", "09", "06000"}, {i.@Calle, i.@NoExterior, i.@Municipio, i.@Estado, i.@CodigoPostal})
        Assert.EndsWith("|16.00|1.0|LIC-123|Reforma|10|Cuauhtemoc|09|06000||", cadena)
    End Sub

    <Fact>
    Public Sub NotariosPublicosConDosInmueblesYCopropietarios()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        ' The third and fourth arguments swap places in the chain ("2", "10" come out as "10|2").
        ' The second property's empty strings leave no empty fields between bars
        ' ("Juarez|5|Toluca").
        cfd.AgregaInmueble("03", "Reforma", "2", "10", "Centro", "", "", "Cuauhtemoc", "09", "MEX", "06000")
        cfd.AgregaInmueble("01", "Juarez", "", "5", "", "", "", "Toluca", "15", "MEX", "50000")
        ' Passed as 100, 16, 116, these amounts appear in the chain as 116|100|16.
        cfd.AgregaDatosDeOperacion("1234", "2017-01-01", 100, 16, 116)
        ' In the chain the CURP comes first, then 12|09|CDMX.
        cfd.AgregaNotario("12", "AAAA800101HDFRRN01", "09", "CDMX")
        cfd.AgregaDatosEnajenante(NotariosPublicosDatosEnajenanteCoproSocConyugalE.No, New NotariosPublicosDatosEnajenanteDatosUnEnajenante With {
            .Nombre = "Juan", .ApellidoPaterno = "Perez", .ApellidoMaterno = "Lopez", .RFC = "PELJ800101AB1", .CURP = "PELJ800101HDFRRN02"})
        ' Si together with a list of co-owners. The Decimal percentages 60.5 and 39.5 come out as
        ' written, without padding to two places.
        cfd.AgregaDatosAdquiriente(NotariosPublicosDatosAdquirienteCoproSocConyugalE.Si, New NotariosPublicosDatosAdquirienteDatosAdquirientesCopSC With {
            .DatosAdquirienteCopSC = {
                New NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC With {.Nombre = "Ana", .ApellidoPaterno = "Garcia", .RFC = "GAAA800101AB1", .Porcentaje = 60.5D},
                New NotariosPublicosDatosAdquirienteDatosAdquirientesCopSCDatosAdquirienteCopSC With {.Nombre = "Luis", .ApellidoPaterno = "Ruiz", .RFC = "RULU800101AB1", .Porcentaje = 39.5D}}})
        Dim cadena As String = ""

        Dim n As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/notariospublicos", "NotariosPublicos", "notariospublicos.xsd")

        Dim np As XNamespace = n.Name.Namespace
        Assert.Equal("1.0", n.@Version)
        Dim inmuebles = n.Element(np + "DescInmuebles").Elements(np + "DescInmueble").ToList()
        Assert.Equal({"03", "Reforma", "09", "Juarez", "15"}, {inmuebles(0).@TipoInmueble, inmuebles(0).@Calle, inmuebles(0).@Estado, inmuebles(1).@Calle, inmuebles(1).@Estado})
        Dim notario As XElement = n.Element(np + "DatosNotario")
        Assert.Equal({"12", "09", "CDMX"}, {notario.@NumNotaria, notario.@EntidadFederativa, notario.@Adscripcion})
        Assert.Equal("PELJ800101AB1", n.Element(np + "DatosEnajenante").Element(np + "DatosUnEnajenante").@RFC)
        Dim copropietarios = n.Element(np + "DatosAdquiriente").Element(np + "DatosAdquirientesCopSC").Elements(np + "DatosAdquirienteCopSC").ToList()
        Assert.Equal({"Ana", "60.5", "Luis", "39.5"}, {copropietarios(0).@Nombre, copropietarios(0).@Porcentaje, copropietarios(1).@Nombre, copropietarios(1).@Porcentaje})
        Assert.EndsWith("|16.00|1.0|03|Reforma|10|2|Centro|Cuauhtemoc|09|MEX|06000|01|Juarez|5|Toluca|15|MEX|50000" &
                        "|1234|2017-01-01|116|100|16|AAAA800101HDFRRN01|12|09|CDMX" &
                        "|No|Juan|Perez|Lopez|PELJ800101AB1|PELJ800101HDFRRN02|Si|Ana|Garcia|GAAA800101AB1|60.5|Luis|Ruiz|RULU800101AB1|39.5||", cadena)
    End Sub

    <Fact>
    Public Sub Divisas()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        cfd.AgregaTipoOperacionDivisa(DivisasTipoOperacion.venta)
        Dim cadena As String = ""

        Dim d As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/divisas", "Divisas", "divisas.xsd")

        Assert.Equal({"1.0", "venta"}, {d.@version, d.@tipoOperacion})
        Assert.EndsWith("|16.00|1.0|venta||", cadena)
    End Sub

    <Fact>
    Public Sub INEConDosEntidadesCadaUnaConSusContabilidades()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        ' The entity added next expects both accounts collected so far, 123456 and 123457.
        cfd.AgregaIdContabilidadINE(123456)
        cfd.AgregaIdContabilidadINE(123457)
        cfd.AgregaEntidadINE(t_ClaveEntidad.JAL, INEEntidadAmbito.Local, True)
        ' After the clear, the test expects DIF to carry only 654321.
        cfd.LimpiarIdContabilidadINE()
        cfd.AgregaIdContabilidadINE(654321)
        cfd.AgregaEntidadINE(t_ClaveEntidad.DIF, INEEntidadAmbito.Federal, True)
        ' 999 is the root-level IdContabilidad. EjecutivoNacional is written as "Ejecutivo
        ' Nacional", with a space.
        cfd.AgregaDatosINE(INETipoProceso.Ordinario, INETipoComite.EjecutivoNacional, True, 999, True)
        Dim cadena As String = ""

        Dim ine As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/ine", "INE", "ine11.xsd")

        Assert.Equal({"1.1", "Ordinario", "Ejecutivo Nacional", "999"}, {ine.@Version, ine.@TipoProceso, ine.@TipoComite, ine.@IdContabilidad})
        Dim entidades = ine.Elements(ine.Name.Namespace + "Entidad").Select(
            Function(e) e.@ClaveEntidad & ":" & e.@Ambito & ":" & String.Join(",", e.Elements(ine.Name.Namespace + "Contabilidad").Select(Function(c) c.@IdContabilidad)))
        Assert.Equal({"JAL:Local:123456,123457", "DIF:Federal:654321"}, entidades)
        Assert.EndsWith("|16.00|1.1|Ordinario|Ejecutivo Nacional|999|JAL|Local|123456|123457|DIF|Federal|654321||", cadena)
    End Sub

    <Fact>
    Public Sub LeyendasFiscalesConDosLeyendas()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        ' "isr" is written upper-cased as ISR. The second leyenda's empty disposicion and norma
        ' are omitted, leaving only its text in the chain. AgregaDatosLeyendaFiscal then adds the
        ' complement holding both.
        cfd.AgregaLeyenda("isr", "Art. 1", "Texto uno")
        cfd.AgregaLeyenda("", "", "Texto dos")
        cfd.AgregaDatosLeyendaFiscal()
        Dim cadena As String = ""

        Dim l As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/leyendasFiscales", "LeyendasFiscales", "leyendasFisc.xsd")

        Assert.Equal("1.0", l.@version)
        Dim leyendas = l.Elements(l.Name.Namespace + "Leyenda").ToList()
        Assert.Equal({"ISR", "Art. 1", "Texto uno", "Texto dos"}, {leyendas(0).@disposicionFiscal, leyendas(0).@norma, leyendas(0).@textoLeyenda, leyendas(1).@textoLeyenda})
        Assert.EndsWith("|16.00|1.0|ISR|Art. 1|Texto uno|Texto dos||", cadena)
    End Sub

    <Fact>
    Public Sub PagosConDosPagosCadaUnoConSusDocumentosEImpuestos()
        ' Type "P" makes the root's TipoDeComprobante P, as asserted below.
        Dim cfd As CFDx = NuevaFactura("P")
        AgregaConceptoBasico(cfd)
        ' Documents and taxes are queued before the AgregaPago that owns them. The second payment
        ' carries only document B and the 4.14 transfer, so the test expects each payment to take
        ' what was queued since the previous one. The amounts 1000, 400 and 600 become
        ' 1000.00|400.00|600.00.
        cfd.AgregaPagoImpuestoDoctoRelacionado("5FB2822E-396D-4725-8521-CDC4BDD20CCF", "A", "10", "MXN", 0, "PPD", "1", 1000, 400, 600)
        cfd.AgregaPagoImpuestoRetenido("001", 10)
        cfd.AgregaPagoImpuestoTraslado("002", 64, 0.16, "Tasa")
        cfd.AgregaPago(New Date(2026, 11, 30, 12, 0, 0), "03", "MXN", 0, 400, "OP1", "", "", "", "")
        ' Previous balance 30 and paid 30 leave 0. The test expects the zero ImpSaldoInsoluto to
        ' be omitted.
        cfd.AgregaPagoImpuestoDoctoRelacionado("A1B2C3D4-396D-4725-8521-CDC4BDD20CCF", "B", "20", "USD", 0, "PPD", "2", 30, 30, 0)
        cfd.AgregaPagoImpuestoTraslado("002", 4.14, 0.16, "Tasa")
        ' Exchange rate 20.5 is written as "20.50". The first payment's 0 leaves TipoCambioP
        ' absent.
        cfd.AgregaPago(New Date(2026, 12, 1, 9, 0, 0), "02", "USD", 20.5, 30, "", "", "", "", "")
        Dim cadena As String = ""

        Dim doc As XDocument = Sella(cfd, cadena)
        Dim p As XElement = Nodo(doc, "http://www.sat.gob.mx/Pagos", "Pagos", "Pagos10.xsd")

        Dim pg As XNamespace = p.Name.Namespace
        Assert.Equal({"P", "1.0"}, {doc.Root.@TipoDeComprobante, p.@Version})
        Dim pagos = p.Elements(pg + "Pago").ToList()
        Assert.Equal({"MXN", "400.00", Nothing, "USD", "30.00", "20.50"}, {pagos(0).@MonedaP, pagos(0).@Monto, pagos(0).@TipoCambioP, pagos(1).@MonedaP, pagos(1).@Monto, pagos(1).@TipoCambioP})
        Dim doctos = pagos.Select(Function(x) x.Elements(pg + "DoctoRelacionado").Single()).ToList()
        Assert.Equal({"A", "600.00", "B", Nothing}, {doctos(0).@Serie, doctos(0).@ImpSaldoInsoluto, doctos(1).@Serie, doctos(1).@ImpSaldoInsoluto})
        Dim impuestos = pagos.Select(Function(x) x.Elements(pg + "Impuestos").Single()).ToList()
        Assert.Equal({"10.00", "64.00", Nothing, "4.14"}, {impuestos(0).@TotalImpuestosRetenidos, impuestos(0).@TotalImpuestosTrasladados, impuestos(1).@TotalImpuestosRetenidos, impuestos(1).@TotalImpuestosTrasladados})
        Assert.Equal("10.00", impuestos(0).Element(pg + "Retenciones").Element(pg + "Retencion").@Importe)
        ' The second payment has no retention, so both the Retenciones element and
        ' TotalImpuestosRetenidos are absent.
        Assert.Empty(impuestos(1).Elements(pg + "Retenciones"))
        Assert.EndsWith("|16.00|1.0|2026-11-30T12:00:00|03|MXN|400.00|OP1" &
                        "|5FB2822E-396D-4725-8521-CDC4BDD20CCF|A|10|MXN|PPD|1|1000.00|400.00|600.00|10.00|64.00|001|10.00|002|Tasa|0.160000|64.00" &
                        "|2026-12-01T09:00:00|02|USD|20.50|30.00|A1B2C3D4-396D-4725-8521-CDC4BDD20CCF|B|20|USD|PPD|2|30.00|30.00|4.14|002|Tasa|0.160000|4.14||", cadena)
    End Sub

    <Fact>
    Public Sub InstitucionEducativaEnElConcepto()
        Dim cfd As CFDx = NuevaFactura()
        Dim escuela As New instEducativas With {.version = "1.0", .nombreAlumno = "Juan Perez", .CURP = "PERJ000101HDFRRN09",
                                                .nivelEducativo = instEducativasNivelEducativo.Profesionaltécnico, .autRVOE = "RVOE123"}
        ' DevuelveNodoIEDU turns the object into a node placed in the concept's
        ' ComplementoConcepto.Any.
        AgregaConceptoBasico(cfd, New ComprobanteConceptoComplementoConcepto With {.Any = cfd.DevuelveNodoIEDU(escuela)})
        Dim cadena As String = ""

        ' Passes "ComplementoConcepto" as the parent, because this complement sits inside the
        ' concept, not under cfdi:Complemento.
        Dim i As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/iedu", "instEducativas", "iedu.xsd", "ComplementoConcepto")

        Assert.Equal(cfdi + "Concepto", i.Parent.Parent.Name)
        ' The enum member Profesionaltécnico is written as "Profesional técnico".
        Assert.Equal({"1.0", "Juan Perez", "PERJ000101HDFRRN09", "Profesional técnico", "RVOE123"}, {i.@version, i.@nombreAlumno, i.@CURP, i.@nivelEducativo, i.@autRVOE})
        ' Contains rather than EndsWith, because the concept complement sits mid-chain, between
        ' the concept's tax and the invoice's tax totals.
        Assert.Contains("|Consultoria|100.00|100.00|100.00|002|Tasa|0.160000|16.00|1.0|Juan Perez|PERJ000101HDFRRN09|Profesional técnico|RVOE123|002|Tasa|0.160000|16.00|16.00||", cadena)
    End Sub

    <Fact>
    Public Sub PorCuentaDeTercerosEnElConcepto()
        Dim cfd As CFDx = NuevaFactura()
        ' An empty Impuestos object still produces one element, as Assert.Single checks.
        Dim terceros As New PorCuentadeTerceros With {.version = "1.1", .rfc = "AAA010101AAA", .Impuestos = New PorCuentadeTercerosImpuestos}
        AgregaConceptoBasico(cfd, New ComprobanteConceptoComplementoConcepto With {.Any = cfd.DevuelveNodoPorTerceros(terceros)})
        Dim cadena As String = ""

        Dim t As XElement = Nodo(Sella(cfd, cadena), "http://www.sat.gob.mx/terceros", "PorCuentadeTerceros", "terceros11.xsd", "ComplementoConcepto")

        Assert.Equal(cfdi + "Concepto", t.Parent.Parent.Name)
        Assert.Equal({"1.1", "AAA010101AAA"}, {t.@version, t.@rfc})
        Assert.Single(t.Elements(t.Name.Namespace + "Impuestos"))
        Assert.Contains("|0.160000|16.00|1.1|AAA010101AAA|002|Tasa|0.160000|16.00|16.00||", cadena)
    End Sub

    <Fact>
    Public Sub ValidaXMLReportaUnComplementoIncompleto()
        Dim cfd As CFDx = NuevaFactura()
        AgregaConceptoBasico(cfd)
        cfd.AgregaTipoOperacionDivisa(DivisasTipoOperacion.compra)
        Dim doc As XDocument = Sella(cfd)
        ' The attribute is removed after sealing, so only ValidaXML, run on the loaded XDocument,
        ' can catch it.
        doc.Descendants(XNamespace.Get("http://www.sat.gob.mx/divisas") + "Divisas").Single().Attribute("tipoOperacion").Remove()
        Dim errores As String = ""

        Assert.False(cfd.ValidaXML(doc, errores))

        Assert.Contains("tipoOperacion", errores)
    End Sub

End Class
