' Holds the state for a compressor search and runs it against the rating and envelope databases.
' Search first calls CompleteSearch, which runs the SQL from BuildSearchQuery into
' _dtCompressorFullSearch. It then calls GetEnvelopeRestriction to load four envelope tables and
' points the capacity-stepping list at the same result table before passing it to
' FilterSearchResults. The properties are plain getters and setters over the private fields.
' SelectedCompressorData and several public fields are Shared, so their values are common to every
' selector instance. The constructor switches the calling thread to the en-US culture.
Imports System.Xml
Imports CommonUtility.clsCommonUtility
Imports CommonUtility.clsCommonUtility.enumRatingMethod
Imports CommonUtility.clsCommonUtility.enumApplicationCategory
Imports CommonUtility.clsCommonUtility.enumProductType
Imports System.ComponentModel
Imports System.Threading
Imports TESTFIT.clsTestFit
Imports ProjectInfo
Imports clsClassInfo = CommonUtility.clsClassInfo
Imports CommonUtility.clsPowerSimConstants
Imports DataAccessLayer.clsDataAccessLayer
Imports EnergyCalculator.PerformanceData


Partial Public Class clsCompressorSelector

#Region "Variable Declarations"

    <Xml.Serialization.XmlIgnore()> Private _structCompressorSearchCriteria As StructCompressorSearchCriteria
    ''' <summary>
    ''' Filled by CompleteSearch and returned by FilteredResults. After Search,
    ''' CompressorList_CapacityStepping refers to this same DataTable object, because assigning a
    ''' reference-type field does not copy the table.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Private _dtCompressorFullSearch As DataTable
    <Xml.Serialization.XmlIgnore()> Private _dtCompressorSearch As DataTable
    <Xml.Serialization.XmlIgnore()> Private _dtCompressorList As DataTable
    Private _structCompressorList() As StructCompressorData
    ''' <summary>
    ''' Shared, so one value serves every instance. Setting SelectedCompressorData on one selector
    ''' changes what every other selector returns.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Private Shared _structSelectedCompressor As StructCompressorData
    <Xml.Serialization.XmlIgnore()> Private _dtCompressorList_CapacityStepping As DataTable
    <Xml.Serialization.XmlIgnore()> Private _structCompressorEnvelopepoint As StructCompressorEnvelopePoint
    <Xml.Serialization.XmlIgnore()> Private _dtEnvelope As DataTable
    <Xml.Serialization.XmlIgnore()> Private _dtEnvelopeRestrictionNotes As DataTable
    <Xml.Serialization.XmlIgnore()> Private _dtEnvelopeRestriction As DataTable
    <Xml.Serialization.XmlIgnore()> Private _dtNormalEnvelope As DataTable
    <Xml.Serialization.XmlIgnore()> Private _dtNormalEnvelope_Table As DataTable
    <Xml.Serialization.XmlIgnore()> Private _intNoOfCompressorsFound As Integer
    <Xml.Serialization.XmlIgnore()> Private _strCompressorTemplate As String
    <Xml.Serialization.XmlIgnore()> Private _dblEvaporatorTempMin As Double
    <Xml.Serialization.XmlIgnore()> Private _dblEvaporatorTempMax As Double
    <Xml.Serialization.XmlIgnore()> Private _dblCondensingTempMin As Double
    <Xml.Serialization.XmlIgnore()> Private _dblCondensingTempMax As Double
    <Xml.Serialization.XmlIgnore()> Private _blnDoNotApplyEnvelope As Boolean
    <Xml.Serialization.XmlIgnore()> Private _perfConditions As PerformanceConditions
    ''' <summary>
    ''' Starts False. A caller sets it through CancellationPending. Search does not read it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Private _cancellationPending As Boolean = False
    Private _totalRecords As Integer = 0
    Private _recordCounter As Integer = 0
    Private _workerThread As BackgroundWorker
    <Xml.Serialization.XmlIgnore()> Private _ISFromAEERPrimary As Boolean = False
    <Xml.Serialization.XmlIgnore()> Private _ISFromAEERMechanical As Boolean = False
    <Xml.Serialization.XmlIgnore()> Private _blnConstantLiquidTemp As Boolean
    <Xml.Serialization.XmlIgnore()> Private _blnIsVoilatingLiquidTemp As Boolean = False
    <Xml.Serialization.XmlIgnore()> Private _blnIsVoilatingLiquidTemp_MsgBoxShown As Boolean = False

    ''' <summary>
    ''' Shared across all instances and starts False. Whatever one caller sets here stays in effect
    ''' for later selectors until it is reset.
    ''' </summary>
    Public Shared AllowOutSideEnvelopeCalculationsFromSBCOrAEER As Boolean = False

    ''' <summary>
    ''' Shared by all instances, like TeMidOriginal below, so the last value written by any selector
    ''' is the one every selector reads.
    ''' </summary>
    Public Shared TcMidOriginal As Double
    Public Shared TeMidOriginal As Double

    ''' <summary>
    ''' These working arrays stay Nothing until something assigns them. Code that indexes them
    ''' before then raises a NullReferenceException.
    ''' </summary>
    Private dblEvaporatorPoint() As Double
    Private dblCondensingPoint() As Double
    Private dblCondensingPointMax As Double
    Private dblCondensingPointMin As Double
    Private intCondSCCap As Integer
    Private intNaturalSCCap As Integer
    Private mdblCalculatedEvapCapacity As Double
    Private mdblCalculatedCompressorCapacity As Double
    Private mdblCalculatedEER As Double
    Private mdblCalculatedEvapEER As Double
    Private mdblCalculatedPower As Double
    Private mdblCalculatedCurrent As Double
    Private mdblCalculatedRefrigerantFlowRate As Double
    Private mdblEconomizerLoad As Double
    Private mdblInjFlowRate As Double
    Private mdblLiquidTemp As Double
    Private mdbIsenEffi As Double

#End Region

#Region "Construstor"

    Public Sub New()
        Try
            ' Setting the culture on the current thread changes how numbers and dates are
            ' formatted and parsed for all later code on that thread, not only for this object.
            ' For example, Double.Parse("1.5") reads the dot as a decimal point. The setting
            ' outlasts the object. Any failure is swallowed, so construction always succeeds.
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' BackgroundWorker thread for PowerSim in OA calculations
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Worker() As BackgroundWorker
        Get
            ' Returns Nothing until a caller assigns a BackgroundWorker.
            Return _workerThread
        End Get
        Set(ByVal value As BackgroundWorker)
            _workerThread = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the performance conditions
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlIgnore()> Public Property PerfConditions() As PerformanceConditions
        Get
            Return _perfConditions
        End Get
        Set(ByVal value As PerformanceConditions)
            _perfConditions = value
        End Set
    End Property

    ''' <summary>
    ''' There is no summary here. The flag only records a caller's request, and nothing in Search
    ''' checks it.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property CancellationPending() As Boolean
        Get
            Return _cancellationPending
        End Get
        Set(ByVal value As Boolean)
            _cancellationPending = value
        End Set
    End Property

    Public Property ISFromAEERPrimary() As Boolean
        Get
            Return _ISFromAEERPrimary
        End Get
        Set(ByVal value As Boolean)
            _ISFromAEERPrimary = value
        End Set
    End Property

    Public Property ISFromAEERMechanical() As Boolean
        Get
            Return _ISFromAEERMechanical
        End Get
        Set(ByVal value As Boolean)
            _ISFromAEERMechanical = value
        End Set
    End Property
    ''' <summary>
    ''' Only stores the flag. Setting it has no effect on a search already in progress.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property DoNotApplyEnvelop() As Boolean
        Get
            Return _blnDoNotApplyEnvelope
        End Get
        Set(ByVal Value As Boolean)
            _blnDoNotApplyEnvelope = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of the same table that Search passes to FilterSearchResults, not a separate
    ''' copy. It is Nothing before the first successful CompleteSearch.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public ReadOnly Property FilteredResults() As DataTable
        Get
            Return _dtCompressorFullSearch
        End Get
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CompressorEnvelopePoint() As StructCompressorEnvelopePoint       'Contains Envelope Points
        Get
            Return _structCompressorEnvelopepoint
        End Get
        Set(ByVal Value As StructCompressorEnvelopePoint)
            _structCompressorEnvelopepoint = Value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CompressorList() As DataTable
        Get
            Return Me._dtCompressorList
        End Get
        Set(ByVal value As DataTable)
            Me._dtCompressorList = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CompressorList_CapacityStepping() As DataTable
        Get
            Return Me._dtCompressorList_CapacityStepping
        End Get
        Set(ByVal value As DataTable)
            Me._dtCompressorList_CapacityStepping = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property Envelope() As DataTable
        Get
            Return Me._dtEnvelope
        End Get
        Set(ByVal value As DataTable)
            Me._dtEnvelope = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CompressorSearchCriteria() As StructCompressorSearchCriteria
        Get
            Return _structCompressorSearchCriteria
        End Get
        Set(ByVal Value As StructCompressorSearchCriteria)
            _structCompressorSearchCriteria = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets and sets the Shared field, so although this is an instance property, every selector
    ''' sees the same selected compressor.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property SelectedCompressorData() As StructCompressorData
        Get
            Return _structSelectedCompressor
        End Get
        Set(ByVal Value As StructCompressorData)
            _structSelectedCompressor = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in Search updates this count. It holds only what a caller assigns.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property NoOfCompressorsFound() As Integer
        Get
            Return _intNoOfCompressorsFound
        End Get
        Set(ByVal Value As Integer)
            _intNoOfCompressorsFound = Value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CompressorTemplate() As String
        Get
            Return Me._strCompressorTemplate
        End Get
        Set(ByVal value As String)
            Me._strCompressorTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' The four temperature bounds below are stored exactly as given. Nothing here checks that a
    ''' minimum is at most its maximum.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property EvaporatorTempMin() As Double
        Get
            Return Me._dblEvaporatorTempMin
        End Get
        Set(ByVal value As Double)
            Me._dblEvaporatorTempMin = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property EvaporatorTempMax() As Double
        Get
            Return Me._dblEvaporatorTempMax
        End Get
        Set(ByVal value As Double)
            Me._dblEvaporatorTempMax = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CondensingTempMin() As Double
        Get
            Return Me._dblCondensingTempMin
        End Get
        Set(ByVal value As Double)
            Me._dblCondensingTempMin = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property CondensingTempMax() As Double
        Get
            Return Me._dblCondensingTempMax
        End Get
        Set(ByVal value As Double)
            Me._dblCondensingTempMax = value
        End Set
    End Property

    ''' <summary>
    ''' This variable stores the information whether calculated liquid temp is same as provided by the user or not.
    ''' If a compressor is rated, we calculate liquid temperature. IF calculated value is not same as provided by user, 
    ''' we need to notify the user about this change.
    ''' </summary>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlIgnore()> Public Property IsConstantLiquidTemp() As Boolean
        Get
            Return Me._blnConstantLiquidTemp
        End Get
        Set(ByVal value As Boolean)
            Me._blnConstantLiquidTemp = value
        End Set
    End Property

    ''' <summary>
    ''' Works with IsVoilatingLiquidTemp_MsgBoxShown below. Both start False, and neither is reset
    ''' by Search, so a caller has to clear them before a new run.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property IsVoilatingLiquidTemp() As Boolean
        Get
            Return Me._blnIsVoilatingLiquidTemp
        End Get
        Set(ByVal value As Boolean)
            Me._blnIsVoilatingLiquidTemp = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property IsVoilatingLiquidTemp_MsgBoxShown() As Boolean
        Get
            Return Me._blnIsVoilatingLiquidTemp_MsgBoxShown
        End Get
        Set(ByVal value As Boolean)
            Me._blnIsVoilatingLiquidTemp_MsgBoxShown = value
        End Set
    End Property

#End Region

#Region "Get Envelope Restriction"

    ''' <summary>
    ''' Loads all four envelope tables from the envelope database, one query after another. If a
    ''' later query fails, the earlier tables already hold new data while the later ones keep their
    ''' old contents. Errors are rethrown to the caller, and Search passes them on.
    ''' </summary>
    Public Sub GetEnvelopeRestriction() 'Contains Envelope Restricted Points 
        Try
            Dim strQuery As String
            ' There is no WHERE clause, so every template's envelope rows are loaded. Narrowing
            ' them to one template has to happen later, in memory.
            strQuery = "Select Template, DataOrder, Te, Tc, EnvType,Metric FROM Envelopes"
            ' The field is set to an empty table before the query runs. If GetDatatable throws,
            ' this field is left empty and does not keep its previous data. The same holds for
            ' each of the other three tables.
            _dtNormalEnvelope = New DataTable
            _dtNormalEnvelope = GetDatatable(ConnectionStringEnvelopes, CommandType.Text, strQuery)

            strQuery = "Select Template,Te_Tc,DataOrder,Temp,Metric FROM Envelope_Table"
            _dtNormalEnvelope_Table = New DataTable
            _dtNormalEnvelope_Table = GetDatatable(ConnectionStringEnvelopes, CommandType.Text, strQuery)

            Dim strEnvelopeRestrictionQuery As String
            strEnvelopeRestrictionQuery = "Select Template, DataOrder, Te, Tc, EnvType,Metric FROM EnvRestrictions"
            _dtEnvelopeRestriction = New DataTable
            _dtEnvelopeRestriction = GetDatatable(ConnectionStringEnvelopes, CommandType.Text, strEnvelopeRestrictionQuery)

            Dim strEnvelopesRestrictionNotesQuery As String
            strEnvelopesRestrictionNotesQuery = "Select Notes,Metric,Template FROM EnvRestrictionsNotes"
            _dtEnvelopeRestrictionNotes = New DataTable
            _dtEnvelopeRestrictionNotes = GetDatatable(ConnectionStringEnvelopes, CommandType.Text, strEnvelopesRestrictionNotesQuery)

        Catch ex As Exception
            ' Throw ex restarts the exception's stack trace at this method, so callers see it as
            ' the origin. The other methods use a bare Throw, which keeps the original trace.
            Throw ex
        End Try
    End Sub

#End Region

#Region "Full Search"

    ''' <summary>
    ''' Loads one row per distinct combination of compressor and rating columns into
    ''' _dtCompressorList_CapacityStepping. The inner joins drop any compressor whose rating,
    ''' product type, publication code or application has no matching row.
    ''' </summary>
    Private Sub SetRatingTableData()
        Try
            Dim strQuery As String = String.Empty
            strQuery = ""
            ' The text is built in pieces. Each added piece starts with a space, so keywords and
            ' column names from neighbouring pieces do not run together.
            strQuery = "SELECT DISTINCT CompressorList.FC_RatingRefNo, CompressorList.FC_Model, CompressorList.FC_Refrigerant, CompressorList.FC_Frequency, CompressorList.FC_CFH,"
            strQuery = strQuery & " CompressorList.Unloader, dbo_Rating.RT_ApprVoltageCodes, dbo_Rating.RT_TestedVolts,dbo_Rating.RT_Phase, dbo_Rating.RT_Subcool, "
            strQuery = strQuery & " dbo_Rating.RT_Superheat, dbo_Rating.RT_ConstSuperHeat, dbo_Rating.RT_ReturnGasTemp, dbo_Rating.RT_ConstRG, dbo_Rating.RT_MinCond, "
            strQuery = strQuery & " dbo_Rating.RT_MaxCond, dbo_Rating.RT_MinEvap, dbo_Rating.RT_MaxEvap,dbo_Rating.RT_Ambient, dbo_Rating.RT_DemCool, "
            strQuery = strQuery & " dbo_Rating.RT_Booster, dbo_Rating.RT_TwoStg, dbo_Rating.RT_TwoStgwSC, dbo_Rating.RT_C0, dbo_Rating.RT_C1, dbo_Rating.RT_C2, "
            strQuery = strQuery & " dbo_Rating.RT_C3, dbo_Rating.RT_C4, dbo_Rating.RT_C5, dbo_Rating.RT_C6, dbo_Rating.RT_C7,dbo_Rating.RT_C8, dbo_Rating.RT_C9, "
            strQuery = strQuery & " dbo_Rating.RT_W0, dbo_Rating.RT_W1, dbo_Rating.RT_W2, dbo_Rating.RT_W3, dbo_Rating.RT_W4, dbo_Rating.RT_W5, dbo_Rating.RT_W6, "
            strQuery = strQuery & " dbo_Rating.RT_W7, dbo_Rating.RT_W8, dbo_Rating.RT_W9, dbo_Rating.RT_A0, dbo_Rating.RT_A1, dbo_Rating.RT_A2,dbo_Rating.RT_A3, "
            strQuery = strQuery & " dbo_Rating.RT_A4, dbo_Rating.RT_A5, dbo_Rating.RT_A6, dbo_Rating.RT_A7, dbo_Rating.RT_A8, dbo_Rating.RT_A9, dbo_Rating.RT_M0, "
            strQuery = strQuery & " dbo_Rating.RT_M1, dbo_Rating.RT_M2, dbo_Rating.RT_M3, dbo_Rating.RT_M4, dbo_Rating.RT_M5, dbo_Rating.RT_M6, dbo_Rating.RT_M7, dbo_Rating.RT_M8,"
            strQuery = strQuery & " dbo_Rating.RT_M9, dbo_Rating.RT_MidDew, dbo_Rating.RT_Accuracy, dbo_Rating.RT_Template, ProductType.Product_Type_Description, PublicationCode.Pub_Code_Description, "
            strQuery = strQuery & " CompressorList.FC_PubCode, dbo_Rating.RT_Application, dbo_Rating.RT_ProdType, CompressorList.FC_Application, dbo_Rating.RT_PubPerfNo,"
            ' Access-style IIf computes the Type column. For application 'MM' with a model whose
            ' first character is z and third is d, the result is 'VID'. The same model with 'HE'
            ' gives 'VI', because HE is only in the second list. An application in neither list,
            ' such as 'XX', gives 'Normal'.
            strQuery = strQuery & " IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV') And Left([FC_Model],1)='z' And Mid([FC_Model],3,1)='d','VID', "
            strQuery = strQuery & " IIf([FC_Application] In ('HE','MM','LM','HG','HI','AE','LV','MV','HV'),'VI','Normal')) AS Type, "
            strQuery = strQuery & " dbo_Rating.RT_RecordDate,dbo_Rating.RT_RoundingMethod, Application.ApplicationDescription, Application.ApplicationAbbreviation, CompressorList.RLA1 AS RLA, "
            strQuery = strQuery & " CompressorList.HiLRA1 AS LRA, Application.EvapTemp AS EvapTemp,Application.CondTemp AS CondTemp,NominalVoltage, LTrim(RTrim([NominalVoltage])), "
            ' NoOfUnloaders maps Unloader 1 to 'One Bank' and 2 to 'Two Bank'. A value of 0, a
            ' negative value or 3 and above falls through to 'NA'.
            strQuery = strQuery & " IIf([Unloader]>0,IIf([Unloader]=1,'One Bank',IIf([Unloader]=2,'Two Bank','NA')),'NA') AS NoOfUnloaders,"
            strQuery = strQuery & " CompressorList.FC_Family as FCFamily,CompressorList.FC_ProductLine as CompressorFamily,CompressorList.FC_HP as HorsePower, "
            strQuery = strQuery & " CompressorList.Modulated,CompressorList.FC_MCC,CompressorList.ZXModel,CompressorList.FC_Tandem as FCTandem,CompressorList.FC_Unloader1 as FCUnloader1,"
            strQuery = strQuery & " CompressorList.FC_Unloader2 as FCUnloader2 FROM "
            strQuery = strQuery & " ((CompressorList INNER JOIN (dbo_Rating INNER JOIN ProductType ON dbo_Rating.RT_ProdType = ProductType.Product_Type_ID) ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo) "
            strQuery = strQuery & " INNER JOIN PublicationCode ON CompressorList.FC_PubCode = PublicationCode.Pub_code) "
            ' Runs against the CPSEC connection, the same database CompleteSearch queries.
            strQuery = strQuery & " INNER JOIN Application ON dbo_Rating.RT_Application = Application.ApplicationCode"
            ' The field is replaced only after the query succeeds. A failed query keeps the
            ' previous data and the error is passed to the caller.
            _dtCompressorList_CapacityStepping = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strQuery)
        Catch ex As Exception
            ' A bare Throw keeps the original stack trace for the caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The order matters here. CompleteSearch fills _dtCompressorFullSearch before anything reads
    ''' it, and GetEnvelopeRestriction loads the envelope tables before the results are filtered.
    ''' Any exception ends the search and is passed to the caller, leaving the fields as the failing step left them.
    ''' </summary>
    Public Sub Search()
        Try
            CompleteSearch()
            GetEnvelopeRestriction()

            ' After this line both fields refer to one DataTable. Any rows that
            ' FilterSearchResults removes or changes in place therefore also appear in
            ' CompressorList_CapacityStepping. Any table previously loaded by SetRatingTableData
            ' is no longer referenced here.
            _dtCompressorList_CapacityStepping = _dtCompressorFullSearch
            ' The envelope tables must already be loaded by the call above, because filtering
            ' follows this step.
            FilterSearchResults(_dtCompressorFullSearch)

            ' The table is named only when every earlier step succeeded. A failed search leaves
            ' the table with whatever name it had before.
            _dtCompressorFullSearch.TableName = "CompressorFullSearch"

        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Errors are passed to the caller. If the query fails, _dtCompressorFullSearch keeps whatever it held
    ''' before, which may be Nothing on the first call.
    ''' </summary>
    Public Sub CompleteSearch()
        Try

            ' BuildSearchQuery supplies the full SQL text, so this method adds no conditions of
            ' its own.
            Dim strQuery As String = BuildSearchQuery()
            ' Replaces the field with a new table only when the query returns. If it throws, the
            ' line does not finish and the previous table stays in place.
            _dtCompressorFullSearch = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strQuery)

        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

End Class
