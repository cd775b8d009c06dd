' Splits a compressor rating's condenser heat rejection into desuperheating, two-phase condensing
' and subcooled-liquid portions, and loads that rating's data from the ratings and envelope
' databases. CalculateCondenserHeatRejection_VI gets refrigerant state enthalpies from
' clsCommonUtility.objPerfDll and multiplies each enthalpy drop by mass flow.
' CalcHeatRejecPercentage turns those three products into percentages, and the method then spreads
' a total over them: capacity plus converted power, less any ventilation heat or vapor-injection
' capacity gain. For vapor-injection runs with mechanical subcooling,
' ReCalcFor0FSubcooling_Capacity calls FillResultBoxData and its helpers to fill the shared
' InputSystem, which GetUseVoltCode and objPerfDll.PerfVals then read, so the order of these calls
' matters. Many intermediate values are rounded through Format or FormatNumber strings and
' converted back to Double, which relies on the culture set in the constructor.
Option Strict Off
Option Explicit On
Imports System.Globalization
Imports CommonUtility

''' <summary>
''' With Option Strict Off, the many Format(...) and FormatNumber(...) string results assigned to
''' Double fields and locals are converted implicitly.
''' </summary>
Public Class clsCalcCondenserHeatRejection

    ''' <summary>
    ''' Intermediate pressures, entropy and enthalpies written by
    ''' CalculateCondenserHeatRejection_VI; they stay set between calls, and each step in that
    ''' method reads values stored by earlier steps.
    ''' </summary>
    Dim dblSuctionEvapPressure As Double
    Dim dblSuctionCondPressure As Double
    Dim dblEntropy As Double
    Dim dblEnthalpyofSuperheatedVapor As Double
    Dim dblEnthalpyofSaturatedVapor As Double
    Dim dblEnthalpyatSaturatedLiquid As Double
    Dim dblEnthalpyToLiquidTempatHRXExit As Double
    Dim dblEnthalpyatSuctionConditions As Double
    Dim dblEnthalpyToLiquidTempatCondenserExit As Double
    Dim dblEnthalpyToLiquidTempatEconomizerExit As Double
    Dim dblEconomizerLoad As Double
    Dim dblEnthalpyToLiquidTempatNaturalSubcooling As Double
    Dim dblEnthalpyToLiquidTempatMechanicalSubcooling As Double
    ''' <summary>
    ''' Mass flow times the enthalpy drop across natural subcooling and across mechanical or
    ''' economizer subcooling; the mechanical value decides which capacity branch the
    ''' vapor-injection path takes.
    ''' </summary>
    Dim CHRatNaturalSubcooling As Double
    Dim CHRatMechanicalSubcooling As Double
    Public TableEnvTe(50) As Decimal
    Public TableEnvTc(50) As Decimal
    Public TeString As String
    Public TcString As String
    ''' <summary>
    ''' Eleven slots each (indices 0 to 10), filled by GetVaporInjectionCoefficients in the column
    ''' order of the vapor ratings table.
    ''' </summary>
    Public CC(10) As String
    Public CI(10) As String
    ''' <summary>
    ''' Shared rating state: FillResultBoxData fills it, and ReCalcFor0FSubcooling_Capacity and
    ''' GetUseVoltCode read and partly overwrite it.
    ''' </summary>
    Public InputSystem As New InputsSystemReport
    ''' <summary>
    ''' Template name taken from element 1 of the template lookup in FillResultBoxData.
    ''' </summary>
    Public UseTemplate As String
    Private dtRatings As New DataTable
    Private objclsCalculateIsentropicEfficiency_VI As New clsCalculateIsentropicEfficiency_VI

    ''' <summary>
    ''' Sets the culture of the whole current thread, not just this object, to en-US, so that
    ''' Format, FormatNumber and CDbl read and write "." decimals consistently. Any failure is
    ''' ignored and the existing culture stays.
    ''' </summary>
    Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim Temp = ""
        End Try
    End Sub
    ''' <summary>
    ''' Loads the rating, rebuilds the performance inputs and asks PerfVals for a result at the
    ''' given Te, Tc and return gas, passing 0 in the argument after RG. It returns pieces 2 and 3
    ''' of the pipe-separated result as integers, and the caller uses only the first. It has no Try,
    ''' so a missing rating or a short result string throws to the caller.
    ''' </summary>
    Function ReCalcFor0FSubcooling_Capacity(ByVal RefrigernatSplitVal As String, ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal strRatingRefNo As String) As Integer()

        Dim UseTempInjetion As Integer = 0
        Dim UseTempVaporInjetion As Integer = 0

        Dim ArrayLength() As Integer = New Integer(1) {}


        ' Must come first: every InputSystem value read below (model, coefficients, application,
        ' template, frequency) is filled here.
        Call FillResultBoxData(Trim(strRatingRefNo))
        InputSystem.UseVoltCode = GetUseVoltCode()
        Dim UseTC As String
        Dim kk As Boolean
        ' Any volt code containing "TA5" is replaced by a fixed "TA5    230-3-60" string.
        If InputSystem.UseVoltCode.Contains("TA5") Then
            InputSystem.UseVoltCode = "TA5    230-3-60"
        End If
        ' Runs after FillResultBoxData, so it overrides any EconBaseRRNo loaded from the vapor
        ' ratings table.
        InputSystem.EconBaseRRNo = "NA"
        ' A constant-return-gas flag containing "y" in any case selects "RG" mode; anything else
        ' selects "SH".
        If InputSystem.ConstRG.ToLower.Contains("y") Then
            UseTC = "RG"
        Else
            UseTC = "SH"
        End If
        ' True only when the refrigerant name contains "407C".
        kk = IIf(InputSystem.Refrigerant.Contains("407C"), True, False)
        Dim PType As String = InputSystem.ProdType

        ' Changes InputSystem.ProdType in place; the change lasts until FillResultBoxData reloads
        ' the rating on the next call.
        If clsCommonUtility.IsDiscusCorrection And InputSystem.Application.StartsWith("L") And InputSystem.ProdType = "D" Then
            InputSystem.ProdType = "D_Correction"
        End If

        ' The performance object takes its model from this property, so it must be set before
        ' PerfVals.
        clsCommonUtility.objPerfDll.Model = InputSystem.Model

        Dim strPerfVals As String = clsCommonUtility.objPerfDll.PerfVals(Te, Tc, RefrigernatSplitVal, RG, 0, UseTC, kk, InputSystem.MidDew, InputSystem.UseVoltCode, Convert.ToInt32(InputSystem.Frequency), CDbl(InputSystem.SC_File), CDbl(InputSystem.RG_File), CDbl(InputSystem.SH_File), InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, clsCommonUtility.UseMetric, Convert.ToDouble(InputSystem.EvapSuperHeat), clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, "")

        Dim ResultArr As String() = strPerfVals.Split("|")

        ' Pieces 2 and 3 of the "|"-separated string; the leading piece is whatever comes before
        ' the first "|".
        ArrayLength(0) = CInt(ResultArr(2))
        ArrayLength(1) = CInt(ResultArr(3))

        Return ArrayLength

    End Function

    ''' <summary>
    ''' Returns three heat-rejection values (desuperheat, two-phase, subcooled) in the capacity
    ''' unit, or Nothing if any step throws. Condenser mass flow is evaporator flow plus injection
    ''' flow; all three components are first found from enthalpies, then used only as percentages of
    ''' a total built from capacity and power.
    ''' </summary>
    Function CalculateCondenserHeatRejection_VI(ByVal RefrigernatSplitVal As String, ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal EvapExitRefrigMassFlow As Double, _
                                                 ByVal InjectionSideRefrigMassFlow As Double, MechorEconomizerSubcooling As Double, ByVal dblSubcooling As Double, _
                                                 ByVal dblCondSubcool As Double, ByVal liquidtemp As Double, ByVal CompCapacity As Double, ByVal CompPower As Double, ByVal NaturalSubcooling As Double, Optional ByVal strRatingRefNo As String = "", Optional ByVal strQty As String = "", Optional ByVal strSetting As String = "") As Double()

        Dim dblCondenserRefrigMassFlow As Double

        Try
            Dim dblCHRValues(2) As Double
            Dim percentVal(2) As Double
            Dim dblHeatRej As Double = 0
            Dim SetCount As Integer = 0
            Dim dblCHRDown() As Double = New Double(2) {}
            Dim strTempUnit As String
            Dim strPressureUnit As String
            Dim dblTranscriticalCHR As Double

            ' For R-744 in transcritical mode there is no condensing phase split: the whole
            ' capacity plus power is returned in slot 0 and the other two are 0.
            If RefrigernatSplitVal.Contains("744") And clsCommonUtility.IsTranscritical Then
                If clsCommonUtility.Unit = EnumUnit.Metric Then
                    If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                        ' 0.85984 and 3.413 are the usual watt-to-kcal/h and watt-to-Btu/h
                        ' factors; in watt output the power is added as it is. Format "0" rounds
                        ' to a whole number before conversion back to Double.
                        dblTranscriticalCHR = Format(CompCapacity + CompPower, "0")
                    Else
                        dblTranscriticalCHR = Format(CompCapacity + (CompPower * 0.85984), "0")
                    End If
                Else
                    dblTranscriticalCHR = Format(CompCapacity + (CompPower * 3.413), "0")
                End If
                dblCHRValues(0) = dblTranscriticalCHR
                dblCHRValues(1) = 0
                dblCHRValues(2) = 0
                Return dblCHRValues
            End If

            ' In vapor-injection mode, when the total subcooling covers the mechanical or
            ' economizer part, that part is taken out of it and zeroed. For example, 15 and 10
            ' become 5 and 0; the liquid temperature then drops by 5 only, and
            ' CHRatMechanicalSubcooling later works out to 0.
            If clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI Then
                If MechorEconomizerSubcooling <> 0 Then
                    If dblSubcooling >= MechorEconomizerSubcooling Then
                        dblSubcooling = dblSubcooling - MechorEconomizerSubcooling
                        MechorEconomizerSubcooling = 0
                    End If
                End If
            End If

            dblCondenserRefrigMassFlow = EvapExitRefrigMassFlow + InjectionSideRefrigMassFlow
            strTempUnit = IIf(clsCommonUtility.Unit = EnumUnit.English, "E", "S")
            If clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
                strPressureUnit = "A"
            Else
                strPressureUnit = "A"
            End If

            Dim PD As Double = -0.01704 * Tc + 5.61E-05 * Tc ^ 2 + 1.314

            ' Its result is not stored; BPT is read from the same object right after, as the
            ' saturated liquid temperature downstream of the heat exchanger.
            clsCommonUtility.objPerfDll.LiquidTemp(Tc, Te, dblSubcooling, "R-" & RefrigernatSplitVal)
            ' Dew-point pressures at evaporating and condensing temperature, rounded to three
            ' decimals; later property calls use these rounded values.
            dblSuctionEvapPressure = Math.Round(clsCommonUtility.objPerfDll.P_Dew_("", Te), 3)
            dblSuctionCondPressure = Math.Round(clsCommonUtility.objPerfDll.P_Dew_("", Tc), 3)
            Dim dblTempSatLiquidDownstreamHRX As Double
            dblTempSatLiquidDownstreamHRX = Math.Round(clsCommonUtility.objPerfDll.BPT, 2)
            ' Entropy at return-gas temperature and suction pressure; holding it constant up to
            ' condensing pressure gives the discharge enthalpy for an isentropic compression.
            dblEntropy = Math.Round(clsCommonUtility.objPerfDll.S_tp(RG, dblSuctionEvapPressure, "R" & RefrigernatSplitVal), 5)
            dblEnthalpyofSuperheatedVapor = Math.Round(clsCommonUtility.objPerfDll.E_ps(dblSuctionCondPressure, dblEntropy, "R" & RefrigernatSplitVal), 2)

            Dim Eg, ug, Vg As Double
            Dim TD As Double = clsCommonUtility.objPerfDll.T_Dew_("", dblSuctionCondPressure)
            ' Quantity code 2 fills the three ByRef outputs with vapor-side properties; Vg is then
            ' taken as the saturated vapor enthalpy at condensing pressure.
            clsCommonUtility.objPerfDll.ThermalQty("R" & RefrigernatSplitVal, dblSuctionCondPressure, 2, Vg, ug, Eg)
            dblEnthalpyofSaturatedVapor = Format(Vg, "0.00")


            ' Suction enthalpy is used only in the fallback capacity calculation when the
            ' recalculated capacity comes back as 0.
            dblEnthalpyatSuctionConditions = Math.Round(clsCommonUtility.objPerfDll.E_tp(RG, dblSuctionEvapPressure, "R" & RefrigernatSplitVal), 2)

            'Enthalpy at Saturated liquid at condenser exit
            TD = clsCommonUtility.objPerfDll.T_Dew_("", dblSuctionCondPressure)
            ' Saturated liquid enthalpy at the bubble temperature from LiquidTemp; this is the
            ' boundary between the two-phase and subcooled portions.
            Vg = clsCommonUtility.objPerfDll.Enthalpy_L_("", dblTempSatLiquidDownstreamHRX)
            dblEnthalpyatSaturatedLiquid = Format(Vg, "0.000")


            'Enthalpy at Sat temp of liquid
            Dim DblLiqTemp As Double
            Dim Vl, Ul, El1 As Double
            ' Vapor-injection mode subtracts the (possibly reduced) subcooling from the bubble
            ' temperature; otherwise the caller's liquid temperature is used directly.
            If clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI Then
                DblLiqTemp = dblTempSatLiquidDownstreamHRX - dblSubcooling
            Else
                DblLiqTemp = liquidtemp
            End If
            Dim DblPres As Double

            ' Liquid enthalpy is found through the bubble pressure at the liquid temperature and
            ' quantity code 1, which fills Vl with liquid properties.
            DblPres = clsCommonUtility.objPerfDll.P_Bubble_("", DblLiqTemp)
            clsCommonUtility.objPerfDll.ThermalQty("R" & RefrigernatSplitVal, DblPres, 1, Vl, Ul, El1)
            dblEnthalpyToLiquidTempatCondenserExit = Format(Vl, "0.000")


            ' Natural subcooling is taken off after the condenser exit temperature, so the
            ' natural-subcooling enthalpy is always lower in temperature than the condenser exit.
            DblLiqTemp = DblLiqTemp - NaturalSubcooling
            DblPres = clsCommonUtility.objPerfDll.P_Bubble_("", DblLiqTemp)
            clsCommonUtility.objPerfDll.ThermalQty("R" & RefrigernatSplitVal, DblPres, 1, Vl, Ul, El1)
            dblEnthalpyToLiquidTempatNaturalSubcooling = Format(Vl, "0.000")

            ' Mechanical subcooling is applied on top of natural subcooling. The
            ' non-vapor-injection branch stores an economizer exit enthalpy instead, and the
            ' mechanical enthalpy field keeps whatever value it last had;
            ' CHRatMechanicalSubcooling is read only in vapor-injection mode.
            If (clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI) Then
                DblLiqTemp = DblLiqTemp - MechorEconomizerSubcooling

                DblPres = clsCommonUtility.objPerfDll.P_Bubble_("", DblLiqTemp)
                clsCommonUtility.objPerfDll.ThermalQty("R" & RefrigernatSplitVal, DblPres, 1, Vl, Ul, El1)
                dblEnthalpyToLiquidTempatMechanicalSubcooling = Format(Vl, "0.000")
            Else
                DblPres = clsCommonUtility.objPerfDll.P_Bubble_("", liquidtemp)
                clsCommonUtility.objPerfDll.ThermalQty("R" & RefrigernatSplitVal, DblPres, 1, Vl, Ul, El1)
                dblEnthalpyToLiquidTempatEconomizerExit = Format(Vl, "0.000")
            End If


            ' For example, with flow 500 and enthalpies 130 superheated, 115 saturated vapor, 45
            ' saturated liquid and 40 at condenser exit, the three slots are 7500, 35000 and 2500.
            dblCHRValues(0) = Format(dblCondenserRefrigMassFlow * (dblEnthalpyofSuperheatedVapor - dblEnthalpyofSaturatedVapor), "0")
            dblCHRValues(1) = Format(dblCondenserRefrigMassFlow * (dblEnthalpyofSaturatedVapor - dblEnthalpyatSaturatedLiquid), "0")
            dblCHRValues(2) = Format(dblCondenserRefrigMassFlow * (dblEnthalpyatSaturatedLiquid - dblEnthalpyToLiquidTempatCondenserExit), "0")

            CHRatNaturalSubcooling = Format(dblCondenserRefrigMassFlow * (dblEnthalpyToLiquidTempatCondenserExit - dblEnthalpyToLiquidTempatNaturalSubcooling), "0")

            CHRatMechanicalSubcooling = Format(dblCondenserRefrigMassFlow * (dblEnthalpyToLiquidTempatNaturalSubcooling - dblEnthalpyToLiquidTempatMechanicalSubcooling), "0")
            ' The natural-subcooling drop is counted as subcooled heat. With a natural-subcooling
            ' enthalpy of 38, 1000 is added, making 3500 of a 46000 total.
            dblCHRValues(2) += CHRatNaturalSubcooling
            ' These percentages carry the enthalpy-based split into the final values below; in the
            ' example they are 16.3, 76.1 and 7.6.
            percentVal = CalcHeatRejecPercentage(dblCHRValues(0), dblCHRValues(1), dblCHRValues(2), dblCHRValues(0) + dblCHRValues(1) + dblCHRValues(2))


            Dim Capacity1500Value As Integer
            Dim KW1500Value As Integer = 0
            Dim ReCalCapacity As Integer
            Dim V11 As Double

            ' In vapor-injection mode with a nonzero mechanical subcooling load, the capacity
            ' without that subcooling is recalculated so that the capacity gained from it can be
            ' taken off the heat rejection.
            If (clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI) Then
                If CHRatMechanicalSubcooling <> 0 Then
                    ' Rating reference numbers and quantities are comma lists paired by position,
                    ' so strQty needs at least as many entries as strRatingRefNo when it is not
                    ' blank.
                    Dim temp1() As String = strRatingRefNo.Split(",")
                    Dim temp3() As String = strQty.Split(",")
                    For Index = 0 To temp1.Length - 1
                        Dim ReCalcArray() As Integer = ReCalcFor0FSubcooling_Capacity(RefrigernatSplitVal, Te, Tc, RG, temp1(Index))
                        ' With no quantities each pass overwrites the result, so the last rating's
                        ' capacity is used; with quantities the capacities are summed, each times
                        ' its quantity.
                        If strQty.Trim = "" Then
                            ReCalCapacity = ReCalcArray(0)
                        Else
                            ReCalCapacity = CInt(ReCalCapacity + ReCalcArray(0) * CDbl(temp3(Index)))
                        End If
                    Next
                    ' If no recalculated capacity is available, capacity is rebuilt from condenser
                    ' mass flow times the suction-to-saturated-liquid enthalpy drop, and
                    ' KW1500Value stays 0.
                    If ReCalCapacity = 0 Then
                        Capacity1500Value = Format(dblCondenserRefrigMassFlow * (dblEnthalpyatSuctionConditions - dblEnthalpyatSaturatedLiquid), "0")
                        CompCapacity = clsCommonUtility.objPerfDll.COPRound(Capacity1500Value, 1)
                    Else
                        ' KW1500Value is the capacity gained from subcooling. For example, in
                        ' Btu/h with capacity 60000, recalculated 55000 and power 5000 W, V11 is
                        ' 77065, Capacity1500Value is 72065 and KW1500Value is 5000.
                        If clsCommonUtility.Unit = EnumUnit.Metric Then
                            If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                                Capacity1500Value = Format(ReCalCapacity + CompPower, "0")
                                V11 = Format(CompCapacity + CompPower, "0")
                                KW1500Value = CInt(V11 - Capacity1500Value)
                                V11 = Format(CompCapacity + CompPower - KW1500Value, "0")
                            Else
                                Capacity1500Value = Format(ReCalCapacity + (CompPower * 0.85984), "0")
                                V11 = Format(CompCapacity + (CompPower * 0.85984), "0")
                                KW1500Value = CInt(V11 - Capacity1500Value)
                                V11 = Format(CompCapacity + (CompPower * 0.85984) - KW1500Value, "0")
                            End If
                        Else
                            Capacity1500Value = Format(ReCalCapacity + (CompPower * 3.413), "0")
                            V11 = Format(CompCapacity + (CompPower * 3.413), "0")
                            KW1500Value = CInt(V11 - Capacity1500Value)
                            V11 = Format(CompCapacity + (CompPower * 3.413) - KW1500Value, "0")
                        End If
                    End If

                Else
                    ' No mechanical subcooling load: the total is capacity plus converted power,
                    ' with nothing taken off.
                    If clsCommonUtility.Unit = EnumUnit.Metric Then
                        If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                            V11 = Format(CompCapacity + CompPower, "0")
                        Else
                            V11 = Format(CompCapacity + (CompPower * 0.85984), "0")
                        End If

                    Else

                        V11 = Format(CompCapacity + (CompPower * 3.413), "0")

                    End If

                End If
            Else
                If clsCommonUtility.Unit = EnumUnit.Metric Then
                    If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                        V11 = Format(CompCapacity + CompPower, "0")
                    Else
                        V11 = Format(CompCapacity + (CompPower * 0.85984), "0")
                    End If
                Else
                    V11 = Format(CompCapacity + (CompPower * 3.413), "0")
                End If
            End If

            ' interx is 10 on both branches.
            Dim interx As Double
            If clsCommonUtility.SeldalixParent = EnumSeldalixParent.MUC Then
                interx = 10
            Else
                interx = 10
            End If
            Dim V1 As Object
            ' The PD polynomial is evaluated in Fahrenheit, so a metric Tc is converted first; Tc
            ' is ByVal, so the caller's value is unchanged.
            If clsCommonUtility.Unit = EnumUnit.Metric Then
                V1 = Tc
                Tc = UnitConversion.UnitConvert(Tc, UConversion.TemperatureCtoF, 1)
            End If
            PD = -0.01704 * Tc + 5.61E-05 * Tc ^ 2 + 1.314
            ' Heat lost to the machine room. For example, at Tc 100 F and 5000 W, PD is 0.171, PD1
            ' is 855, V22 is 269 and V3 is 2919 Btu/h; V4 then takes 20 percent, 584.
            Dim PD1 As Double = FormatNumber(CompPower * PD, 0)
            Dim V22 As Double = FormatNumber(PD1 * 3.413 / (1.085 * interx), 0)
            Dim V3 As Double = FormatNumber(V22 * 1.085 * interx, 0)
            ' V3 is worked out in Btu/h and converted afterwards to watts or kcal/h to match the
            ' capacity unit.
            If clsCommonUtility.Unit = EnumUnit.Metric Then
                If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                    V3 = UnitConversion.UnitConvert(V3, UConversion.FromBTUToW, 0)
                Else
                    V3 = UnitConversion.UnitConvert(V3, UConversion.FromBTUToKcal, 0)
                End If
            End If

            Dim V4 As Double = FormatNumber(0.2 * V3, 0)

            ' Recomputes the vapor-injection total with KW1500Value removed; when the fallback
            ' branch ran, KW1500Value is 0 and the rebuilt capacity is used.
            If clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI Then
                If clsCommonUtility.Unit = EnumUnit.Metric Then
                    If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                        V11 = Format(CompCapacity + CompPower - KW1500Value, "0")

                    Else
                        V11 = Format(CompCapacity + (CompPower * 0.85984) - KW1500Value, "0")
                    End If
                Else
                    V11 = Format(CompCapacity + (CompPower * 3.413) - KW1500Value, "0")
                End If
            End If
            Dim V2 As Double
            ' Forced ventilation with heat included takes the full V3 off the total; natural
            ' ventilation at 314 takes the smaller V4.
            If clsCommonUtility.MechanicalRoomVentilAir.ToLower.Contains("forced") AndAlso clsCommonUtility.CHRIncludeOrExclude.ToLower.Contains("include") Then
                V2 = FormatNumber(V11 - V3, 0)
                dblCHRValues(0) = Format((percentVal(0) / 100) * V2, "0")
                dblCHRValues(1) = Format((percentVal(1) / 100) * V2, "0")
                ' Slot 2 is the remainder rather than its own percentage, so the three always add
                ' to V2 despite rounding; it is set to 0 when rounding or the percentages would
                ' make it negative.
                dblCHRValues(2) = Format(V2 - dblCHRValues(0) - dblCHRValues(1), "0")
                If dblCHRValues(2) < 0 Then
                    dblCHRValues(2) = 0
                End If
            ElseIf clsCommonUtility.MechanicalRoomVentilAir.ToLower.Contains("natural") AndAlso clsCommonUtility.CHRIncludeOrExclude.ToLower.Contains("include") Then
                V2 = FormatNumber(V11 - V4, 0)
                dblCHRValues(0) = Format((percentVal(0) / 100) * V2, "0")
                dblCHRValues(1) = Format((percentVal(1) / 100) * V2, "0")
                dblCHRValues(2) = Format(V2 - dblCHRValues(0) - dblCHRValues(1), "0")
                If dblCHRValues(2) < 0 Then
                    dblCHRValues(2) = 0
                End If
            Else
                If clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI Then
                    If clsCommonUtility.Unit = EnumUnit.Metric Then
                        If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                            V2 = Format((CompCapacity + CompPower - KW1500Value), "0")
                        Else
                            V2 = Format((CompCapacity + (CompPower * 0.85984) - KW1500Value), "0")
                        End If
                    Else
                        V2 = Format((CompCapacity + (CompPower * 3.413) - KW1500Value), "0")
                    End If
                Else
                    If clsCommonUtility.Unit = EnumUnit.Metric Then
                        If clsCommonUtility.UUnitCapacity.ToLower.StartsWith("w") Then
                            V2 = Format((CompCapacity + CompPower), "0")
                        Else
                            V2 = Format((CompCapacity + (CompPower * 0.85984)), "0")
                        End If
                    Else
                        V2 = Format((CompCapacity + (CompPower * 3.413)), "0")
                    End If
                End If


                dblCHRValues(0) = Format((percentVal(0) / 100) * V2, "0")
                dblCHRValues(1) = Format((percentVal(1) / 100) * V2, "0")
                dblCHRValues(2) = Format(V2 - dblCHRValues(0) - dblCHRValues(1), "0")
                If dblCHRValues(2) < 0 Then
                    dblCHRValues(2) = 0
                End If

            End If

            dblCHRDown = dblCHRValues
            Return dblCHRDown
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Splits a total heat rejection by given desuperheat and two-phase percentages, with the
    ''' subcooled part as the remainder; power is always converted with 3.413. If anything throws,
    ''' the function falls through and returns Nothing.
    ''' </summary>
    Public Function CalcCHRvalues_Capacity_Power(ByVal MechorEconomizerSubcooling As Double, dblCapacityatNaturalSubcooling As Double, ByVal Dsuper As Double, ByVal TwoPhase As Double, _
    ByVal SubcPerc As Double, ByVal Subc As Double, CompCapacity As Double, CompPower As Double) As Double()

        Dim dblCHR As Double
        Try

            Dim dblCHRValues(2) As Double
            dblCHR = 0
            If clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI Then
                ' No subcooling loads: the total is capacity plus power in Btu/h, and a negative
                ' remainder is set to 0.
                If MechorEconomizerSubcooling = 0 AndAlso dblCapacityatNaturalSubcooling = 0 Then
                    dblCHR = Format(CompCapacity + (CompPower * 3.413), "0")

                    dblCHRValues(0) = Format(Dsuper / 100 * dblCHR, "0")
                    dblCHRValues(1) = Format(TwoPhase / 100 * dblCHR, "0")
                    dblCHRValues(2) = Format(dblCHR - dblCHRValues(0) - dblCHRValues(1), "0")
                    If dblCHRValues(2) < 0 Then
                        dblCHRValues(2) = 0
                    End If
                ElseIf MechorEconomizerSubcooling <> 0 AndAlso dblCapacityatNaturalSubcooling = 0 Then
                    dblCHR = Format(CompCapacity + (CompPower * 3.413) - Subc, "0")
                    dblCHRValues(0) = Format(Dsuper / 100 * dblCHR, "0")
                    dblCHRValues(1) = Format(TwoPhase / 100 * dblCHR, "0")
                    dblCHRValues(2) = Format(0, "0")
                Else
                    dblCHR = dblCapacityatNaturalSubcooling
                    dblCHRValues(0) = Format(Dsuper / 100 * dblCHR, "0")
                    dblCHRValues(1) = Format(TwoPhase / 100 * dblCHR, "0")
                    dblCHRValues(2) = Format(dblCHR - dblCHRValues(0) - dblCHRValues(1), "0")
                End If

            Else
                dblCHR = Format(CompCapacity + (CompPower * 3.413), "0")

                dblCHRValues(0) = Format(Dsuper / 100 * dblCHR, "0")
                dblCHRValues(1) = Format(TwoPhase / 100 * dblCHR, "0")
                dblCHRValues(2) = Format(dblCHR - dblCHRValues(0) - dblCHRValues(1), "0")
            End If

            Return dblCHRValues

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Sum of the three portions rounded to one decimal; Math.Round defaults to round-half-to-even,
    ''' so 100.25 becomes 100.2.
    ''' </summary>
    Function CalcTotalCHR(ByVal dblDesuperheating As Double, ByVal dblTwoPhase As Double, ByVal dblSubcooled As Double) As Double
        Try

            CalcTotalCHR = Math.Round(dblDesuperheating + dblTwoPhase + dblSubcooled, 1)
            Return CalcTotalCHR
        Catch ex As Exception

        End Try

    End Function
    '   Heat rejection percentge value calculate

    Function CalcHeatRejecPercentage(ByVal Dsuper As Double, ByVal TwoPhase As Double, ByVal Subc As Double, ByVal TotalVal As Double) As Double()

        Try


            Dim D_Super, Sub1, TwoPhase1 As Double
            D_Super = 0
            Sub1 = 0
            TwoPhase1 = 0

            ' Each portion as a percentage of TotalVal, rounded to one decimal, so the three need
            ' not add to exactly 100. For example, 300, 1500 and 200 out of 2000 give 15.0, 75.0
            ' and 10.0. Any failure returns Nothing.
            D_Super = Format(CDbl(Dsuper * 100 / TotalVal), "0.0")
            TwoPhase1 = Format(CDbl(TwoPhase * 100 / TotalVal), "0.0")
            Sub1 = Format(CDbl(Subc * 100 / TotalVal), "0.0")

            Dim HeatRejec(2) As Double
            HeatRejec(0) = D_Super
            HeatRejec(1) = TwoPhase1
            HeatRejec(2) = Sub1


            Return HeatRejec

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    Function CalcHeatRejecPercentageTotal(ByVal Dsuper As Double, ByVal TwoPhase As Double, ByVal Subc As Double) As Double

        Try
            Dim D_Super, Sub1, TwoPhase1 As Double
            Dim TotalValue As Double
            Dim TotalVal As Double
            D_Super = 0
            Sub1 = 0
            TwoPhase1 = 0
            TotalValue = 0
            ' Returns a subcooling percentage that fills up to 100, or 0 when the three already
            ' add up to 100. For example, 20, 70 and 9.9 give 10. With Subc 0, 20, 70 and 0 also
            ' give 10.
            TotalVal = Dsuper + TwoPhase + Subc

            ' D_Super holds the sum of desuperheat and two-phase, not desuperheat alone.
            D_Super = Dsuper + TwoPhase

            If Subc = 0 And TotalVal <> 100 Then
                Sub1 = 100 - D_Super
            ElseIf TotalVal <> 100 Then
                Sub1 = 100 - D_Super
            End If
            CalcHeatRejecPercentageTotal = Sub1
            Return CalcHeatRejecPercentageTotal
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Loads one rating row and copies its fields, coefficient strings, template, envelope and CFH
    ''' into InputSystem. Any failure is rethrown, so callers see the original exception.
    ''' blnIsFromCapacitySetup is not read.
    ''' </summary>
    Sub FillResultBoxData(ByVal RatingRefNo As String, Optional ByVal blnIsFromCapacitySetup As Boolean = False)
        Try
            Dim dtRatings As New DataTable
            Dim dtCompList As New DataTable
            Dim strColumnName2, strColumnName As String


            dtRatings = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_rating where rt_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            ' An unknown ref no throws at Rows(0). The Catch passes it on to the caller.
            InputSystem.Model = dtRatings.Rows(0)("rt_Model")

            ' Each coefficient string starts with "|" and gets value plus "|" per matching column,
            ' for example "|1.2|3.4|", in the table's column order.
            InputSystem.CapacityCoeff = "|"
            InputSystem.PowerCoeff = "|"
            InputSystem.CurrentCoeff = "|"
            InputSystem.MFCoeff = "|"
            For Each clm As DataColumn In dtRatings.Columns
                strColumnName2 = clm.ColumnName
                ' Only five-character names containing upper-case "RT_" qualify; the letter after
                ' "_" picks capacity (C), power (W), current (A) or mass flow (M).
                If strColumnName2.Length = 5 And strColumnName2.IndexOf("RT_") >= 0 Then
                    strColumnName = strColumnName2.Substring(strColumnName2.IndexOf("_") + 1, 1)
                    Select Case strColumnName
                        Case "C"
                            InputSystem.CapacityCoeff = InputSystem.CapacityCoeff & dtRatings.Rows(0)(strColumnName2).ToString & "|"
                        Case "W"
                            InputSystem.PowerCoeff = InputSystem.PowerCoeff & dtRatings.Rows(0)(strColumnName2).ToString & "|"
                        Case "A"
                            InputSystem.CurrentCoeff = InputSystem.CurrentCoeff & dtRatings.Rows(0)(strColumnName2).ToString & "|"
                        Case "M"
                            InputSystem.MFCoeff = InputSystem.MFCoeff & dtRatings.Rows(0)(strColumnName2).ToString & "|"
                    End Select
                End If
            Next
            InputSystem.RatingRefNo = dtRatings.Rows(0)("rt_RatingRefNo")
            ' Null defaults: accuracy 0; return gas 65 at 515 (also when empty); ambient 95;
            ' tested volts 460; published performance number "0".
            InputSystem.Accuracy = IIf(IsDBNull(dtRatings.Rows(0)("RT_Accuracy")), 0, dtRatings.Rows(0)("RT_Accuracy"))
            InputSystem.ConstSuperHeat = dtRatings.Rows(0)("rt_ConstSuperHeat")
            InputSystem.ConstRG = dtRatings.Rows(0)("rt_ConstRG")
            InputSystem.SC_File = dtRatings.Rows(0)("rt_Subcool")
            InputSystem.SH_File = dtRatings.Rows(0)("rt_SuperHeat")
            InputSystem.Application = dtRatings.Rows(0)("rt_Application")
            InputSystem.RG_File = IIf(IsDBNull(dtRatings.Rows(0)("RT_ReturnGasTemp")), 65, IIf(dtRatings.Rows(0)("RT_ReturnGasTemp").ToString = "", 65, dtRatings.Rows(0)("RT_ReturnGasTemp").ToString))
            InputSystem.ApprVoltageCodes = dtRatings.Rows(0)("rt_ApprVoltageCodes")

            ' These application codes mark a vapor-injection rating, and only for them are the
            ' vapor coefficients loaded.
            If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Then
                InputSystem.EVIFlag = True
                Call GetVaporInjectionCoefficients(RatingRefNo)
            Else
                InputSystem.EVIFlag = False

            End If

            InputSystem.Refrigerant = dtRatings.Rows(0)("rt_Refrigerant")
            InputSystem.Frequency = dtRatings.Rows(0)("rt_Frequency")

            InputSystem.PubCodeFile = dtRatings.Rows(0)("rt_PubCode")
            InputSystem.PubCode = dtRatings.Rows(0)("rt_PubCode")

            InputSystem.Booster = dtRatings.Rows(0)("rt_Booster")
            InputSystem.DemCool = dtRatings.Rows(0)("rt_DemCool")
            InputSystem.TwoStg = dtRatings.Rows(0)("rt_TwoStg")
            InputSystem.TwoStgwSC = dtRatings.Rows(0)("rt_TwoStgwSC")
            InputSystem.Ambient = IIf(IsDBNull(dtRatings.Rows(0)("rt_Ambient")), 95, IIf(dtRatings.Rows(0)("rt_Ambient").ToString = "", 95, dtRatings.Rows(0)("rt_Ambient").ToString))
            InputSystem.Phase = dtRatings.Rows(0)("rt_Phase")

            InputSystem.MidDew = PerformanceData.ConvertMixRefrigerant_MidToDewPoint(InputSystem.Refrigerant, dtRatings.Rows(0)("rt_MidDew"))
            InputSystem.PubPerfNo = IIf(IsDBNull(dtRatings.Rows(0)("RT_PubPerfNo")), "0", dtRatings.Rows(0)("RT_PubPerfNo"))


            InputSystem.TestedVolts = IIf(IsDBNull(dtRatings.Rows(0)("rt_TestedVolts")), 460, dtRatings.Rows(0)("rt_TestedVolts"))
            InputSystem.ProdType = dtRatings.Rows(0)("rt_ProdType")
            InputSystem.RoundingMethod = dtRatings.Rows(0)("RT_RoundingMethod")
            InputSystem.RT_Template = dtRatings.Rows(0)("RT_Template")

            ' The database template lookup is tried first; the last three characters of the model
            ' are passed as a separate argument.
            Dim strTemplateOut As String = clsCommonUtility.objPerfDll.SelectTemplateFromDB(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, InputSystem.Model.Substring(InputSystem.Model.Length - 3), InputSystem.RT_Template)
            ' This string means the database lookup found nothing, so the other template selection
            ' is used and its message is discarded.
            If strTemplateOut = "|0|0|0|0|" Then
                Dim strTemplateMessage As String = ""
                strTemplateOut = clsCommonUtility.objPerfDll.SelectTemplate(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, InputSystem.Model.Substring(InputSystem.Model.Length - 3), strTemplateMessage)
            End If
            ' Piece 1 is the template name, 2 the refrigerant attribute and 3 the scroll
            ' attribute; piece 0 is what precedes the leading "|".
            Dim arrTemplateOut As String() = strTemplateOut.Split("|")

            UseTemplate = arrTemplateOut(1)
            InputSystem.Template = UseTemplate

            InputSystem.ReportAtrributeScroll = arrTemplateOut(3)
            InputSystem.ReportAttributeRefirgerant = arrTemplateOut(2)

            ' Any piece containing the model suffix after its last "-" and also a "-" sets the
            ' volt-code attribute to that suffix, three spaces and the piece's first word; the
            ' last match wins.
            For Each str As String In arrTemplateOut
                If str.Contains(InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1)) And str.Contains("-") Then
                    InputSystem.ReportAttributeVoltCode = InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1) + "   " + str.Split(" ").GetValue(0).ToString
                End If
            Next


            ' Each line calls GetEnvData afresh, running all three queries and keeping one entry;
            ' a Nothing return throws here and is rethrown.
            InputSystem.EnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("EnvData")
            InputSystem.RestrictEnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("RestrictEnvData")
            InputSystem.EnvRestrictNotes = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("EnvRestrictNotes")

            ' "|" is what GetEnvData returns when there are no restriction rows.
            If InputSystem.RestrictEnvString = "|" Then
                InputSystem.EnvRestrictFlag = False
            Else
                InputSystem.EnvRestrictFlag = True
            End If

            ' Low-temperature ratings of type "B" stop here, so CFH keeps whatever value it had
            ' from an earlier call.
            If InputSystem.Application = "LV" And InputSystem.ProdType = "B" Then

                Exit Sub

            End If


            InputSystem.CFH = GetCFH(InputSystem.RatingRefNo)


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Fills CC and CI from the vapor ratings row, or uses a fixed CC set when the rating has no
    ''' row. Any error, including more than 11 matching columns, is ignored and leaves the arrays
    ''' partly filled.
    ''' </summary>
    Private Sub GetVaporInjectionCoefficients(ByVal RatingRefNo As String)
        Try
            Dim dtRatingsVapor As New DataTable
            dtRatingsVapor = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_RatingVapor where RV_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            Dim Count1, Count2 As Integer
            Dim strColumnName2, strColumnName As String
            Count1 = 0
            Count2 = 0
            If dtRatingsVapor.Rows.Count > 0 Then
                For Each clm As DataColumn In dtRatingsVapor.Columns
                    strColumnName2 = clm.ColumnName
                    ' The text after the first "_" decides the array: names starting with "C" go
                    ' to CC, "I" to CI, and other columns are skipped.
                    strColumnName = strColumnName2.Substring(strColumnName2.IndexOf("_") + 1)
                    If strColumnName.StartsWith("C") Then
                        CC(Count1) = dtRatingsVapor.Rows(0)(strColumnName2).ToString
                        Count1 = Count1 + 1
                    ElseIf strColumnName.StartsWith("I") Then
                        ' A null injection coefficient is stored as "-1".
                        CI(Count2) = IIf(IsDBNull(dtRatingsVapor.Rows(0)(strColumnName2)), "-1", dtRatingsVapor.Rows(0)(strColumnName2).ToString)
                        Count2 = Count2 + 1
                    End If
                Next
                ' Null becomes "NA"; ReCalcFor0FSubcooling_Capacity later overwrites this with
                ' "NA" anyway.
                InputSystem.EconBaseRRNo = IIf(IsDBNull(dtRatingsVapor.Rows(0)("RV_EconBaseRRNo")), "NA", dtRatingsVapor.Rows(0)("RV_EconBaseRRNo"))
            Else
                ' With no vapor row only CC is set; CI and EconBaseRRNo keep their previous
                ' values.
                CC(0) = "129.4159195"
                CC(1) = "1.617544326"
                CC(2) = "-3.216978152"
                CC(3) = "0.011476326"
                CC(4) = "-0.012565001"
                CC(5) = "0.031184344"
                CC(6) = "-1.08035E-05"
                CC(7) = "-0.000135449"
                CC(8) = "3.84099E-05"
                CC(9) = "-8.67616E-05"

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns a dictionary with "EnvData", "RestrictEnvData" and "EnvRestrictNotes" for a template
    ''' and unit system, or Nothing on any failure.
    ''' </summary>
    Private Function GetEnvData(ByVal Template As String, ByVal Metric As Boolean) As Dictionary(Of String, String)
        Try
            Dim dict As New Dictionary(Of String, String)
            Dim dtEnv As New DataTable
            Dim EvelopeData As String = "|"
            Dim Count As Integer = 1
            ' The Boolean is sent as 1 or 0, and rows come in DataOrder so the numbering below
            ' follows that order.
            dtEnv = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelopes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & (IIf(Metric.ToString() = "True", 1, 0)).ToString() + " order by DataOrder")

            If dtEnv.Rows.Count > 0 Then
                For Each dr As DataRow In dtEnv.Rows
                    ' Each row adds a 1-based number, Te, Tc and type. For example, rows (-10,
                    ' 100, t1) and (0, 120, t2) give "|1;-10;100;t1|2;0;120;t2|"; no rows leaves
                    ' "|".
                    EvelopeData = EvelopeData & Count.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                    Count = Count + 1
                Next
            End If
            dict.Add("EnvData", EvelopeData)

            Dim dtenvRestrict As New DataTable
            Dim EvelopeDataRestrict As String = "|"
            Dim Count1 As Integer = 1
            dtenvRestrict = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictions Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & (IIf(Metric.ToString() = "True", 1, 0)).ToString() + "  order by DataOrder")

            If dtenvRestrict.Rows.Count > 0 Then
                For Each dr As DataRow In dtenvRestrict.Rows
                    EvelopeDataRestrict = EvelopeDataRestrict & Count1.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                    Count1 = Count1 + 1
                Next
            End If
            dict.Add("RestrictEnvData", EvelopeDataRestrict)


            Dim dtEnvNote As New DataTable
            Dim ResNotes As String = ""
            Dim Count2 As Integer = 1
            ' Only the first note row is used; with none the note is empty.
            dtEnvNote = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & (IIf(Metric.ToString() = "True", 1, 0)).ToString())
            If dtEnvNote.Rows.Count > 0 Then
                ResNotes = dtEnvNote.Rows(0)("Notes").ToString
            End If
            dict.Add("EnvRestrictNotes", ResNotes)

            Return dict
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns the rating's CFH from the compressor list, with null or empty becoming the string
    ''' "0", and Nothing if the lookup throws. With no declared type, it returns Object.
    ''' </summary>
    Private Function GetCFH(ByVal RatingrefnoTemp As String)
        Try
            Dim sqlstr1 As String
            Dim CFH1 As Object
            sqlstr1 = "Select fc_CFH From Compressorlist" & " Where fc_Ratingrefno='" & Replace(RatingrefnoTemp, "'", "''") & "'"
            CFH1 = DataAccessLayer.clsDataAccessLayer.ExecuteScalar(clsCommonUtility.ConnectionStringRatings, CommandType.Text, sqlstr1)
            If IsDBNull(CFH1) Then
                CFH1 = "0"
            ElseIf CFH1.ToString = "" Then
                CFH1 = "0"
            End If

            GetCFH = CFH1
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sets InputSystem.EnvRestrictNotes from the first note row for the template and unit system,
    ''' and leaves it unchanged when there is none or on error.
    ''' </summary>
    Private Sub GetEnvRestrictionNotes(ByVal Template As String, ByVal Metric As Boolean)
        Try
            Dim dtEnvelopeNote As New DataTable
            dtEnvelopeNote = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(Metric, 1, 0).ToString & "")
            If dtEnvelopeNote.Rows.Count > 0 Then
                InputSystem.EnvRestrictNotes = dtEnvelopeNote.Rows(0)("Notes")
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a volt code string of the model's last three characters, four spaces and a voltage.
    ''' It returns Nothing on error.
    ''' </summary>
    Private Function GetUseVoltCode() As String
        Try
            Dim VoltL As String = ""
            ' The last character of the model decides the voltage. For example, a model ending in
            ' "ABK" at 60 Hz gives "ABK    460-3-60", and at any other frequency "ABK
            ' 400-3-50".
            If Right(Right(InputSystem.Model, 3), 1) = "K" Or Right(Right(InputSystem.Model, 3), 1) = "N" Then

                If (InputSystem.Frequency = 60) Then
                    VoltL = Right(InputSystem.Model, 3) & "    " & "460-3-60"
                Else
                    VoltL = Right(InputSystem.Model, 3) & "    " & "400-3-50"
                End If
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "8" Then
                If (InputSystem.Frequency = 60) Then
                    VoltL = Right(InputSystem.Model, 3) & "    " & "380-3-60"
                Else
                    VoltL = Right(InputSystem.Model, 3) & "    " & "200-3-50"
                End If
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "L" Then
                ' An "L" ending gives the same voltage for every frequency.
                VoltL = Right(InputSystem.Model, 3) & "    " & "380/420-3-50"
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "X" Then
                If (InputSystem.Frequency = 60) Then
                    ' An "X" ending takes the three-character prefix from the approved voltage
                    ' codes instead of the model.
                    VoltL = Right(InputSystem.ApprVoltageCodes, 3) & "    " & "380-3-60"
                Else
                    VoltL = Right(InputSystem.ApprVoltageCodes, 3) & "    " & "200-3-50"
                End If
            Else
                ' Other endings ask the performance object for the voltage, and the combined
                ' string is cut to 20 characters.
                VoltL = Left(Right(InputSystem.Model, 3) & "    " & clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(InputSystem.Model, 3), InputSystem.Frequency, InputSystem.Phase, InputSystem.ProdType), 20)
            End If
            Return VoltL
        Catch ex As Exception
            Return Nothing
        End Try

    End Function


End Class
