' Builds the rating-table report for one compressor model, reading its catalogue and rating row
' and filling InputData. It settles the return-gas or superheat mode, the subcooling and the
' evaporating and condensing lists, then asks the shared objPerfDll for the rating table and its
' header text. It builds captions and footer text, replaces the contents of the SampleRate1 report
' tables with one fresh notes row, and hands the table string to InitData and
' TransferDataToAccess. Instance state (InputData, TeString, TcString, UseTemplate,
' DefaultUnitsTextVal, LoadedText) and clsCommonUtility globals carry values between these steps,
' so the order of the steps matters.
Imports CommonUtility
Imports System.Data.OleDb

Partial Public Class PerformanceData
#Region " Table Creation "
    ''' <summary>
    ''' Loads the model by RatingRefNo and Model, fills InputData, produces the rating-table string
    ''' and the notes row, and passes them on. When both step counts are above zero, strTempTeString
    ''' and strTempTcString replace the instance lists. With the default zeros, the current TeString
    ''' and TcString are used and published to the clsCommonUtility list fields.
    ''' </summary>
    Public Sub CreateTables_NonValrerix(ByVal PerfConditions As PerformanceData.PerformanceConditions, _
                                      Optional ByVal intEvapStep As Integer = 0, _
                                      Optional ByVal intCondStep As Integer = 0, _
                                      Optional ByVal strTempTeString As String = "", _
                                      Optional ByVal strTempTcString As String = "", _
                                      Optional ByVal IsEvapcondStepsCommitted As Boolean = False, Optional ByVal NewModel As Boolean = False)

        'Performance Conditions Sets - Sat.Temps. - Suction,Liquid(discharge),RetGas,SubCool, Superheat, ...
        '                           - Ambient Temp,Tested Voltage - Utilization Voltage, Frequency, Ref, End Of The List 

        Dim localSubcool As Double
        ' These three keep their zero or False defaults unless the model has EVIFlag set, and they
        ' reach RatingTable as they are.
        Dim envDefaultLiqTemp As Double
        Dim envDefaultAmbTemp As Double
        Dim localSuperHeat As Double = 0
        Dim localTwoStg As Boolean

        ' Mode code passed to RatingTable and TableHeaders: "RG", "SH" or "Y", as chosen by the
        ' branches below and the HG override.
        Dim strRG As String = ""
        Dim strOwner As String = ""
        Dim strTmp As String = ""
        ' Stays empty except for EVI models, where it becomes "Auto".
        Dim strRestrictNote As String = ""

        Dim dtEnvelopeRatingTableHeader As DataTable
        Dim strHeaderLabel1 As String
        Dim strMiscHd1 As String
        Dim strMiscHd2 As String

        Dim rowsAffected As Integer
        Dim strVariables As String
        Dim arrHeader() As String
        Dim arrTeString() As String
        Dim objTeCol As ArrayList
        Dim StrHTeString As String
        Dim i As Integer
        Dim nheaderLabel1, nheaderLabel2, nmischeaderLabel1, nmischeaderLabel2 As String
        Dim strAccy As String
        Dim strSQL As String
        ' Any exception anywhere in this method is passed on to the caller by the Catch at the
        ' bottom, and InitData and TransferDataToAccess are skipped.
        Try
            ' The compressor's catalogue row joined with its rating fills InputData and UseTemplate.
            Dim daRating As New OleDbDataAdapter(New OleDbCommand("SELECT * FROM CompressorList INNER JOIN dbo_Rating ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo WHERE FC_RatingRefNo = ? AND FC_Model = ?", New OleDbConnection(clsCommonUtility.ConnectionStringRatings)))
            ' OleDb binds parameters by position, not by name, so these two must stay in the order
            ' of the ? marks: ref number first, then model.
            daRating.SelectCommand.Parameters.AddWithValue("@RatingRefNo", PerfConditions.RatingRefNo)
            daRating.SelectCommand.Parameters.AddWithValue("@Model", PerfConditions.Model)
            Dim dtRating As New DataTable
            ' Fill opens and closes the connection itself. With no match the table is empty,
            ' Rows(0) on the next line throws, and the outer Catch passes that on.
            daRating.Fill(dtRating)
            InputData.NominalVoltage = dtRating.Rows(0)("NominalVoltage").ToString
            ' Must run before anything below reads InputData, including the flags used just after
            ' it.
            FillInputData_NonValrerix(dtRating)
            strRG = SetDefaultParameterValue(InputData.ConstRG, InputData.EVIFlag)
            ' A Seldalix parent picks RG when ConstRG contains a "y" anywhere, ignoring case.
            ' Other parents do so only for EVI models, and non-EVI models get "Y".
            If clsCommonUtility.SeldalixParent = EnumSeldalixParent.Seldalix Then
                If InputData.ConstRG.ToLower.Contains("y") Then
                    strRG = "RG"
                Else
                    strRG = "SH"
                End If
            Else
                If InputData.EVIFlag Then
                    If InputData.ConstRG.ToLower.Contains("y") Then
                        strRG = "RG"
                    Else
                        strRG = "SH"
                    End If
                Else
                    strRG = "Y"
                End If
            End If

            If PerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                ' IIf evaluates both of its branches, so UnitConvert runs even in English mode;
                ' only the selected result is used.
                localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
            Else
                localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SH_File, UnitConversion.UnitConvert(InputData.SH_File, UConversion.TempDiff, EnumUnit.English)))
                InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
            End If

            ' This block sets localSuperHeat and Subcool on every path. ConstSuperHeat starting
            ' with "y" (trimmed, any case) takes SH_File; otherwise RG_File is used. RG_File is
            ' converted as a Temperature, so the offset applies. SH_File and SC_File are converted
            ' as TempDiff, so only the scale applies.
            If clsCommonUtility.SeldalixParent = EnumSeldalixParent.Valrerix Then
                If PerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.DefaultSettings Then
                    If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                        localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SH_File, UnitConversion.UnitConvert(InputData.SH_File, UConversion.TempDiff, EnumUnit.English)))
                        InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
                    ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
                        localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                        InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
                    Else
                        localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                        InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))

                    End If
                Else
                    If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                        localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SH_File, UnitConversion.UnitConvert(InputData.SH_File, UConversion.TempDiff, EnumUnit.English)))
                        InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
                    ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
                        localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                        InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
                    Else
                        localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                        InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))

                    End If
                End If


            Else
                If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SH_File, UnitConversion.UnitConvert(InputData.SH_File, UConversion.TempDiff, EnumUnit.English)))
                    InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
                ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
                    localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                    InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))
                Else
                    localSuperHeat = CDbl(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.RG_File, UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, EnumUnit.English)))
                    InputData.Subcool = CDec(IIf(clsCommonUtility.Unit = EnumUnit.English, InputData.SC_File, UnitConversion.UnitConvert(InputData.SC_File, UConversion.TempDiff, EnumUnit.English)))

                End If
            End If

            ' strTmp keeps the code as returned. It is this value, not InputData.UseVoltCode, that
            ' goes to RatingTable, TableHeaders, DetermineAmpFactor and the "42C" check further
            ' down.
            strTmp = GetUseVoltCode("")

            InputData.UseVoltCode = strTmp
            'if flanking the converted TA5
            If InputData.UseVoltCode.Contains("TA5") Then
                ' Any code containing TA5 is replaced by this fixed text in InputData only; strTmp
                ' is left unchanged.
                InputData.UseVoltCode = "TA5    230-3-60"
            End If

            ' Leaving here raises no error, and the report tables are not touched because the
            ' deletes come later. Whatever rows an earlier run wrote stay in place.
            If Me.UseTemplate Is Nothing Then
                Exit Sub
            End If


            GetEnvTableData(Me.UseTemplate, clsCommonUtility.UseMetric)

            strVariables = ""

            ' Pipe-wrapped list of the first ten CC entries; for entries a through j it gives
            ' "|a|b|c|d|e|f|g|h|i|j|". CC needs at least ten elements.
            Dim StrCC As String
            StrCC = "|"
            For i = 0 To 9
                StrCC = StrCC & CC(i) & "|"
            Next
            ' An empty list splits to a single blank entry, so StrHTeString ends up as just "|".
            arrTeString = If(intEvapStep > 0 And intCondStep > 0, strTempTeString, TeString).Split("|")
            objTeCol = New ArrayList
            For i = 0 To arrTeString.Length - 1
                If arrTeString(i) <> "" Then
                    objTeCol.Add(CDbl(arrTeString(i)))
                End If
            Next
            objTeCol.Sort()
            StrHTeString = "|"
            ' This is built from the Te list that the step override below passes to RatingTable:
            ' strTempTeString when both steps are positive, else TeString. Numbers are parsed,
            ' blanks skipped and sorted as Doubles, so "|20||-10|0|" gives "|-10|0|20|". A
            ' non-numeric entry makes CDbl throw.
            For i = 0 To (objTeCol.Count - 1)
                StrHTeString = StrHTeString & objTeCol(i) & "|"
            Next

            ' EVI models run two-stage. localSubcool saves the subcool before InputData.Subcool is
            ' overwritten with SetCondSubool. Only a Valrerix parent that is not ByModel takes
            ' PerfConditions.SubcoolingTemp instead. For example, a file subcool of 15 and a
            ' SetCondSubool of 5 send 15 as the subcool argument of RatingTable, while 5 goes to
            ' its later CDbl(InputData.Subcool) argument, to TableHeaders and to the subcooling
            ' note text.
            If InputData.EVIFlag Then 'IC Model Updates 2022
                If clsCommonUtility.SeldalixParent = EnumSeldalixParent.Valrerix Then
                    If CommonUtility.clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.ByModel Then


                        localTwoStg = True
                        localSubcool = CDbl(InputData.Subcool)
                        InputData.Subcool = CDec(CommonUtility.clsCommonUtility.SetCondSubool)
                        ' The default of 10 is a temperature difference, so it is converted as
                        ' TempDiff when the unit is not English.
                        envDefaultLiqTemp = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, EnumUnit.English))
                        envDefaultAmbTemp = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, EnumUnit.English))
                        strRestrictNote = "Auto"
                    Else
                        localTwoStg = True
                        localSubcool = PerfConditions.SubcoolingTemp
                        InputData.Subcool = CDec(CommonUtility.clsCommonUtility.SetCondSubool)
                        envDefaultLiqTemp = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, EnumUnit.English))
                        envDefaultAmbTemp = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, EnumUnit.English))
                        strRestrictNote = "Auto"
                    End If
                Else
                    localTwoStg = True
                    localSubcool = CDbl(InputData.Subcool)
                    InputData.Subcool = CDec(CommonUtility.clsCommonUtility.SetCondSubool)
                    envDefaultLiqTemp = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, EnumUnit.English))
                    envDefaultAmbTemp = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TempDiff, EnumUnit.English))
                    strRestrictNote = "Auto"
                End If


            Else
                ' Non-EVI models keep the resolved subcool in both places, and the envelope
                ' defaults stay at zero.
                localSubcool = CDbl(InputData.Subcool)
            End If

            ' For HG the subcooling is zeroed in both places. The mode follows ConstSuperHeat,
            ' which also replaces the "Y" that non-EVI models got above.
            If InputData.Application = "HG" Then
                localSubcool = 0
                InputData.Subcool = 0
                If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    strRG = "SH"
                Else
                    strRG = "RG"

                End If


            End If
            'IC-Model Updates 2022
            If (intEvapStep <> 5) Or intCondStep <> 10 Then
                ' Reached unless the steps are exactly 5 and 10. Both positive means the temporary
                ' lists replace the instance lists without being published to clsCommonUtility.
                ' Otherwise the current lists stay as they are and are published.
                If intEvapStep > 0 And intCondStep > 0 Then
                    TcString = strTempTcString
                    TeString = strTempTeString
                Else
                    TcString = TcString
                    TeString = TeString
                    clsCommonUtility.TcString_List = TcString
                    clsCommonUtility.TeString_List = TeString
                End If
            Else
                ' Steps of exactly 5 and 10 take the temporary lists and also publish them to
                ' clsCommonUtility.
                TcString = strTempTcString
                TeString = strTempTeString
                clsCommonUtility.TcString_List = strTempTcString
                clsCommonUtility.TeString_List = strTempTeString
            End If

            InputData.RG_SH = localSuperHeat
            InputData.SC = localSubcool


            Dim R407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
            ' Commas on both sides of the ref number match whole entries only. With a list of
            ' "12,345," the ref 345 matches and 34 does not. An entry matches only if a comma
            ' follows it, so the last entry counts only with a trailing comma.
            If ("," & CommonUtility.clsCommonUtility.NewSITRatingRefNumbers).Contains("," & InputData.RatingRefNo & ",") Then
                CommonUtility.clsCommonUtility.objPerfDll.UseNewSITEquation = True
            Else
                CommonUtility.clsCommonUtility.objPerfDll.UseNewSITEquation = False
            End If
            ' Both settings stay on the shared objPerfDll after this method returns.
            CommonUtility.clsCommonUtility.objPerfDll.AppCode = InputData.Application

            ' The refrigerant name must contain a hyphen; "R-410A" passes "410A", and a name
            ' without one throws. The returned string is what InitData and TransferDataToAccess
            ' receive at the end.
            strVariables = CommonUtility.clsCommonUtility.objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant.Split(CStr("-"))(1).ToString,
                                                    localSuperHeat, localSubcool, strRG, R407C, InputData.MidDew, strTmp,
                                                    Convert.ToInt32(InputData.Frequency),
                                                    Convert.ToDouble(InputData.SC_File), Convert.ToDouble(InputData.RG_File), Convert.ToDouble(InputData.SH_File), InputData.ConstSuperHeat, InputData.CapacityCoeff, InputData.PowerCoeff, InputData.CurrentCoeff,
                                                    InputData.MFCoeff, Convert.ToDouble(InputData.TestedVolts),
                                                    Convert.ToInt32(InputData.Phase), InputData.ProdType, CDbl(InputData.CFH),
                                                    InputData.EnvString, InputData.RestrictEnvString, InputData.EnvRestrictNotes, "A", CommonUtility.clsCommonUtility.UseMetric,
                                                    CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, StrCC, InputData.EconBaseRRNo, CDbl(InputData.Subcool), envDefaultAmbTemp, envDefaultLiqTemp,
                                                    strRestrictNote, localTwoStg, UseTemplate, InputData.RoundingMethod, InputData.Model, False, 1305)

            Dim arrHeaderParams As String = String.Empty
            ' The result is pipe-delimited. Fields 2 through 6 and 14 are read below, so it must
            ' have at least 15 fields or the indexing throws.
            arrHeaderParams = CommonUtility.clsCommonUtility.objPerfDll.TableHeaders(InputData.Model, InputData.Refrigerant.Split(CStr("-"))(1).ToString, strRG, _
             InputData.Application, InputData.MidDew, _
             InputData.ConstSuperHeat, strTmp, InputData.TestedVolts, _
             InputData.PubPerfNo, CDbl(InputData.Subcool), CDbl(InputData.SC_File), localSuperHeat, _
             CDbl(InputData.RG_File), CDbl(InputData.SH_File), False, _
             CDbl(InputData.Ambient), CommonUtility.clsCommonUtility.UseMetric, _
             CommonUtility.clsCommonUtility.UUnitCapacity, _
             CommonUtility.clsCommonUtility.UUnitMassFlow, InputData.EnvRestrictNotes, _
             InputData.TwoStgwSC, 1, InputData.Booster, "", "", InputData.Accuracy, InputData.Frequency, InputData.Phase, InputData.ProdType, InputData.TestedVolts)

            Dim arrHeaderValues() As String = arrHeaderParams.Split("|")

            InputData.ReportHeaderReturnGas = arrHeaderValues(2)
            InputData.ReportHeaderSubcooling = arrHeaderValues(3)
            InputData.ReportHeaderAmbient = arrHeaderValues(4)
            InputData.ReportFooterCode = arrHeaderValues(5)
            InputData.ReportFooterNoteLine2 = arrHeaderValues(6)
            InputData.ReportFooterNoteLine1 = arrHeaderValues(14)

            Dim strTeCaption As String = ""
            Dim strTcCaption As String = ""
            strHeaderLabel1 = String.Empty
            strMiscHd1 = String.Empty
            strMiscHd2 = String.Empty

            'IC_Model Updates2022
            dtEnvelopeRatingTableHeader = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes,
                                                                                      CommandType.Text, " Select * from RatingTableHeader where Template='" & UseTemplate.Trim().Replace("'", "''") & "'")
            ' Doubling single quotes in the template name keeps the quoted SQL literal intact.
            ' With no matching row, every header label stays empty.
            If dtEnvelopeRatingTableHeader.Rows.Count > 0 Then
                strHeaderLabel1 = dtEnvelopeRatingTableHeader.Rows(0)("HeaderLabel1").ToString() & " " & dtEnvelopeRatingTableHeader.Rows(0)("HeaderLabel2").ToString()

                ' DBNull is turned into the literal text "NULL". That text is what gets inserted
                ' later, not an SQL null.
                strMiscHd1 = IIf(IsDBNull(dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabelBox")), "NULL", dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabelBox").ToString())

                strMiscHd2 = IIf(IsDBNull(dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabel2")), "NULL", dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabel2").ToString())

                arrHeader = strHeaderLabel1.Split(CStr(" "))
            End If

            nheaderLabel1 = ""
            nheaderLabel2 = ""
            nmischeaderLabel1 = ""
            nmischeaderLabel2 = ""
            ' These four are the values that end up in the notes row; they stay empty when the
            ' template has no header row.
            If (dtEnvelopeRatingTableHeader.Rows.Count > 0) Then
                nheaderLabel1 = IIf(IsDBNull(dtEnvelopeRatingTableHeader.Rows(0)("HeaderLabel1")), "NULL", dtEnvelopeRatingTableHeader.Rows(0)("HeaderLabel1").ToString())
                nheaderLabel2 = IIf(IsDBNull(dtEnvelopeRatingTableHeader.Rows(0)("HeaderLabel2")), "NULL", dtEnvelopeRatingTableHeader.Rows(0)("HeaderLabel2").ToString())
                nmischeaderLabel1 = IIf(IsDBNull(dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabelBox")), "NULL", dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabelBox").ToString())
                nmischeaderLabel2 = IIf(IsDBNull(dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabel2")), "NULL", dtEnvelopeRatingTableHeader.Rows(0)("MiscHeaderLabel2").ToString())
            End If

            ' The replacements run left to right, each on the previous result. ":" has already
            ' become ": " when ": Isen" is matched, so "x:Isen" ends as "x:  Isen".
            InputData.ReportFooterNoteLine2 = InputData.ReportFooterNoteLine2.Replace("Btu/Watt-hr", "Btu/Wh").Replace("Watts", "W").Replace("lbs", "lb").Replace(":", ": ").Replace("(", " (").Replace(": Isen", ":  Isen").Replace("g/s", "gm/s").Replace("Current (", "Current  (").Replace("Liquid Temp", "Liquid Temp.")
            ' Released only after the last read of its row.
            dtEnvelopeRatingTableHeader.Dispose()
            strAccy = ""
            Dim nonstdline1 As String = "NON-STANDARD CONDITIONS: Nominal Performance Values (±10%) based on 72 hours run-in.  Subject to change without notice."

            'Bug 1727051: The nominal guaranty of performance is incorrect for the selection with ±5%
            Dim nominalline1 As String = "Nominal Performance Values (±5%) based on 72 hours run-in.  Subject to change without notice."

            ' Replace changes every "5", so the nominal line must contain exactly one 5. Accuracy
            ' 10 turns "±5%" into "±10%", and any other accuracy keeps ±5%.
            If InputData.Accuracy = 10 Then
                strAccy = nominalline1.Replace("5", "10")
            Else
                strAccy = nominalline1
            End If

            'bug 2242 Nominal Performance Note reporting voltage
            If Left(strTmp, 3) = "42C" Then
            Else
                ' Codes starting with "42C" get no voltage text. Otherwise TestedVolts is divided
                ' by the amp factor and rounded to a whole number using Math.Round's default
                ' to-even rule. For example, 460 with a factor of 2 appends "  Current @ 230 V".
                Dim retAmp As String = ""
                retAmp = Math.Round(CDbl(InputData.TestedVolts) / CommonUtility.clsCommonUtility.objPerfDll.DetermineAmpFactor(InputData.TestedVolts, InputData.Frequency, strTmp, InputData.Phase, InputData.ProdType), 0)
                strAccy = strAccy + "  Current @ " & retAmp & " V"
            End If

            ' Captions depend on unit and pressure basis: psig when that gauge setting is chosen,
            ' psia for any other English setting, and bar in metric. A 704A refrigerant replaces
            ' them with pressure-only captions. A 407C refrigerant with a MidDew other than M or D
            ' leaves both captions empty.
            If clsCommonUtility.Unit = EnumUnit.English Then
                If CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
                    If InputData.Refrigerant.Contains("407C") Then

                        If InputData.MidDew = "M" Then
                            strTeCaption = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
                            strTcCaption = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
                        ElseIf InputData.MidDew = "D" Then
                            strTeCaption = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
                            strTcCaption = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
                        Else
                        End If
                    Else
                        strTeCaption = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
                        strTcCaption = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
                    End If
                    If InputData.Refrigerant.Contains("704A") Then
                        strTeCaption = "                            Suction Pressure, psig"
                        strTcCaption = " Discharge Pressure, psig"
                    End If
                Else
                    If InputData.Refrigerant.Contains("407C") Then

                        If InputData.MidDew = "M" Then
                            strTeCaption = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
                            strTcCaption = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
                        ElseIf InputData.MidDew = "D" Then
                            strTeCaption = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
                            strTcCaption = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
                        Else
                        End If
                    Else
                        strTeCaption = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
                        strTcCaption = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
                    End If
                    If InputData.Refrigerant.Contains("704A") Then
                        strTeCaption = "                            Suction Pressure, psia"
                        strTcCaption = " Discharge Pressure, psia"
                    End If
                End If
            Else
                If InputData.Refrigerant.Contains("407C") Then

                    If InputData.MidDew = "M" Then
                        strTeCaption = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
                        strTcCaption = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
                    ElseIf InputData.MidDew = "D" Then
                        strTeCaption = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
                        strTcCaption = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
                    Else
                    End If
                Else
                    strTeCaption = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
                    strTcCaption = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
                End If
                If InputData.Refrigerant.Contains("704A") Then
                    strTeCaption = "                            Suction Pressure, bar"
                    strTcCaption = " Discharge Pressure, bar"
                End If
            End If
            SetFooterUnitsNote(InputData.Refrigerant, InputData.ReportFooterNoteLine2)

            'To delete the SAMPLERATE1_Notes,SAMPLERATE1 table Data using cn connection
            Dim cn As New OleDbConnection(clsCommonUtility.ConnectionStringReports)
            Dim cmd As OleDbCommand

            ' Both report tables are emptied so this run's notes and rows start fresh. A failure
            ' here is passed on, and the insert below does not run.
            Try
                If cn.State = ConnectionState.Closed Then cn.Open()
                cmd = cn.CreateCommand
                cmd.CommandText = " Delete from SampleRate1_Notes "
                cmd.ExecuteNonQuery()
                cmd.CommandText = " Delete from SampleRate1 "
                cmd.ExecuteNonQuery()
                ' The Finally closes the connection again. Closing an OleDbConnection that is
                ' already closed is allowed, so this also covers the failure path.
                cn.Close()
            Catch
                Throw
            Finally
                cn.Close()
            End Try


            Try

                Dim strsupheat As String
                Dim Footernote As String = ""
                ' Superheat is a temperature difference, shown in °F or K. Return gas is an
                ' absolute temperature, shown in °F or °C. Both use the converted localSuperHeat.
                If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    If clsCommonUtility.Unit = EnumUnit.English Then
                        strsupheat = (localSuperHeat).ToString + " °F Superheat"
                    Else
                        strsupheat = (localSuperHeat).ToString + " K Superheat"
                    End If

                ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
                    If clsCommonUtility.Unit = EnumUnit.English Then
                        strsupheat = (localSuperHeat).ToString + " °F Return Gas"
                    Else
                        strsupheat = (localSuperHeat).ToString + " °C Return Gas"
                    End If
                Else
                    If clsCommonUtility.Unit = EnumUnit.English Then
                        strsupheat = (localSuperHeat).ToString + " °F Return Gas"
                    Else
                        strsupheat = (localSuperHeat).ToString + " °C Return Gas"
                    End If
                End If

                Dim strAMbtemp1 As String
                If clsCommonUtility.Unit = EnumUnit.English Then
                    strAMbtemp1 = (InputData.Ambient).ToString + " °F Ambient Air Over"

                Else
                    strAMbtemp1 = (InputData.Ambient).ToString + " °C Ambient Air Over"

                End If
                Dim strSubcool1 As String
                ' Only VI mode prints the number. After the EVI override above, that number is
                ' SetCondSubool rather than the file value.
                If clsCommonUtility.VI_NONVI = EnumVI_NONVI.VI Then
                    If clsCommonUtility.Unit = EnumUnit.English Then
                        strSubcool1 = (InputData.Subcool).ToString + " F Subcooling"

                    Else
                        strSubcool1 = (InputData.Subcool).ToString + " K Subcooling"

                    End If
                Else
                    If clsCommonUtility.Unit = EnumUnit.English Then
                        strSubcool1 = "Actual Subcooling"
                    Else
                        strSubcool1 = "Actual Subcooling"
                    End If
                End If

                ' Only the first word found, checked in the order border, boxed, bold, is replaced
                ' with "Blue", in every case-insensitive occurrence. "Bold and Boxed" becomes
                ' "Bold and Blue". Without the restriction flag, the literal text "NULL" is
                ' stored.
                If InputData.EnvRestrictFlag Then

                    If (InputData.EnvRestrictNotes.ToLower.Contains("border")) Then
                        Footernote = Replace(InputData.EnvRestrictNotes, "Border", "Blue", 1, -1, CompareMethod.Text)
                    ElseIf (InputData.EnvRestrictNotes.ToLower.Contains("boxed")) Then
                        Footernote = Replace(InputData.EnvRestrictNotes, "Boxed", "Blue", 1, -1, CompareMethod.Text)
                    ElseIf (InputData.EnvRestrictNotes.ToLower.Contains("bold")) Then
                        Footernote = Replace(InputData.EnvRestrictNotes, "Bold", "Blue", 1, -1, CompareMethod.Text)
                    Else
                        Footernote = InputData.EnvRestrictNotes
                    End If
                Else
                    Footernote = "NULL"
                End If

                'Bug 2042 - Meeting note and Default Units note messed for Items having two variable units in the Footer Note Line 02
                If DefaultUnitsTextVal = "" Then
                    ' Filled only while empty. A value already present is kept instead of this
                    ' run's footer line.
                    DefaultUnitsTextVal = InputData.ReportFooterNoteLine2.ToString()
                End If

                Dim pubPer As String = ""
                ' Only these two spellings collapse to "P"; any other code, including "pre", is
                ' stored as it is.
                If InputData.PubCode = "PRE" Or InputData.PubCode = "Pre" Then
                    pubPer = "P"
                Else
                    pubPer = InputData.PubCode

                End If

                If InputData.Refrigerant.Contains("407C") Then
                    If InputData.MidDew = "M" Then
                        ' Appended to whatever text the refrigerant attribute holds at this point.
                        InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant & " - Dew Pt."

                    ElseIf InputData.MidDew = "D" Then
                        InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant & " - Dew Pt."
                    End If
                Else
                End If



                ' Any casing of "null" is stored as the upper-case text "NULL".
                If LoadedText.ToLower = "null" Then
                    LoadedText = "NULL"
                End If
                ' Turns Nothing into an empty string and doubles single quotes, so "a'b" is
                ' written as 'a''b' inside the literal.
                Dim sqlText As Func(Of String, String) = Function(value As String) If(value, "").Replace("'", "''")
                ' The twenty-one columns and values are matched by position, so both lists must
                ' change together. The Status column receives pubPer.
                strSQL = "INSERT INTO SampleRate1_Notes(ModelNo,SuperHeatOrRG,Subcooling,AmbTemp," & _
                                       "Freq,RRNo,PubPerfNo,DefaultUnitsText,EnvRestNotesText,RatingTableHeaderText1,RatingTableHeaderText2,MiscHeaderLabelBox,MiscHeaderLabel2,XaxisNote,YaxisNote,Line1,Line2,LoadedText,VoltageText,NomPerfText,Status) " & _
                                        "VALUES('" & _
                                        sqlText(InputData.Model) & "','" & sqlText(strsupheat) & "','" & sqlText(strSubcool1) & "','" & sqlText(strAMbtemp1) & _
                                        "','" & sqlText(InputData.Frequency.ToString) & "','" & sqlText(InputData.RatingRefNo.ToString) & _
                                        "','" & sqlText(InputData.PubPerfNo.ToString) & "','" & sqlText(DefaultUnitsTextVal) & "','" & sqlText(Footernote) & "','" & sqlText(nheaderLabel1) & "','" & sqlText(nheaderLabel2) & "','" & sqlText(nmischeaderLabel1) & "','" & sqlText(nmischeaderLabel2) & _
                                        "','" & sqlText(strTeCaption) & "','" & sqlText(strTcCaption) & "','" & sqlText(InputData.ReportAttributeRefirgerant) & _
                                        "','" & sqlText(InputData.ReportAtrributeScroll.Trim) & "','" & sqlText(LoadedText) & "','" & sqlText(InputData.ReportAttributeVoltCode) & _
                                        "','" & sqlText(strAccy) & "','" & sqlText(pubPer) & "')"
                rowsAffected = DataAccessLayer.clsDataAccessLayer.ExecuteNonQuery(clsCommonUtility.ConnectionStringReports, CommandType.Text, strSQL)

            Catch Exp As Exception
                ' This rethrow reaches the outer Catch, which passes it on. A failed insert
                ' therefore ends the method without filling the table data.
                Throw Exp
            End Try


            ' InitData takes TcString after the step override and the sorted Te header of the
            ' same Te list.
            InitData(TcString, StrHTeString, strVariables)


            ' Receives the same table string that InitData used, along with the model and model
            ' type from the conditions.
            TransferDataToAccess(strVariables, PerfConditions.Model, PerfConditions.ModelType)

            Exit Sub


        Catch e As Exception
            ' Throw without an operand keeps the stack trace the exception arrived with. An
            ' exception from the insert block already had its trace restarted by Throw Exp.
            Throw
        End Try

    End Sub
#End Region
End Class
