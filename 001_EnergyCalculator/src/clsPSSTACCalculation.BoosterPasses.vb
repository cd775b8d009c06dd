Option Strict Off
Option Explicit On
Imports CommonUtility
Imports ErrorManager

''' <summary>
''' The passes of the CO2 booster annual calculation that the other pieces of this class call but none
''' declares: LT compressors (Fill_BoosterCalLTPower), MT compressors (Fill_BoosterCalMTh2a and
''' Fill_BoosterCalMTh2a_tmp), parallel compression (CalcGraphParameters_BoosterPSS_PC) and the gas
''' cooler outlet enthalpy. They follow the same-named passes of the booster logic of the web library
''' (003 clsPSSLogic, clsTACLogic) on this class's own fit helpers and the shared engine with R744 in
''' English units (F, psia, Btu/lb, lb/h, W). Annual results are MWh over the weather bins.
''' </summary>
Partial Public Class clsPSSTACCalculation

#Region "Booster passes"

    ''' <summary>
    ''' LT pass. Sets RG_desired, tmpAdjMdot (LT compressor flow at that suction), tmpSubPower,
    ''' tmpMeLT (flow the LT load needs), tmpLTLoaded, tmpSubCriticalSH, EvapCapLT and the LT discharge
    ''' (tmpLTWtDLT, h_lt_wt_dis_adj), which the MT pass reads. Returns the annual LT power: the
    ''' compressors cycle to the load in every bin.
    ''' </summary>
    Public Function Fill_BoosterCalLTPower() As Double
        Dim dblTotal As Double = 0
        Try
            ' The flash tank pressure is given in bar; 14.5 converts it to psi.
            Dim dblPFlash As Double = dblFlashTankP * 14.5
            Dim dblTFlash As Double = Math.Round(objPerfDll.T_Dew_("R744", dblPFlash), 3)
            Dim hFlash As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", dblTFlash), 2)
            Dim dblPLT As Double = Math.Round(objPerfDll.P_Dew_("R744", dblTe), 2)
            Dim hLiquid As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", dblTFlash - dblSC), 1)
            Dim hSuperHeat As Double = Math.Round(objPerfDll.E_tp(dblTe + EvapSuperHeat, dblPLT, "R744"), 3)

            ' Suction gas: evaporator exit plus the heat the liquid gives up from hFlash to hLiquid.
            Dim hSuction As Double = hFlash - hLiquid + hSuperHeat
            RG_desired = Math.Round(objPerfDll.T_pe(dblPLT, hSuction, "R744") + dblNonUsefulSH_LT, 2)

            ' The LT compressors discharge into the MT suction (dblTe_MT); rated RG is Te + superheat.
            tmpAdjMdot = CalculateSubMdot(dblTe, dblTe_MT, dblTe + CompSuperHeat, RG_desired)
            tmpSubPower = CalculateSubPower(dblTe, dblTe_MT, dblTe + CompSuperHeat, RG_desired)
            tmpMeLT = dblDesignLoad / (hSuperHeat - hLiquid)
            tmpLTLoaded = Math.Round((tmpAdjMdot - tmpMeLT) / tmpMeLT * 100, 1)
            tmpSubCriticalSH = RG_desired - dblTe
            EvapCapLT = tmpAdjMdot * (hSuperHeat - hLiquid)

            ' Discharge line estimate at the MT suction pressure; the capacity handed over makes
            ' CalculateDLTEst's flow (capacity over RG enthalpy less liquid at dblTe_MT) tmpAdjMdot.
            Dim dblPMT As Double = objPerfDll.P_Dew_("R744", dblTe_MT)
            Dim hRG As Double = Math.Round(objPerfDll.E_tp(RG_desired, dblPLT, "R744"), 2)
            Dim hLiquidMT As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", objPerfDll.T_Dew_("R744", dblPMT)), 2)
            tmpLTWtDLT = CalculateDLTEst(dblTe, dblTe_MT, RG_desired, 0, tmpAdjMdot * (hRG - hLiquidMT), tmpSubPower, 11)
            h_lt_wt_dis_adj = objPerfDll.E_tp(tmpLTWtDLT, dblPMT, "R744")

            For intBin As Integer = 0 To lstIntBinHours.Count - 1
                ' Power scaled by the share of the compressor flow the load needs, e.g. 100 of 125 lb/h
                ' at 10000 W gives 8000 W.
                Dim dblBinPower As Double = Math.Round(tmpMeLT / tmpAdjMdot * tmpSubPower)
                dblTotal += dblBinPower * lstIntBinHours(intBin)
            Next
            Return Math.Round(dblTotal / 1000 / 1000, 3)
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' First MT step: per-bin gas cooler approach (subcritical or transcritical), the MT power and
    ''' mass-flow fits of the first MT row, the optimal gas cooler pressure at the design gas cooler
    ''' temperature (dblOptimumPressure unless given as input) and the gas cooler outlet enthalpy there,
    ''' which it returns.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a() As Double
        Try
            lstCondDeltaT.Clear()
            For intBin As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                If lstIntMidPtCondTemp(intBin) + dblSubCritical > co2CriticalTemperature AndAlso lstIntMidPtCondTemp(intBin) + dblTransCritical > co2CriticalTemperature Then
                    lstCondDeltaT.Add(dblTransCritical)
                Else
                    lstCondDeltaT.Add(dblSubCritical)
                End If
            Next

            lstdblCompPow_BoosterMT.Clear()
            lstDblMassFlow_BoosterMT.Clear()
            For intField As Integer = 14 To 23
                lstdblCompPow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(0).Split("|")(intField)))
            Next
            For intField As Integer = 25 To 34
                lstDblMassFlow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(0).Split("|")(intField)))
            Next

            tmpMTGasCooler = dblGasCooler
            tmpOptimumPressure = CalculateOptimalP(dblTe_MT, tmpMTGasCooler, dblTe_MT + 18, lstDblDefaultCompPow_BoosterMT, lstDblDefaultMassFlow_BoosterMT)
            If Not OptimumPressureAsInput Then dblOptimumPressure = tmpOptimumPressure
            Dim h2 As Double = Math.Round(GetGasCoolerOutletEnthalpy(dblOptimumPressure), 2)
            Return h2
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Second MT step: the annual power of the compressors that discharge to the gas cooler. Per bin
    ''' the gas cooler outlet is the bin temperature plus its approach (not below dblMinCond), the
    ''' pressure the optimum of the first MT row (or the given one), and the MT compressors - with
    ''' parallel compression on, also the PC compressors - cycle to the flow the loads need
    ''' (CalcBoosterPoint). The gas cooler fans take dblCondPwrPercent of that power
    ''' (tmpAnnualCondFanPower). The reported state (suction, flows, loading, discharge, heat
    ''' rejection) is then that of the design gas cooler outlet at dblOptimumPressure. functionType
    ''' names the run ("std" from PerformTACCalculations_PSS); the passes are the same for every name.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a_tmp(ByVal functionType As String) As Double
        Dim dblTotal As Double = 0
        Try
            Dim dblMTPower, dblPCPower As Double
            ' The first MT row's fits, copied because the passes below refill the lists row by row.
            Dim lstDblPow As New List(Of Double)(lstdblCompPow_BoosterMT), lstDblFlow As New List(Of Double)(lstDblMassFlow_BoosterMT)
            ' MT evaporators: fed with flash tank liquid, leaving at dblTe_MT plus the superheat.
            Dim dblPFlash As Double = dblFlashTankP * 14.5
            Dim hFlash As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", objPerfDll.T_Dew_("R744", dblPFlash)), 2)
            Dim dblPMT As Double = objPerfDll.P_Dew_("R744", dblTe_MT)
            Dim hLineMT As Double = objPerfDll.E_tp(dblTe_MT + EvapSuperHeat, dblPMT, "R744")
            Mmte = dblDesignLoad / (hLineMT - hFlash)
            Mlte = tmpMeLT

            tmpAnnualCondFanPower = 0
            HeatReclaimAnlPumpPower = 0
            For intBin As Integer = 0 To lstIntBinHours.Count - 1
                ' Gas cooler outlet: bin temperature plus its approach, floored at dblMinCond.
                tmpMTGasCooler = Math.Max(lstIntMidPtCondTemp(intBin) + lstCondDeltaT(intBin), dblMinCond)
                tmpOptimumPressure = If(OptimumPressureAsInput, dblOptimumPressure, CalculateOptimalP(dblTe_MT, tmpMTGasCooler, dblTe_MT + EvapSuperHeat, lstDblPow, lstDblFlow))

                CalcBoosterPoint(tmpMTGasCooler, tmpOptimumPressure, hLineMT, dblPMT, dblMTPower, dblPCPower)
                dblTotal += (dblMTPower + dblPCPower) * lstIntBinHours(intBin)
                tmpAnnualCondFanPower += (dblMTPower + dblPCPower) * dblCondPwrPercent * lstIntBinHours(intBin)
                If clsHeatReclaimInputsFromBL.pumpPower <> 0 Then HeatReclaimAnlPumpPower += clsHeatReclaimInputsFromBL.pumpPower * lstIntBinHours(intBin)
            Next
            tmpAnnualCondFanPower = tmpAnnualCondFanPower / 1000 / 1000
            HeatReclaimAnlPumpPower = HeatReclaimAnlPumpPower / 1000 / 1000

            ' Reported state: the design gas cooler outlet at the reported optimal pressure.
            CalcBoosterPoint(dblGasCooler, dblOptimumPressure, hLineMT, dblPMT, dblMTPower, dblPCPower)
            Return Math.Round(dblTotal / 1000 / 1000, 3)
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Parallel-compression twin of CalcGraphParameters_BoosterPSS: copies the arguments into the
    ''' fields as that function does for MT, keeps the PC rows in PC_BaseCompressorCoeffData and runs
    ''' the MT passes, which with parallel compression on add the PC compressors (suction at the
    ''' flash tank, dblTeForPCComp). Returns the MT plus PC annual power rounded to 1 decimal; on an
    ''' exception the result is never assigned, so the call returns Nothing.
    ''' </summary>
    Public Function CalcGraphParameters_BoosterPSS_PC(ByVal _dblDesignLoad As Double, ByVal _strSystem As String, ByVal _strRef As String, ByVal _strAppTemp As String, ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double, ByVal _Subcooling As Double,
                                                      ByVal _sprHeat As Double, ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double, ByVal _egf As Double,
                                                      ByVal _condFanPwr As Double, ByVal _pumpPwr As Double, ByVal _NonUsefulSH As Double, ByVal _SubCritical As Double, ByVal _TransCritical As Double, ByVal _GasCooler As Double, ByVal _FlashTankP As Double, ByVal ArrBinHrs() As String, ByVal ArrBaseCompressorCoeffData() As String) As String
        Dim dblCurrKW As Double
        Try
            dblDesignLoad = _dblDesignLoad
            strSystem = _strSystem
            strRef = _strRef
            strAppTempType = _strAppTemp
            dblMinCond = _MinCondTemp
            dblSubCritical = _SubCritical
            dblTransCritical = _TransCritical
            dblGasCooler = _GasCooler
            dblFlashTankP = _FlashTankP
            dblTe_MT = EvapTempMT
            If strSystem.ToLower() = "booster" Then
                dblAmbTD = 0
            Else
                dblTe = _Te
                dblAmbTD = _dblDeltaT
            End If
            dblSC = _Subcooling
            CompSuperHeat = _sprHeat
            If strSystem.ToLower() = "dx" Or strSystem.ToLower() = "cascadedx" Then
                DesiredRG = _sprHeat
            Else
                DesiredRG = dblTe + CompSuperHeat
            End If
            dblRG = 65
            EvapSuperHeat = _usrevapSuperHeat
            PC_BaseCompressorCoeffData = ArrBaseCompressorCoeffData

            Fill_BoosterCalMTh2a()
            dblCurrKW = Fill_BoosterCalMTh2a_tmp("std")

            CalcGraphParameters_BoosterPSS_PC = Math.Round(dblCurrKW, 1)
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' CO2 enthalpy at the gas cooler outlet (tmpMTGasCooler) at the given pressure: saturated liquid
    ''' when both are subcritical, otherwise the enthalpy at that temperature and pressure. Kept in
    ''' gasCoolerVaporEnthalpy.
    ''' </summary>
    Public Function GetGasCoolerOutletEnthalpy(ByVal Pressure As Double) As Double
        If tmpMTGasCooler < co2CriticalTemperature AndAlso Pressure < co2CriticalPressure Then
            gasCoolerVaporEnthalpy = objPerfDll.Enthalpy_L_("R744", tmpMTGasCooler)
        Else
            gasCoolerVaporEnthalpy = objPerfDll.E_tp(tmpMTGasCooler, Pressure, "R744")
        End If
        Return gasCoolerVaporEnthalpy
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' One operating point of the compressors on the gas cooler: outlet dblTgas at pressure dblPgc.
    ''' Expanding the outlet into the flash tank leaves the vapour share x_ft (percent); the gas cooler
    ''' flow is what the MT (Mmte) and LT (Mlte) evaporators need over the liquid share. Without
    ''' parallel compression the flash gas is bypassed to the MT suction (Mbp, dblBiPassRatio) and the
    ''' MT compressors take the whole flow; with it the PC compressors take the flash gas at the flash
    ''' tank (interstageFlashGasRatioPercentage = their loading) and the MT compressors only the
    ''' evaporator flows. The MT suction (tmpNewRG) mixes those streams with the LT discharge
    ''' (h_lt_wt_dis_adj). Each compressor set draws its full-capacity power times the share of its
    ''' flow that is needed. Also sets the loading, discharge and heat-rejection fields.
    ''' </summary>
    Private Sub CalcBoosterPoint(ByVal dblTgas As Double, ByVal dblPgc As Double, ByVal hLineMT As Double, ByVal dblPMT As Double, ByRef dblMTPower As Double, ByRef dblPCPower As Double)
        Dim dblPFlash As Double = dblFlashTankP * 14.5
        Dim dblTFlash As Double = objPerfDll.T_Dew_("R744", dblPFlash)
        Dim hFlash As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", dblTFlash), 2)
        Dim hFlashVapour As Double = Math.Round(objPerfDll.E_P_Dew(dblPFlash), 2)

        tmpMTGasCooler = dblTgas
        Dim hGasCoolerOut As Double = GetGasCoolerOutletEnthalpy(dblPgc)
        x_ft = Math.Max(0, (hGasCoolerOut - hFlash) / (hFlashVapour - hFlash)) * 100
        MgcForHeatReclaim = (Mmte + Mlte) / (1 - x_ft / 100)
        Dim dblFlashGas As Double = MgcForHeatReclaim - Mmte - Mlte

        Dim dblMTNeeded, hMix As Double
        If isParallelCompressionEnabled Then
            dblMTNeeded = Mmte + Mlte
            hMix = (Mmte * hLineMT + Mlte * h_lt_wt_dis_adj) / dblMTNeeded
        Else
            dblMTNeeded = MgcForHeatReclaim
            hMix = (dblFlashGas * hFlashVapour + Mmte * hLineMT + Mlte * h_lt_wt_dis_adj) / dblMTNeeded
        End If
        tmpNewRG = objPerfDll.T_pe(dblPMT, hMix, "R744") + dblNonUsefulSH_MT
        tmpMTSuperheat = tmpNewRG - dblTe_MT

        dblPCPower = 0
        TotalFlowRatePC = 0
        If isParallelCompressionEnabled Then
            tmpNewRGForPC = tmpNewRG
            Dim dblTPCSuction As Double = dblTeForPCComp + ByPassCompSH
            Dim hPCSuction As Double = If(ByPassCompSH > 0, objPerfDll.E_tp(dblTPCSuction, dblPFlash, "R744"), objPerfDll.E_P_Dew(dblPFlash))
            Dim dblVolRated As Double = objPerfDll.SuperHeatVolume(dblTeForPCComp + 18, dblPFlash)
            Dim dblVolSuction As Double = objPerfDll.SuperHeatVolume(dblTPCSuction, dblPFlash)
            ' First at full capacity, then at the share of it that the flash gas needs.
            interstageFlashGasRatioPercentage = 100
            Dim dblPCCapacity As Double = CalculateTransLoadedForPC(dblTe_MT, dblTgas, dblTe_MT + 18, tmpNewRG, hLineMT - hFlash, dblPgc, dblVolRated, dblVolSuction, dblTeForPCComp, hPCSuction, dblTPCSuction)
            interstageFlashGasRatioPercentage = dblFlashGas / dblPCCapacity * 100
            TotalFlowRatePC = CalculateTransLoadedForPC(dblTe_MT, dblTgas, dblTe_MT + 18, tmpNewRG, hLineMT - hFlash, dblPgc, dblVolRated, dblVolSuction, dblTeForPCComp, hPCSuction, dblTPCSuction)
            For Each strDetails As String In PC_ModelDetails
                dblPCPower += CDbl(strDetails.Split("|")(2))
            Next
            Q_gc_PC = TotalFlowRatePC * (h_pc_wt_dis_adj - hGasCoolerOut)
        End If

        Dim dblMTCapacity As Double = CalculateTransLoaded_Revised(dblTe_MT, dblTgas, dblTe_MT + 18, tmpNewRG, hLineMT - hFlash, True, dblPgc, isParallelCompressionEnabled)
        dblMTPower = dblMTNeeded / dblMTCapacity * MTCompPowerTotal
        tmpTransLoaded = (dblMTCapacity - dblMTNeeded) / dblMTNeeded * 100
        Mbp = If(isParallelCompressionEnabled, 0, dblFlashGas)
        dblBiPassRatio = Mbp / MgcForHeatReclaim
        Q_gc = dblMTNeeded * (h_mt_wt_dis_adj - hGasCoolerOut)
    End Sub

    ''' <summary>
    ''' LT compressor mass flow at Te/Tc for suction TRGNew: each LT row's capacity fit (fields 3-12)
    ''' over the rated enthalpy difference (TRG to saturated liquid at Tc), rescaled by the suction
    ''' volumes at TRG and TRGNew, times the row's quantity (field 0); LT_ModelDetails gets one
    ''' "model|flow" entry per row.
    ''' </summary>
    Private Function CalculateSubMdot(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double) As Double
        Dim dblPe As Double = objPerfDll.P_Dew_("R744", Te)
        Dim hRG As Double = objPerfDll.E_tp(TRG, dblPe, "R744")
        Dim hLiquid As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", Tc), 2)
        Dim dblVolumeRatio As Double = objPerfDll.SuperHeatVolume(TRG, dblPe) / objPerfDll.SuperHeatVolume(TRGNew, dblPe)
        Dim dblMass As Double = 0
        LT_ModelDetails.Clear()
        For Each strRow As String In LT_BaseCompressorCoeffData
            Dim strFields() As String = strRow.Split("|")
            lstDblCompCap_BoosterLT.Clear()
            For intField As Integer = 3 To 12
                lstDblCompCap_BoosterLT.Add(CDbl(strFields(intField)))
            Next
            Dim dblCap As Double = lstDblCompCap_BoosterLT(0) + lstDblCompCap_BoosterLT(1) * Te + lstDblCompCap_BoosterLT(2) * Tc + lstDblCompCap_BoosterLT(3) * Te ^ 2 + lstDblCompCap_BoosterLT(4) * Te * Tc + lstDblCompCap_BoosterLT(5) * Tc ^ 2 + lstDblCompCap_BoosterLT(6) * Te ^ 3 + lstDblCompCap_BoosterLT(7) * Tc * Te ^ 2 + lstDblCompCap_BoosterLT(8) * Te * Tc ^ 2 + lstDblCompCap_BoosterLT(9) * Tc ^ 3
            Dim dblFlow As Double = dblCap / (hRG - hLiquid) * dblVolumeRatio * CInt(strFields(0))
            LT_ModelDetails.Add(strFields(1) & "|" & dblFlow)
            dblMass += dblFlow
        Next
        Return dblMass
    End Function

#End Region

End Class
