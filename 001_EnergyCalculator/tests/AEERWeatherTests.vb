Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports CommonUtility
Imports DataAccessLayer

''' <summary>
''' AEER from weather bins and a project file, weather-file processing and the LT-rack and
''' mechanical-subcooling loads, on the shipped Ratings and Weather data.
''' </summary>
<Collection("EnergyCalculator")>
Public Class AEERWeatherTests

    Public Sub New()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.objPerfDll.SetRefrigerant("R404A")
        clsCommonUtility.Unit = EnumUnit.English
        clsCommonUtility.UseMetric = False
        clsCommonUtility.UUnitCapacity = "Btu/hr"
        clsCommonUtility.UUnitMassFlow = "lbs/hr"
        clsCommonUtility.NewSITRatingRefNumbers = ""
        clsCommonUtility.ISMechanicalTab = False
        clsCommonUtility.IsWeather_Custom = False
        clsCommonUtility.IsWeather_International = False
        clsCommonUtility.UserDefinedCondensingTemp = 0
    End Sub

    ''' <summary>
    ''' A project file in the layout InitializeProjectDetails reads: an
    ''' R-404A MT rack at Te 20 F / Tc 110 F with a 10 F condenser TD over the bin ambient, a 70 F
    ''' minimum condensing temperature and one ZQ26M-TFD. "-" lines are the lines the reader skips.
    ''' </summary>
    Private Shared Function ProjectFile(strCountry As String, strState As String, strCity As String) As String
        Dim sbFile As New StringBuilder
        For Each strLine As String In {"Project Information", "Unit: English", "Name: AEER", "Application: Rack", "Description: MT", "-", "Quote: Q1", "Order: O1", "Revision: 0",
                "Customer Information", "Company: C", "Address1: A", "Address2: B", "City: C", "State: S", "Country: N", "Postal: 0", "Phone: 0", "Mobile: 0", "Fax: 0", "Email: e", "Contact: c",
                "Design System", "Fixed: True", "Variable: False", "Simple: True", "Advanced: False", "LT MT: MT", "Load: 60000", "MidPoint: False",
                "-", "Refrigerant: R-404A", "-", "Basis: Dew", "-", "Te mid: 20", "Tc mid: 110", "-", "Te: 20", "Tc: 110", "Load evap: 60000", "-", "Evap SH: 10",
                "-", "SC: 15", "-", "RG: 65", "-", "Rated: True", "-", "User: False", "-", "Compressor: True", "-", "Evaporator: False",
                "Min Tc: 70", "Min Tc mid: 70", "Cond SC: 0", "-", "Transcritical: False", "Discharge: 0",
                "Subcooling", "Required: False", "Mechanical: 0", "Natural: 0", "Energy Rate", "Rate: 0.1",
                "Heat Sink", "Variable: True", "Constant: False", "Fluid: 85", "TD: 10",
                "Fans", "Evap fan: 0", "Include: False", "Exclude: True", "Cond fan: 0", "Include: False", "Exclude: True",
                "Weather City", "Country: " & strCountry, "State: " & strState, "City: " & strCity, "Longitude: 0", "Latitude: 0", "Min: 0", "Max: 0",
                "Analysis Period", "Full year: True", "Partial: False", "Start: 1-January-2026", "End: 31-December-2026",
                "Time Frame", "24 h: True", "User: False", "Start: 0", "End: 23", "-", "Yes VI: False", "No VI: True", "Settings: Subcooling", "Liquid: 95",
                "Range: MT", "Manufacture: Valrerix", "Compressor Data", "Desc: MT", "Code: MT", "Family: ZQ-M", "Type: Scroll", "Availability: C",
                "Voltage: 460", "Phase: 3", "Frequency: 60", "Modulation: None", "Model: ZQ26M-TFD", "Qty: 1"}
            sbFile.AppendLine(strLine)
        Next
        For intLine As Integer = 1 To 24 + 1 + 43
            sbFile.AppendLine(If(intLine = 25, "Compressor Data Mechanical", "Value: 0"))
        Next
        Dim strPath As String = Path.Combine(Path.GetTempPath(), "AEER_" & strCity & ".prj")
        File.WriteAllText(strPath, sbFile.ToString())
        Return strPath
    End Function

    ''' <summary>
    ''' The AEER of a ZQ26M-TFD in a city is the annual hours times the design capacity over the
    ''' energy of the year, each bin running at Tc = ambient + 10 F (at least 70 F), its power cut in
    ''' proportion when it has more capacity than the design point. The expected value is worked out
    ''' here from the rating's coefficient polynomials and the city's shipped bins; a hotter city scores lower.
    ''' </summary>
    <Fact>
    Public Sub CalculateGivesTheAnnualEERForACity()
        Dim dtInput As DataTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text,
            "SELECT * FROM CompressorList INNER JOIN dbo_Rating ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo WHERE FC_Model = 'ZQ26M-TFD'")
        PerformanceData.GlobalPerfConditions = New PerformanceData.PerformanceConditions With {.Te = 20, .Tc = 110, .IsCompressor = True,
            .SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, .ReturnGasTemp = 65, .SubcoolingTemp = 15}
        Call New PerformanceData().GetCapacity_EER(dtInput, Nothing, Nothing, Nothing, Nothing, PerformanceData.GlobalPerfConditions, False)

        Dim dblAEER As New Dictionary(Of String, Double)
        For Each strCity As String In {"Atlanta", "Phoenix"}
            Dim objAEER As New clsCalcAEER()
            objAEER.Calculate(True, ProjectFile("USA", If(strCity = "Atlanta", "GA", "AZ"), strCity), "15", "RR10101")
            dblAEER(strCity) = objAEER.TotalAEER
        Next

        ' The project file was read and the city's bins (Phoenix, the last one) loaded.
        Assert.Equal(10.0, mdlCommon.objProjectDetails.Design.HeatSink.CondenserAmbientTemp)
        Assert.Equal(8760, mdlCommon.BinHours.Sum())
        Assert.Equal(7, mdlCommon.BinHours(35))
        Dim dblDesign As Double = RatingTableTests.Poly(dtInput, "C"c, 20, 110)
        Dim dblHours As Double = 0, dblEnergy As Double = 0
        For i As Integer = 0 To 35
            Dim dblTc As Double = Math.Max(i * 5 - 55 + 10, 70)
            Dim dblPower As Double = RatingTableTests.Poly(dtInput, "W"c, 20, dblTc) * Math.Min(1, dblDesign / RatingTableTests.Poly(dtInput, "C"c, 20, dblTc))
            dblHours += mdlCommon.BinHours(i)
            dblEnergy += mdlCommon.BinHours(i) * dblPower / 1000
        Next
        Dim dblExpected As Double = dblHours * dblDesign / (1000 * dblEnergy)
        Assert.InRange(dblAEER("Phoenix"), dblExpected * 0.99, dblExpected * 1.01)
        Assert.True(dblAEER("Atlanta") > dblAEER("Phoenix") + 0.3)
    End Sub

    ''' <summary>
    ''' GetBinHours of a user-entered site that covers half a year sets the annual hours the AEER
    ''' divides by to the hours of its bins, not to a full year.
    ''' </summary>
    <Fact>
    Public Sub GetBinHoursOfAPartialYearSiteSetsTheAnnualHours()
        clsCommonUtility.IsWeather_Custom = True
        Try
            Call New clsCalcAEER().GetBinHours("Test Site", "USA", "GA")
            Assert.Equal(4380.0, clsCommonUtility.TotalAnnualHours)
            Assert.Equal(946, mdlCommon.BinHours(26))          ' 75F bin
        Finally
            clsCommonUtility.IsWeather_Custom = False
        End Try
    End Sub

    ''' <summary>
    ''' An hourly AER file is counted into 5 F bins (GetAER), written to [Weather Data] through the
    ''' ADODB stand-in (SetDB) and read back by WBAN (ReadDB); a shipped city reads by name
    ''' (ReadDB_Inter). The file's year cycles through the 36 bins -55 F..120 F, so each bin holds 243
    ''' hours and the first twelve one more; the 120 F bin survives the round trip. GetAER looks in
    ''' the AER folder beside the host program (under dotnet test, the test host's folder); the file
    ''' is removed again.
    ''' </summary>
    <Fact>
    Public Sub AERFileToBinsToWeatherDatabaseAndBack()
        Dim strFolder As String = Path.Combine(Application.StartupPath, "AER")
        Dim blnNewFolder As Boolean = Not Directory.Exists(strFolder)
        Directory.CreateDirectory(strFolder)
        Dim sbFile As New StringBuilder("99001,TEST STATION,GA,-5,-84.0,33.0,300,")
        For intHour As Integer = 0 To 8759
            Dim dtHour As Date = New Date(2026, 1, 1).AddHours(intHour)
            sbFile.AppendFormat(Globalization.CultureInfo.InvariantCulture, "2026,{0},{1},{2},{3:0.0},60,14.5,", dtHour.Month, dtHour.Day, dtHour.Hour + 1, (intHour Mod 36) * 5 - 52.5)
        Next
        File.WriteAllText(Path.Combine(strFolder, "99001.aer"), sbFile.ToString())

        Dim objWeather As New clsMod_WeatherData()
        Try
            objWeather.GetAER("99001")
        Finally
            File.Delete(Path.Combine(strFolder, "99001.aer"))
            If blnNewFolder Then Directory.Delete(strFolder)
        End Try
        ' A station without a file is reported to the caller.
        Assert.ThrowsAny(Of Exception)(Sub() Call New clsMod_WeatherData().GetAER("99002"))
        Assert.Equal(8760, clsMod_WeatherData.TotalHours)
        Assert.Equal(122.5F, clsMod_WeatherData.MaxTemperature)
        Assert.Equal(244, objWeather.BucketData(1))       ' -55 F..-50 F
        Assert.Equal(243, objWeather.BucketData(36))      ' 120 F..125 F
        objWeather.SetDB(False, False, New ADODB.Connection())

        Dim objRead As New clsMod_WeatherData()
        objRead.ReadDB(0, "99001")
        Assert.Equal("Test Station", clsMod_WeatherData.City)
        Assert.Equal({-55, 244}, {objRead.BucketLabel(0), objRead.BucketData(0)})
        Assert.Equal({120, 243}, {objRead.BucketLabel(35), objRead.BucketData(35)})
        ' The same bins written as an international site are read back under the same labels.
        clsMod_WeatherData.Country = "Testland" : objWeather.SetDB(False, True, New ADODB.Connection()) : objRead.ReadDB_Inter("Testland", "", "Test Station")
        Assert.Equal({244, 243}, {objRead.BucketData(11), objRead.BucketData(35)})   ' 0F and 120F bins
        objRead.ReadDB_Inter("USA", "AZ", "Phoenix")
        Assert.Equal(-7.0F, clsMod_WeatherData.TimeZone)
        Assert.Equal({1000, 7}, {objRead.BucketData(25), objRead.BucketData(35)})   ' 70F and 120F bins
    End Sub

    ''' <summary>
    ''' The extra loads are the refrigerant flow times liquid enthalpy drops, R-404A, Te 20 F:
    ''' LT-rack subcooling from BPT 100 - 10 F down to 50 F, natural subcooling from 100 - 5 - 10 F down
    ''' to 60 F, and an LT rack of 60000 Btu/h (Te -20 F, Tc 100 F, return gas 40 F, liquid at 50 F).
    ''' </summary>
    <Fact>
    Public Sub LTRackAndMechanicalSubcoolingLoads()
        Dim objAEER As New clsCalcAEER()
        Dim objEngine As PerfdllNet.clsPerfdll = clsCommonUtility.objPerfDll
        Dim H As Func(Of Double, Double) = Function(dblT) Math.Round(objEngine.Enthalpy_L_("R404A", dblT), 3)

        Dim dblLTRack As Double = CDbl(objAEER.GetAdditionalLTRackSubcoolingLoad("R404A", 50, 100, 1000, 10, 20, 10, True, False))
        Assert.Equal(1000 * (H(90) - H(50)), dblLTRack, 1.0)
        Dim dblMech As Double = CDbl(objAEER.GetMechSCCapacity("R404A", 60, 100, 1000, 5, 10, 20, 10, True, False))
        Assert.Equal(1000 * (H(85) - H(60)), dblMech, 1.0)

        Dim dblBPT As Double, dblFlow As Double
        Dim dblLT As Double = CDbl(objAEER.GetLTAdditionalSCLoad("R404A", "R404A", -20, 100, 40, 50, 10, 60000, dblBPT, 10, True, dblFlow))
        Dim dblSuction As Double = objEngine.E_tp(40, Math.Round(objEngine.P_Dew_("R404A", -20), 3), "R404A")
        Assert.Equal(60000 / (dblSuction - H(50)), dblFlow, 0.01)
        Assert.InRange(dblBPT, 98.0, 101.0)
        Assert.Equal(dblFlow * (H(dblBPT - 10) - H(50)), dblLT, 1.0)
    End Sub

End Class
