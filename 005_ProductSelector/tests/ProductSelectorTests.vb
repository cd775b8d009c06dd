''' <summary>
''' Jobs of the product selector on the shipped SQL data (CPSEC and Envelopes databases).
''' The selector works on process-wide settings, so all tests sit in one class and run one after another.
''' </summary>
Public Class ProductSelectorTests

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this constructor puts the process-wide
    ''' settings back before each one runs: English units, by-condition product info, no preliminary
    ''' models and obsolete models excluded. The first test switches SeldalixParent, and this reset
    ''' keeps that change out of later tests.
    ''' </summary>
    Public Sub New()
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UseMetric = False
        clsCommonUtility.UUnitCapacity = "Btu/hr"
        clsCommonUtility.SeldalixParent = EnumSeldalixParent.Parent
        clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.ByCond
        clsCommonUtility.IsPreliminaryModels = False
        clsCommonUtility.IsExcludeObsolete = True
        ' The rating point is 20 F evaporating, 110 F condensing, 65 F return gas and no
        ' subcooling. The values are read in degrees F because the unit is English.
        Dim objConditions As PerformanceData.PerformanceConditions = PerformanceData.GlobalPerfConditions
        objConditions.Te = 20
        objConditions.Tc = 110
        objConditions.ReturnGasTemp = 65
        objConditions.SubcoolingTemp = 0
        objConditions.IsCompressor = True
        objConditions.SuctionCondition = PerformanceData.enumSuctionCondition.RtrnGasTmp
        ' The edited conditions are assigned back so the shared global holds them, and NewSelector
        ' later hands this same value to each selector.
        PerformanceData.GlobalPerfConditions = objConditions
    End Sub

    ''' <summary>A selector set for R-404A, 60 Hz, 3 phase, 460 V, medium-temperature rack scrolls.</summary>
    Private Function NewSelector(ByVal strModulated As String, ByVal strModelLike As String, ByVal dblCapacity As Double) As clsCompressorSelector
        ' Every selector starts from the same criteria, so a test passes in only what it varies:
        ' the modulation filter, a model-number pattern and the desired capacity.
        Dim objSelector As New clsCompressorSelector()
        Dim objCriteria As New StructCompressorSearchCriteria()
        Dim objRefrigerant As New StructRefrigerant()
        objRefrigerant.RefrigerantName = "R-404A"
        objCriteria.Refrigerant = objRefrigerant
        objCriteria.Frequency = 60
        objCriteria.Phase = 3
        objCriteria.VoltageRange = "460"
        objCriteria.ProductType = "scroll"
        objCriteria.Modulated = strModulated
        objCriteria.Application = "rack"
        objCriteria.TemperatureRange = "medium"
        objCriteria.Availability = "all"
        objCriteria.CompressorModelNoLike = strModelLike
        objCriteria.OilType = ""
        ' With plus and minus 15 %, a desired 17500 Btu/hr gives a window of 17500 × 0.85 = 14875
        ' to 17500 × 1.15 = 20125. The first test checks each row against that range.
        objCriteria.CapacityDesired = dblCapacity
        objCriteria.CapacityDesiredPercentPlus = 15
        objCriteria.CapacityDesiredPercentMinus = 15
        ' The evaporating temperature here matches the 20 F Te set in the constructor.
        objCriteria.EvaporatorTemp = 20
        objSelector.CompressorSearchCriteria = objCriteria
        objSelector.PerfConditions = PerformanceData.GlobalPerfConditions
        Return objSelector
    End Function

    ''' <summary>Runs work on a BackgroundWorker, as a host screen does, and collects the rows it reports.</summary>
    Private Function RunOnWorker(ByVal objSelector As clsCompressorSelector, ByVal work As Action) As List(Of DataRow)
        ' Rows come in through ProgressChanged. With no UI synchronization context in a test run,
        ' BackgroundWorker raises that event on pool threads, so a concurrent queue is used
        ' instead of a plain list.
        Dim colRows As New Concurrent.ConcurrentQueue(Of DataRow)
        Dim objDone As New Threading.ManualResetEventSlim(False)
        Dim objWorker As New BackgroundWorker() With {.WorkerReportsProgress = True}
        ' The work delegate runs on the worker thread, and the selector reports through the worker
        ' assigned below. Each report's UserState is taken as one DataRow.
        AddHandler objWorker.DoWork, Sub(sender, e) work()
        AddHandler objWorker.ProgressChanged, Sub(sender, e) colRows.Enqueue(CType(e.UserState, DataRow))
        AddHandler objWorker.RunWorkerCompleted, Sub(sender, e) objDone.Set()
        objSelector.Worker = objWorker
        objWorker.RunWorkerAsync()
        ' The whole run gets two minutes, and a timeout fails the assertion instead of hanging the
        ' suite.
        Assert.True(objDone.Wait(TimeSpan.FromMinutes(2)))
        ' Progress events can still be pending when the completed event fires. This waits up to
        ' ten more seconds until the queue holds as many rows as the selector says it found.
        Threading.SpinWait.SpinUntil(Function() colRows.Count >= objSelector.NoOfCompressorsFound, TimeSpan.FromSeconds(10))
        ' Reports arrive in no fixed order, so rows are sorted by model to make the array
        ' comparisons stable.
        Return colRows.OrderBy(Function(r) r("FC_Model").ToString()).ToList()
    End Function

    <Fact>
    Public Sub SearchRatesMediumTempScrollsInsideTheEnvelopeAndCapacityWindow()
        Dim objSelector As clsCompressorSelector = NewSelector("all", "", 17500)
        Dim colRows As List(Of DataRow) = RunOnWorker(objSelector, AddressOf objSelector.Search)

        ' 17500 Btu/h +-15 %: the 1.8 models (R-404A, 60 Hz); not the 1.3/2.6 ones, the LT, R-448A, 50 Hz or obsolete rows.
        Assert.Equal({"ZQ180-TFD", "ZQD180-TFD"}, colRows.Select(Function(r) r("FC_Model").ToString()).ToArray())
        ' Every returned row must lie in the 14875 to 20125 window, use R-404A and carry a minimum
        ' condensing temperature of 70.
        For Each drRow As DataRow In colRows
            Assert.InRange(CDbl(drRow("RatedCapacity")), 14875.0, 20125.0)
            Assert.Equal("R-404A", drRow("FC_Refrigerant").ToString())
            Assert.Equal(70.0, CDbl(drRow("MinCondTemp")))
        Next
        Assert.Equal(2, objSelector.NoOfCompressorsFound)
        Assert.Equal(2, objSelector.CompressorList.Rows.Count)
        ' Any temperature range: the application list follows the evaporating temperature, in whole degrees C.
        ' 20 F (-6.7 C) takes the low and medium list; 13 F (-10.6 C, between two ranges) the nearer, low-temperature one.
        clsCommonUtility.SeldalixParent = EnumSeldalixParent.ElleTec
        ' Each pair is an evaporating temperature in F and the row count expected for it: 20 F
        ' finds the same two models, and 13 F finds none.
        For Each kv In {New KeyValuePair(Of Double, Integer)(20, 2), New KeyValuePair(Of Double, Integer)(13, 0)}
            ' A fresh selector per pass keeps the previous search's rows out of the count. The
            ' criteria are read, changed and assigned back as a whole.
            objSelector = NewSelector("all", "", 17500)
            Dim objCriteria As StructCompressorSearchCriteria = objSelector.CompressorSearchCriteria
            objCriteria.TemperatureRange = "all"
            objCriteria.EvaporatorTemp = kv.Key
            objSelector.CompressorSearchCriteria = objCriteria
            Assert.Equal(kv.Value, RunOnWorker(objSelector, AddressOf objSelector.Search).Count)
        Next
    End Sub

    <Fact>
    Public Sub SearchByModelRatesEveryListedCompressor()
        ' The pattern ZQ1* is used with zero desired capacity. CompleteSearch fills
        ' FilteredResults first, and the by-model filter then rates those rows on the worker.
        Dim objSelector As clsCompressorSelector = NewSelector("all", "ZQ1*", 0)
        objSelector.CompleteSearch()
        Dim colRows As List(Of DataRow) = RunOnWorker(objSelector, Sub() objSelector.FilterSearchResults_SearchByModel(objSelector.FilteredResults))

        Assert.Equal({"ZQ130-TFD", "ZQ180-TFD"}, colRows.Select(Function(r) r("FC_Model").ToString()).ToArray())
        ' Capacity grows with displacement (480 and 680 cfh).
        Dim dblRatio As Double = CDbl(colRows(1)("RatedCapacity")) / CDbl(colRows(0)("RatedCapacity"))
        Assert.InRange(dblRatio, 1.3, 1.55)
        ' A row that can't be shown is reported to the caller, not dropped.
        objSelector.FilteredResults.Rows(0)("RT_SuperHeat") = DBNull.Value
        ' This second call runs directly on the test thread, so the exception reaches the
        ' assertion.
        Assert.ThrowsAny(Of Exception)(Sub() objSelector.FilterSearchResults_SearchByModel(objSelector.FilteredResults))
    End Sub

    <Fact>
    Public Sub GetTemplateByRatingRefNoAndByRow()
        Dim objSelector As clsCompressorSelector = NewSelector("all", "", 0)
        objSelector.GetTemplate("PS90106", "", "N", "NA", 1)
        Assert.Equal("ZQ_LT_404A", objSelector.CompressorTemplate)
        ' A reference number with no rating row leaves the template not available.
        objSelector.GetTemplate("NONE", "", "N", "NA", 1)
        Assert.Equal("NA", objSelector.CompressorTemplate)

        ' The row overload needs a search result, so CompleteSearch runs first. The first filtered
        ' row, found under the medium temperature range, gives the MT template, while the
        ' reference number above gave the LT one.
        objSelector.CompleteSearch()
        objSelector.GetTemplate(objSelector.FilteredResults.Rows(0), "", "N", "NA", 2)
        Assert.Equal("ZQ_MT_404A", objSelector.CompressorTemplate)
    End Sub

    <Fact>
    Public Sub EnvelopeStringCornersAndRestrictedArea()
        Dim objSelector As clsCompressorSelector = NewSelector("all", "", 0)
        objSelector.GetEnvelopeRestriction()
        Dim colEnvelope As Dictionary(Of String, String) = objSelector.GetEnvelopeString("ZQ_MT_404A")
        ' EnvData holds seven pipe-separated points of the form index;evaporating;condensing;last
        ' field, where the last field is 0 or 1.
        Assert.Equal("|1;-10;70;0|2;20;70;0|3;50;80;0|4;-10;125;1|5;10;145;1|6;30;145;1|7;50;130;1|", colEnvelope("EnvData"))
        Assert.Equal("Area: limited to 30 minutes of operation", colEnvelope("EnvRestrictNotes"))

        objSelector.CompressorTemplate = "ZQ_MT_404A"
        ' The corners are the extremes of those points. Evaporating values -10, 20, 50, -10, 10,
        ' 30, 50 give -10 to 50, and condensing values 70, 70, 80, 125, 145, 145, 130 give 70 to
        ' 145.
        objSelector.GetEnvelopeCorners(0)
        Assert.Equal({-10.0, 50.0, 70.0, 145.0}, {objSelector.EvaporatorTempMin, objSelector.EvaporatorTempMax, objSelector.CondensingTempMin, objSelector.CondensingTempMax})
        Assert.True(objSelector.CompressorEnvelopePoint.RestrictedArea)
        ' The count of four matches the four EnvData points whose last field is 1. The note here
        ' carries a "Red " prefix that EnvRestrictNotes lacks.
        Assert.Equal(4, objSelector.CompressorEnvelopePoint.EvaporatorPointRestricted.Length)
        Assert.Equal("Red Area: limited to 30 minutes of operation", objSelector.CompressorEnvelopePoint.RestrictedAreaNote)
    End Sub

    <Fact>
    Public Sub ResultTableHas118ColumnsEndingWithTheTemplate()
        Dim objSelector As New clsCompressorSelector()
        objSelector.CreateCompressorListTable()
        Assert.Equal("FilteredResults", objSelector.CompressorList.TableName)
        ' Index 117 is the last of 118 zero-based columns, so the template column must stay at the
        ' end if columns are added.
        Assert.Equal(118, objSelector.CompressorList.Columns.Count)
        Assert.Equal("RT_Template", objSelector.CompressorList.Columns(117).ColumnName)
    End Sub

    <Fact>
    Public Sub VoltageModulationAndDiscusHelpers()
        Dim objSelector As clsCompressorSelector = NewSelector("non modulated", "", 0)
        ' Splitting at the first hyphen leaves 208/230/460. That matches the longer 208/230/460
        ' pattern ahead of 208/230, giving 208-230/460.
        Assert.Equal("208-230/460", objSelector.ConvertVoltageRange("208/230/460-3-60"))
        ' The 380 part follows a hyphen in the ES8 code, so it is read before the text is cut at the first hyphen.
        Assert.Equal("200-220/380", objSelector.ConvertVoltageRange("200/220-380-3-60   -ES8"))
        ' ZQD180-TFD matches the first list entry Z_D% on its first character Z and third
        ' character D. ZQ180-TFD has 1 as its third character and matches no entry. Its leading Z
        ' skips the unloader rule, so it defaults to Non Modulated.
        Assert.Equal("Modulated", clsCompressorSelector.GetModulationType("ZQD180-TFD", 0))
        Assert.Equal("Non Modulated", clsCompressorSelector.GetModulationType("ZQ180-TFD", 0))
        ' Non modulated: a model of neither modulated family list passes, a listed one does not.
        Assert.True(objSelector.GetDiscusModel_II("ZQ180-TFD"))
        Assert.False(objSelector.GetDiscusModel_II("4DE3F"))
        Assert.False(objSelector.GetDiscusModel_II("6DP3"))
        Assert.True(objSelector.GetDiscusModel_III("2DA9"))
        Assert.False(objSelector.GetDiscusModel_III("4DE9"))
        Assert.False(objSelector.GetDiscusModel_III("6DP9"))
    End Sub

    <Fact>
    Public Sub BulletinTreesManualsAndKeywordSearch()
        Dim objBulletin As New clsAEBulletin()
        objBulletin.GetTreeContents()
        Assert.Equal({"AE4-1001", "AE4-1002", "AE4-2001", "AE4-2002"}, objBulletin.AEBulletinTitle.Rows.Cast(Of DataRow)().Select(Function(r) r("BulletinNo").ToString()).ToArray())
        objBulletin.GetTreeContents_Esponal()
        objBulletin.GetTreeContents_Portuguese()
        ' The Spanish and Portuguese trees fill their own tables, apart from the AEBulletinTitle
        ' rows checked above.
        Assert.Equal(2, objBulletin.AEBulletinTitle_Esponal.Rows.Count)
        Assert.Equal("Carga de oleo do compressor scroll", objBulletin.AEBulletinTitle_Portuguese.Rows(0)("BulletinTitle"))

        ' Each manuals call refills AEManualsTitle, so each check reads the table straight after
        ' its own call.
        objBulletin.GetTreeContentsofAEManuals_Prod(True)
        Assert.Equal("AE-6400", objBulletin.AEManualsTitle.Rows(0)("FileCode"))
        objBulletin.GetTreeContentsofAEManuals(False, True)
        Assert.Equal({"AE-6410", "AE-6420"}, objBulletin.AEManualsTitle.Rows.Cast(Of DataRow)().Select(Function(r) r("FileCode").ToString()).ToArray())
        objBulletin.GetTreeContentsofAEManuals(False, False)
        Assert.Equal(2, objBulletin.AEManualsTitle.Rows.Count)

        Assert.Equal(7, objBulletin.LoadKeyWords().Rows.Count)
        ' Keywords go in as one comma-separated string, and here both words lead to the
        ' discharge-temperature bulletin.
        Assert.Equal("Discharge temperature limits of medium temperature systems", objBulletin.SearchTopicsByKeyWords("medium,discharge").Rows(0)("BulletinTitle"))
        ' A leading empty piece no longer opens the condition with AND.
        Assert.Equal("Suction line superheat and liquid floodback", objBulletin.SearchTopicsByKeyWords(",superheat").Rows(0)("BulletinTitle"))
        ' No keyword at all finds no title.
        Assert.Equal(0, objBulletin.SearchTopicsByKeyWords(",").Rows.Count)
    End Sub

    <Fact>
    Public Sub SelectedCompressorStateIsSharedAcrossSelectors()
        Dim objData As New StructCompressorData()
        objData.CompressorModelNo = "ZQ180-TFD"
        objData.RatedCapacity = 15101.4
        Dim objFirst As New clsCompressorSelector()
        objFirst.SelectedCompressorData = objData
        ' A value set through one instance is read back through a brand-new one, so it is held for
        ' every selector in the process. Setting it changes what any later selector sees.
        Assert.Equal("ZQ180-TFD", New clsCompressorSelector().SelectedCompressorData.CompressorModelNo)
    End Sub

    <Fact>
    Public Sub DigitalAndStandardSearchRunsItsUnionQuery()
        ' ORDER BY used to precede UNION, so the query failed and the search found nothing.
        Dim objSelector As clsCompressorSelector = NewSelector("digital & std.", "", 0)
        objSelector.CompleteSearch()
        Assert.NotNull(objSelector.FilteredResults)
        ' The digital and standard search includes ZQ180-TFD, which GetModulationType rates Non
        ' Modulated.
        Assert.Contains("ZQ180-TFD", objSelector.FilteredResults.Rows.Cast(Of DataRow)().Select(Function(r) r("FC_Model").ToString()))
    End Sub

End Class
