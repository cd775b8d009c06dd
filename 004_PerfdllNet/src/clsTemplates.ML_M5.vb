' Chooses a performance template name and its display labels from a product type, a refrigerant
' and a model number, with one method for Mid Load templates and one for M5 templates. Each method
' matches only product type "Z", then picks by refrigerant and sometimes by model prefix. Each
' returns its result as an array: template name, refrigerant label, manufacturer label, and a
' fourth field. Any other product type gives "0" entries with a message in the refrigerant slot.
Partial Public Class clsTemplates

#Region "Method: ML_Sort Method"

    ''' <summary>
    ''' Usage: ML_Sort, returns the Mid Load Template
    ''' </summary>
    ''' <returns>string array of the returned information.</returns>
    Public Function ML_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Dim SubRef As String
        Dim SubMan As String
        Dim SubPon As String
        Dim Template As String
        ' Declares indices 0 to 4, so the returned array holds five elements and index 4 stays
        ' Nothing.
        Dim A(4) As String

        ' The product type is trimmed but not uppercased, so "z" goes to the Case Else branch.
        Select Case Trim(ProdType)

            Case Is = "Z"
                ' Matching ignores case and padding, but the labels below join the raw argument,
                ' so " 134a" matches yet gives "HFC- 134a".
                Select Case UCase(Trim(Refrigerant))

                    Case Is = "22"
                        SubRef = "HCFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        ' Only the first four model characters count, uppercased, so "zf34K4E"
                        ' picks the ZFBKVE template.
                        If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                            Template = "ML_22_Scroll_ZFBKVE"
                        Else
                            Template = "ML_22_Scroll"
                        End If

                    ' With no Case Else here, an unlisted refrigerant leaves the template and
                    ' labels as Nothing in the returned array.
                    Case Is = "404A", "507"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                            Template = "ML_404A_Scroll_ZFBKVE"
                        Else
                            Template = "MT_404A_Scroll"
                        End If

                    Case Is = "407A", "407F"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        Template = "ML_407A_Scroll_ZFBKVE"

                    Case Is = "407C"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        Template = "ML_407C_Scroll_ZFBKVE"

                    Case Is = "134A"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        Template = "ML_134a_Scroll"
                End Select

            ' The message takes the refrigerant slot, so callers can detect this case by the "0"
            ' template.
            Case Else
                Template = "0"
                SubRef = "The Product Type " & Trim(ProdType) & " does not exist."
                SubMan = "0"
                SubPon = "0"
        End Select

        ' In ML_Sort, SubPon is set only on this path, so for type "Z" the fourth element is
        ' Nothing.
        A(0) = Template
        A(1) = SubRef
        A(2) = SubMan
        A(3) = SubPon
        ML_Sort = A
    End Function


#End Region

#Region "Method: M5_Sort Method"

    ''' <summary>
    ''' Usage: M5_Sort, returns the M5 template
    ''' </summary>
    ''' <returns>string array type</returns>
    Public Function M5_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Dim SubRef As String
        Dim SubMan As String
        Dim SubPon As String
        Dim Template As String
        Dim A(4) As String
        ' Set before matching, so every "Z" result carries "50% LOADED" in the fourth element.
        SubPon = "50% LOADED"

        Select Case Trim(ProdType)

            Case Is = "Z"
                Select Case UCase(Trim(Refrigerant))

                    Case Is = "404A", "507"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        Template = "M5_404A_Scroll"

                    Case Is = "134A"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        Template = "MT_134a_Scroll_ZMD"

                    Case Is = "410A"
                        SubRef = "HFC-" & Refrigerant
                        SubMan = "VALRERIX SCROLL®"
                        ' Compares the first five characters, so "ZBD78KCE" also gets the ZBD69
                        ' template.
                        If UCase(Mid(Model, 1, 5)) = "ZBD69" Or UCase(Mid(Model, 1, 5)) = "ZBD78" Then
                            Template = "M5_410a_Scroll_ZBD69"
                        Else
                            Template = "M5_410A_Scroll"
                        End If

                End Select

            ' Replaces the preset "50% LOADED" with "0".
            Case Else
                Template = "0"
                SubRef = "The Product Type " & Trim(ProdType) & " does not exist."
                SubMan = "0"
                SubPon = "0"
        End Select

        A(0) = Template
        A(1) = SubRef
        A(2) = SubMan
        A(3) = SubPon
        M5_Sort = A
    End Function

#End Region

End Class
