' Works out how much gas-cooler heat goes to a water heat exchanger in an R744 (CO2) system,
' estimates yearly savings from that heat, and totals the mass flow and power of the parallel
' compressors with a per-row polynomial fit. The two heat reclaim functions share one body of
' arithmetic. They read the same shared clsHeatReclaimInputsFromBL values and call objPerfDll for
' refrigerant properties, but write to different shared output objects, so a caller reads results
' from the object that matches the function it called. Heat reclaim outputs are converted in place
' to metric units on every exit, failures included. CalculateTransLoadedForPC rebuilds
' PC_ModelDetails on each call and sets PCWtDLT and h_pc_wt_dis_adj as side effects next to its
' returned total flow.
Imports ErrorManager
Imports CommonUtility
Imports CommonUtility.clsCommonUtility

Partial Public Class clsPSSTACCalculation


#Region "Adjust mass Flowrate based on Interstage Flash Gas Ratio Percentage"

    ''' <summary>
    ''' Moves inputValue one step up or down, with the step size picked from the magnitude of basis;
    ''' the sign of basis plays no part.
    ''' </summary>
    Private Function AdjustPCMassFlowRateBasedOnInterstageFlashGasRatio(ByVal enumAddOrSubstract As EnumAddOrSubstract, ByVal basis As Double, ByVal inputValue As Double) As Double
        Try

            If (enumAddOrSubstract = EnumAddOrSubstract.Add) Then
                ' Each band's upper edge is inclusive. For example, basis = -750 with Add gives
                ' inputValue + 50, and basis = 1000 falls in the 50 band rather than the 100 band.
                If (Math.Abs(basis) > 1000) Then
                    inputValue = inputValue + 100
                ElseIf ((Math.Abs(basis) > 500) And (Math.Abs(basis) <= 1000)) Then
                    inputValue = inputValue + 50
                ElseIf ((Math.Abs(basis) > 100) And (Math.Abs(basis) <= 500)) Then
                    inputValue = inputValue + 20
                ElseIf ((Math.Abs(basis) > 50) And (Math.Abs(basis) <= 100)) Then
                    inputValue = inputValue + 10
                ElseIf ((Math.Abs(basis) > 20) And (Math.Abs(basis) <= 50)) Then
                    inputValue = inputValue + 5
                ElseIf ((Math.Abs(basis) > 10) And (Math.Abs(basis) <= 20)) Then
                    inputValue = inputValue + 2
                ElseIf ((Math.Abs(basis) <= 10)) Then
                    inputValue = inputValue + 1
                End If
            Else
                ' Mirrors the Add branch with the same bands and steps, subtracted.
                If (Math.Abs(basis) > 1000) Then
                    inputValue = inputValue - 100
                ElseIf ((Math.Abs(basis) > 500) And (Math.Abs(basis) <= 1000)) Then
                    inputValue = inputValue - 50
                ElseIf ((Math.Abs(basis) > 100) And (Math.Abs(basis) <= 500)) Then
                    inputValue = inputValue - 20
                ElseIf ((Math.Abs(basis) > 50) And (Math.Abs(basis) <= 100)) Then
                    inputValue = inputValue - 10
                ElseIf ((Math.Abs(basis) > 20) And (Math.Abs(basis) <= 50)) Then
                    inputValue = inputValue - 5
                ElseIf ((Math.Abs(basis) > 10) And (Math.Abs(basis) <= 20)) Then
                    inputValue = inputValue - 2
                ElseIf ((Math.Abs(basis) <= 10)) Then
                    inputValue = inputValue - 1
                End If
            End If

            Return inputValue

        Catch ex As Exception

        End Try
    End Function

#End Region

#Region "Calc heat reclaim"

    ''' <summary>
    ''' Splits the compressor flow between the water heat exchanger and the gas cooler and fills
    ''' clsHeatReclaimOutputFromBL with the diverted flow, the mixed gas-cooler inlet state, the
    ''' heat moved to water and the rejection left over. It returns True only when the calculation
    ''' completes. Otherwise the error message and success flag on the same object carry the reason.
    ''' </summary>
    Private Function HeatReclaimEnabled(ByVal TotalCompFlowRate As Double, ByVal GasCoolerPressure As Double, ByVal MTDLT As Double, ByVal CompCHR As Double, Optional ByVal IsAEER As Boolean = False, Optional ByVal energyRate As Double = 0.00) As Boolean
        Dim Tgci As Double
        Dim Tgco As Double
        Dim Tco2_o As Double
        Dim Tgco_new As Double
        Dim QgcDashHR As Double
        Dim QheatReclaim As Double
        Dim DesiredWaterFlowRate As Double
        Dim waterFlowRateInLbHR As Double

        Dim TgciDash As Double
        Dim waterFlowRate As Double

        Dim h_gco_new As Double
        Dim Tgco_newD As New Double
        Try

            ' All eight inputs must pass this check, even pumpPower, utilizationFactor and
            ' systemOpHoursPerDay, which are not used later in this function.
            If IsNumeric(clsHeatReclaimInputsFromBL.waterInletTemp) And IsNumeric(clsHeatReclaimInputsFromBL.desiredWaterOutletTemp) And IsNumeric(clsHeatReclaimInputsFromBL.waterFlowRate) And IsNumeric(clsHeatReclaimInputsFromBL.HxEfficiency) And
                IsNumeric(clsHeatReclaimInputsFromBL.pumpPower) And IsNumeric(clsHeatReclaimInputsFromBL.utilizationFactor) And IsNumeric(clsHeatReclaimInputsFromBL.systemOpHoursPerDay) And IsNumeric(clsHeatReclaimInputsFromBL.minTempApproachHx) Then

                ' Only this function records MTDLT on its output object. The AEER copy leaves that
                ' field alone.
                clsHeatReclaimOutputFromBL.MtAndPCWtDLT = MTDLT

                ' The water cannot be heated past the gas temperature minus the exchanger
                ' approach, so that difference is the ceiling on the water outlet.
                TgciDash = MTDLT - clsHeatReclaimInputsFromBL.minTempApproachHx

                ' Keeps the smaller of the ceiling and the requested outlet. For example, MTDLT
                ' 180 with an approach of 10 gives a ceiling of 170, so a requested 140 is kept,
                ' but a requested 175 becomes 170.
                If (clsHeatReclaimInputsFromBL.desiredWaterOutletTemp > TgciDash) Then
                    clsHeatReclaimOutputFromBL.TgciDashHR = TgciDash
                Else
                    clsHeatReclaimOutputFromBL.TgciDashHR = clsHeatReclaimInputsFromBL.desiredWaterOutletTemp
                End If

                ' The three factors multiply to about 498.449, which matches the 498.449796
                ' divisor used below, so actualWaterFlowRate comes back in the same units as the
                ' input waterFlowRate.
                clsHeatReclaimOutputFromBL.waterFlowRateInLbHr = clsHeatReclaimInputsFromBL.waterFlowRate * 60 * 0.1336898395721925 * 62.14

                ' Heat the water must absorb: the water flow times its temperature rise from inlet
                ' to the capped outlet.
                QheatReclaim = clsHeatReclaimOutputFromBL.waterFlowRateInLbHr * (clsHeatReclaimOutputFromBL.TgciDashHR - clsHeatReclaimInputsFromBL.waterInletTemp)

                ' Grosses the water duty up by the exchanger efficiency, given as a percent. At
                ' 80, a duty of 8000 needs 10000 from the gas side.
                DesiredWaterFlowRate = QheatReclaim / (clsHeatReclaimInputsFromBL.HxEfficiency / 100)

                ' The output field Tco2_o holds the coldest gas temperature the water can reach,
                ' the water inlet plus the approach. The local Tco2_o set further down holds a
                ' different value taken at MTDLT, so the two must not be mixed up.
                clsHeatReclaimOutputFromBL.Tco2_o = clsHeatReclaimInputsFromBL.waterInletTemp + clsHeatReclaimInputsFromBL.minTempApproachHx

                Tgco = MTDLT

                ' Below 1069.98 the gas can reach the dew line. A target at or under the dew
                ' temperature is raised to it, and the dew-point value from E_P_Dew replaces the
                ' E_tp lookup.
                If GasCoolerPressure < 1069.98 Then
                    If clsHeatReclaimOutputFromBL.Tco2_o <= objPerfDll.T_Dew_("R744", GasCoolerPressure) Then
                        clsHeatReclaimOutputFromBL.Tco2_o = objPerfDll.T_Dew_("R744", GasCoolerPressure)
                        Tgci = objPerfDll.E_P_Dew(GasCoolerPressure)
                    Else
                        Tgci = objPerfDll.E_tp(clsHeatReclaimOutputFromBL.Tco2_o, GasCoolerPressure, "R744")
                    End If
                Else
                    Tgci = objPerfDll.E_tp(clsHeatReclaimOutputFromBL.Tco2_o, GasCoolerPressure, "R744")
                End If

                ' E_tp of the incoming gas at MTDLT and the gas-cooler pressure. Its difference
                ' from Tgci is the change per unit of flow that the exchanger can take out.
                Tco2_o = objPerfDll.E_tp(Tgco, GasCoolerPressure, "R744")

                ' Flow that must pass through the exchanger to deliver the duty. If the two E_tp
                ' values are equal, the Double division gives infinity instead of throwing, and
                ' the clamp below then takes over.
                QgcDashHR = DesiredWaterFlowRate / (Tco2_o - Tgci)

                ' Despite its name, Tgco_new holds the compressor flow left over after the
                ' exchanger's share. A negative value means the duty needs more flow than the
                ' compressors supply.
                Tgco_new = TotalCompFlowRate - QgcDashHR

                ' When the exchanger would need more than the total flow, all flow goes through
                ' it. The duty and water flow are then recomputed from that capped flow.
                If Tgco_new < 0 Then
                    Tgco_new = 0
                    QgcDashHR = TotalCompFlowRate

                    DesiredWaterFlowRate = QgcDashHR * (Tco2_o - Tgci)
                    QheatReclaim = clsHeatReclaimInputsFromBL.HxEfficiency / 100 * DesiredWaterFlowRate

                    ' Converts the achieved duty back to a water flow by dividing by the capped
                    ' temperature rise and the same factor used to build waterFlowRateInLbHr. This
                    ' gives 0 divided by 0 when TgciDashHR equals the water inlet.
                    clsHeatReclaimOutputFromBL.actualWaterFlowRate = QheatReclaim / (clsHeatReclaimOutputFromBL.TgciDashHR - clsHeatReclaimInputsFromBL.waterInletTemp) / 498.449796

                    ' With every bit of flow cooled, the mixed gas-cooler inlet takes exactly the
                    ' exchanger outlet value.
                    Tgco_newD = Tgci

                    If GasCoolerPressure < 1069.98 Then
                        If Tgco_newD <= objPerfDll.E_P_Dew(GasCoolerPressure) Then
                            clsHeatReclaimOutputFromBL.T_gc_in = objPerfDll.T_Dew_("R744", GasCoolerPressure)
                        Else
                            clsHeatReclaimOutputFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                        End If
                    Else
                        clsHeatReclaimOutputFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                    End If
                Else


                    ' Flow-weighted mix of the untouched stream and the cooled stream. For
                    ' example, a total of 100 with 40 diverted, Tco2_o 200 and Tgci 100 gives
                    ' (60*200 + 40*100)/100 = 160.
                    Tgco_newD = (Tgco_new * Tco2_o + QgcDashHR * Tgci) / TotalCompFlowRate

                    DesiredWaterFlowRate = QgcDashHR * (Tco2_o - Tgci)
                    QheatReclaim = clsHeatReclaimInputsFromBL.HxEfficiency / 100 * DesiredWaterFlowRate

                    clsHeatReclaimOutputFromBL.actualWaterFlowRate = QheatReclaim / (clsHeatReclaimOutputFromBL.TgciDashHR - clsHeatReclaimInputsFromBL.waterInletTemp) / 498.449796

                    If GasCoolerPressure < 1069.98 Then
                        If Tgco_newD <= objPerfDll.E_P_Dew(GasCoolerPressure) Then
                            clsHeatReclaimOutputFromBL.T_gc_in = objPerfDll.T_Dew_("R744", GasCoolerPressure)
                        Else
                            clsHeatReclaimOutputFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                        End If
                    Else
                        clsHeatReclaimOutputFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                    End If
                End If
                ' Equals the diverted flow times (Tco2_o - Tgci) in both branches. In the example
                ' above, 100*(200-160) = 4000 = 40*100.
                clsHeatReclaimOutputFromBL.QgcDashHR = TotalCompFlowRate * (Tco2_o - Tgco_newD)

                ' Heat rejection still left for the gas cooler after the water has taken its
                ' share.
                clsHeatReclaimOutputFromBL.CHRAfterHeatingWater = CompCHR - clsHeatReclaimOutputFromBL.QgcDashHR

                clsHeatReclaimOutputFromBL.isHeatReaclaimSuccessful = True

                Return True
            Else
                clsHeatReclaimOutputFromBL.errorMessage = "One or more heat reclaim inputs are non-numeric, please check your inputs"
                clsHeatReclaimOutputFromBL.isHeatReaclaimSuccessful = False
                Return False
            End If

        Catch ex As Exception
            clsErrorHandler.LogError(ex)
            clsHeatReclaimOutputFromBL.errorMessage = ex.Message
            clsHeatReclaimOutputFromBL.isHeatReaclaimSuccessful = False
            Return False
        Finally
            ' Runs on every exit, including the failure returns. In metric mode it converts the
            ' two capacity outputs in place, choosing the conversion by whether the capacity unit
            ' name starts with "w", checked without regard to case.
            If (clsCommonUtility.Unit = EnumUnit.METRIC) Then
                If (clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w")) Then
                    clsHeatReclaimOutputFromBL.CHRAfterHeatingWater = UnitConversion.UnitConvert(clsHeatReclaimOutputFromBL.CHRAfterHeatingWater, UConversion.USKW2KW, UnitConversion.Unit.US)
                    clsHeatReclaimOutputFromBL.QgcDashHR = UnitConversion.UnitConvert(clsHeatReclaimOutputFromBL.QgcDashHR, UConversion.USKW2KW, UnitConversion.Unit.US)
                Else
                    clsHeatReclaimOutputFromBL.CHRAfterHeatingWater = UnitConversion.UnitConvert(clsHeatReclaimOutputFromBL.CHRAfterHeatingWater, UConversion.USTR2KW, UnitConversion.Unit.US)
                    clsHeatReclaimOutputFromBL.QgcDashHR = UnitConversion.UnitConvert(clsHeatReclaimOutputFromBL.QgcDashHR, UConversion.USTR2KW, UnitConversion.Unit.US)
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same arithmetic as HeatReclaimEnabled, step for step, but writes everything to
    ''' clsHeatReclaimOutputForAEERFromBL, so AEER runs do not overwrite the standard heat reclaim
    ''' results. Any change to the formulas has to be made in both functions.
    ''' </summary>
    Private Function HeatReclaimEnabledForAEER(ByVal TotalCompFlowRate As Double, ByVal GasCoolerPressure As Double, ByVal MTDLT As Double, ByVal CompCHR As Double, Optional ByVal IsAEER As Boolean = False, Optional ByVal energyRate As Double = 0.00) As Boolean
        Dim Tgci As Double
        Dim Tgco As Double
        Dim Tco2_o As Double
        Dim Tgco_new As Double
        Dim QgcDashHR As Double
        Dim QheatReclaim As Double
        Dim DesiredWaterFlowRate As Double
        Dim waterFlowRateInLbHR As Double

        Dim TgciDash As Double
        Dim waterFlowRate As Double

        Dim h_gco_new As Double
        Dim Tgco_newD As New Double

        Try

            If IsNumeric(clsHeatReclaimInputsFromBL.waterInletTemp) And IsNumeric(clsHeatReclaimInputsFromBL.desiredWaterOutletTemp) And IsNumeric(clsHeatReclaimInputsFromBL.waterFlowRate) And IsNumeric(clsHeatReclaimInputsFromBL.HxEfficiency) And
                IsNumeric(clsHeatReclaimInputsFromBL.pumpPower) And IsNumeric(clsHeatReclaimInputsFromBL.utilizationFactor) And IsNumeric(clsHeatReclaimInputsFromBL.systemOpHoursPerDay) And IsNumeric(clsHeatReclaimInputsFromBL.minTempApproachHx) Then

                ' Same ceiling as the standard path: MTDLT minus the exchanger approach, capped
                ' again by the requested outlet temperature below.
                TgciDash = MTDLT - clsHeatReclaimInputsFromBL.minTempApproachHx

                If (clsHeatReclaimInputsFromBL.desiredWaterOutletTemp > TgciDash) Then
                    clsHeatReclaimOutputForAEERFromBL.TgciDashHR = TgciDash
                Else
                    clsHeatReclaimOutputForAEERFromBL.TgciDashHR = clsHeatReclaimInputsFromBL.desiredWaterOutletTemp
                End If

                clsHeatReclaimOutputForAEERFromBL.waterFlowRateInLbHr = clsHeatReclaimInputsFromBL.waterFlowRate * 60 * 0.1336898395721925 * 62.14

                QheatReclaim = clsHeatReclaimOutputForAEERFromBL.waterFlowRateInLbHr * (clsHeatReclaimOutputForAEERFromBL.TgciDashHR - clsHeatReclaimInputsFromBL.waterInletTemp)

                DesiredWaterFlowRate = QheatReclaim / (clsHeatReclaimInputsFromBL.HxEfficiency / 100)

                clsHeatReclaimOutputForAEERFromBL.Tco2_o = clsHeatReclaimInputsFromBL.waterInletTemp + clsHeatReclaimInputsFromBL.minTempApproachHx

                Tgco = MTDLT

                If GasCoolerPressure < 1069.98 Then
                    If clsHeatReclaimOutputForAEERFromBL.Tco2_o <= objPerfDll.T_Dew_("R744", GasCoolerPressure) Then
                        clsHeatReclaimOutputForAEERFromBL.Tco2_o = objPerfDll.T_Dew_("R744", GasCoolerPressure)
                        Tgci = objPerfDll.E_P_Dew(GasCoolerPressure)
                    Else
                        Tgci = objPerfDll.E_tp(clsHeatReclaimOutputForAEERFromBL.Tco2_o, GasCoolerPressure, "R744")
                    End If
                Else
                    Tgci = objPerfDll.E_tp(clsHeatReclaimOutputForAEERFromBL.Tco2_o, GasCoolerPressure, "R744")
                End If

                Tco2_o = objPerfDll.E_tp(Tgco, GasCoolerPressure, "R744")

                QgcDashHR = DesiredWaterFlowRate / (Tco2_o - Tgci)

                Tgco_new = TotalCompFlowRate - QgcDashHR

                ' Same clamp as the standard path. When the diverted flow would exceed the total,
                ' it is capped and the duty and water flow are rebuilt from the cap.
                If Tgco_new < 0 Then
                    Tgco_new = 0
                    QgcDashHR = TotalCompFlowRate

                    DesiredWaterFlowRate = QgcDashHR * (Tco2_o - Tgci)
                    QheatReclaim = clsHeatReclaimInputsFromBL.HxEfficiency / 100 * DesiredWaterFlowRate

                    clsHeatReclaimOutputForAEERFromBL.actualWaterFlowRate = QheatReclaim / (clsHeatReclaimOutputForAEERFromBL.TgciDashHR - clsHeatReclaimInputsFromBL.waterInletTemp) / 498.449796

                    Tgco_newD = Tgci

                    If GasCoolerPressure < 1069.98 Then
                        If Tgco_newD <= objPerfDll.E_P_Dew(GasCoolerPressure) Then
                            clsHeatReclaimOutputForAEERFromBL.T_gc_in = objPerfDll.T_Dew_("R744", GasCoolerPressure)
                        Else
                            clsHeatReclaimOutputForAEERFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                        End If
                    Else
                        clsHeatReclaimOutputForAEERFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                    End If

                Else

                    Tgco_newD = (Tgco_new * Tco2_o + QgcDashHR * Tgci) / TotalCompFlowRate

                    DesiredWaterFlowRate = QgcDashHR * (Tco2_o - Tgci)
                    QheatReclaim = clsHeatReclaimInputsFromBL.HxEfficiency / 100 * DesiredWaterFlowRate

                    clsHeatReclaimOutputForAEERFromBL.actualWaterFlowRate = QheatReclaim / (clsHeatReclaimOutputForAEERFromBL.TgciDashHR - clsHeatReclaimInputsFromBL.waterInletTemp) / 498.449796

                    If GasCoolerPressure < 1069.98 Then
                        If Tgco_newD <= objPerfDll.E_P_Dew(GasCoolerPressure) Then
                            clsHeatReclaimOutputForAEERFromBL.T_gc_in = objPerfDll.T_Dew_("R744", GasCoolerPressure)
                        Else
                            clsHeatReclaimOutputForAEERFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                        End If
                    Else
                        clsHeatReclaimOutputForAEERFromBL.T_gc_in = objPerfDll.T_pe(GasCoolerPressure, Tgco_newD, "R744")
                    End If
                End If
                ' As in the standard path, this works out to the diverted flow times (Tco2_o -
                ' Tgci).
                clsHeatReclaimOutputForAEERFromBL.QgcDashHR = TotalCompFlowRate * (Tco2_o - Tgco_newD)

                clsHeatReclaimOutputForAEERFromBL.CHRAfterHeatingWater = CompCHR - clsHeatReclaimOutputForAEERFromBL.QgcDashHR

                clsHeatReclaimOutputForAEERFromBL.isHeatReaclaimSuccessful = True

                Return True
            Else
                clsHeatReclaimOutputForAEERFromBL.errorMessage = "One or more heat reclaim inputs are non-numeric, please check your inputs"
                clsHeatReclaimOutputForAEERFromBL.isHeatReaclaimSuccessful = False
                Return False
            End If

        Catch ex As Exception
            clsErrorHandler.LogError(ex)
            clsHeatReclaimOutputForAEERFromBL.errorMessage = ex.Message
            clsHeatReclaimOutputForAEERFromBL.isHeatReaclaimSuccessful = False
            Return False
        Finally

            ' Metric conversion of the AEER capacity outputs, applied on every exit just as in the
            ' standard function.
            If (clsCommonUtility.Unit = EnumUnit.METRIC) Then
                If (clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w")) Then
                    clsHeatReclaimOutputForAEERFromBL.CHRAfterHeatingWater = UnitConversion.UnitConvert(clsHeatReclaimOutputForAEERFromBL.CHRAfterHeatingWater, UConversion.USKW2KW, UnitConversion.Unit.US)
                    clsHeatReclaimOutputForAEERFromBL.QgcDashHR = UnitConversion.UnitConvert(clsHeatReclaimOutputForAEERFromBL.QgcDashHR, UConversion.USKW2KW, UnitConversion.Unit.US)
                Else
                    clsHeatReclaimOutputForAEERFromBL.CHRAfterHeatingWater = UnitConversion.UnitConvert(clsHeatReclaimOutputForAEERFromBL.CHRAfterHeatingWater, UConversion.USTR2KW, UnitConversion.Unit.US)
                    clsHeatReclaimOutputForAEERFromBL.QgcDashHR = UnitConversion.UnitConvert(clsHeatReclaimOutputForAEERFromBL.QgcDashHR, UConversion.USTR2KW, UnitConversion.Unit.US)
                End If
            End If
        End Try
    End Function

    ''' <summary>
    ''' Turns a water flow and temperature rise into a yearly cost saving. The Double result is
    ''' returned through the String return type, so callers receive text.
    ''' </summary>
    Private Function EnergySavingsFromHeatReclaim(ByVal waterFlowRateInLbHR As Double, ByVal waterInletTemp As Double, ByVal actualWaterOutletTemp As Double, ByVal HxEfficiency As Double, ByVal usagePerDay As Double, ByVal utilizationFactor As Double, ByVal energyCost As Double) As String
        Try

            ' If any argument fails IsNumeric, the function returns the text "NA" and no number.
            If IsNumeric(waterInletTemp) And IsNumeric(energyCost) And IsNumeric(waterFlowRateInLbHR) And IsNumeric(HxEfficiency) And IsNumeric(clsHeatReclaimInputsFromBL.pumpPower) And
                IsNumeric(usagePerDay) And IsNumeric(utilizationFactor) Then

                Dim QheatReclaim As Double, totalEnergySaving As Double

                ' Heat duty from flow times temperature rise, scaled by the fixed 0.9975 factor
                ' and then by the exchanger efficiency percent.
                QheatReclaim = waterFlowRateInLbHR * (actualWaterOutletTemp - waterInletTemp) * 0.9975

                QheatReclaim = QheatReclaim * (HxEfficiency / 100)

                ' For example, 1000 flow with a 20-degree rise at 100 percent efficiency gives
                ' 19950, and this line turns that into about 5.847.
                totalEnergySaving = QheatReclaim * 0.00029307108333333

                ' Continuing the example, 10 hours a day, 365 days, a utilization of 1 and a cost
                ' of 0.1 give about 2134 a year.
                totalEnergySaving = totalEnergySaving * usagePerDay * 365 * utilizationFactor * energyCost

                Return totalEnergySaving

            Else
                Return "NA"
            End If

        Catch ex As Exception
            Return ""
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Evaluates each parallel-compressor row at the chosen inlet pressure and T_ft. It stores a
    ''' per-row summary in PC_ModelDetails, sets PCWtDLT and h_pc_wt_dis_adj, and returns the summed
    ''' mass flow.
    ''' </summary>
    Public Function CalculateTransLoadedForPC(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal MT_enthalpy As Double,
                                              ByVal optimalPressureBasedOnBestEER As Double, ByVal tmpvRG As Double, ByVal tmpvPCRGNew As Double, ByVal T_ft As Double, ByVal h_pc_rg As Double,
                                              ByVal T_PC_rg As Double) As Double

        Dim dbllowpressure As Double = 0
        Dim dblMassFlow_PC As Double = 0
        Dim dblPCEspecificratio As Double = 0
        Dim strModelDetails As String = String.Empty
        Dim Energy As Double = 0
        Dim Model As Double = 0
        Dim strPCRatingBandPclrHS As String = String.Empty
        Dim strAltPCRatingBandPclrHS As String = String.Empty
        Dim dblMFPC As Double = 0
        Try

            Dim dblEnergyPC As Double = 0
            PC_ModelDetails.Clear()

            ' Each row is a pipe-delimited record. Field 0 is the unit count, field 1 is copied
            ' into the summary, fields 14 to 23 are power coefficients and fields 25 to 34 are
            ' mass-flow coefficients.
            Dim intLength As Integer = PC_BaseCompressorCoeffData.Length - 1

            For i As Integer = 0 To intLength
                lstDblMassFlow_BoosterMT.Clear()
                lstdblCompPow_BoosterMT.Clear()

                ' The two coefficient lists are shared fields, cleared and refilled for every row,
                ' so they only ever hold the current row's ten values.
                For index As Integer = 25 To 34
                    lstDblMassFlow_BoosterMT.Add(PC_BaseCompressorCoeffData(i).Split("|")(index))
                Next

                For index As Integer = 14 To 23
                    lstdblCompPow_BoosterMT.Add(PC_BaseCompressorCoeffData(i).Split("|")(index))
                Next

                Dim optimalInletPressure As Double

                ' A pressure given as input overrides the best-EER pressure passed in. Either way,
                ' every row uses the same value.
                If OptimumPressureAsInput Then
                    optimalInletPressure = dblOptimumPressure
                Else
                    optimalInletPressure = optimalPressureBasedOnBestEER
                End If

                ' Model keeps the inlet pressure for the discharge calculation and for the final
                ' T_pe lookup after the loop.
                Model = optimalInletPressure

                dblMFPC = 0

                ' Ten-term cubic in T_ft and inlet pressure: a constant, two linear terms, three
                ' quadratic terms and four cubic terms. The power fit below uses the same term
                ' order.
                dblMFPC = _
                lstDblMassFlow_BoosterMT(0) + _
                lstDblMassFlow_BoosterMT(1) * T_ft + _
                lstDblMassFlow_BoosterMT(2) * optimalInletPressure + _
                lstDblMassFlow_BoosterMT(3) * Math.Pow(T_ft, 2) + _
                lstDblMassFlow_BoosterMT(4) * T_ft * optimalInletPressure + _
                lstDblMassFlow_BoosterMT(5) * Math.Pow(optimalInletPressure, 2) + _
                lstDblMassFlow_BoosterMT(6) * Math.Pow(T_ft, 3) + _
                lstDblMassFlow_BoosterMT(7) * optimalInletPressure * Math.Pow(T_ft, 2) + _
                lstDblMassFlow_BoosterMT(8) * T_ft * Math.Pow(optimalInletPressure, 2) + _
                lstDblMassFlow_BoosterMT(9) * Math.Pow(optimalInletPressure, 3)


                dblMFPC = dblMFPC

                ' Scales the fitted flow by the ratio of tmpvRG to tmpvPCRGNew.
                dblMFPC = dblMFPC * tmpvRG / tmpvPCRGNew

                ' Multiplies by the unit count in field 0, so a count of 0 contributes no flow.
                dblMFPC = dblMFPC * CInt(PC_BaseCompressorCoeffData(i).Split("|")(0))

                dblEnergyPC = lstdblCompPow_BoosterMT(0) + _
               lstdblCompPow_BoosterMT(1) * T_ft + _
               lstdblCompPow_BoosterMT(2) * optimalInletPressure + _
               lstdblCompPow_BoosterMT(3) * Math.Pow(T_ft, 2) + _
               lstdblCompPow_BoosterMT(4) * T_ft * optimalInletPressure + _
               lstdblCompPow_BoosterMT(5) * Math.Pow(optimalInletPressure, 2) + _
               lstdblCompPow_BoosterMT(6) * Math.Pow(T_ft, 3) + _
               lstdblCompPow_BoosterMT(7) * optimalInletPressure * Math.Pow(T_ft, 2) + _
               lstdblCompPow_BoosterMT(8) * T_ft * Math.Pow(optimalInletPressure, 2) + _
               lstdblCompPow_BoosterMT(9) * Math.Pow(optimalInletPressure, 3)

                dblEnergyPC = dblEnergyPC * CInt(PC_BaseCompressorCoeffData(i).Split("|")(0))

                ' Keeps only the interstage flash gas share. At 25 percent, a row flow of 400
                ' becomes 100, and the power is cut the same way.
                dblMFPC = interstageFlashGasRatioPercentage * dblMFPC / 100

                dblEnergyPC = interstageFlashGasRatioPercentage * dblEnergyPC / 100

                ' Dividing by field 0 again passes per-unit flow and power. A count of 0 carries
                ' no flow and skips the call, where 0/0 would give NaN.
                Dim h_pc_dis_new As Double = 0
                If CInt(PC_BaseCompressorCoeffData(i).Split("|")(0)) <> 0 Then h_pc_dis_new = calcCO2DischargeTemp(T_ft, T_PC_rg, dblEnergyPC / CInt(PC_BaseCompressorCoeffData(i).Split("|")(0)), dblMFPC / CInt(PC_BaseCompressorCoeffData(i).Split("|")(0)), Model)

                ' Summary layout: 0 is the row field 1, 1 is Energy (which stays 0), 2 is power, 3
                ' is mass flow, 4 is the ratio, 5 is the count, 6 is the per-unit discharge result
                ' and 7 is MTAdjDischargeEnthalpy.
                strPCRatingBandPclrHS = PC_BaseCompressorCoeffData(i).Split("|")(1) & "|" & Energy & "|" & dblEnergyPC & "|" & dblMFPC & _
                    "|" & dblPCEspecificratio & "|" & CInt(PC_BaseCompressorCoeffData(i).Split("|")(0)) & "|" & h_pc_dis_new & "|" & MTAdjDischargeEnthalpy

                Me.PC_ModelDetails.Add(strPCRatingBandPclrHS)

                ' Running total of scaled mass flow over all rows. This is the return value and
                ' the denominator of the weighting below.
                dbllowpressure = dbllowpressure + dblMFPC
            Next

            PCWtDLT = 0

            ' Mass-flow-weighted average of summary field 7, each row weighted by its field-3 flow
            ' divided by the total. The weights add to 1 when the total is nonzero.
            For iModelDetails As Integer = 0 To PC_ModelDetails.Count - 1
                PCWtDLT = PCWtDLT + CDbl(PC_ModelDetails(iModelDetails).Split("|")(3)) * CDbl(PC_ModelDetails(iModelDetails).Split("|")(7)) / dbllowpressure
            Next

            h_pc_wt_dis_adj = PCWtDLT

            ' Turns the weighted value into a temperature at the model pressure. Format rounds it
            ' to two decimals as text before it is stored back in PCWtDLT.
            PCWtDLT = Format(objPerfDll.T_pe(Model, PCWtDLT, strRef), "0.00")

            ' Returns the total interstage mass flow across all rows.
            Return dbllowpressure

        Catch ex As Exception
            ' After logging, the function ends without a Return, so callers get the Double default
            ' of 0.
            clsErrorHandler.LogError(ex)
        End Try
    End Function

End Class
