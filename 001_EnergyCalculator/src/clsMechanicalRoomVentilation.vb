' Estimates mechanical-room ventilation figures for a compressor rating. It asks the shared
' performance library for one result field at a given evaporating and condensing temperature, then
' scales that value with fixed polynomial and divisor formulas. CalculateForcedConvectionMethod
' and CalculateNaturalConvectionMethod both go through GetCapacity_Power_EER. That method fills
' the InputSystem field from the dbo_rating row (FillResultBoxData, which also loads
' vapor-injection coefficients, envelopes, notes and CFH), overlays suction and economizer
' settings from the global performance conditions, and picks one engine entry point by application
' code. InputSystem, CC, the W coefficients and TotalPowerOfCompressors are instance state that
' outlives a call, so anything a later call does not overwrite carries over. CalculatePower is a
' separate path that evaluates a ten-term power polynomial from coefficients read by
' GetPowerCoefficients.
Imports ErrorManager
Imports DataAccessLayer
Imports CommonUtility
Imports PerfdllNet
''' <summary>
''' A caller that wants a running total across several ratings must keep using one instance, because
''' TotalPowerOfCompressors grows only on the instance that made the forced-convection calls.
''' </summary>
Public Class clsMechanicalRoomVentilation
    ''' <summary>
    ''' Power polynomial coefficients, filled by GetPowerCoefficients from columns rt_w0 to rt_w9.
    ''' They start at 0 and keep the previous rating's values when a lookup finds no row.
    ''' </summary>
    Dim W0, W1, W2, W3, W4, W5, W6, W7, W8, W9 As Double
    ''' <summary>
    ''' Running sum of the Integer value from GetCapacity_Power_EER, added once per completed
    ''' CalculateForcedConvectionMethod call. Two calls returning 10000 and 8000 leave 18000.
    ''' Nothing in this class resets it.
    ''' </summary>
    Dim TotalPowerOfCompressors As Double
    ''' <summary>
    ''' One report object, rewritten by FillResultBoxData, GetInputParamters and
    ''' GetCapacity_Power_EER on each capacity request. Properties a later rating does not set keep
    ''' the earlier rating's values, such as CFH for LV with product type B, or EnvRestrictNotes
    ''' when no notes row exists.
    ''' </summary>
    Dim InputSystem As New InputsSystemReport
    Dim TableEnvTe(50), TableEnvTc(50) As Decimal
    ''' <summary>
    ''' Evaporating and condensing temperatures as text, the form the engine calls take. They are
    ''' set from the Double arguments of GetCapacity_Power_EER just before the engine call.
    ''' </summary>
    Dim TeString As String
    Dim TcString As String
    ''' <summary>
    ''' Template name taken from field 1 of the pipe-split template string chosen in
    ''' FillResultBoxData. It keys the envelope and restriction-note queries.
    ''' </summary>
    Dim UseTemplate As String
    ''' <summary>
    ''' Vapor-injection coefficients in dbo_RatingVapor column order. There are eleven slots, but
    ''' only indices 0 to 9 are joined into the string sent to PerfVals_Vapor1.
    ''' </summary>
    Dim CC(10) As String
    ''' <summary>
    ''' Values for columns whose suffix starts with I, with a database null stored as "-1".
    ''' GetVaporInjectionCoefficients writes it and does not clear it between ratings.
    ''' </summary>
    Dim CI(10) As String
    ''' <summary>
    ''' Returns an integer built from the library result at dblTe and dblTc, scaled by a
    ''' condensing-temperature polynomial and divided by the temperature difference between the last
    ''' two temperature arguments. On any exception the catch falls through and the function returns
    ''' 0 without adding to TotalPowerOfCompressors. That includes the overflow a zero temperature
    ''' difference causes.
    ''' </summary>
    Public Function CalculateForcedConvectionMethod(ByVal dblTe As Double, ByVal dblTc As Double, ByVal strRatingRefNo As String, ByVal dblOutdoorTemperatureDifference As Double, ByVal dblMechanicalRoomTemperature As Double, Optional ByVal strRefrigerant As String = "") As Integer
        Try
            Dim intDeltaTemperature, intImpellerDiameter As Integer
            Dim dblSystemHeatTransferRate As Double
            Dim dblPowerPerSquareFoot, dblTemperature As Double
            Dim intMechanicalRoomVentilationCalculation As Integer = 0
            Dim dblTemperatureDifference As Double
            Dim dblSystemTCap As Integer
            ' The library field is stored as an Integer, so any fraction is rounded off. A failed
            ' lookup returns Nothing, which becomes 0, and the method then returns 0. True loads
            ' non-metric envelopes and calls the engine with metric off, so dblTe and dblTc are
            ' read on the English scale.
            dblSystemTCap = GetCapacity_Power_EER(dblTe, dblTc, strRatingRefNo, strRefrigerant, True)
            ' Quadratic in Tc. At Tc = 120: −0.01704 × 120 = −2.0448, and 0.0000561 × 14400 =
            ' 0.80784; adding 1.314 gives 0.07704. CalculateNaturalConvectionMethod repeats this
            ' expression, so a change here must be matched there.
            dblPowerPerSquareFoot = (-0.01704 * dblTc) + (0.0000561 * dblTc ^ 2) + 1.314
            dblSystemHeatTransferRate = dblSystemTCap * dblPowerPerSquareFoot
            intDeltaTemperature = 10
            ' In metric mode both temperatures go through the same UnitConvert call with mode 0
            ' before subtracting, so the difference is taken on the converted scale. In English
            ' mode the raw arguments are subtracted.
            If clsCommonUtility.Unit = (EnumUnit.Metric) Then
                dblTemperatureDifference = UnitConversion.UnitConvert(dblOutdoorTemperatureDifference, UConversion.Temperature, 0) - UnitConversion.UnitConvert(dblMechanicalRoomTemperature, UConversion.Temperature, 0)
            Else
                dblTemperatureDifference = dblOutdoorTemperatureDifference - dblMechanicalRoomTemperature

            End If
            ' The absolute value makes argument order irrelevant: outdoor 85 with room 95 gives
            ' the same 10 as outdoor 95 with room 85.
            dblTemperatureDifference = Math.Abs(dblTemperatureDifference)
            ' Example: capacity 10000 at Tc 120 gives a rate of 770.4. With a difference of 10,
            ' 770.4 × 3.413 / (1.085 × 10) = 242.34, which the implicit Double-to-Integer
            ' conversion rounds to 242. A zero difference makes the quotient infinite, or NaN when
            ' the rate is also 0, and that conversion throws.
            intImpellerDiameter = (dblSystemHeatTransferRate * 3.413) / (1.085 * dblTemperatureDifference)
            ' Runs only after the division and conversion succeeded, so a call that fails above
            ' leaves the total unchanged.
            TotalPowerOfCompressors = TotalPowerOfCompressors + dblSystemTCap

            Return intImpellerDiameter
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Uses the same capacity lookup and Tc polynomial as the forced method but no temperature
    ''' difference: the result is (capacity × polynomial / 5) × 3.413. Any exception makes the
    ''' function return 0.
    ''' </summary>
    Public Function CalculateNaturalConvectionMethod(ByVal dblTe As Double, ByVal dblTc As Double, ByVal strRatingRefNo As String, Optional ByVal strRefrigerant As String = "") As Integer

        Try
            Dim dblPowerPerSquareFoot As Double
            Dim intMechanicalRoomVentilationCalculation As Integer = 0
            Dim dblSystemTcap As Integer
            Dim intMechanicalRoomVentilation As Integer
            dblSystemTcap = GetCapacity_Power_EER(dblTe, dblTc, strRatingRefNo, strRefrigerant, True)
            dblPowerPerSquareFoot = (-0.01704 * dblTc) + (0.0000561 * dblTc ^ 2) + 1.314
            ' Example: capacity 10000 at Tc 120 gives 10000 × 0.07704 = 770.4. Divided by 5 that
            ' is 154.08, and times 3.413 it is 525.87, stored as 526.
            intMechanicalRoomVentilation = ((dblSystemTcap * dblPowerPerSquareFoot) / 5) * 3.413
            Return intMechanicalRoomVentilation
        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Evaluates a cubic in evaporating temperature E and condensing temperature C: W0 + W1·E +
    ''' W2·C + W3·E² + W4·E·C + W5·C² + W6·E³ + W7·C·E² + W8·E·C² + W9·C³. There is no Try block
    ''' here, so an exception from COPRound reaches the caller, while lookup errors are logged
    ''' inside GetPowerCoefficients.
    ''' </summary>
    Public Function CalculatePower(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String) As Integer
        Dim PowerOut As Integer
        ' Must run first because the polynomial reads the W fields. When the rating has no row,
        ' the fields keep their previous values, or 0 on a fresh instance, which makes the result
        ' 0.
        GetPowerCoefficients(RatingRefNo)
        ' PowerOut is an Integer, so the polynomial value is rounded to a whole number at this
        ' assignment, before COPRound is applied.
        PowerOut = (W0 + W1 * EvapTemp + W2 * CondTemp + W3 * EvapTemp ^ 2 + W4 * EvapTemp * CondTemp + W5 * CondTemp ^ 2 + W6 * EvapTemp ^ 3 + W7 * CondTemp * EvapTemp ^ 2 + W8 * EvapTemp * CondTemp ^ 2 + W9 * CondTemp ^ 3)
        PowerOut = clsCommonUtility.objPerfDll.COPRound(PowerOut, 2)
        Return PowerOut


    End Function
    ''' <summary>
    ''' Reads one dbo_rating row by rating number, with single quotes doubled inside the literal.
    ''' Only the ten RT_W columns are copied into W0 to W9, although the query also selects the C, A
    ''' and M sets. Failures are logged through clsErrorHandler.
    ''' </summary>
    Private Sub GetPowerCoefficients(ByVal RatingRefNo_Temp As String)
        Try
            Dim dtCoefficients As New DataTable
            Dim strQuery As String = "SELECT RT_C0,RT_C1,RT_C2,RT_C3,RT_C4,RT_C5,RT_C6,RT_C7,RT_C8,RT_C9,RT_W0,RT_W1,RT_W2,RT_W3,RT_W4,RT_W5,RT_W6,RT_W7,RT_W8,RT_W9,RT_A0,RT_A1,RT_A2,RT_A3,RT_A4,RT_A5,RT_A6,RT_A7,RT_A8,RT_A9,RT_M0,RT_M1,RT_M2,RT_M3,RT_M4,RT_M5,RT_M6,RT_M7,RT_M8,RT_M9 FROM dbo_rating where rt_RatingRefNo = '" & Replace(RatingRefNo_Temp, "'", "''") & "' "
            dtCoefficients = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, strQuery)
            If dtCoefficients.Rows.Count > 0 Then
                ' The lower-case names still resolve because DataRow lookup by column name falls
                ' back to a case-insensitive match. A DBNull here throws on the conversion to
                ' Double. The catch logs it, and coefficients after that one keep their old
                ' values.
                W0 = dtCoefficients.Rows(0)("rt_w0")
                W1 = dtCoefficients.Rows(0)("rt_w1")
                W2 = dtCoefficients.Rows(0)("rt_w2")
                W3 = dtCoefficients.Rows(0)("rt_w3")
                W4 = dtCoefficients.Rows(0)("rt_w4")
                W5 = dtCoefficients.Rows(0)("rt_w5")
                W6 = dtCoefficients.Rows(0)("rt_w6")
                W7 = dtCoefficients.Rows(0)("rt_w7")
                W8 = dtCoefficients.Rows(0)("rt_w8")
                W9 = dtCoefficients.Rows(0)("rt_w9")

            End If
            dtCoefficients.Dispose()
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Copies return gas, compressor superheat, evaporator superheat and subcooling from
    ''' PerformanceData.GlobalPerfConditions into InputSystem, then sets the economizer defaults.
    ''' The compressor and non-compressor branches assign the same things, so the result depends
    ''' only on the suction condition. Any exception is swallowed, leaving InputSystem partly
    ''' updated.
    ''' </summary>
    Private Sub GetInputParamters()

        Try
            If PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    ' With constant return gas, the compressor superheat is return gas minus Te,
                    ' formatted to one decimal: return gas 65 and Te 20 give 45.0.
                    InputSystem.CompSuperheat = CDec(Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0"))
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = CDec(Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0"))
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    ' Otherwise ReturnGasTemp is added to Te: Te 20 and a value of 20 give 40.0.
                    InputSystem.CompSuperheat = CDec(Format(Val(PerformanceData.GlobalPerfConditions.Te) + InputSystem.ReturnGasTemp, "0.0"))
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = CDec(Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0"))
                End If
            ElseIf Not PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = CDec(Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0"))
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = CDec(Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0"))
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = CDec(Format(Val(PerformanceData.GlobalPerfConditions.Te) + InputSystem.ReturnGasTemp, "0.0"))
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = CDec(Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0"))
                End If
            End If


            ' Unit 1 is treated as English throughout this class; GetCapacity_Power_EER maps it to
            ' "E". English keeps 0 subcooling and a 10-degree superheat and TD, and other units
            ' pass these through UnitConvert with mode 0. IIf evaluates both branches, so
            ' UnitConvert runs even in English mode.
            InputSystem.EconCondenserSubcool = IIf(clsCommonUtility.Unit = 1, 0, UnitConversion.UnitConvert(0, UConversion.TemperatureDifferential, 0))
            InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = 1, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifferential, 0))
            InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = 1, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifferential, 0))
            ' These defaults last only until GetCapacity_Power_EER replaces them for the
            ' vapor-injection application codes.
            InputSystem.EconomizerSettings = "Auto"
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns element 3 of the pipe-split engine result as an untyped object, or Nothing if any
    ''' step throws, including a missing dbo_rating row in FillResultBoxData. The steps run in a
    ''' fixed order: rating load, performance inputs, optional English conversion, voltage code, and
    ''' then one engine call chosen by application code, economizer state and blnForceEnglish.
    ''' </summary>
    Public Function GetCapacity_Power_EER(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal strRefrigerant As String, Optional ByVal blnForceEnglish As Boolean = False)
        Try
            Dim TeTc As String = ""
            Dim Degsh As Double = 0
            Dim SubCoolTemp As String = ""
            Dim CurrentUnit As String = IIf(clsCommonUtility.Unit = 1, "E", "S")
            Dim objPerformanceData As New PerformanceData
            Dim dblLiquidTemp As Double
            Dim ConvertedText As String
            ' Hyphens are removed before the refrigerant goes to LiquidTemp, so "R-404A" becomes
            ' "R404A". The engine calls themselves use InputSystem.Refrigerant from the rating
            ' row.
            strRefrigerant = strRefrigerant.Replace("-", "")
            ' When blnForceEnglish is False, the envelope metric flag follows UseMetric.
            If blnForceEnglish Then
                FillResultBoxData(RatingRefNo, "", True)
            Else
                FillResultBoxData(RatingRefNo, "", False)
            End If
            ' Runs after FillResultBoxData and before the unit conversion below, because that
            ' conversion works on the values it writes.
            GetInputParamters()
            If blnForceEnglish And clsCommonUtility.Unit = EnumUnit.Metric Then
                ' The engine is called in English below, so the return gas (a superheat unless
                ' constant return gas), subcooling and evaporator superheat taken from the metric
                ' performance conditions are converted to F.
                InputSystem.ReturnGasTemp = UnitConversion.UnitConvert(InputSystem.ReturnGasTemp, If(PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas, UConversion.Temperature, UConversion.TemperatureDifference), 0)
                InputSystem.Subcool = UnitConversion.UnitConvert(InputSystem.Subcool, UConversion.TemperatureDifference, 0)
                InputSystem.EvapSuperHeat = UnitConversion.UnitConvert(InputSystem.EvapSuperHeat, UConversion.TemperatureDifference, 0)
            End If
            ' Implicit Double-to-String conversion. The engine receives the temperatures as text,
            ' on whatever scale the caller passed.
            TeString = EvapTemp
            TcString = CondTemp
            ' The suction code depends only on the suction condition: constant return gas gives
            ' "RG", and any other condition gives "SH".
            If PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    TeTc = "RG"
                Else
                    TeTc = "SH"
                End If
            ElseIf Not PerformanceData.GlobalPerfConditions.IsCompressor Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    TeTc = "RG"
                Else
                    TeTc = "SH"
                End If
            End If


            ' GetUseVoltCode returns Nothing only when it throws, and the fallback is then "A".
            ' The engine calls below receive the local UseVoltCodes, while the substitutions here
            ' change InputSystem.UseVoltCode.
            Dim UseVoltCodes As String = GetUseVoltCode()
            If UseVoltCodes Is Nothing Then
                InputSystem.UseVoltCode = "A"
            Else
                InputSystem.UseVoltCode = UseVoltCodes
            End If
            If InputSystem.UseVoltCode.Contains("TA5") Then
                InputSystem.UseVoltCode = "TA5    230-3-60"
            End If
            ' Joins CC(0) to CC(9) as "|v0|v1|...|v9|". Nothing entries add no text, so a cleared
            ' array gives the eleven-pipe string tested further down.
            Dim strVaporInjectionCoefficientsC6toC10 As String = "|"
            For i = 0 To 9
                strVaporInjectionCoefficientsC6toC10 = strVaporInjectionCoefficientsC6toC10 & CC(i) & "|"
            Next
            ' This is a substring test, so any refrigerant name containing 407C sets the
            ' Use407CCorrelations argument.
            Dim Use407CCorrelations As Boolean = IIf(InputSystem.Refrigerant.Contains("407C"), True, False)
            Dim PerfValsResults As String
            Dim Perfvals_VaporInjectionResults As String
            Dim st() As String
            ' Nine application codes take the economizer and vapor-injection path. The list
            ' includes HG, which FillResultBoxData leaves out when setting EVIFlag and loading CC,
            ' so an HG rating never refreshes CC; HG is then sent to PerfValsG. All other codes,
            ' including TC, go to the plain or CO2 entry points.
            If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG" Then
                ' An economized project copies the economizer subcooling, superheat and TD from
                ' PerformanceData.EconConditions as they are. It maps setting "0" to Auto, "1" to
                ' Const SC, and any other text to Const Liq.
                If clsCommonUtility.IsEconomized Then
                    InputSystem.EconCondenserSubcool = PerformanceData.EconConditions.EconSubcooling
                    InputSystem.EconomizerSuperheat = PerformanceData.EconConditions.EconSuperheat
                    InputSystem.EconomizerTD = PerformanceData.EconConditions.EconDeltaT
                    If PerformanceData.EconConditions.EconSettings = "0" Then
                        InputSystem.EconomizerSettings = "Auto"

                    ElseIf PerformanceData.EconConditions.EconSettings = "1" Then
                        InputSystem.EconomizerSettings = "Const SC"
                    Else
                        InputSystem.EconomizerSettings = "Const Liq"
                    End If
                    ' SetCondSubool replaces the condenser subcooling in both economizer branches.
                    ' It overrides the value GetInputParamters took from the global conditions and
                    ' the conversion above.
                    InputSystem.Subcool = CommonUtility.clsCommonUtility.SetCondSubool
                Else
                    ' Without an economized project, the ProjectVI setting decides. Setting 1
                    ' gives constant subcooling checked against a liquid-temperature limit,
                    ' setting 2 gives constant liquid temperature, and anything else gives Auto
                    ' with zero economizer subcooling.
                    If CommonUtility.clsCommonUtility.ProjectVICompressorEconoSettings = 1 Then
                        InputSystem.EconCondenserSubcool = CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                        ' BPT is read right after LiquidTemp is called with the total of
                        ' economizer and condenser subcooling. The SIT amount uses
                        ' InputSystem.EconomizerTD as GetInputParamters left it, because the reset
                        ' to 10 happens only after this block.
                        CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(CondTemp, EvapTemp, CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling + CommonUtility.clsCommonUtility.SetCondSubool, strRefrigerant)
                        dblLiquidTemp = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                        Dim _SITAmount As Double = objPerformanceData.CalculateSITForLiquidTempVoilation(InputSystem.RatingRefNo, EvapTemp, CondTemp, InputSystem.EconomizerTD)
                        ConvertedText = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT - _SITAmount - CommonUtility.clsCommonUtility.SetCondSubool, "0.0")
                        SubCoolTemp = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT - (CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling + CommonUtility.clsCommonUtility.SetCondSubool), "0.0")
                        ' Keeps the configured subcooling when BPT minus total subcooling stays at
                        ' or above the SIT amount. Example: BPT 100, economizer 10, condenser 5
                        ' and SIT 80 give 85 ≥ 80, so 10 is kept. With SIT 90, 85 < 90, so the
                        ' value becomes 100 − 90 − 5 = 5.0.
                        If Val(SubCoolTemp) >= _SITAmount Then
                            InputSystem.EconCondenserSubcool = CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                        Else
                            InputSystem.EconCondenserSubcool = ConvertedText
                        End If
                        InputSystem.EconomizerSettings = "Const SC"

                    ElseIf CommonUtility.clsCommonUtility.ProjectVICompressorEconoSettings = 2 Then
                        CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(CondTemp, EvapTemp, CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling + CommonUtility.clsCommonUtility.SetCondSubool, strRefrigerant)
                        dblLiquidTemp = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                        Dim _SITAmount As Double = objPerformanceData.CalculateSITForLiquidTempVoilation(InputSystem.RatingRefNo, EvapTemp, CondTemp, InputSystem.EconomizerTD)
                        ' Uses the larger of the configured subcooling and the SIT amount:
                        ' configured 8 with SIT 12 gives 12.
                        If CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling < _SITAmount Then
                            InputSystem.EconCondenserSubcool = _SITAmount
                        Else
                            InputSystem.EconCondenserSubcool = CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                        End If
                        InputSystem.EconomizerSettings = "Const Liq"
                    Else
                        InputSystem.EconCondenserSubcool = 0
                        InputSystem.EconomizerSettings = "Auto"
                    End If
                    InputSystem.Subcool = CommonUtility.clsCommonUtility.SetCondSubool
                    ' Here the 10-degree defaults convert with mode 1, unlike mode 0 in
                    ' GetInputParamters.
                    InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = 1, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifferential, 1))
                    InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = 1, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifferential, 1))
                End If

                ' Normalizes the flag from the rating row: "yes" or " Y " become "Y", and anything
                ' else, including empty text, becomes "N".
                If InputSystem.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    InputSystem.ConstSuperHeat = "Y"
                Else
                    InputSystem.ConstSuperHeat = "N"
                End If
                Dim strVaporInjectionCoefficients As String
                strVaporInjectionCoefficients = "|"
                ' Overwrites any RV_EconBaseRRNo stored by GetVaporInjectionCoefficients, so every
                ' call on this path sends "NA".
                InputSystem.EconBaseRRNo = "NA"

                ' HG uses PerfValsG with the plain subcooling and no vapor-injection string. The
                ' two calls differ only in the metric argument: False versus UseMetric.
                If InputSystem.Application = "HG" Then
                    If blnForceEnglish Then
                        Perfvals_VaporInjectionResults = clsCommonUtility.objPerfDll.PerfValsG(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, False, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod)
                    Else
                        Perfvals_VaporInjectionResults = clsCommonUtility.objPerfDll.PerfValsG(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, CommonUtility.clsCommonUtility.UseMetric, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod)
                    End If
                    st = Perfvals_VaporInjectionResults.Split("|")
                Else
                    ' This is an exact-item match in a comma list. Wrapping the rating as ",X,"
                    ' and prefixing the list with a comma finds X at any position, but the last
                    ' item matches only if the list ends in a comma. For "A1,B2," the search text
                    ' is ",A1,B2,", which contains ",B2,". The flag stays set on the shared
                    ' objPerfDll for later calls.
                    If ("," & clsCommonUtility.NewSITRatingRefNumbers).Contains("," & InputSystem.RatingRefNo & ",") Then
                        clsCommonUtility.objPerfDll.UseNewSITEquation = True
                    Else
                        clsCommonUtility.objPerfDll.UseNewSITEquation = False
                    End If
                    ' CC is a class field. GetVaporInjectionCoefficients empties it and refills it
                    ' only when a dbo_RatingVapor row exists. This fixed set is used for a rating
                    ' without that row. In that case the joined string is exactly eleven pipes.
                    If strVaporInjectionCoefficientsC6toC10 = "|||||||||||" Then
                        ' The fallback set uses the same "|v|...|" layout as the joined CC values.
                        ' The two calls below differ only in the metric argument.
                        strVaporInjectionCoefficientsC6toC10 = "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"
                        If blnForceEnglish Then

                            ' PerfVals_Vapor1 receives EconCondenserSubcool in the position where
                            ' the other entry points take Subcool. The condenser Subcool comes
                            ' later, next to the economizer TD, superheat and settings.
                            PerfValsResults = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.EconCondenserSubcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, strVaporInjectionCoefficientsC6toC10, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, True, InputSystem.EconBaseRRNo, False, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)
                        Else
                            PerfValsResults = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.EconCondenserSubcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, strVaporInjectionCoefficientsC6toC10, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, True, InputSystem.EconBaseRRNo, CommonUtility.clsCommonUtility.UseMetric, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)
                        End If
                    Else
                        If blnForceEnglish Then
                            PerfValsResults = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.EconCondenserSubcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, strVaporInjectionCoefficientsC6toC10, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, True, InputSystem.EconBaseRRNo, False, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)
                        Else
                            PerfValsResults = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.EconCondenserSubcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, strVaporInjectionCoefficientsC6toC10, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.Subcool, InputSystem.EconomizerTD, InputSystem.EconomizerSuperheat, InputSystem.EconomizerSettings, True, InputSystem.EconBaseRRNo, CommonUtility.clsCommonUtility.UseMetric, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, InputSystem.Model)
                        End If
                    End If

                    ' Whichever entry point produced it, the value returned at the end is element
                    ' 3 of this array.
                    st = PerfValsResults.Split("|")
                End If
            Else

                ' Outside the nine vapor-injection codes, only TC with forced English goes to
                ' PerfVals_CO2. TC without forced English, and every other code, use PerfVals.
                If blnForceEnglish Then
                    If InputSystem.Application.ToLower() = "tc" Then
                        Dim pressure As Double
                        If clsCommonUtility.Unit = EnumUnit.English Then
                            If clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then

                                ' Gauge readings become absolute by adding 14.696 psi, so 300 psig
                                ' becomes 314.696. English readings in the other pressure unit are
                                ' used as they are, and metric readings go through UnitConvert
                                ' with mode 2.
                                pressure = PerformanceData.GlobalPerfConditions.DischPress + 14.696
                            Else
                                pressure = PerformanceData.GlobalPerfConditions.DischPress
                            End If

                        Else
                            pressure = UnitConversion.UnitConvert(PerformanceData.GlobalPerfConditions.DischPress, UConversion.Pressure, 2)

                        End If
                        ' The temperature after ReturnGasTemp is a numeric sum: adding a Double to
                        ' the string TeString converts the string, so 20 and "10" give 30.
                        PerfValsResults = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_CO2(InputSystem.TestedVolts, Convert.ToInt32(InputSystem.Frequency), UseVoltCodes, Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, Convert.ToDouble(InputSystem.RG_File), Convert.ToDouble(InputSystem.SH_File), InputSystem.ConstSuperHeat, TeString, TcString, Convert.ToDouble(InputSystem.ReturnGasTemp), Convert.ToDouble(InputSystem.ReturnGasTemp) + TeString, Convert.ToDouble(InputSystem.Subcool), InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, Convert.ToDouble(InputSystem.EvapSuperHeat), InputSystem.EnvString, InputSystem.RestrictEnvString, PerformanceData.GlobalPerfConditions.IsTranscritical, pressure, False, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, False)
                    Else
                        Dim StrProdType As String
                        StrProdType = InputSystem.ProdType
                        ' For an L-prefixed application with product type D and the discus
                        ' correction enabled, the product type sent to the engine becomes
                        ' "D_Correction". This changes InputSystem.ProdType itself, which stays
                        ' changed until the next FillResultBoxData reloads it.
                        If clsCommonUtility.IsDiscusCorrection And InputSystem.Application.StartsWith("L") And InputSystem.ProdType = "D" Then
                            InputSystem.ProdType = "D_Correction"
                        End If
                        ' The model is set on the shared objPerfDll before PerfVals and stays
                        ' there for later calls.
                        clsCommonUtility.objPerfDll.Model = InputSystem.Model
                        ' Forced English passes False as the metric argument. The branch below
                        ' passes UseMetric and is otherwise the same call.
                        PerfValsResults = clsCommonUtility.objPerfDll.PerfVals(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, False, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, "")
                    End If
                Else

                    Dim StrProdType As String
                    StrProdType = InputSystem.ProdType
                    If clsCommonUtility.IsDiscusCorrection And InputSystem.Application.StartsWith("L") And InputSystem.ProdType = "D" Then
                        InputSystem.ProdType = "D_Correction"
                    End If
                    clsCommonUtility.objPerfDll.Model = InputSystem.Model
                    PerfValsResults = clsCommonUtility.objPerfDll.PerfVals(TeString, TcString, InputSystem.Refrigerant, InputSystem.ReturnGasTemp, InputSystem.Subcool, TeTc, Use407CCorrelations, InputSystem.MidDew, UseVoltCodes, Convert.ToInt32(InputSystem.Frequency), InputSystem.SC_File, InputSystem.RG_File, InputSystem.SH_File, InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, InputSystem.CurrentCoeff, InputSystem.MFCoeff, Convert.ToDouble(InputSystem.TestedVolts), Convert.ToInt32(InputSystem.Phase), InputSystem.ProdType, CDbl(InputSystem.CFH), InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes, CommonUtility.clsCommonUtility.UseMetric, Convert.ToDouble(InputSystem.EvapSuperHeat), CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, "")

                End If
                st = PerfValsResults.Split("|")
            End If

            ' Index 3 needs at least four fields. A shorter result throws
            ' IndexOutOfRangeException, which the catch turns into Nothing.
            Return st(3)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Fills InputSystem from dbo_rating. Any exception, such as no matching row or a model shorter
    ''' than three characters, is passed on to the caller.
    ''' </summary>
    Public Sub FillResultBoxData(ByVal RatingRefNoTemp As String, ByVal Applicationtemp As String, Optional ByVal blnForceEnglishUnit As Boolean = False)
        Try
            Dim dtResultTable As New DataTable, _plAttribute As String
            Dim template As String
            Dim dc As DataColumn
            Dim strEnvData As String
            Dim _ColumnName As String
            ' RT_Application from the row overwrites this value further down. A throw before that
            ' point leaves this value in place.
            InputSystem.Application = Applicationtemp
            dtResultTable = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_rating where rt_RatingRefNo='" & Replace(RatingRefNoTemp, "'", "''") & "'")
            InputSystem.Model = dtResultTable.Rows(0)("rt_Model")
            ' Each coefficient string starts as "|" and grows by one "value|" per matching column,
            ' in the table's column order. Ten capacity columns give "|c0|c1|...|c9|".
            InputSystem.CapacityCoeff = "|" : InputSystem.PowerCoeff = "|" : InputSystem.CurrentCoeff = "|" : InputSystem.MFCoeff = "|"
            For Each dc In dtResultTable.Columns
                _ColumnName = dc.ColumnName
                ' Only five-character names containing the case-sensitive text "RT_" count, and
                ' the letter after the underscore picks the set. RT_C0 matches, while lower-case
                ' rt_c0 or a longer name such as RT_C10 is skipped.
                If _ColumnName.Length = 5 And _ColumnName.IndexOf("RT_") >= 0 Then
                    _plAttribute = _ColumnName.Substring(_ColumnName.IndexOf("_") + 1, 1)
                    Select Case _plAttribute
                        Case "C"
                            InputSystem.CapacityCoeff = InputSystem.CapacityCoeff & dtResultTable.Rows(0)(_ColumnName).ToString & "|"
                        Case "W"
                            InputSystem.PowerCoeff = InputSystem.PowerCoeff & dtResultTable.Rows(0)(_ColumnName).ToString & "|"
                        Case "A"
                            InputSystem.CurrentCoeff = InputSystem.CurrentCoeff & dtResultTable.Rows(0)(_ColumnName).ToString & "|"
                        Case "M"
                            InputSystem.MFCoeff = InputSystem.MFCoeff & dtResultTable.Rows(0)(_ColumnName).ToString & "|"
                    End Select
                End If
            Next
            InputSystem.RatingRefNo = dtResultTable.Rows(0)("rt_RatingRefNo")
            ' Null defaults: accuracy is 0 here, return gas is 65 and ambient is 95 when null or
            ' empty, and tested volts is 460 and PubPerfNo is "0" when null. IIf evaluates every
            ' argument, so ToString also runs on the DBNull, which returns empty text and raises
            ' no error.
            InputSystem.Accuracy = CDec(IIf(IsDBNull(dtResultTable.Rows(0)("RT_Accuracy")), 0, dtResultTable.Rows(0)("RT_Accuracy")))
            InputSystem.ConstSuperHeat = dtResultTable.Rows(0)("RT_ConstSuperHeat")
            InputSystem.ConstRG = dtResultTable.Rows(0)("rt_ConstRG")
            InputSystem.SC_File = dtResultTable.Rows(0)("rt_Subcool")
            InputSystem.SH_File = dtResultTable.Rows(0)("rt_SuperHeat")
            InputSystem.RG_File = CDec(IIf(IsDBNull(dtResultTable.Rows(0)("rt_ReturnGasTemp")), 65, IIf(dtResultTable.Rows(0)("rt_ReturnGasTemp").ToString = "", 65, dtResultTable.Rows(0)("rt_ReturnGasTemp").ToString)))
            InputSystem.ApprVoltageCodes = dtResultTable.Rows(0)("rt_ApprVoltageCodes")
            InputSystem.RoundingMethod = dtResultTable.Rows(0)("RT_RoundingMethod")
            InputSystem.Application = dtResultTable.Rows(0)("RT_Application").ToString
            ' EVIFlag and the vapor-injection lookup cover these eight codes only. HG, which
            ' GetCapacity_Power_EER also routes through its vapor-injection branch, is not among
            ' them.
            If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Then
                InputSystem.EVIFlag = True
                GetVaporInjectionCoefficients(InputSystem.RatingRefNo)
            Else
                InputSystem.EVIFlag = False
            End If
            InputSystem.Refrigerant = dtResultTable.Rows(0)("rt_Refrigerant")
            InputSystem.Frequency = dtResultTable.Rows(0)("rt_Frequency")
            InputSystem.PubCodeFile = dtResultTable.Rows(0)("rt_PubCode")
            InputSystem.PubCode = dtResultTable.Rows(0)("rt_PubCode")
            InputSystem.Booster = dtResultTable.Rows(0)("rt_Booster")
            InputSystem.DemCool = dtResultTable.Rows(0)("rt_DemCool")
            InputSystem.TwoStg = dtResultTable.Rows(0)("rt_TwoStg")
            InputSystem.TwoStgwSC = dtResultTable.Rows(0)("rt_TwoStgwSC")
            InputSystem.Ambient = CDec(IIf(IsDBNull(dtResultTable.Rows(0)("rt_Ambient")), 95, IIf(dtResultTable.Rows(0)("rt_Ambient").ToString = "", 95, dtResultTable.Rows(0)("rt_Ambient").ToString)))
            InputSystem.Phase = dtResultTable.Rows(0)("rt_Phase")
            InputSystem.MidDew = PerformanceData.ConvertMixRefrigerant_MidToDewPoint(InputSystem.Refrigerant, dtResultTable.Rows(0)("rt_MidDew"))
            InputSystem.PubPerfNo = CStr(IIf(IsDBNull(dtResultTable.Rows(0)("RT_PubPerfNo")), "0", dtResultTable.Rows(0)("RT_PubPerfNo")))
            InputSystem.TestedVolts = CDec(IIf(IsDBNull(dtResultTable.Rows(0)("rt_TestedVolts")), 460, dtResultTable.Rows(0)("rt_TestedVolts")))
            InputSystem.ProdType = dtResultTable.Rows(0)("rt_ProdType")
            InputSystem.RT_Template = dtResultTable.Rows(0)("RT_Template")
            ' The database selection is tried first. The literal "|0|0|0|0|" means it found
            ' nothing, and SelectTemplate is then asked instead, with an empty template argument.
            template = CommonUtility.clsCommonUtility.objPerfDll.SelectTemplateFromDB(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, InputSystem.Model.Substring(InputSystem.Model.Length - 3), InputSystem.RT_Template)
            If template = "|0|0|0|0|" Then
                template = CommonUtility.clsCommonUtility.objPerfDll.SelectTemplate(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, InputSystem.TestedVolts, InputSystem.Frequency, InputSystem.Model.Substring(InputSystem.Model.Length - 3), "")
            End If
            ' Fields are read by position. For "|T1|R|S|", index 1 gives the template T1, index 2
            ' the refrigerant attribute R, and index 3 the scroll attribute S. Fewer than four
            ' fields throws, and the exception reaches the caller.
            Dim asm() As String = template.Split("|")
            UseTemplate = asm(1)
            InputSystem.Template = UseTemplate
            InputSystem.ReportAtrributeScroll = asm(3)
            InputSystem.ReportAttributeRefirgerant = asm(2)
            ' Each segment that contains both a hyphen and the model's text after its last hyphen
            ' sets the volt-code attribute, and the last such segment wins. A model without a
            ' hyphen uses the whole model, because LastIndexOf returns −1.
            For Each s As String In asm
                If ((s.Contains(InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1))) And s.Contains("-")) Then
                    ' The value is that suffix, then three spaces, then the segment's text before
                    ' its first space.
                    InputSystem.ReportAttributeVoltCode = InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1) & "   " & s.Split(" ").GetValue(0).ToString()
                End If
            Next


            ' Forced English reads the non-metric envelope rows. GetEnvData is called once per
            ' key, so each branch runs the three envelope queries twice and keeps one entry from
            ' each result.
            If blnForceEnglishUnit Then
                InputSystem.EnvString = GetEnvData(UseTemplate, False)("EnvData")
                InputSystem.RestrictEnvString = GetEnvData(UseTemplate, False)("RestrictEnvData")
            Else
                InputSystem.EnvString = GetEnvData(UseTemplate, CommonUtility.clsCommonUtility.UseMetric)("EnvData")
                InputSystem.RestrictEnvString = GetEnvData(UseTemplate, CommonUtility.clsCommonUtility.UseMetric)("RestrictEnvData")
            End If
            ' Restriction notes come from a separate query keyed on UseMetric, even when English
            ' is forced. With no notes row, InputSystem.EnvRestrictNotes keeps its earlier value.
            GetEnvRestrictionNotes(UseTemplate)
            ' GetEnvData returns exactly "|" when no restriction rows exist, and that clears the
            ' flag.
            If InputSystem.RestrictEnvString = "|" Then
                InputSystem.EnvRestrictFlag = False
            Else
                InputSystem.EnvRestrictFlag = True
            End If
            ' LV ratings with product type B skip the CFH lookup and keep whatever CFH InputSystem
            ' already held.
            If InputSystem.Application = "LV" And InputSystem.ProdType = "B" Then

            Else
                InputSystem.CFH = GetCFH(InputSystem.RatingRefNo)
            End If
        Catch ex As Exception
            ' Rethrows unchanged, so the catch in GetCapacity_Power_EER turns the failure into
            ' Nothing.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Empties CC, reads the first dbo_RatingVapor row for the rating, and fills CC and CI by
    ''' column-name prefix in table column order. With no row, CC stays empty, and
    ''' GetCapacity_Power_EER detects that and substitutes its fallback set. Errors are swallowed,
    ''' which can leave CC partly filled.
    ''' </summary>
    Private Sub GetVaporInjectionCoefficients(ByVal RatingRefNo As String)
        Try
            Dim dtVaporInjectionCoefficients As New DataTable, ConvertedColumnName As String
            Dim C_Count, I_Count As Integer
            C_Count = 0 : I_Count = 0
            ' Only CC is cleared. CI keeps entries from an earlier rating at any index this row
            ' does not write.
            Array.Clear(CC, 0, CC.Length)
            dtVaporInjectionCoefficients = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_RatingVapor where RV_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            If dtVaporInjectionCoefficients.Rows.Count > 0 Then
                Dim dr As DataColumn
                For Each dr In dtVaporInjectionCoefficients.Columns
                    ConvertedColumnName = dr.ColumnName.Substring(dr.ColumnName.IndexOf("_") + 1)
                    If ConvertedColumnName.StartsWith("C") Then
                        CC(C_Count) = dtVaporInjectionCoefficients.Rows(0)(dr.ColumnName).ToString
                        C_Count = C_Count + 1
                    ElseIf ConvertedColumnName.StartsWith("I") Then
                        CI(I_Count) = IIf(IsDBNull(dtVaporInjectionCoefficients.Rows(0)(dr.ColumnName)), "-1", dtVaporInjectionCoefficients.Rows(0)(dr.ColumnName).ToString)
                        I_Count = I_Count + 1
                    End If
                Next
                ' A null base rating number is stored as "NA".
                InputSystem.EconBaseRRNo = IIf(IsDBNull(dtVaporInjectionCoefficients.Rows(0)("RV_EconBaseRRNo")), "NA", dtVaporInjectionCoefficients.Rows(0)("RV_EconBaseRRNo"))
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds three strings, keyed "EnvData", "RestrictEnvData" and "EnvRestrictNotes". It either
    ''' queries the envelope database or, when _dtEnvelope is supplied, filters the given tables.
    ''' The second path also reads the restriction and notes tables, but only _dtEnvelope is tested
    ''' for Nothing.
    ''' </summary>
    Private Function GetEnvData(ByVal Template As String, ByVal Metric As Boolean, Optional ByVal _dtEnvelope As DataTable = Nothing, Optional ByVal _dtEnvelopeRestriction As DataTable = Nothing, Optional ByVal _dtEnvelopeRestrictionNotes As DataTable = Nothing) As Dictionary(Of String, String)
        Dim dictEnvData As New Dictionary(Of String, String)
        Dim dtEnvelope As New DataTable
        ' Point strings take the form "|1;Te;Tc;EnvType|2;Te;Tc;EnvType|", numbered from 1 in
        ' DataOrder order; no rows give "|". Two rows (−10, 90, A) and (10, 130, A) give
        ' "|1;-10;90;A|2;10;130;A|".
        Dim strEnv As String = "|"
        Dim intDataOrder As Integer = 1
        If IsNothing(_dtEnvelope) Then
            ' The Metric filter becomes 1 or 0, and quotes in the template are doubled inside the
            ' literal.
            dtEnvelope = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelopes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString & " order by DataOrder")
            If dtEnvelope.Rows.Count > 0 Then
                Dim dataRow As DataRow
                For Each dataRow In dtEnvelope.Rows()
                    strEnv = strEnv & intDataOrder.ToString & ";" & dataRow("Te").ToString & ";" & dataRow("Tc").ToString & ";" & dataRow("EnvType").ToString & "|"
                    intDataOrder += 1
                Next
            End If
            dictEnvData.Add("EnvData", strEnv)
            Dim dtEnvelopeRestriction As New DataTable
            strEnv = "|"
            intDataOrder = 1
            dtEnvelopeRestriction = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictions Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString & "  order by DataOrder")
            If dtEnvelopeRestriction.Rows.Count > 0 Then
                Dim dataRow As DataRow
                For Each dataRow In dtEnvelopeRestriction.Rows()
                    strEnv = strEnv & intDataOrder.ToString & ";" & dataRow("Te").ToString & ";" & dataRow("Tc").ToString & ";" & dataRow("EnvType").ToString & "|"
                    intDataOrder += 1
                Next
            End If
            dictEnvData.Add("RestrictEnvData", strEnv)
            Dim dtEnvelopeRestrictionNotes As New DataTable
            strEnv = ""
            intDataOrder = 1
            ' Only the first notes row is used here, whereas the filtered path below ends with the
            ' last matching row's notes. With no row the notes are empty text.
            dtEnvelopeRestrictionNotes = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            If dtEnvelopeRestrictionNotes.Rows.Count > 0 Then
                strEnv = dtEnvelopeRestrictionNotes.Rows(0)("Notes").ToString
            End If
            dictEnvData.Add("EnvRestrictNotes", strEnv)
        Else
            ' LIKE without wildcards acts as an equality test on the template. Envelope rows are
            ' sorted by DataOrder here, but the restriction and notes filters below stay in table
            ' order.
            Dim _dr() As DataRow = _dtEnvelope.Select("Template LIKE '" & Replace(Template, "'", "''") & "' AND Metric = " & IIf(Metric.ToString = "True", 1, 0).ToString, "DataOrder")
            Dim dataRow As DataRow
            For Each dataRow In _dr
                strEnv = strEnv & intDataOrder.ToString & ";" & dataRow("Te").ToString & ";" & dataRow("Tc").ToString & ";" & dataRow("EnvType").ToString & "|"
                intDataOrder += 1
            Next
            dictEnvData.Add("EnvData", strEnv)
            Dim dtEnvelopeRestriction As New DataTable
            strEnv = "|"
            intDataOrder = 1
            Dim _drRestrict() As DataRow = _dtEnvelopeRestriction.Select("Template LIKE '" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            For Each dataRow In _drRestrict
                strEnv = strEnv & intDataOrder.ToString & ";" & dataRow("Te").ToString & ";" & dataRow("Tc").ToString & ";" & dataRow("EnvType").ToString & "|"
                intDataOrder += 1
            Next
            dictEnvData.Add("RestrictEnvData", strEnv)
            Dim dtEnvelopeRestrictionNotes As New DataTable
            strEnv = ""
            intDataOrder = 1
            Dim _drNotes() As DataRow = _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            For Each dataRow In _drNotes
                strEnv = dataRow("Notes").ToString
            Next
            dictEnvData.Add("EnvRestrictNotes", strEnv)
        End If

        Return dictEnvData


    End Function
    ''' <summary>
    ''' Returns the fc_CFH value as an object, "0" for a null or empty value, or Nothing on any
    ''' exception. If the scalar result is Nothing, ReturnValue.ToString throws and the catch
    ''' returns Nothing.
    ''' </summary>
    Private Function GetCFH(ByVal RatingrefnoTemp As String)
        Try
            Dim strQuery As String, ReturnValue As Object
            strQuery = "Select fc_CFH From Compressorlist Where fc_Ratingrefno='" & Replace(RatingrefnoTemp, "'", "''") & "'"
            ReturnValue = clsDataAccessLayer.ExecuteScalar(clsCommonUtility.ConnectionStringRatings, CommandType.Text, strQuery)
            If IsDBNull(ReturnValue) Then
                ReturnValue = "0"
            ElseIf ReturnValue.ToString = "" Then
                ReturnValue = "0"
            End If
            Return ReturnValue
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Stores the first notes row for the template in InputSystem.EnvRestrictNotes, using UseMetric
    ''' for the metric filter. With no row, or on an error, nothing is written.
    ''' </summary>
    Private Sub GetEnvRestrictionNotes(ByVal Template As String)
        Try
            Dim dtEnvelopeRestrictionNotes As New DataTable
            dtEnvelopeRestrictionNotes = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(clsCommonUtility.UseMetric, 1, 0).ToString & "")
            If dtEnvelopeRestrictionNotes.Rows.Count > 0 Then
                InputSystem.EnvRestrictNotes = dtEnvelopeRestrictionNotes.Rows(0)("Notes")
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a text voltage code from the model's last character. K or N give 460-3-60 at 60 Hz
    ''' and 400-3-50 otherwise; 8 gives 380-3-60 or 200-3-50; L gives 380/420-3-50 at any frequency.
    ''' X takes its three-character prefix from ApprVoltageCodes instead of the model, and any other
    ''' ending is looked up through clsPerfdll.DetermineVoltageValue. Nothing is returned only on an
    ''' exception.
    ''' </summary>
    Private Function GetUseVoltCode()
        Try
            Dim UseVoltCodes As String = "" : Dim objPerformanceData As New clsPerfdll
            ' The last character of the last three characters is the model's last character, so a
            ' model ending "TFK" tests "K".
            If Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Right(InputSystem.Model, 3), 1) = "K" Or Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Right(InputSystem.Model, 3), 1) = "N" Then
                If InputSystem.Frequency = 60 Then
                    ' Four spaces separate the prefix from the voltage, so a 60 Hz model ending
                    ' "TFK" yields "TFK    460-3-60". Any frequency other than 60 takes the 50 Hz
                    ' text.
                    UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.Model, 3) & "    460-3-60"
                Else
                    UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.Model, 3) & "    400-3-50"
                End If
            ElseIf Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Right(InputSystem.Model, 3), 1) = "8" Then
                If InputSystem.Frequency = 60 Then
                    UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.Model, 3) & "    380-3-60"
                Else
                    UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.Model, 3) & "    200-3-50"
                End If
            ElseIf Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Right(InputSystem.Model, 3), 1) = "L" Then
                UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.Model, 3) & "    380/420-3-50"

            ElseIf Microsoft.VisualBasic.Right(Microsoft.VisualBasic.Right(InputSystem.Model, 3), 1) = "X" Then
                If InputSystem.Frequency = 60 Then
                    UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.ApprVoltageCodes, 3) & "    380-3-60"
                Else
                    UseVoltCodes = Microsoft.VisualBasic.Right(InputSystem.ApprVoltageCodes, 3) & "    200-3-50"
                End If
            Else

                ' Left cuts the combined text to 20 characters, so a long voltage string from
                ' DetermineVoltageValue loses its tail, while shorter text is unchanged.
                UseVoltCodes = Microsoft.VisualBasic.Left(Microsoft.VisualBasic.Right(InputSystem.Model, 3) & "    " & objPerformanceData.DetermineVoltageValue(Microsoft.VisualBasic.Right(InputSystem.Model, 3), InputSystem.Frequency, InputSystem.Phase, InputSystem.ProdType), 20)
            End If
            Return UseVoltCodes
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
