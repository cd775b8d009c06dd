' Power, efficiency and emissions figures for clsTACLogic, kept as private members that share
' state through class fields and per-bin lists, where index i in each list refers to the same bin.
' The vapor-injection steps run in dependency order: economizer load and economizer vapor enthalpy
' give the injection mass flow, which gives injected power, then the power ratio, adjusted power
' and lstNetEER. Annual figures start from CalculateACOP, which turns the bin-weighted EER into
' ACOP and also sets dblMechSCLoadLT and, for booster LT, the CO2 values that GetFanPumpPower and
' GetPeakPower read later. Each member catches and discards its own exceptions, so a failure shows
' up as 0 or as a shortened list instead of an error. ClearAllLists resets inputs and lists
' between passes.
Imports System.Math

Partial Public Class clsTACLogic

#Region "Private Functions For VI Calculation"


    ''' <summary>
    ''' Appends one base power per compressor bin, compressor power minus both injection terms;
    ''' lstPmdoti0_VI and lstPmdotc_VI must hold an entry for every index of lstdblCompPow, or the
    ''' loop stops at the first missing one. Example: power 10, Pmdoti0 2, Pmdotc 1 gives 7.
    ''' </summary>
    Private Function CalculatePfactor_VI() As Double
        Dim dblPfac_VI As Double
        Try
            For i = 0 To lstdblCompPow.Count - 1
                dblPfac_VI = Math.Round((lstdblCompPow(i) - lstPmdoti0_VI(i) - lstPmdotc_VI(i)), 3)
                lstPfactor_VI.Add(dblPfac_VI)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try


    End Function

    ''' <summary>
    ''' For each bubble point, derives the economizer saturation temperature, its pressure, a
    ''' superheated vapor temperature and that vapor's enthalpy. The four lists are read back by
    ''' index right after each Add, so they must start empty (ClearAllLists empties them).
    ''' </summary>
    Private Function CalculatehVO_VI() As Double
        Dim dblSatPress_VI_VO As Double, dblEconSuperHeat_VI As Double, dblSatAbsV_VI_VO As Double, dblVOTempI_VI As Double
        Dim dblTempOut_VI_HCVO As Double, dblEnthlpy_VI_VO As Double
        Try
            For i = 0 To lstDblBubblePtTemp.Count - 1

                dblSatAbsV_VI_VO = lstDblBubblePtTemp(i) - dblSC
                ' Bubble point minus (bubble point minus dblSC) leaves dblSC, so the economizer
                ' temperature is dblSC - 10 whatever the bubble point is. Example: bubble 40,
                ' dblSC 5 gives 35, then 5, then -5.
                dblVOTempI_VI = lstDblBubblePtTemp(i) - dblSatAbsV_VI_VO
                dblEconSuperHeat_VI = dblVOTempI_VI - 10.0
                lstEconT_VI.Add(dblEconSuperHeat_VI)
                ' The temperature is rounded to a whole number before the pressure lookup, and
                ' Math.Round rounds halves to even, so -5.5 becomes -6.
                dblSatPress_VI_VO = Math.Round(objclsrefprop.SaturationPressure(Math.Round(lstEconT_VI(i)), 2, strUnits, "A"), 2)
                lstEconP_VI.Add(dblSatPress_VI_VO)
                dblTempOut_VI_HCVO = dblEconSuperHeat_VI + EvapSuperHeat
                lstVOTemp_VI.Add(dblTempOut_VI_HCVO)
                dblEnthlpy_VI_VO = Math.Round(objclsrefprop.SuperHeatEnthalpy(lstVOTemp_VI(i), lstEconP_VI(i), strUnits, ""), 3)
                lsthVO_VI.Add(dblEnthlpy_VI_VO)

            Next

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Injection mass flow per bin is economizer load divided by (vapor enthalpy minus
    ''' lstDesiredSC), so CalculateEconLoad_VI and CalculatehVO_VI must have run first. An equal
    ''' pair of values divides by zero and stores Infinity or NaN instead of failing.
    ''' </summary>
    Private Function CalculateInjMF_VI() As Double
        Dim dblInjMF_VI As Double
        Try
            For i = 0 To lsthVO_VI.Count - 1
                dblInjMF_VI = Math.Round(lstEcondLoad_VI(i) / (lsthVO_VI(i) - lstDesiredSC(i)), 3)
                lstInjMF_VI.Add(dblInjMF_VI)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Clears lstEcondLoad_VI so each call replaces the loads. The loop length comes from
    ''' lstVOTempI_VI while the body indexes lstDblBubblePtTemp, lstDesiredSC and
    ''' lstAdjustedMassFlow, so those need at least as many entries.
    ''' </summary>
    Private Function CalculateEconLoad_VI() As Double
        lstEcondLoad_VI.Clear()
        TotalEconLoad = 0
        Dim dblSatAbsV_VI_Econ As Double, dblPiPoint_VI_Econ_2sec As Double
        Dim dblEnthliq As Double = 0
        Try
            For i = 0 To lstVOTempI_VI.Count - 1

                dblSatAbsV_VI_Econ = lstDblBubblePtTemp(i) - dblSC
                ' As in CalculatehVO_VI, this reduces to dblSC, so every bin looks up the
                ' saturated liquid enthalpy at the same temperature.
                dblPiPoint_VI_Econ_2sec = lstDblBubblePtTemp(i) - dblSatAbsV_VI_Econ
                ' lsthLiq_VI is appended but not cleared here, so lsthLiq_VI(i) on the next line
                ' is the value just added only when the list started empty.
                lsthLiq_VI.Add(Math.Round(objclsrefprop.SaturationEnthalpy(dblPiPoint_VI_Econ_2sec, 1, strUnits), 3))


                ' TotalEconLoad holds only the current bin's load, not a running sum. Example:
                ' desired 120, liquid 100, mass flow 50 gives 1000.
                TotalEconLoad = Math.Round((lstDesiredSC(i) - lsthLiq_VI(i)) * lstAdjustedMassFlow(i), 3)

                lstEcondLoad_VI.Add(TotalEconLoad)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Injected power per bin is 0.29307112 times injection mass flow times the enthalpy rise from
    ''' lsthVO_VI to lsth2sOther_VI, so CalculateInjMF_VI must run first.
    ''' </summary>
    Private Function CalculatePmdoti_VI() As Double
        Dim dblPmdoti_VI As Double
        Try

            For i = 0 To lsthVO_VI.Count - 1
                dblPmdoti_VI = Math.Round(0.29307112 * lstInjMF_VI(i) * (lsth2sOther_VI(i) - lsthVO_VI(i)), 3)
                lstPmdoti_VI.Add(dblPmdoti_VI)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Ratio of the rebuilt total (base plus both injection terms) to compressor power. Example:
    ''' base 7, Pmdoti 3, Pmdotc 1, power 10 gives 1.1. Zero compressor power stores Infinity or
    ''' NaN.
    ''' </summary>
    Private Function CalculatePRatio_VI() As Double
        Dim dblFac_VI_PRat As Double, dblmdOti_VI_PRat As Double

        Try
            For i = 0 To lstdblCompPow.Count - 1
                dblFac_VI_PRat = Math.Round((lstPfactor_VI(i) + lstPmdoti_VI(i) + lstPmdotc_VI(i)), 3)
                dblmdOti_VI_PRat = Math.Round(dblFac_VI_PRat / lstdblCompPow(i), 3)
                lstPRatio_VI.Add(dblmdOti_VI_PRat)
            Next

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Scales the base power by the ratio and adds the injection terms back. Continuing the
    ''' example: 7 * 1.1 + 3 + 1 gives 11.7.
    ''' </summary>
    Private Function CalculatePowerAdj_VI() As Double
        Dim dblPowerAdj_VI As Double
        Try
            For i = 0 To lstdblCompPow.Count - 1
                dblPowerAdj_VI = Math.Round((lstPfactor_VI(i) * lstPRatio_VI(i) + lstPmdoti_VI(i) + lstPmdotc_VI(i)), 3)
                lstPowerAdj_VI.Add(dblPowerAdj_VI)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Clears lstNetEER, then fills it with one EER per bin, so GetPeakPower and CalculateACOP read
    ''' this pass's values.
    ''' </summary>
    Private Function CalculateEER_VI() As Double
        Dim dblEER As Double, dblEnthliq_EER As Double
        Dim dblevapcap As Double
        lstNetEER.Clear()

        Try
            For i = 0 To lstdblCompPow.Count - 1

                dblEnthliq_EER = Math.Round(objclsrefprop.SaturationEnthalpy(lstDblLiqTemp_VI(i), 1, strUnits), 2)

                ' Capacity uses the mass flow rounded to 2 places times the rise from saturated
                ' liquid at the bin's liquid temperature up to the single EnthalpySH value shared
                ' by all bins.
                dblevapcap = Math.Round(lstAdjustedMassFlow(i), 2) * (EnthalpySH - dblEnthliq_EER)

                ' Needs lstPowerAdj_VI from CalculatePowerAdj_VI; zero adjusted power gives
                ' Infinity, not an exception.
                dblEER = Math.Round((dblevapcap / lstPowerAdj_VI(i)), 3)


                lstNetEER.Add(dblEER)

            Next

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Multiplies MTLoad by the bin-hour weight from CalaculateNetWeight and also stores the
    ''' product in MechanicalSubcool.
    ''' </summary>
    Private Function GetNetMechanicalSubcool() As Double

        Try

            dblTotalNetWeight = CalaculateNetWeight()
            CalculateMTLoad()
            MechanicalSubcool = MTLoad * dblTotalNetWeight
            Return MechanicalSubcool

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    Private Function CalculateMTLoad()

        Try

            ' Math.Round with no digit count rounds to a whole number, halves to even.
            MTLoad = Math.Round(LTLoad * 3.41214 * 1000)

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Weight is TotalBinHours / MTNetLoad. Example: 8760 hours and a net load of 4 give 2190. A
    ''' zero net load gives Infinity, since Double division does not throw.
    ''' </summary>
    Private Function CalaculateNetWeight() As Double

        Dim dblMTNetLoad As Double

        Try

            dblMTNetLoad = CalculateMTNetLoad()
            Return ((1 / dblMTNetLoad) * TotalBinHours)

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Only strSystem, strAppTempType, NetLTPower, NetLTPower_CO2 and LTLoad decide the result,
    ''' which is written to FanPumpPower rounded to 1 place. Application type is compared here with
    ''' exact case "LT"/"MT", unlike the lowercase checks elsewhere.
    ''' </summary>
    Private Sub GetFanPumpPower(ByVal dblCondFanPwr As Double, ByVal dblPumpPwr As Double)
        Dim dblFanPower As Double

        Try
            dblFanPower = 0.0
            FanPumpPower = 0
            ' "cascadedx" is taken by this first test, so with any type but "MT" neither inner
            ' branch runs and the power stays 0; the later cascade branch is only reached with
            ' "cascade".
            If (strSystem.ToLower = "dx" Or strSystem.ToLower = "cascadedx") Then
                If (strAppTempType = "MT" And strSystem.ToLower = "cascadedx") Then
                    ' Example: NetLTPower 20 gives 2.0.
                    dblFanPower = NetLTPower * 0.1
                ElseIf (strSystem.ToLower <> "cascadedx") Then
                    dblFanPower = NetLTPower * 0.1
                End If
            ElseIf (strSystem.ToLower = "dx-dist") Then
                dblFanPower = NetLTPower * 0.1
            ElseIf (strSystem.ToLower = "cascade" Or strSystem.ToLower = "cascadedx") Then

                If (strAppTempType = "LT") Then
                    dblFanPower = 0
                ElseIf (strAppTempType = "MT") Then
                    dblFanPower = NetLTPower * 0.1 + 0.019 * (LTLoad - 87.921363132814 - NetLTPower_CO2)
                Else
                    Throw New Exception("Un expected value " & strAppTempType.ToString & ".")
                End If

            ElseIf (strSystem.ToLower = "secondary") Then

                If (strAppTempType = "LT") Then
                    ' Example: LTLoad 100 and NetLTPower 20 give 1.31 + 2 = 3.31, stored as 3.3.
                    dblFanPower = (LTLoad * 0.0131) + 0.1 * NetLTPower
                ElseIf (strAppTempType = "MT") Then
                    dblFanPower = (LTLoad * 0.03) + 0.1 * NetLTPower
                Else
                    Throw New Exception("Un expected value " & strAppTempType.ToString & ".")
                End If

            ElseIf (strSystem.ToLower = "booster") Then
                If (strAppTempType = "LT") Then
                    dblFanPower = 0
                ElseIf (strAppTempType = "MT") Then
                    dblFanPower = 0.09 * NetLTPower
                Else
                    Throw New Exception("Un expected value " & strAppTempType.ToString & ".")
                End If
            Else
                Throw New Exception("Un expected value " & strSystem.ToString & ".")
            End If

            ' A throw above jumps straight to the catch, which skips this line, so FanPumpPower
            ' stays at the 0 set above.
            FanPumpPower = Math.Round(dblFanPower, 1)

        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Annual power times 0.68 times 10, rounded to a whole number. Example: 100 gives 680.
    ''' </summary>
    Private Function GetLifePowerTonne(ByVal dblAnnulPower As Double) As Double
        Dim dblLifeCyclePower As Double

        Try
            dblLifeCyclePower = (dblAnnulPower * 0.68) * 10
            Return Math.Round(dblLifeCyclePower, 0)

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    Private Function CalculateCO2Power(ByVal dblAnnlPwr As Double) As Double
        Dim dblEnvImpact As Double

        Try
            ' Example: 101 gives 151.5, which Math.Round's halves-to-even rounding turns into 152.
            dblEnvImpact = dblAnnlPwr * 1.5
            Return Math.Round(dblEnvImpact, 0)

        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Order matters: ACOP must be set before CalculateNetLTPower divides by it, and NetLTPower
    ''' before GetFanPumpPower reads it. For any type but LT no Return is reached, so the Double
    ''' result is 0.
    ''' </summary>
    Private Function GetAnnualNetPower(ByVal dblCondFanPwr As Double, ByVal dblPumpPwr As Double) As Double

        Try
            ACOP = CalculateACOP()
            If (strAppTempType.ToLower = "lt") Then
                CalculateNetLTPower()

                GetFanPumpPower(dblCondFanPwr, dblPumpPwr)

                ' Example: NetLTPower 20 and fan power 2 give 22 * 8760 / 1000 = 192.72.
                Return Math.Round((((NetLTPower) + FanPumpPower) * 8760) / 1000, 2)
            End If

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Uses the last EER in lstNetEER. An empty list throws on the index, which the catch swallows,
    ''' so the result is 0, the same as a zero EER.
    ''' </summary>
    Private Function GetPeakPower() As Double

        Try
            If (strAppTempType.ToLower = "lt" Or strSystem.ToLower = "dx-dist" Or strSystem.ToLower = "secondary") Then
                If (lstNetEER(lstNetEER.Count - 1) <> 0) Then
                    ' Example: design load 60000 and EER 10 give 6 * 1.1 = 6.6.
                    Return ((dblDesignLoad / lstNetEER(lstNetEER.Count - 1) / 1000) * 1.1)
                Else
                    Return 0
                End If
            Else
                If (lstNetEER(lstNetEER.Count - 1) <> 0) Then
                    ' Adds dblMechSCLoadLT as CalculateACOP last left it, so it holds a stale or
                    ' zero value unless that ran for the current inputs.
                    Return ((dblMechSCLoadLT + dblDesignLoad) / lstNetEER(lstNetEER.Count - 1) / 1000) * 1.1
                Else
                    Return 0
                End If

            End If
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' strRef must match a case label exactly, case included; an unknown refrigerant throws inside
    ''' the Try and the function returns 0. The Double is returned through the String return type,
    ''' and GetTotalCO2Leakage converts it back.
    ''' </summary>
    Private Function GetGWPForRef() As String
        Dim dblGWP As Double
        Try
            Select (strRef)
                Case "R404A"
                    dblGWP = 3922
                Case "R407A"
                    dblGWP = 2107
                Case "R410A"
                    dblGWP = 2088
                Case "R134A"
                    dblGWP = 1430
                Case "R744"
                    dblGWP = 1
                Case "R744"""
                    dblGWP = 1
                Case Else
                    Throw New Exception("Unexpected value " & strRef.ToString & ".")
            End Select
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblGWP
    End Function

    ''' <summary>
    ''' The strSystem parameter hides the field of the same name. Each matched branch uses the same
    ''' charge * rate * 0.01 * GWP; a system name matching no case leaves the value 0. Example:
    ''' charge 100, rate 15, GWP 1430 give 21450.
    ''' </summary>
    Private Function GetTotalCO2Leakage(ByVal strSystem As String, ByVal _leakRate As Double, ByVal _refCharge As Double) As Double


        Dim dblLoadInKW As Double, dblGWP As Double, dblTotalCO2LeakageInKg As Double

        Try
            dblGWP = GetGWPForRef()

            dblLoadInKW = dblDesignLoad / 3412.14

            If (strAppTempType.ToLower = "lt") Then
                Select Case strSystem.ToLower
                    Case "dx"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "dx-dist"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "cascade", "cascadedx"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "secondary"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "booster"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                End Select

            ElseIf (strAppTempType.ToLower = "mt") Then
                Select Case strSystem.ToLower
                    Case "dx", "cascadedx"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "dx-dist"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "cascade"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "secondary"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                    Case "booster"
                        dblTotalCO2LeakageInKg = _refCharge * _leakRate * 0.01 * dblGWP

                End Select

            Else
                ' Only "lt" and "mt" pass; other types end in the catch and return 0.
                Throw New Exception("Unexpected value " & strAppTempType.ToString & ".")
            End If
            Return Math.Round(dblTotalCO2LeakageInKg, 0)

        Catch ex As Exception
            ex.ToString()
        End Try


    End Function

    ''' <summary>
    ''' NetLTPower is LTLoad / ACOP to 2 places, with zero ACOP mapped to 0 instead of Infinity.
    ''' Example: 50 / 2.5 gives 20.
    ''' </summary>
    Private Sub CalculateNetLTPower()
        Try
            If (ACOP <> 0) Then
                NetLTPower = Math.Round(LTLoad / ACOP, 2)
            Else
                NetLTPower = 0
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Same rule with ACOP_CO2; CalculateACOP sets that value and calls this for booster LT, and
    ''' GetFanPumpPower reads the result.
    ''' </summary>
    Private Sub CalculateNetLTPower_CO2()

        Try
            If (ACOP_CO2 <> 0) Then
                NetLTPower_CO2 = Math.Round(LTLoad / ACOP_CO2, 2)
            Else
                NetLTPower_CO2 = 0
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    Private Sub ClearAllLists()
        Try
            ' This must run before strAppTempType is reset below. For any other type these lists
            ' keep their contents, as the MT pass reads what the LT pass before it left.
            If (strAppTempType.ToLower = "mt") Then
                lstDesiredSCForLT.Clear()
                lstAdjustedMassFlowLT.Clear()
                lstEvapCapacityLT.Clear()
                lsth4a_Booster.Clear()
                lsthESH_Booster.Clear()
                lstMeLT_Booster.Clear()
                lstMTh2_Booster.Clear()
                lstMTh2a_Booster.Clear()
                lstMTh3_Booster.Clear()
                lstMTGasCooler_Booster.Clear()
                lstT2a_Booster.Clear()
            End If
            strCountry = ""
            strCity = ""
            ' Assigning Nothing to a Double sets it to 0.
            dblDesignLoad = Nothing
            strSystem = ""
            strRef = ""
            strAppTempType = ""
            dblTe = Nothing
            dblMinCond = Nothing
            dblAmbTD = Nothing
            dblSC = Nothing
            strState = ""

            lstIntMidPtCondTemp.Clear()
            lstIntBinHours.Clear()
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
            lstSuctionPressure.Clear()
            lstDblDewPtEvapTemp.Clear()
            lstDesiredRG.Clear()

            'MechSC.............................................

            lstDblDewPtCondTempMechSC.Clear()
            lstDblDisPressureMechSC.Clear()
            lstDblBubblePtTempMechSC.Clear()
            lstDblLiqTempMechSC.Clear()
            lstDesiredSCMechSC.Clear()

            'VI---------------------------------------------------------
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

            'CO2
            lstEvapCapacityLT_CO2.Clear()
            lstNetEER_CO2.Clear()

        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Returns ACOP to 2 places and, as side effects, sets totalAEER, dblMechSCLoadLT and, for
    ''' booster LT, ACOP_CO2 and NetLTPower_CO2. For R744 with code XL the first lstNetEER entry is
    ''' used, so CalculateEER_VI or another filler must have run.
    ''' </summary>
    Private Function CalculateACOP() As Double

        Dim dblACOP As Double = 0.0, dblSCEnth As Double, dblLiqEnth As Double, dblMassFlow As Double, dblP1 As Double, dblP2 As Double, dblT1 As Double, dblT2 As Double, dblDewPtEvapTemp As Double

        Try
            If (strRef = "R744" And strAppCode = "XL") Then
                totalAEER = lstNetEER(0)
            Else
                ' Bin-weighted EER: hours divided by TotalNetWEER. Example: 8760 / 876 gives 10,
                ' and 10 / 3.41214 gives an ACOP of about 2.93.
                totalAEER = (1 / TotalNetWEER) * TotalBinHours
            End If
            dblACOP = totalAEER / 3.41214

            If (strSystem.ToLower = "dx") Then
                If (strAppTempType.ToLower = "lt") Then
                    If (strAppCode = "LV") Then
                        dblMassFlow = 0
                    Else
                        If (blnIsLiquidFlag) Then
                            ' Inside this branch blnIsLiquidFlag is True, so the IIf always passes
                            ' "Liq", and the later IIf on this flag always takes the liquid
                            ' enthalpy.
                            dblDewPtEvapTemp = CalcDewPtEvapTemp(lstDblDewPtCondTemp(0), dblTc(0), dblTe, IIf(blnIsLiquidFlag, "Liq", "SC"), 0)
                            dblP2 = Math.Round(objclsrefprop.SaturationPressure(dblDewPtEvapTemp, 2, strUnits, "A"), 2)
                            dblT2 = dblDewPtEvapTemp + EvapSuperHeat
                            dblSCEnth = objclsrefprop.SuperHeatEnthalpy(dblT2, dblP2, strUnits, "")
                            dblLiqEnth = IIf(blnIsLiquidFlag, Math.Round(objclsrefprop.SaturationEnthalpy(dblSC, 1, strUnits), 2), 0)
                            ' Mass flow is design load over the enthalpy rise from liquid at dblSC
                            ' to superheated vapor at the evaporator pressure.
                            dblMassFlow = dblDesignLoad / (dblSCEnth - dblLiqEnth)
                        Else
                            dblMassFlow = 0
                        End If
                    End If

                    ' Converting dblRatedCondTemp to pressure and back gives a saturation
                    ' temperature, and the subcooled state is taken 5 degrees below it. With code
                    ' LV or no liquid flag the mass flow is 0, so dblMechSCLoadLT becomes 0.
                    dblP1 = objclsrefprop.SaturationPressure(dblRatedCondTemp, 2, strUnits, "A")
                    dblT1 = objclsrefprop.SaturationTemperature(dblP1, 1, strUnits, "A")
                    dblT2 = dblT1 - 5.0
                    dblSCEnth = objclsrefprop.SaturationEnthalpy(dblT2, 1, strUnits)
                    dblLiqEnth = IIf(blnIsLiquidFlag, objclsrefprop.SaturationEnthalpy(dblSC, 1, strUnits), 0)
                    dblMechSCLoadLT = dblMassFlow * (dblSCEnth - dblLiqEnth)
                End If
            ElseIf ((strSystem.ToLower = "cascade") Or (strSystem.ToLower = "cascadedx")) Then
                If (strAppTempType.ToLower = "lt") Then
                    ' dx with a type other than LT leaves dblMechSCLoadLT as it was; cascade LT
                    ' adds the design load to a term derived from it and totalAEER, and every
                    ' other system uses the design load alone.
                    dblMechSCLoadLT = (dblDesignLoad / totalAEER / 0.293071702) + dblDesignLoad
                End If
            Else
                dblMechSCLoadLT = dblDesignLoad
            End If

            If (strSystem.ToLower() = "booster" And strAppTempType.ToLower = "lt") Then

                ACOP_CO2 = Math.Round(dblACOP, 2)
                CalculateNetLTPower_CO2()
            End If

            Return Math.Round(dblACOP, 2)
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Same ACOP formula over the CO2 totals. A zero TotalNetWEER_CO2 gives Infinity instead of an
    ''' exception.
    ''' </summary>
    Private Function CalculateACOP_CO2() As Double
        Dim dblACOP As Double = 0.0

        Try
            dblACOP = (1 / TotalNetWEER_CO2) * TotalBinHours
            dblACOP = dblACOP / 3.41214
            Return Math.Round(dblACOP, 2)
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function


#End Region

End Class
