Imports System.IO
Imports CommonUtility
Imports DataAccessLayer

''' <summary>
''' Rates the shipped MT scroll ZQ26M-TFD (R-404A) at Te 20 F / Tc 110 F with its rating's return gas
''' (65 F) and liquid subcooling (15 F), then works out its annual EER for the weather city of the sample
''' project file (SampleProject.prj, or the project file given as the first argument).
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.Unit = EnumUnit.English
        Dim dtInput As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text,
            "SELECT * FROM CompressorList INNER JOIN dbo_Rating ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo WHERE FC_Model = 'ZQ26M-TFD'")
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.Te = 20, .Tc = 110, .IsCompressor = True,
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, .ReturnGasTemp = 65, .SubcoolingTemp = 15}
        Dim strResult() As String = New PerformanceData().GetCapacity_EER(dtInput, Nothing, Nothing, Nothing, Nothing, PerformanceData.GlobalPerfConditions, False)
        Console.WriteLine("ZQ26M-TFD, R-404A, Te 20 F, Tc 110 F: capacity {0} Btu/h, power {1} W, mass flow {2} lb/h, EER {3} Btu/Wh",
                          strResult(2), strResult(3), strResult(5), strResult(6))

        Dim strProjectFile As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleProject.prj"))
        Dim objAEER As New clsCalcAEER()
        objAEER.Calculate(True, strProjectFile, "15", dtInput.Rows(0)("FC_RatingRefNo").ToString())
        With mdlCommon.objProjectDetails
            Console.WriteLine("AEER in {0}, {1} ({2:0} h, condensing {3} F above ambient, at least {4} F): {5:0.00} Btu/Wh",
                              .Weather.WeatherCity.City, .Weather.WeatherCity.State, clsCommonUtility.TotalAnnualHours,
                              .Design.HeatSink.CondenserAmbientTemp, .Design.Conditions.MinCondTemp, objAEER.TotalAEER)
        End With
    End Sub

End Module
