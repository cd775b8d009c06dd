' Turns a delimited rating string into rows of the SampleRate1 table, and picks the localized unit
' legend used as a report footer note. InitData splits the input into records on "|" and fields on
' ";". It reformats numeric and pressure fields from the unit settings in clsCommonUtility and
' from InputData.Application, then inserts each record through one reused parameterized OleDb
' command on a single reports-database connection. SetFooterUnitsNote reads the language
' preference, the refrigerant and the same unit settings, and writes its result into the shared
' DefaultUnitsTextVal member. Both methods read those unit settings at call time, so they must be
' set before either method runs.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Imports UIHelper.CustomForm

Imports ErrorManager
Imports DataAccessLayer
Imports CommonUtility
Imports System.Windows.Forms
''' <summary>
''' PerformanceData class partial
''' </summary>

Partial Public Class PerformanceData

#Region "Variable Declaration"

#End Region

    ''' <summary>
    ''' This method is used to insert the ALDEFEN values into database table SampleRate1
    ''' </summary>
    Public Sub InitData(ByVal TcString As String, ByVal TeString As String, ByVal RatingData As String)

        Dim ratingData1 = RatingData
        Dim arrRatingData() As String
        Dim arrAllFields() As String
        Dim rowCount As Integer
        arrRatingData = ratingData1.Split("|")
        rowCount = 0
        Dim cmd As OleDbCommand
        Dim objConnection As OleDbConnection
        ' One connection serves the whole batch and is closed after the loop; if opening it
        ' throws, the exception is not caught here and no record is written.
        objConnection = New OleDbConnection(clsCommonUtility.ConnectionStringReports)
        If objConnection.State = ConnectionState.Closed Then
            objConnection.Open()
        End If
        With objConnection
            ' The same command object is reused for every record, which is why its parameter list
            ' is cleared before each insert.
            cmd = objConnection.CreateCommand
            ' The loop runs from index 1 to UBound - 1, so the first and last pieces of the split
            ' are never inserted; for "head|r1|r2|" UBound is 3 and only r1 and r2 become rows.
            For rowCount = 1 To UBound(arrRatingData) - 1
                Dim recordsAffected As Integer
                Dim strSQLQuery As String
                Dim capacity As String
                Dim power As String
                Dim eer As String
                ' Each record must hold at least 11 fields (indexes 0 to 10); a shorter record
                ' raises an index error that the Catch below reports, and that record is skipped.
                arrAllFields = arrRatingData(rowCount).Split(";")


                ' The Try covers one record only, so a failure shows a message and the loop moves
                ' on to the next record instead of abandoning the batch.
                Try

                    ' A first field of "-500" marks a record whose fields 2, 3 and 5 are kept
                    ' exactly as received; any other record gets digit grouping on those values
                    ' once they reach 1000.
                    If arrAllFields(0) <> "-500" Then
                        ' Val reads the leading number, so "12345.6" becomes 12345.6 and "#,###"
                        ' renders it with a group separator and no decimals, as "12,346" under a
                        ' comma separator; values below 1000 keep their original text, so "950.25"
                        ' stays "950.25". IIf evaluates both branches before choosing one.
                        eer = IIf(Val(arrAllFields(2)) >= 1000, Format(Val(arrAllFields(2)), "#,###"), arrAllFields(2))
                        capacity = IIf(Val(arrAllFields(3)) >= 1000, Format(Val(arrAllFields(3)), "#,###"), arrAllFields(3))
                        power = IIf(Val(arrAllFields(5)) >= 1000, Format(Val(arrAllFields(5)), "#,###"), arrAllFields(5))
                    Else
                        eer = arrAllFields(2)
                        capacity = arrAllFields(3)
                        power = arrAllFields(5)

                    End If
                    ' Field 10 holds a value wrapped in parentheses, such as "(250)"; a single
                    ' space means no value and skips the conversion. Text without "(" splits into
                    ' one element, so strTempArr(1) throws and the record is skipped.
                    If arrAllFields(10) <> " " Then
                        Dim strTempArr() As String
                        Dim strTempCpr() As String
                        ' Splitting "(250)" on "(" gives {"", "250)"}, and splitting the second
                        ' part on ")" leaves "250" in strTempCpr(0).
                        strTempArr = Split(arrAllFields(10), "(", , CompareMethod.Text)
                        strTempCpr = Split(strTempArr(1), ")", , CompareMethod.Text)
                        ' Only SI mode rewrites field 10. With the absolute psia preference,
                        ' 14.696 is added and the result is rounded to no decimals, so "(250)"
                        ' becomes "(265)". With any other preference the number is only rounded,
                        ' so "(250.4)" becomes "(250)". Outside SI mode the field is stored as
                        ' received.
                        If clsCommonUtility.Unit = EnumUnit.SI Then
                            If clsCommonUtility.UPressureUnit = "Absolute Pressure (psia)" Then
                                arrAllFields(10) = "(" & FormatNumber(CDbl(strTempCpr(0)) + 14.696, 0) & ")"
                            Else
                                arrAllFields(10) = "(" & FormatNumber(strTempCpr(0), 0) & ")"
                            End If
                        End If
                    End If
                    ' Field 9 is parsed the same way as field 10, but the offset applied also
                    ' depends on InputData.Application.
                    If arrAllFields(9) <> " " Then
                        Dim strTempArr() As String
                        Dim strTempCpr() As String
                        strTempArr = Split(arrAllFields(9), "(", , CompareMethod.Text)
                        strTempCpr = Split(strTempArr(1), ")", , CompareMethod.Text)
                        If clsCommonUtility.Unit = EnumUnit.SI Then
                            ' For the "TC" application in SI mode the direction is opposite to
                            ' field 10: the psia preference only rounds, and any other preference
                            ' subtracts 14.696, so "(265)" becomes "(250)".
                            If InputData.Application = "TC" Then
                                If clsCommonUtility.UPressureUnit = "Absolute Pressure (psia)" Then
                                    arrAllFields(9) = "(" & FormatNumber(strTempCpr(0), 0) & ")"
                                Else
                                    arrAllFields(9) = "(" & FormatNumber(CDbl(strTempCpr(0)) - 14.696, 0) & ")"
                                End If
                            Else
                                ' Other applications in SI mode treat field 9 exactly like field
                                ' 10, adding 14.696 under the psia preference.
                                If clsCommonUtility.UPressureUnit = "Absolute Pressure (psia)" Then
                                    arrAllFields(9) = "(" & FormatNumber(CDbl(strTempCpr(0)) + 14.696, 0) & ")"
                                Else
                                    arrAllFields(9) = "(" & FormatNumber(strTempCpr(0), 0) & ")"
                                End If
                            End If

                        Else
                            ' Outside SI mode only the "TC" application rounds field 9; for other
                            ' applications it is stored unchanged.
                            If InputData.Application = "TC" Then
                                arrAllFields(9) = "(" & FormatNumber(strTempCpr(0), 0) & ")"

                            End If
                        End If
                    End If
                    ' OleDb binds "?" placeholders by position, not by name, so the AddWithValue
                    ' calls below must stay in the same order as the column list; the "@" names
                    ' are labels only.
                    strSQLQuery = "INSERT INTO SampleRate1(TableEnvTe,TableEnvTc,Capacity,Power,[Current],Mdot,EER,iseneff,EnvRestrict,TableEnvPs,TableEnvPc)" &
                        "VALUES(?,?,?,?,?,?,?,?,?,?,?)"
                    cmd.CommandText = strSQLQuery
                    cmd.Parameters.Clear()
                    ' Val returns 0 for text with no leading number, so a blank first or second
                    ' field is stored as 0 rather than failing; the "-500" marker is stored as
                    ' -500.
                    cmd.Parameters.AddWithValue("@TableEnvTe", Val(arrAllFields(0)))
                    cmd.Parameters.AddWithValue("@TableEnvTc", Val(arrAllFields(1)))
                    ' The Capacity column receives field 2, Power receives field 3 and Mdot
                    ' receives field 5, each after the grouping step above; a value of exactly "0"
                    ' is stored as a single space.
                    cmd.Parameters.AddWithValue("@Capacity", IIf(eer = "0", " ", eer))
                    cmd.Parameters.AddWithValue("@Power", IIf(capacity = "0", " ", capacity))
                    ' Fields 4, 6 and 7 share one rule. Numeric text of exactly "0" becomes a
                    ' single space. Other numeric text is rounded to one decimal, so "3.456"
                    ' becomes "3.5" and "0.00" becomes "0.0", because only the exact text "0" is
                    ' blanked. Non-numeric text such as "N/A" passes through unchanged.
                    cmd.Parameters.AddWithValue("@Current", IIf(IsNumeric(arrAllFields(4)), IIf(arrAllFields(4) = "0", " ", IIf(arrAllFields(4) = " " Or arrAllFields(4) = "", arrAllFields(4), Format(Val(arrAllFields(4)), "0.0"))), arrAllFields(4)))
                    cmd.Parameters.AddWithValue("@Mdot", IIf(power = "0", " ", power))
                    cmd.Parameters.AddWithValue("@EER", IIf(IsNumeric(arrAllFields(6)), IIf(arrAllFields(6) = "0", " ", IIf(arrAllFields(6) = " " Or arrAllFields(6) = "", arrAllFields(6), Format(Val(arrAllFields(6)), "0.0"))), arrAllFields(6)))
                    cmd.Parameters.AddWithValue("@iseneff", IIf(IsNumeric(arrAllFields(7)), IIf(arrAllFields(7) = "0", " ", IIf(arrAllFields(7) = " " Or arrAllFields(7) = "", arrAllFields(7), Format(Val(arrAllFields(7)), "0.0"))), arrAllFields(7)))
                    ' Fields 8, 9 and 10 are stored as text; 9 and 10 carry the parenthesized form
                    ' built above.
                    cmd.Parameters.AddWithValue("@EnvRestrict", arrAllFields(8))
                    cmd.Parameters.AddWithValue("@TableEnvPs", arrAllFields(9))
                    cmd.Parameters.AddWithValue("@TableEnvPc", arrAllFields(10))
                    recordsAffected = cmd.ExecuteNonQuery()

                Catch ex As Exception
                    ' The message box waits for the user, so a batch with several bad records
                    ' prompts once per failing record before the loop continues.
                    MsgBox(ex.Message)
                End Try


            Next
            ' Because each record's errors are caught inside the loop, the loop normally runs to
            ' the end and reaches this Close.
            objConnection.Close()
        End With

    End Sub
    ''' <summary>
    ''' Chooses the unit legend for the report footer and stores it in DefaultUnitsTextVal, in
    ''' English, Spanish or Portuguese according to the first letter of the language preference. A
    ''' language starting with any other letter leaves DefaultUnitsTextVal untouched. Any exception
    ''' is swallowed, leaving the field with whatever value was last assigned.
    ''' </summary>
    Private Sub SetFooterUnitsNote(ByVal strRefrigerant As String, ByVal ReportFooterNoteLine2 As String)
        Try

            ' Each language block follows the same order: first a base text chosen by refrigerant,
            ' then an override chosen by the unit settings.
            If clsPreferencesManager.GetPreferences().Language.ToLower().StartsWith("e") Then
                ' Refrigerant "704A" gets a fixed legend, and every other refrigerant takes
                ' ReportFooterNoteLine2. This base text survives only when none of the unit
                ' branches below matches. For example, a 704A report in SI mode ends with the SI
                ' legend, not the 704A one.
                If strRefrigerant = "704A" Then
                    DefaultUnitsTextVal = "C: Mass Flow (lb/hr), P: Power (W), A: Current (Amps), M: Oil Flow (GPM), E: N/A, %: N/A"
                Else
                    DefaultUnitsTextVal = ReportFooterNoteLine2
                End If
                ' The EnumUnit.SI branch writes Btu/hr, lb/hr and °F labels. Each of the other
                ' four branches needs one exact pair of capacity and mass-flow unit strings, and
                ' any other pair keeps the base text.
                If (clsCommonUtility.Unit = EnumUnit.SI) Then
                    ' The last legend entry is picked by priority: discharge temperature when
                    ' IncludeDLT is set, else liquid temperature when the base text contains
                    ' "liquid" in lower case, else isentropic efficiency. The liquid test reads
                    ' the base text just assigned, so it must follow the refrigerant step.
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacity (Btu/hr), P: Power (W), A: Current (Amps), M: Mass Flow (lb/hr), E: EER (Btu/Wh), D: Discharge Temp. (°F)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: Capacity (Btu/hr), P: Power (W), A: Current (Amps), M: Mass Flow (lb/hr), E: EER (Btu/Wh), L: Liquid Temp. (°F)"

                    Else
                        DefaultUnitsTextVal = "C: Capacity (Btu/hr), P: Power (W), A: Current (Amps), M: Mass Flow (lb/hr), E: EER (Btu/Wh), %: Isentropic Efficiency (%)"
                    End If
                ElseIf clsCommonUtility.UUnitCapacity = "Watts" And clsCommonUtility.UUnitMassFlow = "g/s" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacity (W), P: Power (W), A: Current (Amps), M: Mass Flow (gm/s), E: COP, D: Discharge Temp. (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: Capacity (W), P: Power (W), A: Current (Amps), M: Mass Flow (gm/s), E: COP, L: Liquid Temp. (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacity (W), P: Power (W), A: Current (Amps), M: Mass Flow (gm/s), E: COP, %: Isentropic Efficiency (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "kcal/hr" And clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacity (kcal/hr), P: Power (W), A: Current (Amps), M: Mass Flow (kg/hr), E: COP, D: Discharge Temp. (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: Capacity (kcal/hr), P: Power (W), A: Current (Amps), M: Mass Flow (kg/hr), E: COP, L: Liquid Temp. (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacity (kcal/hr), P: Power (W), A: Current (Amps), M: Mass Flow (kg/hr), E: COP, %: Isentropic Efficiency (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "Watts" And clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacity (W), P: Power (W), A: Current (Amps), M: Mass Flow (kg/hr), E: COP, D: Discharge Temp. (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: Capacity (W), P: Power (W), A: Current (Amps), M: Mass Flow (kg/hr), E: COP, L: Liquid Temp. (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacity (W), P: Power (W), A: Current (Amps), M: Mass Flow (kg/hr), E: COP, %: Isentropic Efficiency (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "kcal/hr" And clsCommonUtility.UUnitMassFlow = "g/s" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacity (kcal/hr), P: Power (W), A: Current (Amps), M: Mass Flow (g/s), E: COP, D: Discharge Temp. (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: Capacity (kcal/hr), P: Power (W), A: Current (Amps), M: Mass Flow (g/s), E: COP, L: Liquid Temp. (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacity (kcal/hr), P: Power (W), A: Current (Amps), M: Mass Flow (g/s), E: COP, %: Isentropic Efficiency (%)"
                    End If

                End If

            ElseIf clsPreferencesManager.GetPreferences().Language.ToLower().StartsWith("s") Then
                ' The Spanish block mirrors the English one, but its liquid test looks for
                ' "líquido" in the base text.
                If strRefrigerant = "704A" Then
                    DefaultUnitsTextVal = "C:Flujo de Masa (lbs/hr), P:Energ°a(Watts), A:Corriente(Amps), M:Flujo de Aceite(GPM), E:N/D, %:N/D"
                Else
                    DefaultUnitsTextVal = ReportFooterNoteLine2
                End If
                ' As in English, SI mode here writes Btu/h and lb/h labels, and the four unit-pair
                ' branches that follow use metric labels.
                If (clsCommonUtility.Unit = EnumUnit.SI) Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacidad (Btu / h), P: Potencia (W), A: corriente (amperios), H: flujo de masa (lb / h), E: EER (Btu/Wh), D: Temperatura de descarga (°F)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("líquido") Then

                        DefaultUnitsTextVal = "C: Capacidad (Btu / h), P: Potencia (W), A: corriente (amperios), H: flujo de masa (lb / h), E: COP, L: Líquido Temp. (° F)"

                    Else
                        DefaultUnitsTextVal = "C: Capacidad (Btu / h), P: Potencia (W), A: corriente (amperios), H: flujo de masa (lb / h), E: COP,%: isentrópica Eficiencia (%)"
                    End If
                ElseIf clsCommonUtility.UUnitCapacity = "Watts" And clsCommonUtility.UUnitMassFlow = "g/s" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacidad (W), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (gm/s), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("líquido") Then

                        DefaultUnitsTextVal = "C: Capacidad (W), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (gm/s), E: COP,  L: Líquido Temperatura (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacidad (W), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (gm/s), E: COP, %: isentrópica Eficiencia (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "kcal/hr" And clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacidad (kcal/hr), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (kg/hr), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("líquido") Then

                        DefaultUnitsTextVal = "C: Capacidad (kcal/hr), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (kg/hr), E: COP, L: Líquido Temperatura (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacidad (kcal/hr), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (kg/hr), E: COP, %: isentrópica Eficiencia (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "Watts" And clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacidad (W), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (kg/hr), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("líquido") Then

                        DefaultUnitsTextVal = "C: Capacidad (W), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (kg/hr), E: COP, L: Líquido Temperatura (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacidad (W), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (kg/hr), E: COP, %: isentrópica Eficiencia (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "kcal/hr" And clsCommonUtility.UUnitMassFlow = "g/s" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: Capacidad (kcal/hr), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (g/s), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("líquido") Then

                        DefaultUnitsTextVal = "C: Capacidad (kcal/hr), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (g/s), E: COP, L: Líquido Temperatura (°C)"

                    Else
                        DefaultUnitsTextVal = "C: Capacidad (kcal/hr), P: Potencia (W), A: Corriente (amperios), M: flujo de masa (g/s), E: COP, %: isentrópica Eficiencia (%)"
                    End If

                End If
            ElseIf clsPreferencesManager.GetPreferences().Language.ToLower().StartsWith("p") Then
                ' The Portuguese block keeps the English structure and searches the base text for
                ' the English word "liquid".
                If strRefrigerant = "704A" Then
                    DefaultUnitsTextVal = "C: Fluxo de Massa (lb/hr), P: potencia (W), A: corriente (Amps), M: aceite de Flujo (GPM), E: N/A, %: N/A"
                Else
                    DefaultUnitsTextVal = ReportFooterNoteLine2
                End If
                If (clsCommonUtility.Unit = EnumUnit.SI) Then

                    ' In Portuguese with EnumUnit.SI, IncludeDLT is checked before the "liquid" test.
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: capacidad (Btu/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (lb/hr), E: EER (Btu/Wh), D: Temperatura de descarga (°F)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: capacidad (Btu/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (lb/hr), E: EER (Btu/Wh), L: Temp. líquido (°F)"

                    Else
                        DefaultUnitsTextVal = "C: capacidad (Btu/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (lb/hr), E: EER (Btu/Wh), %: Eficiência isentrópica (%)"
                    End If
                ElseIf clsCommonUtility.UUnitCapacity = "Watts" And clsCommonUtility.UUnitMassFlow = "g/s" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: capacidad (W), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (gm/s), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: capacidad (W), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (gm/s), E: COP, L: Temp. líquido (°C)"

                    Else
                        DefaultUnitsTextVal = "C: capacidad (W), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (gm/s), E: COP, %: Eficiência isentrópica (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "kcal/hr" And clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: capacidad (kcal/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (kg/hr), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: capacidad (kcal/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (kg/hr), E: COP, L: Temp. líquido (°C)"

                    Else
                        DefaultUnitsTextVal = "C: capacidad (kcal/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (kg/hr), E: COP, %: Eficiência isentrópica (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "Watts" And clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: capacidad (W), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (kg/hr), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: capacidad (W), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (kg/hr), E: COP, L: Temp. líquido (°C)"

                    Else
                        DefaultUnitsTextVal = "C: capacidad (W), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (kg/hr), E: COP, %: Eficiência isentrópica (%)"
                    End If

                ElseIf clsCommonUtility.UUnitCapacity = "kcal/hr" And clsCommonUtility.UUnitMassFlow = "g/s" Then
                    If clsCommonUtility.objPerfDll.IncludeDLT Then

                        DefaultUnitsTextVal = "C: capacidad (kcal/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (g/s), E: COP, D: Temperatura de descarga (°C)"
                    ElseIf DefaultUnitsTextVal.ToLower.Contains("liquid") Then

                        DefaultUnitsTextVal = "C: capacidad (kcal/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (g/s), E: COP, L: Temp. líquido (°C)"

                    Else
                        DefaultUnitsTextVal = "C: capacidad (kcal/hr), P: potencia (W), A: corriente (Amps), M: Fluxo de Massa (g/s), E: COP, %: Eficiência isentrópica (%)"
                    End If

                End If
            End If

        Catch ex As Exception

        End Try

    End Sub
End Class
