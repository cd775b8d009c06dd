Imports CommonUtility

''' <summary>
''' Condenser heat rejection, mechanical-room ventilation and discharge line temperature
''' on the shipped R-404A scrolls, English units unless a test says otherwise.
''' </summary>
<Collection("EnergyCalculator")>
Public Class HeatRejectionVentilationDischargeTests

    Public Sub New()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.objPerfDll.SetRefrigerant("R404A")
        clsCommonUtility.objPerfDll.MetricUnits = False
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UseMetric = False
        clsCommonUtility.UUnitCapacity = "Btu/hr"
        clsCommonUtility.UUnitMassFlow = "lbs/hr"
        clsCommonUtility.VI_NONVI = EnumVI_NONVI.NONVI
        clsCommonUtility.MechanicalRoomVentilAir = ""
        clsCommonUtility.CHRIncludeOrExclude = ""
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.IsCompressor = True, .ReturnGasTemp = 65, .SubcoolingTemp = 15}
    End Sub

    ''' <summary>Share of the compressor power that heats the machine room at Tc (F).</summary>
    Private Shared Function RoomHeatFraction(dblTc As Double) As Double
        Return -0.01704 * dblTc + 0.0000561 * dblTc ^ 2 + 1.314
    End Function

    ''' <summary>
    ''' ZQ26M-TFD at Te 20 F / Tc 110 F, liquid 10 F subcooled. The condenser rejects capacity plus
    ''' the power's heat, split by the enthalpy drops (two-phase largest, subcooling smallest); with the
    ''' forced-ventilation load included, the heat the room air carries away is taken off.
    ''' </summary>
    <Fact>
    Public Sub CondenserHeatRejectionIsCapacityPlusPowerSplitByEnthalpy()
        Dim objCHR As New clsCalcCondenserHeatRejection()
        Dim intCapPow() As Integer = objCHR.ReCalcFor0FSubcooling_Capacity("404A", 20, 110, 65, "RR10101")
        Assert.InRange(intCapPow(0), 13000, 15500)   ' Btu/h at 0 F subcooling
        Assert.InRange(intCapPow(1), 2000, 2400)     ' W
        Dim dblTotal As Double = intCapPow(0) + intCapPow(1) * 3.413

        Dim dblParts() As Double = objCHR.CalculateCondenserHeatRejection_VI("404A", 20, 110, 65, 250, 0, 0, 10, 5, 100, intCapPow(0), intCapPow(1), 0, "RR10101", "1")
        Assert.Equal(dblTotal, objCHR.CalcTotalCHR(dblParts(0), dblParts(1), dblParts(2)), 1.0)
        Assert.True(dblParts(1) > dblParts(0) AndAlso dblParts(0) > dblParts(2) AndAlso dblParts(2) > 0)

        Dim dblPercent() As Double = objCHR.CalcHeatRejecPercentage(dblParts(0), dblParts(1), dblParts(2), dblTotal)
        Assert.Equal(100.0, dblPercent.Sum(), 0.2)
        Dim dblSubcoolPercent As Double = objCHR.CalcHeatRejecPercentageTotal(dblPercent(0), dblPercent(1), dblPercent(2))
        Assert.True(dblSubcoolPercent = 0 OrElse Math.Abs(dblSubcoolPercent - dblPercent(2)) <= 0.2)
        ' Without a subcooling share it fills what desuperheat and two-phase leave: 20 and 70 leave 10.
        Assert.Equal(10.0, objCHR.CalcHeatRejecPercentageTotal(20, 70, 0))
        Dim dblFromPercent() As Double = objCHR.CalcCHRvalues_Capacity_Power(0, 0, dblPercent(0), dblPercent(1), dblPercent(2), 0, intCapPow(0), intCapPow(1))
        Assert.Equal(dblTotal, dblFromPercent.Sum(), 1.0)
        Assert.Equal(dblParts(1), dblFromPercent(1), 30.0)

        clsCommonUtility.MechanicalRoomVentilAir = "Forced" : clsCommonUtility.CHRIncludeOrExclude = "Include"
        Dim dblForced() As Double = objCHR.CalculateCondenserHeatRejection_VI("404A", 20, 110, 65, 250, 0, 0, 10, 5, 100, intCapPow(0), intCapPow(1), 0, "RR10101", "1")
        Assert.Equal(dblTotal - intCapPow(1) * RoomHeatFraction(110) * 3.413, dblForced.Sum(), 12.0)
    End Sub

    ''' <summary>
    ''' ZQ26M-TFD at 20/110. The power polynomial and the rated power agree; the forced air flow
    ''' carries the room's share of the power's heat at 1.085 Btu/h per cfm and F, so halving the room
    ''' temperature rise doubles it; natural ventilation is that heat over 5.
    ''' </summary>
    <Fact>
    Public Sub VentilationAirCarriesTheCompressorHeat()
        Dim objVent As New clsMechanicalRoomVentilation()
        Dim intPower As Integer = objVent.CalculatePower(20, 110, "RR10101")
        Assert.InRange(intPower, 2000, 2400)
        Assert.Equal(intPower, CDbl(objVent.GetCapacity_Power_EER(20, 110, "RR10101", "R-404A", True)), 10.0)
        ' A rating number with no rating row gives no result, not the previous rating's.
        Assert.Null(objVent.GetCapacity_Power_EER(20, 110, "RR0", "R-404A", True))

        Dim dblRoomHeat As Double = intPower * RoomHeatFraction(110) * 3.413   ' Btu/h
        Dim intForced10 As Integer = objVent.CalculateForcedConvectionMethod(20, 110, "RR10101", 95, 85)
        Dim intForced20 As Integer = objVent.CalculateForcedConvectionMethod(20, 110, "RR10101", 95, 75)
        Assert.Equal(dblRoomHeat / (1.085 * 10), intForced10, 2.0)
        Assert.Equal(intForced10 / 2, intForced20, 1.0)
        Assert.Equal(dblRoomHeat / 5, objVent.CalculateNaturalConvectionMethod(20, 110, "RR10101"), 2.0)
        ' A metric user (return gas 18.3 C, subcooling 8.3 K) gets the same air: Te and Tc are given in F.
        clsCommonUtility.Unit = EnumUnit.Metric : clsCommonUtility.UseMetric = True : clsCommonUtility.objPerfDll.MetricUnits = True
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.IsCompressor = True, .ReturnGasTemp = 18.3333, .SubcoolingTemp = 8.3333}
        Dim intNaturalSI As Integer = objVent.CalculateNaturalConvectionMethod(20, 110, "RR10101")
        clsCommonUtility.Unit = EnumUnit.English : clsCommonUtility.UseMetric = False : clsCommonUtility.objPerfDll.MetricUnits = False
        Assert.Equal(dblRoomHeat / 5, intNaturalSI, 2.0)
    End Sub

    ''' <summary>
    ''' ZQ130-TFD (CPSEC rating PS90101) at 20/110 with its own power and mass flow: the scroll and
    ''' hermetic correlations land above the isentropic discharge temperature. CO2: the transcritical
    ''' discharge rises with the power and lies above the critical temperature; subcritically a less
    ''' efficient compression discharges hotter.
    ''' </summary>
    <Fact>
    Public Sub DischargeTemperatureLiesAboveIsentropicCompression()
        Dim objDLT As New clsDischargeTemperature()
        Dim objEngine = clsCommonUtility.objPerfDll
        Dim dblPc As Double = objEngine.P_Dew_("R404A", 110)
        Dim dblIsentropic As Double = objEngine.T_pe(dblPc, objEngine.E_ps(dblPc, objEngine.S_tp(65, objEngine.P_Dew_("R404A", 20), "R404A"), "R404A"), "R404A")
        Assert.InRange(dblIsentropic, 130.0, 180.0)

        Dim dblScroll As Double = CDbl(objDLT.CalcDischargeTemp("R-404A", 20, 110, 65, 15, 250, 12378, 1743, "PS90101"))
        Dim dblHermetic As Double = CDbl(objDLT.CalcDischargeTemp_Hermetic("R404A", 20, 110, 65, 250, 1743))
        Assert.InRange(dblScroll, dblIsentropic + 5, dblIsentropic + 60)
        Assert.InRange(dblHermetic, dblIsentropic + 5, dblIsentropic + 60)
        ' The discus D3M-0500-TFD (RR20101) at 20/110 with its rated power and mass flow, and the vapour-injected
        ' ZV20L-TFD (RR30101) at -25/105 injecting 50 lb/h at 70 psig (SIT 29 F): both ratings are found in CPSEC.
        Assert.InRange(CDbl(objDLT.CalcDischargeTemp("R-404A", 20, 110, 65, 15, 1508, 73760, 11618, "RR20101")), dblIsentropic + 5, dblIsentropic + 60)
        Assert.InRange(CDbl(objDLT.CalcDischargeTemp("R-404A", -25, 105, 65, 15, 188, 12056, 2652, "RR30101", True, 29, 10, 50, 70)), 180.0, 260.0)

        objEngine.SetRefrigerant("R744")
        Dim dblTrans As Double = objDLT.calcCO2DischargeTemp(20, 40, 5000, 500, 1300)
        Assert.InRange(dblTrans, 150.0, 300.0)
        Assert.True(objDLT.calcCO2DischargeTemp(20, 40, 6000, 500, 1300) > dblTrans)
        Dim dblSub70 As Double = objDLT.calcCO2SubcriticalDischargeTemp(20, 70, 40, 70)
        Assert.True(dblSub70 > 80 AndAlso dblSub70 > objDLT.calcCO2SubcriticalDischargeTemp(20, 70, 40, 100))
        ' SI: the same transcritical point in C, kg/h and bar (1300 psig = 90.645 bar absolute).
        clsCommonUtility.Unit = EnumUnit.SI : clsCommonUtility.UUnitMassFlow = "kg/hr"
        Dim dblTransSI As Double = objDLT.calcCO2DischargeTemp(-6.6667, 4.4444, 5000, 226.796, 90.645)
        clsCommonUtility.Unit = EnumUnit.English : clsCommonUtility.UUnitMassFlow = "lbs/hr" : objEngine.MetricUnits = False
        Assert.Equal((dblTrans - 32) / 1.8, dblTransSI, 0.2)
    End Sub

    ''' <summary>
    ''' A metric user gets the English result in degC, and the engine stays metric after every
    ''' discharge-temperature call, also when the result is "NA" (a low-lift point, 300 W).
    ''' </summary>
    <Fact>
    Public Sub MetricUserStaysMetricAfterADischargeTemperature()
        Dim objDLT As New clsDischargeTemperature()
        Dim dblEnglish As Double = CDbl(objDLT.CalcDischargeTemp("R-404A", 20, 110, 65, 15, 250, 12378, 1743, "PS90101"))
        Dim dblHermetic As Double = CDbl(objDLT.CalcDischargeTemp_Hermetic("R404A", 20, 110, 65, 250, 1743))
        Try
            clsCommonUtility.Unit = EnumUnit.SI : clsCommonUtility.UUnitMassFlow = "kg/hr"
            clsCommonUtility.objPerfDll.MetricUnits = True
            Dim strMetric As String = objDLT.CalcDischargeTemp("R-404A", -6.6667, 43.3333, 18.3333, 8.3333, 113.398, 12378, 1743, "PS90101")
            Assert.Equal((dblEnglish - 32) / 1.8, CDbl(strMetric), 0.6)
            Assert.Equal((dblHermetic - 32) / 1.8, CDbl(objDLT.CalcDischargeTemp_Hermetic("R404A", -6.6667, 43.3333, 18.3333, 113.398, 1743)), 0.2)
            Assert.True(clsCommonUtility.objPerfDll.MetricUnits)
            Assert.Equal("NA", objDLT.CalcDischargeTemp("R-404A", 7.2, 26.7, 12.8, 8.3, 181, 12378, 300, "PS90101"))
            Assert.True(clsCommonUtility.objPerfDll.MetricUnits)
        Finally
            clsCommonUtility.Unit = EnumUnit.English : clsCommonUtility.UUnitMassFlow = "lbs/hr"
            clsCommonUtility.objPerfDll.MetricUnits = False
        End Try
    End Sub

End Class
