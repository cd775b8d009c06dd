Imports CommonUtility
Imports DataAccessLayer

Public Class PerformanceDataTests

    ''' <summary>
    ''' A shipped MT scroll (ZQ26M-TFD, R-404A) rated at Te 20 F / Tc 120 F with the rating's own
    ''' return gas and subcooling, so capacity, power and EER are those of its coefficient polynomials.
    ''' </summary>
    <Fact>
    Public Sub GetCapacity_EER_RatesAShippedCompressorAtTeTc()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.Unit = EnumUnit.English
        Dim dtInput As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text,
            "SELECT * FROM CompressorList INNER JOIN dbo_Rating ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo WHERE FC_Model = 'ZQ26M-TFD'")
        PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.DefaultSettings
        Dim objConditions As New PerformanceData.PerformanceConditions With {.Te = 20, .Tc = 120}

        Dim strResult() As String = New PerformanceData().GetCapacity_EER(dtInput, Nothing, Nothing, Nothing, Nothing, objConditions, False)

        ' Coefficient polynomials at 20/120: 14223 Btu/h, 2305.8 W, EER 6.17; the engine rounds
        ' capacity to 100 Btu/h, power to 10 W and EER to 0.1.
        Assert.Equal(14223.0, CDbl(strResult(2)), 50.0)   ' capacity, Btu/h
        Assert.Equal(2305.8, CDbl(strResult(3)), 5.0)     ' power, W
        Assert.Equal(6.17, CDbl(strResult(6)), 0.05)      ' EER, Btu/Wh

        ' The CO2 scroll ZO25K-TFD at 1300 psig (transcritical, Tc 95 F), then subcritical at Tc 70 F: its power and
        ' mass-flow cubics are read in Te and discharge pressure (49800 Btu/h, 10850 W, 827 lb/h; 65300 Btu/h, 7360 W).
        dtInput = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "SELECT * FROM CompressorList INNER JOIN dbo_Rating ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo WHERE FC_Model = 'ZO25K-TFD'")
        For Each dblPoint() As Double In {New Double() {95, 1300}, New Double() {70, 0}}
            PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.IsTranscritical = dblPoint(1) > 0, .DischPress = dblPoint(1), .SuctionCondition = PerformanceData.enumSuctionCondition.DefaultSettings}
            strResult = New PerformanceData().GetCapacity_EER(dtInput, Nothing, Nothing, Nothing, Nothing, New PerformanceData.PerformanceConditions With {.Te = 20, .Tc = dblPoint(0)}, False)
            Assert.InRange(CDbl(strResult(2)), 30000.0, 80000.0)   ' capacity, Btu/h
            Assert.InRange(CDbl(strResult(3)), 5000.0, 15000.0)    ' power, W
            Assert.InRange(CDbl(strResult(5)), 600.0, 1000.0)      ' mass flow, lb/h
        Next
    End Sub

End Class
