Imports System.IO

''' <summary>
''' Process-wide settings and shared state of the suite (all Shared): the connection strings of the
''' suite's databases, the one shared performance engine, the unit system and the flags the host
''' screens set before a calculation.
''' </summary>
Partial Public Class clsCommonUtility

#Region "Connection strings"
    ''' <summary>Folder of the suite's databases: Data beside the application.</summary>
    Private Shared ReadOnly DataFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data")

    ''' <summary>Ratings database: CompressorList, dbo_Rating, dbo_RatingVapor, ProductType, PublicationCode, Application.</summary>
    Public Shared ConnectionStringRatings As String = JetConnectionString("Ratings")
    ''' <summary>Envelopes database: Envelopes, EnvRestrictions, EnvRestrictionsNotes, Envelope_Table, RatingTableHeader.</summary>
    Public Shared ConnectionStringEnvelopes As String = JetConnectionString("Envelopes")
    ''' <summary>Local reports database: SampleRate1, SampleRate1_Notes, RatingTempTable, CompressorHeader, ...</summary>
    Public Shared ConnectionStringReports As String = JetConnectionString("Reports")
    ''' <summary>Weather database: qryWeatherData, [Weather Data], [Custom Data], International.</summary>
    Public Shared ConnectionStringWeather As String = JetConnectionString("Weather")
    ''' <summary>CPSEC database: the rating tables and the application-engineering bulletins.</summary>
    Public Shared ConnectionStringCPSEC As String = JetConnectionString("CPSEC")

    ''' <summary>Jet connection string of the database Data/&lt;strName&gt;.mdb (SQL text Data/&lt;strName&gt;.mdb.sql).</summary>
    Private Shared Function JetConnectionString(ByVal strName As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.Combine(DataFolder, strName & ".mdb") & ";Persist Security Info=False"
    End Function
#End Region

#Region "Engine and units"
    ''' <summary>The one shared performance engine (004) used for all property and performance calls.</summary>
    Public Shared objPerfDll As New PerfdllNet.clsPerfdll

    Private Shared mUnit As EnumUnit = EnumUnit.English
    ''' <summary>Current unit system of the application.</summary>
    Public Shared Property Unit() As EnumUnit
        Get
            Return mUnit
        End Get
        Set(ByVal value As EnumUnit)
            mUnit = value
        End Set
    End Property

    Public Shared UseMetric As Boolean = False
    Public Shared UUnitCapacity As String = "Btu/hr"
    Public Shared UUnitMassFlow As String = "lbs/hr"
    Public Shared UPressureUnit As String = "Gage Pressure (psig)"
#End Region

#Region "Project and run state"
    Public Shared ObjProjectInfo As ProjectInfo.clsProjectDetails
    Public Shared ProjectFilePath As String
    Public Shared CompManufacture As String = ""
    Public Shared SeldalixParent As EnumSeldalixParent = EnumSeldalixParent.Parent
    Public Shared VI_NONVI As EnumVI_NONVI = EnumVI_NONVI.NONVI
    Public Shared ProductInfoByCond_ByModel As EnumProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.ByCond
    Public Shared ProjectVICompressorEconoSettings As Integer
    Public Shared ProjectVICompressorEconoSubcooling As Double
    Public Shared SetCondSubool As Double
    Public Shared DeclaredSubcool As Double
    Public Shared SubcoolWOMechSC As Double
    Public Shared DefaultParameterValue As String = ""
    ''' <summary>Comma-terminated list of rating reference numbers that use the new SIT equation.</summary>
    Public Shared NewSITRatingRefNumbers As String = ""
    Public Shared strPrevRefrigerant As String = ""
    Public Shared IsDiscusCorrection As Boolean
    Public Shared IsEconomized As Boolean
    Public Shared ISMechanicalTab As Boolean
    Public Shared IsMechSCRequired As Boolean
    Public Shared IsTranscritical As Boolean
    Public Shared IsWeather_Custom As Boolean
    Public Shared IsWeather_International As Boolean
    Public Shared IsFromExportCoefficients As Boolean
    Public Shared IsUpstreamExtraction As Boolean
    Public Shared MechanicalRoomVentilAir As String = ""
    Public Shared CHRIncludeOrExclude As String = ""
    Public Shared TeString_List As String
    Public Shared TcString_List As String
    ''' <summary>Hours of the analysis period (8760 for a full year).</summary>
    Public Shared TotalAnnualHours As Double = 8760
    Public Shared UserDefinedCondensingTemp As Double
    ' Selection settings of the product selector.
    Public Shared AutomaticSubcooling As Object = "NA"
    Public Shared ConstantRG As Boolean
    Public Shared IsPreliminaryModels As Boolean
    Public Shared IsExcludeObsolete As Boolean
    Public Shared IsProjectDetailsVICompressor As Boolean
    Public Shared colCust_CompAEER As Boolean
    Public Shared IsCo2Med As Boolean
#End Region

#Region "Rack and modulation"
    Public Shared ModApplicationArray As String()
    Public Shared ModApprovedVoltageArray As String()
    Public Shared ModRatingRefNoArray As String()
    Public Shared ModTotalMassFlowRateatEachBin As Double
    Public Shared TotalAutomaticSubcooling As Double
#End Region

#Region "Mechanical-subcooling loads"
    Public Shared PrimaryLoad As Double
    Public Shared PrimaryLoadEvap As Double
    Public Shared PrimaryLoadAtZeroSubcool As Double
    Public Shared PrimaryLoadEvapAtZeroSubcool As Double
    Public Shared NaturalLoad As Double
    Public Shared NaturalLoadEvap As Double
    Public Shared MechanicalLoad As Double
    Public Shared MechanicalLoadEvap As Double
    Public Shared CondenserLoad As Double
    Public Shared CondenserLoadEvap As Double
#End Region

#Region "Methods"
    ''' <summary>
    ''' Minimum condensing temperature to apply: the user-defined value when one is set (non-zero),
    ''' otherwise the project's minimum condensing temperature.
    ''' </summary>
    Public Shared Function GetMinCondTempSpecified(ByVal MinCondTemp As Double, ByVal UserDefinedCondensingTemp As Double) As Double
        If UserDefinedCondensingTemp <> 0 Then
            Return UserDefinedCondensingTemp
        End If
        Return MinCondTemp
    End Function
#End Region

End Class
