Imports System.io
Partial Public Class clsTemplates
    ''' <summary>
    ''' Maps a product type, refrigerant, model and application code to a 5-slot array: (0) template
    ''' name, (1) product line text, (2) product type text, (3) capacity breakdown. Slot 4 is never
    ''' set. If ProdType is known but the refrigerant isn't matched, slots 0-2 stay Nothing.
    ''' </summary>
    Function AC_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        ' These locals start as Nothing and are set only inside the branch that matches. Any slot
        ' a path skips reaches the caller as Nothing, not as an empty string.
        Dim Product_Line As String
        Dim PRODUCT_TYPE As String
        Dim PRODUCT_SOURCE As String
        Dim Breakdown As String
        ' In VB the 4 is the upper bound, so this array has indices 0 through 4. The caller
        ' receives the array itself, and only indices 0 to 3 are filled below.
        Dim ARRAY_AC(4) As String
        ' The breakdown depends only on Application and Model, not on ProdType. The literal text
        ' "Null" is the result for unlisted codes, and for "AC" when the model is not ZBHV/ZBV.
        ' The Case Else for an unknown ProdType later overwrites it with "0".
        Breakdown = "Null"
        ' Application is compared as given: case-sensitive and untrimmed. " ah" matches nothing
        ' here or in the template choices below.
        Select Case Application
            ' "AH" and "A5" give the same text, so the breakdown alone can't tell those two
            ' applications apart.
            Case "AH"
                Breakdown = "50% LOADED"
            Case "AL"
                Breakdown = "Larger Model Of Uneven Tandem"
            Case "AV"
                Breakdown = "3500 RPM"
            ' Examples: Model "ZBHV45" gives Left(Model, 4) = "ZBHV", and Model "ZBV30" gives
            ' Left(Model, 3) = "ZBV". Both set "6000 RPM". "ZB45" matches neither prefix and keeps
            ' "Null".
            Case "AC"
                ' Left is case-sensitive here. "zbv..." gets no 6000 RPM breakdown.
                If Left(Model, 4) = "ZBHV" Or Left(Model, 3) = "ZBV" Then
                    Breakdown = "6000 RPM"
                End If
            Case "AS"
                Breakdown = "Smaller Model Of Uneven Tandem"
            ' The modulated text needs an upper-case ZPS or ZRS prefix. "ZPS30K5E" gives
            ' "Modulated Capacity", while "ZR48" or "zps30" gives "66% Loaded".
            Case "A6"
                If Left(Model, 3) = "ZPS" Or Left(Model, 3) = "ZRS" Then
                    Breakdown = "Modulated Capacity"
                Else
                    Breakdown = "66% Loaded"
                End If
            ' The remaining codes map to fixed percentages and never look at Model.
            Case "A3"
                Breakdown = "33% LOADED"
            Case "A5"
                Breakdown = "50% LOADED"
            Case "A2"
                Breakdown = "25% LOADED"
            Case "A7"
                Breakdown = "75% LOADED"
        End Select

        ' ProdType is trimmed but stays case-sensitive. Refrigerant is trimmed and upper-cased
        ' only for matching. The raw value is what gets appended to Product_Line, so " 410a"
        ' matches "410A" and yields "HFC- 410a".
        Select Case Trim(ProdType)
            ' "H" sends CI-prefixed models to their own templates. Every other model goes to the
            ' hermetic templates, which are chosen by refrigerant and then by model prefix.
            Case "H"
                ' This CI prefix test is case-sensitive, unlike the UCase tests in the other
                ' branch.
                If Mid(Model, 1, 2) = "CI" Then
                    ' Only 407C and 22 are listed for CI models. A 410A CI model therefore gets no
                    ' template, even though 410A is accepted in the non-CI branch.
                    Select Case UCase(Trim(Refrigerant))
                        Case "407C"
                            Product_Line = "DORVINO®  HFC-" & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"
                            PRODUCT_SOURCE = "AC_407c_CI"
                        Case "22"
                            Product_Line = "DORVINO®  HCFC-" & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"
                            PRODUCT_SOURCE = "AC_22_CI"
                    End Select
                Else
                    ' In this branch 22 chooses among four templates, while 407C and 410A each map
                    ' to one template for any model.
                    Select Case UCase(Trim(Refrigerant))
                        Case "22"
                            Product_Line = "DORVINO®  HCFC-" & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"


                            ' Application "AO" wins over any model-prefix template.
                            If Application = "AO" Then
                                PRODUCT_SOURCE = "AO_22_Hermetic"
                            ElseIf UCase(Mid(Model, 1, 1)) = "S" Or UCase(Mid(Model, 1, 1)) = "Y" Then
                                PRODUCT_SOURCE = "AC_22_Hermetic_S"
                            ElseIf UCase(Mid(Model, 1, 2)) = "CR" Then
                                PRODUCT_SOURCE = "AC_22_Hermetic_CR"
                            Else
                                PRODUCT_SOURCE = "AC_22_Hermetic"
                            End If

                        ' Neither Model nor Application affects the 407C hermetic template.
                        Case "407C"
                            Product_Line = "DORVINO®  HFC-" & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"


                            PRODUCT_SOURCE = "AC_407c_Hermetic"
                        Case "410A"
                            Product_Line = "DORVINO®  HFC-" & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"
                            PRODUCT_SOURCE = "AC_410A_Hermetic"
                    End Select
                End If
            ' The screw branch ignores Model and Application. Each of the three refrigerants fixes
            ' all three text fields.
            Case "B"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Product_Line = "VALRERIX®  HCFC-" & Refrigerant
                        PRODUCT_TYPE = "SCREW COMPRESSOR"
                        PRODUCT_SOURCE = "AC_22_Screw"


                    Case "407C"
                        Product_Line = "VALRERIX®  HFC-" & Refrigerant
                        PRODUCT_TYPE = "SCREW COMPRESSOR"
                        PRODUCT_SOURCE = "AC_407c_Screw"


                    Case "134A"
                        Product_Line = "VALRERIX®  HFC-" & Refrigerant
                        PRODUCT_TYPE = "SCREW COMPRESSOR"
                        PRODUCT_SOURCE = "AC_134a_Screw"
                End Select
            ' Refrigerants 407C, 407A and 407F share one template. Product_Line keeps the caller's
            ' text, so "407A" shows as "HFC-407A" even though the template is named for 407c.
            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "407C", "407A", "407F"
                        Product_Line = "RENVEDEX®  HFC-" & Refrigerant
                        PRODUCT_TYPE = "DISCUS® COMPRESSOR"
                        PRODUCT_SOURCE = "AC_407c_Discus"


                    ' This is the only template chosen in this function whose name starts with HT_
                    ' instead of an application code.
                    Case "134A"
                        Product_Line = "RENVEDEX®  HFC-" & Refrigerant
                        PRODUCT_TYPE = "DISCUS® COMPRESSOR"
                        PRODUCT_SOURCE = "HT_134a_AWXa"


                    Case "22"
                        Product_Line = "RENVEDEX®  HCFC-" & Refrigerant
                        PRODUCT_TYPE = "DISCUS® COMPRESSOR"

                        ' With A5 the breakdown is also "50% LOADED", set by the first Select.
                        If Application = "A5" Then
                            PRODUCT_SOURCE = "AC_22_Discus_A5"

                        Else

                            PRODUCT_SOURCE = "AC_22_Discus"
                        End If
                    ' "507" must match exactly after trimming and upper-casing, so "507A" falls
                    ' through with no template. Both values reuse the 22 Discus template but take
                    ' the HFC- prefix.
                    Case "507", "404A"
                        Product_Line = "RENVEDEX®  HFC-" & Refrigerant
                        PRODUCT_TYPE = "DISCUS® COMPRESSOR"
                        PRODUCT_SOURCE = "AC_22_Discus"


                End Select
            ' Scroll branches set Product_Line to just the refrigerant class and number. The
            ' series name goes into PRODUCT_TYPE instead.
            Case "Z"

                Select Case UCase(Trim(Refrigerant))
                    Case "407C"
                        ' Order matters. The exact ZR144KCE prefix is tested before the AP/AE
                        ' application choices and the generic ZR/ZP "KC" rule, so it always gets
                        ' its own template.
                        If Left(Model, 8) = "ZR144KCE" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_407c_Scroll_ZR144KCE"
                        ElseIf Application = "AP" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AP_22_Scroll"


                        ElseIf Application = "AE" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AE_407c_Scroll"


                        ElseIf Left(Model, 3) = "ZRH" And Model.ToUpper.Contains("KTE") Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_407C_Scroll_ZRHxxKTE"

                        ElseIf (Model.ToUpper.StartsWith("ZR") And Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ") And Model.ToUpper.Contains("KC")) Or (Model.ToUpper.StartsWith("ZP") And Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ") And Model.ToUpper.Contains("KC")) Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_ZRKC_ZPKC_Scroll"
                        Else
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_407c_Scroll"
                        End If

                    ' Application codes are tested first, so an AO, AP or AE request overrides
                    ' every model-based choice below.
                    Case "22"
                        If Application = "AO" Then
                            Product_Line = "HCFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AO_22_Scroll"

                        ElseIf Application = "AP" Then
                            Product_Line = "HCFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AP_22_Scroll"

                        ElseIf Application = "AE" Then
                            Product_Line = "HCFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AE_407c_Scroll"
                        ElseIf Model = "ZR67KC-PFV" Then

                            Product_Line = "HCFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"

                            PRODUCT_SOURCE = "AC_22_Scroll_ZR67KC-PFV"

                        ElseIf (Model.ToUpper.StartsWith("ZR") And Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ") And Model.ToUpper.Contains("KC")) Or (Model.ToUpper.StartsWith("ZP") And Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ") And Model.ToUpper.Contains("KC")) Then
                            ' Matching models get the "HFC-" prefix even though the refrigerant
                            ' here is 22.
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_ZRKC_ZPKC_Scroll"
                        Else
                            Product_Line = "HCFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_22_Scroll"
                        End If
                    ' For 410A the application choices (AO, WC/W4, AE, AP) come first. The model
                    ' rules then run in order, and the first match wins.
                    Case "410A"


                        If Application = "AO" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AO_22_Scroll"
                        ElseIf Application = "WC" Or Application = "W4" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "WC_407c_Scroll"
                        ElseIf Application = "AE" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AE_407c_Scroll"

                        ElseIf Application = "AP" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AP_22_Scroll"
                        ElseIf (Model.ToUpper.StartsWith("ZR") And Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ") And Model.ToUpper.Contains("KC")) Or (Model.ToUpper.StartsWith("ZP") And Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ") And Model.ToUpper.Contains("KC")) Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_ZRKC_ZPKC_410A_Scroll"

                        ElseIf UCase(Mid(Model, 1, 3)) = "ZPS" And UCase(Mid(Trim(Model), Len(Trim(Model)) - 2, 1)) = "P" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"

                            ' InStr here is case-sensitive; "k5" falls to the _S template.
                            If InStr(1, Trim(Model), "K5") > 0 Then
                                PRODUCT_SOURCE = "AC_410a_Scroll_K5"
                            Else
                                PRODUCT_SOURCE = "AC_410a_Scroll_S"
                            End If
                        ElseIf UCase(Mid(Model, 1, 6)) = "ZP51K5" Or UCase(Mid(Model, 1, 6)) = "ZP54K5" Or UCase(Mid(Model, 1, 9)) = "ZP57K5-PF" Or UCase(Mid(Model, 1, 9)) = "ZP61K5-PF" Or UCase(Mid(Model, 1, 10)) = "ZP61K5E-PF" Or UCase(Mid(Model, 1, 11)) = "ZP23K3E-PFV" Or UCase(Mid(Model, 1, 11)) = "ZP26K3E-PFV" Or UCase(Mid(Model, 1, 11)) = "ZP49K5E-PFJ" Or UCase(Mid(Model, 1, 11)) = "ZP32K3E-PFV" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_410a_Scroll_K5"
                        ElseIf UCase(Mid(Model, 1, 8)) = "ZPJ91KXE" Or UCase(Mid(Model, 1, 8)) = "ZPI91KXE" Or UCase(Mid(Model, 1, 7)) = "ZP61K5E" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_410a_Scroll_s"
                        ElseIf UCase(Model).StartsWith("ZJ") And UCase(Model).Contains("KH") Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_410A_Scroll_ZJKH"
                        ElseIf InStr(1, Model, "K6") > 0 Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_410a_Scroll_K6"
                        Else
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_410a_Scroll"

                        End If

                    Case "134A"
                        ' The CheckForSpecter result is tested before the third/fourth-character
                        ' rule, so it takes precedence.
                        If CheckForSpecter(Model) Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_134a_SpecterScroll"
                        ElseIf Mid(Model, 3, 1) = "V" Or Mid(Model, 4, 1) = "V" Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            If Application = "AC" Then
                                PRODUCT_SOURCE = "AC_134a_Scroll_var"
                            ElseIf Application = "AV" Then
                                PRODUCT_SOURCE = "AV_134a_Scroll_var"
                            Else
                                PRODUCT_SOURCE = "AC_134a_Scroll"
                            End If

                        ElseIf (Model.ToUpper.StartsWith("ZR") And Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ") And Model.ToUpper.Contains("KC")) Or (Model.ToUpper.StartsWith("ZP") And Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ") And Model.ToUpper.Contains("KC")) Then
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_ZRKC_ZPKC_Scroll"
                        Else
                            Product_Line = "HFC-" & Refrigerant
                            PRODUCT_TYPE = "VALRERIX SCROLL®"
                            PRODUCT_SOURCE = "AC_134a_Scroll"
                        End If
                    ' Refrigerant 32 maps to the AE template for any model or application.
                    Case "32"
                        Product_Line = "HFC-" & Refrigerant
                        PRODUCT_TYPE = "VALRERIX SCROLL®"
                        PRODUCT_SOURCE = "AE_32_Scroll"
                End Select

            ' The semi-hermetic branch puts a space after the hyphen, so 407C yields "RENVEDEX®
            ' HFC- 407C". It lists only 407C and 22.
            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "407C"

                        Product_Line = "RENVEDEX® HFC- " & Refrigerant
                        PRODUCT_TYPE = "COMPRESSOR"
                        PRODUCT_SOURCE = "AC_407c_Semi-Herm"

                    Case "22"
                        ' Only Application "A5" selects the _5 template. The text fields match the
                        ' other branch.
                        If Application = "A5" Then
                            PRODUCT_SOURCE = "AC_22_Semi-Herm_5"
                            Product_Line = "RENVEDEX® HCFC- " & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"
                        Else
                            PRODUCT_SOURCE = "AC_22_Semi-Herm"
                            Product_Line = "RENVEDEX® HCFC- " & Refrigerant
                            PRODUCT_TYPE = "COMPRESSOR"
                        End If

                End Select

            ' An unknown ProdType fills every slot with "0", except the product line, which
            ' carries a message. This also overrides any breakdown set above.
            Case Else
                ' Example: ProdType " Q " is trimmed for both the match and the message, giving
                ' "The Product Type Q does not exist."
                PRODUCT_SOURCE = "0"
                Product_Line = "The Product Type " & Trim(ProdType) & " does not exist."
                PRODUCT_TYPE = "0"
                Breakdown = "0"

        End Select
        ' The slot order is fixed, and callers read the template name from 0, the product line
        ' from 1, the product type from 2 and the breakdown from 3.
        ARRAY_AC(0) = PRODUCT_SOURCE
        ARRAY_AC(1) = Product_Line
        ARRAY_AC(2) = PRODUCT_TYPE
        ARRAY_AC(3) = Breakdown
        Return ARRAY_AC

    End Function


    ''' <summary>
    ''' Returns the same 5-slot layout as AC_Sort. Only ProdType "Z" with refrigerant 22 yields a
    ''' template. The breakdown is never set for a known type, so slot 3 is Nothing rather than
    ''' "Null".
    ''' </summary>
    Function AI_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        ' As in AC_Sort, these locals start as Nothing and stay Nothing unless a branch assigns
        ' them.
        Dim Product_Line As String
        Dim PRODUCT_TYPE As String
        Dim PRODUCT_SOURCE As String
        Dim Breakdown As String
        Dim ARRAY_AI(4) As String

        ' ProdType is trimmed but stays case-sensitive, so "z" goes to Case Else and gets the
        ' "does not exist" message.
        Select Case Trim(ProdType)
            Case "Z"
                ' The refrigerant is trimmed and upper-cased only for matching. " 22" still
                ' matches, and the raw text is appended, giving "HCFC- 22".
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Product_Line = "HCFC-" & Refrigerant
                        PRODUCT_TYPE = "VALRERIX SCROLL®"
                        PRODUCT_SOURCE = "AI_22_Scroll"

                End Select

            ' An unknown ProdType gives "0" in slots 0, 2 and 3, plus a message in slot 1. A "Z"
            ' with any other refrigerant leaves slots 0-3 as Nothing.
            Case Else
                PRODUCT_SOURCE = "0"
                Product_Line = "The Product Type " & Trim(ProdType) & " does not exist."
                PRODUCT_TYPE = "0"
                Breakdown = "0"
        End Select


        ' Slot 3 gets "0" only on the Case Else path. For "Z" it stays Nothing.
        ARRAY_AI(0) = PRODUCT_SOURCE
        ARRAY_AI(1) = Product_Line
        ARRAY_AI(2) = PRODUCT_TYPE
        ARRAY_AI(3) = Breakdown
        Return ARRAY_AI

    End Function


End Class
