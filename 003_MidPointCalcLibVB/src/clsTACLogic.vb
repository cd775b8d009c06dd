' Computes per-bin quantities for a refrigeration energy model and keeps every intermediate result
' in parallel List fields indexed by bin, so each step reads lists that earlier steps filled.
' Thermodynamic properties come from a shared clsRefProp8 instance, using the unit string held in
' strUnits. GetLTLoadforMT picks a load value by system type. CalculateNetEER_VI drives the _VI
' chain: it computes injection pressures and temperatures first, then their enthalpies, the
' EconLoad values, the injection mass flow and the outlet enthalpy, and then the remaining _VI
' steps. The Calculate methods deliver results by appending to these lists, so the order of calls
' matters and the lists must start aligned.
Imports System.Math
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class clsTACLogic

    ''' <summary>
    ''' Jet OLE DB connection string for data\Data.mdb under the application's base directory, so
    ''' the database file must sit beside the deployed binaries.
    ''' </summary>
    Dim strConnString As String = "Provider=Microsoft.Jet.Oledb.4.0;Data Source=" & System.AppDomain.CurrentDomain.BaseDirectory & "data\Data.mdb;"
    ''' <summary>
    ''' The null-conditional ?. gives Nothing instead of throwing when the named entry is missing
    ''' from the configuration file; the same holds for tacDataConnStr below.
    ''' </summary>
    Dim CPIDConnStr As String = System.Configuration.ConfigurationManager.ConnectionStrings("CPIDConnStr")?.ConnectionString
    Dim strSQLConnString As String = System.Configuration.ConfigurationManager.ConnectionStrings("tacDataConnStr")?.ConnectionString

    ''' <summary>
    ''' From here on, the lst fields are parallel per-bin lists: index i in one refers to the same
    ''' bin as index i in the others, and the _VI steps below read and append to them by that index.
    ''' </summary>
    Dim lstIntMidPtCondTemp As New List(Of Integer)
    Dim lstDblDewPtCondTemp As New List(Of Double)
    Dim lstIntBinHours As New List(Of Integer)
    Dim lstIntPerSubcool As New List(Of Double)
    Dim lstIntEconLoad As New List(Of Double)
    Dim lstPercentageSubcool As New List(Of Double)
    Dim lstTotalWeightedMT As New List(Of Double)
    Dim lstDblDewPtCondTempMechSC As New List(Of Double)
    Dim lstDblDisPressureMechSC As New List(Of Double)
    Dim lstDblBubblePtTempMechSC As New List(Of Double)
    Dim lstDblLiqTempMechSC As New List(Of Double)
    Dim lstDesiredSCMechSC As New List(Of Double)
    Dim lstSuctionPressure As New List(Of Double)

    Dim lstDblDewPtEvapTemp As New List(Of Double)
    Dim lstDesiredRG As New List(Of Double)
    Dim lstDesiredSCForLT As New List(Of Double)
    Dim lstAdjustedMassFlowLT As New List(Of Double)
    Dim lstEvapCapacityLT As New List(Of Double)
    Dim dblTcLT As New List(Of Double)

    ''' <summary>
    ''' Results of the _VI chain. Each list is filled by one Calculate method and read by later
    ''' ones, so reading a list before its producer runs gives an out-of-range index.
    ''' </summary>
    Dim lstPfactor_VI As New List(Of Double)
    Dim lstPmdoti_VI As New List(Of Double)
    Dim lstPmdoti0_VI As New List(Of Double)
    Dim lstPmdotc_VI As New List(Of Double)
    Dim lstInjMF0_VI As New List(Of Double)
    Dim lsthVOI_VI As New List(Of Double)
    Dim lstVOTempI_VI As New List(Of Double)
    Dim lstInjPO_VI As New List(Of Double)
    Dim lsthLsiqInI_VI As New List(Of Double)
    Dim lstLiqTempIn0I_VI As New List(Of Double)
    Dim lstTBP_VI As New List(Of Double)
    Dim lstPoutlet_VI As New List(Of Double)
    Dim lstSIT0_VI As New List(Of Double)
    Dim lstPcondDiff_VI As New List(Of Double)
    Dim lstPRatio_VI As New List(Of Double)
    Dim lstPower1_VI As New List(Of Double)
    Dim lstPowerAdj_VI As New List(Of Double)
    Dim lstInjMF_VI As New List(Of Double)
    Dim lsthVO_VI As New List(Of Double)
    Dim lstEconLoadI_VI As New List(Of Double)
    Dim lstEcondLoad_VI As New List(Of Double)
    Dim lstEconP_VI As New List(Of Double)
    Dim lstEconT_VI As New List(Of Double)
    Dim lstVOTemp_VI As New List(Of Double)
    Dim lsthLiq_VI As New List(Of Double)
    Dim lsth2s_VI As New List(Of Double)
    Dim lstS1_VI As New List(Of Double)
    Dim lstTcomp_VI As New List(Of Double)
    Dim lstTcomp2_VI As New List(Of Double)
    Dim lsth2sOther_VI As New List(Of Double)
    Dim lsthNewRG_VI As New List(Of Double)
    Dim lstPRG_VI As New List(Of Double)
    Dim lstPsucEvapOut_VI As New List(Of Double)
    Dim lstDblCompCap_VI As New List(Of Double)
    Dim lstDblEvapPressure_VI As New List(Of Double)
    Dim lstDblDesiredLiqTemp_VI As New List(Of Double)
    Dim lstEER_VI As New List(Of Double)
    Dim lstDblLiqTemp_VI As New List(Of Double)

    Dim lstTintstage_Booster As New List(Of Double)
    Dim lstT4a_Booster As New List(Of Double)
    Dim lsth4a_Booster As New List(Of Double)
    Dim lsthESH_Booster As New List(Of Double)
    Dim lsthEshMT_Booster As New List(Of Double)
    Dim lstLTPower_Booster As New List(Of Double)
    Dim lstOptimumPressure As New List(Of Double)
    Dim lstOptimumPressure_Mdot As New List(Of Double)
    Dim lstCondDeltaT As New List(Of Double)
    Dim lstMTh2a_Booster As New List(Of Double)
    Dim lstMTh2_Booster As New List(Of Double)
    Dim lstMTh3_Booster As New List(Of Double)
    Dim lstMeLT_Booster As New List(Of Double)
    Dim lstTransMdot_Booster As New List(Of Double)
    Dim lstTransPower_Booster As New List(Of Double)
    Dim lstMTAnnualPower_Booster As New List(Of Double)
    Dim lstMTGasCooler_Booster As New List(Of Double)
    Dim lstT2a_Booster As New List(Of Double)

    Dim dblTc As New List(Of Double)
    Dim lstDblLiqTemp As New List(Of Double)
    Dim lstDblDesiredLiqTemp As New List(Of Double)
    Dim lstDblCompCap As New List(Of Double)
    Dim lstdblCompPow As New List(Of Double)
    Dim lstdblCompPow_Booster12 As New List(Of Double)
    Dim lstDblMassFlow_Booster12 As New List(Of Double)
    Dim lstdblCompPow_Booster15 As New List(Of Double)
    Dim lstDblMassFlow_Booster15 As New List(Of Double)
    Dim lstdblCompCap_BoosterZO104 As New List(Of Double)
    Dim lstdblCompPow_BoosterZO104 As New List(Of Double)
    Dim lstdblMassFlow_BoosterZO104 As New List(Of Double)
    Dim lstDblCompCap_BoosterZO34 As New List(Of Double)
    Dim lstdblCompPow_BoosterZO34 As New List(Of Double)
    Dim lstDblMassFlow_BoosterZO34 As New List(Of Double)
    Dim lstDblCompOnTime As New List(Of Double)
    Dim lstDblTimeSpent As New List(Of Double)
    Dim lstIntActPower As New List(Of Integer)
    Dim lstIntBinEnergy As New List(Of Integer)
    Dim strUnits As String

    Dim lstDblRatedEER As New List(Of Double)
    Dim lstDblDisPressure As New List(Of Double)
    Dim lstDblBubblePtTemp As New List(Of Double)
    Dim lstDblSubCoolingEnthalpy As New List(Of Double)
    Dim lstDblDeltaH As New List(Of Double)
    Dim lstDblMassFlow As New List(Of Double)
    Dim lstDesiredSC As New List(Of Double)
    Dim lstAdjustedDeltaH As New List(Of Double)
    Dim lstAdjustedMassFlow As New List(Of Double)
    Dim lstEvapCapacity As New List(Of Double)
    Dim lstNetEER As New List(Of Double)
    Dim lstNetWEER As New List(Of Double)
    Dim lstDblGraphData As New List(Of Double)
    Dim dblRG As Double
    Dim tmpAdjMdot As Double
    Dim tmpSubPower As Double
    Dim RG_desired As Double
    Dim tmpMeLT As Double
    Dim SpecificVolume As Double
    Dim strCountry As String
    Dim strCity As String
    Dim strState As String
    Dim dblDesignLoad As Double
    Dim strSystem As String
    Dim strRef As String
    Dim strAppTempType As String
    Dim strProductType As String
    Dim dblDispFactor As Double

    Dim strAppCode As String
    Dim dblTe As Double
    Dim dblTeSec As Double
    Dim dblTe_MT As Double
    Dim dblRatedCondTemp As Double
    Dim dblNonUsefulSH_LT As Double
    Dim dblNonUsefulSH_MT As Double


    Dim tmpPeakPwr_Booster As Double


    Dim dblSubCritical As Double
    Dim dblTransCritical As Double
    Dim dblGasCooler As Double
    Dim dblFlashTankP As Double
    Dim dblMinCond As Double
    Dim tmpMTGasCooler As Double
    Dim tmpOptimumPressure As Double
    Dim tmpCriticalPressure As Double

    Dim dblMechSCLoadLT As Double
    Dim dblAmbTD As Double
    Dim dblSC As Double

    Dim blnIsLiquidFlag As Boolean = False
    Dim blnIsSuperheatFlag As Boolean = False
    ''' <summary>
    ''' One property calculator shared by every method of the class; the _VI steps pass it strUnits,
    ''' so strUnits must be set before they run.
    ''' </summary>
    Dim objclsrefprop As New clsRefProp8

    Dim dblTotalNetWeight As Double
    Dim dbldesiredRG As Double
    Dim dblCompSuperHeat As Double
    Dim dbleevapSuperHeat As Double
    Dim dblsuctionPressure As Double
    Dim dblDesiredEnthalpyRG As Double
    Dim dblDesiredSpVolume As Double
    Dim dblPcond As Double
    Dim dblTliq As Double
    Dim dblTliqNew As Double
    Dim dblhNewSC As Double
    Dim dblhSC As Double
    Dim dblDeltaH As Double
    Dim dbladjdeltah As Double
    Dim dblEnthalpySH As Double
    Dim dblEnthalpySH_LT As Double
    Dim dblEnthalpyRG As Double
    Dim dblTotalNetWEER As Double
    Dim dblACOP As Double
    Dim dblLTLoad As Double
    Dim dblMTLoad As Double
    Dim dblMechanicalSubcool As Double
    Dim dblTotalEconLoad As Double
    Dim dblTotalMTWeight As Double
    Dim dblPercentageSubcool As Double
    Dim dblAdjustedPowerForVI As Double
    Dim dblEvapTempMT As Double
    Dim dblAmbTD_MT As Double
    Dim dblCondIn As Double

    Dim lstEvapCapacityLT_CO2 As New List(Of Double)
    Dim lstNetEER_CO2 As New List(Of Double)
    Dim lstNetWEER_CO2 As New List(Of Double)
    Dim dblTotalNetWEER_CO2 As Double
    Dim dblACOP_CO2 As Double
    Dim dblNetLTPower_CO2 As Double

    Dim dblNetLTPower As Double
    Dim dblFanPumpPower As Double
    Dim dblAnnualPwrLT As Double
    ''' <summary>
    ''' Running totals that start at 0 for each new instance of the class.
    ''' </summary>
    Dim TotalBinHours As Double = 0
    Dim totalAEER As Double = 0

    Dim appLog As New EventLog
    Dim eventLog As String = "clsTACLogic"
    Dim eventSource As String = "LifeCyclePerformanceEnergyTool"


    ''' <summary>
    ''' Scales the load by a fixed factor with no rounding: 10000 gives 2.930711.
    ''' </summary>
    Private Function GetLTLoad(ByVal dblLoad As Double) As Double
        Return (dblLoad * 0.0002930711)
    End Function

    Private Function GetLTLoadforMT() As Double
        Dim dblLoad As Double
        Dim dblMechanicalSubcool As Double = 0
        Try
            ' A Nothing strSystem throws inside Try, and the exception is passed to the caller. A system
            ' type not listed below returns 0.
            Select Case strSystem.ToLower
                ' Adds the net mechanical subcool to the base value. For example, 3412.14 gives
                ' 3412.14 / 3.41214 = 1000, then / 1000 = 1, so the load is 264.764 after rounding
                ' to three places.
                Case "dx"
                    '--------------Eqn for dx based on final regression done in May 2016-------------------------------
                    dblMechanicalSubcool = GetNetMechanicalSubcool()
                    dblLoad = Math.Round(263.764089398442 + (dblMechanicalSubcool / 3.41214) / 1000, 3)

                Case "dx-dist", "secondary"
                    dblLoad = 263.764089398442
                Case "cascade", "booster"
                    ' LTLoad and NetLTPower_CO2 are read as they stand, so whatever sets them must
                    ' run before this method for these systems.
                    dblLoad = 263.764089398442 + LTLoad + NetLTPower_CO2
                Case "cascadedx"
                    ' The comparison is exact and case-sensitive; an app temperature type other
                    ' than LT or MT leaves dblLoad at 0.
                    If strAppTempType = "LT" Then
                        dblLoad = 263.764089398442 + LTLoad + NetLTPower_CO2
                    ElseIf strAppTempType = "MT" Then
                        dblMechanicalSubcool = GetNetMechanicalSubcool()
                        dblLoad = Math.Round(263.764089398442 + (dblMechanicalSubcool / 3.41214) / 1000, 3)
                    End If
            End Select

            Return dblLoad
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs the _VI steps in dependency order. CalculateInjPO_VI fills the temperatures and
    ''' pressures that the next four steps read, and CalculateVOTempI_VI supplies the enthalpies
    ''' that CalculateInjMF0_VI divides by and the loop below subtracts. Results stay in the lists;
    ''' the function sets no return value, so callers get the default 0.
    ''' </summary>
    Private Function CalculateNetEER_VI() As Double
    Try

            '' Calculate INJPO based on cooling capacity       
            CalculateInjPO_VI()

            '' CALCULATE TEMP BASED ON INJPO
            CalculateVOTempI_VI()

            ' Calculate ECON LOAD
            CalculateEconLoadI_VI()

            ' Calculate INJMF0
            CalculateInjMF0_VI()

            ' Calculate h2S
            Calculateh2s_VI()

            ' Per bin, multiplies 0.29307112 by the mass flow from CalculateInjMF0_VI and by the
            ' enthalpy rise from the injection state to h2s. For example, InjMF0 2, h2s 200 and
            ' hVOI 180 give 0.29307112 * 2 * 20 = 11.7228448, stored as 11.723.
            For i As Integer = 0 To lstVOTempI_VI.Count - 1
                Dim tempPmdoti0_VI = Round(0.29307112 * lstInjMF0_VI(i) * (lsth2s_VI(i) - lsthVOI_VI(i)), 3)
                lstPmdoti0_VI.Add(tempPmdoti0_VI)
            Next

            ' CalculatePmdotc_VI catches its own exceptions, so a failure inside it does not reach
            ' this Try, and later steps run on whatever entries it added.
            CalculatePmdotc_VI()

            CalculatePfactor_VI()

            CalculateEconLoad_VI()

            CalculatehVO_VI()

            CalculateInjMF_VI()

            CalculatePmdoti_VI()

            CalculatePRatio_VI()

            CalculatePowerAdj_VI()

            CalculateEER_VI()

        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Builds lstPmdotc_VI from the adjusted mass flow and the enthalpy difference between the
    ''' outlet state and the lstPRG_VI state. Its three helper calls must run first and in this
    ''' order, because each fills a list that the next one or the loop reads.
    ''' </summary>
    Private Function CalculatePmdotc_VI() As Double
        Try

            CalculatePRG_VI()

            CalculateNewRG_VI()

            ' Calculate Temp2 for new hRG
            CalculateTcomp2_VI()

            ' The loop bound follows lsthNewRG_VI, while lstAdjustedMassFlow and lsth2sOther_VI
            ' are read at the same index and must be at least as long.
            For i As Integer = 0 To lsthNewRG_VI.Count - 1
                Dim tmpPmdot = Round(0.29307112 * lstAdjustedMassFlow(i) * (lsth2sOther_VI(i) - lsthNewRG_VI(i)), 3)
                lstPmdotc_VI.Add(tmpPmdot)
            Next
        Catch ex As Exception
            ' The result of ToString is discarded, so any exception is dropped here and the lists
            ' keep the entries added before it.
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' For each pressure in lstPRG_VI, takes the entropy at DesiredRG and that pressure and passes
    ''' it, with the discharge pressure of the same index, to T_ps. It stores the resulting
    ''' temperature and the enthalpy at that temperature and discharge pressure, both rounded to two
    ''' places, in lstTcomp2_VI and lsth2sOther_VI.
    ''' </summary>
    Private Function CalculateTcomp2_VI() As Double
        Try
            Dim tmpTcomp2_VI As Double
            Dim tmpS2_VI As Double
            Dim tmph2_VI As Double

            For i As Integer = 0 To lstPRG_VI.Count - 1
                tmpS2_VI = objclsrefprop.SuperHeatEntropy(DesiredRG, lstPRG_VI(i), strUnits, "")
                tmpTcomp2_VI = Round(objclsrefprop.T_ps(lstDblDisPressure(i), tmpS2_VI), 2)
                tmph2_VI = Round(objclsrefprop.SuperHeatEnthalpy(tmpTcomp2_VI, lstDblDisPressure(i), strUnits, ""), 2)
                lstTcomp2_VI.Add(tmpTcomp2_VI)
                lsth2sOther_VI.Add(tmph2_VI)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    Private Sub CalculateNewRG_VI()
        Try
            ' Adds one enthalpy per lstPRG_VI entry at temperature DesiredRG, so CalculatePRG_VI
            ' must run first.
            For i As Integer = 0 To lstPRG_VI.Count - 1
                lsthNewRG_VI.Add(Round(objclsrefprop.SuperHeatEnthalpy(DesiredRG, lstPRG_VI(i), strUnits, ""), 2))
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one entry per lstIntMidPtCondTemp bin, but each is the saturation pressure at the
    ''' single value dblTe, so all entries are equal; lstPRG_VI copies them.
    ''' </summary>
    Private Sub CalculatePRG_VI()
        Try
            For i As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                lstDblEvapPressure_VI.Add(Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2))
                ' Index i of lstDblEvapPressure_VI matches the value just added only when that
                ' list was empty on entry.
                lstPRG_VI.Add(lstDblEvapPressure_VI(i) - 0)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Only calls CalculateVOTempI_VI and discards its value, so each call appends another set of
    ''' entries to lsthVOI_VI.
    ''' </summary>
    Private Function CalculatehVOI_VI() As Double
        Try
            ' Calculate VOTempI_VI
            Dim VOTempI_VI As Double = CalculateVOTempI_VI()


        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Appends, per bin, the enthalpy at the lstVOTempI_VI and lstInjPO_VI values of the same
    ''' index, so CalculateInjPO_VI must run first. The returned local is never assigned, so the
    ''' return value is 0; the result is in lsthVOI_VI.
    ''' </summary>
    Private Function CalculateVOTempI_VI() As Double
        Try
            Dim VOTempI_VI As Double
            Dim EconomizerPressure As Double


            For i As Integer = 0 To lstVOTempI_VI.Count - 1
                lsthVOI_VI.Add(Round(objclsrefprop.SuperHeatEnthalpy(lstVOTempI_VI(i), lstInjPO_VI(i), strUnits, ""), 3))

            Next

            Return VOTempI_VI

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Seeds the chain: for each lstDblCompCap_VI entry x, adds x + 10 to lstVOTempI_VI and the
    ''' saturation pressure at x to lstInjPO_VI. An entry of 20 gives 30 and the pressure at 20. The
    ''' count of lstDblCompCap_VI sets how many bins the later steps process.
    ''' </summary>
    Private Function CalculateInjPO_VI() As Double
        Try
            Dim VOTempI_VI As Double
            Dim InjPO_VI As Double
            For i As Integer = 0 To lstDblCompCap_VI.Count - 1
                VOTempI_VI = lstDblCompCap_VI(i) + 10
                lstVOTempI_VI.Add(VOTempI_VI)
                InjPO_VI = Round(objclsrefprop.SaturationPressure(lstDblCompCap_VI(i), 2, strUnits, "A"), 3)
                lstInjPO_VI.Add(InjPO_VI)
            Next

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Per bin, multiplies lstAdjustedMassFlow by the difference between lstDesiredSC and the
    ''' saturation enthalpy at lstVOTempI_VI; for example, 110, 40 and 2 give 140. Unlike the other
    ''' steps, it clears its list first, so reruns do not pile up entries.
    ''' </summary>
    Private Function CalculateEconLoadI_VI() As Double
        lstEconLoadI_VI.Clear()
        TotalEconLoad = 0
        Dim hDesiredSC As Double = 0
        Try

            For i As Integer = 0 To lstVOTempI_VI.Count - 1
                hDesiredSC = Round(objclsrefprop.SaturationEnthalpy(lstVOTempI_VI(i), 1, strUnits), 3)
                ' TotalEconLoad is overwritten on each pass, so afterwards it holds the last bin's
                ' load, or 0 when there are no bins.
                TotalEconLoad = Round((lstDesiredSC(i) - hDesiredSC) * lstAdjustedMassFlow(i), 3)
                lstEconLoadI_VI.Add(TotalEconLoad)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Divides each bin's load by the enthalpy difference between lsthVOI_VI and lstDesiredSC; for
    ''' example, 140 / (180 - 110) gives 2. Equal enthalpies make the Double division give Infinity
    ''' or NaN rather than throw.
    ''' </summary>
    Private Function CalculateInjMF0_VI() As Double
        Try
            Dim InjMF0_VI As Double
            For i As Integer = 0 To lstVOTempI_VI.Count - 1
                InjMF0_VI = Round(lstEconLoadI_VI(i) / (lsthVOI_VI(i) - lstDesiredSC(i)), 3)
                lstInjMF0_VI.Add(InjMF0_VI)
            Next

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' For each bin, takes the entropy at the lstVOTempI_VI and lstInjPO_VI values and passes it,
    ''' with the discharge pressure of the same index, to T_ps. It stores the entropy, that
    ''' temperature and the enthalpy at that temperature and discharge pressure in lstS1_VI,
    ''' lstTcomp_VI and lsth2s_VI.
    ''' </summary>
    Private Function Calculateh2s_VI() As Double
        Try
            Dim Cp As Double
            Dim tmpS2 As Double
            Dim tmpTcomp As Double

            For i As Integer = 0 To lstVOTempI_VI.Count - 1
                tmpS2 = Round(objclsrefprop.SuperHeatEntropy(lstVOTempI_VI(i), lstInjPO_VI(i), strUnits, ""), 5)
                lstS1_VI.Add(tmpS2)

                tmpTcomp = Round(objclsrefprop.T_ps(lstDblDisPressure(i), tmpS2), 5)
                lstTcomp_VI.Add(tmpTcomp)

                lsth2s_VI.Add(Round(objclsrefprop.SuperHeatEnthalpy(tmpTcomp, lstDblDisPressure(i), strUnits, ""), 3))
            Next

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

End Class
