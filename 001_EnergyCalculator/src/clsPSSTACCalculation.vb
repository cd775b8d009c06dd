' Declares the working state of a calculation class, plus a constructor, a load-scaling helper, a
' database lookup and private property wrappers. Most fields are lists created empty at
' construction, or Double and Boolean scalars that start at their defaults. Because they are
' instance fields, values written by one call stay on the object and are visible to the next. The
' constructor sets the thread culture before any numeric text is handled. GetDataTable fetches
' rows through a stored procedure and, on any failure, writes to the event log and returns
' Nothing.
Imports System.Math
Imports ErrorManager.clsTACErrorManager
Imports System.Data.SqlClient
Partial Public Class clsPSSTACCalculation
    ''' <summary>
    ''' Shared, so it belongs to the class rather than to any one calculation: every instance, on
    ''' every thread, reads and writes the same string.
    ''' </summary>
    Public Shared errorMessageCo2Booster As String = ""
#Region "Member Variables"

    'Global declaration's Start here

    'lists
    Private lstIntMidPtCondTemp As New List(Of Integer)
    Private lstDblDewPtCondTemp As New List(Of Double)
    Private lstIntBinHours As New List(Of Integer)
    ''' <summary>
    ''' Despite the Int prefix, this list and the next one hold Double values, so fractional entries
    ''' are kept rather than rounded.
    ''' </summary>
    Private lstIntPerSubcool As New List(Of Double)
    Private lstIntEconLoad As New List(Of Double)
    Private lstPercentageSubcool As New List(Of Double)
    Private lstTotalWeightedMT As New List(Of Double)
    Private lstDblDewPtCondTempMechSC As New List(Of Double)
    Private lstDblDisPressureMechSC As New List(Of Double)
    Private lstDblBubblePtTempMechSC As New List(Of Double)
    Private lstDblLiqTempMechSC As New List(Of Double)
    Private lstDesiredSCMechSC As New List(Of Double)
    Private lstSuctionPressure As New List(Of Double)
    Private lstDblDewPtEvapTemp As New List(Of Double)
    Private lstDesiredRG As New List(Of Double)
    Private lstStdMTBinPower As New List(Of Double)
    Private lstStdMTCondBinPower As New List(Of Double)
    Private lstDesiredSCForLT As New List(Of Double)
    Private lstAdjustedMassFlowLT As New List(Of Double)
    Private lstEvapCapacityLT As New List(Of Double)

    ''' <summary>
    ''' Despite the dbl prefix, this is a List(Of Double), not a single Double, and is indexed like
    ''' the other lists; the same holds for dblTc further down.
    ''' </summary>
    Private dblTcLT As New List(Of Double)
    ''' <summary>
    ''' The _VI lists follow the same rules as those above; the trailing remarks on some of them
    ''' give the local names their values correspond to.
    ''' </summary>
    Private lstPfactor_VI As New List(Of Double)
    Private lstPmdoti_VI As New List(Of Double)
    Private lstPmdoti0_VI As New List(Of Double)
    Private lstPmdotc_VI As New List(Of Double)
    Private lstInjMF0_VI As New List(Of Double)
    Private lsthVOI_VI As New List(Of Double)
    Private lstVOTempI_VI As New List(Of Double) 'tempInjVaporOut
    Private lstInjPO_VI As New List(Of Double)
    Private lsthLsiqInI_VI As New List(Of Double)
    Private lstLiqTempIn0I_VI As New List(Of Double)
    Private lstTBP_VI As New List(Of Double)
    Private lstPoutlet_VI As New List(Of Double)
    Private lstSIT0_VI As New List(Of Double)
    Private lstPcondDiff_VI As New List(Of Double)
    Private lstPRatio_VI As New List(Of Double)
    Private lstPower1_VI As New List(Of Double)
    Private lstPowerAdj_VI As New List(Of Double)
    Private lstInjMF_VI As New List(Of Double)
    Private lsthVO_VI As New List(Of Double)
    Private lstEconLoadI_VI As New List(Of Double)
    Private lstEcondLoad_VI As New List(Of Double)
    Private lstEconP_VI As New List(Of Double)
    Private lstEconT_VI As New List(Of Double)
    Private lstVOTemp_VI As New List(Of Double)
    Private lsthLiq_VI As New List(Of Double) 'tempHIVOSOut
    Private lsth2s_VI As New List(Of Double) 'tempOut
    Private lstS1_VI As New List(Of Double) 'tempSOut
    Private lstTcomp_VI As New List(Of Double) ' TcompVIAdd
    Private lstTcomp2_VI As New List(Of Double) ' TcompsVIAdd
    Private lsth2sOther_VI As New List(Of Double) ' TOut
    Private lsthNewRG_VI As New List(Of Double) ' tempNewRG
    Private lstPRG_VI As New List(Of Double) ' Try's from GetNewRG
    Private lstPsucEvapOut_VI As New List(Of Double) ' PSucEvapOut
    Private lstDblCompCap_VI As New List(Of Double) 'dblCompCap
    Private lstDblEvapPressure_VI As New List(Of Double) 'EvapPressure
    Private lstDblDesiredLiqTemp_VI As New List(Of Double) 'dblDesiredLiqTempVIAdd
    Private lstEER_VI As New List(Of Double)
    Private lstDblLiqTemp_VI As New List(Of Double)
    Private lstTintstage_Booster As New List(Of Double)
    Private lstT4a_Booster As New List(Of Double)
    Private lsth4a_Booster As New List(Of Double)
    Private lsthESH_Booster As New List(Of Double)
    Private lsthEshMT_Booster As New List(Of Double)
    Private lstLTPower_Booster As New List(Of Double)

    Private lstOptimumPressure As New List(Of Double)
    Private lstOptimumPressurePC As New List(Of Double)
    Private lstOptimumPressure_Mdot As New List(Of Double)
    Private lstCondDeltaT As New List(Of Double)

    Private lstMTh2a_Booster As New List(Of Double)
    Private lstMTh2_Booster As New List(Of Double)
    Private lstMTh3_Booster As New List(Of Double)
    Private lstMeLT_Booster As New List(Of Double)
    Private lstTransMdot_Booster As New List(Of Double)
    Private lstTransX_Ft_Booster As New List(Of Double)
    Private lstTransX_Ft_Booster_PC As New List(Of Double)
    Private lstTransMdot_Booster_PC As New List(Of Double)
    Private lstTransPower_Booster As New List(Of Double)
    Private lstTransPower_Booster_PC As New List(Of Double)
    Private lstMTAnnualPower_Booster As New List(Of Double)
    Private lstMTGasCooler_Booster As New List(Of Double)
    Private lstT2a_Booster As New List(Of Double)

    Private lstPCPercent As New List(Of Double)
    Private lstPCMTPower As New List(Of Double)
    Private lstPCCondPower As New List(Of Double)

    Private dblTc As New List(Of Double)

    Private lstDblLiqTemp As New List(Of Double)
    Private lstDblDesiredLiqTemp As New List(Of Double)

    Private lstDblCompCap As New List(Of Double)
    Private lstdblCompPow As New List(Of Double)
    Private lstdblCompPow_Booster12 As New List(Of Double)
    Private lstDblMassFlow_Booster12 As New List(Of Double)
    Private lstdblCompPow_Booster15 As New List(Of Double)
    Private lstDblMassFlow_Booster15 As New List(Of Double)
    Private lstdblCompCap_BoosterZO104 As New List(Of Double)
    Private lstdblCompPow_BoosterZO104 As New List(Of Double)
    Private lstdblMassFlow_BoosterZO104 As New List(Of Double)
    Private lstDblCompCap_BoosterZO34 As New List(Of Double)
    Private lstdblCompPow_BoosterZO34 As New List(Of Double)
    Private lstDblMassFlow_BoosterZO34 As New List(Of Double)
    Private lstdblCompPow_BoosterMT As New List(Of Double)
    Private lstDblMassFlow_BoosterMT As New List(Of Double)
    Private lstdblCompPow_BoosterPC As New List(Of Double)
    Private lstDblMassFlow_BoosterPC As New List(Of Double)
    Private lstDblDefaultCompPow_BoosterMT As New List(Of Double)
    Private lstDblDefaultMassFlow_BoosterMT As New List(Of Double)
    Private lstDblCompCap_BoosterLT As New List(Of Double)
    Private lstdblCompPow_BoosterLT As New List(Of Double)
    Private lstDblMassFlow_BoosterLT As New List(Of Double)
    Private lstDblMF_BoosterLT As New List(Of Double)

    ''' <summary>
    ''' These scalars keep intermediate values on the instance between calls, so a reused object
    ''' starts with whatever the previous run left unless it is reset first.
    ''' </summary>
    Private tmpNewRG As Double
    Private tmpNewRGForPC As Double
    Private tmpNewRGForAEER As Double
    Private tmpNewRGPCForAEER As Double
    Private tmpMTSuperheat As Double
    Private tmpTransLoaded As Double
    Private tmpTransLoadedForPC As Double
    Private tmpLTLoaded As Double
    Private tmpSubCriticalSH As Double

    Private mcPCForTransloaded As Double

    'Declaration's is given here
    Private lstDblCompOnTime As New List(Of Double)
    Private lstDblTimeSpent As New List(Of Double)
    ''' <summary>
    ''' These two lists hold Integer, unlike their Double neighbours, so any fractional value stored
    ''' in them loses its fraction.
    ''' </summary>
    Private lstIntActPower As New List(Of Integer)
    Private lstIntBinEnergy As New List(Of Integer)
    Private strUnits As String

    Private lstDblRatedEER As New List(Of Double)
    Private lstDblDisPressure As New List(Of Double)
    Private lstDblBubblePtTemp As New List(Of Double)
    Private lstDblSubCoolingEnthalpy As New List(Of Double)
    Private lstDblDeltaH As New List(Of Double)
    Private lstDblMassFlow As New List(Of Double)
    Private lstDesiredSC As New List(Of Double)
    Private lstAdjustedDeltaH As New List(Of Double)
    Private lstAdjustedMassFlow As New List(Of Double)
    Private lstEvapCapacity As New List(Of Double)
    Private lstNetEER As New List(Of Double)
    Private lstNetWEER As New List(Of Double)
    ''' <summary>
    ''' These coefficient arrays have no initializer and stay Nothing until assigned, so reading
    ''' Length or an element before assignment throws NullReferenceException.
    ''' </summary>
    Private LT_BaseCompressorCoeffData() As String
    Private MT_BaseCompressorCoeffData() As String
    Private PC_BaseCompressorCoeffData() As String
    Private MT_DefaultCompressorCoeffData() As String

    'temporary for graph
    Private lstDblGraphData As New List(Of Double)

    Private dblRG As Double


    ''' <summary>
    ''' Dim at class level declares a Private field, so these fields are equivalent to the Private
    ''' declarations around them.
    ''' </summary>
    Dim dblMinCond As Double
    Dim tmpAdjMdot As Double
    Dim tmpLTRowDischargeEnthalpy As Double
    Dim tmpLTWtDLT As Double
    Private TotalFlowRatePC As Double
    Private PCHXCapacity As Double

    Private HPValveInletTemp As Double

    '***********************For NOVA-Integrated Module
    'Global Variables of Transcritical
    Private interstageFlashGasRatioPercentage As Double
    Private interstageFlashGasRatioPercentageForAEER As Double

    Private tmpSubPower As Double
    Private tmpCompCap As Double
    Private EvapCapLT As Double
    Private RG_desired As Double
    Private tmpMeLT As Double
    Private SpecificVolume As Double

    Private strCountry As String
    Private strCity As String
    Private strState As String
    Private dblDesignLoad As Double
    Private dblDesignLoadLT As Double
    Private strSystem As String
    Private strRef As String
    Private strAppTempType As String
    Private strProductType As String
    Private dblDispFactor As Double
    Private strAppCode As String
    Private dblTe As Double
    Private dblTeSec As Double
    Private dblTe_MT As Double
    Private dblRatedCondTemp As Double
    Private dblTeForPCComp As Double

    Private dblNonUsefulSH_LT As Double
    Private dblNonUsefulSH_MT As Double
    Private dblNonUsefulSH_PC As Double

    'Peak power of CO2 Booster system 
    Private tmpPeakPwr_Booster As Double
    Private dblSubCritical As Double
    Private dblTransCritical As Double
    Private dblGasCooler As Double
    Private dblFlashTankP As Double
    ''' <summary>
    ''' Assigned at initialization but not declared Const, so any method of the partial class could
    ''' reassign them. They have no As clause, so their declared type is Object rather than Double.
    ''' </summary>
    Private co2CriticalPressure = 1069.987
    Private co2CriticalTemperature = 87.8

    Public LT_ModelDetails As New List(Of String)
    Public MT_ModelDetails As New List(Of String)
    Public PC_ModelDetails As New List(Of String)

    Private EvapCapacity_BoosterLT As Double
    Dim tmpMTGasCooler As Double
    Dim tmpOptimumPressure As Double
    Dim tmpOptimumPressurePC As Double
    Dim dblMechSCLoadLT As Double
    Dim dblAmbTD As Double
    Private dblSC As Double
    Private dblOptimumPressure As Double
    Private dblOptimumPressurePC As Double
    ''' <summary>
    ''' Both flags start False; the initializer repeats the Boolean default but makes the starting
    ''' state explicit.
    ''' </summary>
    Private blnIsLiquidFlag As Boolean = False
    Private OptimumPressureAsInput As Boolean = False
    Private MgcForHeatReclaim As Double
    Private HeatReclaimAnlPumpPower As Double
    Private ByPassCompSH As Double
    Private PCCrossOverPoint As Double

    Private Mlte As Double
    Private Mmte As Double
    Private Mbp As Double
    Private x_ft As Double
    Private x_ft_AEER As Double
    Private x_ft_AEER_PC As Double
    Private h_lt_wt_dis_adj As Double
    Private T_mt_dis As Double
    Private h_gc_i As Double
    Private Q_gc As Double
    Private Q_gc_PC As Double
    Private MTAdjDischargeEnthalpy As Double
    Private MTWtDLT As Double
    Private PCWtDLT As Double
    Private h_mt_wt_dis_adj As Double
    Private h_pc_wt_dis_adj As Double
    Private M_dot_mte As Double
    Private MTCompPowerTotal As Double
    Private blnIsSuperheatFlag As Boolean = False
    Private isParallelCompressionEnabled As Boolean = False
    ''' <summary>
    ''' No initializer, so this starts False like any Boolean field.
    ''' </summary>
    Private blnAdiabaticWeather As Boolean

    Private dblTotalNetWeight As Double

    Private dbldesiredRG As Double
    Private dblCompSuperHeat As Double
    Private dbleevapSuperHeat As Double
    Private dblsuctionPressure As Double
    Private dblDesiredEnthalpyRG As Double
    Private dblDesiredSpVolume As Double

    Private dblPcond As Double
    Private dblTliq As Double
    Private dblTliqNew As Double
    Private dblhNewSC As Double
    Private dblhSC As Double
    Private dblDeltaH As Double
    Private dbladjdeltah As Double

    Private dblEnthalpySH As Double
    Private dblEnthalpySH_LT As Double
    Private dblEnthalpyRG As Double


    Private dblTotalNetWEER As Double
    Private dblACOP As Double
    Private dblLTLoad As Double
    Private dblMTLoad As Double

    Private dblMechanicalSubcool As Double
    Private dblTotalEconLoad As Double
    Private dblTotalMTWeight As Double
    Private dblPercentageSubcool As Double
    Private dblAdjustedPowerForVI As Double

    Private dblEvapTempMT As Double
    Private dblAmbTD_MT As Double
    Private dblCondIn As Double

    Private lstEvapCapacityLT_CO2 As New List(Of Double)
    Private lstNetEER_CO2 As New List(Of Double)
    Private lstNetWEER_CO2 As New List(Of Double)
    Private dblTotalNetWEER_CO2 As Double
    Private dblACOP_CO2 As Double
    Private dblNetLTPower_CO2 As Double

    Private dblNetLTPower As Double
    Private dblFanPumpPower As Double
    Private dblAnnualPwrLT As Double

    ''' <summary>
    ''' Running totals start at zero. If an instance is reused, they keep earlier sums unless they
    ''' are reset.
    ''' </summary>
    Private TotalBinHours As Double = 0
    Private totalAEER As Double = 0

    ''' <summary>
    ''' Created with the parameterless constructor; GetDataTable's error handler replaces this
    ''' object with one bound to the log named in eventLog.
    ''' </summary>
    Dim appLog As New System.Diagnostics.EventLog
    ''' <summary>
    ''' Default log name. GetDataTable may overwrite it with the log already registered for
    ''' eventSource, and that change stays on the instance.
    ''' </summary>
    Dim eventLog As String = "clsTACLogic"
    Dim eventSource As String = "LifeCyclePerformanceEnergyTool"
    Public ModelDetails() As String
    Dim tmpAnnualCondFanPower As Double

    Dim dblCondPwrPercent As Double
    Dim dblBiPassRatio As Double
    ''' <summary>
    ''' A Double holding the value 17, not a Const, so it can be changed at run time.
    ''' </summary>
    Dim totBinCount As Double = 17
    ''' <summary>
    ''' Starts at index 0; any code using it as a list index needs that list to contain at least one
    ''' item.
    ''' </summary>
    Private tmpIndexForRefVapEnth As Integer = 0

    Dim gasCoolerVaporEnthalpy As Double
    Dim gasCoolerOptimumPressureAtGivenGasCoolerExitTemp As Double
    Dim LTEvapSuperHeat As Double


#End Region

    ''' <summary>
    ''' The constructor does nothing but set the culture. Every list and initialized field above is
    ''' already set up by its declaration before this body runs.
    ''' </summary>
    Sub New()
        'Culture issue starts
        Try
            ' Sets the culture of the whole current thread, not just this object, so parsing and
            ' formatting keep en-US rules afterwards. For example, "1.5" parses as one and a half
            ' even where the machine's regional settings use a comma as the decimal separator.
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            ' Any failure to set the culture is swallowed, and the thread keeps its previous
            ' culture.
            Dim tmp As String = ""
        End Try
        'Culture issue ends
    End Sub
#Region "Sqlizer Code"
    ''' <summary>
    ''' Pure linear scaling with no state. For example, 10000 × 0.0002930711 = 2.930711. Zero maps
    ''' to zero and negative input stays negative.
    ''' </summary>
    Private Function GetLTLoad(ByVal dblLoad As Double) As Double

        Return dblLoad * 0.0002930711

    End Function


    ''' <summary>
    ''' Calls the stored procedure with three string parameters and returns the result as a
    ''' DataTable. Nothing is returned only on failure, so callers can tell an error apart from a
    ''' query that found no rows. systemName is ByRef, but the method never assigns to it.
    ''' </summary>
    Private Function GetDataTable(ByRef systemName As String, ByVal appType As String, ByVal ref As String) As DataTable

        Try

            ' The ?. operator yields Nothing instead of throwing when the "tacDataConnStr" entry
            ' is absent. The failure then surfaces at conn.Open and is handled by the Catch below.
            Dim connectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("tacDataConnStr")?.ConnectionString
            Using conn As New SqlClient.SqlConnection(connectionString)

                ' CommandType.StoredProcedure makes the text a procedure name. AddWithValue infers
                ' each parameter's SQL type from the .NET String value.
                Dim command As New SqlClient.SqlCommand("sprocSelectModelsSystem", conn)
                command.CommandType = CommandType.StoredProcedure
                command.Parameters.AddWithValue("@systemName", systemName)
                command.Parameters.AddWithValue("@appType", appType)
                command.Parameters.AddWithValue("@ref", ref)
                ' Created before the query runs, so a query with no rows still returns this empty
                ' table with no columns, not Nothing.
                Dim dtRes As New DataTable

                conn.Open()
                Using reader As SqlDataReader = command.ExecuteReader
                    ' When the reader has no rows, Load is skipped and the table keeps no columns.
                    ' Callers therefore cannot rely on column names being present in an empty
                    ' result.
                    If reader.HasRows Then
                        ' Load reads the reader to the end and builds the columns from the result
                        ' schema.
                        dtRes.Load(reader)
                    End If
                    reader.Close()
                End Using
                conn.Close()
                ' Assigning to the function name sets the return value. Control then leaves the
                ' Using, which disposes the connection, and the function returns dtRes.
                GetDataTable = dtRes
            End Using
        Catch ex As Exception
            ' When the event source is already registered, the log it belongs to is used as the
            ' log name before the log object is created.
            If System.Diagnostics.EventLog.SourceExists(eventSource) Then
                ' LogNameFromSourceName with "." looks up the local machine. Writing to a source
                ' under a different log than the one it is registered to would fail, which is why
                ' the registered log name is used.
                Me.eventLog = System.Diagnostics.EventLog.LogNameFromSourceName(eventSource, ".")
            End If
            appLog = New System.Diagnostics.EventLog(eventLog)
            appLog.Source = eventSource
            If Not System.Diagnostics.EventLog.SourceExists(eventSource) Then
                ' Registering a new event source normally needs administrative rights. If this
                ' throws, the exception leaves the Catch block and propagates to the caller
                ' instead of Nothing being returned.
                System.Diagnostics.EventLog.CreateEventSource(eventSource, eventLog)
            End If
            ' Logs the exception message with event ID 111 as an error entry; the stack trace is
            ' not recorded.
            appLog.WriteEntry("An error occurred in the web app" + eventSource + "." + ex.Message, EventLogEntryType.Error, 111)
            ' Any exception from connecting, executing or loading ends here, so callers must check
            ' for Nothing before using the table.
            Return Nothing
        End Try

    End Function

#End Region

#Region "AENP and Variable Declaration "

    ''' <summary>
    ''' This property and those that follow are private pass-throughs with no validation or side
    ''' effects, so reading or writing the backing field directly has the same effect.
    ''' </summary>
    Private Property DesiredRG() As Double
        Get
            Return dbldesiredRG
        End Get
        Set(ByVal value As Double)
            dbldesiredRG = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by dblCompSuperHeat; no range check, so negative or zero values are stored as given.
    ''' </summary>
    Private Property CompSuperHeat() As Double
        Get
            Return dblCompSuperHeat
        End Get
        Set(ByVal value As Double)
            dblCompSuperHeat = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by dbleevapSuperHeat, whose name has a doubled e.
    ''' </summary>
    Private Property EvapSuperHeat() As Double
        Get
            Return dbleevapSuperHeat
        End Get
        Set(ByVal value As Double)
            dbleevapSuperHeat = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the value as given; nothing here ties it to the list of suction pressures.
    ''' </summary>
    Private Property SuctionPressure() As Double
        Get
            Return dblsuctionPressure
        End Get
        Set(ByVal value As Double)
            dblsuctionPressure = value
        End Set
    End Property

    Private Property DesiredEnthalpyRG() As Double
        Get
            Return dblDesiredEnthalpyRG
        End Get
        Set(ByVal value As Double)
            dblDesiredEnthalpyRG = value
        End Set
    End Property

    Private Property EnthalpySH() As Double
        Get
            Return dblEnthalpySH
        End Get
        Set(ByVal value As Double)
            dblEnthalpySH = value
        End Set
    End Property

    Private Property EnthalpySH_LT() As Double
        Get
            Return dblEnthalpySH_LT
        End Get
        Set(ByVal value As Double)
            dblEnthalpySH_LT = value
        End Set
    End Property


    Private Property DesiredSpVolume() As Double
        Get
            Return dblDesiredSpVolume
        End Get
        Set(ByVal value As Double)
            dblDesiredSpVolume = value
        End Set
    End Property


    ''' <summary>
    ''' TotalNetWEER and TotalNetWEER_CO2 wrap separate fields, so setting one never changes the
    ''' other.
    ''' </summary>
    Private Property TotalNetWEER() As Double
        Get
            Return dblTotalNetWEER
        End Get
        Set(ByVal value As Double)
            dblTotalNetWEER = value
        End Set
    End Property

    Private Property TotalNetWEER_CO2() As Double
        Get
            Return dblTotalNetWEER_CO2
        End Get
        Set(ByVal value As Double)
            dblTotalNetWEER_CO2 = value
        End Set
    End Property

    ''' <summary>
    ''' ACOP and ACOP_CO2 likewise keep independent values.
    ''' </summary>
    Private Property ACOP() As Double
        Get
            Return dblACOP
        End Get
        Set(ByVal value As Double)
            dblACOP = value
        End Set
    End Property


    Private Property ACOP_CO2() As Double
        Get
            Return dblACOP_CO2
        End Get
        Set(ByVal value As Double)
            dblACOP_CO2 = value
        End Set
    End Property

    Private Property NetLTPower_CO2() As Double
        Get
            Return dblNetLTPower_CO2
        End Get
        Set(ByVal value As Double)
            dblNetLTPower_CO2 = value
        End Set
    End Property

    Private Property LTLoad() As Double
        Get
            Return dblLTLoad
        End Get
        Set(ByVal value As Double)
            dblLTLoad = value
        End Set
    End Property


    ''' <summary>
    ''' NetLTPower and NetLTPower_CO2 are backed by separate fields.
    ''' </summary>
    Private Property NetLTPower() As Double
        Get
            Return dblNetLTPower
        End Get
        Set(ByVal value As Double)
            dblNetLTPower = value
        End Set
    End Property

    Private Property FanPumpPower() As Double
        Get
            Return dblFanPumpPower
        End Get
        Set(ByVal value As Double)
            dblFanPumpPower = value
        End Set
    End Property

    Private Property AnnualLTPower() As Double
        Get
            Return dblAnnualPwrLT
        End Get
        Set(ByVal value As Double)
            dblAnnualPwrLT = value
        End Set
    End Property

    Private Property MTLoad() As Double
        Get
            Return dblMTLoad
        End Get
        Set(ByVal value As Double)
            dblMTLoad = value
        End Set
    End Property

    Private Property MechanicalSubcool() As Double
        Get
            Return dblMechanicalSubcool
        End Get
        Set(ByVal value As Double)
            dblMechanicalSubcool = value
        End Set
    End Property

    Private Property TotalEconLoad() As Double
        Get
            Return dblTotalEconLoad
        End Get
        Set(ByVal value As Double)
            dblTotalEconLoad = value
        End Set
    End Property


    Private Property TotalMTWeight() As Double
        Get
            Return dblTotalMTWeight
        End Get
        Set(ByVal value As Double)
            dblTotalMTWeight = value
        End Set
    End Property


    Private Property PercentageSubcool() As Double
        Get
            Return dblPercentageSubcool
        End Get
        Set(ByVal value As Double)
            dblPercentageSubcool = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by dblAdjustedPowerForVI, a single value, not the lstPowerAdj_VI list.
    ''' </summary>
    Private Property AdjustedPowerForVI() As Double
        Get
            Return dblAdjustedPowerForVI
        End Get
        Set(ByVal value As Double)
            dblAdjustedPowerForVI = value
        End Set
    End Property

    Private Property EvapTempMT() As Double
        Get
            Return dblEvapTempMT
        End Get
        Set(ByVal value As Double)
            dblEvapTempMT = value
        End Set
    End Property


    ''' <summary>
    ''' Backed by dblAmbTD_MT, not dblAmbTD, so changes made through this property do not affect the
    ''' class-level dblAmbTD field.
    ''' </summary>
    Private Property DeltaT_MT() As Double
        Get
            Return dblAmbTD_MT
        End Get
        Set(ByVal value As Double)
            dblAmbTD_MT = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps dblCondIn, a single Double that starts at 0 until set.
    ''' </summary>
    Private Property CondIn() As Double
        Get
            Return dblCondIn
        End Get
        Set(ByVal value As Double)
            dblCondIn = value
        End Set
    End Property


#End Region

End Class
