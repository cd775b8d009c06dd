' Computes the performance figures for one evaporating and condensing temperature pair. It first
' fills the shared InputSystem settings, then calls one of three rating routines on
' clsCommonUtility.objPerfDll and returns that routine's pipe-delimited reply, split into a string
' array. GetCapacity_EERValues picks the routine: PerfValsG for application "HG", PerfVals_Vapor1
' for the other economized applications, and PerfVals for all the rest. For economized runs it
' first works out the economizer liquid subcooling through CalculateSITForLiquidTempVoilation.
' That method evaluates a ten-term polynomial over the CC coefficients and compares the result
' with the project's liquid temperature or subcooling. Both methods read and write shared class
' state, such as InputSystem, CC, TeString, TcString and VISubcooling, so the subcooling stored by
' one economized call feeds the "Auto" setting of the next.
Imports Microsoft.VisualBasic
Imports System.Math
Imports DataAccessLayer
Imports UIHelper
Imports ErrorManager
Imports EnergyCalculator.PerformanceData
Imports CommonUtility
Imports System.Convert

Partial Public Class clsCalcAEER


#Region "2) Gets Calculations"
    ''' <summary>
    ''' Returns Nothing on any exception, so callers must check for it before indexing. ETemp and
    ''' CTemp are copied into TeString and TcString and passed to every rating routine. CTemp is
    ''' also compared with liquid temperatures and used in subtraction, so it must hold a number.
    ''' </summary>
    Private Function GetCapacity_EERValues(ByVal ETemp As String, ByVal CTemp As String) As String()
        Dim VICC As Boolean
        Dim brinePt As Double
        Dim result() As String
        Dim TCode1 As String
        Dim TCode2 As String
        Dim SubCooltemp As String
        Dim CapacityEvaporator As String
        Dim AppenedValues As String
        Dim TextSup As String
        Dim BlankValues As String
        Dim i As Integer
        Try

            TCode1 = ""
            TCode2 = ""
            CapacityEvaporator = ""
            SubCooltemp = ""
            TextSup = ""
            units = IIf(clsCommonUtility.Unit = EnumUnit.English, "E", "S")
            AppenedValues = "|"
            ' GetInputParamters runs before any InputSystem field is read or overwritten below.
            GetInputParamters()
                TCode1 = GetUseVoltCode()

                InputSystem.UseVoltCode = TCode1
                ' Any volt code containing "TA5" is replaced by one fixed code. With no
                ' UseTemplate the code falls back to "A", which overrides even that replacement.
                If InputSystem.UseVoltCode.Contains("TA5") Then
                    InputSystem.UseVoltCode = "TA5    230-3-60"
                End If
                If UseTemplate Is Nothing Then
                    InputSystem.UseVoltCode = "A"
                End If

                ' Builds "|c0|c1|...|c9|" from the ten CC entries. The string is sent only to
                ' PerfVals_Vapor1, and when every entry is empty it is replaced below by a
                ' built-in list.
                For i = 0 To 9
                    AppenedValues = AppenedValues & CC(i) & "|"
                Next
                VICC = IIf(InputSystem.Refrigerant.Contains("407C"), True, False)
            ' Both compressor branches give the same answer: TCode2 is "RG" for constant return
            ' gas and "SH" for any other suction condition.
            If PerformanceData.GlobalPerfConditions.IsCompressor = True Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                    TCode2 = "RG"
                Else
                    TCode2 = "SH"
                End If
            ElseIf PerformanceData.GlobalPerfConditions.IsCompressor = False Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                    TCode2 = "RG"
                Else
                    TCode2 = "SH"
                End If
            End If
            TeString = ETemp
            TcString = CTemp
            ' With VI compressors the subcooling is the common condenser subcooling, because both
            ' outcomes of the VISubcooling test assign the same value.
            If objProjectDetails.Design.VICompressors.YesVI = True Then
                If objProjectDetails.Design.VICompressors.Settings.ToLower.Contains("max") Then
                End If
                If VISubcooling = 0 Then
                    InputSystem.Subcool = clsCommonUtility.SetCondSubool
                Else
                    InputSystem.Subcool = clsCommonUtility.SetCondSubool
                End If
            Else
                ' Without VI compressors, brinePt is the rating DLL's BPT rounded to one decimal
                ' by Format. A "subcooling" setting feeds the global subcooling value to
                ' LiquidTemp; otherwise the project liquid temperature drives the calculation.
                If objProjectDetails.Design.VICompressors.Settings.ToLower.Contains("subcooling") Then
                    If clsCommonUtility.ISMechanicalTab = True Then
                        SubCooltemp = PerformanceData.GlobalPerfConditions.SubcoolingTemp
                        clsCommonUtility.objPerfDll.LiquidTemp(CTemp, ETemp, SubCooltemp, InputSystem.Refrigerant.Replace("-", ""))
                        brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                    Else
                        SubCooltemp = PerformanceData.GlobalPerfConditions.SubcoolingTemp
                        clsCommonUtility.objPerfDll.LiquidTemp(CTemp, ETemp, SubCooltemp, InputSystem.Refrigerant.Replace("-", ""))
                        brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                    End If
                Else
                    If clsCommonUtility.ISMechanicalTab = True Then
                        ' A project liquid temperature above CTemp gives zero subcooling.
                        ' Otherwise SubCooling is asked for BPT at that liquid temperature, and
                        ' the subcooling is BPT minus the liquid temperature; for example, BPT
                        ' 105.0 and liquid 95 give 10.
                        If Val(objProjectDetails.Design.VICompressors.LiquidTemp) > CTemp Then
                            SubCooltemp = 0
                            clsCommonUtility.objPerfDll.LiquidTemp(CTemp, ETemp, SubCooltemp, InputSystem.Refrigerant.Replace("-", ""))
                            brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                        Else
                            clsCommonUtility.objPerfDll.SubCooling(CTemp, ETemp, objProjectDetails.Design.VICompressors.LiquidTemp, InputSystem.Refrigerant.Replace("-", ""))
                            brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                            SubCooltemp = brinePt - Val(objProjectDetails.Design.VICompressors.LiquidTemp)
                        End If
                    Else
                        If Val(objProjectDetails.Design.VICompressors.LiquidTemp) > CTemp Then
                            SubCooltemp = 0
                            clsCommonUtility.objPerfDll.LiquidTemp(CTemp, ETemp, SubCooltemp, InputSystem.Refrigerant.Replace("-", ""))
                            brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                        Else
                            clsCommonUtility.objPerfDll.SubCooling(CTemp, ETemp, objProjectDetails.Design.VICompressors.LiquidTemp, InputSystem.Refrigerant.Replace("-", ""))
                            brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                            SubCooltemp = brinePt - Val(objProjectDetails.Design.VICompressors.LiquidTemp)
                        End If
                    End If
                End If
                ' Negative subcooling is clamped to 0; this clamp applies only outside the VI
                ' branch.
                If Val(SubCooltemp) < 0.0 Then
                    SubCooltemp = 0
                End If
            End If

            ' These nine application codes take the economizer path; every other code goes to
            ' PerfVals in the final branch.
            If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG" Then
                ' Economizer TD and superheat default to 10 and condenser subcooling to 0. The
                ' values are given in English units and pass through UnitConvert when the metric
                ' unit is active.
                InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifference, UnitSystem.English))
                InputSystem.EconCondenserSubcool = IIf(clsCommonUtility.Unit = EnumUnit.English, 0, UnitConversion.UnitConvert(0, UConversion.TemperatureDifference, UnitSystem.English))
                InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifference, UnitSystem.English))
                ' ConstSuperHeat is reduced to a single "N" or "Y"; any value not starting with n
                ' or N, including an empty one, becomes "Y".
                If InputSystem.ConstSuperHeat.ToLower.StartsWith("n") Then
                    InputSystem.ConstSuperHeat = "N"
                Else
                    InputSystem.ConstSuperHeat = "Y"
                End If
                BlankValues = "|"
                InputSystem.EconBaseRRNo = "NA"
                ' HG goes to PerfValsG with InputSystem.Subcool and none of the economizer
                ' settings, so the setting branches below are skipped.
                If InputSystem.Application = "HG" Then
                    Dim TempPerfValue2 As String
                    TempPerfValue2 = clsCommonUtility.objPerfDll.PerfValsG(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, TCode2, VICC, InputSystem.MidDew,
                            InputSystem.UseVoltCode, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff,
                            InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes,
                             clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, 1)
                    result = TempPerfValue2.Split("|")
                Else
                    If clsCommonUtility.ProjectVICompressorEconoSettings = 1 Then
                        'Const SC
                        clsCommonUtility.objPerfDll.LiquidTemp(CTemp, ETemp, (clsCommonUtility.ProjectVICompressorEconoSubcooling + clsCommonUtility.SetCondSubool), InputSystem.Refrigerant.Replace("-", ""))
                        brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                        CapacityEvaporator = CalculateSITForLiquidTempVoilation(brinePt, InputSystem.EconomizerTD)
                        ' SubCooltemp here is the subcooling that brings the liquid down to the
                        ' limit returned by CalculateSITForLiquidTempVoilation: BPT minus that
                        ' limit minus the condenser subcooling.
                        SubCooltemp = brinePt - CapacityEvaporator - clsCommonUtility.SetCondSubool

                        TextSup = Format(clsCommonUtility.objPerfDll.BPT - (clsCommonUtility.ProjectVICompressorEconoSubcooling + clsCommonUtility.SetCondSubool), "0.0")
                        ' TextSup is the liquid temperature reached with the configured
                        ' subcooling. If it is at or above the limit, the configured value is
                        ' kept; otherwise the limit-derived value is used. For example, with BPT
                        ' 100, configured 15 and condenser 5, TextSup is 80. A limit of 75 keeps
                        ' 15, and a limit of 85 gives 100 - 85 - 5 = 10.
                        If Val(TextSup) >= Val(CapacityEvaporator) Then
                            InputSystem.EconCondenserSubcool = clsCommonUtility.ProjectVICompressorEconoSubcooling
                        Else
                            InputSystem.EconCondenserSubcool = SubCooltemp
                        End If

                        InputSystem.EconomizerSettings = "Const SC"
                    ElseIf clsCommonUtility.ProjectVICompressorEconoSettings = 2 Then
                        'Const Liq
                        clsCommonUtility.objPerfDll.SubCooling(CTemp, ETemp, clsCommonUtility.ProjectVICompressorEconoSubcooling, InputSystem.Refrigerant.Replace("-", ""))
                        brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")

                        SubCooltemp = CalculateSITForLiquidTempVoilation(brinePt, InputSystem.EconomizerTD)


                        If clsCommonUtility.ProjectVICompressorEconoSubcooling < Val(SubCooltemp) Then
                            InputSystem.EconCondenserSubcool = SubCooltemp
                        Else
                            InputSystem.EconCondenserSubcool = clsCommonUtility.ProjectVICompressorEconoSubcooling
                        End If
                        InputSystem.EconomizerSettings = "Const Liq"


                    Else
                        ' Any other setting is "Auto" and reuses VISubcooling, which the previous
                        ' economized run stored at the end of this branch.
                        clsCommonUtility.objPerfDll.LiquidTemp(CTemp, ETemp, VISubcooling, InputSystem.Refrigerant.Replace("-", ""))
                        brinePt = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                        InputSystem.EconCondenserSubcool = VISubcooling
                        InputSystem.EconomizerSettings = "Auto"

                    End If
                    ' A rating number matches only when a comma follows it in the list, so every
                    ' entry, the last included, needs a trailing comma. For example, "R1,R2,"
                    ' matches "R2" but "R1,R2" does not. CalculateSITForLiquidTempVoilation
                    ' applies the same test.
                    If ("," + clsCommonUtility.NewSITRatingRefNumbers).Contains("," + InputSystem.RatingRefNo + ",") Then
                        clsCommonUtility.objPerfDll.UseNewSITEquation = True
                    Else
                        clsCommonUtility.objPerfDll.UseNewSITEquation = False
                    End If
                    ' The loop adds value & "|" for each of the ten CC entries, so ten empty
                    ' entries give exactly eleven pipes. Only then is the built-in coefficient
                    ' list sent.
                    If AppenedValues = "|||||||||||" Then
                        AppenedValues = "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"
                        Dim TempPerfValue As String
                        ' With the built-in list, InputSystem.RoundingMethod is passed in the
                        ' argument position where the CC-based call below passes 1.
                        TempPerfValue = clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.EconCondenserSubcool, TCode2, VICC, InputSystem.MidDew,
                         InputSystem.UseVoltCode, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff,
                             InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, AppenedValues, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, True, InputSystem.EconBaseRRNo,
                            clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)

                        result = TempPerfValue.Split("|")
                    Else
                        Dim TempPerfValue1 As String
                        TempPerfValue1 = clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.EconCondenserSubcool, TCode2, VICC, InputSystem.MidDew,
                         InputSystem.UseVoltCode, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff,
                             InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, AppenedValues, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, True, InputSystem.EconBaseRRNo,
                             clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, 1, InputSystem.Model)
                        result = TempPerfValue1.Split("|")
                    End If
                    ' The eighth field of the reply is subtracted from CTemp and kept in
                    ' VISubcooling for the next "Auto" run. A reply with fewer than eight fields
                    ' throws, and the method returns Nothing.
                    VISubcooling = CTemp - result(7)
                End If
            Else
                Dim prodType As String
                prodType = InputSystem.ProdType
                ' ProdType "D" is switched to "D_Correction" for applications starting with "L"
                ' when discus correction is on. InputSystem keeps the new value after this call.
                If clsCommonUtility.IsDiscusCorrection And InputSystem.Application.StartsWith("L") And InputSystem.ProdType = "D" Then
                    InputSystem.ProdType = "D_Correction"
                End If
                ' PerfVals takes the model through the Model property, whereas PerfVals_Vapor1
                ' receives it as an argument.
                clsCommonUtility.objPerfDll.Model = InputSystem.Model
                Dim TempPerfValue As String
                TempPerfValue = clsCommonUtility.objPerfDll.PerfVals(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, TCode2, VICC, InputSystem.MidDew,
                  InputSystem.UseVoltCode, InputSystem.Frequency, InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff,
                      InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes,
                            clsCommonUtility.UseMetric, InputSystem.EvapSuperHeat, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, 1, "")

                result = TempPerfValue.Split("|")
            End If


            Return result
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Computes a limit liquid temperature, Temp4, from the CC polynomial and the economizer delta,
    ''' then answers according to the project economizer setting. Setting 2 returns the project
    ''' liquid temperature, and setting 1 returns CondTemp minus the design subcooling. Either one
    ''' becomes Temp4 + 2, rounded to a whole degree, when it lies below Temp4. Any other setting,
    ''' or a logged exception, reaches the end and returns 0, the Double default.
    ''' </summary>
    Private Function CalculateSITForLiquidTempVoilation(ByVal CondTemp As Double, ByVal EconoDeltaT As Double) As Double
        Try
            Dim LiquidTempBeforeSITCorrection As Double
            Dim LiquidTempAfterSITCorrection As Double
            Dim CondensingTempInF As Double
            Dim Temp4 As Double
            Dim EvaporatorTempInF As Double
            Dim RRNo As String
            Dim SCx As String

            LiquidTempBeforeSITCorrection = 0.0
            LiquidTempAfterSITCorrection = 0.0
            ' The rating number comes from the first single-point result on the mechanical tab.
            ' Otherwise it comes from the first annual operating cost entry, or from InputSystem
            ' when that list is empty. GetVaporInjectionCoefficients is called with it before CC
            ' is read, and an empty SinglePointPerf throws, which makes the method return 0.
            If clsCommonUtility.ISMechanicalTab = True Then
                GetVaporInjectionCoefficients(SinglePointPerf(0).RatingRefNo)
                RRNo = SinglePointPerf(0).RatingRefNo
            Else
                If AnnualOperatingCost.Count = 0 Then
                    GetVaporInjectionCoefficients(InputSystem.RatingRefNo)
                    RRNo = InputSystem.RatingRefNo
                Else
                    GetVaporInjectionCoefficients(AnnualOperatingCost(0).RatingRefNo)
                    RRNo = AnnualOperatingCost(0).RatingRefNo
                End If

            End If
            ' The polynomial works in °F, so metric values are converted first. Te comes from
            ' GlobalPerfConditions, not from the caller.
            If clsCommonUtility.Unit = EnumUnit.English Then
                EvaporatorTempInF = GlobalPerfConditions.Te
                CondensingTempInF = CondTemp
            Else
                EvaporatorTempInF = UnitConversion.UnitConvert(GlobalPerfConditions.Te, UConversion.Temperature, UnitSystem.English)
                CondensingTempInF = UnitConversion.UnitConvert(CondTemp, UConversion.Temperature, UnitSystem.English)
            End If
            'SIT = A+B*TE+C*TC+D*TE2+E*TE*TC+F*TC2+G*TE3+H*(TE2*TC)+I*(TE*TC2)+J*(TC3)
            LiquidTempBeforeSITCorrection = CC(0)
            LiquidTempBeforeSITCorrection += CC(1) * EvaporatorTempInF
            LiquidTempBeforeSITCorrection += CC(2) * CondensingTempInF
            LiquidTempBeforeSITCorrection += CC(3) * EvaporatorTempInF ^ 2
            LiquidTempBeforeSITCorrection += CC(4) * (EvaporatorTempInF * CondensingTempInF)
            LiquidTempBeforeSITCorrection += CC(5) * CondensingTempInF ^ 2
            LiquidTempBeforeSITCorrection += CC(6) * EvaporatorTempInF ^ 3
            LiquidTempBeforeSITCorrection += CC(7) * (CondensingTempInF * EvaporatorTempInF ^ 2)
            LiquidTempBeforeSITCorrection += CC(8) * (EvaporatorTempInF * CondensingTempInF ^ 2)
            LiquidTempBeforeSITCorrection += CC(9) * CondensingTempInF ^ 3

            ' Rating numbers on the new-SIT list replace the polynomial with 0.8·Te + 0.5·Tc − 21;
            ' for example, Te 20 °F and Tc 100 °F give 45 °F.
            If ("," + clsCommonUtility.NewSITRatingRefNumbers).Contains("," + RRNo + ",") Then
                LiquidTempBeforeSITCorrection = 0.8 * EvaporatorTempInF + 0.5 * CondensingTempInF - 21
            End If
            ' The value is raised by 10 minus the condenser subcooling, then by the economizer
            ' delta, with 10 used when the delta is 0. For example, 45 with subcooling 5 gives 50,
            ' and a delta of 10 then gives 60.
            If clsCommonUtility.Unit() = EnumUnit.English Then
                LiquidTempBeforeSITCorrection += 10 - clsCommonUtility.SetCondSubool
                If EconoDeltaT = 0 Then
                    LiquidTempAfterSITCorrection = LiquidTempBeforeSITCorrection + 10
                Else
                    LiquidTempAfterSITCorrection = LiquidTempBeforeSITCorrection + EconoDeltaT
                End If
            Else
                ' SetCondSubool and EconoDeltaT are metric differences, so they are scaled by 9/5
                ' into °F; a zero delta is treated as 10 °F, as in the English branch.
                LiquidTempBeforeSITCorrection += 10 - clsCommonUtility.SetCondSubool * 9 / 5
                ' Only the metric branch converts back through TemperatureReverse, so Temp4 is in
                ' the active unit, like the liquid temperatures it is compared with.
                LiquidTempAfterSITCorrection = UnitConversion.UnitConvert(LiquidTempBeforeSITCorrection + IIf(EconoDeltaT = 0, 10, EconoDeltaT * 9 / 5), UConversion.TemperatureReverse, UnitSystem.English)
            End If
            ' Temp4 is rounded to one decimal before both comparisons.
            Temp4 = System.Math.Round(LiquidTempAfterSITCorrection, 1)

            'Const Liq
            If clsCommonUtility.ProjectVICompressorEconoSettings = 2 Then
                ' CDbl throws on a non-numeric liquid temperature, which sends control to the
                ' catch and gives 0. A liquid temperature below Temp4 returns Temp4 + 2 rounded by
                ' Math.Round, which rounds halves to even; for example, a Temp4 of 60 gives 62.
                If CDbl(objProjectDetails.Design.VICompressors.LiquidTemp) < Temp4 Then
                    Return System.Math.Round(Temp4 + 2)
                Else
                    Return CDbl(objProjectDetails.Design.VICompressors.LiquidTemp)
                End If
            End If

            'Const SC
            If clsCommonUtility.ProjectVICompressorEconoSettings = 1 Then
                SCx = ""
                ' SCx is the liquid temperature reached with the design subcooling. For example,
                ' CondTemp 100 and subcooling 10 give 90, which is at or above a Temp4 of 60 and
                ' is returned unchanged.
                SCx = CondTemp - objProjectDetails.Design.Conditions.SubcoolingDesign
                If Val(SCx) < Temp4 Then
                    Return System.Math.Round(Temp4 + 2)
                Else
                    Return CDbl(SCx)
                End If
            End If
        Catch ex As Exception
            ' After logging, execution falls to the end of the function, so the caller receives 0.
            clsErrorHandler.LogError(ex)
        End Try
    End Function

#End Region

End Class
