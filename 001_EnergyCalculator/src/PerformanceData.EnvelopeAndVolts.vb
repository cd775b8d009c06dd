' Builds envelope point strings and voltage lookup keys for PerformanceData. GetEnvData reads the
' envelope points, restriction points and restriction notes for one template and unit system,
' either by querying the envelopes database or by filtering tables the caller has already loaded,
' and packs them into a dictionary of pipe-delimited strings. GetEnvTableData fills the class's
' TeString, TcString, TableEnvTe and TableEnvTc from Envelope_Table rows. GetVolts turns the input
' row for an application into a "volts-phase-freq" string, and the GetUseVoltCode overloads put
' the last three model characters and four spaces in front of such a string. GetCFH looks up a
' single CFH value for one compressor configuration.
Option Explicit On
Option Infer Off
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO.Path
Imports PerfDll
Partial Public Class PerformanceData

    ''' <summary>
    ''' The branch is chosen only by whether _dtEnvelope is Nothing, so a caller that passes
    ''' _dtEnvelope must also pass the restriction and notes tables, which are then filtered with
    ''' Select.
    ''' </summary>
    Private Function GetEnvData(ByVal Template As String, ByVal Metric As Boolean, Optional _dtEnvelope As DataTable = Nothing, Optional _dtEnvelopeRestriction As DataTable = Nothing, Optional _dtEnvelopeRestrictionNotes As DataTable = Nothing) As Dictionary(Of String, String)

        Dim Values As New Dictionary(Of String, String)
        Dim dt As New DataTable
        Dim dr As DataRow
        ' Each point is written as "i;Te;Tc;EnvType|" after a leading "|". For example, two rows
        ' give "|1;Te1;Tc1;Type1|2;Te2;Tc2;Type2|", and no rows leave just "|".
        Dim EnvData As String = "|", NoteData As String = ""
        Dim i As Integer = 1

        Dim drEnv As DataRow
        Dim drRestrictEnv As DataRow, _drNotes As DataRow
        Dim _drEnvelope() As DataRow
        Dim _drEnvelopeRestriction() As DataRow
        Dim _drEnvelopeRestrictionNotes() As DataRow

        If IsNothing(_dtEnvelope) Then
            ' Single quotes in Template are doubled so the value stays inside the SQL literal, and
            ' Metric becomes 1 or 0. Rows come back in DataOrder, but i numbers them from 1 and
            ' does not copy DataOrder.
            dt = DataAccessLayer.clsDataAccessLayer.GetDatatable(CommonUtility.clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelopes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString & " order by DataOrder")
            If dt.Rows.Count > 0 Then
                For Each dr In dt.Rows
                    EnvData = EnvData & i.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                    i += 1
                Next
            End If
            Values.Add("EnvData", EnvData)

            Dim dtRestrict As New DataTable
            ' EnvData and i are reset so the restriction points start a new string numbered from
            ' 1.
            EnvData = "|"
            i = 1
            dtRestrict = DataAccessLayer.clsDataAccessLayer.GetDatatable(CommonUtility.clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictions Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString & "  order by DataOrder")
            If dtRestrict.Rows.Count > 0 Then
                For Each dr In dtRestrict.Rows
                    EnvData = EnvData & i.ToString & ";" & dr("Te").ToString & ";" & dr("Tc").ToString & ";" & dr("EnvType").ToString & "|"
                    i += 1
                Next
            End If
            Values.Add("RestrictEnvData", EnvData)

            Dim dtNotes As New DataTable
            NoteData = ""
            i = 1
            dtNotes = DataAccessLayer.clsDataAccessLayer.GetDatatable(CommonUtility.clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            If dtNotes.Rows.Count > 0 Then
                ' Only the first notes row is used. If there are no rows, the note stays empty.
                NoteData = dtNotes.Rows(0)("Notes").ToString
            End If
            Values.Add("EnvRestrictNotes", NoteData)
        Else
            ' In a DataTable filter, LIKE with no wildcard acts as an equality match. A Template
            ' that itself contains * or % would match more rows. The second argument sorts the
            ' matches by DataOrder, the same order the SQL path uses.
            _drEnvelope = _dtEnvelope.Select("Template LIKE '" & Replace(Template, "'", "''") & "' AND Metric = " & IIf(Metric.ToString = "True", 1, 0).ToString, "DataOrder")
            For Each drEnv In _drEnvelope
                EnvData = EnvData & i.ToString & ";" & drEnv("Te").ToString & ";" & drEnv("Tc").ToString & ";" & drEnv("EnvType").ToString & "|"
                i += 1
            Next
            Values.Add("EnvData", EnvData)

            Dim dtRestrict As New DataTable
            EnvData = "|"
            i = 1
            _drEnvelopeRestriction = _dtEnvelopeRestriction.Select("Template LIKE '" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString, "DataOrder")
            For Each drRestrictEnv In _drEnvelopeRestriction
                EnvData = EnvData & i.ToString & ";" & drRestrictEnv("Te").ToString & ";" & drRestrictEnv("Tc").ToString & ";" & drRestrictEnv("EnvType").ToString & "|"
                i += 1
            Next
            Values.Add("RestrictEnvData", EnvData)

            Dim dtNotes As New DataTable
            NoteData = ""
            i = 1
            _drEnvelopeRestrictionNotes = _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
            ' The loop overwrites NoteData on each match, so the last matching row's Notes is
            ' kept. An empty match leaves "".
            For Each _drNotes In _drEnvelopeRestrictionNotes
                NoteData = _drNotes("Notes").ToString
            Next
            Values.Add("EnvRestrictNotes", NoteData)

        End If
        dt.Dispose()
        Return Values
    End Function

    ''' <summary>
    ''' No return type is declared, so this returns Object. The result is either the database scalar
    ''' as returned or the string "0".
    ''' </summary>
    Private Function GetCFH(ByVal Model As String, ByVal Frequency As String, ByVal App As String, ByVal Refrigerant As String)
        Dim CFH As Object
        ' Val turns Frequency into a number ("60" gives 60, text that is not numeric gives 0). The
        ' invariant culture keeps any decimal point as "." in the SQL.
        CFH = DataAccessLayer.clsDataAccessLayer.ExecuteScalar(CommonUtility.clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select CFH From qryCompressors Where Model='" & Replace(Model, "'", "''") & "' and Frequency=" & Val(Frequency).ToString(Globalization.CultureInfo.InvariantCulture) & " and  Application='" & Replace(App, "'", "''") & "' and RefrigerantName='" & Replace(Refrigerant, "'", "''") & "'")
        ' A missing row (Nothing), a DBNull value and an empty string all become "0".
        If CFH Is Nothing OrElse IsDBNull(CFH) Then
            CFH = "0"
        Else
            If CFH.ToString = "" Then
                CFH = "0"
            End If
        End If
        Return CFH
    End Function

    ''' <summary>
    ''' Resets TeString and TcString to "|" first, so repeated calls do not build on earlier
    ''' results.
    ''' </summary>
    Private Sub GetEnvTableData(ByVal Template As String, ByVal Metric As Boolean)
        Dim dtEnv As New DataTable
        Dim drEnv As DataRow
        TeString = "|"
        TcString = "|"
        dtEnv = DataAccessLayer.clsDataAccessLayer.GetDatatable(CommonUtility.clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelope_Table Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(Metric, 1, 0).ToString & " ORDER BY DataOrder")
        ' Te_Tc is compared without regard to case, and rows with any other value are skipped. For
        ' example, rows TE 10, TC 40, TE 20 give TeString "|10|20|" and TcString "|40|". The
        ' tables are keyed by DataOrder as text.
        For Each drEnv In dtEnv.Rows
            If drEnv("Te_Tc").ToString.ToUpper = "TC" Then
                TableEnvTc(drEnv("DataOrder").ToString) = drEnv("Temp").ToString
                TcString = TcString & drEnv("Temp").ToString & "|"
            ElseIf drEnv("Te_Tc").ToString.ToUpper = "TE" Then
                TableEnvTe(drEnv("DataOrder").ToString) = drEnv("Temp").ToString
                TeString = TeString & drEnv("Temp").ToString & "|"
            End If
        Next
    End Sub

    ''' <summary>
    ''' System will choose the best suitable voltage as per input voltage coming from input file. 
    ''' This method rotates on application and returns string which combines Nominal_Voltage_Code-Phase-Freq. Ex . 460-3-60
    ''' </summary>
    Public Function GetVolts(Application As String, Optional strModel As String = "", Optional strRefrigerant As String = "", Optional dtInput As DataTable = Nothing) As String
        Dim r As DataRow
        Dim Volts As String
        Try
            ' When no input row has this application, the first row's phase and frequency are used
            ' with "Error" as the voltage, e.g. "Error-3-60". Callers detect this by the "error"
            ' prefix.
            If dtInput.Select("RT_Application = '" & Replace(Application, "'", "''") & "'").Length = 0 Then
                r = dtInput.Rows(0)
                Volts = "Error" & "-" & r("RT_Phase").ToString.Trim & "-" & r("FC_Frequency").ToString.Trim
                Return Volts
            End If
            ' When several rows match the application, only the first one is used.
            r = dtInput.Select("RT_Application = '" & Replace(Application, "'", "''") & "'")(0)
            ' A blank NominalVoltage also gives an "Error-phase-freq" result instead of a voltage.
            If r("NominalVoltage").ToString.Trim.Length > 0 Then
                Volts = r("NominalVoltage").ToString.Trim & "-" & r("RT_Phase").ToString.Trim & "-" & r("FC_Frequency").ToString.Trim
            Else
                Volts = "Error" & "-" & r("RT_Phase").ToString.Trim & "-" & r("FC_Frequency").ToString.Trim
            End If
            Return Volts
        Catch ex As Exception
            ' Any exception, such as dtInput being Nothing or having no rows, returns a bare
            ' "Error" with no phase or frequency.
            Return "Error"
        End Try
    End Function

    Private Function GetUseVoltCode(dtInput As DataTable) As Object
        Dim Key As String = ""
        Dim Voltagecode As String = GetVolts(InputData.Application, dtInput.Rows(0)("FC_Model").ToString, dtInput.Rows(0)("FC_Refrigerant").ToString, dtInput)
        ' A usable GetVolts result is returned at once, e.g. Model "ABC123K" with "460-3-60" gives
        ' "23K    460-3-60". The rules below run only on an error result.
        If Voltagecode.ToLower.StartsWith("error") Then

        Else
            Return Right(InputData.Model, 3) & "    " & Voltagecode
        End If

        ' The last model character picks a fixed voltage. Any Frequency other than 60 takes the 50
        ' Hz value.
        If Right(Right(InputData.Model, 3), 1) = "K" Or Right(Right(InputData.Model, 3), 1) = "N" Then
            If InputData.Frequency = 60 Then
                Key = Right(InputData.Model, 3) & "    460-3-60"
            Else
                Key = Right(InputData.Model, 3) & "    400-3-50"
            End If
        ElseIf Right(Right(InputData.Model, 3), 1) = "8" Then
            If InputData.Frequency = 60 Then
                Key = Right(InputData.Model, 3) & "    380-3-60"
            Else
                Key = Right(InputData.Model, 3) & "    200-3-50"
            End If
        ElseIf Right(Right(InputData.Model, 3), 1) = "L" Then
            Key = Right(InputData.Model, 3) & "    380/420-3-50"
        ElseIf Right(Right(InputData.Model, 3), 1) = "X" Then
            If InputData.Frequency = 60 Then
                ' For the "X" suffix, the prefix comes from the last three characters of
                ' ApprVoltageCodes, not from the model.
                Key = Right(InputData.ApprVoltageCodes, 3) & "    380-3-60"
            Else
                Key = Right(InputData.ApprVoltageCodes, 3) & "    200-3-50"
            End If
        Else
            Key = Left(Right(InputData.Model, 3) & "    " & CommonUtility.clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(InputData.Model, 3), InputData.Frequency, InputData.Phase, InputData.ProdType), 20)
            ' This line builds Key from InputData's NominalVoltage, Phase and Frequency, replacing
            ' the value set on the line before.
            Key = Right(InputData.Model, 3) & "    " & InputData.NominalVoltage & "-" & InputData.Phase & "-" & InputData.Frequency
        End If
        Return Key
    End Function

    ''' <summary>
    ''' For the K, N and 8 suffixes, the caller's strVoltageValue is placed before a phase that is
    ''' always 3. With the empty default this gives, for example, "23K    -3-60".
    ''' </summary>
    Private Function GetUseVoltCode(Optional strVoltageValue As String = "") As String
        Dim Key As String = ""

        Try

            If Right(Right(InputData.Model, 3), 1) = "K" Or Right(Right(InputData.Model, 3), 1) = "N" Then
                If InputData.Frequency = 60 Then
                    Key = Right(InputData.Model, 3) & "    " & strVoltageValue & "-3-60"
                Else
                    Key = Right(InputData.Model, 3) & "    " & strVoltageValue & "-3-50"
                End If
            ElseIf Right(Right(InputData.Model, 3), 1) = "8" Then
                If InputData.Frequency = 60 Then
                    Key = Right(InputData.Model, 3) & "    " & strVoltageValue & "-3-60"
                Else
                    Key = Right(InputData.Model, 3) & "    " & strVoltageValue & "-3-50"
                End If
            ElseIf Right(Right(InputData.Model, 3), 1) = "L" Then
                Key = Right(InputData.Model, 3) & "    " & "380/420" & "-3-50"
            Else
                Key = Left(Right(InputData.Model, 3) & "    " & CommonUtility.clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(InputData.Model, 3), InputData.Frequency, InputData.Phase, InputData.ProdType), 20)
                Key = Right(InputData.Model, 3) & "    " & InputData.NominalVoltage & "-" & InputData.Phase & "-" & InputData.Frequency
            End If

        Catch ex As Exception
            ' If anything above throws, the key falls back to the model suffix with "460-3-60".
            Key = Right(InputData.Model, 3) & "    " & "460-3-60"
        End Try


        ' A NominalVoltage containing "127" overrides the key from any branch above.
        If InputData.NominalVoltage.Contains("127") Then
            Key = Right(InputData.Model, 3) & "    " & InputData.NominalVoltage & "-" & InputData.Phase & "-" & InputData.Frequency
        End If

        ' A key that contains "error" in any case, such as one built from an "Error"
        ' strVoltageValue, is rebuilt from InputData's NominalVoltage, Phase and Frequency.
        If Key.ToLower.Contains("error") Then
            Key = Right(InputData.Model, 3) & "    " & InputData.NominalVoltage & "-" & InputData.Phase & "-" & InputData.Frequency
        End If

        Return Key
    End Function


End Class
