Option Strict Off
Option Explicit On
Imports CommonUtility
Imports ErrorManager

''' <summary>
''' The passes of the CO2 booster annual calculation that the other pieces of this class call but none
''' declares: LT compressors (Fill_BoosterCalLTPower), MT compressors (Fill_BoosterCalMTh2a and
''' Fill_BoosterCalMTh2a_tmp), parallel compression (CalcGraphParameters_BoosterPSS_PC) and the gas
''' cooler outlet enthalpy. They follow the same-named passes of the booster logic of the web library
''' (003 clsPSSLogic) on this class's own fit helpers and the shared engine with R744 in English units
''' (F, psia, Btu/lb, lb/h, W). Annual results are MWh over the weather bins.
''' </summary>
Partial Public Class clsPSSTACCalculation

#Region "Booster passes"

    ''' <summary>
    ''' LT pass. Sets RG_desired, tmpAdjMdot (LT compressor flow at that suction), tmpSubPower,
    ''' tmpMeLT (flow the LT load needs), tmpLTLoaded, tmpSubCriticalSH, EvapCapLT, the LT discharge
    ''' (tmpLTWtDLT, h_lt_wt_dis_adj) and lstMeLT_Booster, which the MT pass reads. Returns the annual
    ''' LT power: the compressors cycle to the load in every bin.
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

            Dim hRG As Double = objPerfDll.E_tp(RG_desired, dblPLT, "R744")
            tmpLTWtDLT = CalculateDLTEst(dblTe, dblTe_MT, RG_desired, 0, tmpAdjMdot * (hRG - hFlash), tmpSubPower, 11)
            h_lt_wt_dis_adj = objPerfDll.E_tp(tmpLTWtDLT, objPerfDll.P_Dew_("R744", dblTe_MT), "R744")

            For intBin As Integer = 0 To lstIntBinHours.Count - 1
                lsth4a_Booster.Add(hLiquid)
                lsthESH_Booster.Add(hSuperHeat)
                lstMeLT_Booster.Add(tmpMeLT)
                ' Power scaled by the share of the compressor flow the load needs, e.g. 100 of 125 lb/h
                ' at 10000 W gives 8000 W.
                Dim dblBinPower As Double = Math.Round(tmpMeLT / tmpAdjMdot * tmpSubPower)
                tmpPeakPwr_Booster = dblBinPower / 1000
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
    ''' temperature (dblOptimumPressure unless given as input) and the gas cooler outlet enthalpies
    ''' lstMTh2_Booster(0) and lstMTh2a_Booster(0). Returns that outlet enthalpy.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a() As Double
        Try
            lstCondDeltaT.Clear()
            lstMTh2_Booster.Clear()
            lstMTh2a_Booster.Clear()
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
            lstMTh2_Booster.Add(h2)
            lstMTh2a_Booster.Add(h2)
            Return h2
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Second MT step. From the flash tank and LT results it sets the MT suction (tmpNewRG,
    ''' tmpMTSuperheat), the flows (Mlte, Mmte, Mbp, dblBiPassRatio) and tmpTransLoaded; per bin it
    ''' takes the gas cooler outlet (bin plus approach, not below dblMinCond), the optimal pressure and
    ''' the MT mass flow and power. Returns the annual MT power. functionType names the run; the
    ''' callers make the standard one ("std").
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a_tmp(ByVal functionType As String) As Double
        Dim dblTotal As Double = 0
        Try
            Dim dblPFlash As Double = dblFlashTankP * 14.5
            Dim dblTFlash As Double = Math.Round(objPerfDll.T_Dew_("R744", dblPFlash), 3)
            Dim hFlash As Double = Math.Round(objPerfDll.Enthalpy_L_("R744", dblTFlash), 2)
            ' Saturated vapour at the flash tank pressure (the engine holds R744).
            Dim hHP As Double = Math.Round(objPerfDll.E_P_Dew(dblPFlash), 2)
            Dim dblTSuctionMT As Double = dblTe_MT + EvapSuperHeat
            Dim dblPLT As Double = objPerfDll.P_Dew_("R744", dblTe)
            Dim dblPMT As Double = objPerfDll.P_Dew_("R744", dblTe_MT)

            ' Mass balance of the flash tank: MT load flow, LT flow and the flash gas that
            ' expanding the gas cooler outlet (h2a) to the tank leaves.
            Dim hLineMT As Double = objPerfDll.E_tp(dblTSuctionMT, dblPMT, "R744")
            Dim dblMledr As Double = dblDesignLoad / (hLineMT - hFlash)
            Dim dblMTotal As Double = (dblMledr + tmpMeLT) * (hFlash - hHP) / (lstMTh2a_Booster(0) - hHP)
            Dim dblMFlashGas As Double = dblMTotal - tmpMeLT - dblMledr
            Dim hLTDischarge As Double = objPerfDll.E_tp(tmpLTWtDLT, dblPMT, "R744")
            Dim hMix As Double = (dblMFlashGas * hHP + dblMledr * hLineMT + tmpMeLT * hLTDischarge) / dblMTotal
            tmpNewRG = objPerfDll.T_pe(dblPMT, hMix, "R744") + dblNonUsefulSH_MT
            tmpMTSuperheat = tmpNewRG - dblTe_MT
            Mlte = tmpMeLT
            Mmte = dblMledr
            Mbp = dblMFlashGas
            dblBiPassRatio = Math.Round(dblMFlashGas / dblMTotal, 3)

            lstOptimumPressure.Clear()
            lstMTGasCooler_Booster.Clear()
            lstT2a_Booster.Clear()
            lstTransMdot_Booster.Clear()
            lstTransPower_Booster.Clear()
            For intBin As Integer = 0 To lstIntBinHours.Count - 1
                ' Gas cooler outlet: bin temperature plus its approach, floored at dblMinCond.
                tmpMTGasCooler = Math.Max(lstIntMidPtCondTemp(intBin) + lstCondDeltaT(intBin), dblMinCond)
                lstMTGasCooler_Booster.Add(tmpMTGasCooler)
                lstT2a_Booster.Add(tmpNewRG)
                tmpOptimumPressure = If(OptimumPressureAsInput, dblOptimumPressure, CalculateOptimalP(dblTe_MT, tmpMTGasCooler, dblTSuctionMT, lstdblCompPow_BoosterMT, lstDblMassFlow_BoosterMT))
                lstOptimumPressure.Add(tmpOptimumPressure)
                lstTransMdot_Booster.Add(CalculateTransMdot(dblTe_MT, tmpMTGasCooler, 18 + dblTe_MT, tmpNewRG))
                Dim dblBinPower As Double = CalculateTransPower(dblTe_MT, tmpMTGasCooler, tmpOptimumPressure)
                lstTransPower_Booster.Add(dblBinPower)
                dblTotal += dblBinPower * lstIntBinHours(intBin)
            Next

            ' Loading: compressor flow at the design gas cooler temperature against the flow needed.
            tmpMTGasCooler = dblGasCooler
            tmpTransLoaded = CalculateTransLoaded(dblTe_MT, dblGasCooler, 18 + dblTe_MT, tmpNewRG, dblMledr / dblMTotal, hLineMT - hFlash)
            tmpTransLoaded = (tmpTransLoaded - dblMTotal) / dblMTotal * 100
            Return Math.Round(dblTotal / 1000 / 1000, 3)
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Parallel-compression twin of CalcGraphParameters_BoosterPSS: copies the arguments into the
    ''' fields as that function does for MT, keeps the PC rows in PC_BaseCompressorCoeffData, runs the
    ''' MT passes and adds the annual power of the parallel compressors, which take the flash gas
    ''' from the flash tank (suction dblTeForPCComp) to the gas cooler pressure. Returns the MT plus
    ''' PC annual power rounded to 1 decimal, or Nothing when a step throws.
    ''' </summary>
    Public Function CalcGraphParameters_BoosterPSS_PC(ByVal _dblDesignLoad As Double, ByVal _strSystem As String, ByVal _strRef As String, ByVal _strAppTemp As String, ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double, ByVal _Subcooling As Double,
                                                      ByVal _sprHeat As Double, ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double, ByVal _egf As Double,
                                                      ByVal _condFanPwr As Double, ByVal _pumpPwr As Double, ByVal _NonUsefulSH As Double, ByVal _SubCritical As Double, ByVal _TransCritical As Double, ByVal _GasCooler As Double, ByVal _FlashTankP As Double, ByVal ArrBinHrs() As String, ByVal ArrBaseCompressorCoeffData() As String) As String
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
            dblNonUsefulSH_PC = _NonUsefulSH
            dblSC = _Subcooling
            CompSuperHeat = _sprHeat
            EvapSuperHeat = _usrevapSuperHeat
            dblRG = 65
            PC_BaseCompressorCoeffData = ArrBaseCompressorCoeffData

            Fill_BoosterCalMTh2a()
            Dim dblMTPower As Double = Fill_BoosterCalMTh2a_tmp("pc")
            tmpNewRGForPC = tmpNewRG

            Dim dblPCTotal As Double = 0
            lstTransPower_Booster_PC.Clear()
            lstOptimumPressurePC.Clear()
            For intBin As Integer = 0 To lstIntBinHours.Count - 1
                tmpOptimumPressurePC = lstOptimumPressure(intBin)
                lstOptimumPressurePC.Add(tmpOptimumPressurePC)
                Dim dblBinPower As Double = CalculateTransPower(dblTeForPCComp, lstMTGasCooler_Booster(intBin), tmpOptimumPressurePC, True)
                lstTransPower_Booster_PC.Add(dblBinPower)
                dblPCTotal += dblBinPower * lstIntBinHours(intBin)
            Next
            dblOptimumPressurePC = tmpOptimumPressurePC
            Return Math.Round(dblMTPower + dblPCTotal / 1000 / 1000, 1).ToString()
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' CO2 enthalpy at the gas cooler outlet (tmpMTGasCooler) at the given pressure: saturated liquid
    ''' when both are subcritical, otherwise the enthalpy at that temperature and pressure.
    ''' </summary>
    Public Function GetGasCoolerOutletEnthalpy(ByVal Pressure As Double) As Double
        If tmpMTGasCooler < co2CriticalTemperature AndAlso Pressure < co2CriticalPressure Then
            Return objPerfDll.Enthalpy_L_("R744", tmpMTGasCooler)
        End If
        Return objPerfDll.E_tp(tmpMTGasCooler, Pressure, "R744")
    End Function

#End Region

#Region "Helpers"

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
