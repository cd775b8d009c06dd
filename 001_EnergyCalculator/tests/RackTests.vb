Imports CommonUtility
Imports DataAccessLayer

''' <summary>
''' Compressor catalogue and rack combinations, VI isentropic efficiency and user-defined
''' ("non-Valrerix") compressors from the reports database.
''' </summary>
<Collection("EnergyCalculator")>
Public Class RackTests
    Implements IDisposable

    ''' <summary>Leaves the shared state as the other tests expect it (English units, default conditions).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.CompManufacture = ""
        clsCommonUtility.NewSITRatingRefNumbers = ""
        clsRack.SubcoolingTempModulation = 0
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions
    End Sub

    Public Sub New()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.objPerfDll.MetricUnits = False
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UseMetric = False
        clsCommonUtility.CompManufacture = ""
        clsCommonUtility.NewSITRatingRefNumbers = ""
        clsCommonUtility.IsEconomized = False
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.IsCompressor = True, .Te = 20,
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, .ReturnGasTemp = 65, .SubcoolingTemp = 15}
        If mdlCommon.AnnualOperatingCost.Count = 0 Then mdlCommon.AnnualOperatingCost.Add(New clsAnnualOperatingCost)
        mdlCommon.AnnualOperatingCost(0).ApplicationType = "MT"
    End Sub

    <Fact>
    Public Sub RackPicksTheSmallestCombinationThatMeetsTheLoad()
        ' Modulation table as the rack screen builds it: catalogue rows with their ratings.
        Dim dtModulation As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text,
            "SELECT *, NominalVoltage AS FC_NominalVoltage FROM CompressorList INNER JOIN dbo_Rating ON FC_RatingRefNo = RT_RatingRefNo WHERE FC_Application = 'MT' ORDER BY FC_RatingRefNo")
        Dim dblCap26 As Double = RatingTableTests.Poly(dtModulation, "C"c, 20, 120)
        Dim dblCap38 As Double = RatingTableTests.Poly(RatingTableTests.Rating("ZQ38M-TFD"), "C"c, 20, 120)
        Dim objCPID As New clsCPID
        objCPID.Upload(dtModulation.Copy())
        clsCommonUtility.ModApprovedVoltageArray = {"TFD", "TFD"}
        clsCommonUtility.ModRatingRefNoArray = {"RR10101", "RR10102"}
        clsCommonUtility.ModApplicationArray = {"MT", "MT"}
        Dim objRack As New clsRack
        objRack.UploadComps(objCPID, {"", "ZQ26M-TFD", "ZQ38M-TFD"}, 2)
        objRack.Inits("404A", "MT", "TFD")
        objRack.CalcCap_Power(20, 120, "404A", "MT", "TFD", 65, 15, dtModulation, Nothing, Nothing, Nothing)

        ' A 18000 Btu/h load at full-load type "1": ZQ26M alone falls short, ZQ38M alone meets it.
        Dim dblCombo() As Double = objRack.FindCombo(18000, 95, 0, "1")
        Assert.Equal(2.0, dblCombo(1))
        Assert.Equal(0.0, dblCombo(2))
        Assert.Equal(dblCap38, dblCombo(21), 100.0)
        Assert.Equal(dblCap26, objCPID.CalcCapacity("ZQ26M", "404A", "TFD", "MT", 1, 20, 120, "RR10101", "MT", dtModulation, Nothing, Nothing, Nothing), 100.0)
        ' Both together when the load exceeds either.
        Assert.Equal(dblCap26 + dblCap38, objRack.FindCombo(30000, 95, 0, "1")(21), 200.0)
        ' A rating that the modulation table lacks is rated from its own coefficients, not from the previous rating.
        Dim dtOnly26 As DataTable = dtModulation.Clone()
        dtOnly26.ImportRow(dtModulation.Rows(0))
        Assert.Equal(dblCap38, objCPID.CalcCapacity("ZQ26M", "404A", "TFD", "MT", 1, 20, 120, "RR10102", "MT", dtOnly26, Nothing, Nothing, Nothing), 100.0)
    End Sub

    <Fact>
    Public Sub UserCompressorsCombineInARack()
        ' User compressors: their rating rows (application added by the rack screen) and coefficient lists.
        clsCommonUtility.CompManufacture = "User defined"
        Dim dtUser As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringReports, CommandType.Text, "SELECT *, 'MT' AS RT_Application FROM NonValrerixRating ORDER BY rt_Model DESC")
        mdlCommon.NonValrerixCompList.Clear()
        For Each drUser As DataRow In dtUser.Rows
            Dim objCoeff As New clsNonValrerixCompressorList
            For i As Integer = 0 To 9
                objCoeff.cc(i) = drUser("RT_C" & i).ToString : objCoeff.aa(i) = drUser("RT_W" & i).ToString : objCoeff.mm(i) = drUser("RT_M" & i).ToString
            Next
            mdlCommon.NonValrerixCompList.Add(objCoeff)
        Next
        Dim objCPID As New clsCPID
        objCPID.Upload(dtUser.Copy())
        clsCommonUtility.ModApprovedVoltageArray = {"TFD", "TFD"}
        Dim objRack As New clsRack
        objRack.UploadComps(objCPID, {"", "UC-MT30-TFD", "UC-LT15-TFD"}, 2)
        objRack.Inits("R-404A", "MT", "TFD")
        objRack.CalcCap_Power(20, 120, "R-404A", "MT", "TFD", 65, 15, dtUser, Nothing, Nothing, Nothing)

        Dim dblCapMT As Double = RatingTableTests.Poly(dtUser, "C"c, 20, 120)
        Dim dblCapLT As Double = RatingTableTests.Poly(clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringReports, CommandType.Text, "SELECT * FROM NonValrerixRating WHERE rt_Model = 'UC-LT15-TFD'"), "C"c, 20, 120)
        Assert.Equal(dblCapMT + dblCapLT, objRack.FindCombo(dblCapMT * 1.2, 95, 0, "1")(21), 100.0)
        Assert.Equal(dblCapMT, objRack.Compressor(1).Capacity(), 100.0)
        ' A user model the table does not hold is left out.
        objRack.UploadComps(objCPID, {"", "UC-MT30-TFD", "UC-XX99-TFD"}, 2)
        objRack.CalcCap_Power(20, 120, "R-404A", "MT", "TFD", 65, 15, dtUser, Nothing, Nothing, Nothing)
        Assert.Equal(dblCapMT, objRack.Compressor(1).Capacity(), 100.0)
    End Sub

    <Fact>
    Public Sub VIIsentropicEfficiencyAndInjectionFlow()
        Dim objVI As New clsCalculateIsentropicEfficiency_VI
        ' Economized LT point: Te -20 F, Tc 105 F, return gas 65 F, injection at 35 F sat. + 10 F superheat,
        ' 250 lb/h evaporator side, 60 lb/h injected, 4000 W measured.
        Dim dblEff As Double = objVI.CalcIsentropicEfficiencyVI("R404A", -20, 105, 65, 35, 10, 250, 60, 4000, "E", "A")
        Dim dblEffHalfPower As Double = objVI.CalcIsentropicEfficiencyVI("R404A", -20, 105, 65, 35, 10, 250, 60, 8000, "E", "A")
        Assert.InRange(dblEff, 40.0, 90.0)
        Assert.Equal(dblEff / 2, dblEffHalfPower, 0.1)
        ' The same point for a metric user (C, K, kg/h) gives the same efficiency.
        clsCommonUtility.Unit = EnumUnit.Metric : clsCommonUtility.UUnitMassFlow = "kg/hr"
        Dim dblEffSI As Double = objVI.CalcIsentropicEfficiencyVI("R404A", -28.8889, 40.5556, 18.3333, 1.6667, 5.5556, 113.398, 27.2155, 4000, "E", "A")
        clsCommonUtility.Unit = EnumUnit.English : clsCommonUtility.UUnitMassFlow = "lbs/hr" : clsCommonUtility.objPerfDll.MetricUnits = False
        Assert.Equal(dblEff, dblEffSI, 0.2)
        ' Economizer balance: 250 lb/h of 90 F liquid cooled to 45 F needs a positive injection flow.
        Assert.InRange(objVI.InjMassFlow_DownStreamExtraction("R-404A", -20, 105, 15, 250, 35, 10, 0, "E", "A"), 10.0, 120.0)
    End Sub

    <Fact>
    Public Sub UserCompressorPerformanceFromTheReportsDatabase()
        Dim dtUser As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringReports, CommandType.Text, "SELECT * FROM NonValrerixRating WHERE rt_Model = 'UC-MT30-TFD'")
        clsRack.SubcoolingTempModulation = 15
        Dim objUser As New clsNonValrerixPerformance
        ' At its own rating conditions (return gas 65 F, subcooling 15 F) the result is the coefficient polynomial.
        Assert.Equal(RatingTableTests.Poly(dtUser, "C"c, 20, 120), CDbl(objUser.GetCapacity_Power_EER(20, 120, "UC-MT30-TFD", "c")), 100.0)
        Assert.Equal(RatingTableTests.Poly(dtUser, "W"c, 20, 120), CDbl(objUser.GetCapacity_Power_EER(20, 120, "UC-MT30-TFD", "p")), 10.0)
        Dim strAll() As String = objUser.GetPerformance(20, 120, "UC-MT30-TFD")
        Assert.Equal(RatingTableTests.Poly(dtUser, "C"c, 20, 120), CDbl(strAll(2)), 100.0)
        Assert.Equal("UC-MT30-TFD", PerformanceData.InputData.Model)
        ' A model missing from the table gives no result, not the previous model's.
        Assert.Null(objUser.GetCapacity_Power_EER(20, 120, "UC-XX99-TFD", "c"))
    End Sub

End Class
