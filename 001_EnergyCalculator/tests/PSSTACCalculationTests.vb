Imports CommonUtility

Public Class PSSTACCalculationTests

    ' Base-input record of a CO2 booster (English units: F, psia, Btu/h), fields as the LT, MT and PC
    ' passes hand them on by position: 2 LT Te, 4/15 min. gas cooler temp, 5/16 rated suction
    ' superheat, 6/17 liquid subcooling, 7/18 evaporator superheat, 13 MT Te, 24/27 non-useful
    ' superheat LT/MT, 25/26 gas cooler approach sub-/transcritical, 28 design gas cooler outlet,
    ' 29 flash tank bar, 30/31 LT/MT load, 32 fan power % ("" = 6).
    Private Shared ReadOnly BaseInputs As String = String.Join("|", New String() {
        "Booster", "LT", "-20", "", "50", "18", "5", "10", "", "", "", "",
        "MT", "20", "", "50", "18", "0", "10", "", "", "", "", "",
        "5", "10", "5", "5", "95", "35", "60000", "240000", ""})

    ' Mid-point temperatures (F) and hours of the weather bins.
    Private Shared ReadOnly BinHrs() As String = {"40|55|70|85|100", "1800|2400|2300|1700|560"}

    ''' <summary>Coefficient record: 0 count, 1 model, 3-12 capacity, 14-23 power, 25-34 mass flow.</summary>
    Private Shared Function Row(intCount As Integer, strModel As String, dblCap() As Double, dblPow() As Double, dblFlow() As Double) As String
        Dim strFields(34) As String
        strFields(0) = intCount.ToString()
        strFields(1) = strModel
        For i As Integer = 0 To 9
            strFields(3 + i) = If(i < dblCap.Length, dblCap(i), 0).ToString("R")
            strFields(14 + i) = If(i < dblPow.Length, dblPow(i), 0).ToString("R")
            strFields(25 + i) = If(i < dblFlow.Length, dblFlow(i), 0).ToString("R")
        Next
        Return String.Join("|", strFields)
    End Function

    ' LT: capacity (Btu/h) and power (W) in Te, Tc. MT and PC: power (W) and mass flow (lb/h) in
    ' suction Te and gas cooler pressure (psia).
    Private Shared ReadOnly LTRows() As String = {Row(3, "LT-CO2-A", {45600, 800, -130}, {960, 8, 20}, {})}
    Private Shared ReadOnly MTRows() As String = {Row(4, "MT-CO2-A", {}, {500, 40, 4}, {560, 21, -0.1}),
                                                  Row(2, "MT-CO2-B", {}, {700, 55, 5.2}, {760, 28, -0.13})}
    Private Shared ReadOnly PCRows() As String = {Row(5, "PC-CO2-A", {}, {-2175, 30, 3}, {116.5, 15, -0.08})}
    Private Shared ReadOnly MTDefault() As String = {"MT-CO2-A|500|40|4|0|0|0|0|0|0|0|x|560|21|-0.1|0|0|0|0|0|0|0"}

    Private Shared Function Parse(strOutput As String) As Dictionary(Of String, Double)
        Dim dicValues As New Dictionary(Of String, Double)
        For Each strPair As String In strOutput.Split("|"c)
            Dim intColon As Integer = strPair.LastIndexOf(":"c)
            dicValues(strPair.Substring(0, intColon)) = Double.Parse(strPair.Substring(intColon + 1), Globalization.CultureInfo.InvariantCulture)
        Next
        Return dicValues
    End Function

    Private Shared Function Run(blnPC As Boolean) As Dictionary(Of String, Double)
        Dim objCalc As New clsPSSTACCalculation()
        Dim strOutput As String = objCalc.PerformTACCalculations_PSS(BaseInputs, LTRows, MTRows, MTDefault, BinHrs, "e",
            IsPC:=blnPC, PCCoefficientsData:=If(blnPC, PCRows, Nothing), ByPassSH:=10)
        Assert.False(String.IsNullOrEmpty(strOutput), "no result: " & clsPSSTACCalculation.errorMessageCo2Booster)
        Return Parse(strOutput)
    End Function

    ''' <summary>
    ''' Annual LT and MT compressor energy of a booster over five weather bins (8760 h). The LT
    ''' compressors (3 x 1200 W at -20/20 F) cycle to the LT load all year; the MT stage lifts the
    ''' whole flow to the gas cooler and carries four fifths of the load, so it takes far more.
    ''' </summary>
    <Fact>
    Public Sub PerformTACCalculations_PSS_GivesAnnualLTAndMTPower()
        Dim dicResult As Dictionary(Of String, Double) = Run(False)
        Dim dblLT As Double = dicResult("LT Annual Power")     ' MWh
        Dim dblMT As Double = dicResult("MT Annual Power")
        Assert.InRange(dicResult("% Loaded LT"), 1.0, 100.0)
        Dim dblLTExpected As Double = 3 * 1200 * 8760 / (1 + dicResult("% Loaded LT") / 100) / 1000000.0
        Assert.InRange(dblLT, dblLTExpected - 0.1, dblLTExpected + 0.1)
        Assert.InRange(dblMT, 5 * dblLT, 400.0)
        Assert.InRange(dicResult("Bipass Massflow Ratio"), 0.1, 0.9)
        ' A model row with no units changes nothing.
        Dim dicZero As Dictionary(Of String, Double) = Parse(New clsPSSTACCalculation().PerformTACCalculations_PSS(BaseInputs, LTRows,
            {MTRows(0), MTRows(1), Row(0, "MT-CO2-C", {}, {700, 55, 5.2}, {760, 28, -0.1})}, MTDefault, BinHrs, "e", ByPassSH:=10))
        Assert.Equal(dicResult("MT Wt. DLT"), dicZero("MT Wt. DLT"))
        Assert.Equal(dicResult("Annual Fan Power"), dicZero("Annual Fan Power"))
    End Sub

    ''' <summary>
    ''' Parallel compression takes the flash gas at the flash tank pressure instead of expanding it
    ''' to the MT suction, so the MT plus PC energy is below the MT energy of the plain booster.
    ''' </summary>
    <Fact>
    Public Sub ParallelCompressionNeedsLessThanTheBooster()
        Dim dblBase As Double = Run(False)("MT Annual Power")
        Dim dicPC As Dictionary(Of String, Double) = Run(True)
        Assert.InRange(dicPC("MT Annual Power"), 0.5 * dblBase, 0.99 * dblBase)
        Assert.InRange(dicPC("%PC Loaded"), 1.0, 100.0)
        ' A PC model row with no units changes nothing.
        Dim dicZero As Dictionary(Of String, Double) = Parse(New clsPSSTACCalculation().PerformTACCalculations_PSS(BaseInputs, LTRows, MTRows, MTDefault, BinHrs, "e",
            IsPC:=True, PCCoefficientsData:={PCRows(0), Row(0, "PC-CO2-Z", {}, {-2175, 30, 3}, {116.5, 15, -0.08})}, ByPassSH:=10))
        Assert.Equal(dicPC("PC Wt. DLT"), dicZero("PC Wt. DLT"))
    End Sub

End Class
