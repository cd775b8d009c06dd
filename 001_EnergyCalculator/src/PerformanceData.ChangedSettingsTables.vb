' Builds a rating table and its report notes for a set of changed performance conditions. The one
' method first settles the suction mode, volt code, economizer inputs and the evaporating and
' condensing temperature strings, writing them to InputData and the class-level TeString and
' TcString. It then asks objPerfDll for the coefficient table and a pipe-separated header string,
' and reads template labels from the envelopes database. Next it clears the two SampleRate1 report
' tables and inserts one notes row. Only after that do InitData and TransferDataToAccess receive
' the coefficient string and temperature lists.
Imports System.Data.OleDb
Imports EnergyCalculator.CommonUtility
Imports ErrorManager.clsErrorManager
Imports PerfdllNet
Imports EnergyCalculator.UIHelper
Imports DataAccessLayer
Imports EnergyCalculator.ProjectInfo

Partial Public Class PerformanceData


#Region "Fields"

#End Region

#Region "Properites"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Creates the tables with rating ref no for changed settings.
    ''' </summary>
    ''' <param name="ChangedPerfConditions">The changed perf conditions.</param>
    ''' <param name="intEvapStep">The int evap step.</param>
    ''' <param name="intCondStep">The int cond step.</param>
    ''' <param name="strTempTeString">The string temp te string.</param>
    ''' <param name="strTempTcString">The string temp tc string.</param>
    ''' <param name="IsEvapcondStepsCommitted">if set to <c>true</c> [is evapcond steps committed].</param>
    Public Sub CreateTablesWithRatingRefNoForChangedSettings(ByVal ChangedPerfConditions As PerformanceData.ChangedPerformanceConditions, Optional ByVal intEvapStep As Integer = 0, Optional ByVal intCondStep As Integer = 0, Optional ByVal strTempTeString As String = "", Optional ByVal strTempTcString As String = "", Optional ByVal IsEvapcondStepsCommitted As Boolean = False)
        ' Any exception raised below, including the one rethrown after the notes insert, is passed
        ' on to the caller, and a failed step leaves whatever was already written or cleared in
        ' place.
        Try
            ' Passed to RatingTable. It is True on every EVI path and False otherwise.
            Dim varZero As Boolean = False
            ' Suction code passed to RatingTable and TableHeaders. Constant return gas gives "RG"
            ' and constant superheat gives "SH". Any other condition gives "RG" or "SH" from the
            ' template default when EVIFlag is set, and "Y" when it is not.
            Dim SH_RG As String = ""

            Dim VoltCode As String = ""

            Dim ReturnGasTemp As Double
            Dim SubcoolingTemp As Double

            ' Runs before any InputData field is read or written in this method.
            GetRatingsForChangedSettings(ChangedPerfConditions)
            'Bug # 4807
            If ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                SH_RG = "RG"
                ReturnGasTemp = ChangedPerfConditions.ReturnGasTemp
                InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
            ElseIf ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantSuperHeat Then
                SH_RG = "SH"
                ReturnGasTemp = ChangedPerfConditions.ReturnGasTemp
                InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
            Else
                If InputData.EVIFlag = True Then
                    'Checking return gas template
                    If CommonUtility.clsCommonUtility.DefaultParameterValue.ToLower.Contains("rg") Then
                        SH_RG = "RG"
                    Else
                        SH_RG = "SH"
                    End If
                Else
                    SH_RG = "Y"
                End If
                ReturnGasTemp = ChangedPerfConditions.ReturnGasTemp
                InputData.Subcool = ChangedPerfConditions.SubcoolingTemp

            End If

            ' The local VoltCode keeps the value returned here, and it is this value that
            ' RatingTable, TableHeaders and the amperage note use.
            VoltCode = GetUseVoltCode("")
            InputData.UseVoltCode = VoltCode

            ' Any code containing "TA5" is replaced on InputData by this fixed text. The local
            ' VoltCode is left unchanged.
            If InputData.UseVoltCode.Contains("TA5") Then

                InputData.UseVoltCode = "TA5    230-3-60"

            End If

            ' Leaves silently with no table and no report rows. InputData.Subcool and UseVoltCode
            ' have already been changed by this point.
            If UseTemplate Is Nothing Then Exit Sub
            GetEnvTableData(UseTemplate, CommonUtility.clsCommonUtility.UseMetric)

            Dim CoeffString As String = ""
            ' Builds "|c0|c1|...|c9|" from the first ten CC entries, so CC must hold at least ten.
            ' When all ten are empty the result is eleven bare pipes, which the EVI block below
            ' checks for.
            Dim varCoefficient As String = "|"
            Dim n As Integer = 0
            For n = 0 To 9
                varCoefficient = varCoefficient & PerformanceData.CC(n) & "|"
            Next
            ' True unless the unit preference contains "english", in any case. For example,
            ' "English" gives False and "Metric (SI)" gives True.
            Dim Bln_UnitsVI As Boolean = CBool(IIf(CommonUtility.clsPreferencesManager.GetPreferences().Unit.ToLower.Contains("english"), False, True))
            If InputData.EVIFlag Then
                If CommonUtility.clsCommonUtility.IsEconomized = True Then
                    ' Economizer superheat and TD come from EconConditions. If the superheat is 0,
                    ' both are reset to 10, or to the converted equivalent in metric, and the
                    ' stored TD is discarded.
                    InputData.EconomizerSuperheat = PerformanceData.EconConditions.EconSuperheat
                    InputData.EconomizerTD = PerformanceData.EconConditions.EconDeltaT

                    If InputData.EconomizerSuperheat = 0 Then
                        ' IIf evaluates both arguments, so UnitConvert runs even when the unit is
                        ' English. Only its result is ignored.
                        InputData.EconomizerSuperheat = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.delT, 1))
                        InputData.EconomizerTD = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.delT, 1))
                    End If

                    ' EconSettings "0" gives Auto with subcooling 0. "1" gives Const SC with the
                    ' changed subcooling. Any other value gives Const Liq, where subcooling
                    ' becomes Tc minus the changed subcooling; for example, Tc 100 and subcooling
                    ' 15 give 85.
                    If PerformanceData.EconConditions.EconSettings = "0" Then
                        InputData.EconomizerSettings = "Auto"
                        SubcoolingTemp = 0
                    ElseIf PerformanceData.EconConditions.EconSettings = "1" Then
                        InputData.EconomizerSettings = "Const SC"
                        ' Reads the class-level PerformanceData.ChangedPerfConditions, not the
                        ' parameter of the same name. The two differ whenever the caller passes
                        ' another object.
                        SubcoolingTemp = PerformanceData.ChangedPerfConditions.SubcoolingTemp
                    Else
                        InputData.EconomizerSettings = "Const Liq"
                        SubcoolingTemp = GlobalPerfConditions.Tc - PerformanceData.ChangedPerfConditions.SubcoolingTemp
                    End If


                    InputData.Subcool = CommonUtility.clsCommonUtility.SetCondSubool

                    varZero = True
                Else

                    ' The EVI path without an economizer always uses the default superheat and TD,
                    ' with Auto settings. Note that the last UnitConvert argument is 0 here, where
                    ' the economized branch above passes 1.
                    InputData.EconomizerSuperheat = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.delT, 0))
                    InputData.EconomizerTD = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.delT, 0))
                    InputData.EconomizerSettings = "Auto"
                    InputData.Subcool = CommonUtility.clsCommonUtility.SetCondSubool
                    SubcoolingTemp = ChangedPerfConditions.SubcoolingTemp

                    varZero = True
                End If

            Else
                ' For a non-EVI unit only the economizer superheat is defaulted. EconomizerTD and
                ' EconomizerSettings keep whatever InputData already held.
                varZero = False
                InputData.EconomizerSuperheat = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English, 10, CommonUtility.UnitConversion.UnitConvert(10, CommonUtility.UConversion.delT, 0))
                SubcoolingTemp = ChangedPerfConditions.SubcoolingTemp
            End If
            ' Picks the temperature strings. With the defaults (0, 0), or whenever either step is
            ' 0 or less (except the pair 5 and 10), the current TeString and TcString are kept.
            ' The pair 5 and 10, or any two positive steps, takes the strings passed in. For
            ' example, steps 5 and 0 keep the current strings, while steps 3 and 4 take the new
            ' ones.
            If CInt(intEvapStep) <> 5 Or CInt(intCondStep) <> 10 Then
                If CInt(intEvapStep) > 0 And CInt(intCondStep) > 0 Then
                    PerformanceData.TcString = strTempTcString
                    PerformanceData.TeString = strTempTeString
                Else
                    PerformanceData.TcString = PerformanceData.TcString
                    PerformanceData.TeString = PerformanceData.TeString
                End If

            Else
                PerformanceData.TcString = strTempTcString
                PerformanceData.TeString = strTempTeString
            End If

            Dim ALIST() As String
            ' Parses the evaporating list, skipping empty entries, and sorts it numerically. For
            ' example, "|20|-10|0|" becomes "|-10|0|20|". A non-numeric entry makes CDbl throw.
            ' Only InitData receives the sorted TstR; RatingTable gets TeString as it stands.
            ALIST = PerformanceData.TeString.Split("|")
            Dim temp As New ArrayList
            For I As Integer = 0 To ALIST.Length - 1
                If ALIST(I) <> "" Then
                    temp.Add(CDbl(ALIST(I)))
                End If
            Next
            temp.Sort()
            Dim TstR As String = "|"
            For I As Integer = 0 To temp.Count - 1
                TstR = TstR & temp(I) & "|"

            Next

            ' The flag passed to RatingTable depends only on whether the refrigerant text contains
            ' "407C".
            Dim IsR22 As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
            If InputData.EVIFlag Then
                ' The commas on both sides make this a whole-entry match. Rating ref no 12 is
                ' found in "12,34," but not in "112," and not as a final "12" with no comma after
                ' it.
                If Not ("," & CommonUtility.clsCommonUtility.NewSITRatingRefNumbers).Contains("," & InputData.RatingRefNo & ",") Then
                    CommonUtility.clsCommonUtility.objPerfDll.UseNewSITEquation = False
                Else
                    CommonUtility.clsCommonUtility.objPerfDll.UseNewSITEquation = True
                End If

                ' When all ten coefficients are empty on an EVI unit, this fixed set of ten values
                ' is used instead.
                If varCoefficient = "|||||||||||" Then varCoefficient = "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"
            End If

            CommonUtility.clsCommonUtility.objPerfDll.AppCode = InputData.Application
            ' Refrigerant must contain a hyphen: "R-407C" yields "407C", while text without one
            ' throws an index error. The returned CoeffString is kept for InitData and
            ' TransferDataToAccess at the end of the method.
            CoeffString = CommonUtility.clsCommonUtility.objPerfDll.RatingTable(PerformanceData.TeString, PerformanceData.TcString, InputData.Refrigerant.Split("-").GetValue(1).ToString, ReturnGasTemp,
                                              SubcoolingTemp, SH_RG, IsR22, InputData.MidDew, VoltCode, InputData.Frequency, InputData.SC_File, InputData.RG_File, InputData.SH_File, InputData.ConstSuperHeat,
                                              InputData.CapacityCoeff, InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, InputData.TestedVolts, InputData.Phase, InputData.ProdType, CStr(InputData.CFH), InputData.EnvString, InputData.RestrictEnvString, InputData.EnvRestrictNotes, "A", Bln_UnitsVI, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, varCoefficient, InputData.EconBaseRRNo, InputData.Subcool, InputData.EconomizerTD, InputData.EconomizerSuperheat, InputData.EconomizerSettings, varZero, UseTemplate, InputData.RoundingMethod, InputData.Model, False, 1305)

            'Bugid 8303
            Dim sHeaderString As String = String.Empty
            ' The returned header string is split on "|" below.
            sHeaderString = CommonUtility.clsCommonUtility.objPerfDll.TableHeaders(InputData.Model, InputData.Refrigerant.Split("-").GetValue(1).ToString, SH_RG, InputData.Application, InputData.MidDew, InputData.ConstSuperHeat, VoltCode, InputData.TestedVolts, InputData.PubPerfNo, InputData.Subcool, InputData.SC_File, ReturnGasTemp, InputData.RG_File, InputData.SH_File, False, InputData.Ambient, Bln_UnitsVI, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputData.EnvRestrictNotes, InputData.TwoStgwSC, 0, InputData.Booster, "", "", InputData.Accuracy, InputData.Frequency, InputData.Phase, InputData.ProdType, InputData.TestedVolts)


            Dim Headers() As String
            ' Fields 2 to 6 and field 14 are read by position, so the header string needs at least
            ' fifteen pipe-separated fields or an index error is thrown.
            Headers = sHeaderString.Split("|")

            InputData.ReportHeaderReturnGas = Headers(2)
            InputData.ReportHeaderSubcooling = Headers(3)
            InputData.ReportHeaderAmbient = Headers(4)
            InputData.ReportFooterCode = Headers(5)
            InputData.ReportFooterNoteLine2 = Headers(6)

            InputData.ReportFooterNoteLine1 = Headers(14)


            Dim strUnitsConditions As String = ""
            Dim header1 As String = ""

            Dim ReportHeadersText As String = String.Empty
            Dim MiscHeaderLabelBox As String = String.Empty
            Dim MiscHeaderLabel2 As String = String.Empty

            Dim dt As DataTable
            ' Quotes in the template name are doubled for the SQL literal. UseTemplate is known to
            ' be non-null because of the exit above.
            dt = clsDataAccessLayer.GetDatatable(CommonUtility.clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from RatingTableHeader where Template='" & UseTemplate.Trim.Replace("'", "''") & "'")

            If dt.Rows.Count > 0 Then

                ReportHeadersText = dt.Rows(0).Item("HeaderLabel1").ToString() & " " & dt.Rows(0).Item("HeaderLabel2").ToString()
                MiscHeaderLabel2 = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabelBox")), "NULL", dt.Rows(0).Item("MiscHeaderLabelBox").ToString())
                MiscHeaderLabelBox = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabel2")), "NULL", dt.Rows(0).Item("MiscHeaderLabel2").ToString())
                Dim sReportHeaders() As String = ReportHeadersText.Split(" ")

            End If

            Dim reteTableHeaderLabel1_Temp As String = ""
            Dim reteTableHeaderLabel2_Temp As String = ""
            Dim MiscHeaderLabelBox_Temp As String = ""
            Dim MiscHeaderLabel2_Temp As String = ""


            ' Only the first matching row is used. A database null becomes the text "NULL". When
            ' no row matches, the four labels stay empty strings.
            If dt.Rows.Count > 0 Then
                reteTableHeaderLabel1_Temp = IIf(IsDBNull(dt.Rows(0).Item("HeaderLabel1")), "NULL", dt.Rows(0).Item("HeaderLabel1").ToString())
                reteTableHeaderLabel2_Temp = IIf(IsDBNull(dt.Rows(0).Item("HeaderLabel2")), "NULL", dt.Rows(0).Item("HeaderLabel2").ToString())

                MiscHeaderLabelBox_Temp = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabelBox")), "NULL", dt.Rows(0).Item("MiscHeaderLabelBox").ToString())
                MiscHeaderLabel2_Temp = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabel2")), "NULL", dt.Rows(0).Item("MiscHeaderLabel2").ToString())

            End If


            ' The order of these replacements matters. "Power:Isen" first becomes "Power: Isen"
            ' and then "Power:  Isen", while "Power: Isen" becomes "Power:  Isen" directly, so
            ' both end with two spaces. Likewise "Current(A)" becomes "Current (A)" and then
            ' "Current  (A)".
            InputData.ReportFooterNoteLine2 = InputData.ReportFooterNoteLine2.Replace("Btu/Watt-hr", "Btu/Wh").Replace("Watts", "W").Replace("lbs", "lb").Replace(":", ": ").Replace("(", " (").Replace(": Isen", ":  Isen")
            InputData.ReportFooterNoteLine2 = InputData.ReportFooterNoteLine2.Replace("g/s", "gm/s").Replace("Current (", "Current  (").Replace("Liquid Temp", "Liquid Temp.")


            Dim NominalPerf As String = ""
            Dim NominalPerfNote1 As String = "NON-STANDARD CONDITIONS: Nominal Performance Values (±10%) based on 72 hours run-in.  Subject to change without notice."
            Dim NominalPerfNote As String = "Nominal Performance Values (±5%) based on 72 hours run-in.  Subject to change without notice."
            ' Bug fix 2215
            ' usually this note should be at least ---- nominal performance values (+/- 10% for non standard conditions)
            If InputData.Accuracy = 10 Then
                ' The note contains only one "5", so an accuracy of 10 turns "(±5%)" into
                ' "(±10%)". Any other accuracy keeps the ±5% text.
                NominalPerf = NominalPerfNote.Replace("5", "10")
            Else
                NominalPerf = NominalPerfNote
            End If

            ' Volt codes beginning with "42C" get no current suffix. Otherwise TestedVolts is
            ' divided by DetermineAmpFactor and rounded to a whole number; for example, 230 with a
            ' factor of 1 appends "  Current @ 230 V".
            If Left(VoltCode, 3) = "42C" Then
            Else
                Dim AmperageString1 As String = ""

                AmperageString1 = CStr(System.Math.Round((InputData.TestedVolts / CommonUtility.clsCommonUtility.objPerfDll.DetermineAmpFactor(PerformanceData.InputData.TestedVolts, PerformanceData.InputData.Frequency, VoltCode, InputData.Phase, InputData.ProdType)), 0))
                NominalPerf = NominalPerf & "  Current @ " & AmperageString1 & " V"
            End If


            ' These texts become the X and Y axis notes of the notes row. English units choose
            ' psig or psia from the pressure preference, and any other unit gives °C and bar.
            If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                If CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then

                    ' For 407C, the axis texts are set only when MidDew is "M" or "D". Any other
                    ' MidDew leaves both texts empty.
                    If InputData.Refrigerant.Contains("407C") Then
                        If InputData.MidDew = "M" Then
                            strUnitsConditions = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
                            header1 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
                        ElseIf InputData.MidDew = "D" Then
                            strUnitsConditions = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
                            header1 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
                        End If

                    Else
                        strUnitsConditions = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
                        header1 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
                    End If

                    ' A refrigerant containing "704A" replaces the temperature texts with plain
                    ' pressure labels, whatever was set just above.
                    If InputData.Refrigerant.Contains("704A") Then
                        strUnitsConditions = "                            Suction Pressure, psig"
                        header1 = " Discharge Pressure, psig"
                    End If

                Else

                    If InputData.Refrigerant.Contains("407C") Then
                        If InputData.MidDew = "M" Then
                            strUnitsConditions = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
                            header1 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
                        ElseIf InputData.MidDew = "D" Then
                            strUnitsConditions = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
                            header1 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
                        End If

                    Else
                        strUnitsConditions = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
                        header1 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
                    End If

                    If InputData.Refrigerant.Contains("704A") Then
                        strUnitsConditions = "                            Suction Pressure, psia"
                        header1 = " Discharge Pressure, psia"
                    End If

                End If
            Else

                If InputData.Refrigerant.Contains("407C") Then
                    If InputData.MidDew = "M" Then
                        strUnitsConditions = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
                        header1 = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
                    ElseIf InputData.MidDew = "D" Then
                        strUnitsConditions = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
                        header1 = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
                    End If

                Else
                    strUnitsConditions = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
                    header1 = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
                End If

                If InputData.Refrigerant.Contains("704A") Then
                    strUnitsConditions = "                            Suction Pressure, bar"
                    header1 = " Discharge Pressure, bar"
                End If
            End If

            'Set the secondline and the units conditions first 
            'which is required by the print and export module.
            SetFooterUnitsNote(InputData.Refrigerant, InputData.ReportFooterNoteLine2)

            'Bugid 8375
            Dim con As OleDbConnection = New OleDbConnection(CommonUtility.clsCommonUtility.ConnectionStringReports)

            ' Both report tables are cleared so the report holds only this table. Errors are
            ' passed on, and the insert below does not run.
            Try
                If con.State = ConnectionState.Closed Then
                    con.Open()
                End If

                Dim objComand As OleDbCommand = con.CreateCommand()

                ' The notes table is cleared before the main rating table. Both deletes share one
                ' command object.
                objComand.CommandText = " Delete from SampleRate1_Notes "
                objComand.ExecuteNonQuery()

                objComand.CommandText = " Delete from SampleRate1 "
                objComand.ExecuteNonQuery()
                con.Close()
            Catch
                Throw
            Finally
                con.Close()
            End Try

            Try
                Dim strERN As String = ""
                Dim strSht As String = ""
                ' The first matching rule wins. The changed suction condition is checked first,
                ' then a ConstSuperHeat or ConstRG value starting with "y" (trimmed, any case),
                ' and return gas is the fallback. For example, 20 with constant superheat in
                ' metric gives "20 K Superheat".
                If PerformanceData.ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                    If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                        strSht = ReturnGasTemp.ToString & " °F Return Gas"
                    Else
                        strSht = ReturnGasTemp.ToString & " °C Return Gas"
                    End If
                ElseIf PerformanceData.ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantSuperHeat Then
                    If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                        strSht = ReturnGasTemp.ToString & " °F Superheat"
                    Else
                        strSht = ReturnGasTemp.ToString & " K Superheat"
                    End If
                ElseIf InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") = True Then
                    If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                        strSht = ReturnGasTemp.ToString & " °F Superheat"
                    Else
                        strSht = ReturnGasTemp.ToString & " K Superheat"
                    End If
                ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") = True Then
                    If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                        strSht = ReturnGasTemp.ToString & " °F Return Gas"
                    Else
                        strSht = ReturnGasTemp.ToString & " °C Return Gas"
                    End If
                Else
                    If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                        strSht = ReturnGasTemp.ToString & " °F Return Gas"
                    Else
                        strSht = ReturnGasTemp.ToString & " °C Return Gas"
                    End If
                End If
                Dim strAmb As String = ""
                If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                    strAmb = InputData.Ambient.ToString & " °F Ambient Air Over"
                Else
                    strAmb = InputData.Ambient.ToString & " °C Ambient Air Over"
                End If
                'BugId 9441 Here we are checking the VI or nonVI units 
                Dim strSubC As String = ""
                ' VI units print the numeric subcooling in F or K. Non-VI units print the fixed
                ' text "Actual Subcooling".
                If CommonUtility.clsCommonUtility.VI_NONVI = CommonUtility.EnumVI_NONVI.VI Then
                    If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.English Then
                        strSubC = InputData.Subcool.ToString & " F Subcooling"
                    Else
                        strSubC = InputData.Subcool.ToString & " K Subcooling"
                    End If

                Else
                    strSubC = "Actual Subcooling"
                End If

                ' Only the first word found, checked in the order border, boxed, bold, is
                ' replaced. Every occurrence of that word is replaced, ignoring case; for example,
                ' "Boxed values are limited" becomes "Blue values are limited". With no
                ' restriction flag the text is "NULL".
                If InputData.EnvRestrictFlag Then
                    If InputData.EnvRestrictNotes.ToLower.Contains("border") Then
                        strERN = Replace(InputData.EnvRestrictNotes, "Border", "Blue", 1, -1, CompareMethod.Text)
                    ElseIf InputData.EnvRestrictNotes.ToLower.Contains("boxed") Then
                        strERN = Replace(InputData.EnvRestrictNotes, "Boxed", "Blue", 1, -1, CompareMethod.Text)
                    ElseIf InputData.EnvRestrictNotes.ToLower.Contains("bold") Then
                        strERN = Replace(InputData.EnvRestrictNotes, "Bold", "Blue", 1, -1, CompareMethod.Text)
                    Else
                        strERN = InputData.EnvRestrictNotes
                    End If
                Else
                    strERN = "NULL"
                End If
                ' Filled only while empty. Because DefaultUnitsTextVal is not a local variable,
                ' the first footer text seen persists beyond this call.
                If DefaultUnitsTextVal = "" Then
                    DefaultUnitsTextVal = InputData.ReportFooterNoteLine2.ToString
                End If

                ' 'Bug#9826 Performance Data Grid->Sonic->Cut and Paste uses P as the PubCode
                Dim strPubCode As String = ""
                ' Only the exact spellings "PRE" and "Pre" map to "P". Other casings such as "pre"
                ' pass through unchanged.
                If InputData.PubCode = "PRE" Or InputData.PubCode = "Pre" Then
                    strPubCode = "P"
                Else
                    strPubCode = InputData.PubCode
                End If
                ' This appends to InputData itself, so the suffix is added again on every call
                ' that reaches this point.
                If InputData.Refrigerant.Contains("407C") Then
                    If InputData.MidDew = "M" Then
                        InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant & " - Dew Pt."
                    ElseIf InputData.MidDew = "D" Then
                        InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant & " - Dew Pt."
                    End If
                End If

                If LoadedText.ToLower() = "null" Then
                    LoadedText = "NULL"
                End If

                ' Doubles single quotes and maps Nothing to an empty string, so each value can sit
                ' inside a quoted SQL literal.
                Dim EscapeSql As Func(Of String, String) = Function(value) If(value, "").Replace("'", "''")

                ' The 21 columns and 21 values are matched by position, so any column added or
                ' moved must change both lists together. Every value, including each "NULL", is
                ' written as quoted text, not as a database null. The pub code goes to Status, the
                ' evaporating text to XaxisNote and the condensing text to YaxisNote.
                Dim strmsg As String = "INSERT INTO SampleRate1_Notes(ModelNo,SuperHeatOrRG,Subcooling,AmbTemp,Freq,RRNo,PubPerfNo,DefaultUnitsText,EnvRestNotesText,RatingTableHeaderText1,RatingTableHeaderText2,MiscHeaderLabelBox,MiscHeaderLabel2,XaxisNote,YaxisNote,Line1,Line2,LoadedText,VoltageText,NomPerfText,Status) " & "VALUES('" & EscapeSql(InputData.Model) & "','" & EscapeSql(strSht) & "','" & EscapeSql(strSubC) & "','" & EscapeSql(strAmb) & "','" & InputData.Frequency.ToString & "','" & EscapeSql(InputData.RatingRefNo.ToString) & "','" & EscapeSql(InputData.PubPerfNo.ToString) & "','" & EscapeSql(DefaultUnitsTextVal) & "','" & EscapeSql(strERN) & "','" & EscapeSql(reteTableHeaderLabel1_Temp) & "','" & EscapeSql(reteTableHeaderLabel2_Temp) & "','" & EscapeSql(MiscHeaderLabelBox_Temp) & "','" & EscapeSql(MiscHeaderLabel2_Temp) & "','" & EscapeSql(strUnitsConditions) & "','" & EscapeSql(header1) & "','" & EscapeSql(InputData.ReportAttributeRefirgerant) & "','" & EscapeSql(InputData.ReportAtrributeScroll.Trim) & "','" & EscapeSql(LoadedText) & "','" & EscapeSql(InputData.ReportAttributeVoltCode) & "','" & EscapeSql(NominalPerf) & "','" & EscapeSql(strPubCode) & "')"
                Dim intResult As Integer
                intResult = clsDataAccessLayer.ExecuteNonQuery(CommonUtility.clsCommonUtility.ConnectionStringReports, System.Data.CommandType.Text, strmsg)
            Catch ex As Exception
                ' Throw ex restarts the exception's stack trace at this line, unlike the bare
                ' Throw used in the other handlers.
                Throw ex
            End Try

            'Store the rating table data so that it helps to avoid redundant calculations during print report
            Call InitData(PerformanceData.TcString, TstR, CoeffString)


            ' Model and ModelType come from the parameter here, not from the class-level
            ' ChangedPerfConditions.
            TransferDataToAccess(CoeffString, ChangedPerfConditions.Model, ChangedPerfConditions.ModelType)

        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region


End Class
