Option Strict Off
Option Explicit On

' The clsTemplates members that clsPerfdll and clsCalculations call but no other piece declares:
' the remaining *_Sort template lookups, the model-box voltage lines and the envelope test.
Partial Public Class clsTemplates

#Region "Template Data"

    ''' <summary>
    ''' Economized (vapor-injected) medium temperature, application codes EM and EA. Same five-slot
    ''' layout as the other *_Sort methods: 0 template, 1 refrigerant label, 2 product label,
    ''' 3 load text. An unknown product type gives "0" placeholders and a message title.
    ''' </summary>
    Public Function EM_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String

        Select Case Trim(ProdType)
            Case "Z"
                Subtitle = "VALRERIX SCROLL" & ChrW(174)
                Select Case UCase(Trim(Refrigerant))
                    Case "404A", "507"
                        Title = "HFC-" & Refrigerant
                        Template = "EM_404A_Scroll"
                    Case "407A", "407C", "407F", "448A", "449A"
                        Title = IIf(UCase(Trim(Refrigerant)).StartsWith("44"), "HFO-", "HFC-") & Refrigerant
                        Template = "EM_407A_Scroll"
                    Case "22"
                        Title = "HCFC-" & Refrigerant
                        Template = "EM_22_Scroll"
                End Select
            Case "D"
                Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A", "507"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Template = "EM_404A_Discus"
                    Case "22"
                        Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                        Template = "EM_22_Discus"
                End Select
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle
        EM_Sort = ReturnData
    End Function

    ''' <summary>
    ''' Extra-low temperature, application code XL. Two-stage semi-hermetic models pick the
    ''' two-stage template; the subcooled flag wins when both flags are "Yes" or "Y".
    ''' </summary>
    Public Function XL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal Model As String) As String()
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String
        Dim strRef As String = UCase(Trim(Refrigerant))

        Select Case Trim(ProdType)
            Case "S"
                Subtitle = "COMPRESSOR"
                Select Case strRef
                    Case "22", "404A", "507"
                        Title = "COPELAMETIC" & ChrW(174) & IIf(strRef = "22", "  HCFC-", "  HFC-") & Refrigerant
                        Template = "XL_" & IIf(strRef = "22", "22", "404A") & "_Semi-Herm"
                        If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                            Template &= "_2St_SC"
                        ElseIf Trim(TwoStg) = "Yes" Or Trim(TwoStg) = "Y" Then
                            Template &= "_2St"
                        End If
                End Select
            Case "Z"
                Subtitle = "VALRERIX SCROLL" & ChrW(174)
                Select Case strRef
                    Case "404A", "507", "448A", "449A"
                        Title = IIf(strRef.StartsWith("44"), "HFO-", "HFC-") & Refrigerant
                        Template = "XL_404A_Scroll"
                End Select
            Case "D"
                Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                Select Case strRef
                    Case "404A", "507"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Template = "XL_404A_Discus"
                End Select
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle
        XL_Sort = ReturnData
    End Function

    ''' <summary>
    ''' Medium temperature subcritical CO2, application code MC.
    ''' </summary>
    Public Function MC_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        MC_Sort = CO2_Sort("MC", ProdType, Refrigerant)
    End Function

    ''' <summary>
    ''' Low temperature subcritical CO2, application code LC.
    ''' </summary>
    Public Function LC_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        LC_Sort = CO2_Sort("LC", ProdType, Refrigerant)
    End Function

    ''' <summary>
    ''' CO2 cascade (low stage under a cascade condenser), application code CY.
    ''' </summary>
    Public Function CY_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        CY_Sort = CO2_Sort("CY", ProdType, Refrigerant)
    End Function

    ''' <summary>
    ''' Shared body of MC_Sort, LC_Sort and CY_Sort: the application code prefixes the template,
    ''' "744" (with or without R) is the only refrigerant, Discus and scroll families.
    ''' </summary>
    Private Function CO2_Sort(ByVal AppCode As String, ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String

        Select Case Trim(ProdType)
            Case "D", "Z"
                If UCase(Trim(Refrigerant)).Replace("R", "").Replace("-", "") = "744" Then
                    Title = "R-744"
                    If Trim(ProdType) = "D" Then
                        Subtitle = "Semi-Hermetic "
                        Template = AppCode & "_744_Discus"
                    Else
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        Template = AppCode & "_744_Scroll"
                    End If
                End If
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle
        Return ReturnData
    End Function

    ''' <summary>
    ''' Application codes O4 and O5 (scroll and Discus with demand cooling or booster duty).
    ''' Booster is tested before DemCool, as in LT_Sort, and only exact "Yes" or "Y" count.
    ''' </summary>
    Public Function OX_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Booster As String, ByVal DemCool As String, ByVal Model As String, ByVal TwoStgwSC As String, ByVal TwoStg As String) As String()
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String
        Dim strRef As String = UCase(Trim(Refrigerant))
        Dim strRefTemplate As String

        Select Case strRef
            Case "22"
                strRefTemplate = "22"
            Case "404A", "507"
                strRefTemplate = "404A"
            Case "407A", "407C", "407F", "448A", "449A"
                strRefTemplate = "407A"
        End Select

        Select Case Trim(ProdType)
            Case "D", "Z"
                If strRefTemplate <> "" Then
                    Title = IIf(strRef = "22", "HCFC-", IIf(strRef.StartsWith("44"), "HFO-", "HFC-")) & Refrigerant
                    If Trim(ProdType) = "D" Then
                        Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                        Template = "OX_" & strRefTemplate & "_Discus"
                    Else
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        Template = "OX_" & strRefTemplate & "_Scroll"
                    End If
                    If Trim(Booster) = "Yes" Or Trim(Booster) = "Y" Then
                        Template &= "_Booster"
                    ElseIf Trim(DemCool) = "Yes" Or Trim(DemCool) = "Y" Then
                        Template &= "_DemCool"
                    End If
                End If
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle
        OX_Sort = ReturnData
    End Function

    ''' <summary>
    ''' Valtemex variable-speed screw, application codes V1 to V5. The digit of the code names the
    ''' template, as "1V_22_SHValtemex" does in MT_Sort; the refrigerant appears only in the title.
    ''' </summary>
    Public Function VX_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String

        Select Case Trim(ProdType)
            Case "V"
                Select Case Application
                    Case "V1", "V2", "V3", "V4", "V5"
                        Title = "Valtemex" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = Mid(Application, 2, 1) & "V_22_SHValtemex"
                End Select
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle
        VX_Sort = ReturnData
    End Function

    ''' <summary>
    ''' High-temperature low-condensing (HL) scroll: "HL_134a_Scroll" is the template HT_Sort also
    ''' picks for ZS/ZF 134a models.
    ''' </summary>
    Public Function HL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String

        Select Case Trim(ProdType)
            Case "Z"
                Subtitle = "VALRERIX SCROLL" & ChrW(174)
                Select Case UCase(Trim(Refrigerant))
                    Case "134A", "513A", "450A"
                        Title = IIf(UCase(Trim(Refrigerant)) = "134A", "HFC-", "HFO-") & Refrigerant
                        Template = "HL_134a_Scroll"
                    Case "22"
                        Title = "HCFC-" & Refrigerant
                        Template = "HL_22_Scroll"
                    Case "407C"
                        Title = "HFC-" & Refrigerant
                        Template = "HL_407C_Scroll"
                End Select
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle
        HL_Sort = ReturnData
    End Function

    ''' <summary>
    ''' Template array for an application code SelectTemplate does not know: "0" placeholders and
    ''' a message title, the same shape as an unknown product type in the *_Sort methods.
    ''' </summary>
    Public Function myErrorFunction() As String()
        Dim ReturnData(4) As String
        ReturnData(0) = "0"
        ReturnData(1) = "The Application does not exist."
        ReturnData(2) = "0"
        ReturnData(3) = "0"
        myErrorFunction = ReturnData
    End Function

    ''' <summary>
    ''' True for a Specter scroll: a model whose stem starts "ZSP" (any case). AC_Sort tests it
    ''' before its other 134a model rules.
    ''' </summary>
    Public Function CheckForSpecter(ByVal Model As String) As Boolean
        Return Model.Trim.ToUpper.StartsWith("ZSP")
    End Function

#End Region

#Region "Voltage box"

    ''' <summary>
    ''' Voltage lines of the rating sheet's model box. AllVoltages holds the approved three-letter
    ''' codes separated by one character (e.g. "TF5,TFD"). Element 0 is the count n of codes with a
    ''' known text (-1 when none), element 1 the text of the model's own code (UseVoltCode, or the
    ''' last three characters of Model), or "tested volts-phase-hertz" when that code is unknown;
    ''' then each code and its text from DetermineVoltageValue_, so elements 0 to 2n+1 are filled.
    ''' </summary>
    Public Function ModelBoxVoltageValues(ByVal AllVoltages As String, ByVal Phase As String, ByVal ProdType As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal Model As String, ByVal UseVoltCode As String) As String()
        Dim strCodes() As String
        Dim strText As String
        Dim strValues As New List(Of String)
        Dim intCount As Integer = 0

        strCodes = CStr(If(AllVoltages, "")).Split(New Char() {","c, ";"c, " "c, "/"c, "|"c, "-"c, "."c}, StringSplitOptions.RemoveEmptyEntries)
        For Each strCode As String In strCodes
            strText = DetermineVoltageValue_(Trim(strCode), Trim(Frequency), Trim(Phase), ProdType)
            If strText IsNot Nothing AndAlso strText <> "Error Voltage Not Found" Then
                strValues.Add(Trim(strCode))
                strValues.Add(strText)
                intCount += 1
            End If
        Next

        If intCount = 0 Then Return New String() {"-1"}

        If (UseVoltCode & "") = "" And Model IsNot Nothing Then UseVoltCode = Right(Trim(Model), 3)
        strText = DetermineVoltageValue_(Trim(UseVoltCode & ""), Trim(Frequency), Trim(Phase), ProdType)
        If strText Is Nothing OrElse strText = "Error Voltage Not Found" Then
            strText = CStr(TestedVolts) & "-" & Trim(Phase) & "-" & Trim(Frequency)
        End If
        strValues.Insert(0, strText)
        strValues.Insert(0, CStr(intCount))
        Return strValues.ToArray()
    End Function

#End Region

#Region "Envelope"

    ''' <summary>
    ''' Envelope test: 1 when (Te, Tc) lies outside the polygon of EnvString, 0 when inside.
    ''' EnvString is "|n;Te;Tc;EnvType|...|". EnvType 0 points are the lower edge in DataOrder and
    ''' EnvType 1 points the upper edge, taken in reverse, so together they run once round the
    ''' outline (as clsCompressorSelector.GetEnvelopeCorners joins them). EnvRestrictFlag 0 tests
    ''' the operating envelope, whose edge counts as inside; 1 tests a restricted zone, whose edge
    ''' counts as outside it. An envelope of fewer than three points ("|") sets no limit: 0.
    ''' </summary>
    Public Function outsideEnv_(ByVal Te As Double, ByVal Tc As Double, ByVal EnvRestrictFlag As Single, ByVal EnvString As String) As Single
        Dim lstLower As New List(Of Double())
        Dim lstUpper As New List(Of Double())
        Dim strFields() As String
        Dim blnInside As Boolean = False
        Dim i As Integer
        Dim j As Integer

        For Each strPoint As String In CStr(If(EnvString, "")).Split("|"c)
            strFields = strPoint.Split(";"c)
            If strFields.Length >= 3 AndAlso IsNumeric(strFields(1)) AndAlso IsNumeric(strFields(2)) Then
                If strFields.Length >= 4 AndAlso Trim(strFields(3)) = "1" Then
                    lstUpper.Add(New Double() {CDbl(strFields(1)), CDbl(strFields(2))})
                Else
                    lstLower.Add(New Double() {CDbl(strFields(1)), CDbl(strFields(2))})
                End If
            End If
        Next
        lstUpper.Reverse()
        lstLower.AddRange(lstUpper)
        If lstLower.Count < 3 Then Return 0

        j = lstLower.Count - 1
        For i = 0 To lstLower.Count - 1
            Dim dblTe1 As Double = lstLower(j)(0), dblTc1 As Double = lstLower(j)(1)
            Dim dblTe2 As Double = lstLower(i)(0), dblTc2 As Double = lstLower(i)(1)
            ' On an edge: collinear and within the segment's box.
            If Math.Abs((dblTe2 - dblTe1) * (Tc - dblTc1) - (dblTc2 - dblTc1) * (Te - dblTe1)) < 0.000001 And
               Te >= Math.Min(dblTe1, dblTe2) And Te <= Math.Max(dblTe1, dblTe2) And
               Tc >= Math.Min(dblTc1, dblTc2) And Tc <= Math.Max(dblTc1, dblTc2) Then
                Return IIf(EnvRestrictFlag = 1, 1, 0)
            End If
            ' Ray cast along +Te.
            If (dblTc1 > Tc) <> (dblTc2 > Tc) Then
                If Te < dblTe1 + (Tc - dblTc1) * (dblTe2 - dblTe1) / (dblTc2 - dblTc1) Then blnInside = Not blnInside
            End If
            j = i
        Next
        Return IIf(blnInside, 0, 1)
    End Function

#End Region

End Class
