' Stand-in for RunSELDALIX.exe, the external plate heat-exchanger selection program that 001's clsSELDALIX
' starts in the current working directory. The real program can't be had here. This one reads the one-line
' input file that clsSELDALIX.CreateInputFile writes (SELDALIXInput.daT), sizes a liquid subcooler / economizer
' for each model of a small brazed-plate range (heat balance, LMTD, plate count, channel pressure drops) and
' writes SELDALIXOutput.csv: a header and one 17-field row per model that fits, the row layout that
' clsSELDALIX.ReadOutputFile reads. Units are those of the input: English (F, lb/h, Btu/h, psi) or metric
' (C, kg/h, W, kPa) when its IsMetric field is 1.
Module Program

    ''' <summary>Model name, heat-transfer area per plate (ft2), most plates, channel pressure-drop factor, height x width (mm), connections.</summary>
    Private ReadOnly Models As Object()() = {
        New Object() {"BP10", 0.09, 40, 0.0001, "180x70", "3/4 in. Solder"},
        New Object() {"BP20", 0.2, 60, 0.00004, "280x100", "7/8 in. Solder"},
        New Object() {"BP30", 0.3, 100, 0.00002, "320x120", "1-1/8 in. Solder"},
        New Object() {"BP50", 0.55, 150, 0.000008, "500x125", "1-5/8 in. Solder"}}

    Private Const UValue As Double = 350.0 ' Btu/h ft2 F, plate exchanger liquid / evaporating refrigerant

    Function Main() As Integer
        Dim strFields() As String = File.ReadAllLines("SELDALIXInput.daT")(0).Split(","c)
        Dim inv As CultureInfo = CultureInfo.InvariantCulture
        Dim dblIn(14) As Double
        For i As Integer = 0 To 14
            If i <> 4 AndAlso i <> 9 Then dblIn(i) = Double.Parse(strFields(i), inv)
        Next
        Dim blnCounter As Boolean = Boolean.Parse(strFields(4))
        Dim strRef As String = strFields(9).ToUpper().Replace("-", "")
        Dim blnMetric As Boolean = dblIn(13) = 1
        Dim dblT As Func(Of Double, Double) = Function(v) If(blnMetric, v * 1.8 + 32, v)
        Dim dblFlow As Double = If(blnMetric, 2.20462, 1.0)
        Dim dblDp As Double = If(blnMetric, 1 / 6.89476, 1.0)

        Dim dblCondTemp As Double = dblT(dblIn(0)), dblSuperHeat As Double = dblIn(1) * If(blnMetric, 1.8, 1)
        Dim dblEvapFlow As Double = dblIn(2) * dblFlow, dblDew As Double = dblT(dblIn(3))
        Dim dblLiqIn As Double = dblCondTemp - dblIn(7) * If(blnMetric, 1.8, 1), dblLiqOut As Double = dblT(dblIn(8))
        Dim dblQuality As Double = Math.Min(Math.Max(dblIn(10), 0), 1)
        Dim dblLiqFlow As Double = dblEvapFlow + Math.Max(dblIn(12), 0) * dblFlow

        ' Liquid and vapour heat capacity and latent heat (Btu/lb F, Btu/lb) of the refrigerant family.
        Dim dblCpL As Double = 0.34, dblHfg As Double = 75.0
        If strRef.Contains("744") Then dblCpL = 0.65 : dblHfg = 100.0
        If strRef.Contains("717") Then dblCpL = 1.12 : dblHfg = 540.0
        If strRef.Contains("290") Then dblCpL = 0.62 : dblHfg = 150.0
        Dim dblLoad As Double = dblLiqFlow * dblCpL * (dblLiqIn - dblLiqOut)
        Dim dblHxOut As Double = dblDew + dblSuperHeat
        Dim dblHxFlow As Double = dblLoad / (dblHfg * (1 - dblQuality) + 0.22 * dblSuperHeat)

        Dim dblDt1, dblDt2 As Double
        If blnCounter Then
            dblDt1 = dblLiqIn - dblHxOut : dblDt2 = dblLiqOut - dblDew
        Else
            dblDt1 = dblLiqIn - dblDew : dblDt2 = dblLiqOut - dblHxOut
        End If
        Dim lstRows As New List(Of String) From {"Model,HeatLoad,HxInlet,HxOutlet,HxFlow,HxDP,HxTemp,LiqInlet,LiqOutlet,LiqFlow,LiqDP,Warnings,Plates,Parallel,Dimensions,Connections,HasResult"}
        If dblLoad > 0 AndAlso dblDt1 > 0 AndAlso dblDt2 > 0 Then
            Dim dblLmtd As Double = If(Math.Abs(dblDt1 - dblDt2) < 0.000001, dblDt1, (dblDt1 - dblDt2) / Math.Log(dblDt1 / dblDt2))
            Dim dblArea As Double = dblLoad / (UValue * dblLmtd)
            For Each objModel As Object() In Models
                Dim intPlates As Integer = CInt(Math.Ceiling(dblArea / CDbl(objModel(1)))) + 2
                Dim intUnits As Integer = CInt(Math.Ceiling(intPlates / CDbl(objModel(2))))
                intPlates = CInt(Math.Ceiling(intPlates / intUnits))
                Dim dblChannels As Double = Math.Max((intPlates - 1) \ 2, 1) * intUnits
                Dim dblHxDp As Double = CDbl(objModel(3)) * (dblHxFlow / dblChannels) ^ 2 * 4
                Dim dblLiqDp As Double = CDbl(objModel(3)) * (dblLiqFlow / dblChannels) ^ 2
                Dim strWarn As String = ""
                If dblIn(5) > 0 AndAlso dblHxDp > dblIn(5) / dblDp Then strWarn &= "High evaporating pressure drop. "
                If dblIn(6) > 0 AndAlso dblLiqDp > dblIn(6) / dblDp Then strWarn &= "High liquid pressure drop. "
                Dim dblOutT As Func(Of Double, String) = Function(v) (If(blnMetric, (v - 32) / 1.8, v)).ToString("0.0", inv)
                lstRows.Add(String.Join(",", objModel(0), (dblLoad * If(blnMetric, 0.29307, 1)).ToString("0", inv), dblOutT(dblDew), dblOutT(dblHxOut),
                    (dblHxFlow / dblFlow).ToString("0.0", inv), (dblHxDp / dblDp).ToString("0.00", inv), dblOutT(dblDew), dblOutT(dblLiqIn), dblOutT(dblLiqOut),
                    (dblLiqFlow / dblFlow).ToString("0.0", inv), (dblLiqDp / dblDp).ToString("0.00", inv), strWarn.Trim(), intPlates, intUnits,
                    objModel(4) & "x" & (intPlates * 2.3 + 10).ToString("0", inv), objModel(5), "True"))
            Next
        End If
        File.WriteAllLines("SELDALIXOutput.csv", lstRows)
        Return 0
    End Function

End Module
