' Turns one comma-separated rating record into the shared InputData and CC state of
' PerformanceData, then uses that state to fetch a report template and envelope data. The steps
' run in a fixed order: a quote-aware split fills the positional Data array, the fields are
' converted and copied into InputData, the refrigerant is set on the shared performance object,
' and only then is SelectTemplate called. The pipe-delimited template it returns is read twice,
' once by Split for report attributes and once by three token passes for its code, scroll entries
' and values. The template code then keys the envelope lookups.
Option Explicit On
Imports CommonUtility
Partial Public Class PerformanceData

    ''' <summary>
    ''' Parses one comma-separated rating record into the shared InputData and CC, picks a report
    ''' template and loads the envelope limits. Fields are read by fixed position, so a record needs
    ''' at least 90 fields (0 to 89) and at most 101, the size of Data. Any conversion or index
    ''' failure goes to the Catch, which logs it and passes it on to the caller.
    ''' </summary>
    Private Sub Performance_FromCPIDRate(ByVal strCommand As String)
        Try

            ' Each coefficient set uses slots 0 to 9, read from ten consecutive record fields;
            ' slot 10 stays zero and is not written into the strings built below.
            Dim tCcoeff(10) As Double
            Dim tPcoeff(10) As Double
            Dim tIcoeff(10) As Double
            Dim tMcoeff(10) As Double

            ' Scroll entries and values are stored from slot 1 up and slot 0 stays empty, so at
            ' most 21 of each fit before an index error.
            Dim arrScrolls(21) As String
            Dim arrValues(21) As String
            Dim Data(100) As Object
            Dim TokenString As String
            Dim Index, Index1, Token As Integer
            Dim CharIndex As Long
            Dim ScrollCount As Integer
            Dim TemplateName As String
            Dim Template As String
            Dim arrTemplate() As String
            Dim CommaFound As Boolean
            Dim QuoteFound As Boolean
            Dim CommaBetweenQuotesFound As Boolean
            Dim Str As String
            Dim item, Pubcode As String
            Dim strCoeff, strType1, strType2 As String
            Dim DefaultZoneEnd As String

            Token = 0
            Index = 0
            ScrollCount = 0
            QuoteFound = False
            CommaFound = False
            CommaBetweenQuotesFound = False
            ' The added comma closes the last field; without it the final field would stay in Str
            ' and never reach Data.
            strCommand = strCommand & ","

            Str = ""
            ' The quote flags are reset by the comma right after a closing quote, which is
            ' skipped, so every quoted field keeps its embedded commas.
            For CharIndex = 1 To Len(strCommand)
                If Mid(strCommand, CharIndex, 1) = "," Or Mid(strCommand, CharIndex, 1) = Chr(34) Then
                    ' Example: A,"x,y",B gives Data(0)=A, Data(1)=x,y and Data(2)=B. An opening
                    ' quote also clears Str, so any text between the comma and the quote is
                    ' dropped.
                    If Mid(strCommand, CharIndex, 1) = Chr(34) And QuoteFound = False Then
                        QuoteFound = True
                        Str = ""
                    ElseIf Mid(strCommand, CharIndex, 1) = Chr(34) And CommaFound = False Then
                        CommaFound = True
                        Data(Token) = Str
                        Token = Token + 1
                        Str = ""
                    ElseIf QuoteFound = True And CommaFound = False Then
                        Str = Str & Mid(strCommand, CharIndex, 1)
                    ElseIf CommaFound = True And CommaBetweenQuotesFound = False Then
                        QuoteFound = False
                        CommaFound = False
                    Else
                        ' An unquoted comma ends a plain field; an empty field stores an empty
                        ' string, which CDbl or CDec below rejects wherever that position is
                        ' numeric.
                        Data(Token) = Str
                        Debug.Print(CStr(Token) & "  " & Data(Token))
                        Token = Token + 1
                        Str = ""

                    End If
                Else
                    Str = Str & Mid(strCommand, CharIndex, 1)
                End If
            Next CharIndex
            ' Fields 26 to 65 are four runs of ten numbers in the order capacity, power, current
            ' and MF. CDbl makes each one numeric, so text in any of them fails the whole record.
            tCcoeff(0) = CDbl(Data(26))
            tCcoeff(1) = CDbl(Data(27))
            tCcoeff(2) = CDbl(Data(28))
            tCcoeff(3) = CDbl(Data(29))
            tCcoeff(4) = CDbl(Data(30))
            tCcoeff(5) = CDbl(Data(31))
            tCcoeff(6) = CDbl(Data(32))
            tCcoeff(7) = CDbl(Data(33))
            tCcoeff(8) = CDbl(Data(34))
            tCcoeff(9) = CDbl(Data(35))

            tPcoeff(0) = CDbl(Data(36))
            tPcoeff(1) = CDbl(Data(37))
            tPcoeff(2) = CDbl(Data(38))
            tPcoeff(3) = CDbl(Data(39))
            tPcoeff(4) = CDbl(Data(40))
            tPcoeff(5) = CDbl(Data(41))
            tPcoeff(6) = CDbl(Data(42))
            tPcoeff(7) = CDbl(Data(43))
            tPcoeff(8) = CDbl(Data(44))
            tPcoeff(9) = CDbl(Data(45))

            tIcoeff(0) = CDbl(Data(46))
            tIcoeff(1) = CDbl(Data(47))
            tIcoeff(2) = CDbl(Data(48))
            tIcoeff(3) = CDbl(Data(49))
            tIcoeff(4) = CDbl(Data(50))
            tIcoeff(5) = CDbl(Data(51))
            tIcoeff(6) = CDbl(Data(52))
            tIcoeff(7) = CDbl(Data(53))
            tIcoeff(8) = CDbl(Data(54))
            tIcoeff(9) = CDbl(Data(55))


            tMcoeff(0) = CDbl(Data(56))
            tMcoeff(1) = CDbl(Data(57))
            tMcoeff(2) = CDbl(Data(58))
            tMcoeff(3) = CDbl(Data(59))
            tMcoeff(4) = CDbl(Data(60))
            tMcoeff(5) = CDbl(Data(61))
            tMcoeff(6) = CDbl(Data(62))
            tMcoeff(7) = CDbl(Data(63))
            tMcoeff(8) = CDbl(Data(64))
            tMcoeff(9) = CDbl(Data(65))


            ' Field 88 only matters when it is exactly Y, which selects the fixed template path
            ' below.
            InputData.Accuracy = CDec(Data(87))
            TemplateName = CStr(Data(88))
            InputData.PubCode = UCase(Data(3))
            InputData.RoundingMethod = CInt(Data(89))



            ' CC is class-level state, filled from fields 67 to 76 as text with no conversion.
            CC(0) = CStr(Data(67))
            CC(1) = CStr(Data(68))
            CC(2) = CStr(Data(69))
            CC(3) = CStr(Data(70))
            CC(4) = CStr(Data(71))
            CC(5) = CStr(Data(72))
            CC(6) = CStr(Data(73))
            CC(7) = CStr(Data(74))
            CC(8) = CStr(Data(75))
            CC(9) = CStr(Data(76))

            ' Each string starts and ends with a pipe and is rebuilt from the parsed Double, so
            ' record values 1.50, 0 and 2 come out as |1.5|0|2|... rather than as typed.
            InputData.CapacityCoeff = "|" & CStr(tCcoeff(0)) & "|" & CStr(tCcoeff(1)) & "|" & CStr(tCcoeff(2)) & "|" & CStr(tCcoeff(3)) & "|" & CStr(tCcoeff(4)) & "|" & CStr(tCcoeff(5)) & "|" & CStr(tCcoeff(6)) & "|" & CStr(tCcoeff(7)) & "|" & CStr(tCcoeff(8)) & "|" & CStr(tCcoeff(9)) & "|"
            InputData.PowerCoeff = "|" & CStr(tPcoeff(0)) & "|" & CStr(tPcoeff(1)) & "|" & CStr(tPcoeff(2)) & "|" & CStr(tPcoeff(3)) & "|" & CStr(tPcoeff(4)) & "|" & CStr(tPcoeff(5)) & "|" & CStr(tPcoeff(6)) & "|" & CStr(tPcoeff(7)) & "|" & CStr(tPcoeff(8)) & "|" & CStr(tPcoeff(9)) & "|"
            InputData.CurrentCoeff = "|" & CStr(tIcoeff(0)) & "|" & CStr(tIcoeff(1)) & "|" & CStr(tIcoeff(2)) & "|" & CStr(tIcoeff(3)) & "|" & CStr(tIcoeff(4)) & "|" & CStr(tIcoeff(5)) & "|" & CStr(tIcoeff(6)) & "|" & CStr(tIcoeff(7)) & "|" & CStr(tIcoeff(8)) & "|" & CStr(tIcoeff(9)) & "|"
            InputData.MFCoeff = "|" & CStr(tMcoeff(0)) & "|" & CStr(tMcoeff(1)) & "|" & CStr(tMcoeff(2)) & "|" & CStr(tMcoeff(3)) & "|" & CStr(tMcoeff(4)) & "|" & CStr(tMcoeff(5)) & "|" & CStr(tMcoeff(6)) & "|" & CStr(tMcoeff(7)) & "|" & CStr(tMcoeff(8)) & "|" & CStr(tMcoeff(9)) & "|"

            InputData.ConstSuperHeat = UCase(Trim(CStr(Data(14))))
            InputData.ConstRG = UCase(Trim(CStr(Data(16))))

            InputData.SC_File = CDec(Data(12))
            InputData.RG_File = CDec(Data(15))
            InputData.SH_File = CDec(Data(13))

            InputData.Refrigerant = CStr(Data(11))
            InputData.Model = CStr(Data(2))
            InputData.Frequency = CInt(Data(9))
            InputData.RatingRefNo = CStr(Data(0))
            InputData.ProdType = Trim(CStr(Data(5)))
            InputData.Booster = CStr(Data(23))
            InputData.DemCool = CStr(Data(22))
            InputData.TwoStgwSC = CStr(Data(25))
            InputData.TwoStg = CStr(Data(24))
            InputData.Ambient = CDec(Data(21))
            InputData.Phase = CDec(Data(10))
            InputData.MidDew = CStr(Data(66))
            InputData.PubPerfNo = CStr(Data(4))
            InputData.TestedVolts = CDec(Data(8))
            ' The nominal voltage has no field of its own; it is the tested voltage converted back
            ' to text.
            InputData.NominalVoltage = CStr(InputData.TestedVolts)
            InputData.ProdType = Trim(CStr(Data(5)))
            InputData.Application = CStr(Data(6))
            ' Field 7 of the record is overwritten with the last three characters of the trimmed
            ' model, so model ABC-TF5 gives TF5; the non-Y SelectTemplate call passes this value
            ' as two of its arguments.
            Data(7) = (Right(Trim(InputData.Model), 3))
            ' Hyphens are removed first, so R-22 is set as R22, and this happens before
            ' SelectTemplate and the envelope reads.
            clsCommonUtility.objPerfDll.SetRefrigerant(InputData.Refrigerant.Replace("-", ""))
            ' Only these eight exact, case-sensitive codes set EVIFlag; any other code, lower case
            ' included, clears it.
            If InputData.Application = "LV" Or InputData.Application = "MV" Or InputData.Application = "HV" _
               Or InputData.Application = "MM" Or InputData.Application = "LM" Or InputData.Application = "HI" _
               Or InputData.Application = "HE" Or InputData.Application = "AE" Then
                InputData.EVIFlag = True
            Else
                InputData.EVIFlag = False
            End If

            ' On the Y path, AC maps to CA, LD or LT to CL and MD or MT to CM, and other codes
            ' pass through unchanged.
            If TemplateName = "Y" Then
                Select Case InputData.Application
                    Case "AC"
                        InputData.Application = "CA"
                    Case "LD", "LT"
                        InputData.Application = "CL"
                    Case "MD", "MT"
                        InputData.Application = "CM"
                End Select

            End If


            If TemplateName = "Y" Then
                ' The Y path ignores the record's voltage code, phase, volts and frequency and
                ' passes TF5, phase 3, 230 and 60 instead.
                Template = clsCommonUtility.objPerfDll.SelectTemplate(InputData.Application, InputData.ProdType, CStr(Data(11)), CStr(Data(2)), InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, "TF5", CStr(3), 230, CStr(60), "TF5")
            Else
                ' Data(6) equals InputData.Application here because no remapping ran on this path.
                ' The frequency goes through CInt first, so 60.0 is passed as 60.
                Template = clsCommonUtility.objPerfDll.SelectTemplate(CStr(Data(6)), InputData.ProdType, CStr(Data(11)), CStr(Data(2)), InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, CStr(Trim(Data(7))), CStr(Data(10)), CDbl(InputData.TestedVolts), CStr(CInt(Data(9))), CStr(Trim(Data(7))))

            End If
            ' Elements 2, 3 and 7 are read, so the template must split into at least eight parts;
            ' fewer raise an index error that is caught below.
            arrTemplate = Template.Split("|"c)

            InputData.ReportAtrributeScroll = arrTemplate(3)
            InputData.ReportAttributeRefirgerant = arrTemplate(2)
            ' The voltage code comes from the last part holding a hyphen and the model text after
            ' its last hyphen. For example, model X-TF5 and part "208/230-3-60 TF5" give "TF5
            ' 208/230-3-60". A model with no hyphen uses the whole model as that text.
            For Each item1 As String In arrTemplate
                If item1.Contains(InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1)) = True And item1.Contains("-") = True Then
                    InputData.ReportAttributeVoltCode = InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1) & "   " & item1.Split(" "c).GetValue(0).ToString
                End If
            Next
            If arrTemplate(7).Trim = "TA5" Then
                InputData.ReportAttributeVoltCode = "200/230-3-60       -TA5"
            End If
            ' All three passes share one scheme: each token is collected with its leading pipe,
            ' and the next pipe emits it without that first character.
            Pubcode = ""
            Index = 0
            TokenString = ""
            ' Starting at -1 numbers the first token 0. Tokens 0 to 5 go to Pubcode, strCoeff,
            ' strType1, strType2, Index1 and DefaultZoneEnd, and the loop stops on the pipe after
            ' the sixth token with Index left there; Index1 must be integer text or CInt throws.
            ScrollCount = -1
            Do While Index < Len(Template)
                Index = Index + 1
                If Mid(Template, Index, 1) = "|" Then
                    If Not Len(TokenString) = 0 Then
                        ScrollCount = ScrollCount + 1
                        item = Right(TokenString, Len(TokenString) - 1)
                        If ScrollCount = 0 Then Pubcode = item
                        If ScrollCount = 1 Then strCoeff = item
                        If ScrollCount = 2 Then strType1 = item
                        If ScrollCount = 3 Then strType2 = item
                        If ScrollCount = 4 Then Index1 = CInt(item)
                        If ScrollCount = 5 Then DefaultZoneEnd = item : Exit Do
                        TokenString = ""
                    End If
                End If
                TokenString = TokenString & Mid(Template, Index, 1)
            Loop

            ' The text after that pipe gets a new leading pipe so the next pass starts the same
            ' way; |P|C|T1|T2|2|Z|s1|s2|v1|v2| leaves |s1|s2|v1|v2|.
            Template = "|" & Right(Template, Len(Template) - Index)

            Index = 0
            ScrollCount = 0
            TokenString = ""

            ' This pass reads exactly Index1 tokens, so with 2 the example gives s1 and s2 and
            ' leaves |v1|v2|. If Index1 is 0 or exceeds the tokens left, the pass runs to the end
            ' and the values pass gets nothing.
            Do While Index < Len(Template)
                Index = Index + 1
                If Mid(Template, Index, 1) = "|" Then
                    If Not Len(TokenString) = 0 Then
                        ScrollCount = ScrollCount + 1
                        item = Right(TokenString, Len(TokenString) - 1)
                        arrScrolls(ScrollCount) = (item)
                        If ScrollCount = Index1 Then Exit Do
                        TokenString = ""
                    End If
                End If
                TokenString = TokenString & Mid(Template, Index, 1)
            Loop

            Template = "|" & Right(Template, Len(Template) - Index)
            Index = 0
            ScrollCount = 0
            TokenString = ""

            ' Every remaining token goes into arrValues from slot 1; a final value counts only if
            ' a pipe follows it, since nothing is stored after the last character.
            Do While Index < Len(Template)
                Index = Index + 1
                If Mid(Template, Index, 1) = "|" Then
                    If Not Len(TokenString) = 0 Then
                        ScrollCount = ScrollCount + 1
                        item = Right(TokenString, Len(TokenString) - 1)
                        arrValues(ScrollCount) = (item)
                        TokenString = ""
                    End If
                End If
                TokenString = TokenString & Mid(Template, Index, 1)
            Loop
            ' The template code is the first template token, not the pub code read from field 3.
            InputData.Template = Pubcode

            ' Both reads pass True unless the unit is Imperial; GetEnvData's result is read by
            ' key.
            GetEnvTableData(Pubcode, CBool(IIf(clsCommonUtility.Unit = EnumUnit.Imperial, False, True)))
            InputData.EnvString = GetEnvData(Pubcode, CBool(IIf(clsCommonUtility.Unit = EnumUnit.Imperial, False, True)), Nothing, Nothing, Nothing)("EnvData")

            ' These reads take the metric flag from UseMetric instead of the unit setting, and a
            ' result of exactly one pipe means no restriction.
            InputData.RestrictEnvString = GetEnvData(Pubcode, clsCommonUtility.UseMetric, Nothing, Nothing, Nothing)("RestrictEnvData")
            If InputData.RestrictEnvString = "|" Then
                InputData.EnvRestrictFlag = False
            Else
                InputData.EnvRestrictFlag = True
            End If

            ' Notes are fetched with a further call only when a restriction exists; otherwise
            ' EnvRestrictNotes keeps its earlier value.
            If InputData.EnvRestrictFlag = True Then
                InputData.EnvRestrictNotes = GetEnvData(Pubcode, clsCommonUtility.UseMetric, Nothing, Nothing, Nothing)("EnvRestrictNotes")
            End If


        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its stack trace, so callers see where
            ' the failing conversion happened.
            ErrorManager.clsErrorHandler.LogError(ex)
            Throw
        End Try
    End Sub

End Class
