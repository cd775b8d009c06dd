' Computes medium-temperature CO2 compressor performance from per-model polynomial records in
' MT_BaseCompressorCoeffData. Each pipe-delimited record holds the unit count in field 0, a label
' in field 1, power coefficients in fields 14–23 and mass-flow coefficients in fields 25–34. Both
' functions evaluate the same cubic in Te and a pressure, scale flow by a ratio of specific
' volumes, and multiply by unit count. CalculateTransLoaded_Revised returns total rack mass flow
' and can fill MT_ModelDetails with per-model rows. CalcOptimalPressureAndMTRGT iterates the mixed
' suction temperature and returns a capacity-to-power ratio. Both read and write class-level state
' such as tmpAdjMdot, MTAdjDischargeEnthalpy and the heat-reclaim inputs and outputs.
Imports CommonUtility
Imports DataAccessLayer.CoreLayer


Partial Public Class clsPSSTACCalculation


#Region "Variable Declaration "

#Region "Variable Declaration - Medium Temp Compressor"

#End Region

#Region "Variable Declaration - Liguid Flash INJ"


    ''Start: CO2 simulation 
    ''End: CO2 simulation

#End Region

    ''Start: Subcritical CO2 Build

    ''End: Subcritical CO2 Build

#End Region

    ''' <summary>
    ''' Sums mass flow over every compressor record and splits it into bypass and evaporator flow.
    ''' It then derives, per record, energy transferred, power and discharge temperature. It returns
    ''' the count-weighted total flow, and with addValuesInList it also stores per-model rows and
    ''' weighted discharge values.
    ''' </summary>
    Public Function CalculateTransLoaded_Revised(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal MT_enthalpy As Double, ByVal addValuesInList As Boolean, ByVal optimalPressureBasedOnBestEER As Double, ByVal IsPC As Boolean) As Double

        Dim tmpPgasB As Double
        Dim compMassFlow As Integer = 0
        Dim sContent As String = String.Empty
        Dim MTPower, DisTemp, MTDischargeTemp, MTWtMassFlow, TotalMTWtMassFlow, h_dis_MT, NewRG_Suc, Pe_Vol, Pe_Dew, h_fg_dash As Double
        Dim tmpOptimumPressure, tmpPressure As Double
        Dim j As Integer
        Dim dblBoosterMassFlowMT, Energy_Transferred_MT As Double

        Try
            tmpPgasB = Te

            ' The dew pressure at Te is the common suction pressure for both specific volumes and
            ' for h_fg_dash.
            Pe_Dew = CommonUtility.objPerfDll.P_Dew_("R744", Te)
            ' NewRG_Suc / Pe_Vol rescales polynomial flow from superheat RG to NewRG at the same
            ' pressure; for example, volumes 0.020 and 0.025 give a factor of 0.8.
            NewRG_Suc = CommonUtility.objPerfDll.SuperHeatVolume(RG, Pe_Dew)
            Pe_Vol = CommonUtility.objPerfDll.SuperHeatVolume(NewRG, Pe_Dew)

            h_fg_dash = CommonUtility.objPerfDll.E_tp(NewRG, Pe_Dew, "R744")
            TotalMTWtMassFlow = 0.0
            h_dis_MT = 0.0
            MTPower = 0.0
            MTCompPowerTotal = 0.0
            ' Cleared on every call, even when addValuesInList is False, so no rows from an
            ' earlier pressure remain.
            MT_ModelDetails.Clear()
            dblBoosterMassFlowMT = 0.0


            ''Medium Temp Comp - considering updated simulation sheet values
            For j = 0 To MT_BaseCompressorCoeffData.Length - 1

                ' Uses the user pressure when OptimumPressureAsInput is set, otherwise the
                ' caller's EER-based value. The second loop reuses tmpPressure as it is left here.
                If OptimumPressureAsInput = True Then
                    tmpOptimumPressure = dblOptimumPressure
                Else
                    tmpOptimumPressure = optimalPressureBasedOnBestEER
                End If

                tmpPressure = tmpOptimumPressure
                ' Cubic c25 + c26·Te + c27·P + c28·Te² + c29·Te·P + c30·P² + c31·Te³ + c32·P·Te² +
                ' c33·Te·P² + c34·P³, scaled by the volume ratio and by the count in field 0, so a
                ' zero count adds nothing.
                dblBoosterMassFlowMT = dblBoosterMassFlowMT + (MT_BaseCompressorCoeffData(j).Split("|")(25) + MT_BaseCompressorCoeffData(j).Split("|")(26) * Te + MT_BaseCompressorCoeffData(j).Split("|")(27) * tmpPressure + MT_BaseCompressorCoeffData(j).Split("|")(28) * Te ^ 2 + MT_BaseCompressorCoeffData(j).Split("|")(29) * Te * tmpPressure + MT_BaseCompressorCoeffData(j).Split("|")(30) * tmpPressure ^ 2 + MT_BaseCompressorCoeffData(j).Split("|")(31) * Te ^ 3 + MT_BaseCompressorCoeffData(j).Split("|")(32) * tmpPressure * Te ^ 2 + MT_BaseCompressorCoeffData(j).Split("|")(33) * Te * tmpPressure ^ 2 + MT_BaseCompressorCoeffData(j).Split("|")(34) * tmpPressure ^ 3) * (NewRG_Suc / Pe_Vol) * CInt(MT_BaseCompressorCoeffData(j).Split("|")(0))
            Next

            ' x_ft is a percent split of flow into Mbp; under IsPC, TotalFlowRatePC joins the
            ' total before the split and is taken back out of Mbp. For example, flow 100, x_ft 20
            ' and tmpAdjMdot 5 give Mbp 20 and M_dot_mte 75; adding TotalFlowRatePC 10 under IsPC
            ' gives Mbp 12 and M_dot_mte 83.
            If IsPC Then
                Mbp = ((dblBoosterMassFlowMT + TotalFlowRatePC) * x_ft / 100) - TotalFlowRatePC ''from OMT - 19 TO OMT -22
                M_dot_mte = ((dblBoosterMassFlowMT + TotalFlowRatePC) * (1 - (x_ft / 100))) - tmpAdjMdot 'tmpAdjMdot - MT Pumped fluid
            Else
                Mbp = dblBoosterMassFlowMT * x_ft / 100
                M_dot_mte = dblBoosterMassFlowMT - Mbp - tmpAdjMdot
            End If

            For j = 0 To MT_BaseCompressorCoeffData.Length - 1

                ' Both lists are rebuilt for each record, in the same term order as the cubic
                ' above.
                lstDblMassFlow_BoosterMT.Clear()
                lstdblCompPow_BoosterMT.Clear()
                For i As Integer = 25 To 34
                    lstDblMassFlow_BoosterMT.Add(MT_BaseCompressorCoeffData(j).Split("|")(i))
                Next


                For i As Integer = 14 To 23
                    lstdblCompPow_BoosterMT.Add(MT_BaseCompressorCoeffData(j).Split("|")(i))
                Next

                DisTemp = 0.0

                DisTemp = lstDblMassFlow_BoosterMT(0) + lstDblMassFlow_BoosterMT(1) * Te + lstDblMassFlow_BoosterMT(2) * tmpPressure + lstDblMassFlow_BoosterMT(3) * Te ^ 2 + lstDblMassFlow_BoosterMT(4) * Te * tmpPressure + lstDblMassFlow_BoosterMT(5) * tmpPressure ^ 2 + lstDblMassFlow_BoosterMT(6) * Te ^ 3 + lstDblMassFlow_BoosterMT(7) * tmpPressure * Te ^ 2 + lstDblMassFlow_BoosterMT(8) * Te * tmpPressure ^ 2 + lstDblMassFlow_BoosterMT(9) * tmpPressure ^ 3
                DisTemp = DisTemp
                ' DisTemp holds the per-unit mass flow at this point; the count is applied only
                ' after the enthalpy share below.
                DisTemp = DisTemp * NewRG_Suc / Pe_Vol

                If CInt(MT_BaseCompressorCoeffData(j).Split("|")(0)) = 0 Then
                    h_dis_MT = 0
                Else
                    ' Gives one unit's share of evaporator flow: M_dot_mte 75 with a unit flow of
                    ' 30 out of a total of 100 gives 22.5, which is then multiplied by
                    ' MT_enthalpy.
                    MTWtMassFlow = M_dot_mte * (DisTemp / dblBoosterMassFlowMT)
                    h_dis_MT = MTWtMassFlow * MT_enthalpy

                End If

                ''Annexure New Formulae
                Energy_Transferred_MT = DisTemp * (h_fg_dash - GetGasCoolerOutletEnthalpy(tmpPressure))
                ' Energy is per-unit flow times the drop from h_fg_dash to the gas cooler outlet
                ' enthalpy at tmpPressure, then scaled by count; DisTemp is scaled by count next.
                Energy_Transferred_MT = Energy_Transferred_MT * CInt(MT_BaseCompressorCoeffData(j).Split("|")(0))
                DisTemp = DisTemp * CInt(MT_BaseCompressorCoeffData(j).Split("|")(0))

                MTPower = lstdblCompPow_BoosterMT(0) + lstdblCompPow_BoosterMT(1) * Te + lstdblCompPow_BoosterMT(2) * tmpPressure + lstdblCompPow_BoosterMT(3) * Te ^ 2 + lstdblCompPow_BoosterMT(4) * Te * tmpPressure + lstdblCompPow_BoosterMT(5) * tmpPressure ^ 2 + lstdblCompPow_BoosterMT(6) * Te ^ 3 + lstdblCompPow_BoosterMT(7) * tmpPressure * Te ^ 2 + lstdblCompPow_BoosterMT(8) * Te * tmpPressure ^ 2 + lstdblCompPow_BoosterMT(9) * tmpPressure ^ 3
                MTPower = MTPower * CInt(MT_BaseCompressorCoeffData(j).Split("|")(0))

                ' A zero count skips calcCO2DischargeTemp, whose power and flow inputs are
                ' per-unit values found by dividing by the count.
                If CInt(MT_BaseCompressorCoeffData(j).Split("|")(0)) = 0 Then
                    MTDischargeTemp = 0.0
                Else
                    MTDischargeTemp = calcCO2DischargeTemp(Te, NewRG, MTPower / CInt(MT_BaseCompressorCoeffData(j).Split("|")(0)), DisTemp / CInt(MT_BaseCompressorCoeffData(j).Split("|")(0)), tmpOptimumPressure)
                End If

                ' Values alternate with pipes, so after Split the fields are: 0 label, 1 energy, 2
                ' power, 3 count-weighted flow, 4 h_dis_MT, 5 count, 6 discharge temperature, and
                ' 7 MTAdjDischargeEnthalpy as it stands after the call above.
                Dim strMTDetails(14) As String
                strMTDetails(0) = MT_BaseCompressorCoeffData(j).Split("|")(1)
                strMTDetails(1) = "|"
                strMTDetails(2) = Energy_Transferred_MT
                strMTDetails(3) = "|"
                strMTDetails(4) = MTPower
                strMTDetails(5) = "|"
                strMTDetails(6) = DisTemp
                strMTDetails(7) = "|"
                strMTDetails(8) = h_dis_MT
                strMTDetails(9) = "|"
                strMTDetails(10) = CInt(MT_BaseCompressorCoeffData(j).Split("|")(0))
                strMTDetails(11) = "|"
                strMTDetails(12) = MTDischargeTemp
                strMTDetails(13) = "|"
                strMTDetails(14) = MTAdjDischargeEnthalpy
                sContent = strMTDetails(0) & strMTDetails(1) & strMTDetails(2) & strMTDetails(3) & strMTDetails(4) & strMTDetails(5) & strMTDetails(6) & strMTDetails(7) & strMTDetails(8) & strMTDetails(9) & strMTDetails(10) & strMTDetails(11) & strMTDetails(12) & strMTDetails(13) & strMTDetails(14)


                If addValuesInList Then
                    MT_ModelDetails.Add(sContent)
                End If

                ' Both totals add count-weighted values, so they cover every unit in the rack.
                TotalMTWtMassFlow = TotalMTWtMassFlow + DisTemp
                MTCompPowerTotal = MTCompPowerTotal + MTPower

            Next


            If addValuesInList Then
                MTWtDLT = 0.0
                ' Averages field 7 weighted by field 3: flows 60 and 40 at 450 and 470 give 458.
                ' The result is an enthalpy kept in h_mt_wt_dis_adj; T_pe then converts it to a
                ' temperature, rounded to one decimal in MTWtDLT.
                For intMTWtDLT As Integer = 0 To MT_ModelDetails.Count - 1
                    'Wt. Avg DLT
                    MTWtDLT = MTWtDLT + (MT_ModelDetails(intMTWtDLT).Split("|")(3) * MT_ModelDetails(intMTWtDLT).Split("|")(7) / TotalMTWtMassFlow)
                Next


                h_mt_wt_dis_adj = MTWtDLT

                MTWtDLT = Format(objPerfDll.T_pe(tmpPressure, h_mt_wt_dis_adj, strRef), "0.0")
            End If

            ' Set only on success; after a caught exception the function returns the Double
            ' default of 0.
            CalculateTransLoaded_Revised = TotalMTWtMassFlow


        Catch ex As Exception
            ErrorManager.clsErrorHandler.LogError(ex)
        End Try
    End Function

    ''' <summary>
    ''' Iterates MT suction temperature, then sums MT power and capacity and returns EER, with heat
    ''' reclaim when pumpPower is nonzero. An exception is logged and makes it return 0.
    ''' </summary>
    Public Function CalcOptimalPressureAndMTRGT(ByVal Te As Double, ByVal Tgas As Double, ByVal MT_enthalpy As Double, ByVal h_ft_l As Double, ByVal h_ft_v As Double, ByRef tmpPgasB As Double, ByVal h_mte_suc As Double, ByVal tmpPe As Double, ByVal tmpvRG As Double, ByVal isAEER As Boolean) As Double

        Dim j As Integer = 1
        Try
            Dim MTPower, h_dis_MT, Q_mt, TMTWtMassFlow, MTCompPowerTotal, DisTemp, sp_vol_MT, h_mte_l As Double
            Dim h_mte_suc_mix, DischargeEnthalpy_HR, mdot_mte, Mbp_MT, TotalMTExpValveFlashGas, s_fT_mt, PressureOfMTRecvFromSubcooler, u, tmp_h_mt_wt_dis_adj, tmpTotalMTWtMassFlow As Double
            ' '' Pgas if its less than its critical value save for Pc and greaater then saved to PGasB
            If Tgas < co2CriticalTemperature Then
                ''It's a subcritcal condition & OPtimal pressure is not a input from the user then 
                If OptimumPressureAsInput = False Then
                    ' When the gas temperature is subcritical and no user pressure is given, the
                    ' pressure becomes the CO2 dew pressure at Tgas, rounded to two decimals and
                    ' passed back through ByRef.
                    tmpPgasB = Math.Round(objPerfDll.P_Dew_("R744", Tgas), 2)
                End If
            End If

            tmpTotalMTWtMassFlow = 0.0
            h_mte_l = 0.0

            ' Below both critical limits, the leaving liquid is taken as saturated liquid at Tgas;
            ' otherwise its enthalpy comes from temperature and pressure.
            If Tgas < co2CriticalTemperature And tmpPgasB < co2CriticalPressure Then

                h_mte_l = Math.Round(objPerfDll.Enthalpy_L_("R744", Tgas), 2)
            Else
                h_mte_l = Math.Round(objPerfDll.E_tp(Tgas, tmpPgasB, "R744"), 2)

            End If


            ''S"= (L" - L2′) / (L1 - L2′) x 100%
            s_fT_mt = ((h_mte_l - h_ft_l) / (h_ft_v - h_ft_l)) * 100

            ''Medium Temp suction temperature (evaporating temp + superheat + Non Useful Super Heat)
            Dim tmpDisTemp As Object = dblTe_MT + dbleevapSuperHeat + dblNonUsefulSH_MT
            ' The 0.1 tolerance applies to suction temperature; the -999 start value forces at
            ' least one pass.
            Dim tmpP_D As Double = 0.1
            Dim tmpP_D_Temp As Double = -999


            ' Fixed-point iteration: each pass evaluates flow at the specific volume of the
            ' guessed suction temperature, mixes the stream enthalpies, and takes the resulting
            ' temperature at tmpPe as the next guess.
            While Math.Abs(tmpP_D_Temp - tmpDisTemp) > tmpP_D
                'Calculate Medium Temp Specific volume

                sp_vol_MT = CommonUtility.objPerfDll.SuperHeatVolume(tmpDisTemp, tmpPe)

                tmpTotalMTWtMassFlow = 0.0
                For i As Integer = 0 To MT_BaseCompressorCoeffData.Length - 1

                    ''Since Medium Temp compressor simulation sheet values are same for Booster. Hence there is no need to change the code for Medium. 
                    tmpTotalMTWtMassFlow = tmpTotalMTWtMassFlow + (MT_BaseCompressorCoeffData(i).Split("|")(25) + MT_BaseCompressorCoeffData(i).Split("|")(26) * Te + MT_BaseCompressorCoeffData(i).Split("|")(27) * tmpPgasB + MT_BaseCompressorCoeffData(i).Split("|")(28) * Te ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(29) * Te * tmpPgasB + MT_BaseCompressorCoeffData(i).Split("|")(30) * tmpPgasB ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(31) * Te ^ 3 + MT_BaseCompressorCoeffData(i).Split("|")(32) * tmpPgasB * Te ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(33) * Te * tmpPgasB ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(34) * tmpPgasB ^ 3) * (tmpvRG / sp_vol_MT) * CInt(MT_BaseCompressorCoeffData(i).Split("|")(0))
                Next
                ' s_fT_mt is the percent position of h_mte_l between h_ft_l and h_ft_v. For
                ' example, 250 between 200 and 430 gives about 21.7%, and that share of flow goes
                ' to Mbp_MT.
                Mbp_MT = tmpTotalMTWtMassFlow * s_fT_mt / 100
                mdot_mte = tmpTotalMTWtMassFlow - Mbp_MT - tmpAdjMdot
                ' Mass-weighted mix: Mbp_MT 20 at 430, mdot_mte 75 at 400 and tmpAdjMdot 5 at 450
                ' give (8600 + 30000 + 2250) / 100 = 408.5.
                h_mte_suc_mix = (Mbp_MT * h_ft_v + mdot_mte * h_mte_suc + tmpAdjMdot * h_lt_wt_dis_adj) / tmpTotalMTWtMassFlow
                tmpP_D_Temp = objPerfDll.T_pe(tmpPe, h_mte_suc_mix, "R744")

                ' On a miss, the new temperature becomes the guess and -999 keeps the loop
                ' running. On a hit, the loop ends with tmpDisTemp still holding the previous
                ' guess, within 0.1 of the new value.
                If Math.Abs(tmpP_D_Temp - tmpDisTemp) > tmpP_D Then
                    tmpDisTemp = tmpP_D_Temp
                    tmpP_D_Temp = -999
                End If

                ' Ends the loop once the guess rises past 200.
                If tmpDisTemp > 200 Then
                    Exit While
                End If

            End While

            ' The AEER result goes to its own field, so the two suction temperatures do not
            ' overwrite each other.
            If isAEER Then
                tmpNewRGForAEER = tmpDisTemp
            Else
                tmpNewRG = tmpDisTemp
            End If


            h_dis_MT = 0
            MTCompPowerTotal = 0
            Q_mt = 0
            tmp_h_mt_wt_dis_adj = 0

            ' Repeats the per-record evaluation with tmpPgasB and the sp_vol_MT from the last
            ' iteration pass.
            For i As Integer = 0 To MT_BaseCompressorCoeffData.Length - 1


                DisTemp = 0.0
                DisTemp = (MT_BaseCompressorCoeffData(i).Split("|")(25) + MT_BaseCompressorCoeffData(i).Split("|")(26) * Te + MT_BaseCompressorCoeffData(i).Split("|")(27) * tmpPgasB + MT_BaseCompressorCoeffData(i).Split("|")(28) * Te ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(29) * Te * tmpPgasB + MT_BaseCompressorCoeffData(i).Split("|")(30) * tmpPgasB ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(31) * Te ^ 3 + MT_BaseCompressorCoeffData(i).Split("|")(32) * tmpPgasB * Te ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(33) * Te * tmpPgasB ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(34) * tmpPgasB ^ 3)

                DisTemp = DisTemp
                DisTemp = DisTemp * tmpvRG / sp_vol_MT

                If CInt(MT_BaseCompressorCoeffData(i).Split("|")(0)) = 0 Then
                    h_dis_MT = 0.0
                Else
                    ' Per-unit share of mdot_mte times MT_enthalpy; Q_mt then multiplies it by
                    ' count to get this model's capacity.
                    TMTWtMassFlow = mdot_mte * (DisTemp / tmpTotalMTWtMassFlow)
                    h_dis_MT = TMTWtMassFlow * MT_enthalpy
                End If

                DisTemp = DisTemp * CInt(MT_BaseCompressorCoeffData(i).Split("|")(0))

                MTPower = (MT_BaseCompressorCoeffData(i).Split("|")(14) + MT_BaseCompressorCoeffData(i).Split("|")(15) * Te + MT_BaseCompressorCoeffData(i).Split("|")(16) * tmpPgasB + MT_BaseCompressorCoeffData(i).Split("|")(17) * Te ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(18) * Te * tmpPgasB + MT_BaseCompressorCoeffData(i).Split("|")(19) * tmpPgasB ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(20) * Te ^ 3 + MT_BaseCompressorCoeffData(i).Split("|")(21) * tmpPgasB * Te ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(22) * Te * tmpPgasB ^ 2 + MT_BaseCompressorCoeffData(i).Split("|")(23) * tmpPgasB ^ 3)
                MTPower = MTPower * CInt(MT_BaseCompressorCoeffData(i).Split("|")(0))

                MTCompPowerTotal = MTCompPowerTotal + MTPower
                Q_mt = Q_mt + (h_dis_MT * CInt(MT_BaseCompressorCoeffData(i).Split("|")(0)))

                PressureOfMTRecvFromSubcooler = 0.0
                TotalMTExpValveFlashGas = 0.0

                ' Heat-reclaim work runs only with nonzero pump power and a nonzero count, which
                ' also keeps the per-unit divisions off zero.
                If clsHeatReclaimInputsFromBL.pumpPower <> 0 AndAlso CInt(MT_BaseCompressorCoeffData(i).Split("|")(0)) <> 0 Then

                    ' After this call, MTAdjDischargeEnthalpy is weighted by count-weighted flow
                    ' over total flow and added into the mixed discharge enthalpy.
                    PressureOfMTRecvFromSubcooler = calcCO2DischargeTemp(Te, tmpDisTemp, MTPower / CInt(MT_BaseCompressorCoeffData(i).Split("|")(0)), DisTemp / CInt(MT_BaseCompressorCoeffData(i).Split("|")(0)), tmpPgasB)
                    'get MTAdjEnthalpy
                    tmp_h_mt_wt_dis_adj = tmp_h_mt_wt_dis_adj + (DisTemp * MTAdjDischargeEnthalpy / tmpTotalMTWtMassFlow)

                End If
            Next

            ' DischargeEnthalpy_HR keeps the mixed enthalpy before tmp_h_mt_wt_dis_adj is replaced
            ' by its temperature at tmpPgasB. The flash-gas term is total flow times the drop from
            ' that enthalpy to h_mte_l.
            If (clsHeatReclaimInputsFromBL.pumpPower <> 0) Then
                DischargeEnthalpy_HR = tmp_h_mt_wt_dis_adj
                tmp_h_mt_wt_dis_adj = Format(objPerfDll.T_pe(tmpPgasB, tmp_h_mt_wt_dis_adj, strRef), "0.00")
                TotalMTExpValveFlashGas = tmpTotalMTWtMassFlow * (DischargeEnthalpy_HR - h_mte_l)


                If isAEER = False Then

                    HeatReclaimEnabled(tmpTotalMTWtMassFlow, tmpPgasB, tmp_h_mt_wt_dis_adj, TotalMTExpValveFlashGas, False, 0)

                    ' Reclaimed heat, read after the call above, counts at HxEfficiency percent,
                    ' and pump power joins the denominator. For example, EvapCapLT 50, Q_mt 150,
                    ' QgcDashHR 40 at 80%, and powers 20 + 60 + 2 give 232 / 82 ≈ 2.83.
                    u = ((EvapCapLT + Q_mt) + (clsHeatReclaimOutputFromBL.QgcDashHR * (clsHeatReclaimInputsFromBL.HxEfficiency / 100))) / (tmpSubPower + MTCompPowerTotal + clsHeatReclaimInputsFromBL.pumpPower)
                Else
                    HeatReclaimEnabledForAEER(tmpTotalMTWtMassFlow, tmpPgasB, tmp_h_mt_wt_dis_adj, TotalMTExpValveFlashGas, False, 0)

                    u = ((EvapCapLT + Q_mt) + (clsHeatReclaimOutputFromBL.QgcDashHR * (clsHeatReclaimInputsFromBL.HxEfficiency / 100))) / (tmpSubPower + MTCompPowerTotal + clsHeatReclaimInputsFromBL.pumpPower)
                End If

            Else
                ' Without reclaim, EvapCapLT 50, Q_mt 150, tmpSubPower 20 and MT power 60 give 200
                ' / 80 = 2.5.
                u = ((EvapCapLT + Q_mt)) / (tmpSubPower + MTCompPowerTotal)
            End If

            Return u

        Catch ex As Exception
            ErrorManager.clsErrorHandler.LogError(ex)
        End Try
    End Function

End Class
