' Nomina 1.2 (nomina12.xsd), namespace http://www.sat.gob.mx/nomina12

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12"), XmlRoot([Namespace]:="http://www.sat.gob.mx/nomina12", IsNullable:=False)>
Public Class Nomina
    ''' <summary>
    ''' Emisor, Receptor, Percepciones and Deducciones are single optional child elements, and any
    ''' of them left as Nothing is omitted.
    ''' </summary>
    Public Property Emisor As NominaEmisor
    Public Property Receptor As NominaReceptor
    Public Property Percepciones As NominaPercepciones
    Public Property Deducciones As NominaDeducciones
    ''' <summary>
    ''' OtrosPagos and Incapacidades get wrappers (&lt;OtrosPagos&gt;, &lt;Incapacidades&gt;) around
    ''' their items, unlike Percepcion and Deduccion, which repeat directly.
    ''' </summary>
    <XmlArrayItem("OtroPago", IsNullable:=False)>
    Public Property OtrosPagos() As NominaOtroPago()
    <XmlArrayItem("Incapacidad", IsNullable:=False)>
    Public Property Incapacidades() As NominaIncapacidad()
    <XmlAttribute()> Public Property Version As String
    ''' <summary>
    ''' Always written by member name. c_TipoNomina below is a named type in the nomina12 namespace,
    ''' so its values appear literally as O or E.
    ''' </summary>
    <XmlAttribute()> Public Property TipoNomina As c_TipoNomina
    ''' <summary>
    ''' The three payment dates use DataType:="date", so only the date part is written and any time
    ''' component is dropped.
    ''' </summary>
    <XmlAttribute(DataType:="date")> Public Property FechaPago As Date
    <XmlAttribute(DataType:="date")> Public Property FechaInicialPago As Date
    <XmlAttribute(DataType:="date")> Public Property FechaFinalPago As Date
    ''' <summary>
    ''' NumDiasPagados is always written and keeps its Decimal scale: 15D gives "15" and 15.000D
    ''' gives "15.000".
    ''' </summary>
    <XmlAttribute()> Public Property NumDiasPagados As Decimal
    <XmlAttribute()> Public Property TotalPercepciones As Decimal
    ''' <summary>
    ''' The three totals appear only when their Specified flags are True, and nothing here sums them
    ''' from Percepciones, Deducciones or OtrosPagos.
    ''' </summary>
    <XmlIgnore()> Public Property TotalPercepcionesSpecified As Boolean
    <XmlAttribute()> Public Property TotalDeducciones As Decimal
    <XmlIgnore()> Public Property TotalDeduccionesSpecified As Boolean
    <XmlAttribute()> Public Property TotalOtrosPagos As Decimal
    <XmlIgnore()> Public Property TotalOtrosPagosSpecified As Boolean
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaEmisor
    <XmlAttribute()> Public Property RegistroPatronal As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaReceptor
    <XmlAttribute()> Public Property Curp As String
    <XmlAttribute()> Public Property TipoContrato As String
    <XmlAttribute()> Public Property TipoRegimen As c_TipoRegimen
    <XmlAttribute()> Public Property NumEmpleado As String
    <XmlAttribute()> Public Property PeriodicidadPago As String
    <XmlAttribute()> Public Property ClaveEntFed As String
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepciones
    <XmlElement("Percepcion")>
    Public Property Percepcion() As NominaPercepcionesPercepcion()
    ''' <summary>
    ''' None of the five totals has a Specified flag, so each is always written, including
    ''' TotalSeparacionIndemnizacion and TotalJubilacionPensionRetiro as 0 when unset.
    ''' </summary>
    <XmlAttribute()> Public Property TotalSueldos As Decimal
    <XmlAttribute()> Public Property TotalSeparacionIndemnizacion As Decimal
    <XmlAttribute()> Public Property TotalJubilacionPensionRetiro As Decimal
    <XmlAttribute()> Public Property TotalGravado As Decimal
    <XmlAttribute()> Public Property TotalExento As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaPercepcionesPercepcion
    <XmlAttribute()> Public Property TipoPercepcion As String
    <XmlAttribute()> Public Property Clave As String
    <XmlAttribute()> Public Property Concepto As String
    <XmlAttribute()> Public Property ImporteGravado As Decimal
    <XmlAttribute()> Public Property ImporteExento As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaDeducciones
    <XmlElement("Deduccion")>
    Public Property Deduccion() As NominaDeduccionesDeduccion()
    ''' <summary>
    ''' Both deduction totals are always written, as 0 when unset.
    ''' </summary>
    <XmlAttribute()> Public Property TotalOtrasDeducciones As Decimal
    <XmlAttribute()> Public Property TotalImpuestosRetenidos As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaDeduccionesDeduccion
    <XmlAttribute()> Public Property TipoDeduccion As String
    <XmlAttribute()> Public Property Clave As String
    <XmlAttribute()> Public Property Concepto As String
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaOtroPago
    <XmlAttribute()> Public Property TipoOtroPago As String
    <XmlAttribute()> Public Property Clave As String
    <XmlAttribute()> Public Property Concepto As String
    <XmlAttribute()> Public Property Importe As Decimal
End Class

<Serializable(), XmlType(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Class NominaIncapacidad
    ''' <summary>
    ''' Integer day count with no Specified flag, always written.
    ''' </summary>
    <XmlAttribute()> Public Property DiasIncapacidad As Integer
    <XmlAttribute()> Public Property TipoIncapacidad As String
End Class

<Serializable(), XmlType([Namespace]:="http://www.sat.gob.mx/nomina12")>
Public Enum c_TipoNomina
    O
    E
End Enum
