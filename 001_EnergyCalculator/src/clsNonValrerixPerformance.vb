' Works out rated compressor performance for one model at a given evaporating and condensing
' temperature. FillResultBoxData loads the model's rating row into InputSystem: coefficient lists,
' refrigerant, volts, template, envelope strings and CFH. GetInputParamters then adds suction,
' subcooling and economizer settings from the global performance conditions. Both public functions
' run those two steps in that order, call the shared objPerfDll.PerfVals and split its
' pipe-delimited result. InputSystem, TeString, TcString, UseTemplate and the CC array are shared
' instance state that each call overwrites, and FillResultBoxData also writes to the global
' PerformanceData.InputData.
Imports DataAccessLayer.clsDataAccessLayer
Imports CommonUtility
Imports EnergyCalculator.clsSeldalixSystemReport
Public Class clsNonValrerixPerformance

    ''' <summary>
    ''' Working set of model and condition inputs: FillResultBoxData and GetInputParamters fill it,
    ''' and every PerfVals call reads it, so values from an earlier model stay until they are
    ''' overwritten.
    ''' </summary>
    Public InputSystem As New InputsSystemReport
    Public Outputs As TmyOutputs
    ''' <summary>
    ''' With an upper bound of 50, each of these arrays holds 51 entries, indices 0 through 50.
    ''' </summary>
    Public TableEnvTe(50) As Decimal
    Public TableEnvTc(50) As Decimal
    ''' <summary>
    ''' Each public function stores its temperatures here as text and converts them back with CDbl
    ''' for PerfVals, so the thread culture set in the constructor governs both conversions.
    ''' </summary>
    Public TeString As String
    Public TcString As String
    Public UseTemplate As String
    ''' <summary>
    ''' Upper bound 10 gives 11 slots. GetVaporInjectionCoefficients fills them in column order, and
    ''' the public functions join CC(0) to CC(9) into a pipe-delimited string.
    ''' </summary>
    Public CC(10) As String
    Public CI(10) As String


    ''' <summary>
    ''' Sets en-US on the current thread so that Format(..., "0.0"), Val and CDbl use a period as
    ''' the decimal point in this class. The setting stays on that thread for all later code, and a
    ''' failure here is ignored.
    ''' </summary>
    Public Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim s As String = String.Empty
        End Try
    End Sub


    ''' <summary>
    ''' Copies return gas temperature, evaporator superheat and subcooling from the global
    ''' conditions into InputSystem, then sets the economizer defaults. Any exception is swallowed,
    ''' so a failure part-way leaves the earlier InputSystem values in place.
    ''' </summary>
    Private Sub GetInputParamters()
        Try
            If PerformanceData.GlobalPerfConditions.IsCompressor = True Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    Dim Te As Double = PerformanceData.GlobalPerfConditions.Te
                    ' For constant return gas, compressor superheat is return gas minus Te,
                    ' rounded to one decimal: return gas 65 and Te 20 give "45.0".
                    InputSystem.CompSuperheat = Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = Format(Val(PerformanceData.GlobalPerfConditions.Te) + InputSystem.ReturnGasTemp, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                End If
            ElseIf PerformanceData.GlobalPerfConditions.IsCompressor = False Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    Dim Te As Double = PerformanceData.GlobalPerfConditions.Te
                    InputSystem.CompSuperheat = Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = Format(Val(PerformanceData.GlobalPerfConditions.Te) + InputSystem.ReturnGasTemp, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = clsRack.SubcoolingTempModulation
                End If
            End If
            ' In US units the condenser subcool is 0 and the economizer superheat and TD are 10.
            ' In other units they go through UnitConvert. IIf evaluates both branches, so
            ' UnitConvert runs even in US units.
            InputSystem.CondenserSubcool = IIf(clsCommonUtility.Unit = EnumUnit.US, 0, UnitConversion.UnitConvert(0, UConversion.Temperature, 0))
            InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = EnumUnit.US, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, 1))
            InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = EnumUnit.US, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, 1))
            InputSystem.EconomizerSettings = "Auto" 'Default to Auto.
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Has no declared return type, so it returns Object. Type_C_P "c", "p", "m" and "e" each
    ''' return a single value, any other value returns the whole result array, and any exception
    ''' returns Nothing. The codes are compared case-sensitively, so "C" returns the array.
    ''' </summary>
    Public Function GetCapacity_Power_EER(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal strModel As String, Optional ByVal Type_C_P As String = "")
        Try
            Dim tem1 As String = ""
            Dim temp2 As String
            ' FillResultBoxData must run first because it reloads the model into InputSystem.
            ' GetInputParamters then overwrites the suction and subcool fields. FillResultBoxData
            ' rethrows its errors, and the Catch below turns them into Nothing.
            FillResultBoxData(strModel)
            GetInputParamters()
            TeString = EvapTemp
            TcString = CondTemp
            ' tem1 is the suction mode passed to PerfVals: "RG" for constant return gas, otherwise
            ' "SH".
            If PerformanceData.GlobalPerfConditions.IsCompressor = True Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    tem1 = "RG"
                Else
                    tem1 = "SH"
                End If
            ElseIf PerformanceData.GlobalPerfConditions.IsCompressor = False Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    tem1 = "RG"
                Else
                    tem1 = "SH"
                End If
            End If

            ' GetUseVoltCode returns Nothing on error, which maps to "A". PerfVals below receives
            ' the local voltCode, so the "A" and TA5 substitutions change only
            ' InputSystem.UseVoltCode.
            Dim voltCode As String = GetUseVoltCode()

            If voltCode Is Nothing Then
                InputSystem.UseVoltCode = "A"
            Else
                InputSystem.UseVoltCode = voltCode
            End If
            If InputSystem.UseVoltCode.Contains("TA5") Then
                InputSystem.UseVoltCode = "TA5    230-3-60"
            End If


            Dim CoolantSelection As String = "|"
            For i As Integer = 0 To 9
                CoolantSelection = CoolantSelection & CC(i) & "|"
            Next
            ' True when the refrigerant text contains "407C".
            Dim IsR407C As Boolean = IIf(InputSystem.Refrigerant.Contains("407C"), True, False)
            Dim productType As String = InputSystem.ProdType
            ' With the correction flag set, an application starting with "L" and product type "D",
            ' ProdType becomes "D_Correction" for PerfVals and stays that way until the next
            ' FillResultBoxData. Because And evaluates every operand, a Nothing Application throws
            ' here and the call returns Nothing.
            If clsCommonUtility.IsDiscusCorrection And (InputSystem.Application.StartsWith("L")) And (InputSystem.ProdType = "D") Then
                InputSystem.ProdType = "D_Correction"
            End If

            ' PerfVals takes no model argument, so the model must be set on the shared objPerfDll
            ' first.
            clsCommonUtility.objPerfDll.Model = InputSystem.Model
            ' The refrigerant is split on "-" and index 1 is used, so "R-404A" passes "404A". A
            ' refrigerant with no hyphen throws and the call returns Nothing. The result is a
            ' single pipe-delimited string.
            temp2 = clsCommonUtility.objPerfDll.PerfVals(CDbl(TeString), CDbl(TcString), InputSystem.Refrigerant.Split(CChar("-")).GetValue(1).ToString, CDbl(InputSystem.ReturnGasTemp),
                                                    InputSystem.Subcool, tem1, IsR407C, InputSystem.MidDew, voltCode, CInt(InputSystem.Frequency), CDbl(InputSystem.SC_File), CDbl(InputSystem.RG_File), CDbl(InputSystem.SH_File), InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, _
                                                    InputSystem.CurrentCoeff, InputSystem.MFCoeff, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes,
                                                    clsCommonUtility.UseMetric, CDbl(InputSystem.EvapSuperHeat), clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, "")
            Dim resValues As String() = temp2.Split("|")
            Dim LiquidTemp As String = ""
            ' The liquid temperature is derived only for these application codes. For any other
            ' code it is 0.
            If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" _
                    Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" _
                    Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG" Then
                ' LiquidTemp sets objPerfDll.BPT, which is read next. The refrigerant is passed
                ' with hyphens removed, so "R-404A" becomes "R404A". BPT is rounded to one
                ' decimal, and result field 7 is subtracted: BPT 100.0 and field 7 "10" give 90. A
                ' field 7 of 0 yields 0, and a non-numeric field throws, giving Nothing.
                clsCommonUtility.objPerfDll.LiquidTemp(CondTemp, EvapTemp, InputSystem.Subcool, InputSystem.Refrigerant.Replace("-", ""))
                Dim Bpt As Double = Format(clsCommonUtility.objPerfDll.BPT, "0.0")
                If resValues(7) = 0 Then
                    LiquidTemp = 0
                Else
                    LiquidTemp = Bpt - resValues(7)
                End If
            Else
                LiquidTemp = 0
            End If
            ' For "c": a compressor returns field 2. Otherwise the listed applications return
            ' field 18, except HG, which like all other applications returns field 11.
            If Type_C_P = "c" Then
                If PerformanceData.GlobalPerfConditions.IsCompressor = False Then
                    If InputSystem.Application = "LV" Or InputSystem.Application = "MV" Or InputSystem.Application = "HE" _
                    Or InputSystem.Application = "HV" Or InputSystem.Application = "MM" Or InputSystem.Application = "LM" _
                    Or InputSystem.Application = "HI" Or InputSystem.Application = "AE" Or InputSystem.Application = "HG" Then
                        If InputSystem.Application = "HG" Then
                            Return resValues(11)
                        Else
                            Return resValues(18)
                        End If
                    Else
                        Return resValues(11)
                    End If
                Else
                    Return resValues(2)
                End If
            ElseIf Type_C_P = "p" Then
                Return resValues(3)
            ElseIf Type_C_P = "m" Then
                Return resValues(5)
            ElseIf Type_C_P = "e" Then
                Return LiquidTemp
            Else
                Return resValues
            End If


        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Same pipeline as GetCapacity_Power_EER, but it always returns the full split array, or
    ''' Nothing on any exception. It skips the liquid-temperature step and passes the global
    ''' SubcoolingTemp instead of InputSystem.Subcool.
    ''' </summary>
    Public Function GetPerformance(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal strModel As String) As String()
        Try
            Dim tem1 As String = ""
            Dim temp2 As String
            FillResultBoxData(strModel)
            GetInputParamters()
            TeString = EvapTemp
            TcString = CondTemp
            If PerformanceData.GlobalPerfConditions.IsCompressor = True Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    tem1 = "RG"
                Else
                    tem1 = "SH"
                End If
            ElseIf PerformanceData.GlobalPerfConditions.IsCompressor = False Then
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    tem1 = "RG"
                Else
                    tem1 = "SH"
                End If
            End If

            ' This reads back the "TFD" code written by FillResultBoxData for this model.
            Dim voltCode As String = InputSystem.UseVoltCode

            If voltCode Is Nothing Then
                InputSystem.UseVoltCode = "A"
            Else
                InputSystem.UseVoltCode = voltCode
            End If
            ' voltCode keeps the padded form built by FillResultBoxData. Only
            ' InputSystem.UseVoltCode is replaced for TA5 codes.
            If InputSystem.UseVoltCode.Contains("TA5") Then
                InputSystem.UseVoltCode = "TA5    230-3-60"
            End If

            Dim CoolantSelection As String = "|"
            For i As Integer = 0 To 9
                CoolantSelection = CoolantSelection & CC(i) & "|"
            Next
            Dim IsR407C As Boolean = IIf(InputSystem.Refrigerant.Contains("407C"), True, False)
            Dim productType As String = InputSystem.ProdType
            If clsCommonUtility.IsDiscusCorrection And (InputSystem.Application.StartsWith("L")) And (InputSystem.ProdType = "D") Then
                InputSystem.ProdType = "D_Correction"
            End If

            clsCommonUtility.objPerfDll.Model = InputSystem.Model
            ' The subcool argument here is the global SubcoolingTemp, not the clsRack value that
            ' GetInputParamters stored.
            temp2 = clsCommonUtility.objPerfDll.PerfVals(CDbl(TeString), CDbl(TcString), InputSystem.Refrigerant.Split(CChar("-")).GetValue(1).ToString, CDbl(InputSystem.ReturnGasTemp),
                                                    PerformanceData.GlobalPerfConditions.SubcoolingTemp, tem1, IsR407C, InputSystem.MidDew, voltCode, CInt(InputSystem.Frequency), CDbl(InputSystem.SC_File), CDbl(InputSystem.RG_File), CDbl(InputSystem.SH_File), InputSystem.ConstSuperHeat, InputSystem.CapacityCoeff, InputSystem.PowerCoeff, _
                                                    InputSystem.CurrentCoeff, InputSystem.MFCoeff, InputSystem.TestedVolts, InputSystem.Phase, InputSystem.ProdType, InputSystem.CFH, InputSystem.EnvString, InputSystem.RestrictEnvString, InputSystem.EnvRestrictNotes,
                                                    clsCommonUtility.UseMetric, CDbl(InputSystem.EvapSuperHeat), clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputSystem.RoundingMethod, "")
            Dim resValues As String() = temp2.Split("|")

            ' One element per pipe-separated field. Callers pick values by position.
            Return resValues

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Loads the first NonValrerixRating row for the model into InputSystem, resolves the report
    ''' template and envelope through objPerfDll and GetEnvData, and builds the padded voltage code.
    ''' Errors are logged and rethrown, so callers must handle a missing model.
    ''' </summary>
    Public Sub FillResultBoxData(ByVal strModel As String)
        Try
            Dim dt As New DataTable
            Dim CoeffName As String
            Dim tagName As String
            Dim sqlQuery As String
            ' If the model is missing, Rows(0) throws. The error is logged and passed on to the
            ' caller.
            dt = GetDatatable(clsCommonUtility.ConnectionStringReports, CommandType.Text, "Select * from NonValrerixRating where RT_Model='" & Replace(strModel, "'", "''") & "'")
            InputSystem.Model = dt.Rows(0)("rt_Model")
            ' Each coefficient list starts as "|" and every value is appended with a trailing "|",
            ' so two capacity values give "|1.2|3.4|". The order follows the table's column order.
            InputSystem.CapacityCoeff = "|"
            InputSystem.PowerCoeff = "|"
            InputSystem.CurrentCoeff = "|"
            InputSystem.MFCoeff = "|"

            ' Takes the application type from the first AnnualOperatingCost entry, so that
            ' collection must hold at least one entry.
            InputSystem.Application = mdlCommon.AnnualOperatingCost(0).ApplicationType

            For Each column As DataColumn In dt.Columns
                CoeffName = column.ColumnName
                ' Only five-character column names containing "RT_" count. The character after the
                ' underscore picks the list, so "RT_C3" goes to CapacityCoeff. IndexOf is
                ' case-sensitive, so lower-case "rt_" columns are skipped.
                If CoeffName.Length = 5 And CoeffName.IndexOf("RT_") >= 0 Then
                    tagName = CoeffName.Substring(CoeffName.IndexOf("_") + 1, 1)
                    Select Case tagName
                        Case "C"
                            InputSystem.CapacityCoeff &= dt.Rows(0)(CoeffName).ToString & "|"
                        Case "W"
                            InputSystem.PowerCoeff &= dt.Rows(0)(CoeffName).ToString & "|"
                        Case "A"
                            InputSystem.CurrentCoeff &= dt.Rows(0)(CoeffName).ToString & "|"
                        Case "M"
                            InputSystem.MFCoeff &= dt.Rows(0)(CoeffName).ToString & "|"
                    End Select
                End If
            Next
            InputSystem.RatingRefNo = dt.Rows(0)("rt_RatingRefNo")
            InputSystem.Accuracy = "5"
            InputSystem.ConstSuperHeat = dt.Rows(0)("rt_ConstSuperHeat")
            InputSystem.ConstRG = dt.Rows(0)("rt_ConstRG")
            InputSystem.SC_File = dt.Rows(0)("rt_Subcool")
            InputSystem.SH_File = dt.Rows(0)("rt_SuperHeat")
            ' Return gas defaults to 65 when the column is DBNull or empty. IIf evaluates both
            ' branches, but DBNull.ToString gives an empty string, so the inner test does not
            ' throw.
            InputSystem.RG_File = IIf(IsDBNull(dt.Rows(0)("RT_ReturnGasTemp")), 65, IIf(dt.Rows(0)("RT_ReturnGasTemp").ToString = "", 65, dt.Rows(0)("RT_ReturnGasTemp").ToString))
            InputSystem.ApprVoltageCodes = dt.Rows(0)("rt_ApprVoltageCodes")
            InputSystem.RoundingMethod = dt.Rows(0)("RT_RoundingMethod")
            InputSystem.EVIFlag = False
            InputSystem.Refrigerant = dt.Rows(0)("rt_Refrigerant")
            InputSystem.Frequency = dt.Rows(0)("rt_Frequency")
            InputSystem.PubCodeFile = dt.Rows(0)("rt_PubCode")
            InputSystem.PubCode = dt.Rows(0)("rt_PubCode")
            InputSystem.Booster = dt.Rows(0)("rt_Booster")
            InputSystem.DemCool = dt.Rows(0)("rt_DemCool")
            InputSystem.TwoStg = dt.Rows(0)("rt_TwoStg")
            InputSystem.TwoStgwSC = dt.Rows(0)("rt_TwoStgwSC")
            ' Ambient falls back to 95 in the same way, and TestedVolts below falls back to 460
            ' when it is DBNull.
            InputSystem.Ambient = IIf(IsDBNull(dt.Rows(0)("rt_Ambient")), 95, IIf(dt.Rows(0)("rt_Ambient").ToString = "", 95, dt.Rows(0)("rt_Ambient").ToString))
            ' "Three" gives 3, "Single" gives 1, and any other text also gives 3.
            If dt.Rows(0)("rt_Phase") = "Three" Then
                InputSystem.Phase = 3
            ElseIf dt.Rows(0)("rt_Phase") = "Single" Then
                InputSystem.Phase = 1
            Else
                InputSystem.Phase = 3
            End If
            InputSystem.MidDew = "M"
            InputSystem.PubPerfNo = dt.Rows(0)("rt_PubPerfNo")
            InputSystem.TestedVolts = IIf(IsDBNull(dt.Rows(0)("rt_TestedVolts")), 460, dt.Rows(0)("rt_TestedVolts"))
            InputSystem.ProdType = dt.Rows(0)("rt_ProdType")

            ' SelectTemplate returns a pipe-delimited string. Field 1 is the template, field 2 the
            ' refrigerant attribute and field 3 the scroll attribute, so at least four fields are
            ' required. They are copied to both InputSystem and the shared
            ' PerformanceData.InputData.
            Dim TemplateStr As String = clsCommonUtility.objPerfDll.SelectTemplate(InputSystem.Application, InputSystem.ProdType, InputSystem.Refrigerant.Split(CChar("-")).GetValue(1).ToString, InputSystem.Model, InputSystem.Booster, InputSystem.DemCool, InputSystem.TwoStgwSC, InputSystem.TwoStg, InputSystem.ApprVoltageCodes, InputSystem.Phase, CDbl(InputSystem.TestedVolts), InputSystem.Frequency, InputSystem.ApprVoltageCodes, "")
            Dim templateSplitValues As String() = TemplateStr.Split("|")
            UseTemplate = templateSplitValues(1)
            InputSystem.Template = UseTemplate
            PerformanceData.InputData.Template = InputSystem.Template
            PerformanceData.InputData.ReportAtrributeScroll = templateSplitValues(3)
            PerformanceData.InputData.Model = InputSystem.Model
            PerformanceData.InputData.ReportAttributeRefirgerant = templateSplitValues(2)
            InputSystem.ReportAtrributeScroll = templateSplitValues(3)


            InputSystem.ReportAttributeRefirgerant = templateSplitValues(2)

            Dim array As String() = templateSplitValues
            ' The suffix is the text after the model's last "-", or the whole model if it has no
            ' hyphen. Each template field containing that suffix and a hyphen sets the attribute
            ' to the suffix, three spaces and the field's text up to its first space. The last
            ' match wins.
            For Each value As String In array
                If value.Contains(InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1)) And value.Contains("-") Then
                    InputSystem.ReportAttributeVoltCode = InputSystem.Model.Substring(InputSystem.Model.LastIndexOf("-") + 1) & "   " & value.Split(CChar(" ")).GetValue(0).ToString
                End If
            Next

            ' Each GetEnvData call reruns all three envelope queries and keeps one key of the
            ' result.
            InputSystem.EnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("EnvData")
            InputSystem.RestrictEnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("RestrictEnvData")
            InputSystem.EnvRestrictNotes = GetEnvData(UseTemplate, clsCommonUtility.UseMetric)("EnvRestrictNotes")

            ' "|" is what GetEnvData returns when no restriction rows match, so only that exact
            ' value clears the flag.
            If InputSystem.RestrictEnvString = "|" Then
                InputSystem.EnvRestrictFlag = False
            Else
                InputSystem.EnvRestrictFlag = True
            End If
            ' LV with product type B skips only the CFH lookup and keeps any earlier CFH, as the
            ' other rating classes do.
            If Not (InputSystem.Application = "LV" And InputSystem.ProdType = "B") Then InputSystem.CFH = GetCFH(InputSystem.RatingRefNo)
            ' For a model ending "TFD" this is "TFD    460-3-60     ", four spaces before the voltage
            ' and five after.
            Dim voltCode As String = InputSystem.TestedVolts.ToString & "-" & InputSystem.Phase.ToString & "-" & InputSystem.Frequency.ToString
            InputSystem.UseVoltCode = Right(InputSystem.Model, 3) & "    " & voltCode & "     "

            dt.Dispose()
        Catch ex As Exception
            ' Logs the error, then rethrows it with the original stack.
            ErrorManager.clsErrorHandler.LogError(ex)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Reads the vapor-injection row for a rating reference. Each column's text after its first
    ''' underscore decides where the value goes: names starting with "C" fill CC in order, and names
    ''' starting with "I" fill CI, with DBNull becoming "-1". More than 11 of a kind throws
    ''' IndexOutOfRange, which is swallowed and leaves the slots filled so far. With no row, nothing
    ''' changes.
    ''' </summary>
    Private Sub GetVaporInjectionCoefficients(ByVal RatingRefNo As String)
        Try
            Dim tag As String
            Dim tagText As String
            Dim j As Integer = 0
            Dim k As Integer = 0
            Dim dt As New DataTable
            dt = GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_RatingVapor where RV_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            If dt.Rows.Count > 0 Then
                For Each col As DataColumn In dt.Columns
                    tagText = col.ColumnName
                    tag = tagText.Substring(tagText.IndexOf("_") + 1)
                    If tag.StartsWith("C") Then
                        Me.CC(j) = dt.Rows(0)(tagText).ToString
                        j += 1
                    ElseIf tag.StartsWith("I") Then
                        Me.CI(k) = IIf(IsDBNull(dt.Rows(0)(tagText)), "-1", dt.Rows(0)(tagText).ToString)
                        k += 1
                    End If
                Next
                ' EconBaseRRNo becomes "NA" when the column is DBNull.
                Me.InputSystem.EconBaseRRNo = IIf(IsDBNull(dt.Rows(0)("RV_EconBaseRRNo")), "NA", dt.Rows(0)("RV_EconBaseRRNo"))
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns a dictionary with keys EnvData, RestrictEnvData and EnvRestrictNotes. Each envelope
    ''' row becomes "n;Te;Tc;EnvType|" after a leading "|", numbered from 1, so rows (-10,40,A) and
    ''' (0,50,A) give "|1;-10;40;A|2;0;50;A|". No rows gives "|". Metric maps to 1 or 0.
    ''' </summary>
    Private Function GetEnvData(ByVal Template As String, Metric As Boolean, Optional _dtEnvelope As DataTable = Nothing, Optional _dtEnvelopeRestriction As DataTable = Nothing, Optional _dtEnvelopeRestrictionNotes As DataTable = Nothing) As Dictionary(Of String, String)
        Dim dStr As New Dictionary(Of String, String)
        Dim dt As New DataTable
        Dim str As String = "|"
        Dim i As Integer = 1
        ' Without _dtEnvelope, the three tables are queried from the database. Otherwise the
        ' supplied tables are filtered in memory. In that mode both restriction tables must also
        ' be supplied, because a Nothing table throws and is not caught here.
        If IsNothing(_dtEnvelope) Then

            dt = GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelopes" & " Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString & " order by DataOrder")
            If dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    str = str & i.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                    i += 1
                Next
            End If
            dStr.Add("EnvData", str)

            Dim dt1 As New DataTable
            str = "|"
            i = 1
            dt1 = GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictions" & " Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString & "  order by DataOrder")
            If dt1.Rows.Count > 0 Then
                For Each dr As DataRow In dt1.Rows
                    str = str & i.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                    i += 1
                Next
            End If
            dStr.Add("RestrictEnvData", str)

            Dim dt2 As New DataTable
            str = ""
            i = 1
            dt2 = GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            If dt2.Rows.Count > 0 Then
                ' The database branch keeps only the first notes row.
                str = dt2.Rows(0)("Notes").ToString
            End If
            dStr.Add("EnvRestrictNotes", str)

        ElseIf Not _dtEnvelope Is Nothing Then
            Dim rows As DataRow() = _dtEnvelope.Select("Template LIKE '" & Template & "' AND Metric = " & IIf(Metric.ToString = "True", 1, 0).ToString, "DataOrder")
            For Each dr As DataRow In rows
                str = str & i.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                i += 1
            Next
            dStr.Add("EnvData", str)

            Dim dt1 As New DataTable
            str = "|"
            i = 1
            Dim rows1 As DataRow() = _dtEnvelopeRestriction.Select("Template LIKE '" & Template & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            For Each dr As DataRow In rows1
                str = str & i.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                i += 1
            Next
            dStr.Add("RestrictEnvData", str)

            Dim dt2 As New DataTable
            str = ""
            i = 1
            ' The in-memory branch sets no sort for restrictions or notes, and for notes the last
            ' matching row wins.
            Dim row2 As DataRow() = _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & Template & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            For Each dr As DataRow In row2
                str = dr("Notes").ToString
            Next
            dStr.Add("EnvRestrictNotes", str)

        End If

        Return dStr
    End Function
    ''' <summary>
    ''' Returns Object: the fc_CFH value, or "0" when it is DBNull or empty, and Nothing on any
    ''' exception.
    ''' </summary>
    Private Function GetCFH(ByVal RatingrefnoTemp As String)
        Try
            Dim CFH As Object
            Dim sqlQuery As String = "Select fc_CFH From Compressorlist Where fc_Ratingrefno='" & Replace(RatingrefnoTemp, "'", "''") & "'"
            CFH = ExecuteScalar(clsCommonUtility.ConnectionStringRatings, CommandType.Text, sqlQuery)
            If IsDBNull(CFH) Then
                CFH = "0"
            ElseIf CFH.ToString = "" Then
                CFH = "0"
            End If
            Return CFH
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Stores the first matching Notes value using the global UseMetric. No row leaves the previous
    ''' value, and errors are swallowed.
    ''' </summary>
    Private Sub GetEnvRestrictionNotes(ByVal Template As String)
        Try
            Dim dt As New DataTable
            dt = GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(clsCommonUtility.UseMetric = True, 1, 0).ToString & "")
            If dt.Rows.Count > 0 Then
                InputSystem.EnvRestrictNotes = dt.Rows(0)("Notes")
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the voltage code from the model's last three characters, four spaces and a voltage
    ''' chosen by the final character and frequency. K or N gives 460-3-60 at 60 Hz, else 400-3-50,
    ''' so "AB-TFK" at 60 Hz gives "TFK    460-3-60". Any exception returns Nothing.
    ''' </summary>
    Private Function GetUseVoltCode()
        Try
            Dim voltCode As String = ""
            If Right(Right(InputSystem.Model, 3), 1) = "K" Or Right(Right(InputSystem.Model, 3), 1) = "N" Then
                If InputSystem.Frequency = 60 Then

                    voltCode = Right(InputSystem.Model, 3) + "    460-3-60"
                Else
                    voltCode = Right(InputSystem.Model, 3) + "    400-3-50"
                End If
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "8" Then
                If InputSystem.Frequency = 60 Then
                    voltCode = Right(InputSystem.Model, 3) + "    380-3-60"
                Else
                    voltCode = Right(InputSystem.Model, 3) + "    200-3-50"
                End If
            Else
                If Right(Right(InputSystem.Model, 3), 1) = "L" Then
                    voltCode = Right(InputSystem.Model, 3) + "    380/420-3-50"
                ElseIf Right(Right(InputSystem.Model, 3), 1) = "X" Then
                    If InputSystem.Frequency = 60 Then
                        voltCode = Right(InputSystem.ApprVoltageCodes, 3) + "    380-3-60"
                    Else
                        voltCode = Right(InputSystem.ApprVoltageCodes, 3) + "    200-3-50"
                    End If
                Else
                    ' + binds tighter than &, so the suffix and spaces are joined first, then the
                    ' DetermineVoltageValue text. Left then cuts the whole code to 20 characters.
                    voltCode = Left(Right(InputSystem.Model, 3) + "    " & clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(InputSystem.Model, 3), InputSystem.Frequency, InputSystem.Phase, InputSystem.ProdType), 20)
                End If
            End If
            Return voltCode
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


End Class
