' Builds one compressor rating-table report from CPID or rate input and stores it in the reports
' database. The method first calls Performance_FromCPIDRate. It then works out the return-gas or
' superheat value, the subcooling value and the mode string, and passes them with the class's
' TeString, TcString and CC coefficient members to the shared performance DLL. RatingTable returns
' the table data, and TableHeaders returns pipe-delimited header and footer text. Labels come from
' the RatingTableHeader row for the template and from unit and refrigerant checks. The SampleRate1
' tables are then emptied, one notes row is inserted, and InitData and TransferDataToAccess pass
' on the table data.
Imports System.Data.OleDb
Imports CommonUtility

Partial Public Class PerformanceData
    'Holds the data returned from the Performance DLL when a table is requested.
    '----------------------------------------------------------------------------
    'Populate the data in the reporting table ready for display depending upon the cpid or rate value.  
    '----------------------------------------------------------------------------
    Public Sub CreateTables_FromCPIDRate(ByVal strcommand As String)
        ' Stays False unless EVIFlag is set, and subValue_F and subValue_C stay 0 in that case
        ' too; all three go to RatingTable unchanged.
        Dim blnEvi As Boolean
        Dim subValue_F, subValue_C As Double
        ' Mode string for RatingTable and TableHeaders: "RG", "SH" or "Y". The HG check further
        ' down can still overwrite it.
        Dim MidDew As String = ""
        Dim somValue As Double
        Dim RG_SHOrSC As String
        Dim RG_SH As Double
        Dim EVI_Percent_Range As String
        Dim FreqStr As String = ""
        Dim XDataArray As String
        'Set default states
        RG_SH = 0
        ' These stay empty unless the EVI branch sets "Auto" or a flag branch sets RG_SH, so
        ' RatingTable always receives a defined value.
        RG_SHOrSC = ""
        EVI_Percent_Range = ""

        Dim OleDbCmd As OleDbCommand
        Dim OleDbConnection1 As OleDbConnection
        Dim dt As DataTable
        Dim e1HeadLeft, e3Head As String
        ' The Catch at the end passes every exception on to the caller. The report
        ' tables are only cleared further down, so a failure before that point leaves the previous
        ' report rows in place.
        Try
            'Call the DLL to generate the performance table
            Performance_FromCPIDRate(strcommand)


            'currently super heat = no RH then, for dlls use 
            'new condition apllied for G123 model 
            If CommonUtility.clsCommonUtility.SeldalixParent = CommonUtility.EnumSeldalixParent.G123 Then
                ' Uses Contains, unlike the StartsWith tests below, so a "y" anywhere in ConstRG,
                ' in any case, selects RG.
                If InputData.ConstRG.ToLower.Contains("y") Then MidDew = "RG" Else MidDew = "SH"
            Else
                If InputData.EVIFlag = True Then
                    If InputData.ConstRG.ToLower.Contains("y") Then MidDew = "RG" Else MidDew = "SH"
                Else
                    ' Outside the G123 parent, a non-EVI model gets "Y" whatever the RG flag says.
                    MidDew = "Y"
                End If
            End If
            ' changes made in G123 series code on 17/07/2023 and pasted here
            'changes regarding EVI and Swepg123 parent for RG
            If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then  'The RG_SH value is supplied as Superheat
                ' Superheat takes precedence over the RG flag. In IP units the file values are
                ' used as they are; otherwise they are converted from SI to IP, so RG_SH and
                ' Subcool always end up in IP units.
                RG_SH = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, InputData.SH_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SH_File), UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
                InputData.Subcool = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
            ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then  'The RG_SH is usually supplied as RG.  Most common
                ' Return gas is converted as Temperature, while superheat and subcooling use
                ' TempDiff. An absolute reading shifts by the scale offset, but a difference only
                ' scales.
                RG_SH = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.Temperature, UnitConversion.EnumUnitConversion.SI_To_IP))
                InputData.Subcool = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
            Else
                'To accommodate 42Q data sent in 2010, we assume RG_SH if not flagged as RG or SH.
                RG_SH = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.Temperature, UnitConversion.EnumUnitConversion.SI_To_IP))
                ' Same conversion as the RG branch, so RG_File is read whenever the superheat flag
                ' is not set.
                InputData.Subcool = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
            End If
            ' FreqStr keeps the code exactly as returned and is what RatingTable, TableHeaders and
            ' the footer read. Only the stored UseVoltCode is normalised for TA5.
            FreqStr = GetUseVoltCode("")
            InputData.UseVoltCode = FreqStr
            ' Any code containing "TA5" is replaced whole by the fixed text, not merely padded.
            If InputData.UseVoltCode.Contains("TA5") Then InputData.UseVoltCode = "TA5    230-3-60"

            Dim CCString As String
            XDataArray = "" 'Data to send to report

            'Create the PreDefined Coeffs list...
            CCString = "|"
            ' Ten CC entries between pipes give eleven pipes. If every entry is empty, the string
            ' is exactly "|||||||||||", which the EVI check below detects.
            For i As Integer = 0 To 9
                CCString = CCString + CC(i) + "|"
            Next

            'Assign the temp coeffiecients to the array in order...
            Dim TeStrList As String() = TeString.Split(New Char() {"|"c})
            Dim TeStrList_1 As New ArrayList
            ' Empty pieces from leading, trailing or doubled pipes are skipped. CDbl throws on
            ' non-numeric text, and that exception goes up to the caller.
            For jj As Integer = 0 To TeStrList.Length - 1
                If TeStrList(jj) <> "" Then TeStrList_1.Add(CDbl(TeStrList(jj)))
            Next
            ' Numeric sort, so "|20|-10|0|" becomes "|-10|0|20|". Only InitData gets this sorted
            ' list; RatingTable still receives the raw TeString.
            TeStrList_1.Sort()
            Dim TeStrList_2 As String = "|"
            For jj As Integer = 0 To TeStrList_1.Count - 1
                TeStrList_2 = TeStrList_2 & TeStrList_1.Item(jj) & "|"
            Next

            'Testing for EVI
            If InputData.EVIFlag Then
                ' The real subcooling is kept in somValue, while InputData.Subcool and both sub
                ' values are set to a fixed 10 (converted when not in IP units). RatingTable
                ' therefore receives the actual and the fixed subcooling as separate arguments.
                blnEvi = True
                somValue = InputData.Subcool
                InputData.Subcool = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
                subValue_F = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
                subValue_C = IIf(CommonUtility.clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, UnitConversion.EnumUnitConversion.SI_To_IP))
                EVI_Percent_Range = "Auto"
            Else
                ' Without EVI, somValue and InputData.Subcool hold the same converted subcooling.
                somValue = InputData.Subcool
            End If

            ' HG applications with any refrigerant other than 410A get zero subcooling, even after
            ' the EVI assignments. The mode is chosen from the superheat flag, which overrides the
            ' G123 and "Y" choices above.
            If InputData.Application = "HG" And InputData.Refrigerant <> "410A" Then
                somValue = 0
                InputData.Subcool = 0
                If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    MidDew = "SH"
                Else : MidDew = "RG"
                End If
            End If

            ' Written back to InputData so code reading it after this call sees the values
            ' actually used for the table.
            InputData.RG_SH = RG_SH
            ' SC gets somValue, so under EVI it holds the actual subcooling rather than the fixed
            ' 10.
            InputData.SC = somValue
            ' True when the refrigerant name contains "407C" anywhere, for example "R407C".
            Dim blnRef7 As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
            If InputData.EVIFlag Then
                ' Only for EVI models whose ten CC entries were all empty: a fixed set of ten
                ' coefficients is substituted.
                If CCString = "|||||||||||" Then   'striping ERO only channel for updation and updated the string accoriding to excel INI file
                    CCString = "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"
                End If
            End If

            ' The application code is set on the shared DLL object ahead of the RatingTable call.
            ' RatingTable returns XDataArray, the table data later given to InitData and
            ' TransferDataToAccess.
            CommonUtility.clsCommonUtility.objPerfDll.AppCode = InputData.Application

            'C_42 series changes regarding case E(l)-2 ( Need to pass the Template value inside the rating table function as reference in case E (l) - 2)
            XDataArray = clsCommonUtility.objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant, RG_SH, somValue, MidDew, blnRef7, InputData.MidDew, FreqStr, InputData.Frequency, InputData.SC_File, InputData.RG_File, InputData.SH_File, InputData.ConstSuperHeat, InputData.CapacityCoeff, InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH, InputData.EnvString, InputData.RestrictEnvString, InputData.EnvRestrictNotes, "A", CommonUtility.clsCommonUtility.UseMetric, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, CCString, InputData.EconBaseRRNo, InputData.Subcool, subValue_F, subValue_C, EVI_Percent_Range, blnEvi, InputData.Template, InputData.RoundingMethod, InputData.Model, False, 1305)
            ' TableHeaders returns one pipe-delimited string whose fields are picked by position
            ' below.
            Dim strZ1178 As String = String.Empty
            'C_50 series changes regarding case E (l)-2 (Need to pass the Template value inside the function as reference in case E (l) - 2)
            strZ1178 = clsCommonUtility.objPerfDll.TableHeaders(InputData.Model, InputData.Refrigerant, MidDew, InputData.Application, InputData.MidDew, InputData.ConstSuperHeat, FreqStr, InputData.TestedVolts, InputData.PubPerfNo, InputData.Subcool, InputData.SC_File, RG_SH, InputData.RG_File, InputData.SH_File, False, InputData.Ambient, CommonUtility.clsCommonUtility.UseMetric, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputData.EnvRestrictNotes, InputData.TwoStgwSC, 1.0, InputData.Booster, "", "", InputData.Accuracy, InputData.Frequency, InputData.Phase, InputData.ProdType, InputData.TestedVolts)

            ' Fields 2 to 6 and field 14 are used, so fewer than fifteen fields throws an index
            ' error, which goes to the caller. The other fields are ignored.
            Dim strZ11781() As String = strZ1178.Split(New Char() {"|"c})
            InputData.ReportHeaderReturnGas = strZ11781(2)
            InputData.ReportHeaderSubcooling = strZ11781(3)
            InputData.ReportHeaderAmbient = strZ11781(4)
            InputData.ReportFooterCode = strZ11781(5)
            InputData.ReportFooterNoteLine2 = strZ11781(6)
            InputData.ReportFooterNoteLine1 = strZ11781(14)

            Dim strBreaks1 As String()
            e1HeadLeft = ""
            e3Head = ""
            Dim HeaderText As String = String.Empty
            Dim e5Misc As String = String.Empty
            Dim e10Misc As String = String.Empty
            ' Quotes in the template name are doubled before it is placed in the SQL text. Only
            ' the first matching row is read.
            dt = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from RatingTableHeader where Template='" + Replace(InputData.Template.Trim, "'", "''") + "'")
            If dt.Rows.Count > 0 Then
                HeaderText = dt.Rows(0).Item("HeaderLabel1").ToString & " " & dt.Rows(0).Item("HeaderLabel2").ToString
                e5Misc = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabelBox")), "NULL", dt.Rows(0).Item("MiscHeaderLabelBox").ToString)
                e10Misc = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabel2")), "NULL", dt.Rows(0).Item("MiscHeaderLabel2").ToString)
                strBreaks1 = HeaderText.Split(New Char() {" "c})
            End If

            Dim strBreaksLeft, strBreaksRight, strMisc, strMisc_ As String
            strBreaksLeft = ""
            strBreaksRight = ""
            strMisc = ""
            strMisc_ = ""
            If dt.Rows.Count > 0 Then
                ' A DBNull column becomes the literal text "NULL". With no matching row, all four
                ' labels stay as empty strings.
                strBreaksLeft = IIf(IsDBNull(dt.Rows(0).Item("HeaderLabel1")), "NULL", dt.Rows(0).Item("HeaderLabel1").ToString)
                strBreaksRight = IIf(IsDBNull(dt.Rows(0).Item("HeaderLabel2")), "NULL", dt.Rows(0).Item("HeaderLabel2").ToString)
                strMisc = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabelBox")), "NULL", dt.Rows(0).Item("MiscHeaderLabelBox").ToString)
                strMisc_ = IIf(IsDBNull(dt.Rows(0).Item("MiscHeaderLabel2")), "NULL", dt.Rows(0).Item("MiscHeaderLabel2").ToString)
            End If
            ' Shortens unit words and adds spacing. For example, "Mass Flow (lbs/hr)" becomes
            ' "Mass Flow  (lb/hr)", because "lbs" becomes "lb" and then "(" becomes " (".
            InputData.ReportFooterNoteLine2 = InputData.ReportFooterNoteLine2.Replace("Btu/Watt-hr", "Btu/Wh").Replace("Watts", "W").Replace("lbs", "lb").Replace(":", ": ").Replace("(", " (").Replace(": Isen", ":  Isen").Replace("g/s", "gm/s").Replace("Current (", "Current  (").Replace("Liquid Temp", "Liquid Temp.")

            Dim FooterCodeStr As String = ""
            Dim FooterNoteLine1 As String = "NON-STANDARD CONDITIONS: Nominal Performance Values (±10%) based on 72 hours run-in.  Subject to change without notice."
            Dim FooterNoteLine1_v1 As String = "Nominal Performance Values (±5%) based on 72 hours run-in.  Subject to change without notice."

            ' The base text contains a single "5", in "±5%", so replacing it gives "±10%". Any
            ' accuracy other than 10 keeps ±5%.
            If InputData.Accuracy = 10 Then
                FooterCodeStr = FooterNoteLine1_v1.Replace("5", "10")
            Else
                FooterCodeStr = FooterNoteLine1_v1
            End If

            ' Codes starting with "42C" get no current note. Others get "  Current @ N V", where N
            ' is TestedVolts divided by DetermineAmpFactor and rounded to a whole number; for
            ' example, 460 with a factor of 2 gives "Current @ 230 V".
            If Left(FreqStr, 3) = "42C" Then
                'Changes on 04/02/2016 for C-42 series
            Else
                Dim strTestedVolts As String = ""

                strTestedVolts = Math.Round(InputData.TestedVolts / clsCommonUtility.objPerfDll.DetermineAmpFactor(InputData.TestedVolts, InputData.Frequency, FreqStr, InputData.Phase, InputData.ProdType), 0)
                FooterCodeStr = FooterCodeStr + "  Current @ " + strTestedVolts + " V"
            End If
            ' Unit 1 gives °F labels, with psig only for the exact text "Gage Pressure (psig)" and
            ' psia for any other IP choice. Other units give °C and bar. For 407C, the labels are
            ' set only when MidDew is "M" or "D", and any other value leaves them empty.
            If clsCommonUtility.Unit = 1 Then
                If clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
                    If InputData.Refrigerant.Contains("407C") Then
                        If InputData.MidDew = "M" Then
                            e1HeadLeft = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                            e3Head = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)" 'condensing-Discharge Temperature"
                        ElseIf InputData.MidDew = "D" Then
                            e1HeadLeft = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                            e3Head = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)" 'condensing-Discharge Temperature"
                        End If
                    Else
                        e1HeadLeft = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                        e3Head = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)" 'condensing-Discharge Temperature"
                    End If
                    ' Checked after the temperature labels, so 704A always ends up with
                    ' pressure-only axis labels.
                    If InputData.Refrigerant.Contains("704A") Then
                        e1HeadLeft = "                            Suction Pressure, psig"
                        e3Head = " Discharge Pressure, psig"
                    End If
                Else
                    If InputData.Refrigerant.Contains("407C") Then
                        If InputData.MidDew = "M" Then
                            e1HeadLeft = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                            e3Head = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)" 'condensing-Discharge Temperature"
                        ElseIf InputData.MidDew = "D" Then
                            e1HeadLeft = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                            e3Head = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)" 'condensing-Discharge Temperature"
                        End If
                    Else
                        e1HeadLeft = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                        e3Head = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)" 'condensing-Discharge Temperature"
                    End If
                    If InputData.Refrigerant.Contains("704A") Then
                        e1HeadLeft = "                            Suction Pressure, psia"
                        e3Head = " Discharge Pressure, psia"
                    End If
                End If
            Else
                If InputData.Refrigerant.Contains("407C") Then
                    If InputData.MidDew = "M" Then
                        e1HeadLeft = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                        e3Head = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)" 'condensing-Discharge Temperature"
                    ElseIf InputData.MidDew = "D" Then
                        e1HeadLeft = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                        e3Head = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)" 'condensing-Discharge Temperature"
                    End If
                Else
                    e1HeadLeft = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)" 'Evaporating Temperature/Saturated-Suction Temperature)"
                    e3Head = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)" 'condensing-Discharge Temperature"
                End If
                If InputData.Refrigerant.Contains("704A") Then
                    e1HeadLeft = "                            Suction Pressure, bar"
                    e3Head = " Discharge Pressure, bar"
                End If

            End If


            SetFooterUnitsNote(InputData.Refrigerant, InputData.ReportFooterNoteLine2)

            ' The header values have already been copied into strings, so the table is no longer
            ' needed.
            dt.Dispose()

            'Delete the record in the database
            OleDbConnection1 = New OleDbConnection(clsCommonUtility.ConnectionStringReports)
            ' A failed delete stops the method before the insert, so old rows are not mixed with
            ' new ones.
            Try
                ' Notes rows are deleted before the data rows, using the same command object on
                ' one connection.
                If OleDbConnection1.State = ConnectionState.Closed Then OleDbConnection1.Open()
                OleDbCmd = OleDbConnection1.CreateCommand
                OleDbCmd.CommandText = " Delete from SampleRate1_Notes "
                OleDbCmd.ExecuteNonQuery()
                OleDbCmd.CommandText = " Delete from SampleRate1 "
                OleDbCmd.ExecuteNonQuery()
                OleDbConnection1.Close()
            Catch
                Throw
            Finally
                OleDbConnection1.Dispose()
            End Try


            Dim execode As Integer
            Dim strQ As String
            Try


                Dim Subcooling As String
                Dim blueStr As String = ""
                Dim ReturnGasOrSuperHeat As String
                Dim AmbientText As String

                ' Uses the same precedence as the RG_SH choice above: superheat flag first, then
                ' the RG flag, and otherwise return gas. Unit 1 selects °F.
                If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    If CommonUtility.clsCommonUtility.Unit = 1 Then
                        ReturnGasOrSuperHeat = RG_SH.ToString & " °F Superheat"
                    Else
                        ReturnGasOrSuperHeat = RG_SH.ToString & " K Superheat"
                    End If
                ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
                    If CommonUtility.clsCommonUtility.Unit = 1 Then
                        ReturnGasOrSuperHeat = RG_SH.ToString & " °F Return Gas"
                    Else
                        ReturnGasOrSuperHeat = RG_SH.ToString & " °C Return Gas"
                    End If
                Else
                    If CommonUtility.clsCommonUtility.Unit = 1 Then
                        ReturnGasOrSuperHeat = RG_SH.ToString & " °F Return Gas"
                    Else
                        ReturnGasOrSuperHeat = RG_SH.ToString & " °C Return Gas"
                    End If
                End If
                If CommonUtility.clsCommonUtility.Unit = 1 Then
                    AmbientText = InputData.Ambient.ToString & " °F Ambient Air Over"
                Else
                    AmbientText = InputData.Ambient.ToString & " °C Ambient Air Over"
                End If
                ' Non-EVI models show the number held in InputData.Subcool, which the HG rule may
                ' have set to 0, for example "0 F Subcooling". EVI models show "Actual Subcooling"
                ' in both unit systems.
                If Not InputData.EVIFlag Then
                    If CommonUtility.clsCommonUtility.Unit = 1 Then
                        Subcooling = InputData.Subcool.ToString & " F Subcooling"
                    Else
                        Subcooling = InputData.Subcool.ToString & " K Subcooling"
                    End If
                Else
                    If CommonUtility.clsCommonUtility.Unit = 1 Then
                        Subcooling = "Actual Subcooling"
                    Else
                        Subcooling = "Actual Subcooling"
                    End If
                End If
                ' Only the first word found, in the order Border, Boxed, Bold, is replaced, at
                ' every occurrence. For example, "Bold values" becomes "Blue values". With the
                ' flag off, the column gets "NULL".
                If InputData.EnvRestrictFlag Then
                    ' Both the test and the Replace ignore case.
                    If InputData.EnvRestrictNotes.ToLower.Contains("border") Then
                        blueStr = Replace(InputData.EnvRestrictNotes, "Border", "Blue", 1, -1, CompareMethod.Text)
                    ElseIf InputData.EnvRestrictNotes.ToLower.Contains("boxed") Then
                        blueStr = Replace(InputData.EnvRestrictNotes, "Boxed", "Blue", 1, -1, CompareMethod.Text)
                    ElseIf InputData.EnvRestrictNotes.ToLower.Contains("bold") Then
                        blueStr = Replace(InputData.EnvRestrictNotes, "Bold", "Blue", 1, -1, CompareMethod.Text)
                    Else
                        blueStr = InputData.EnvRestrictNotes
                    End If
                Else
                    blueStr = "NULL"
                End If
                ' Filled only while empty, so once set it keeps its value on later calls instead
                ' of taking the new footer note.
                If DefaultUnitsTextVal = "" Then DefaultUnitsTextVal = InputData.ReportFooterNoteLine2.ToString

                'changes on 23/03/2015 for boosterg series case letter change from (m) to (p)for preislery applciation code.
                Dim pubCode As String = ""
                ' Only "PRE" and "Pre" map to "P"; other casings pass through unchanged. The value
                ' goes into the Status column.
                If InputData.PubCode = "PRE" Or InputData.PubCode = "Pre" Then
                    pubCode = "P"
                Else : pubCode = InputData.PubCode
                End If
                'D123 new changes for using ISU and ISD
                If InputData.Refrigerant.Contains("407C") Then
                    ' The suffix is appended to the stored InputData attribute itself, and only
                    ' for 407C with MidDew "M" or "D".
                    If InputData.MidDew = "M" Then
                        InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant + " - Dew Pt."
                    ElseIf InputData.MidDew = "D" Then
                        InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant + " - Dew Pt."
                    End If
                End If
                ' Any casing of "null" is stored as "NULL", matching the placeholders used above.
                If LoadedText.ToLower = "null" Then
                    LoadedText = "NULL"
                End If

                ' Writes a single notes row. XaxisNote and YaxisNote take the axis labels, Line1
                ' and Line2 the refrigerant and scroll attributes, and NomPerfText the footer.
                ' Every text value has its single quotes doubled, and Frequency is inserted
                ' through ToString.
                strQ = "INSERT INTO SampleRate1_Notes(ModelNo,SuperHeatOrRG,Subcooling,AmbTemp,Freq,RRNo,PubPerfNo,DefaultUnitsText,EnvRestNotesText,RatingTableHeaderText1,RatingTableHeaderText2," & _
                "MiscHeaderLabelBox,MiscHeaderLabel2,XaxisNote,YaxisNote,Line1,Line2,LoadedText,VoltageText,NomPerfText,Status) VALUES('" & Replace(InputData.Model, "'", "''") & "','" & Replace(ReturnGasOrSuperHeat, "'", "''") & "','" & Replace(Subcooling, "'", "''") & "','" & _
                Replace(AmbientText, "'", "''") & "','" & InputData.Frequency.ToString & "','" & Replace(InputData.RatingRefNo.ToString, "'", "''") & "','" & Replace(InputData.PubPerfNo.ToString, "'", "''") & "','" & Replace(DefaultUnitsTextVal, "'", "''") & "','" & Replace(blueStr, "'", "''") & "','" & _
                Replace(strBreaksLeft, "'", "''") & "','" & Replace(strBreaksRight, "'", "''") & "','" & Replace(strMisc, "'", "''") & "','" & Replace(strMisc_, "'", "''") & "','" & Replace(e1HeadLeft, "'", "''") & "','" & Replace(e3Head, "'", "''") & "','" & _
                Replace(InputData.ReportAttributeRefirgerant, "'", "''") & "','" & Replace(InputData.ReportAtrributeScroll.Trim, "'", "''") & "','" & Replace(LoadedText, "'", "''") & "','" & Replace(InputData.ReportAttributeVoltCode, "'", "''") & "','" & _
                Replace(FooterCodeStr, "'", "''") & "','" & Replace(pubCode, "'", "''") & "')"
                execode = DataAccessLayer.clsDataAccessLayer.ExecuteNonQuery(clsCommonUtility.ConnectionStringReports, CommandType.Text, strQ)
            Catch exp As Exception

                Throw exp
            End Try


            ' Runs only after the delete and the notes insert have both succeeded. InitData gets
            ' the condensing string, the sorted evaporating list and the DLL table data, and
            ' TransferDataToAccess then passes the same data on with the model number.
            InitData(TcString, TeStrList_2, XDataArray)
            TransferDataToAccess(XDataArray, InputData.Model, "")
        Catch exp As Exception
            Throw
        End Try
    End Sub

End Class
