' Estimates annual compressor energy for the LT and MT stages of a booster system over 18
' condensing-temperature bins, using refrigerant properties from a clsRefProp8 object and
' per-model cubic coefficient rows passed in as "|"-separated strings. PerformTACCalculations_PSS
' parses one input string twice, and each parse calls CalcGraphParameters_BoosterPSS, which copies
' its arguments into fields and runs that stage's steps. The LT pass must come first: it loads the
' bin lists and leaves flows, power and return gas temperature in fields. ClearAllLists then
' resets part of that state, and the MT pass reads the rest. Separate helpers read SQL tables and
' log failures to the Windows event log.
Imports System.Data.OleDb
Imports System.Math
Imports System.Configuration
Imports System.Web.Configuration
Imports System.Data.SqlClient

Public Class clsPSSLogic

#Region "Variable Declaration"

    ''' <summary>
    ''' Jet OLE DB connection string for data\Data.mdb, built from
    ''' AppDomain.CurrentDomain.BaseDirectory when the instance is created, so the file is looked up
    ''' under whatever folder the application runs from.
    ''' </summary>
    Private strConnString As String = "Provider=Microsoft.Jet.Oledb.4.0;Data Source=" & AppDomain.CurrentDomain.BaseDirectory & "data\Data.mdb;"
    ''' <summary>
    ''' The ?. operator leaves this Nothing instead of throwing when no "CPIDConnStr" entry exists;
    ''' GetSQLDataTable_CPID then fails when it opens the connection and, through its Catch, returns
    ''' Nothing.
    ''' </summary>
    Private CPIDConnStr As String = ConfigurationManager.ConnectionStrings("CPIDConnStr")?.ConnectionString
    ''' <summary>
    ''' Read the same way as CPIDConnStr and used by GetSQLDataTable; the two GetDataTable overloads
    ''' look up the same "tacDataConnStr" name through the web configuration instead of this field.
    ''' </summary>
    Private strSQLConnString As String = ConfigurationManager.ConnectionStrings("tacDataConnStr")?.ConnectionString

    ''' <summary>
    ''' Midpoint condensing temperature of each bin, parsed with CInt from ArrBinHrs(0) at the start
    ''' of every LT pass. The steps index it 0 to 17, so at least 18 entries must be supplied;
    ''' ClearAllLists leaves it alone so the MT pass sees the LT pass's bins.
    ''' </summary>
    Private lstIntMidPtCondTemp As New List(Of Integer)
    Private lstDblDewPtCondTemp As New List(Of Double)
    ''' <summary>
    ''' Hours spent in each bin, parsed from ArrBinHrs(1) in step with lstIntMidPtCondTemp, so both
    ''' strings need the same number of "|" fields. Each bin's power is multiplied by its hours
    ''' before the annual totals are summed.
    ''' </summary>
    Private lstIntBinHours As New List(Of Integer)
    Private lstIntPerSubcool As New List(Of Double)
    Private lstIntEconLoad As New List(Of Double)
    Private lstPercentageSubcool As New List(Of Double)
    Private lstTotalWeightedMT As New List(Of Double)

    ' CO2 Variables for Mech subcooling
    Private lstDblDewPtCondTempMechSC As New List(Of Double)
    Private lstDblDisPressureMechSC As New List(Of Double)
    Private lstDblBubblePtTempMechSC As New List(Of Double)
    Private lstDblLiqTempMechSC As New List(Of Double)
    Private lstDesiredSCMechSC As New List(Of Double)
    Private lstSuctionPressure As New List(Of Double)
    Private lstDblDewPtEvapTemp As New List(Of Double)
    Private lstDesiredRG As New List(Of Double)
    Private lstDesiredSCForLT As New List(Of Double)
    Private lstAdjustedMassFlowLT As New List(Of Double)
    Private lstEvapCapacityLT As New List(Of Double)
    Private dblTcLT As New List(Of Double)

    ' booster VI variables
    Private lstPfactor_VI As New List(Of Double)
    Private lstPmdoti_VI As New List(Of Double)
    Private lstPmdoti0_VI As New List(Of Double)
    Private lstPmdotc_VI As New List(Of Double)
    Private lstInjMF0_VI As New List(Of Double)
    Private lsthVOI_VI As New List(Of Double)
    Private lstVOTempI_VI As New List(Of Double)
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
    Private lsthLiq_VI As New List(Of Double)
    Private lsth2s_VI As New List(Of Double)
    Private lstS1_VI As New List(Of Double)
    Private lstTcomp_VI As New List(Of Double)
    Private lstTcomp2_VI As New List(Of Double)
    Private lsth2sOther_VI As New List(Of Double)
    Private lsthNewRG_VI As New List(Of Double)
    Private lstPRG_VI As New List(Of Double)
    Private lstPsucEvapOut_VI As New List(Of Double)
    Private lstDblCompCap_VI As New List(Of Double)
    Private lstDblEvapPressure_VI As New List(Of Double)
    Private lstDblDesiredLiqTemp_VI As New List(Of Double)
    Private lstEER_VI As New List(Of Double)
    Private lstDblLiqTemp_VI As New List(Of Double)

    'Added on 14 April 2011
    Private lstTintstage_Booster As New List(Of Double)
    Private lstT4a_Booster As New List(Of Double)
    ''' <summary>
    ''' Liquid and evaporator-outlet enthalpies per bin from the LT step; together they give each
    ''' bin's required LT mass flow. Both are cleared at the start of each LT pass, and the LT step
    ''' adds the same value for all 18 bins because its inputs do not vary by bin.
    ''' Fill_BoosterCalMTPower appends 18 more to each.
    ''' </summary>
    Private lsth4a_Booster As New List(Of Double)
    Private lsthESH_Booster As New List(Of Double)
    Private lsthEshMT_Booster As New List(Of Double)
    Private lstLTPower_Booster As New List(Of Double)
    Private lstOptimumPressure As New List(Of Double)
    Private lstOptimumPressure_Mdot As New List(Of Double)
    Private lstCondDeltaT As New List(Of Double)
    ''' <summary>
    ''' Each holds one value, the gas cooler enthalpies h2a and h2 from Fill_BoosterCalMTh2a; later
    ''' steps read only index 0, which the clear at the start of the LT pass keeps pointing at the
    ''' current run.
    ''' </summary>
    Private lstMTh2a_Booster As New List(Of Double)
    Private lstMTh2_Booster As New List(Of Double)
    Private lstMTh3_Booster As New List(Of Double)
    ''' <summary>
    ''' Required LT mass flow per bin, rounded to one decimal by Fill_BoosterCalLTPower and read by
    ''' bin index in Fill_BoosterCalMTh2a_tmp, so the LT pass must have added 18 entries for the
    ''' current run.
    ''' </summary>
    Private lstMeLT_Booster As New List(Of Double)
    ''' <summary>
    ''' One entry per bin from CalculateTransMdot and CalculateTransPower, appended by
    ''' Fill_BoosterCalMTh2a_tmp.
    ''' </summary>
    Private lstTransMdot_Booster As New List(Of Double)
    Private lstTransPower_Booster As New List(Of Double)
    Private lstMTAnnualPower_Booster As New List(Of Double)
    ''' <summary>
    ''' Gas cooler temperature chosen per bin: the bin midpoint plus its delta from lstCondDeltaT,
    ''' raised to dblMinCond when lower. Cleared at the start of each LT pass and read back by bin
    ''' index in the same MT loop.
    ''' </summary>
    Private lstMTGasCooler_Booster As New List(Of Double)
    Private lstT2a_Booster As New List(Of Double)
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
    ''' <summary>
    ''' Shared scratch lists holding one MT coefficient row: ten power terms, ten mass-flow terms.
    ''' CalculateTransMdot, CalculateTransPower and both CalculateTransLoaded functions clear and
    ''' refill them row by row, so after any of those calls completes they hold the last row of
    ''' MT_BaseCompressorCoeffData, not row 0.
    ''' </summary>
    Private lstdblCompPow_BoosterMT As New List(Of Double)
    Private lstDblMassFlow_BoosterMT As New List(Of Double)
    ''' <summary>
    ''' Ten power and ten mass-flow terms from row 0 of the default MT data, added by
    ''' GetBaseAnnualPowerMT_PSS and used for the optimal gas cooler pressure in
    ''' Fill_BoosterCalMTh2a.
    ''' </summary>
    Private lstDblDefaultCompPow_BoosterMT As New List(Of Double)
    Private lstDblDefaultMassFlow_BoosterMT As New List(Of Double)
    ''' <summary>
    ''' Scratch lists for one LT coefficient row at a time; CalculateSubMdot, CalculateSubTotalMF
    ''' and CalculateSubPower clear them before loading each row.
    ''' </summary>
    Private lstDblCompCap_BoosterLT As New List(Of Double)
    Private lstdblCompPow_BoosterLT As New List(Of Double)
    Private lstDblMassFlow_BoosterLT As New List(Of Double)
    Private lstDblMF_BoosterLT As New List(Of Double)

    ' subcooling new variables
    Private tmpNewRG As Double
    Private tmpMTSuperheat As Double
    Private tmpTransLoaded As Double
    Private tmpLTLoaded As Double
    Private tmpSubCriticalSH As Double

    Private lstDblCompOnTime As New List(Of Double)
    Private lstDblTimeSpent As New List(Of Double)
    Private lstIntActPower As New List(Of Integer)
    Private lstIntBinEnergy As New List(Of Integer)
    Private strUnits As String

    'Added for Logic update from the conclusion of meeting on reading calculations CO2 Model on 11th Feb 2011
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
    ''' One string per LT compressor row, split on "|": field 0 is the compressor count read with
    ''' CInt, field 1 the label copied into LT_ModelDetails, fields 3 to 12 the capacity terms and
    ''' 14 to 23 the power terms of the cubic fits. Set at each LT pass and kept through the MT
    ''' pass.
    ''' </summary>
    Private LT_BaseCompressorCoeffData() As String
    ''' <summary>
    ''' MT rows use fields 0, 1 and 14 to 23 the same way, with mass-flow terms in fields 25 to 34.
    ''' Fill_BoosterCalMTh2a reads only row 0; the Calculate methods loop over every row and add
    ''' each row's result times its count.
    ''' </summary>
    Private MT_BaseCompressorCoeffData() As String
    Private MT_DefaultCompressorCoeffData() As String
    Private lstDblGraphData As New List(Of Double)
    Private dblRG As Double
    ''' <summary>
    ''' tmpAdjMdot and tmpSubPower are the summed LT compressor mass flow and power, RG_desired the
    ''' LT return gas temperature and tmpMeLT the required LT flow; Fill_BoosterCalLTPower sets all
    ''' four and Fill_BoosterCalMTh2a_tmp reads them.
    ''' </summary>
    Private tmpAdjMdot As Double
    Private tmpSubPower As Double
    Private RG_desired As Double
    Private tmpMeLT As Double
    Private SpecificVolume As Double

    Private strCountry As String
    Private strCity As String
    Private strState As String
    Private dblDesignLoad As Double
    Private strSystem As String
    Private strRef As String
    Private strAppTempType As String
    Private strProductType As String
    Private dblDispFactor As Double
    Private strAppCode As String
    ''' <summary>
    ''' Saturated LT evaporating temperature; both passes turn it into the LT suction pressure with
    ''' SaturationPressure, and the LT fits take it as Te.
    ''' </summary>
    Private dblTe As Double
    Private dblTeSec As Double
    ''' <summary>
    ''' MT evaporating temperature, copied from EvapTempMT at the top of every
    ''' CalcGraphParameters_BoosterPSS call; it also serves as the condensing temperature Tc in the
    ''' LT coefficient fits and in CalculateDLTEst.
    ''' </summary>
    Private dblTe_MT As Double
    Private dblRatedCondTemp As Double
    Private dblNonUsefulSH_LT As Double
    Private dblNonUsefulSH_MT As Double
    Private tmpPeakPwr_Booster As Double
    ''' <summary>
    ''' Condensing deltas that Fill_BoosterCalMTh2a chooses between per bin. In the MT pass they
    ''' come from input fields 25 and 26; in the LT pass both are 0 because GetBaseAnnualPowerLT_PSS
    ''' passes 0 for them.
    ''' </summary>
    Private dblSubCritical As Double
    Private dblTransCritical As Double
    ''' <summary>
    ''' In both passes dblFlashTankP comes from input field 29 and is scaled by 14.5 before the
    ''' property lookups; dblGasCooler is 0 after the LT pass and input field 28 in the MT pass.
    ''' </summary>
    Private dblGasCooler As Double
    Private dblFlashTankP As Double
    ''' <summary>
    ''' Public per-row outputs, one "|"-joined string per coefficient row: LT entries hold label,
    ''' evaporator capacity and mass flow; MT entries hold label, two power figures, scaled flow and
    ''' MtMdot. Each list is cleared when its calculation starts.
    ''' </summary>
    Public LT_ModelDetails As New List(Of String)
    Public MT_ModelDetails As New List(Of String)

    Private EvapCapacity_BoosterLT As Double
    'PSS variables
    Private dblMinCond As Double
    Private tmpMTGasCooler As Double

    Private tmpOptimumPressure As Double
    Private tmpCriticalPressure As Double
    Private dblMechSCLoadLT As Double

    Private dblAmbTD As Double
    Private dblSC As Double
    Private dblOptimumPressure As Double
    Private blnIsLiquidFlag As Boolean = False
    Private blnIsSuperheatFlag As Boolean = False
    ''' <summary>
    ''' One property object serves both passes and the fluid chosen by the latest InitializeRefProp
    ''' call stays in force, which is why CalcGraphParameters_BoosterPSS initialises it with the
    ''' stage's refrigerant before any lookup.
    ''' </summary>
    Private objclsrefprop As New clsRefProp8
    Private dblTotalNetWeight As Double
    ''' <summary>
    ''' Set by CalcGraphParameters_BoosterPSS: for "dx" or "cascadedx" systems it is the superheat
    ''' argument itself, otherwise dblTe plus that superheat.
    ''' </summary>
    Private Property DesiredRG() As Double
        Get
            Return dbldesiredRG
        End Get
        Set(ByVal value As Double)
            dbldesiredRG = value
        End Set
    End Property
    Private dbldesiredRG As Double
    ''' <summary>
    ''' Added to dblTe to give the rating return gas temperature that the LT step passes to
    ''' CalculateSubMdot and CalculateSubPower; input field 5 in the LT pass, field 16 in the MT
    ''' pass.
    ''' </summary>
    Private Property CompSuperHeat() As Double
        Get
            Return dblCompSuperHeat
        End Get
        Set(ByVal value As Double)
            dblCompSuperHeat = value
        End Set
    End Property
    Private dblCompSuperHeat As Double
    ''' <summary>
    ''' Evaporator superheat: the LT step adds it to dblTe for the evaporator outlet enthalpy, the
    ''' MT step adds it to dblTe_MT for the MT line temperature.
    ''' </summary>
    Private Property EvapSuperHeat() As Double
        Get
            Return dbleevapSuperHeat
        End Get
        Set(ByVal value As Double)
            dbleevapSuperHeat = value
        End Set
    End Property
    Private dbleevapSuperHeat As Double
    Private Property SuctionPressure() As Double
        Get
            Return dblsuctionPressure
        End Get
        Set(ByVal value As Double)
            dblsuctionPressure = value
        End Set
    End Property
    Private dblsuctionPressure As Double
    Private Property DesiredEnthalpyRG() As Double
        Get
            Return dblDesiredEnthalpyRG
        End Get
        Set(ByVal value As Double)
            dblDesiredEnthalpyRG = value
        End Set
    End Property
    Private dblDesiredEnthalpyRG As Double
    Private Property DesiredSpVolume() As Double
        Get
            Return dblDesiredSpVolume
        End Get
        Set(ByVal value As Double)
            dblDesiredSpVolume = value
        End Set
    End Property
    Private dblDesiredSpVolume As Double
    Private dblPcond As Double
    Private dblTliq As Double
    Private dblTliqNew As Double
    Private dblhNewSC As Double
    Private dblhSC As Double
    Private dblDeltaH As Double
    Private dbladjdeltah As Double
    Private Property EnthalpySH() As Double
        Get
            Return dblEnthalpySH
        End Get
        Set(ByVal value As Double)
            dblEnthalpySH = value
        End Set
    End Property
    Private dblEnthalpySH As Double
    Private Property EnthalpySH_LT() As Double
        Get
            Return dblEnthalpySH_LT
        End Get
        Set(ByVal value As Double)
            dblEnthalpySH_LT = value
        End Set
    End Property
    Private dblEnthalpySH_LT As Double
    Private dblEnthalpyRG As Double
    Private Property TotalNetWEER() As Double
        Get
            Return dblTotalNetWEER
        End Get
        Set(ByVal value As Double)
            dblTotalNetWEER = value
        End Set
    End Property
    Private dblTotalNetWEER As Double
    Private Property TotalNetWEER_CO2() As Double
        Get
            Return dblTotalNetWEER_CO2
        End Get
        Set(ByVal value As Double)
            dblTotalNetWEER_CO2 = value
        End Set
    End Property
    Private dblTotalNetWEER_CO2 As Double
    Private Property ACOP() As Double
        Get
            Return dblACOP
        End Get
        Set(ByVal value As Double)
            dblACOP = value
        End Set
    End Property
    Private dblACOP As Double
    Private Property ACOP_CO2() As Double
        Get
            Return dblACOP_CO2
        End Get
        Set(ByVal value As Double)
            dblACOP_CO2 = value
        End Set
    End Property
    Private dblACOP_CO2 As Double
    Private Property NetLTPower_CO2() As Double
        Get
            Return dblNetLTPower_CO2
        End Get
        Set(ByVal value As Double)
            dblNetLTPower_CO2 = value
        End Set
    End Property
    Private dblNetLTPower_CO2 As Double
    Private Property LTLoad() As Double
        Get
            Return dblLTLoad
        End Get
        Set(ByVal value As Double)
            dblLTLoad = value
        End Set
    End Property
    Private dblLTLoad As Double
    Private Property NetLTPower() As Double
        Get
            Return dblNetLTPower
        End Get
        Set(ByVal value As Double)
            dblNetLTPower = value
        End Set
    End Property
    Private dblNetLTPower As Double
    Private Property FanPumpPower() As Double
        Get
            Return dblFanPumpPower
        End Get
        Set(ByVal value As Double)
            dblFanPumpPower = value
        End Set
    End Property
    Private dblFanPumpPower As Double
    Private Property AnnualLTPower() As Double
        Get
            Return dblAnnualPwrLT
        End Get
        Set(ByVal value As Double)
            dblAnnualPwrLT = value
        End Set
    End Property
    Private dblAnnualPwrLT As Double
    Private Property MTLoad() As Double
        Get
            Return dblMTLoad
        End Get
        Set(ByVal value As Double)
            dblMTLoad = value
        End Set
    End Property
    Private dblMTLoad As Double
    Private Property MechanicalSubcool() As Double
        Get
            Return dblMechanicalSubcool
        End Get
        Set(ByVal value As Double)
            dblMechanicalSubcool = value
        End Set
    End Property
    Private dblMechanicalSubcool As Double
    Private Property TotalEconLoad() As Double
        Get
            Return dblTotalEconLoad
        End Get
        Set(ByVal value As Double)
            dblTotalEconLoad = value
        End Set
    End Property
    Private dblTotalEconLoad As Double
    Private Property TotalMTWeight() As Double
        Get
            Return dblTotalMTWeight
        End Get
        Set(ByVal value As Double)
            dblTotalMTWeight = value
        End Set
    End Property
    Private dblTotalMTWeight As Double
    Private Property PercentageSubcool() As Double
        Get
            Return dblPercentageSubcool
        End Get
        Set(ByVal value As Double)
            dblPercentageSubcool = value
        End Set
    End Property
    Private dblPercentageSubcool As Double
    Private Property AdjustedPowerForVI() As Double
        Get
            Return dblAdjustedPowerForVI
        End Get
        Set(ByVal value As Double)
            dblAdjustedPowerForVI = value
        End Set
    End Property
    Private dblAdjustedPowerForVI As Double

    ''' <summary>
    ''' Set from input field 13 by GetBaseAnnualPowerLT_PSS and not by the MT parser, so the MT
    ''' evaporating temperature both passes use comes from the LT parse.
    ''' </summary>
    Private Property EvapTempMT() As Double
        Get
            Return dblEvapTempMT
        End Get
        Set(ByVal value As Double)
            dblEvapTempMT = value
        End Set
    End Property
    Private dblEvapTempMT As Double
    Private Property DeltaT_MT() As Double
        Get
            Return dblAmbTD_MT
        End Get
        Set(ByVal value As Double)
            dblAmbTD_MT = value
        End Set
    End Property
    Private dblAmbTD_MT As Double
    Private Property CondIn() As Double
        Get
            Return dblCondIn
        End Get
        Set(ByVal value As Double)
            dblCondIn = value
        End Set
    End Property
    Private dblCondIn As Double

    'Added for CO2 Calculations
    Private lstEvapCapacityLT_CO2 As New List(Of Double)
    Private lstNetEER_CO2 As New List(Of Double)
    Private lstNetWEER_CO2 As New List(Of Double)
    ''' <summary>
    ''' Taken from the "Total Hours" column by FillAmbient_BoosterBinHours; a non-numeric value
    ''' makes the implicit conversion throw, which that method swallows.
    ''' </summary>
    Private TotalBinHours As Double = 0
    Private totalAEER As Double = 0

#End Region

#Region "Event Log Variables"
    ''' <summary>
    ''' Each Catch below replaces this with a new EventLog bound to eventLogName, registering
    ''' eventSource first when it does not exist yet.
    ''' </summary>
    Private appLog As New EventLog
    Private eventLogName As String = "clsTACLogic"
    Private eventSource As String = "LifeCyclePerformanceEnergyTool"
#End Region

    Public ModelDetails() As String

#Region "Functions"

    ''' <summary>
    ''' Calculating LT load
    ''' </summary>
    ''' <param name="dblLoad">double</param>
    ''' <returns>Double</returns>
    ''' <remarks></remarks>
    Private Function GetLTLoad(ByVal dblLoad As Double) As Double
        ' Scales a load by a fixed factor; for example 12000 gives 12000 × 0.0002930711 =
        ' 3.5168532.
        Return dblLoad * 0.0002930711
    End Function

    ''' <summary>
    ''' Get the models of a system
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetDataTable(ByRef systemName As String, ByVal appType As String, ByVal ref As String) As DataTable
        ' Stays Nothing when the web configuration has no connection strings or no
        ' "tacDataConnStr" entry; the Using line then throws and the Catch returns Nothing.
        Dim myConnectionSetting As ConnectionStringSettings
        Try
            Dim dtTAC As DataTable
            ' Opens the configuration of the "/LifeCyclePerfEnergyTool" web application on every
            ' call rather than reading ConfigurationManager.
            Dim myConfig As Configuration = WebConfigurationManager.OpenWebConfiguration("/LifeCyclePerfEnergyTool")
            If myConfig.ConnectionStrings.ConnectionStrings.Count > 0 Then
                myConnectionSetting = myConfig.ConnectionStrings.ConnectionStrings("tacDataConnStr")
            End If
            Using cn As New SqlConnection(myConnectionSetting.ConnectionString)
                ' Stored procedure with named parameters; systemName is passed ByRef but is not
                ' changed here.
                Dim cm As New SqlCommand("sprocSelectModelsSystem", cn)
                cm.CommandType = Data.CommandType.StoredProcedure
                cm.Parameters.AddWithValue("@systemName", systemName)
                cm.Parameters.AddWithValue("@appType", appType)
                cm.Parameters.AddWithValue("@ref", ref)
                dtTAC = New DataTable
                cn.Open()
                Using sdr As SqlDataReader = cm.ExecuteReader()
                    ' Load is skipped when there are no rows, so the caller gets an empty table
                    ' with no columns rather than Nothing.
                    If sdr.HasRows Then
                        dtTAC.Load(sdr)
                    End If
                    sdr.Close()
                End Using
                cn.Close()
            End Using
            Return dtTAC
        Catch objException As Exception
            ' Any failure, from configuration, connection or query, is written to the event log
            ' with id 111 and turned into a Nothing result, so callers must test for Nothing.
            appLog = New EventLog(eventLogName)
            appLog.Source = eventSource
            If Not EventLog.SourceExists(eventSource) Then
                EventLog.CreateEventSource(eventSource, eventLogName)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() & " An error occurred in the web app" & eventSource & "." & objException.Message, EventLogEntryType.Error, 111)
            Return Nothing
        End Try
    End Function

    Private Function GetSQLDataTable_CPID(ByRef strQuery As String) As DataTable

        ' Text query run against CPIDConnStr; the Finally block disposes the connection, command
        ' and adapter whether Fill succeeds or not.
        Dim cnSQLConn As New SqlClient.SqlConnection
        Dim cmSQLConnCommand As New SqlClient.SqlCommand
        Dim daadapDataAdapter As New SqlClient.SqlDataAdapter(cmSQLConnCommand)
        Dim dtaDataTable As New DataTable
        Try
            cnSQLConn.ConnectionString = CPIDConnStr
            cnSQLConn.Open()
            cmSQLConnCommand.CommandText = strQuery
            cmSQLConnCommand.CommandType = CommandType.Text
            cmSQLConnCommand.Connection = cnSQLConn
            daadapDataAdapter.SelectCommand = cmSQLConnCommand
            daadapDataAdapter.Fill(dtaDataTable)
            Return dtaDataTable
        Catch objException As Exception
            appLog = New EventLog(eventLogName)
            appLog.Source = eventSource
            If Not EventLog.SourceExists(eventSource) Then
                EventLog.CreateEventSource(eventSource, eventLogName)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() & " An error occurred in the web app" & eventSource & "." & objException.Message, EventLogEntryType.Error, 111)
            Return Nothing
        Finally
            cnSQLConn.Dispose()
            cmSQLConnCommand.Dispose()
            daadapDataAdapter.Dispose()
            dtaDataTable.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Get the weather data of a city
    ''' </summary>
    ''' <remarks></remarks>
    Private Function GetDataTable(ByRef country As String, ByVal city As String) As DataTable
        ' Same connection lookup and Nothing-on-failure behaviour as the model overload; this one
        ' calls the weather procedure with country and city.
        Dim myConnectionSetting As ConnectionStringSettings
        Try
            Dim dtTAC As DataTable
            Dim myConfig As Configuration = WebConfigurationManager.OpenWebConfiguration("/LifeCyclePerfEnergyTool")
            If myConfig.ConnectionStrings.ConnectionStrings.Count > 0 Then
                myConnectionSetting = myConfig.ConnectionStrings.ConnectionStrings("tacDataConnStr")
            End If
            Using cn As New SqlConnection(myConnectionSetting.ConnectionString)
                Dim cm As New SqlCommand("sprocSelectWeatherInfoForCityCntry", cn)
                cm.CommandType = Data.CommandType.StoredProcedure
                cm.Parameters.AddWithValue("@Country", country)
                cm.Parameters.AddWithValue("@City", city)
                dtTAC = New DataTable
                cn.Open()
                Using sdr As SqlDataReader = cm.ExecuteReader()
                    If sdr.HasRows Then
                        dtTAC.Load(sdr)
                    End If
                    sdr.Close()
                End Using
                cn.Close()
            End Using
            Return dtTAC
        Catch objException As Exception
            appLog = New EventLog(eventLogName)
            appLog.Source = eventSource
            If Not EventLog.SourceExists(eventSource) Then
                EventLog.CreateEventSource(eventSource, eventLogName)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() & " An error occurred in the web app" & eventSource & "." & objException.Message, EventLogEntryType.Error, 111)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Get data table by executing query from SQL Database
    ''' </summary>
    ''' <param name="strQuery">string</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Private Function GetSQLDataTable(ByRef strQuery As String) As DataTable

        ' strQuery runs exactly as passed, as CommandType.Text against strSQLConnString; the web
        ' configuration opened below plays no part in the connection.
        Dim cnSQLConn As New SqlClient.SqlConnection
        Dim OleConn As New System.Data.OleDb.OleDbConnection
        Dim cmSQLConnCommand As New SqlClient.SqlCommand
        Dim daadapDataAdapter As New SqlClient.SqlDataAdapter(cmSQLConnCommand)
        Dim dtaDataTable As New DataTable
        Try
            cnSQLConn.ConnectionString = strSQLConnString
            cnSQLConn.Open()
            Dim myConfig As Configuration = WebConfigurationManager.OpenWebConfiguration("/LifeCyclePerfEnergyTool")
            cmSQLConnCommand.CommandText = strQuery
            cmSQLConnCommand.CommandType = CommandType.Text
            cmSQLConnCommand.Connection = cnSQLConn
            daadapDataAdapter.SelectCommand = cmSQLConnCommand
            daadapDataAdapter.Fill(dtaDataTable)
            Return dtaDataTable
        Catch objException As Exception
            appLog = New EventLog(eventLogName)
            appLog.Source = eventSource
            If Not EventLog.SourceExists(eventSource) Then
                EventLog.CreateEventSource(eventSource, eventLogName)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() & " An error occurred in the web app" & eventSource & "." & objException.Message, EventLogEntryType.Error, 111)
            Return Nothing
        Finally
            cnSQLConn.Dispose()
            cmSQLConnCommand.Dispose()
            daadapDataAdapter.Dispose()
            dtaDataTable.Dispose()
        End Try
    End Function

#End Region

#Region "Start of TAC logic"


    ''' <summary>
    ''' Runs the LT pass and then the MT pass on this instance, and returns six "label:value" pairs
    ''' joined by "|". It returns Nothing if units is not "e" or "s" (in any casing), or if either
    ''' step fails and gives Nothing.
    ''' </summary>
    Public Function PerformTACCalculations_PSS(ByVal BaseInputs As String, ByVal LTCoefficientsData() As String, ByVal MTCoefficientsData() As String, ByVal MT_DefaultCoefficientsData() As String, ByVal BinHrs() As String, ByVal units As String) As String
        ' strMsgArr holds the two passes' power totals, but only whether each is Nothing is used;
        ' the reported string is built from fields the passes leave behind.
        Dim strMsgArr(2) As String
        Dim lstBaseOutputLT As New List(Of String)
        Dim strBaseOutput As String
        Try
            ' Units become "E" or "S" in strUnits, which every property lookup below receives. Any
            ' other value throws into the Catch, which returns Nothing.
            If units.ToLower() = "e" Then : strUnits = "E"
            ElseIf units.ToLower() = "s" Then : strUnits = "S"
            Else
                Throw New Exception("Unexpected unit value " & strUnits & ".")
            End If
            ' Order matters: the LT pass loads the bin lists, the LT coefficient rows and the LT
            ' flow and power that the MT pass reads.
            strMsgArr(0) = GetBaseAnnualPowerLT_PSS(BaseInputs, LTCoefficientsData, BinHrs)
            strMsgArr(1) = GetBaseAnnualPowerMT_PSS(BaseInputs, MTCoefficientsData, MT_DefaultCoefficientsData, BinHrs)
            ' Or evaluates both sides, but both are plain Nothing checks, so the outcome matches
            ' OrElse.
            If strMsgArr(0) Is Nothing Or strMsgArr(1) Is Nothing Then Return Nothing
            ' dblOptimumPressure is the single value Fill_BoosterCalMTh2a computes from the base
            ' gas cooler temperature, not a per-bin value.
            strBaseOutput = "Optimal Gas Cooler P:" & dblOptimumPressure & "|MT RG Calculated:" & tmpNewRG & "|MT SH @ Compressor:" & tmpMTSuperheat & "|Sub Crit SH @ Compressor:" & tmpSubCriticalSH & "|% Loaded MT:" & tmpTransLoaded & "|% Loaded LT:" & tmpLTLoaded
            Return strBaseOutput
        Catch ex As Exception
            ex.ToString()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Parses the shared input string for the LT pass. Blank numeric fields become 0, but the
    ''' string needs at least 34 fields, and field 13 must be numeric because it is converted
    ''' without the blank check; any failure returns Nothing.
    ''' </summary>
    Public Function GetBaseAnnualPowerLT_PSS(ByVal strBaseInputSysData As String, ByVal strBaseCompressorCoeffData() As String, ByVal strBinHrs() As String) As String
        Dim strSysParam() As String
        Dim strRg As String
        Dim strCondenser As String
        Dim strCountry As String
        Dim strTp As String
        Dim dblSucLineDp As Double
        Dim dblDischLineDp As Double
        Dim dblLLineDp As Double
        Dim dblAmbTD As Double
        Dim dblNonUsefulSH As Double
        Dim strEvapType As String
        Dim dblHTDs As Double
        Dim dblSC As Double
        Dim dblLTLoad As Double
        Dim dblCriticalPressure As Double
        Dim dblSuctionPressure As Double
        Dim dblEvapTemp As Double
        Dim dblFlashTankP As Double
        Dim dblGasCooler As Double
        Dim dblMinCondTemp As Double
        Dim strCalcData As String = ""
        Try
            strSysParam = strBaseInputSysData.Split("|")
            strRg = strSysParam(0)
            strEvapType = strSysParam(1)
            If strSysParam(2) = "" Then
                dblHTDs = 0
            Else
                dblHTDs = Convert.ToDouble(strSysParam(2))
            End If
            ' Field 3 is ignored for any casing of "booster" in field 0, so the ambient delta is 0
            ' for booster systems; CalcGraphParameters_BoosterPSS also zeroes dblAmbTD for them.
            If strSysParam(3) = "" Then
                dblAmbTD = 0
            Else
                If strSysParam(0).ToLower = "booster" Then
                    dblAmbTD = 0
                Else
                    dblAmbTD = Convert.ToDouble(strSysParam(3))
                End If

            End If
            If strSysParam(4) = "" Then
                dblSC = 0
            Else
                dblSC = Convert.ToDouble(strSysParam(4))
            End If
            If strSysParam(5) = "" Then
                dblCriticalPressure = 0
            Else
                dblCriticalPressure = Convert.ToDouble(strSysParam(5))
            End If
            If strSysParam(6) = "" Then
                dblSuctionPressure = 0
            Else
                dblSuctionPressure = Convert.ToDouble(strSysParam(6))
            End If
            If strSysParam(7) = "" Then
                dblEvapTemp = 0
            Else
                dblEvapTemp = Convert.ToDouble(strSysParam(7))
            End If

            ' Field 9 feeds two locals, dblFlashTankP and dblMinCondTemp.
            If strSysParam(9) = "" Then
                dblFlashTankP = 0
            Else
                dblFlashTankP = Convert.ToDouble(strSysParam(9))
            End If
            If strSysParam(8) = "" Then
                dblGasCooler = 0
            Else
                dblGasCooler = Convert.ToDouble(strSysParam(8))
            End If
            If strSysParam(9) = "" Then
                dblMinCondTemp = 0
            Else
                dblMinCondTemp = Convert.ToDouble(strSysParam(9))
            End If
            If strSysParam(10) = "" Then
                dblNonUsefulSH = 0
            Else
                dblNonUsefulSH = Convert.ToDouble(strSysParam(10))
            End If
            If strSysParam(33) = "" Then
                dblLTLoad = 0
            Else
                dblLTLoad = Convert.ToDouble(strSysParam(33))
            End If
            ' EvapTempMT is copied into dblTe_MT on both passes; a blank field 13 throws here and
            ' the pass returns Nothing.
            EvapTempMT = Convert.ToDouble(strSysParam(13))
            CondIn = Convert.ToDouble(strSysParam(13))
            DeltaT_MT = 0
            If strSysParam(21) = "" Then
                dblSucLineDp = 0
            Else
                dblSucLineDp = Convert.ToDouble(strSysParam(21))
            End If
            If strSysParam(24) = "" Then
                dblDischLineDp = 0
            Else
                dblDischLineDp = Convert.ToDouble(strSysParam(24))
            End If
            If strSysParam(29) = "" Then
                dblLLineDp = 0
            Else
                dblLLineDp = Convert.ToDouble(strSysParam(29))
            End If
            strCondenser = strSysParam(30)
            strCountry = strSysParam(31)
            strTp = strSysParam(32)
            ' Arguments bind by position, so several locals land in parameters of other names:
            ' field 30 becomes _strCountry, field 2 _Te, field 4 _MinCondTemp, field 6
            ' _Subcooling, field 5 _sprHeat, field 7 _usrevapSuperHeat, field 24 _NonUsefulSH and
            ' field 29 _FlashTankP, while _SubCritical, _TransCritical and _GasCooler get 0.
            strCalcData = CalcGraphParameters_BoosterPSS(strCondenser, strTp, strCountry, dblLTLoad, strRg, strEvapType, "LT", dblHTDs, dblSC, dblAmbTD, dblSuctionPressure, dblCriticalPressure, dblEvapTemp, dblFlashTankP, dblGasCooler, dblSucLineDp, dblMinCondTemp, dblNonUsefulSH, dblDischLineDp, 0, 0, 0, dblLLineDp, strBinHrs, strBaseCompressorCoeffData)
            ' A Nothing result, from a failed refrigerant initialisation or any exception inside,
            ' passes straight to PerformTACCalculations_PSS.
            Return strCalcData
        Catch ex As Exception
            ex.ToString()
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Parses the same input string for the MT pass: fields 12 to 29 and 34, plus field 2 for
    ''' booster systems, and the default MT coefficients. The string needs at least 35 fields.
    ''' </summary>
    Public Function GetBaseAnnualPowerMT_PSS(ByVal strBaseInputSysData As String, ByVal strBaseCompressorCoeffData() As String, ByVal strMT_DefaultCoefficientsData() As String, ByVal strBinHrs() As String) As String
        Dim strSysParam() As String
        Dim strCondenser As String
        Dim strCountry As String
        Dim strTp As String
        Dim dblSucLineDp As Double
        Dim dblDischLineDp As Double
        Dim dblLLineDp As Double
        Dim dblMTLoad As Double
        Dim dblCriticalPressure As Double
        Dim dblSuctionPressure As Double
        Dim dblFlashTankP As Double
        Dim dblGasCooler As Double
        Dim strCalcData As String
        Dim strAppType As String
        Dim strMTRef As String
        Dim dblHTDs_MT As Double
        Dim dblSH_MT As Double
        Dim dblNonUsefulSH_MT As Double
        Dim dblSC_MT As Double
        Dim dblDL_MT As Double
        Dim dblTeMT As Double
        Dim dblDeltaTMT As Double
        Dim dblMinCondMT As Double
        Dim dblPumpPwrMT As Double
        Try
            strSysParam = strBaseInputSysData.Split("|")
            strAppType = strSysParam(0)
            strMTRef = strSysParam(12)

            If strSysParam(13) = "" Then
                dblHTDs_MT = 0
            Else
                dblHTDs_MT = Convert.ToDouble(strSysParam(13))
            End If

            If strSysParam(14) = "" Then
                dblSH_MT = 0
            Else
                dblSH_MT = Convert.ToDouble(strSysParam(14))
            End If

            If strSysParam(15) = "" Then
                dblNonUsefulSH_MT = 0
            Else
                dblNonUsefulSH_MT = Convert.ToDouble(strSysParam(15))
            End If

            ' Fields 16 and 17 also accept "default", in any casing, as 0.
            If strSysParam(16) = "" Or strSysParam(16).ToLower() = "default" Then
                dblSC_MT = 0
            Else
                dblSC_MT = Convert.ToDouble(strSysParam(16))
            End If

            If strSysParam(17) = "" Or strSysParam(17).ToLower() = "default" Then
                dblDL_MT = 0
            Else
                dblDL_MT = Convert.ToDouble(strSysParam(17))
            End If
            If strSysParam(18) = "" Then
                dblCriticalPressure = 0
            Else
                dblCriticalPressure = Convert.ToDouble(strSysParam(18))
            End If
            If strSysParam(19) = "" Then
                dblSuctionPressure = 0
            Else
                dblSuctionPressure = Convert.ToDouble(strSysParam(19))
            End If
            If strSysParam(20) = "" Then
                dblTeMT = 0
            Else
                dblTeMT = Convert.ToDouble(strSysParam(20))
            End If

            If strSysParam(21) = "" Then
                dblDeltaTMT = 0
            Else
                dblDeltaTMT = Convert.ToDouble(strSysParam(21))
            End If
            If strSysParam(22) = "" Then
                dblMinCondMT = 0
            Else
                dblMinCondMT = Convert.ToDouble(strSysParam(22))
            End If

            If strSysParam(23) = "" Then
                dblPumpPwrMT = 0
            Else
                dblPumpPwrMT = Convert.ToDouble(strSysParam(23))
            End If

            If strSysParam(27) = "" Then
                dblFlashTankP = 0
            Else
                dblFlashTankP = Convert.ToDouble(strSysParam(27))
            End If

            If strSysParam(25) = "" Then
                dblSucLineDp = 0
            Else
                dblSucLineDp = Convert.ToDouble(strSysParam(25))
            End If

            If strSysParam(26) = "" Then
                dblDischLineDp = 0
            Else
                dblDischLineDp = Convert.ToDouble(strSysParam(26))
            End If

            If strSysParam(28) = "" Then
                dblGasCooler = 0
            Else
                dblGasCooler = Convert.ToDouble(strSysParam(28))
            End If


            If strSysParam(29) = "" Then
                dblLLineDp = 0
            Else
                dblLLineDp = Convert.ToDouble(strSysParam(29))
            End If

            ' ClearAllLists zeroed dblTe at the end of the LT pass, and
            ' CalcGraphParameters_BoosterPSS does not set it for MT. This line is the only place
            ' the MT pass gets it back. Like the LT pass, it accepts any casing of "booster".
            If strAppType.ToLower = "booster" Then
                If strSysParam(2) = "" Then
                    dblTe = 0
                Else
                    dblTe = Convert.ToDouble(strSysParam(2))
                End If

            End If


            If strSysParam(34) = "" Then
                dblMTLoad = 0
            Else
                dblMTLoad = Convert.ToDouble(strSysParam(34))
            End If

            strCondenser = strSysParam(30)
            strCountry = strSysParam(31)
            strTp = strSysParam(32)
            'default MT coefficients
            For index As Integer = 1 To 10
                lstDblDefaultCompPow_BoosterMT.Add(strMT_DefaultCoefficientsData(0).Split("|")(index))
            Next
            For index As Integer = 12 To 21
                lstDblDefaultMassFlow_BoosterMT.Add(strMT_DefaultCoefficientsData(0).Split("|")(index))
            Next
            ' Positional binding again: field 13 goes to _Te, 15 to _MinCondTemp, 14 to
            ' _dblDeltaT, 17 to _Subcooling, 16 to _sprHeat, 18 to _usrevapSuperHeat, 27 to
            ' _NonUsefulSH, 25 to _SubCritical, 26 to _TransCritical, 28 to _GasCooler and 29 to
            ' _FlashTankP.
            strCalcData = CalcGraphParameters_BoosterPSS(strCondenser, strTp, strCountry, dblMTLoad, strAppType, strMTRef, "MT", dblHTDs_MT, dblNonUsefulSH_MT, dblSH_MT, dblDL_MT, dblSC_MT, dblCriticalPressure, dblTeMT, dblSuctionPressure, dblDeltaTMT, dblMinCondMT, dblPumpPwrMT, dblFlashTankP, dblSucLineDp, dblDischLineDp, dblGasCooler, dblLLineDp, strBinHrs, strBaseCompressorCoeffData)
            Return strCalcData
        Catch ex As Exception
            ex.ToString()
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Copies its arguments into fields and runs one pass. "lt" loads the bin lists and the LT
    ''' coefficient rows, then runs the LT power step. "mt" stores the MT rows and runs the two MT
    ''' steps. Returns the pass's power rounded to 1 decimal; other results are left in fields.
    ''' </summary>
    Public Function CalcGraphParameters_BoosterPSS(ByVal _strCountry As String, ByVal _strCity As String, ByVal _strState As String, ByVal _dblDesignLoad As Double, ByVal _strSystem As String, ByVal _strRef As String, ByVal _strAppTemp As String, ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double, ByVal _Subcooling As Double, ByVal _sprHeat As Double, ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double, ByVal _egf As Double, ByVal _condFanPwr As Double, ByVal _pumpPwr As Double, ByVal _NonUsefulSH As Double, ByVal _SubCritical As Double, ByVal _TransCritical As Double, ByVal _GasCooler As Double, ByVal _FlashTankP As Double, ByVal ArrBinHrs() As String, ByVal ArrBaseCompressorCoeffData() As String) As String
        Dim strError As String
        Dim dblResult As Double
        Try
            strError = String.Empty

            strCountry = _strCountry
            strCity = _strCity
            dblDesignLoad = _dblDesignLoad
            strSystem = _strSystem
            strRef = _strRef
            strAppTempType = _strAppTemp
            dblMinCond = _MinCondTemp
            dblSubCritical = _SubCritical
            dblTransCritical = _TransCritical
            dblGasCooler = _GasCooler
            dblFlashTankP = _FlashTankP
            ' Refreshed from EvapTempMT on each pass, so the LT parser must already have set it
            ' before either step runs.
            dblTe_MT = EvapTempMT


            ' Booster systems force the ambient delta to 0 and set only the stage's own values: LT
            ' takes dblTe and the LT non-useful superheat, MT takes only the MT one and keeps
            ' dblTe as the MT parser set it. Other systems set dblTe and dblAmbTD on every pass.
            If strSystem.ToLower() = "booster" Then
                dblAmbTD = 0
                If strAppTempType.ToLower() = "lt" Then
                    dblTe = _Te
                    dblNonUsefulSH_LT = _NonUsefulSH
                ElseIf strAppTempType.ToLower() = "mt" Then
                    dblNonUsefulSH_MT = _NonUsefulSH
                End If
            Else
                dblTe = _Te
                dblAmbTD = _dblDeltaT
            End If

            dblSC = _Subcooling
            strState = _strState

            CompSuperHeat = _sprHeat
            If strSystem.ToLower() = "dx" Or strSystem.ToLower() = "cascadedx" Then
                DesiredRG = _sprHeat
            Else
                DesiredRG = dblTe + CompSuperHeat
            End If

            dblRG = 65
            EvapSuperHeat = _usrevapSuperHeat

            ' strError receives the initialisation outcome; anything other than "success" in any
            ' casing jumps past the calculation, leaving the return value Nothing.
            objclsrefprop.InitializeRefProp(_strRef, strError)
            If strError.ToLower() <> "success" Then
                GoTo exit_function
            End If
            ' ToLower makes "LT" and "lt" match alike; a stage name that is neither "lt" nor "mt"
            ' stores the rows as MT, runs no step and returns 0.
            If strAppTempType.ToLower() = "lt" Then
                lstIntMidPtCondTemp.Clear()
                lstIntBinHours.Clear()
                ' A run starts with its LT pass, so the per-bin lists an earlier run left for its
                ' MT pass are emptied here too.
                lsth4a_Booster.Clear()
                lsthESH_Booster.Clear()
                lstMeLT_Booster.Clear()
                lstMTh2_Booster.Clear()
                lstMTh2a_Booster.Clear()
                lstMTGasCooler_Booster.Clear()
                ' Both strings are split again on every iteration and paired by position; a second
                ' string with fewer fields throws, and the Catch leaves the result Nothing. CInt
                ' rounds half to even, so "72.5" becomes 72.
                For index As Integer = 0 To ArrBinHrs(0).Split("|").Length - 1
                    lstIntMidPtCondTemp.Add(CInt(ArrBinHrs(0).Split("|")(index)))
                    lstIntBinHours.Add(CInt(ArrBinHrs(1).Split("|")(index)))
                Next
                LT_BaseCompressorCoeffData = ArrBaseCompressorCoeffData
            Else
                MT_BaseCompressorCoeffData = ArrBaseCompressorCoeffData
            End If


            If strAppTempType.ToLower() = "lt" Then
                ' ClearAllLists must follow the LT step, once its results are in fields; it resets
                ' the copied inputs, including dblTe and strAppTempType, and empties the default
                ' and row MT lists so the MT pass refills them from index 0.
                dblResult = Fill_BoosterCalLTPower()
                ClearAllLists()
            ElseIf strAppTempType.ToLower() = "mt" Then
                ' Fill_BoosterCalMTh2a must run first: it builds lstCondDeltaT and the h2 and h2a
                ' values and loads the row-0 MT coefficients that the second step uses.
                Fill_BoosterCalMTh2a()
                dblResult = Fill_BoosterCalMTh2a_tmp()
            End If
            ' Rounded to one decimal, so 2.4567 becomes 2.5, then converted implicitly to the
            ' String result.
            CalcGraphParameters_BoosterPSS = Math.Round(dblResult, 1)

' Both a failed initialisation and any caught exception end without assigning the result, so the
' caller receives Nothing.
exit_function:
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function


    ''' <summary>
    ''' Reads one weather row for strCountry and strCity and appends a bin for each qualifying
    ''' column; both branches of the country test make the same call. It appends without clearing,
    ''' so a second call doubles the bins.
    ''' </summary>
    Private Sub FillAmbient_BoosterBinHours()
        Dim dtaCapacity As New DataTable
        Dim dtaCapCol As DataColumn
        Try
            If strCountry = "USA" Then
                dtaCapacity = GetDataTable(strCountry, strCity)
            Else
                dtaCapacity = GetDataTable(strCountry, strCity)
            End If

            If Not dtaCapacity Is Nothing Then
                If dtaCapacity.Rows.Count > 0 Then
                    For Each dtaCapCol In dtaCapacity.Columns
                        ' A column qualifies when its trimmed name ends in "Bin", does not start
                        ' with "-" and does not end in "120F Bin", and its first-row value is not
                        ' "0". Trim with the characters of "F Bin" strips F, space, B, i and n
                        ' from both ends, so "95F Bin" gives 95.
                        If dtaCapCol.ColumnName.Trim.EndsWith("Bin") And Not dtaCapCol.ColumnName.Trim.StartsWith("-") And Not dtaCapCol.ColumnName.Trim.EndsWith("120F Bin") And dtaCapacity.Rows(0).Item(dtaCapCol).ToString().Trim() <> "0" Then
                            lstIntMidPtCondTemp.Add(dtaCapCol.ColumnName.Trim.Trim("F Bin".ToCharArray()))
                            lstIntBinHours.Add(dtaCapacity.Rows(0).Item(dtaCapCol).ToString())
                        End If
                    Next
                End If
                ' Runs outside the row-count check, so an empty table throws here and the Catch
                ' ends the method.
                TotalBinHours = dtaCapacity.Rows(0).Item("Total Hours").ToString()
            End If

        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub


    ''' <summary>
    ''' Loads rated columns RT_C0 to RT_C9, RT_W0 to RT_W9 and RT_M0 to RT_M9 for two fixed LT
    ''' models, or RT_W and RT_M for two fixed MT models, chosen by strAppTempType. Each list gains
    ''' exactly ten entries per call, zeros when the query failed or found no row, and nothing
    ''' clears them first.
    ''' </summary>
    Private Sub FillCompCap_PowerBooster()
        Try
            If strAppTempType.ToLower = "lt" Then
                Dim dtaCompCap_PowerBoosterLT As New DataTable
                Dim dtaCompCap_PowerBoosterLT_ZO34 As New DataTable
                'Gets the compressor capacity, compressor power and mass flow values for the selected model.
                Dim strQuery As String = "Select * from Models where SystemName = 'Booster' and Appl IN ('XL','LD','LV') and Model = 'ZO104KCE-TFD'"
                dtaCompCap_PowerBoosterLT = GetSQLDataTable(strQuery)

                For index As Integer = 0 To 9
                    If Not dtaCompCap_PowerBoosterLT Is Nothing Then
                        If dtaCompCap_PowerBoosterLT.Rows.Count > 0 Then

                            ' Only the first matching row is used; values go in as strings and
                            ' convert implicitly to Double, so a DBNull column gives an empty
                            ' string that throws and ends the method through its Catch.
                            lstdblCompCap_BoosterZO104.Add(dtaCompCap_PowerBoosterLT.Rows(0)("RT_C" & index.ToString).ToString())
                            lstdblCompPow_BoosterZO104.Add(dtaCompCap_PowerBoosterLT.Rows(0)("RT_W" & index.ToString).ToString())
                            lstdblMassFlow_BoosterZO104.Add(dtaCompCap_PowerBoosterLT.Rows(0)("RT_M" & index.ToString).ToString())
                        Else
                            lstdblCompCap_BoosterZO104.Add(0)
                            lstdblCompPow_BoosterZO104.Add(0)
                            lstdblMassFlow_BoosterZO104.Add(0)
                        End If
                    Else
                        lstdblCompCap_BoosterZO104.Add(0)
                        lstdblCompPow_BoosterZO104.Add(0)
                        lstdblMassFlow_BoosterZO104.Add(0)
                    End If

                Next
                'Models with installation as 'XL','LD','LV','LT'
                strQuery = "Select * from Models where SystemName = 'Booster' and Appl IN ('XL','LD','LV','LT') and Model = 'ZO34K3E-TFD'"
                dtaCompCap_PowerBoosterLT_ZO34 = GetSQLDataTable(strQuery)

                For index As Integer = 0 To 9
                    If Not dtaCompCap_PowerBoosterLT_ZO34 Is Nothing Then
                        If dtaCompCap_PowerBoosterLT_ZO34.Rows.Count > 0 Then

                            lstDblCompCap_BoosterZO34.Add(dtaCompCap_PowerBoosterLT_ZO34.Rows(0)("RT_C" & index.ToString).ToString())
                            lstdblCompPow_BoosterZO34.Add(dtaCompCap_PowerBoosterLT_ZO34.Rows(0)("RT_W" & index.ToString).ToString())
                            lstDblMassFlow_BoosterZO34.Add(dtaCompCap_PowerBoosterLT_ZO34.Rows(0)("RT_M" & index.ToString).ToString())
                        Else
                            lstDblCompCap_BoosterZO34.Add(0)
                            lstdblCompPow_BoosterZO34.Add(0)
                            lstDblMassFlow_BoosterZO34.Add(0)
                        End If
                    Else
                        lstDblCompCap_BoosterZO34.Add(0)
                        lstdblCompPow_BoosterZO34.Add(0)
                        lstDblMassFlow_BoosterZO34.Add(0)
                    End If

                Next
                dtaCompCap_PowerBoosterLT.Dispose()
            ElseIf strAppTempType.ToLower = "mt" Then
                'Booster condensing model selection in MT.

                Dim dtaCompCap_PowerBoosterMT_4MTL_12X_AWM As New DataTable
                Dim dtaCompCap_PowerBoosterMT_4MTL_15X_AWM As New DataTable
                Dim strQuery As String = "Select * from Models where SystemName = 'Booster' and Appl IN ('MT','MD') and Model = '4MTL-12X-AWM'"
                dtaCompCap_PowerBoosterMT_4MTL_12X_AWM = GetSQLDataTable(strQuery)

                For index As Integer = 0 To 9
                    If Not dtaCompCap_PowerBoosterMT_4MTL_12X_AWM Is Nothing Then
                        If dtaCompCap_PowerBoosterMT_4MTL_12X_AWM.Rows.Count > 0 Then
                            lstdblCompPow_Booster12.Add(dtaCompCap_PowerBoosterMT_4MTL_12X_AWM.Rows(0)("RT_W" & index.ToString).ToString())
                            lstDblMassFlow_Booster12.Add(dtaCompCap_PowerBoosterMT_4MTL_12X_AWM.Rows(0)("RT_M" & index.ToString).ToString())
                        Else
                            lstdblCompPow_Booster12.Add(0)
                            lstDblMassFlow_Booster12.Add(0)
                        End If
                    Else
                        lstdblCompPow_Booster12.Add(0)
                        lstDblMassFlow_Booster12.Add(0)
                    End If

                Next
                dtaCompCap_PowerBoosterMT_4MTL_12X_AWM.Dispose()

                strQuery = "Select * from Models where SystemName = 'Booster' and  Appl IN ('MT','MD') and Model = '4MTL-15X-AWM'"
                dtaCompCap_PowerBoosterMT_4MTL_15X_AWM = GetSQLDataTable(strQuery)

                For index As Integer = 0 To 9
                    If Not dtaCompCap_PowerBoosterMT_4MTL_15X_AWM Is Nothing Then
                        If dtaCompCap_PowerBoosterMT_4MTL_15X_AWM.Rows.Count > 0 Then
                            lstdblCompPow_Booster15.Add(dtaCompCap_PowerBoosterMT_4MTL_15X_AWM.Rows(0)("RT_W" & index.ToString).ToString())
                            lstDblMassFlow_Booster15.Add(dtaCompCap_PowerBoosterMT_4MTL_15X_AWM.Rows(0)("RT_M" & index.ToString).ToString())
                        Else
                            lstdblCompPow_Booster15.Add(0)
                            lstDblMassFlow_Booster15.Add(0)
                        End If
                    Else
                        lstdblCompPow_Booster15.Add(0)
                        lstDblMassFlow_Booster15.Add(0)
                    End If

                Next
                dtaCompCap_PowerBoosterMT_4MTL_15X_AWM.Dispose()
            End If

        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' LT step. Works out the LT suction state from the flash tank pressure, then the LT
    ''' compressors' total mass flow and power at that state, and spreads that power over the 18
    ''' bins by required-to-available flow. Returns annual energy divided by 1,000,000 and rounded
    ''' to 3 decimals, and leaves tmpAdjMdot, tmpSubPower, RG_desired, tmpMeLT and the per-bin lists
    ''' for the MT step.
    ''' </summary>
    Public Function Fill_BoosterCalLTPower() As Double
        Dim dblCompCap As Double
        Dim dblCompPow As Double

        ' Flash tank value from input field 29, scaled by 14.5 before it is used as a pressure in
        ' the saturation lookups below.
        Dim VI As Double = dblFlashTankP * 14.5
        Dim VITemp As Double
        Dim hFlash As Double
        Dim hHP As Double
        Dim hLiquid As Double
        Dim hSuperHeat As Double
        Dim hSuction As Double

        Dim TboostLP As Double
        Dim PboostLP As Double
        Dim Tboost_suction As Double
        Dim NonUsefulSH As Double

        ' VITemp and TboostLP are the same saturation temperature rounded to 3 and 2 decimals;
        ' hFlash is the saturation enthalpy at VITemp and hLiquid the saturation enthalpy dblSC
        ' degrees below TboostLP.
        VITemp = Math.Round(objclsrefprop.SaturationTemperature(VI, 2, strUnits, "A"), 3)
        hFlash = Math.Round(objclsrefprop.SaturationEnthalpy(VITemp, 1, strUnits), 2)
        hHP = objclsrefprop.SaturationEnthalpy_Pressure(VI, 2, strUnits, "A")

        TboostLP = Math.Round(objclsrefprop.SaturationTemperature(VI, 2, strUnits, "A"), 2)
        PboostLP = Math.Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2)
        hLiquid = Math.Round(objclsrefprop.SaturationEnthalpy(TboostLP - dblSC, 1, strUnits), 1)
        ' Enthalpy at the LT evaporator outlet: dblTe plus EvapSuperHeat at the LT saturation
        ' pressure.
        hSuperHeat = Math.Round(objclsrefprop.SuperHeatEnthalpy(dblTe + EvapSuperHeat, PboostLP, strUnits, ""), 3)


        ' Energy balance: the suction enthalpy is the evaporator outlet enthalpy raised by hFlash
        ' − hLiquid; hSuperHeat 180, hFlash 120 and hLiquid 100 give 200.
        hSuction = hFlash - hLiquid + hSuperHeat
        ' Switches the property object to R744 before T_pe, whatever refrigerant the input named;
        ' the MT pass re-initialises with its own refrigerant.
        objclsrefprop.InitializeRefProp("R744", "")
        Tboost_suction = objclsrefprop.T_pe(PboostLP, hSuction)

        NonUsefulSH = dblNonUsefulSH_LT
        ' LT return gas temperature: the T_pe result at the LT pressure plus the LT non-useful
        ' superheat, rounded to 2 decimals.
        RG_desired = Math.Round(Tboost_suction + NonUsefulSH, 2)

        ' Both fits use dblTe_MT as the condensing temperature and dblTe + CompSuperHeat as the
        ' rating return gas; CalculateSubMdot also corrects the flow to RG_desired and returns the
        ' summed mass flow of all LT rows, CalculateSubPower their summed power.
        tmpAdjMdot = CalculateSubMdot(dblTe, dblTe_MT, dblTe + CompSuperHeat, RG_desired, (hSuperHeat - hFlash))
        tmpSubPower = CalculateSubPower(dblTe, dblTe_MT, dblTe + CompSuperHeat, RG_desired)
        tmpLTLoaded = Math.Round((tmpAdjMdot - tmpMeLT) / tmpMeLT * 100, 1)

        ' Required LT flow is the design load over the evaporator enthalpy rise. The loaded
        ' percentage is how far available flow exceeds it: tmpAdjMdot 120 and tmpMeLT 100 give
        ' 20.0.
        tmpMeLT = dblDesignLoad / (hSuperHeat - hLiquid)
        tmpLTLoaded = Math.Round((tmpAdjMdot - tmpMeLT) / tmpMeLT * 100, 1)
        ' Suction superheat, reported as "Sub Crit SH @ Compressor".
        tmpSubCriticalSH = RG_desired - dblTe
        ' Exactly 18 bins however many were parsed; fewer than 18 bin-hour entries throw, the
        ' exception leaves this method, and the LT pass returns Nothing.
        For y As Integer = 0 To 17
            lsth4a_Booster.Add(hLiquid)
            lsthESH_Booster.Add(hSuperHeat)
            ' Every bin gets the same enthalpies, so tmpMeLT is the same rounded value each time
            ' and the one left in the field equals every lstMeLT_Booster entry.
            tmpMeLT = Math.Round(dblDesignLoad / (lsthESH_Booster(y) - lsth4a_Booster(y)), 1)
            lstMeLT_Booster.Add(tmpMeLT)
            ' Compressor power scaled by required over available flow and rounded to a whole
            ' number: tmpMeLT 100, tmpAdjMdot 120 and tmpSubPower 6000 give 5000.
            dblCompCap = Math.Round(tmpMeLT / tmpAdjMdot * tmpSubPower)

            ' Bin energy is that power times the bin's hours; since the power is the same in every
            ' bin, the total equals power times the summed hours, e.g. 5000 × 8760 = 43,800,000.
            dblCompPow = dblCompCap * lstIntBinHours(y)
            ' Ends as the last bin's power divided by 1000.
            tmpPeakPwr_Booster = dblCompPow / lstIntBinHours(y) / 1000
            Fill_BoosterCalLTPower += dblCompPow

        Next
        ' Divided by 1000 twice and rounded to 3 decimals, so 43,800,000 returns 43.8.
        Fill_BoosterCalLTPower = Math.Round((Fill_BoosterCalLTPower / 1000) / 1000, 3)
    End Function

    ''' <summary>
    ''' MT total built from fixed figures: a pressure of 580 for the saturation temperature and a
    ''' capacity of 11962.41 per 1370 units of required flow, weighted by each bin's hours. It
    ''' appends 18 entries to lsth4a_Booster and lsthESH_Booster each time it runs.
    ''' </summary>
    Public Function Fill_BoosterCalMTPower() As Double
        Dim dblCompCap As Double
        Dim dblCompPow As Double
        Dim DesignMTLoad As Double

        Dim VIPressure As Double = 580
        Dim VITemp As Double = Math.Round(objclsrefprop.SaturationTemperature(VIPressure, 2, strUnits, "A"), 2)
        Dim Pboost_suction As Double
        Pboost_suction = Math.Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2)
        For y As Integer = 0 To 17
            lsth4a_Booster.Add(Math.Round(objclsrefprop.SaturationEnthalpy(VITemp - dblSC, 1, strUnits), 2))
            lsthESH_Booster.Add(Math.Round(objclsrefprop.SuperHeatEnthalpy(dblTe + CompSuperHeat, Pboost_suction, strUnits, ""), 3))
            DesignMTLoad = Math.Round(dblDesignLoad / (lsthESH_Booster(y) - lsth4a_Booster(y)), 1)

            ' Required MT flow scaled linearly: 685 is half of 1370, so it gives round(5981.205) =
            ' 5981.
            dblCompCap = Math.Round(DesignMTLoad / 1370 * 11962.41)
            dblCompPow = dblCompCap * lstIntBinHours(y)

            Fill_BoosterCalMTPower += dblCompPow


        Next
        ' Divided by 1000 twice and rounded to a whole number, unlike the 3-decimal LT and MT
        ' totals.
        Fill_BoosterCalMTPower = Math.Round(Fill_BoosterCalMTPower / 1000 / 1000)
    End Function

    ''' <summary>
    ''' First MT step. Chooses each bin's condensing delta, loads row 0 of the MT coefficients into
    ''' the shared lists, and computes the optimal gas cooler pressure from the default
    ''' coefficients, from which it derives the h2 and h2a enthalpies.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a() As Double
        lstOptimumPressure.Clear()
        lstCondDeltaT.Clear()
        ' Pressure threshold compared with the optimal pressure below to choose between a
        ' saturation and a superheat enthalpy.
        tmpCriticalPressure = 1069.987
        Dim h2 As Double
        Dim h2a As Double
        Dim deltaCondTemp As Double
        Dim tmpDeltaCondTemp As Double
        For index As Integer = 0 To 17
            ' A bin uses dblTransCritical only when midpoint + dblSubCritical and midpoint +
            ' dblTransCritical both exceed 87.76. With dblSubCritical 10 and dblTransCritical 5, a
            ' midpoint of 80 gives 90 and 85 and takes 10, while 85 gives 95 and 90 and takes 5.
            If lstIntMidPtCondTemp(index) + dblSubCritical > 87.76 Then
                If lstIntMidPtCondTemp(index) + dblTransCritical > 87.76 Then lstCondDeltaT.Add(dblTransCritical) Else lstCondDeltaT.Add(dblSubCritical)
            Else
                lstCondDeltaT.Add(dblSubCritical)
            End If
        Next index
        ' The temperature passed to CalculateOptimalP as RG is dblTe_MT plus 18; the MT step
        ' passes the same 18 + dblTe_MT to the transcritical fits.
        tmpDeltaCondTemp = 18
        deltaCondTemp = dblTe_MT + tmpDeltaCondTemp
        tmpMTGasCooler = dblGasCooler
        ' Adds row 0's power terms (fields 14 to 23) and flow terms (25 to 34) to the shared
        ' lists, which ClearAllLists emptied after the LT pass, so they hold exactly this row
        ' until a Calculate method refills them.
        For index As Integer = 14 To 23
            lstdblCompPow_BoosterMT.Add(MT_BaseCompressorCoeffData(0).Split("|")(index))
        Next
        For index As Integer = 25 To 34
            lstDblMassFlow_BoosterMT.Add(MT_BaseCompressorCoeffData(0).Split("|")(index))
        Next

        lstOptimumPressure.Clear()
        ' The default coefficients, not the model rows, drive this pressure, which becomes
        ' dblOptimumPressure for the report.
        tmpOptimumPressure = CalculateOptimalP(dblTe_MT, tmpMTGasCooler, deltaCondTemp, lstDblDefaultCompPow_BoosterMT, lstDblDefaultMassFlow_BoosterMT)
        dblOptimumPressure = tmpOptimumPressure
        lstOptimumPressure.Add(tmpOptimumPressure)
        ' Below tmpCriticalPressure the enthalpy is the saturation value at the gas cooler
        ' temperature; at or above it, the superheat value at that temperature and the optimal
        ' pressure.
        If lstOptimumPressure(0) < tmpCriticalPressure Then h2 = Math.Round(objclsrefprop.SaturationEnthalpy(tmpMTGasCooler, 1, strUnits), 2) Else h2 = Math.Round(objclsrefprop.SuperHeatEnthalpy(tmpMTGasCooler, lstOptimumPressure(0), strUnits, ""), 2)
        lstMTh2_Booster.Add(h2)

        lstOptimumPressure.Clear()
        ' h2a repeats the calculation with dblGasCooler as the gas cooler temperature.
        tmpOptimumPressure = CalculateOptimalP(dblTe_MT, dblGasCooler, deltaCondTemp, lstDblDefaultCompPow_BoosterMT, lstDblDefaultMassFlow_BoosterMT)
        lstOptimumPressure.Add(tmpOptimumPressure)
        If lstOptimumPressure(0) < tmpCriticalPressure Then h2a = Math.Round(objclsrefprop.SaturationEnthalpy(dblGasCooler, 1, strUnits), 2) Else h2a = Math.Round(objclsrefprop.SuperHeatEnthalpy(dblGasCooler, lstOptimumPressure(0), strUnits, ""), 2)
        lstMTh2a_Booster.Add(h2a)

    End Function

    ''' <summary>
    ''' Second MT step. It reads what the LT pass left: lstMeLT_Booster, tmpMeLT, tmpAdjMdot,
    ''' tmpSubPower and RG_desired. It also reads what Fill_BoosterCalMTh2a left:
    ''' lstMTh2_Booster(0), lstMTh2a_Booster(0) and lstCondDeltaT. Both must therefore run first.
    ''' This step sets tmpNewRG, tmpMTSuperheat and tmpTransLoaded, which PerformTACCalculations_PSS
    ''' reports.
    ''' It returns the MT annual power, MWh.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a_tmp() As Double
        Dim VIPressure As Double = dblFlashTankP * 14.5
        Dim VITemp As Double
        Dim hHP As Double
        Dim TshDischarge As Double
        Dim hlinemt As Double
        Dim Mmocflar As Double
        Dim Xmt As Double
        ' MT line temperature: dblTe_MT plus EvapSuperHeat, which in the MT pass comes from input
        ' field 18.
        TshDischarge = dblTe_MT + EvapSuperHeat

        ' Flash tank saturation state as in the LT step: hFlash from the saturation temperature,
        ' hHP from SaturationEnthalpy_Pressure at the scaled pressure, both rounded to 2 decimals.
        VITemp = Math.Round(objclsrefprop.SaturationTemperature(VIPressure, 2, strUnits, "A"), 3)
        Dim hFlash As Double = Math.Round(objclsrefprop.SaturationEnthalpy(VITemp, 1, strUnits), 2)
        hHP = Math.Round(objclsrefprop.SaturationEnthalpy_Pressure(VIPressure, 2, strUnits, "A"), 2)
        Dim Pboost_suction As Double
        ' Pboost_suction is the LT saturation pressure at dblTe and PMT the MT one at dblTe_MT;
        ' Pboost_suction_MT inside the loop repeats PMT's lookup.
        Pboost_suction = Math.Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2)


        Dim PMT As Double
        PMT = objclsrefprop.SaturationPressure(dblTe_MT, 2, strUnits, "A")
        lstOptimumPressure.Clear()
        For index As Integer = 0 To 17
            Dim Pboost_suction_MT As Double
            Pboost_suction_MT = objclsrefprop.SaturationPressure(dblTe_MT, 2, strUnits, "A")


            hlinemt = objclsrefprop.SuperHeatEnthalpy(TshDischarge, Pboost_suction_MT, strUnits, "")
            ' Mledr is the MT load's flow over the enthalpy rise from hFlash to hlinemt; Mmocflar
            ' scales the MT plus LT flows by (hFlash − hHP)/(h2a − hHP), and Mvivdislar is what
            ' remains of Mmocflar after the other two flows.
            Dim Mledr As Double = dblDesignLoad / (hlinemt - hFlash)
            Mmocflar = (Mledr + lstMeLT_Booster(index)) * (hFlash - hHP) / (lstMTh2a_Booster(0) - hHP)
            Dim Mvivdislar As Double = Mmocflar - lstMeLT_Booster(index) - Mledr
            Dim Pvivdislar As Double = hHP + Mmocflar / Mvivdislar * (lstMTh2_Booster(0) - lstMTh2a_Booster(0))
            ' luftin is the enthalpy rise from hFlash to superheat at RG_desired, and frigout
            ' multiplies it by the LT step's summed flow tmpAdjMdot to give the capacity handed to
            ' CalculateDLTEst.
            Dim hsh As Double = objclsrefprop.SuperHeatEnthalpy(RG_desired, Pboost_suction, strUnits, "")
            Dim luftin As Double = hsh - hFlash
            Dim frigout As Double = tmpAdjMdot * luftin
            ' Estimates the LT discharge temperature with SC 0 and KA 11, using tmpSubPower from
            ' the LT step as the power.
            Dim Tlinedis_Est As Double = CalculateDLTEst(dblTe, dblTe_MT, RG_desired, 0, frigout, tmpSubPower, 11)
            Dim hestimateddishargelmt As Double = objclsrefprop.SuperHeatEnthalpy(Tlinedis_Est, PMT, strUnits, "")
            ' Flow-weighted mixing: Mvivdislar + Mledr + tmpMeLT equals Mmocflar, so houtde is the
            ' mean of the three stream enthalpies. Flows 30, 50 and 20 at enthalpies 200, 210 and
            ' 250 give (6000 + 10500 + 5000)/100 = 215.
            Dim houtde As Double = (Mvivdislar * Pvivdislar + Mledr * hlinemt + tmpMeLT * hestimateddishargelmt) / Mmocflar
            Dim Pmtdischarge As Double = objclsrefprop.T_pe(Pboost_suction_MT, houtde)
            ' MT return gas temperature: T_pe of the mixed enthalpy at the MT suction pressure
            ' plus the MT non-useful superheat.
            tmpNewRG = Pmtdischarge + dblNonUsefulSH_MT
            tmpMTSuperheat = tmpNewRG - dblTe_MT
            ' Xmt is the MT load's share of Mmocflar, later passed to CalculateTransLoaded.
            Xmt = Mledr / Mmocflar

            ' Gas cooler temperature for the bin, never below dblMinCond: midpoint 60 plus delta
            ' 10 is 70, so a minimum of 75 gives 75.
            If (lstIntMidPtCondTemp(index) + lstCondDeltaT(index)) < dblMinCond Then
                tmpMTGasCooler = dblMinCond
            Else
                tmpMTGasCooler = lstIntMidPtCondTemp(index) + lstCondDeltaT(index)

            End If

            lstMTGasCooler_Booster.Add(tmpMTGasCooler)
            lstT2a_Booster.Add(tmpNewRG)

            ' At bin 0 the shared lists hold row 0 from Fill_BoosterCalMTh2a; from bin 1 on they
            ' hold the last row that CalculateTransPower loaded in the previous bin.
            tmpOptimumPressure = CalculateOptimalP(dblTe_MT, tmpMTGasCooler, TshDischarge, lstdblCompPow_BoosterMT, lstDblMassFlow_BoosterMT)
            lstOptimumPressure.Add(tmpOptimumPressure)

            ' Both fits use this bin's gas cooler temperature, 18 + dblTe_MT as the rating return
            ' gas and tmpNewRG as the actual one.
            Dim tmpTransMdot As Double = CalculateTransMdot(dblTe_MT, lstMTGasCooler_Booster(index), 18 + dblTe_MT, tmpNewRG)
            lstTransMdot_Booster.Add(tmpTransMdot)

            Dim tmpTransPower As Double = CalculateTransPower(dblTe_MT, lstMTGasCooler_Booster(index), 18 + dblTe_MT, tmpNewRG)
            lstTransPower_Booster.Add(tmpTransPower)
            ' Required flow over the transcritical flow, times its power, plus 6 percent, times the
            ' bin's hours.
            Dim tmpMT As Double = Mmocflar / tmpTransMdot * tmpTransPower
            ' Mmocflar 150, tmpTransMdot 300 and tmpTransPower 20000 give tmpMT 10000; adding 600
            ' and multiplying by 400 hours adds 4,240,000.
            Dim dblCompCapI As Double = Math.Round((tmpMT + Math.Round(tmpMT * 0.06, 2)) * lstIntBinHours(index))
            Fill_BoosterCalMTh2a_tmp += dblCompCapI
        Next

        ' Uses the values left by the last bin (Xmt, hlinemt, tmpNewRG) with the base
        ' dblGasCooler. The percentage compares the model flow with bin 17's Mmocflar: 180 against
        ' 150 gives 20.
        tmpTransLoaded = CalculateTransLoaded(dblTe_MT, dblGasCooler, 18 + dblTe_MT, tmpNewRG, Xmt, hlinemt - hFlash)
        tmpTransLoaded = (tmpTransLoaded - Mmocflar) / Mmocflar * 100
        ' Divided by 1000 twice and rounded to 3 decimals, the same scale as the LT total.
        Fill_BoosterCalMTh2a_tmp = Math.Round((Fill_BoosterCalMTh2a_tmp / 1000) / 1000, 3)


    End Function

    ''' <summary>
    ''' Sums, over every LT coefficient row, the mass flow its compressors move at return gas
    ''' TRGNew, and records each row's evaporator capacity in LT_ModelDetails. tmpEvapDiff is the
    ''' enthalpy rise that turns one compressor's flow into capacity. Any exception is swallowed and
    ''' the result stays 0.
    ''' </summary>
    Public Function CalculateSubMdot(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double, ByVal tmpEvapDiff As Double) As Double
        Try
            Dim strLTOutput As String = String.Empty
            Dim Pe As Double
            Dim Pc As Double
            Dim hRG As Double
            Dim SC As Double
            Dim hSCEnthalpy As Double
            Dim SHVolume As Double
            Dim RGNewVolume As Double
            Dim dblEvapCapacity As Double
            Dim dblEvapCapModel As Double
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            ' The condensing state goes through a saturation pressure and back to a temperature,
            ' rounded to 2 and 3 decimals, before the liquid enthalpy is read there with no
            ' subcooling.
            Pc = Math.Round(objclsrefprop.SaturationPressure(Tc, 2, strUnits, "A"), 2)

            hRG = objclsrefprop.SuperHeatEnthalpy(TRG, Pe, strUnits, "")
            SC = Math.Round(objclsrefprop.SaturationTemperature(Pc, 1, strUnits, "A"), 3)
            hSCEnthalpy = Math.Round(objclsrefprop.SaturationEnthalpy(SC - 0, 1, strUnits), 2)

            ' Specific volumes are read in "E" units whatever strUnits is; only their ratio enters
            ' the result.
            SHVolume = objclsrefprop.SuperHeatVolume(TRG, Pe, "E", "")
            RGNewVolume = objclsrefprop.SuperHeatVolume(TRGNew, Pe, "E", "")

            Dim dblMass As Double = 0
            'Details of the models selected in the UI
            LT_ModelDetails.Clear()

            For index As Integer = 0 To LT_BaseCompressorCoeffData.Length - 1
                Dim dblCompCap As Double = 0
                Dim dblMassFlow As Double = 0
                lstDblCompCap_BoosterLT.Clear()
                For compIndex As Integer = 3 To 12
                    lstDblCompCap_BoosterLT.Add(LT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                ' Cubic in Te and Tc with ten terms in the order c0, Te, Tc, Te², Te·Tc, Tc², Te³,
                ' Tc·Te², Te·Tc², Tc³. With only c0 = 1000 and c1 = 10 set, Te = −20 gives 800.
                dblCompCap = lstDblCompCap_BoosterLT(0) + lstDblCompCap_BoosterLT(1) * Te + lstDblCompCap_BoosterLT(2) * Tc + lstDblCompCap_BoosterLT(3) * Te ^ 2 + lstDblCompCap_BoosterLT(4) * Te * Tc + lstDblCompCap_BoosterLT(5) * Tc ^ 2 + lstDblCompCap_BoosterLT(6) * Te ^ 3 + lstDblCompCap_BoosterLT(7) * Tc * Te ^ 2 + lstDblCompCap_BoosterLT(8) * Te * Tc ^ 2 + lstDblCompCap_BoosterLT(9) * Tc ^ 3
                ' Capacity over the enthalpy rise gives one compressor's flow at the rating return
                ' gas; multiplying by SHVolume/RGNewVolume corrects it to TRGNew, so a doubled
                ' specific volume halves the flow.
                dblMassFlow = dblCompCap / (hRG - hSCEnthalpy)
                dblMassFlow = SHVolume / RGNewVolume * dblMassFlow
                dblEvapCapacity = dblMassFlow * tmpEvapDiff

                ' Flow is multiplied by the row's count; for a nonzero count dblEvapCapModel
                ' multiplies and divides by it, keeping the per-compressor capacity.
                dblMassFlow = dblMassFlow * CInt(LT_BaseCompressorCoeffData(index).Split("|")(0))
                dblEvapCapModel = dblEvapCapacity * CInt(LT_BaseCompressorCoeffData(index).Split("|")(0)) / CInt(LT_BaseCompressorCoeffData(index).Split("|")(0))

                strLTOutput = LT_BaseCompressorCoeffData(index).Split("|")(1) & "|" & dblEvapCapModel & "|" & dblMassFlow
                LT_ModelDetails.Add(strLTOutput)

                dblMass += dblMassFlow
            Next
            CalculateSubMdot = dblMass
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Same summed LT mass flow as CalculateSubMdot but rounded at each step: volumes and
    ''' per-compressor flow to 2 decimals, capacity and each row's total flow to whole numbers. It
    ''' records no model details and gives 0 on an exception.
    ''' </summary>
    Public Function CalculateSubTotalMF(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double) As Double
        Try
            Dim Pe As Double
            Dim Pc As Double
            Dim hRG As Double
            Dim SC As Double
            Dim hSCEnthalpy As Double
            Dim SHVolume As Double
            Dim RGNewVolume As Double
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            Pc = Math.Round(objclsrefprop.SaturationPressure(Tc, 2, strUnits, "A"), 2)

            hRG = objclsrefprop.SuperHeatEnthalpy(TRG, Pe, strUnits, "")
            SC = Math.Round(objclsrefprop.SaturationTemperature(Pc, 1, strUnits, "A"), 3)
            hSCEnthalpy = Math.Round(objclsrefprop.SaturationEnthalpy(SC - 0, 1, strUnits), 2)

            SHVolume = Math.Round(objclsrefprop.SuperHeatVolume(TRG, Pe, "E", ""), 2)
            RGNewVolume = Math.Round(objclsrefprop.SuperHeatVolume(TRGNew, Pe, "E", ""), 2)
            Dim dblMass As Double = 0
            For index As Integer = 0 To LT_BaseCompressorCoeffData.Length - 1
                lstDblCompCap_BoosterLT.Clear()
                Dim dblCompCap As Double = 0
                Dim dblMassFlow As Double = 0
                For compIndex As Integer = 3 To 12
                    lstDblCompCap_BoosterLT.Add(LT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                dblCompCap = Math.Round(lstDblCompCap_BoosterLT(0) + lstDblCompCap_BoosterLT(1) * Te + lstDblCompCap_BoosterLT(2) * Tc + lstDblCompCap_BoosterLT(3) * Te ^ 2 + lstDblCompCap_BoosterLT(4) * Te * Tc + lstDblCompCap_BoosterLT(5) * Tc ^ 2 + lstDblCompCap_BoosterLT(6) * Te ^ 3 + lstDblCompCap_BoosterLT(7) * Tc * Te ^ 2 + lstDblCompCap_BoosterLT(8) * Te * Tc ^ 2 + lstDblCompCap_BoosterLT(9) * Tc ^ 3)
                dblMassFlow = Math.Round(dblCompCap / (hRG - hSCEnthalpy), 2)
                dblMassFlow = Math.Round(SHVolume / RGNewVolume * dblMassFlow, 2)
                dblMassFlow = Math.Round(dblMassFlow * CInt(LT_BaseCompressorCoeffData(index).Split("|")(0)))
                dblMass += dblMassFlow
            Next
            CalculateSubTotalMF = dblMass
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Sums the mass-flow fit of every MT row at that row's optimal gas cooler pressure, corrected
    ''' for return gas NewRG and multiplied by the row's count, then scales the total by 7936.6414
    ''' and rounds to 2 decimals. It leaves the shared MT lists holding the last row, and an
    ''' exception gives 0.
    ''' </summary>
    Public Function CalculateTransMdot(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double) As Double
        Dim TeCel As Double
        Dim Pe As Double
        Dim Tc As Double
        Dim SHVolume As Double
        Dim RGNewVolume As Double
        Dim tmpOptimumPressure As Double
        Dim CompCap_ByModel As Double
        Dim TransMdot As Double

        Try
            ' Fahrenheit-to-Celsius conversion for the fit only; the property lookups and
            ' CalculateOptimalP still get Te as given. For example 20 gives −6.67.
            TeCel = (Te - 32) * 5 / 9
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            SHVolume = objclsrefprop.SuperHeatVolume(RG, Pe, strUnits, "")
            RGNewVolume = objclsrefprop.SuperHeatVolume(NewRG, Pe, strUnits, "")
            TransMdot = 0
            For index As Integer = 0 To MT_BaseCompressorCoeffData.Length - 1
                CompCap_ByModel = 0
                lstdblCompPow_BoosterMT.Clear()
                lstDblMassFlow_BoosterMT.Clear()
                For compIndex As Integer = 14 To 23
                    lstdblCompPow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                For compIndex As Integer = 25 To 34
                    lstDblMassFlow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                tmpOptimumPressure = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_BoosterMT, lstDblMassFlow_BoosterMT)
                ' The pressure is divided by 14.5 before it enters the fit as Tc.
                Tc = tmpOptimumPressure / 14.5

                CompCap_ByModel = lstDblMassFlow_BoosterMT(0) + lstDblMassFlow_BoosterMT(1) * TeCel + lstDblMassFlow_BoosterMT(2) * Tc + lstDblMassFlow_BoosterMT(3) * TeCel ^ 2 + lstDblMassFlow_BoosterMT(4) * TeCel * Tc + lstDblMassFlow_BoosterMT(5) * Tc ^ 2 + lstDblMassFlow_BoosterMT(6) * TeCel ^ 3 + lstDblMassFlow_BoosterMT(7) * Tc * TeCel ^ 2 + lstDblMassFlow_BoosterMT(8) * TeCel * Tc ^ 2 + lstDblMassFlow_BoosterMT(9) * Tc ^ 3

                CompCap_ByModel = CompCap_ByModel * SHVolume / RGNewVolume * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                TransMdot = TransMdot + CompCap_ByModel
            Next
            TransMdot = Math.Round(7936.6414 * TransMdot, 2)

            Return TransMdot
        Catch
        End Try
    End Function

    ''' <summary>
    ''' For each MT row, evaluates the mass-flow fit at the row's optimal pressure, with Te
    ''' converted from Fahrenheit and the pressure divided by 14.5, scales it by 7936.6414 and the
    ''' volume ratio, and derives power figures and MtMdot. Volumes and enthalpy use "E" units.
    ''' Appends one MT_ModelDetails entry per row and returns the summed flow times count.
    ''' </summary>
    Public Function CalculateTransLoaded_Original(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal MdotMTPercentage As Double, ByVal MT_enthalpy As Double) As Double
        Dim TeCel As Double
        Dim Pe As Double
        Dim Tc As Double
        Dim SHVolume As Double
        Dim RGNewVolume As Double
        Dim tmpOptimumPressure As Double
        Dim CompCap_ByModel As Double
        Dim CompPow_byModel As Double, CompPow_MT As Double
        Dim RGNewEnthalpy As Double
        Dim MtMdot As Double
        Dim MTLoaded As Double
        Dim strMtCompModelValues As String = String.Empty
        Dim index As Integer = 0
        Try

            TeCel = (Te - 32) * 5 / 9
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            SHVolume = objclsrefprop.SuperHeatVolume(RG, Pe, "E", "")
            RGNewVolume = objclsrefprop.SuperHeatVolume(NewRG, Pe, "E", "")
            RGNewEnthalpy = objclsrefprop.SuperHeatEnthalpy(NewRG, Pe, "E", "")
            MTLoaded = 0.0
            MtMdot = 0.0
            MT_ModelDetails.Clear()
            For index = 0 To MT_BaseCompressorCoeffData.Length - 1
                lstDblMassFlow_BoosterMT.Clear()
                lstdblCompPow_BoosterMT.Clear()
                For compIndex As Integer = 25 To 34
                    lstDblMassFlow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                tmpOptimumPressure = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_BoosterMT, lstDblMassFlow_BoosterMT)
                Tc = tmpOptimumPressure / 14.5
                CompCap_ByModel = 0
                CompCap_ByModel = lstDblMassFlow_BoosterMT(0) + lstDblMassFlow_BoosterMT(1) * TeCel + lstDblMassFlow_BoosterMT(2) * Tc + lstDblMassFlow_BoosterMT(3) * TeCel ^ 2 + lstDblMassFlow_BoosterMT(4) * TeCel * Tc + lstDblMassFlow_BoosterMT(5) * Tc ^ 2 + lstDblMassFlow_BoosterMT(6) * TeCel ^ 3 + lstDblMassFlow_BoosterMT(7) * Tc * TeCel ^ 2 + lstDblMassFlow_BoosterMT(8) * TeCel * Tc ^ 2 + lstDblMassFlow_BoosterMT(9) * Tc ^ 3
                CompCap_ByModel = CompCap_ByModel * 7936.6414

                CompCap_ByModel = CompCap_ByModel * SHVolume / RGNewVolume

                CompPow_MT = (CompCap_ByModel * (RGNewEnthalpy - lstMTh2_Booster(0))) * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                CompCap_ByModel = CompCap_ByModel * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                For compIndex As Integer = 14 To 23
                    lstdblCompPow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                CompPow_byModel = lstdblCompPow_BoosterMT(0) + lstdblCompPow_BoosterMT(1) * TeCel + lstdblCompPow_BoosterMT(2) * Tc + lstdblCompPow_BoosterMT(3) * TeCel ^ 2 + lstdblCompPow_BoosterMT(4) * TeCel * Tc + lstdblCompPow_BoosterMT(5) * Tc ^ 2 + lstdblCompPow_BoosterMT(6) * TeCel ^ 3 + lstdblCompPow_BoosterMT(7) * Tc * TeCel ^ 2 + lstdblCompPow_BoosterMT(8) * TeCel * Tc ^ 2 + lstdblCompPow_BoosterMT(9) * Tc ^ 3


                CompPow_byModel = CompPow_byModel * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                If CInt(MT_BaseCompressorCoeffData(index).Split("|")(0)) = 0 Then
                    MtMdot = 0
                Else
                    MtMdot = CompCap_ByModel * MdotMTPercentage / CInt(MT_BaseCompressorCoeffData(index).Split("|")(0)) * MT_enthalpy
                End If
                strMtCompModelValues = MT_BaseCompressorCoeffData(index).Split("|")(1) & "|" & CompPow_MT & "|" & CompPow_byModel & "|" & CompCap_ByModel & "|" & MtMdot
                MT_ModelDetails.Add(strMtCompModelValues)
                MTLoaded = MTLoaded + CompCap_ByModel
            Next
            Return MTLoaded
        Catch
        End Try
    End Function

    ''' <summary>
    ''' For each MT row, evaluates the mass-flow fit at the row's optimal gas cooler pressure, with
    ''' Te and that pressure used directly, and corrects it by the volume ratio at NewRG. Appends
    ''' "label|CompPow_MT|CompPow_byModel|flow|MtMdot" to MT_ModelDetails, cleared first, and
    ''' returns the summed flow times count; an exception gives 0.
    ''' </summary>
    Public Function CalculateTransLoaded(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal MdotMTPercentage As Double, ByVal MT_enthalpy As Double) As Double
        Dim TeCel As Double
        Dim Pe As Double
        Dim Tc As Double
        Dim SHVolume As Double
        Dim RGNewVolume As Double
        Dim tmpOptimumPressure As Double
        Dim CompCap_ByModel As Double
        Dim CompPow_byModel As Double, CompPow_MT As Double
        Dim RGNewEnthalpy As Double
        Dim MtMdot As Double
        Dim MTLoaded As Double
        Dim strMtCompModelValues As String = String.Empty
        Dim index As Integer = 0
        Try

            TeCel = (Te)
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            SHVolume = objclsrefprop.SuperHeatVolume(RG, Pe, strUnits, "")
            RGNewVolume = objclsrefprop.SuperHeatVolume(NewRG, Pe, strUnits, "")
            RGNewEnthalpy = objclsrefprop.SuperHeatEnthalpy(NewRG, Pe, strUnits, "")
            MTLoaded = 0.0
            MtMdot = 0.0

            MT_ModelDetails.Clear()
            For index = 0 To MT_BaseCompressorCoeffData.Length - 1
                lstDblMassFlow_BoosterMT.Clear()
                lstdblCompPow_BoosterMT.Clear()
                For compIndex As Integer = 25 To 34
                    lstDblMassFlow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next
                For compIndex As Integer = 14 To 23
                    lstdblCompPow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next


                tmpOptimumPressure = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_BoosterMT, lstDblMassFlow_BoosterMT)
                Tc = tmpOptimumPressure


                CompCap_ByModel = 0
                CompCap_ByModel = lstDblMassFlow_BoosterMT(0) + lstDblMassFlow_BoosterMT(1) * TeCel + lstDblMassFlow_BoosterMT(2) * Tc + lstDblMassFlow_BoosterMT(3) * TeCel ^ 2 + lstDblMassFlow_BoosterMT(4) * TeCel * Tc + lstDblMassFlow_BoosterMT(5) * Tc ^ 2 + lstDblMassFlow_BoosterMT(6) * TeCel ^ 3 + lstDblMassFlow_BoosterMT(7) * Tc * TeCel ^ 2 + lstDblMassFlow_BoosterMT(8) * TeCel * Tc ^ 2 + lstDblMassFlow_BoosterMT(9) * Tc ^ 3

                CompCap_ByModel = CompCap_ByModel


                CompCap_ByModel = CompCap_ByModel * SHVolume / RGNewVolume

                ' The corrected flow times the enthalpy drop to lstMTh2_Booster(0), times the row
                ' count, so Fill_BoosterCalMTh2a must have filled that list.
                CompPow_MT = (CompCap_ByModel * (RGNewEnthalpy - lstMTh2_Booster(0))) * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                CompCap_ByModel = CompCap_ByModel * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                CompPow_byModel = lstdblCompPow_BoosterMT(0) + lstdblCompPow_BoosterMT(1) * TeCel + lstdblCompPow_BoosterMT(2) * Tc + lstdblCompPow_BoosterMT(3) * TeCel ^ 2 + lstdblCompPow_BoosterMT(4) * TeCel * Tc + lstdblCompPow_BoosterMT(5) * Tc ^ 2 + lstdblCompPow_BoosterMT(6) * TeCel ^ 3 + lstdblCompPow_BoosterMT(7) * Tc * TeCel ^ 2 + lstdblCompPow_BoosterMT(8) * TeCel * Tc ^ 2 + lstdblCompPow_BoosterMT(9) * Tc ^ 3


                CompPow_byModel = CompPow_byModel * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                ' A zero count gives MtMdot 0 instead of a division by zero; otherwise the count
                ' cancels and MtMdot is one compressor's flow × MdotMTPercentage × MT_enthalpy,
                ' e.g. 10 × 0.4 × 150 = 600.
                If CInt(MT_BaseCompressorCoeffData(index).Split("|")(0)) = 0 Then
                    MtMdot = 0
                Else
                    MtMdot = CompCap_ByModel * MdotMTPercentage / CInt(MT_BaseCompressorCoeffData(index).Split("|")(0)) * MT_enthalpy
                End If

                strMtCompModelValues = MT_BaseCompressorCoeffData(index).Split("|")(1) & "|" & CompPow_MT & "|" & CompPow_byModel & "|" & CompCap_ByModel & "|" & MtMdot
                MT_ModelDetails.Add(strMtCompModelValues)
                MTLoaded = MTLoaded + CompCap_ByModel

            Next
            Return MTLoaded
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Sums the power fit of every MT row at that row's optimal gas cooler pressure divided by
    ''' 14.5, with Te converted from Fahrenheit, each times the row's count. It leaves the shared MT
    ''' lists holding the last row; an exception is swallowed and gives 0.
    ''' </summary>
    Public Function CalculateTransPower(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double) As Double
        Dim TeCel As Double
        Dim Tc As Double
        Dim tmpOptimumPressure As Double
        Dim CompPow_ByModel As Double
        Dim TransPower As Double
        Try
            TeCel = (Te - 32) * 5 / 9
            TransPower = 0

            For index As Integer = 0 To MT_BaseCompressorCoeffData.Length - 1
                lstdblCompPow_BoosterMT.Clear()
                lstDblMassFlow_BoosterMT.Clear()

                For compIndex As Integer = 14 To 23
                    lstdblCompPow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next

                For compIndex As Integer = 25 To 34
                    lstDblMassFlow_BoosterMT.Add(MT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next

                tmpOptimumPressure = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_BoosterMT, lstDblMassFlow_BoosterMT)
                Tc = tmpOptimumPressure / 14.5

                CompPow_ByModel = 0
                CompPow_ByModel = lstdblCompPow_BoosterMT(0) + lstdblCompPow_BoosterMT(1) * TeCel + lstdblCompPow_BoosterMT(2) * Tc + lstdblCompPow_BoosterMT(3) * TeCel ^ 2 + lstdblCompPow_BoosterMT(4) * TeCel * Tc + lstdblCompPow_BoosterMT(5) * Tc ^ 2 + lstdblCompPow_BoosterMT(6) * TeCel ^ 3 + lstdblCompPow_BoosterMT(7) * Tc * TeCel ^ 2 + lstdblCompPow_BoosterMT(8) * TeCel * Tc ^ 2 + lstdblCompPow_BoosterMT(9) * Tc ^ 3

                CompPow_ByModel = CompPow_ByModel * CInt(MT_BaseCompressorCoeffData(index).Split("|")(0))
                TransPower = TransPower + CompPow_ByModel
            Next
            CalculateTransPower = TransPower

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Estimates a discharge temperature: the flow needed for Capacity between the return gas and
    ''' liquid enthalpies, the discharge enthalpy from Power per unit flow, then a heat loss of KA ×
    ''' (T − 95) per unit flow taken back out before T_pe turns the enthalpy into a temperature at
    ''' Pc.
    ''' </summary>
    Public Function CalculateDLTEst(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double, ByVal Capacity As Double, ByVal Power As Double, ByVal KA As Double) As Double
        Dim Pe As Double
        Dim Pc As Double
        Dim RGEnthalpy As Double
        Dim SCTemp As Double, SCEnthalpy As Double
        Dim CompMf As Double, CompDEnthalpy As Double
        Dim CompDeltaTemp As Double
        Dim DLTEst As Double
        Dim T_CondAssumed As Double
        Try


            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            Pc = objclsrefprop.SaturationPressure(Tc, 2, strUnits, "A")
            RGEnthalpy = Math.Round(objclsrefprop.SuperHeatEnthalpy(RG, Pe, strUnits, ""), 2)

            ' Liquid temperature is the saturation temperature at Pc less SC; the MT step passes
            ' SC 0.
            SCTemp = objclsrefprop.SaturationTemperature(Pc, 1, strUnits, "A") - SC

            SCEnthalpy = Math.Round(objclsrefprop.SaturationEnthalpy(SCTemp, 1, strUnits), 2)



            CompMf = Capacity / (RGEnthalpy - SCEnthalpy)

            ' Power over flow times 0.2931 is added to the return gas enthalpy: Power 2931 and
            ' CompMf 100 add 100.
            CompDEnthalpy = Power / (CompMf * 0.2931) + RGEnthalpy


            T_CondAssumed = objclsrefprop.T_pe(Pc, CompDEnthalpy)

            Dim Tam As Double
            Tam = 95
            ' With KA 11, T_CondAssumed 195 and CompMf 100, 11 × (195 − 95)/100 = 11 is taken off
            ' the enthalpy.
            CompDeltaTemp = CompDEnthalpy - KA * (T_CondAssumed - Tam) / CompMf
            DLTEst = objclsrefprop.T_pe(Pc, CompDeltaTemp)
            CalculateDLTEst = DLTEst
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same search as CalculateOptimalP, except that the fits take Te converted from Fahrenheit,
    ''' each candidate pressure divided by 14.5 as Tc, and a mass-flow fit scaled by 7936.6414. Its
    ''' Catch swallows any error and returns the last assigned value or 0.
    ''' </summary>
    Public Function CalculateOptimalP_Original(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal lstdblCompPow As List(Of Double), ByVal lstDblMassFlow As List(Of Double)) As Double
        Dim MaxPcEvap As Double
        Dim SelCase As Integer = 0
        Dim SelectedP As Integer
        Dim PcEvap As Double
        Dim Pe As Double
        Dim Pc As Double
        Dim TcCel As Double
        Dim AssumedTc As Double
        Dim RGEnthalpy As Double
        Dim TeCel As Double
        Dim TaEstCel As Double
        Dim MdotEvap As Double
        Dim Mdot As Double
        Dim CompPow As Double
        Try

            MaxPcEvap = 0
            TeCel = (Te - 32) * 5 / 9
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            RGEnthalpy = objclsrefprop.SuperHeatEnthalpy(RG, Pe, strUnits, "")

            TaEstCel = 87.76076
            If Tgas < TaEstCel Then
                Pc = Math.Round(objclsrefprop.SaturationPressure(Tgas, 2, strUnits, "A"), 2)
                CalculateOptimalP_Original = Pc

            Else


                SelCase = 1
                For index As Integer = 1100 To 3000
                    AssumedTc = objclsrefprop.SuperHeatEnthalpy(Tgas, index, strUnits, "")
                    TcCel = index / 14.5


                    CompPow = lstdblCompPow(0) + lstdblCompPow(1) * TeCel + lstdblCompPow(2) * TcCel + lstdblCompPow(3) * TeCel ^ 2 + lstdblCompPow(4) * TeCel * TcCel + lstdblCompPow(5) * TcCel ^ 2 + lstdblCompPow(6) * TeCel ^ 3 + lstdblCompPow(7) * TcCel * TeCel ^ 2 + lstdblCompPow(8) * TeCel * TcCel ^ 2 + lstdblCompPow(9) * TcCel ^ 3

                    Mdot = lstDblMassFlow(0) + lstDblMassFlow(1) * TeCel + lstDblMassFlow(2) * TcCel + lstDblMassFlow(3) * TeCel ^ 2 + lstDblMassFlow(4) * TeCel * TcCel + lstDblMassFlow(5) * TcCel ^ 2 + lstDblMassFlow(6) * TeCel ^ 3 + lstDblMassFlow(7) * TcCel * TeCel ^ 2 + lstDblMassFlow(8) * TeCel * TcCel ^ 2 + lstDblMassFlow(9) * TcCel ^ 3

                    Mdot = Mdot * 7936.6414

                    MdotEvap = Mdot * (RGEnthalpy - AssumedTc)

                    PcEvap = MdotEvap / CompPow

                    If PcEvap < MaxPcEvap Then
                        index = index - SelCase
                        SelectedP = index
                        CalculateOptimalP_Original = SelectedP
                        Exit Function
                    ElseIf PcEvap > MaxPcEvap Then
                        MaxPcEvap = PcEvap
                        SelectedP = index
                    End If
                Next

                CalculateOptimalP_Original = SelectedP
            End If
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Returns the gas cooler pressure for one set of coefficients: ten power terms, then ten
    ''' mass-flow terms, in that argument order. Both lists need at least 10 entries. Any exception
    ''' is passed on to the caller.
    ''' </summary>
    Public Function CalculateOptimalP(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal lstdblCompPow As List(Of Double), ByVal lstDblMassFlow As List(Of Double)) As Double
        Dim MaxPcEvap As Double
        Dim SelCase As Integer = 0
        Dim SelectedP As Integer
        Dim PcEvap As Double
        Dim Pe As Double
        Dim Pc As Double
        Dim TcCel As Double
        Dim AssumedTc As Double
        Dim RGEnthalpy As Double
        Dim TeCel As Double
        Dim TaEstCel As Double
        Dim MdotEvap As Double
        Dim Mdot As Double
        Dim CompPow As Double
        Try

            MaxPcEvap = 0
            TeCel = (Te)
            Pe = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            RGEnthalpy = objclsrefprop.SuperHeatEnthalpy(RG, Pe, strUnits, "")

            TaEstCel = 87.76076
            ' Below 87.76076 the answer is the saturation pressure at Tgas, rounded to 2 decimals;
            ' otherwise an integer search runs from 1100 to 3000.
            If Tgas < TaEstCel Then
                Pc = Math.Round(objclsrefprop.SaturationPressure(Tgas, 2, strUnits, "A"), 2)
                CalculateOptimalP = Pc

            Else


                SelCase = 1
                ' Each candidate pressure is used for the superheat enthalpy at Tgas and,
                ' unscaled, as Tc in both fits; Te enters the fits unconverted.
                For index As Integer = 1100 To 3000
                    AssumedTc = objclsrefprop.SuperHeatEnthalpy(Tgas, index, strUnits, "")
                    TcCel = (index)


                    CompPow = lstdblCompPow(0) + lstdblCompPow(1) * TeCel + lstdblCompPow(2) * TcCel + lstdblCompPow(3) * TeCel ^ 2 + lstdblCompPow(4) * TeCel * TcCel + lstdblCompPow(5) * TcCel ^ 2 + lstdblCompPow(6) * TeCel ^ 3 + lstdblCompPow(7) * TcCel * TeCel ^ 2 + lstdblCompPow(8) * TeCel * TcCel ^ 2 + lstdblCompPow(9) * TcCel ^ 3

                    Mdot = lstDblMassFlow(0) + lstDblMassFlow(1) * TeCel + lstDblMassFlow(2) * TcCel + lstDblMassFlow(3) * TeCel ^ 2 + lstDblMassFlow(4) * TeCel * TcCel + lstDblMassFlow(5) * TcCel ^ 2 + lstDblMassFlow(6) * TeCel ^ 3 + lstDblMassFlow(7) * TcCel * TeCel ^ 2 + lstDblMassFlow(8) * TeCel * TcCel ^ 2 + lstDblMassFlow(9) * TcCel ^ 3

                    Mdot = Mdot

                    ' The ratio of flow times enthalpy rise to power is tracked while it rises,
                    ' and the first drop returns the previous candidate: ratios 2.0, 2.5, 2.4 at
                    ' 1100, 1101, 1102 give 1101. A negative ratio at 1100 returns 1099, an equal
                    ' ratio keeps the earlier candidate, a ratio that never falls returns the last
                    ' maximum, and one that stays 0 returns 0.
                    MdotEvap = Mdot * (RGEnthalpy - AssumedTc)

                    PcEvap = MdotEvap / CompPow

                    If PcEvap < MaxPcEvap Then
                        index = index - SelCase
                        SelectedP = index
                        CalculateOptimalP = SelectedP
                        Exit Function
                    ElseIf PcEvap > MaxPcEvap Then
                        MaxPcEvap = PcEvap
                        SelectedP = index
                    End If
                Next

                CalculateOptimalP = SelectedP
            End If
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sums, over every LT row, the power fit from fields 14 to 23 evaluated in Te and Tc, times
    ''' the row's count. An exception is swallowed and gives 0.
    ''' </summary>
    Public Function CalculateSubPower(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double) As Double
        Dim dblMass As Double
        Dim MdotByKa As Double
        Try


            dblMass = 0
            For index As Integer = 0 To LT_BaseCompressorCoeffData.Length - 1
                lstdblCompPow_BoosterLT.Clear()
                For compIndex As Integer = 14 To 23
                    lstdblCompPow_BoosterLT.Add(LT_BaseCompressorCoeffData(index).Split("|")(compIndex))
                Next

                MdotByKa = 0
                MdotByKa = lstdblCompPow_BoosterLT(0) + lstdblCompPow_BoosterLT(1) * Te + lstdblCompPow_BoosterLT(2) * Tc + lstdblCompPow_BoosterLT(3) * Te ^ 2 + lstdblCompPow_BoosterLT(4) * Te * Tc + lstdblCompPow_BoosterLT(5) * Tc ^ 2 + lstdblCompPow_BoosterLT(6) * Te ^ 3 + lstdblCompPow_BoosterLT(7) * Tc * Te ^ 2 + lstdblCompPow_BoosterLT(8) * Te * Tc ^ 2 + lstdblCompPow_BoosterLT(9) * Tc ^ 3
                MdotByKa = MdotByKa * CInt(LT_BaseCompressorCoeffData(index).Split("|")(0))

                dblMass += MdotByKa
            Next
            CalculateSubPower = dblMass
        Catch
        End Try
    End Function


    ''' <summary>
    ''' Resets the inputs copied by CalcGraphParameters_BoosterPSS and empties working lists between
    ''' passes. It leaves the bin lists, the LT per-bin lists, the coefficient rows and the tmp
    ''' result fields alone, because the MT pass and the report still need them.
    ''' </summary>
    Public Sub ClearAllLists()
        Try
            ' These three lists are cleared only when the current stage is MT; at the end of the
            ' LT pass strAppTempType is still "LT", so they are kept.
            If strAppTempType.ToLower = "mt" Then
                lstDesiredSCForLT.Clear()
                lstAdjustedMassFlowLT.Clear()
                lstEvapCapacityLT.Clear()
            End If
            strCountry = ""
            strCity = ""
            dblDesignLoad = 0
            strSystem = ""
            strRef = ""
            strAppTempType = ""
            dblTe = 0
            dblMinCond = 0
            dblAmbTD = 0
            dblSC = 0
            strState = ""

            dblTc.Clear()
            dblTcLT.Clear()
            lstDblLiqTemp.Clear()


            lstDblCompCap.Clear()
            lstdblCompPow.Clear()


            lstDblCompOnTime.Clear()
            lstDblTimeSpent.Clear()
            lstIntActPower.Clear()
            lstIntBinEnergy.Clear()

            lstDblDewPtCondTemp.Clear()
            lstDblDesiredLiqTemp.Clear()

            lstDblRatedEER.Clear()
            lstDblDisPressure.Clear()
            lstDblBubblePtTemp.Clear()
            lstDblSubCoolingEnthalpy.Clear()
            lstDblDeltaH.Clear()
            lstDblMassFlow.Clear()
            lstDesiredSC.Clear()
            lstAdjustedDeltaH.Clear()
            lstAdjustedMassFlow.Clear()
            lstEvapCapacity.Clear()
            lstNetEER.Clear()

            'CO2 at mech subcooling level
            lstSuctionPressure.Clear()
            lstDblDewPtEvapTemp.Clear()
            lstDesiredRG.Clear()
            lstDblDewPtCondTempMechSC.Clear()
            lstDblDisPressureMechSC.Clear()
            lstDblBubblePtTempMechSC.Clear()
            lstDblLiqTempMechSC.Clear()

            lstDesiredSCMechSC.Clear()


            lstPfactor_VI.Clear()
            lstPmdoti_VI.Clear()
            lstPmdoti0_VI.Clear()
            lstPmdotc_VI.Clear()
            lstInjMF0_VI.Clear()
            lsthVOI_VI.Clear()
            lstVOTempI_VI.Clear()
            lstInjPO_VI.Clear()
            lsthLsiqInI_VI.Clear()
            lstLiqTempIn0I_VI.Clear()
            lstTBP_VI.Clear()
            lstPoutlet_VI.Clear()
            lstSIT0_VI.Clear()
            lstPcondDiff_VI.Clear()
            lstPRatio_VI.Clear()
            lstPower1_VI.Clear()
            lstPowerAdj_VI.Clear()
            lstInjMF_VI.Clear()
            lsthVO_VI.Clear()
            lstEconP_VI.Clear()
            lstEconT_VI.Clear()
            lstVOTemp_VI.Clear()
            lsthLiq_VI.Clear()
            lsth2s_VI.Clear()
            lstS1_VI.Clear()
            lstTcomp_VI.Clear()
            lstTcomp2_VI.Clear()
            lsth2sOther_VI.Clear()
            lsthNewRG_VI.Clear()
            lstPRG_VI.Clear()
            lstPsucEvapOut_VI.Clear()
            lstDblEvapPressure_VI.Clear()
            lstDblDesiredLiqTemp_VI.Clear()
            lstEER_VI.Clear()
            lstDblLiqTemp_VI.Clear()
            lstDblCompCap_VI.Clear()
            lstInjPO_VI.Clear()

            'CO2 at low temperature level
            lstEvapCapacityLT_CO2.Clear()
            lstNetEER_CO2.Clear()
            ' Emptying the row and default MT coefficient lists here lets GetBaseAnnualPowerMT_PSS
            ' and Fill_BoosterCalMTh2a refill them from index 0, which is the only range
            ' CalculateOptimalP reads.
            lstdblCompPow_BoosterMT.Clear()
            lstDblMassFlow_BoosterMT.Clear()
            lstDblDefaultCompPow_BoosterMT.Clear()
            lstDblDefaultMassFlow_BoosterMT.Clear()

        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub


#End Region

End Class
