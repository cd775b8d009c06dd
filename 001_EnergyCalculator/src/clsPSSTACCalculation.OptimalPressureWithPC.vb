' Computes a performance ratio for an R744 system with a parallel compressor group, using rated
' compressor polynomials evaluated at the gas-cooler pressure. Parallel flow is summed first from
' PC_BaseCompressorCoeffData. A loop then repeats three steps: MT flow from
' MT_BaseCompressorCoeffData, a flow correction that balances the flash fraction, and a mixed
' enthalpy whose temperature at tmpPe becomes the next guess. The final guess and correction
' percentage drive second passes over both tables, which total the numerator and denominator
' terms. Results are returned and also written to shared fields, with separate fields for AEER
' runs, and a heat-reclaim term is added when pumpPower is nonzero.
Option Strict Off
Option Explicit On
Imports CommonUtility.clsCommonUtility

Partial Public Class clsPSSTACCalculation

    ''' <summary>
    ''' Returns the efficiency ratio. tmpPgasB may be replaced by the dew pressure. Any exception is
    ''' logged and the function returns 0.
    ''' </summary>
    Public Function CalcOptimalPressureAndMTRGTWithPC(ByVal Te As Double, ByVal Tgas As Double, ByVal MT_enthalpy As Double, ByVal h_ft_l As Double, ByVal h_ft_v As Double, ByRef tmpPgasB As Double, ByVal h_mte_suc As Double, _
                                ByVal tmpPe As Double, ByVal tmpvRG As Double, _
                               ByVal isAEER As Boolean, ByVal tmpvPCRGNew As Double, ByVal T_ft As Double, ByVal h_pc_rg As Double, ByVal runAtOptimalPressure As Boolean) As Double
        '************************************************************
        'Purpose: Calculate Optimal Pressure and Enthalpy Analysis For PSSTAC
        '************************************************************
        Dim X1, X2, X3, X4, Y1, Z1 As Double
        Dim Z2, Z3, Z4, Q1, Q2, Q3, Q4 As Double
        Dim i, W As Integer
        ' Y holds the temperature guess being iterated; as an Object its arithmetic and
        ' comparisons are late-bound, which Option Strict Off permits.
        Dim Y As Object
        Dim TotalFlowRatePC1, TotalFlowRate1, RG, VA, VB, FractionLT, dblTemp1, pc_tot As Double
        Dim C11, C12 As Integer
        Dim tmpRelativeDiffRG, tmpCompSH1, tmpCompSH As Double
        Dim C1, C3, C4 As Double
        Dim RelativeDiffRG As Double
        Dim AdjTotFlowVolume1 As Double
        Dim C10 As Object
        Dim revQuality As Double
        Dim MTInterHMT_Dist_Enthalpy As Double
        Dim QGcDash As Double
        Dim dblDischargeTempPC, dblDischargeTempMT As Double
        Dim dblCOP As Double

        Try
            ' Below the critical temperature, tmpPgasB is pinned to the rounded R744 dew pressure
            ' at Tgas unless OptimumPressureAsInput is set; being ByRef, the caller sees the
            ' change even if a later step throws.
            If Tgas < co2CriticalTemperature Then
                If Not OptimumPressureAsInput Then
                    tmpPgasB = Math.Round(objPerfDll.P_Dew_("R744", Tgas), 2)
                End If
            End If
            ' VA/VB later rescales the MT polynomial flow from the state at dblTe_MT + 18 to the
            ' current guess Y, both at pressure tmpPe.
            VA = objPerfDll.SuperHeatVolume(dblTe_MT + 18, tmpPe)
            Y1 = 0
            TotalFlowRate1 = 0
            Z1 = 0
            X4 = 0
            ' Saturated-liquid enthalpy is used only when both temperature and pressure are
            ' subcritical; otherwise E_tp at Tgas and tmpPgasB supplies it.
            If Tgas < co2CriticalTemperature And tmpPgasB < co2CriticalPressure Then
                X4 = Math.Round(objPerfDll.Enthalpy_L_("R744", Tgas), 2)
            Else
                X4 = Math.Round(objPerfDll.E_tp(Tgas, tmpPgasB, "R744"), 2)
            End If
            tmpCompSH1 = T_ft + ByPassCompSH
            ' FractionLT is the percentage position of X4 between h_ft_l and h_pc_rg; e.g. h_ft_l
            ' = 200, h_pc_rg = 450, X4 = 300 gives 100/250*100 = 40.
            FractionLT = ((X4 - h_ft_l) / (h_pc_rg - h_ft_l)) * 100
            ' Same fraction between h_ft_l and h_ft_v, so X4 - X2 = FractionLT/100 * (h_pc_rg -
            ' h_ft_v); with h_ft_v = 430 the example gives X2 = 292 and X4 - X2 = 8.
            X2 = h_ft_l + (FractionLT / 100) * (h_ft_v - h_ft_l)

            ' Each row is pipe-delimited: field 0 is an integer unit count, fields 25 to 34 are
            ' ten coefficients of a cubic in T_ft and tmpPgasB, scaled by tmpvRG/tmpvPCRGNew and
            ' then multiplied by the count; a missing or non-numeric field throws into the catch.
            For i = 0 To PC_BaseCompressorCoeffData.Length - 1
                TotalFlowRate1 = TotalFlowRate1 + ((CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(25)) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(26)) * T_ft) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(27)) * tmpPgasB) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(28)) * (T_ft ^ 2)) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(29)) * T_ft * tmpPgasB) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(30)) * (tmpPgasB ^ 2)) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(31)) * (T_ft ^ 3)) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(32)) * tmpPgasB * (T_ft ^ 2)) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(33)) * T_ft * (tmpPgasB ^ 2)) _
                + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(34)) * (tmpPgasB ^ 3))) * (tmpvRG / tmpvPCRGNew)) _
                * CInt(PC_BaseCompressorCoeffData(i).Split("|"c)(0))
            Next

            ' TotalFlowRatePC first gets the uncorrected sum; the non-AEER branch below replaces
            ' it with the corrected flow.
            TotalFlowRatePC = TotalFlowRate1
            ' Initial guess is the MT evaporating temperature plus evaporator and non-useful
            ' superheat.
            Y = dblTe_MT + dbleevapSuperHeat + dblNonUsefulSH_MT
            X3 = 0.1
            W = 0
            ' The -999 sentinel makes the loop condition true so the first pass runs; X3 above is
            ' the 0.1 tolerance.
            Z2 = -999
            ' TotalFlowRatePC1 keeps the uncorrected parallel flow as the base every correction
            ' restarts from.
            TotalFlowRatePC1 = TotalFlowRate1

            Do While Math.Abs(Z2 - Y) > X3
                ' VB is re-read at each guess, so Y1 moves with Y through VA/VB.
                VB = objPerfDll.SuperHeatVolume(Y, tmpPe)
                Y1 = 0
                For i = 0 To MT_BaseCompressorCoeffData.Length - 1
                    Y1 = Y1 + ((CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(25)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(26)) * Te) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(27)) * tmpPgasB) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(28)) * (Te ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(29)) * Te * tmpPgasB) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(30)) * (tmpPgasB ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(31)) * (Te ^ 3)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(32)) * tmpPgasB * (Te ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(33)) * Te * (tmpPgasB ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(34)) * (tmpPgasB ^ 3))) * (VA / VB)) _
                        * CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0))

                Next
                '*********************** First iteration for total MT Adj Mass Flow *************************

                tmpCompSH = ((Y1 + TotalFlowRate1) * FractionLT / 100) - TotalFlowRate1

                '***************************************************************************
                'If there is a change in the total flow rate return and calculate enthalpy.
                '***************************************************************************

                If CInt(tmpCompSH) <> 0 Then
                    ' Both branches apply the same correction and differ in which percentage field
                    ' they write; only the non-AEER branch updates TotalFlowRatePC. Because of the
                    ' CInt rounding above, a mismatch under 0.5 counts as zero, no percentage
                    ' field is assigned in that pass, and later scaling uses the value the field
                    ' already holds.
                    If isAEER = False Then
                        'Case 1
                        'Check for convergence of superheat mass flow and Total mass flow

                        C11 = 0
                        interstageFlashGasRatioPercentage = 0
                        tmpRelativeDiffRG = tmpCompSH
                        TotalFlowRate1 = TotalFlowRatePC1
                        ' The new flow becomes TotalFlowRatePC1 + tmpCompSH/(1 - FractionLT/100).
                        ' Example: Y1 = 1000, FractionLT = 40, TotalFlowRatePC1 = 500 gives
                        ' tmpCompSH = 1500*0.4 - 500 = 100, percentage (1 + 166.67/500)*100 =
                        ' 133.33, new flow 666.67.
                        interstageFlashGasRatioPercentage = (1 + (tmpCompSH / (1 - (FractionLT / 100)) / TotalFlowRatePC1)) * 100

                        TotalFlowRate1 = interstageFlashGasRatioPercentage * TotalFlowRatePC1 / 100
                        ' When tmpCompSH was measured from TotalFlowRatePC1, as on the first pass,
                        ' this comes out zero: 1666.67*0.4 - 666.67 = 0, meaning TotalFlowRate1 =
                        ' Y1*f/(1 - f).
                        tmpCompSH = ((Y1 + TotalFlowRate1) * FractionLT / 100) - TotalFlowRate1
                        TotalFlowRatePC = TotalFlowRate1
                    Else
                        'Case 2

                        C12 = 0 'TO AEER
                        interstageFlashGasRatioPercentageForAEER = 0
                        RelativeDiffRG = tmpCompSH
                        TotalFlowRate1 = TotalFlowRatePC1
                        ' Same correction kept in the AEER field, so AEER and non-AEER runs keep
                        ' separate percentages.
                        interstageFlashGasRatioPercentageForAEER = (1 + (tmpCompSH / (1 - (FractionLT / 100)) / TotalFlowRatePC1)) * 100
                        TotalFlowRate1 = interstageFlashGasRatioPercentageForAEER * TotalFlowRatePC1 / 100
                        tmpCompSH = ((Y1 + TotalFlowRate1) * FractionLT / 100) - TotalFlowRate1

                    End If
                End If
                ' The non-flash share of the combined flow, less tmpAdjMdot, which is carried as
                ' its own stream below.
                AdjTotFlowVolume1 = (Y1 + TotalFlowRate1) * (1 - (FractionLT / 100)) - tmpAdjMdot 'Adj Mass Flow is for valid Enthalpy calc.
                ' The weights add up to Y1, since tmpCompSH + (Y1 + TotalFlowRate1)(1 - f) = Y1,
                ' so this is a true flow-weighted average of the three enthalpies.
                MTInterHMT_Dist_Enthalpy = ((tmpCompSH * h_pc_rg) + (AdjTotFlowVolume1 * h_mte_suc) + (tmpAdjMdot * h_lt_wt_dis_adj)) / (Y1)
                Z2 = objPerfDll.T_pe(tmpPe, MTInterHMT_Dist_Enthalpy, "R744")
                ' If the estimate is off by more than 0.1 it becomes the new guess and the
                ' sentinel forces another pass; otherwise the loop ends with Y as the last guess,
                ' within 0.1 of Z2.
                If Math.Abs(Z2 - Y) > X3 Then
                    Y = Z2
                    Z2 = -999
                    W = W + 1
                End If
                ' Iteration stops unconverged once the guess exceeds 200 or more than 200
                ' replacements were made; the steps below use the last values.
                If Y > 200 Or W > 200 Then GoTo CheckLabel
            Loop
CheckLabel:
            revQuality = 0.0
            Z1 = 0
            ' Second pass over parallel rows: Q1 repeats the flow polynomial, Q2 uses fields 14 to
            ' 23 in the same cubic form without the volume ratio.
            For i = 0 To PC_BaseCompressorCoeffData.Length - 1
                Q1 = 0
                Q1 = (((CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(25)) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(26)) * T_ft) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(27)) * tmpPgasB) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(28)) * (T_ft ^ 2)) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(29)) * T_ft * tmpPgasB) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(30)) * (tmpPgasB ^ 2)) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(31)) * (T_ft ^ 3)) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(32)) * tmpPgasB * (T_ft ^ 2)) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(33)) * T_ft * (tmpPgasB ^ 2)) _
                        + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(34)) * (tmpPgasB ^ 3))) * (tmpvRG / tmpvPCRGNew)) _
                        * CInt(PC_BaseCompressorCoeffData(i).Split("|"c)(0)))

                Q2 = (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(14)) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(15)) * T_ft) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(16)) * tmpPgasB) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(17)) * (T_ft ^ 2)) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(18)) * T_ft * tmpPgasB) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(19)) * (tmpPgasB ^ 2)) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(20)) * (T_ft ^ 3)) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(21)) * tmpPgasB * (T_ft ^ 2)) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(22)) * T_ft * (tmpPgasB ^ 2)) _
                    + (CDbl(PC_BaseCompressorCoeffData(i).Split("|"c)(23)) * (tmpPgasB ^ 3)))

                ' Counts are applied before the percentage, so per-unit calls below divide the
                ' count back out.
                Q2 = Q2 * CInt(PC_BaseCompressorCoeffData(i).Split("|"c)(0))

                If isAEER = False Then
                    Q1 = interstageFlashGasRatioPercentage * Q1 / 100
                    Q2 = interstageFlashGasRatioPercentage * Q2 / 100
                Else
                    Q1 = interstageFlashGasRatioPercentageForAEER * Q1 / 100
                    Q2 = interstageFlashGasRatioPercentageForAEER * Q2 / 100
                End If

                ' Z1 goes into the ratio denominator.
                Z1 = Z1 + Q2

                ' The count check keeps the per-unit divisions off zero.
                If clsHeatReclaimInputsFromBL.pumpPower <> 0 AndAlso CInt(PC_BaseCompressorCoeffData(i).Split("|"c)(0)) <> 0 Then

                    dblDischargeTempPC = calcCO2DischargeTemp(T_ft, tmpCompSH1, Q2 / CInt(PC_BaseCompressorCoeffData(i).Split("|"c)(0)), Q1 / CInt(PC_BaseCompressorCoeffData(i).Split("|"c)(0)), tmpPgasB)

                    ' Sums MTAdjDischargeEnthalpy weighted by each row's share Q1/TotalFlowRate1.
                    revQuality = revQuality + (Q1 * MTAdjDischargeEnthalpy / TotalFlowRate1)
                End If

            Next

            ' AEER runs record only the final temperature; other runs also derive PCHXCapacity and
            ' HPValveInletTemp.
            If isAEER = True Then
                tmpNewRGForAEER = Y
            Else
                tmpNewRG = Y
                tmpNewRGForPC = Y
                ' Combined flow times FractionLT/100 * (h_pc_rg - h_ft_v); with 1666.67 and the 8
                ' from the enthalpy example, about 13333.
                PCHXCapacity = (Y1 + TotalFlowRate1) * (X4 - X2)
                HPValveInletTemp = objPerfDll.T_pe(tmpPgasB, X2, "R744")
            End If

            C1 = 0
            Z4 = 0
            Z3 = 0
            dblTemp1 = 0

            ' Uses VB from the final loop pass, so each Q3 matches the per-row terms that formed
            ' Y1.
            For i = 0 To MT_BaseCompressorCoeffData.Length - 1
                Q3 = 0
                Q3 = (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(25)) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(26)) * Te) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(27)) * tmpPgasB) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(28)) * (Te ^ 2)) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(29)) * Te * tmpPgasB) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(30)) * (tmpPgasB ^ 2)) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(31)) * (Te ^ 3)) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(32)) * tmpPgasB * (Te ^ 2)) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(33)) * Te * (tmpPgasB ^ 2)) _
                   + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(34)) * (tmpPgasB ^ 3)))
                Q3 = Q3 * VA / VB

                ' Rows with zero count add no enthalpy term.
                If CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0)) = 0 Then
                    C1 = 0
                Else
                    ' This row's share Q3/Y1 of AdjTotFlowVolume1, taken while Q3 is still
                    ' per-unit.
                    X1 = AdjTotFlowVolume1 * (Q3 / Y1)
                    C1 = X1 * MT_enthalpy
                End If

                Q3 = Q3 * CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0))

                ' Q4 is the fields 14 to 23 cubic at Te and tmpPgasB, without the volume ratio.
                Q4 = (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(14)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(15)) * Te) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(16)) * tmpPgasB) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(17)) * (Te ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(18)) * Te * tmpPgasB) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(19)) * (tmpPgasB ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(20)) * (Te ^ 3)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(21)) * tmpPgasB * (Te ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(22)) * Te * (tmpPgasB ^ 2)) _
                    + (CDbl(MT_BaseCompressorCoeffData(i).Split("|"c)(23)) * (tmpPgasB ^ 3)))

                Q4 = Q4 * CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0))

                Z4 = Z4 + Q4

                ' Since the count-weighted Q3 values sum to Y1, Z3 ends equal to AdjTotFlowVolume1
                ' * MT_enthalpy.
                Z3 = Z3 + C1 * CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0))

                dblDischargeTempMT = 0
                QGcDash = 0

                ' HP With PC
                If clsHeatReclaimInputsFromBL.pumpPower <> 0 AndAlso CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0)) <> 0 Then
                    ' Passes the final guess Y and per-unit Q4 and Q3.
                    dblDischargeTempMT = calcCO2DischargeTemp(Te, Y, Q4 / CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0)), Q3 / CInt(MT_BaseCompressorCoeffData(i).Split("|"c)(0)), tmpPgasB)

                    ' Sums MTAdjDischargeEnthalpy weighted by each row's share Q3/Y1.
                    dblTemp1 = dblTemp1 + (Q3 * MTAdjDischargeEnthalpy / Y1)
                End If

            Next

            If clsHeatReclaimInputsFromBL.pumpPower <> 0 Then
                pc_tot = Y1 + TotalFlowRate1
                C3 = dblTemp1
                C4 = revQuality

                ' Mixes the two weighted enthalpies by MT and parallel flow; e.g. 500 over Y1 =
                ' 1000 and 560 over 666.67 gives (500000 + 373333)/1666.67 = 524.
                RG = ((dblTemp1 * Y1) + (revQuality * TotalFlowRate1)) / pc_tot
                ' Temperature at tmpPgasB for RG, rounded to two decimals through its text form
                ' and read back with CDbl.
                C10 = Format(objPerfDll.T_pe(tmpPgasB, RG, strRef), "0.00")

                ' Combined flow times the drop from RG to X4; with 524 and X4 = 300, 1666.67*224
                ' is about 373333.
                QGcDash = pc_tot * (RG - X4)

                ' The heat-reclaim call precedes the ratio, which counts QgcDashHR from
                ' clsHeatReclaimOutputFromBL at HxEfficiency percent and adds pumpPower to the
                ' denominator.
                If isAEER = False Then
                    HeatReclaimEnabled(pc_tot, tmpPgasB, CDbl(C10), QGcDash, False, 0.0)
                    dblCOP = ((EvapCapLT + Z3 + (clsHeatReclaimOutputFromBL.QgcDashHR * (clsHeatReclaimInputsFromBL.HxEfficiency / 100))) / (tmpSubPower + Z4 + Z1 + clsHeatReclaimInputsFromBL.pumpPower))
                Else
                    ' Same ratio as the other branch; only the heat-reclaim routine differs.
                    HeatReclaimEnabledForAEER(pc_tot, tmpPgasB, CDbl(C10), QGcDash, False, 0.0)
                    dblCOP = ((EvapCapLT + Z3 + (clsHeatReclaimOutputFromBL.QgcDashHR * (clsHeatReclaimInputsFromBL.HxEfficiency / 100))) / (tmpSubPower + Z4 + Z1 + clsHeatReclaimInputsFromBL.pumpPower))
                End If

            Else
                ' Without pump power there are no reclaim or pump terms; a zero denominator yields
                ' infinity or NaN, not an exception.
                dblCOP = (EvapCapLT + Z3) / (tmpSubPower + Z4 + Z1)
            End If

            CalcOptimalPressureAndMTRGTWithPC = dblCOP

            Exit Function

        Catch E As Exception
            ' After logging, the function returns the Double default 0, and shared fields already
            ' written keep their values.
            ErrorManager.clsErrorHandler.LogError(E)
        End Try

    End Function

End Class
