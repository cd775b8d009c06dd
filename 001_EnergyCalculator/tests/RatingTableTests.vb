Imports CommonUtility
Imports DataAccessLayer

''' <summary>
''' Rating jobs of PerformanceData on the shipped Ratings, Envelopes and Reports data: SIT limit,
''' default rating point, rating tables to the reports database and as text,
''' capacity/EER from coefficients, loading ratings and voltage helpers.
''' </summary>
<Collection("EnergyCalculator")>
Public Class RatingTableTests
    Implements IDisposable

    ''' <summary>Leaves the shared state as the other tests expect it (English units, default conditions).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UseMetric = False
        clsCommonUtility.UUnitCapacity = "Btu/hr" : clsCommonUtility.UUnitMassFlow = "lbs/hr" : clsCommonUtility.objPerfDll.MetricUnits = False
        clsCommonUtility.NewSITRatingRefNumbers = ""
        clsRack.SubcoolingTempModulation = 0
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions
    End Sub

    Private Const SelectRating As String = "SELECT *, 'Normal' AS Type FROM CompressorList INNER JOIN dbo_Rating ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo WHERE FC_Model = ?"

    Public Sub New()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.objPerfDll.MetricUnits = False
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UseMetric = False
        clsCommonUtility.NewSITRatingRefNumbers = ""
        clsCommonUtility.SeldalixParent = EnumSeldalixParent.Parent
        clsCommonUtility.ISMechanicalTab = False
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.IsCompressor = True, .ReturnGasTemp = 65}
        ' The application type comes from the first annual-operating-cost entry, as the host screens fill it.
        If mdlCommon.AnnualOperatingCost.Count = 0 Then mdlCommon.AnnualOperatingCost.Add(New clsAnnualOperatingCost)
        mdlCommon.AnnualOperatingCost(0).ApplicationType = "MT"
    End Sub

    Friend Shared Function Rating(strModel As String) As DataTable
        Return clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, SelectRating.Replace("?", "'" & strModel & "'"))
    End Function

    Private Shared Function Reports(strSql As String) As DataTable
        Return clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringReports, CommandType.Text, strSql)
    End Function

    Private Shared Function MT26() As PerformanceData.PerformanceConditions
        Return New PerformanceData.PerformanceConditions With {.Model = "ZQ26M-TFD", .RatingRefNo = "RR10101", .ApplicationType = "MT",
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, .ReturnGasTemp = 65, .SubcoolingTemp = 15}
    End Function

    ''' <summary>Coefficient polynomial of a rating row (RT_C capacity Btu/h, RT_W power W, ...) at Te/Tc.</summary>
    Friend Shared Function Poly(dtRating As DataTable, chrKind As Char, dblTe As Double, dblTc As Double) As Double
        Dim dblTerms() As Double = {1, dblTe, dblTc, dblTe ^ 2, dblTe * dblTc, dblTc ^ 2, dblTe ^ 3, dblTc * dblTe ^ 2, dblTe * dblTc ^ 2, dblTc ^ 3}
        Return Enumerable.Range(0, 10).Sum(Function(i) CDbl(dtRating.Rows(0)("RT_" & chrKind & i)) * dblTerms(i))
    End Function

    <Fact>
    Public Sub SITLimit_FromTheVaporInjectionCoefficients()
        ' SIT polynomial of RR30101 at -30 C / 40 C is -1.40 C (29.5 F); the limit adds the 10 F economizer difference.
        Assert.Equal(39.5, New PerformanceData().CalculateSITForLiquidTempVoilation("RR30101", -22, 104, 10), 0.1)
    End Sub

    <Fact>
    Public Sub SITLimit_IsTheSameInBothUnitSystems()
        Dim objPerf As New PerformanceData()
        Dim dblEnglish As Double = objPerf.CalculateSITForLiquidTempVoilation("RR30101", -22, 104, 18)   ' F, F diff
        clsCommonUtility.Unit = EnumUnit.Metric
        Dim dblMetric As Double = objPerf.CalculateSITForLiquidTempVoilation("RR30101", -30, 40, 10)     ' C, K
        ' Listed ratings use the linear rule 0.8 Te + 0.5 Tc - 21 (C): -25 C + 10 K.
        clsCommonUtility.NewSITRatingRefNumbers = "RR30101,"
        Dim dblLinear As Double = objPerf.CalculateSITForLiquidTempVoilation("RR30101", -30, 40, 10)
        Assert.Equal(dblMetric * 1.8 + 32, dblEnglish, 0.1)
        Assert.Equal(-15.0, dblLinear, 1)
        ' A listed number that only ends with this one leaves the polynomial in use.
        clsCommonUtility.NewSITRatingRefNumbers = "XRR30101,"
        Assert.Equal(dblMetric, objPerf.CalculateSITForLiquidTempVoilation("RR30101", -30, 40, 10), 1)
    End Sub

    <Fact>
    Public Sub DefaultRatingPoint_ByApplicationAndFromTheInput()
        Dim objPerf As New PerformanceData()
        Assert.Equal({-25.0, 105.0}, objPerf.GetModel_Te_Tc_Conditions("LV", "ZV20L-TFD", "404A"))
        Assert.Equal({0.0, 130.0}, objPerf.GetModel_Te_Tc_Conditions("X2", "ZF13K4E-TFD", "404A"))
        ' TC matches no rule: the point comes from the input table (the Application row of TC), in C for SI users.
        clsCommonUtility.Unit = EnumUnit.Metric
        Dim dtApplication As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "SELECT * FROM Application WHERE ApplicationCode = 'TC'")
        Dim dblPoint() As Double = objPerf.GetModel_Te_Tc_Conditions("TC", "ZO25K-TFD", "744", dtApplication)
        Assert.Equal(-6.67, dblPoint(0), 2)
        Assert.Equal(32.22, dblPoint(1), 2)
    End Sub

    <Fact>
    Public Sub RatingTableIsWrittenToTheReportsDatabase()
        Call New PerformanceData().CreateTablesWithRatingRefNo(MT26(), NewModel:=True)

        Dim dtRows As DataTable = Reports("SELECT * FROM SampleRate1 WHERE TableEnvTe = 20 AND TableEnvTc = 120")
        Dim dtNotes As DataTable = Reports("SELECT * FROM SampleRate1_Notes")
        Dim dtPoint As DataTable = Reports("SELECT * FROM RatingTempTable WHERE Te = '20' AND Tc = '120' ORDER BY SeqNo")
        Dim dtHeader As DataTable = Reports("SELECT * FROM CompressorHeader WHERE Model = 'ZQ26M-TFD'")
        ' 12 Te x 8 Tc points plus 8 pressure rows; capacity 14223 Btu/h rounded by the engine to 100.
        Assert.Equal(104, Reports("SELECT * FROM SampleRate1").Rows.Count)
        Assert.Equal("14,200", dtRows.Rows(0)("Capacity"))
        Assert.Equal(Poly(Rating("ZQ26M-TFD"), "W"c, 20, 120), CDbl(dtRows.Rows(0)("Power")), 10.0)
        Assert.Equal("RR10101", dtNotes.Rows(0)("RRNo"))
        Assert.Equal(6, dtPoint.Rows.Count)
        Assert.Equal("14200", dtPoint.Rows(0)("QuantityValue"))
        Assert.Equal(1, dtHeader.Rows.Count)

        ' The same table again with changed settings (return gas 50 F, subcooling 5 F): less capacity.
        PerformanceData.ChangedPerfConditions = New PerformanceData.ChangedPerformanceConditions With {.Model = "ZQ26M-TFD", .RatingRefNo = "RR10101",
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, .ReturnGasTemp = 50, .Te = 20, .SubcoolingTemp = 5}
        Call New PerformanceData().CreateTablesWithRatingRefNoForChangedSettings(PerformanceData.ChangedPerfConditions)
        Assert.Equal("50 °F Return Gas", Reports("SELECT * FROM SampleRate1_Notes").Rows(0)("SuperHeatOrRG"))
        Assert.InRange(Val(Reports("SELECT * FROM SampleRate1 WHERE TableEnvTe = 20 AND TableEnvTc = 120").Rows(0)("Capacity").ToString.Replace(",", "")), 12000, 14100)

        ' And from a CPID rating record (comma-separated, fields as the rating export writes them).
        Dim drRating As DataRow = Rating("ZQ38M-TFD").Rows(0)
        Dim strFields(89) As String
        Dim strHead() As String = {"RR10102", "", "ZQ38M-TFD", "C", "1.0-404A-MT-02", "Z", "MT", "TFD", "460", "60", "3", "404A", "15", "20", "N", "65", "Y", "", "", "", "", "95", "N", "N", "N", "N"}
        strHead.CopyTo(strFields, 0)
        For i As Integer = 0 To 39
            strFields(26 + i) = drRating("RT_" & "CWAM"(i \ 10) & (i Mod 10)).ToString
        Next
        strFields(66) = "M" : strFields(87) = "5" : strFields(88) = "N" : strFields(89) = "0"
        Call New PerformanceData().CreateTables_FromCPIDRate(String.Join(",", strFields))
        Assert.Equal("ZQ38M-TFD", Reports("SELECT * FROM SampleRate1_Notes").Rows(0)("ModelNo"))
        Assert.Equal(Poly(Rating("ZQ38M-TFD"), "C"c, 20, 120), Val(Reports("SELECT * FROM SampleRate1 WHERE TableEnvTe = 20 AND TableEnvTc = 120").Rows(0)("Capacity").ToString.Replace(",", "")), 100.0)
        ' Two quoted text fields holding commas (fields 1 and 17) leave the later fields in place.
        Dim drRating26 As DataRow = Rating("ZQ26M-TFD").Rows(0)
        For i As Integer = 0 To 39
            strFields(26 + i) = drRating26("RT_" & "CWAM"(i \ 10) & (i Mod 10)).ToString
        Next
        strFields(0) = "RR10101" : strFields(2) = "ZQ26M-TFD" : strFields(1) = """Scroll, MT""" : strFields(17) = """Zone 1, 2"""
        Call New PerformanceData().CreateTables_FromCPIDRate(String.Join(",", strFields))
        Assert.Equal("ZQ26M-TFD", Reports("SELECT * FROM SampleRate1_Notes").Rows(0)("ModelNo"))
        Assert.Equal(Poly(Rating("ZQ26M-TFD"), "C"c, 20, 120), Val(Reports("SELECT * FROM SampleRate1 WHERE TableEnvTe = 20 AND TableEnvTc = 120").Rows(0)("Capacity").ToString.Replace(",", "")), 100.0)

        ' And for a compressor of another make (non-Valrerix path), here the discus.
        Call New PerformanceData().CreateTables_NonValrerix(New PerformanceData.PerformanceConditions With {.Model = "D3M-0500-TFD", .RatingRefNo = "RR20101",
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas}, NewModel:=True)
        Assert.Equal(Poly(Rating("D3M-0500-TFD"), "C"c, 20, 120), Val(Reports("SELECT * FROM SampleRate1 WHERE TableEnvTe = 20 AND TableEnvTc = 120").Rows(0)("Capacity").ToString.Replace(",", "")), 500.0)

        ' A model that the ratings do not hold is reported to the caller by each builder.
        Dim conNone As New PerformanceData.PerformanceConditions With {.Model = "NONE", .RatingRefNo = "RR0"}
        PerformanceData.ChangedPerfConditions = New PerformanceData.ChangedPerformanceConditions With {.Model = "NONE", .RatingRefNo = "RR0"}
        Assert.ThrowsAny(Of Exception)(Sub() Call New PerformanceData().CreateTablesWithRatingRefNo(conNone))
        Assert.ThrowsAny(Of Exception)(Sub() Call New PerformanceData().CreateTablesWithRatingRefNoForChangedSettings(PerformanceData.ChangedPerfConditions))
        Assert.ThrowsAny(Of Exception)(Sub() Call New PerformanceData().CreateTables_NonValrerix(conNone))
    End Sub

    <Fact>
    Public Sub SIRatingTableLabelsTheFileConditionsInSIUnits()
        clsCommonUtility.Unit = EnumUnit.SI
        clsCommonUtility.UseMetric = True
        Call New PerformanceData().CreateTablesWithRatingRefNo(MT26(), NewModel:=True)
        Dim drNotes As DataRow = Reports("SELECT * FROM SampleRate1_Notes").Rows(0)
        ' The file's 65 F return gas and 15 F subcooling are 18.3 C and 8.3 K.
        Assert.Equal(18.3, Val(drNotes("SuperHeatOrRG")), 0.05)
        Assert.Equal(8.3, Val(drNotes("Subcooling")), 0.05)
        ' The same labels from the non-Valrerix builder.
        Call New PerformanceData().CreateTables_NonValrerix(MT26(), NewModel:=True)
        Assert.Equal(18.3, Val(Reports("SELECT * FROM SampleRate1_Notes").Rows(0)("SuperHeatOrRG")), 0.05)
    End Sub

    <Fact>
    Public Sub RatingTableIsReturnedAsText()
        Dim strTable As String = New PerformanceData().CreateTables(MT26())
        Dim strPoint As String = strTable.Split("|"c).First(Function(s) s.StartsWith("20;120;"))
        Assert.Equal(Poly(Rating("ZQ26M-TFD"), "C"c, 20, 120), CDbl(strPoint.Split(";"c)(2)), 100.0)
    End Sub

    <Fact>
    Public Sub CapacityAndEERFromCoefficients()
        Dim dtRating As DataTable = Rating("ZQ26M-TFD")
        PerformanceData.GlobalPerfConditions.ReturnGasTemp = 65
        Dim strResult() As String = New PerformanceData().CalculateCapacityEER(dtRating, New PerformanceData.PerformanceConditions With {.Te = 20, .Tc = 120, .SubcoolingTemp = 15})
        ' At the rating's own return gas and subcooling the result is the coefficient polynomial:
        ' (0) capacity, (1) the engine's EER, (3) capacity / EER = power; (2) the capacity at the useful
        ' superheat, here the return gas's own, so the capacity.
        Assert.Equal(Poly(dtRating, "C"c, 20, 120), CDbl(strResult(0)), 50.0)
        Assert.Equal(CDbl(strResult(0)), CDbl(strResult(2)), 50.0)
        Assert.Equal(Poly(dtRating, "C"c, 20, 120) / Poly(dtRating, "W"c, 20, 120), CDbl(strResult(1)), 0.05)
        Assert.Equal(Poly(dtRating, "W"c, 20, 120), CDbl(strResult(3)), 30.0)
        ' The same point in SI (-6.67/48.89 C, return gas 18.33 C, 8.33 K subcooling), with the engine's
        ' MetricUnits on as clsDischargeTemperature leaves it: capacity and useful capacity in W, the EER as COP.
        clsCommonUtility.Unit = EnumUnit.SI : clsCommonUtility.UseMetric = True : clsCommonUtility.UUnitCapacity = "Watts" : clsCommonUtility.UUnitMassFlow = "kg/hr"
        clsCommonUtility.objPerfDll.MetricUnits = True
        PerformanceData.GlobalPerfConditions.ReturnGasTemp = 18.33
        strResult = New PerformanceData().CalculateCapacityEER(dtRating, New PerformanceData.PerformanceConditions With {.Te = -6.67, .Tc = 48.89, .SubcoolingTemp = 8.33})
        Assert.Equal({4150.0, 1.81, 4150.0}, strResult.Take(3).Select(Function(x) CDbl(x)))
    End Sub

    <Fact>
    Public Sub RatingsAreLoadedIntoInputData()
        Dim objPerf As New PerformanceData()
        objPerf.GetRatings(New PerformanceData.PerformanceConditions With {.Model = "D3M-0500-TFD", .RatingRefNo = "RR20101", .ApplicationType = "MT"}, True)
        Assert.StartsWith("|104633|", PerformanceData.InputData.CapacityCoeff)
        Assert.Equal("MT_404A_Discus", PerformanceData.InputData.Template)

        ' Changed settings: return gas 50 F at Te 10 F gives 40 F compressor superheat.
        PerformanceData.ChangedPerfConditions = New PerformanceData.ChangedPerformanceConditions With {.Model = "ZQ38M-TFD", .RatingRefNo = "RR10102",
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, .ReturnGasTemp = 50, .Te = 10, .SubcoolingTemp = 5}
        objPerf.GetRatingsForChangedSettings(PerformanceData.ChangedPerfConditions)
        Assert.Equal(40D, PerformanceData.InputData.CompSuperheat)
        Assert.Equal(5D, PerformanceData.InputData.Subcool)

        objPerf.GetInputData(New PerformanceData.PerformanceConditions With {.Model = "D3M-0500-TFD", .RatingRefNo = "RR20101"})
        Assert.Equal(1500D, PerformanceData.InputData.CFH)
        Assert.Equal("R-404A", PerformanceData.InputData.Refrigerant)
    End Sub

    <Fact>
    Public Sub VoltsAndVoltageValue()
        Dim objPerf As New PerformanceData()
        Dim dtRating As DataTable = Rating("ZQ26M-TFD")
        Assert.Equal("460-3-60", objPerf.GetVolts("MT", , , dtRating))
        Assert.Equal("Error-3-60", objPerf.GetVolts("LT", , , dtRating))
        Assert.Equal(460, objPerf.GetVoltageValue("TFD", "60", "Z"))
        Assert.Equal(380, objPerf.GetVoltageValue("TFD", "50", "Z"))
        Assert.Equal(208, objPerf.GetVoltageValue("TFI", "50", "Z"))
        Assert.Equal(-1, objPerf.GetVoltageValue("TFD", "60.0", "Z"))
    End Sub

End Class
