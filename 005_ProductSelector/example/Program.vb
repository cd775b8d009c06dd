''' <summary>
''' Example: searches the catalogue for R-404A medium-temperature rack scrolls (60 Hz, 3 phase, 460 V),
''' rates each at Te 20 F / Tc 110 F with 65 F return gas, and prints the rows the search reports.
''' </summary>
Module Program

    Sub Main()
        ' Unit is shared state read while the rows are filled: for any unit other than SI, the
        ' Celsius limits and return gas in each row are converted to Fahrenheit.
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UUnitCapacity = "Btu/hr"
        clsCommonUtility.IsExcludeObsolete = True

        Dim objConditions As PerformanceData.PerformanceConditions = PerformanceData.GlobalPerfConditions
        objConditions.Te = 20
        objConditions.Tc = 110
        objConditions.ReturnGasTemp = 65
        objConditions.SubcoolingTemp = 0
        objConditions.IsCompressor = True
        ' In return-gas mode, each row's ConstRG flag decides which value it fixes, and the other
        ' is derived from Te. For example, a row superheat of 10 F with Te 20 gives return gas 30
        ' F.
        objConditions.SuctionCondition = PerformanceData.enumSuctionCondition.RtrnGasTmp
        PerformanceData.GlobalPerfConditions = objConditions

        Dim objSelector As New clsCompressorSelector()
        Dim objCriteria As New StructCompressorSearchCriteria()
        Dim objRefrigerant As New StructRefrigerant()
        objRefrigerant.RefrigerantName = "R-404A"
        objCriteria.Refrigerant = objRefrigerant
        objCriteria.Frequency = 60
        objCriteria.Phase = 3
        objCriteria.VoltageRange = "460"
        objCriteria.ProductType = "scroll"
        objCriteria.Modulated = "all"
        objCriteria.Application = "rack"
        objCriteria.TemperatureRange = "medium"
        objCriteria.Availability = "all"
        objCriteria.CompressorModelNoLike = ""
        objCriteria.OilType = ""
        objCriteria.EvaporatorTemp = 20
        objSelector.CompressorSearchCriteria = objCriteria
        objSelector.PerfConditions = objConditions

        ' The search runs on a BackgroundWorker, as in the host screen; each kept row arrives as progress.
        Dim colRows As New Concurrent.ConcurrentQueue(Of DataRow)
        Dim objDone As New Threading.ManualResetEventSlim(False)
        Dim objWorker As New BackgroundWorker() With {.WorkerReportsProgress = True}
        AddHandler objWorker.DoWork, Sub(sender, e) objSelector.Search()
        ' A console app has no synchronization context, so progress handlers run on pool threads
        ' and a concurrent queue collects the rows.
        AddHandler objWorker.ProgressChanged, Sub(sender, e) colRows.Enqueue(CType(e.UserState, DataRow))
        AddHandler objWorker.RunWorkerCompleted, Sub(sender, e) objDone.Set()
        objSelector.Worker = objWorker
        objWorker.RunWorkerAsync()
        objDone.Wait()
        ' Progress handlers can still be pending after completion, so this waits up to ten seconds
        ' for the queue to reach the reported count. On timeout, only the rows that arrived are
        ' printed.
        Threading.SpinWait.SpinUntil(Function() colRows.Count >= objSelector.NoOfCompressorsFound, TimeSpan.FromSeconds(10))

        Console.WriteLine("R-404A medium temperature, Te 20 F, Tc 110 F, return gas 65 F: {0} compressors", objSelector.NoOfCompressorsFound)
        Console.WriteLine("{0,-12} {1,-8} {2,-18} {3,12} {4,10} {5,8} {6,8}", "Model", "Refrig.", "Appl.", "Cap. Btu/h", "Power W", "EER", "Amps")
        For Each drRow As DataRow In colRows.OrderBy(Function(r) r("FC_Model").ToString())
            Console.WriteLine("{0,-12} {1,-8} {2,-18} {3,12} {4,10} {5,8} {6,8}", drRow("FC_Model"), drRow("FC_Refrigerant"), drRow("RT_Application"),
                              drRow("RatedCapacity"), drRow("RatedPower"), drRow("EER"), drRow("RatedCurrent"))
        Next
    End Sub

End Module
