' Maps a compressor's product type, refrigerant, model code and, for HT_Sort, an application code
' to a report template name and two label lines, returned as a string array. HT_Sort first derives
' a load caption from the application code. It then branches on the trimmed product-type letter
' and on the trimmed, upper-cased refrigerant, and narrows the template by model-code prefixes or
' by characters at fixed positions. LL_Sort follows the same pattern for one family, with no
' application code and a third line slot in place of the caption. The two functions share no
' state, can be called in any order, and build a new array on each call.
Option Strict Off
Option Explicit On

Partial Public Class clsTemplates

    '    **************************************************************************************************************
    '                                        Select Template Procedure
    '                                             - Valrerix HT
    '    **************************************************************************************************************
    Public Function HT_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String,
                            ByVal Application As String) As String()

        ' Declared with upper bound 4, so the array has five slots; only slots 0 to 3 are filled
        ' below, and slot 4 is returned as Nothing.
        Dim TempArray(4) As String
        Dim ProdFamily As String
        ' Stays Nothing unless Application is H5, H3 or H7 or the product type is unknown, so the
        ' scroll codes HV, HG, HD and HW return no caption.
        Dim Temperature As String

        Dim GroupName As String
        Dim Line1 As String
        Dim Line2 As String
        Dim TemplateName As String



        ' These are exact, case-sensitive matches, so "h5" or " H5" sets no caption. Application
        ' is read again inside the families to pick templates, so one code can both set the
        ' caption and steer the choice: H3 with a discus 22 model gives "33% UNLOADED" and
        ' HT_22_Discus_25.
        If Application = "H5" Then Temperature = "50% LOADED"
        If Application = "H3" Then Temperature = "33% UNLOADED"
        If Application = "H7" Then Temperature = "75% UNLOADED"
        ' Trimmed but not upper-cased, so a lower-case letter such as "z" falls to Case Else and
        ' is reported as a product type that does not exist.
        ProdFamily = Trim(ProdType)
        Select Case ProdFamily

            Case "A"

                ' Refrigerant is trimmed and upper-cased only for matching, so "134a" hits "134A".
                ' The label lines concatenate the raw value, which gives "DORVINO®  HFC-134a". A
                ' refrigerant with no Case here leaves slots 0 to 2 Nothing, not the "0" values
                ' used for an unknown family.
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Line1 = "DORVINO®  HCFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_22_Aspera"
                    Case "134A"
                        Line1 = "DORVINO®  HFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_134a_Aspera"
                    Case "450A"
                        Line1 = "VALRERIX®  HFO-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_450A_Aspera"
                    Case "513A"
                        Line1 = "VALRERIX®  HFO-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        ' Model.ToUpper is an instance call, so a Nothing model raises a
                        ' NullReferenceException on this path. A model starting with "ARE" in any
                        ' letter case gets the 513A hermetic template, and every other 513A model
                        ' shares the 134a template.
                        If Model.ToUpper.StartsWith("ARE") Then

                            TemplateName = "HT_513A_Hermetic"
                        Else
                            TemplateName = "HT_134a_Aspera"
                        End If

                    Case Else

                End Select

                '-------------------------------------------------------------------------------------------------------

            Case "B"

                ' Only 134A is recognised for this family, and it maps to the MT_134a_Screw
                ' template; any other refrigerant leaves slots 0 to 2 Nothing.
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        Line1 = "VALRERIX®  HFC-" & Refrigerant
                        Line2 = "SCREW COMPRESSOR"
                        TemplateName = "MT_134a_Screw"
                    Case Else

                End Select

                '------------------------------------------------------------------------------------------------------

            Case "H"
                ' GroupName holds the normalised refrigerant for the Select, while the label lines
                ' still append the raw Refrigerant text.
                GroupName = UCase(Trim(Refrigerant))
                Select Case GroupName

                    Case "22"
                        Line1 = "DORVINO®  HCFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        ' The SR prefixes are tested before the single "S" check below. Reversing
                        ' the order would send a model such as "SRA..." to the _25 template
                        ' instead of _90.
                        If UCase(Mid(Model, 1, 3)) = "SRA" Or New List(Of String) From {"SRB", "SRG", "SRJ"}.Contains(UCase(Mid(Model, 1, 3))) Then
                            TemplateName = "HT_22_Hermetic_90"
                        Else
                            If UCase(Mid(Model, 1, 1)) = "S" Then
                                TemplateName = "HT_22_Hermetic_25"
                            Else
                                ' JRL and the single letters Y, V and P share the _90 template
                                ' with the SR group. JRH and JRF get the _90_a variant, and any
                                ' other prefix, such as "JRE", falls to the plain HT_22_Hermetic
                                ' template.
                                If UCase(Mid(Model, 1, 3)) = "JRL" Or UCase(Mid(Model, 1, 1)) = "Y" Or UCase(Mid(Model, 1, 1)) = "V" Or UCase(Mid(Model, 1, 1)) = "P" Then
                                    TemplateName = "HT_22_Hermetic_90"
                                Else
                                    If UCase(Mid(Model, 1, 3)) = "JRH" Or UCase(Mid(Model, 1, 3)) = "JRF" Then
                                        TemplateName = "HT_22_Hermetic_90_a"
                                    Else
                                        TemplateName = "HT_22_Hermetic"
                                    End If
                                End If
                            End If
                        End If

                    ' Both refrigerants share one template and differ only in the label: the line
                    ' below swaps the "HFC-" prefix for "HFO-" when the refrigerant is 513A, so
                    ' "513a" gives Line1 ending in "HFO-513a".
                    Case "134A", "513A"
                        Line1 = "DORVINO®  HFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        If UCase(Trim(Refrigerant)) = "513A" Then Line1 = "DORVINO®  HFO-" & Refrigerant

                        TemplateName = "HT_134a_Hermetic"

                    Case "12"
                        Line1 = "DORVINO®  HFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        ' JRE and JRL are checked first, so a JRL model gets _0 here, while under
                        ' refrigerant 22 it gets _90. After that, Y, V or S as the first letter
                        ' gives _Y, D gives _D, and anything else gives the plain template.
                        If UCase(Mid(Model, 1, 3)) = "JRE" Or
                            UCase(Mid(Model, 1, 3)) = "JRL" Then
                            TemplateName = "HT_12_Hermetic_0"
                        Else
                            If UCase(Mid(Model, 1, 1)) = "Y" Or
                            UCase(Mid(Model, 1, 1)) = "V" Or
                            UCase(Mid(Model, 1, 1)) = "S" Then
                                TemplateName = "HT_12_Hermetic_Y"
                            Else
                                If UCase(Mid(Model, 1, 1)) = "D" Then
                                    TemplateName = "HT_12_Hermetic_D"
                                Else
                                    TemplateName = "HT_12_Hermetic"
                                End If
                            End If
                        End If

                    Case "404A"
                        Line1 = "DORVINO®  HFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_404A_Hermetic"

                    Case "407C"
                        Line1 = "DORVINO®  HFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_407C_Hermetic"

                    Case "450A"
                        Line1 = "DORVINO®  HFO-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_450A_Hermetic"

                    Case "513A"
                        Line1 = "DORVINO®  HFO-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_513A_Hermetic"


                End Select

                '------------------------------------------------------------------------------------------------------

            Case "S"

                GroupName = UCase(Trim(Refrigerant))

                Select Case GroupName
                    Case "22"
                        Line1 = "RENVEDEX®  HCFC-" & Refrigerant
                        Line2 = "COMPRESSOR"

                        ' Under H3 only the 9RP2 prefix gets the 110_140 template, and all other
                        ' H3 models share the _H3 template. Outside H3 a 9R or NRB2 prefix selects
                        ' _9, so a "9RP2..." model under H5 gets _9.
                        If Application = "H3" Then
                            If UCase(Left(Model, 4)) = "9RP2" Then
                                TemplateName = "HT_22_Semi-Herm_110_140"
                            Else
                                TemplateName = "HT_22_Semi-Herm_H3"
                            End If
                        Else
                            If (UCase(Left(Model, 2)) = "9R" OrElse
                            UCase(Left(Model, 4)) = "NRB2") Then
                                TemplateName = "HT_22_Semi-Herm_9"
                            Else
                                TemplateName = "HT_22_Semi-Herm"
                            End If
                        End If

                    Case "12"
                        ' Both branches write the same label lines and differ only in the
                        ' template. A leading "9" selects the plain 12 template, and any other
                        ' first character, including an empty model, selects the _E variant.
                        If UCase(Mid(Model, 1, 1)) = "9" Then
                            Line1 = "RENVEDEX®  CFC-" & Refrigerant & ""
                            Line2 = "COMPRESSOR"
                            TemplateName = "HT_12_Semi-Herm"
                        Else
                            Line1 = "RENVEDEX®  CFC-" & Refrigerant & ""
                            Line2 = "COMPRESSOR"
                            TemplateName = "HT_12_Semi-Herm_E"
                        End If

                    Case "134A"
                        Line1 = "RENVEDEX®  HFC-" & Refrigerant
                        Line2 = "COMPRESSOR"
                        TemplateName = "HT_134a_Semi-Herm"
                End Select

                '----------------------------------------------------------------------------------------------

            Case "D"

                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        Line1 = "RENVEDEX®  HFC-" & Refrigerant
                        Line2 = "DISCUS® COMPRESSOR"
                        TemplateName = "HT_134a_Discus"
                    Case "12"
                        Line1 = "RENVEDEX®  CFC-" & Refrigerant
                        Line2 = "DISCUS® COMPRESSOR"

                        ' Upper-cased two-character prefixes 2D, 3D and MD pick the _5 template;
                        ' OrElse stops at the first match.
                        If (UCase(Left(Model, 2)) = "2D" OrElse
                            UCase(Left(Model, 2)) = "3D" OrElse
                            UCase(Left(Model, 2)) = "MD") Then
                            TemplateName = "HT_12_Discus_5"
                        Else
                            TemplateName = "HT_12_Discus"
                        End If

                    Case "22"
                        Line1 = "RENVEDEX®  HCFC-" & Refrigerant
                        Line2 = "DISCUS® COMPRESSOR"
                        ' H3 and H7 both use the _25 template, and H5 or any other code uses the
                        ' plain discus template.
                        If Application = "H3" Or Application = "H7" Then
                            TemplateName = "HT_22_Discus_25"
                        Else
                            TemplateName = "HT_22_Discus"
                        End If

                End Select

                '-------------------------------------------------------------------------------------------------------

            Case "Z"

                Select Case UCase(Trim(Refrigerant))

                    Case "134A"
                        Line1 = "HFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"
                        ' The prefix test is upper-cased, but InStr searches the raw model text
                        ' for "KA" anywhere in the string, not at a fixed position. ZS and ZF
                        ' models without it get a template whose name starts with HL rather than
                        ' HT.
                        If UCase(Mid(Model, 1, 2)) = "ZS" Or UCase(Mid(Model, 1, 2)) = "ZF" Then
                            If InStr(1, Model, "KA") > 0 Then
                                TemplateName = "HT_134a_Scroll_ZSKA"
                            Else
                                TemplateName = "HL_134a_Scroll"
                            End If
                        Else
                            ' Needs both the ZH prefix and "KCE" anywhere in the upper-cased
                            ' model; a ZH model without KCE gets the generic 134a scroll template.
                            If UCase(Model).StartsWith("ZH") And UCase(Model).Contains("KCE") Then
                                TemplateName = "HT_134a_Scroll_ZH_KCE"
                            Else
                                TemplateName = "HT_134a_Scroll"
                            End If
                        End If

                    ' All three refrigerants resolve to 407C-named templates, and only Line1 shows
                    ' the refrigerant actually passed. HV and HG are checked before any model
                    ' test, and neither code sets a Temperature caption.
                    Case "407C", "407A", "407F"
                        If Application = "HV" Then

                            Line1 = "HCFC-" & Refrigerant
                            Line2 = "VALRERIX SCROLL®"
                            TemplateName = "HV_407C_Scroll"


                        Else
                            If Application = "HG" Then

                                Line1 = "HCFC-" & Refrigerant
                                Line2 = "VALRERIX SCROLL®"
                                TemplateName = "HG_407C_Scroll"


                            Else
                                ' ZS and ZB here are compared with Left(Model, 2) without UCase,
                                ' unlike the other prefix checks; the ZB branch selects an MT
                                ' template.
                                If Left(Model, 2) = "ZS" Then

                                    Line1 = "HCFC-" & Refrigerant
                                    Line2 = "VALRERIX SCROLL®"
                                    TemplateName = "HT_407C_Scroll_ZSKA"
                                Else
                                    If Left(Model, 2) = "ZB" Then

                                        Line1 = "HCFC-" & Refrigerant
                                        Line2 = "VALRERIX SCROLL®"
                                        TemplateName = "MT_407C_Scroll_ZBK5"
                                    Else
                                        Line1 = "HCFC-" & Refrigerant
                                        Line2 = "VALRERIX SCROLL®"
                                        TemplateName = "HT_407C_Scroll"
                                    End If
                                End If
                            End If
                        End If

                    Case "22"
                        Line1 = "HCFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"

                        ' HD is checked before all model tests. Otherwise the tests read fixed
                        ' positions: for "ZB38KBE", Mid(Model, 1, 2) is "ZB" and Mid(Model, 5, 2)
                        ' is "KB", giving HT_22_Scroll_KB.
                        If Application = "HD" Then
                            TemplateName = "HD_22_Scroll"

                        Else
                            If UCase(Mid(Model, 1, 2)) = "ZB" And UCase(Mid(Model, 5, 2)) = "KB" Then
                                TemplateName = "HT_22_Scroll_KB"
                            Else
                                If UCase(Left(Model, 3)) = "ZBD" Then
                                    TemplateName = "HT_22_Scroll_ZBD"
                                Else
                                    If UCase(Mid(Model, 1, 2)) = "ZX" Then
                                        TemplateName = "HT_22_Scroll_ZX"
                                    Else
                                        ' With "KA" at positions 5 and 6, as in "ZR28KA...", the
                                        ' model gets the KA template, except that ZS models among
                                        ' these get the ZSKA template.
                                        If UCase(Mid(Model, 5, 2)) = "KA" Then

                                            If UCase(Left(Model, 2)) = "ZS" Then

                                                TemplateName = "HT_22_Scroll_ZSKA"
                                            Else
                                                TemplateName = "HT_22_Scroll_KA"
                                            End If
                                        Else
                                            TemplateName = "HT_22_Scroll"
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Case "410A"
                        Line1 = "HFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"

                        If Application = "HW" Then
                            TemplateName = "HW_410A_Scroll"

                        Else
                            ' The exact five-character prefixes ZBD69 and ZBD78 share one
                            ' template. For the ZHI test, Mid(Model, 6, 3) reads characters 6 to
                            ' 8, so "ZHI23K1P" matches.
                            If UCase(Mid(Model, 1, 5)) = "ZBD69" Or UCase(Mid(Model, 1, 5)) = "ZBD78" Then
                                TemplateName = "HT_410A_Scroll_ZBD69"
                            Else
                                If UCase(Mid(Model, 1, 3)) = "ZHI" And UCase(Mid(Model, 6, 3)) = "K1P" Then
                                    TemplateName = "HT_410A_Scroll_ZHI_K1P"
                                Else

                                    TemplateName = "HT_410A_Scroll"
                                End If
                            End If

                        End If

                    Case "404A", "507"
                        Line1 = "HFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"
                        If Application = "HD" Then
                            TemplateName = "HD_404A_Scroll"
                        Else
                            ' The KB test uses the same fixed positions as refrigerant 22. The KC
                            ' sizes are matched on their first six characters, and ZB114KC needs
                            ' seven, so it is tested separately with Mid(Model, 1, 7).
                            If UCase(Mid(Model, 1, 2)) = "ZB" And UCase(Mid(Model, 5, 2)) = "KB" Then
                                TemplateName = "HT_404A_Scroll_KB"
                            Else
                                If New List(Of String) From {"ZB50KC", "ZB58KC", "ZB66KC", "ZB76KC", "ZB88KC"}.Contains(UCase(Mid(Model, 1, 6))) Then
                                    TemplateName = "HT_404A_Scroll_KC"
                                Else
                                    If UCase(Mid(Model, 1, 6)) = "ZB95KC" Or UCase(Mid(Model, 1, 7)) = "ZB114KC" Then
                                        TemplateName = "HT_404A_Scroll_KC_S"

                                    End If
                                End If
                            End If
                        End If

                End Select

                '------------------------------------------------------------------------------------------------------

            Case Else
                ' Only this branch fills slots with "0". An unmatched refrigerant in a known
                ' family leaves them Nothing instead, so the two cases differ in the returned
                ' array.
                TemplateName = "0"
                Line1 = "The Product Type " & Trim(ProdType) & " does not exist."
                Line2 = "0"
                Temperature = "0"

                '-------------------------------------------------------------------------------------------------------
        End Select

        ' Slots are filled in a fixed order: template name, first label line, second label line,
        ' caption. A variable that no branch assigned is stored as Nothing.
        TempArray(0) = TemplateName
        TempArray(1) = Line1
        TempArray(2) = Line2
        TempArray(3) = Temperature

        Return TempArray

    End Function

    ' ##########  end of Ht_Sort() function


    '    **************************************************************************************************************
    '                                   Select Template Procedure
    '                                        - Valrerix LT MT
    '    **************************************************************************************************************

    Public Function LL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()

        ' Five slots, as in HT_Sort. Slot 3 holds Line3, which only the unknown-family branch
        ' sets, so it is "0" there and Nothing for every matched refrigerant.
        Dim TempArray(4) As String
        Dim ProdFamily As String

        Dim Line1 As String
        Dim Line2 As String
        Dim Line3 As String
        Dim TemplateName As String
        Dim GroupName As String


        ' As in HT_Sort, the value is only trimmed, so the family letter must be an upper-case
        ' "Z".
        ProdFamily = Trim(ProdType)
        Select Case ProdFamily

            Case "Z"

                GroupName = UCase(Trim(Refrigerant))

                Select Case GroupName
                    ' Five refrigerants share the 404A-named templates. ZF models with "K3" at
                    ' positions 5 and 6, such as "ZF13K3E", get the K3 variant, and all others in
                    ' this group get LT_404A_Scroll.
                    Case "404A", "507", "407A", "407C", "407F"
                        Line1 = "HFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"
                        If UCase(Mid(Model, 1, 2)) = "ZF" And UCase(Mid(Model, 5, 2)) = "K3" Then
                            TemplateName = "LT_404A_Scroll_K3"
                        Else
                            TemplateName = "LT_404A_Scroll"
                        End If

                    ' Refrigerants 22 and 134A each map to a single template, whatever the model.
                    Case "22"
                        Line1 = "HCFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"
                        TemplateName = "LT_22_Scroll"
                    Case "134A"
                        Line1 = "HFC-" & Refrigerant
                        Line2 = "VALRERIX SCROLL®"
                        TemplateName = "LT_134a_Scroll"
                End Select


                '-------------------------------------------------------------------------------------------------------

            Case Else
                ' For an unknown family, the template, Line2 and Line3 are "0" and Line1 carries
                ' the message with the trimmed type.
                TemplateName = "0"
                Line1 = "The Product Type " & Trim(ProdType) & " does not exist."
                Line2 = "0"
                Line3 = "0"

                '-------------------------------------------------------------------------------------------------------
        End Select

        ' A refrigerant not listed above leaves slots 0 to 3 Nothing, and slot 4 is Nothing in
        ' every case.
        TempArray(0) = TemplateName
        TempArray(1) = Line1
        TempArray(2) = Line2
        TempArray(3) = Line3

        Return TempArray

    End Function

End Class
' end of LL_Sort function

' *******************  end of clsTemplates class, Sort function
