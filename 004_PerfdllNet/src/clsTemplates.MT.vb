' Maps a compressor family code, a refrigerant, a model string and an application code to the name
' of a performance template, plus the label strings that go with it. MT_Sort first branches on the
' trimmed family code and then on the trimmed, upper-cased refrigerant. Within many refrigerants
' it tests model prefixes, fixed character positions or the application code, so the order of the
' If/ElseIf tests decides which template wins when several could match. The result is a five-slot
' array holding the template name, the manufacturer/refrigerant label, the product type text and
' the load condition, with the last slot left unset. An unknown family code fills the slots with
' "0" and a message, while a known family with an unlisted refrigerant leaves them unset.
Option Strict Off
Option Explicit On

Partial Public Class clsTemplates


    ''' <summary>
    ''' The four results are built in local strings and copied into the array only at the end, so
    ''' each branch assigns just the locals it knows. Refrigerant and model tests use upper-cased
    ''' copies, but labels concatenate the Refrigerant argument as passed. So "134a" matches the
    ''' "134A" branch and still shows as "HFC-134a". Application is compared exactly, with no
    ''' trimming or case folding.
    ''' </summary>
    Public Function MT_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        ' These have no initial value, so any of them that no branch assigns reaches the result
        ' array as Nothing.
        Dim Manufacturer As String
        Dim ProductType As String
        Dim LoadCondition As String
        Dim TempVersion As String
        ' Upper bound 4 gives five elements, indices 0 to 4; only 0 through 3 are filled below, so
        ' index 4 is returned as Nothing.
        Dim sMT_Sort(4) As String

        Dim b_ProdType As String
        Dim v_Refrigerant As String
        Dim z_Refrigerant As String
        Dim s_Refrigerant As String
        Dim d_Refrigerant As String

        ' Only the "MM" application gets a load condition. For every other application
        ' LoadCondition stays Nothing, unless the unknown-family branch sets it to "0".
        If Application = "MM" Then
            LoadCondition = "50% LOADED"
        End If

        ' Trim removes surrounding spaces, so " Z " selects the Z branch, but the match is
        ' case-sensitive: "z" falls to Case Else.
        Select Case Trim(ProdType)
            Case "V"
                ' This family ignores the refrigerant when choosing a template; only Application
                ' "V1" versus anything else decides between the two. The label always reads HFC-
                ' whatever refrigerant is passed.
                If Application = "V1" Then
                    Manufacturer = "Valtemex®  HFC-" + Refrigerant
                    ProductType = "COMPRESSOR"
                    TempVersion = "1V_22_SHValtemex"
                Else
                    Manufacturer = "Valtemex®  HFC-" + Refrigerant
                    ProductType = "COMPRESSOR"
                    TempVersion = "3V_22_SHValtemex"
                End If
            Case "A"
                ' Only 22, 404A/507 and 290 are handled here; any other refrigerant leaves all
                ' results unset for this family.
                v_Refrigerant = UCase(Trim(Refrigerant))
                Select Case v_Refrigerant
                    Case "22"
                        Manufacturer = "DORVINO®  HCFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_22_Aspera"
                    Case "404A", "507"
                        Manufacturer = "DORVINO®  HFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_404A_Aspera"
                    Case "290"
                        Manufacturer = "DORVINO®  HF-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_290_Aspera"
                End Select

            Case "B"

                ' Holds the trimmed, upper-cased refrigerant. Only 22, 404A and 134A get a screw
                ' template; other values return unset results.
                b_ProdType = UCase(Trim(Refrigerant))
                Select Case b_ProdType
                    Case "22"
                        Manufacturer = "VALRERIX®  HCFC-" + Refrigerant
                        ProductType = "SCREW COMPRESSOR"
                        TempVersion = "MT_22_Screw"
                    Case "404A"
                        Manufacturer = "VALRERIX®  HFC-" + Refrigerant
                        ProductType = "SCREW COMPRESSOR"
                        TempVersion = "MT_404A_Screw"
                    Case "134A"
                        Manufacturer = "VALRERIX®  HFC-" + Refrigerant
                        ProductType = "SCREW COMPRESSOR"
                        TempVersion = "MT_134a_Screw"
                End Select
            Case "H"
                v_Refrigerant = UCase(Trim(Refrigerant))
                Select Case v_Refrigerant
                    Case "22"
                        Manufacturer = "DORVINO®  HCFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        ' The prefix test is case-insensitive, so "js…" and "JS…" both pick the
                        ' _70 template; every other 22 model uses the plain hermetic template.
                        If UCase(Mid(Model, 1, 2)) = "JS" Then
                            TempVersion = "MT_22_Hermetic_70"
                        Else
                            TempVersion = "MT_22_Hermetic"
                        End If
                    Case "134A"
                        Manufacturer = "DORVINO®  HFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_134a_Hermetic"
                    ' 507, 404A and 407A all share the 404A hermetic template; only the label
                    ' keeps the refrigerant actually passed.
                    Case "507"
                        Manufacturer = "DORVINO®  HFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_404A_Hermetic"
                    Case "404A"
                        Manufacturer = "DORVINO®  HFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_404A_Hermetic"
                    Case "407A"
                        Manufacturer = "DORVINO®  HFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_404A_Hermetic"
                    Case "502"
                        Manufacturer = "DORVINO®  HCFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_502_Hermetic"
                    Case "12"
                        Manufacturer = "DORVINO®  HCFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        ' Checked in order: an RS prefix, then a first character of Y or V, and
                        ' every remaining 12 model falls back to the 502 hermetic template.
                        If UCase(Mid(Model, 1, 2)) = "RS" Then
                            TempVersion = "MT_12_Hermetic"
                        ElseIf UCase(Mid(Model, 1, 1)) = "Y" Or UCase(Mid(Model, 1, 1)) = "V" Then
                            TempVersion = "MT_12_Semi-Herm_90_145_Y"
                        Else
                            TempVersion = "MT_502_Hermetic"
                        End If
                    Case "290"
                        Manufacturer = "DORVINO®  HF-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_290_Hermetic"
                    Case "448A", "449A"
                        ' Only models beginning with RST get a template for 448A/449A in this
                        ' family; any other model leaves all three values unset.
                        If UCase(Left(Model, 3)) = "RST" Then
                            Manufacturer = "DORVINO®  HFO-" + Refrigerant
                            ProductType = "COMPRESSOR"
                            TempVersion = "MT_448A_Hermetic_RST"
                        End If

                End Select
            Case "Z"
                z_Refrigerant = UCase(Trim(Refrigerant))
                Select Case z_Refrigerant
                    Case "22", "407C"
                        Manufacturer = "HCFC-" + Refrigerant
                        ProductType = "VALRERIX SCROLL®"
                        ' The ZF25, ZF34 and ZF41 prefixes send 22 and 407C to a 407C template. A
                        ' ZXI prefix reuses the same ZXI template as the 404A path below.
                        If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                            TempVersion = "MV_407C_Scroll_ZFBKVE"
                        ElseIf UCase(Mid(Model, 1, 3)) = "ZXI" Then
                            TempVersion = "MV_404A_Scroll_ZXI"
                        Else
                            TempVersion = "MT_22_Scroll"
                        End If
                    Case "134A"
                        Manufacturer = "HFC-" + Refrigerant
                        ProductType = "VALRERIX SCROLL®"
                        ' Only the first three characters decide: a ZMD prefix selects the ZMD
                        ' variant, and every other 134A scroll uses the general template.
                        If UCase(Mid(Model, 1, 3)) = "ZMD" Then
                            TempVersion = "MT_134a_Scroll_ZMD"
                        Else
                            TempVersion = "MT_134a_Scroll"
                        End If
                    Case "404A", "507", "407F"
                        Manufacturer = "HFC-" + Refrigerant
                        ProductType = "VALRERIX SCROLL®"
                        ' Application is tested before the model. For MV or MM the prefix picks
                        ' among the MV/MM templates, and for MD the ZB95KQ/ZB114KQ test applies.
                        ' Only other applications reach the model-only chain that follows.
                        If Application = "MV" Or Application = "MM" Then
                            ' ZFD or ZMD26 go to the MM template even when Application is MV,
                            ' because this prefix is tested first in the block.
                            If UCase(Mid(Model, 1, 3)) = "ZFD" Or UCase(Mid(Model, 1, 5)) = "ZMD26" Then
                                TempVersion = "MM_404A_Scroll"
                            ElseIf UCase(Mid(Model, 1, 5)) = "ZMD18" Then
                                TempVersion = "MV_404A_Scroll_ZMD18"
                            ElseIf UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                                TempVersion = "MV_404A_Scroll_ZFBKVE"
                            ElseIf UCase(Mid(Model, 1, 3)) = "ZXI" Then
                                TempVersion = "MV_404A_Scroll_ZXI"
                            Else
                                TempVersion = "MV_404A_Scroll"
                            End If
                        ElseIf Application = "MD" Then
                            ' ZB95KQ is compared over 6 characters and ZB114KQ over 7, so only
                            ' those prefixes get the _S MD template.
                            If UCase(Mid(Model, 1, 6)) = "ZB95KQ" Or UCase(Mid(Model, 1, 7)) = "ZB114KQ" Then
                                TempVersion = "MD_404A_Scroll_S"
                            Else
                                TempVersion = "MD_404A_Scroll"
                            End If

                        ElseIf InStr(1, Model, "K5") > 1 Or InStr(1, Model, "K5") > 1 Then
                            Manufacturer = "HFC-" + Refrigerant
                            ProductType = "VALRERIX SCROLL®"
                            TempVersion = "MT_407A_Scroll_ZBK5"
                        ElseIf UCase(Mid(Model, 1, 2)) = "ZB" And UCase(Mid(Model, 5, 2)) = "K3" Then
                            TempVersion = "MT_404A_Scroll_K3"
                        ElseIf UCase(Mid(Model, 1, 6)) = "ZB95KC" Or UCase(Mid(Model, 1, 7)) = "ZB114KC" Then
                            TempVersion = "MT_404A_Scroll_KC_S"
                        ElseIf UCase(Mid(Model, 1, 3)) = "ZBD" And UCase(Mid(Model, 6, 3)) = "KQE" Then
                            If UCase(Mid(Model, 4, 2)) = "29" Then
                                TempVersion = "MT_404A_Scroll_29KQE"
                            Else
                                TempVersion = "MT_404A_Scroll_KQE"
                            End If

                        ElseIf UCase(Mid(Model, 1, 2)) = "ZB" Then
                            TempVersion = "MT_404A_Scroll_KC"
                        ElseIf Left(Model, 2) = "ZS" And InStr(1, Model, "KA") > 0 Then
                            TempVersion = "MT_404A_Scroll_ZSKA"
                        Else
                            TempVersion = "MT_404A_Scroll"
                        End If
                    Case "407A", "407F", "448A", "449A"
                        ' For 448A or 449A, a ZB model with K5 after the first character takes the
                        ' 448 template before Application is looked at. Other cases go by MV, then
                        ' by K5, then to the default 407A template.
                        If (z_Refrigerant = "448A" Or z_Refrigerant = "449A") And UCase(Left(Model, 2)) = "ZB" And InStr(1, Model, "K5") > 1 Then
                            Manufacturer = "HFO-" + Refrigerant
                            ProductType = "VALRERIX SCROLL®"
                            TempVersion = "MT_448_Scroll"
                        ElseIf Application = "MV" Then
                            If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                                Manufacturer = "HFC-" + Refrigerant
                                ProductType = "VALRERIX SCROLL®"
                                TempVersion = "MV_407A_ScrollZFBKVE"
                            Else
                                Manufacturer = "HFC-" + Refrigerant
                                ProductType = "VALRERIX SCROLL®"
                                TempVersion = "MV_407A_Scroll"
                            End If
                        ElseIf InStr(1, Model, "K5") > 1 Or InStr(1, Model, "K5") > 1 Then
                            Manufacturer = "HFC-" + Refrigerant
                            ProductType = "VALRERIX SCROLL®"
                            TempVersion = "MT_407A_Scroll_ZBK5"
                        Else
                            Manufacturer = "HFC-" + Refrigerant
                            ProductType = "VALRERIX SCROLL®"
                            TempVersion = "MT_407A_Scroll"
                        End If

                        ' Runs after whichever branch above was taken, so 448A and 449A end with
                        ' an HFO- label even on the paths that first set HFC-.
                        If UCase(Trim(Refrigerant)) = "448A" Or UCase(Trim(Refrigerant)) = "449A" Then
                            Manufacturer = "HFO-" + Refrigerant
                        End If
                    Case "410A"
                        Manufacturer = "HFC-" + Refrigerant
                        ProductType = "VALRERIX SCROLL®"
                        ' ZBD69 and ZBD78 share one template regardless of application. Other 410A
                        ' models choose by Application MV versus anything else.
                        If UCase(Mid(Model, 1, 5)) = "ZBD69" Or UCase(Mid(Model, 1, 5)) = "ZBD78" Then
                            TempVersion = "MT_410A_Scroll_ZBD69"
                        Else
                            If Application = "MV" Then
                                TempVersion = "MV_410A_Scroll"
                            Else
                                TempVersion = "MT_410A_Scroll"
                            End If


                        End If
                    Case "448A", "449A"
                        If Model.ToUpper.StartsWith("ZB") And InStr(1, Model, "K5") > 1 Then
                            Manufacturer = "HFO-" + Refrigerant
                            ProductType = "VALRERIX SCROLL®"
                            TempVersion = "MT_448_Scroll"
                        End If

                End Select
            Case "S"
                s_Refrigerant = UCase(Trim(Refrigerant))
                Select Case s_Refrigerant
                    Case "22"
                        Manufacturer = "RENVEDEX®  HCFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_22_Semi-Herm"
                    ' 404A and the three 407 blends share one template, while the label still
                    ' shows the refrigerant passed.
                    Case "404A", "407A", "407F", "407C"
                        Manufacturer = "RENVEDEX®  HFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_404A_Semi-Herm"
                    Case "12"
                        Manufacturer = "RENVEDEX®  CFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        ' For 12, the tests run in order: a 9R prefix, then NR or MR, then EWB2,
                        ' which shares the 90_145 template. Anything else gets the plain
                        ' semi-hermetic 12 template.
                        If UCase(Mid(Model, 1, 2)) = "9R" Then
                            TempVersion = "MT_12_Semi-Herm_90_130"
                        ElseIf UCase(Mid(Model, 1, 2)) = "NR" Or UCase(Mid(Model, 1, 2)) = "MR" Then
                            TempVersion = "MT_12_Semi-Herm_90_145"
                        ElseIf UCase(Mid(Model, 1, 4)) = "EWB2" Then
                            TempVersion = "MT_12_Semi-Herm_90_145"
                        Else
                            TempVersion = "MT_12_Semi-Herm"
                        End If
                    Case "502"
                        Manufacturer = "RENVEDEX®  HCFC-" + Refrigerant
                        ProductType = "COMPRESSOR"
                        TempVersion = "MT_502_Semi-Herm"
                End Select
            Case "D"
                d_Refrigerant = UCase(Trim(Refrigerant))
                Select Case d_Refrigerant
                    Case "22"
                        Manufacturer = "RENVEDEX®  HCFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        ' For MD, the 3DE, 3DK, 3DP and 3DT prefixes select the MOD templates, and
                        ' a fifth character of S adds the _S variant. Other MD models make the
                        ' same S test for the non-MOD templates.
                        If Application = "MD" Then
                            If UCase(Mid(Model, 1, 3)) = "3DE" Or UCase(Mid(Model, 1, 3)) = "3DK" Or UCase(Mid(Model, 1, 3)) = "3DP" Or UCase(Mid(Model, 1, 3)) = "3DT" Then
                                If UCase(Mid(Model, 5, 1)) = "S" Then
                                    TempVersion = "MD_22_DiscusMOD_S"
                                Else
                                    TempVersion = "MD_22_DiscusMOD"
                                End If
                            ElseIf UCase(Mid(Model, 5, 1)) = "S" Then
                                TempVersion = "MD_22_Discus_S"
                            Else
                                TempVersion = "MD_22_Discus"
                            End If
                        Else
                            ' Right is taken from the trimmed model, so trailing spaces do not
                            ' hide the AWX suffix. The comparison is not upper-cased, so a
                            ' lower-case "awx" does not match.
                            If Right(Trim(Model), 3) = "AWX" Then
                                TempVersion = "MD_22_Discus_AWX"
                            Else
                                TempVersion = "MT_22_Discus"
                            End If
                        End If
                    Case "404A", "507"
                        Manufacturer = "RENVEDEX®  HFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        If Application = "MD" Then
                            If UCase(Mid(Model, 1, 3)) = "3DE" Or UCase(Mid(Model, 1, 3)) = "3DK" Or UCase(Mid(Model, 1, 3)) = "3DP" Or UCase(Mid(Model, 1, 3)) = "3DT" Then
                                If UCase(Mid(Model, 5, 1)) = "S" Then
                                    TempVersion = "MD_404A_DiscusMOD_S"
                                Else
                                    TempVersion = "MD_404A_DiscusMOD"
                                End If
                            ElseIf UCase(Mid(Model, 5, 1)) = "S" Then
                                TempVersion = "MD_404A_Discus_S"
                            ElseIf Right(Trim(Model), 3) = "AWX" Then
                                TempVersion = "MD_404A_Discus_AWX"
                            Else
                                TempVersion = "MD_404A_Discus"
                            End If
                        Else
                            TempVersion = "MT_404A_Discus"
                        End If
                    Case "502"
                        Manufacturer = "RENVEDEX®  HCFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        ' Four-character prefixes 9DB1 and 9DS1 select the _25 template; every
                        ' other 502 model uses the plain 502 one.
                        If UCase(Mid(Model, 1, 4)) = "9DB1" Or UCase(Mid(Model, 1, 4)) = "9DS1" Then
                            TempVersion = "MT_502_Discus_25"
                        Else
                            TempVersion = "MT_502_Discus"
                        End If
                    Case "12"
                        Manufacturer = "RENVEDEX®  CFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        TempVersion = "MT_12_Discus"
                    Case "407A", "407C", "407F"
                        Manufacturer = "RENVEDEX®  HFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        ' This fifth-character test is not upper-cased, so only a capital S
                        ' selects the _S template. These refrigerants take MD templates whatever
                        ' the application.
                        If Mid(Model, 5, 1) = "S" Then
                            TempVersion = "MD_407A_Discus_S"
                        Else
                            TempVersion = "MD_407A_Discus"
                        End If
                    Case "410A"
                        ' 410A and 134A labels carry no brand prefix, only the refrigerant class
                        ' and value.
                        Manufacturer = "HFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        TempVersion = "MD_410A_Discus_3P"
                    Case "134A"
                        Manufacturer = "HFC-" + Refrigerant
                        ProductType = "DISCUS® COMPRESSOR"
                        TempVersion = "MD_134a_Discus"
                End Select
            ' Unknown family codes are the only case that fills every slot: "0" markers plus a
            ' message naming the trimmed code. This replaces the "50% LOADED" set earlier for MM.
            ' A known family with an unlisted refrigerant returns Nothing in these slots instead.
            Case Else
                TempVersion = "0"
                Manufacturer = "The Product Type " + Trim(ProdType) + " does not exist."
                ProductType = "0"
                LoadCondition = "0"
        End Select

        ' Slot order is fixed: template name, label, product type, load condition.
        sMT_Sort(0) = TempVersion
        sMT_Sort(1) = Manufacturer
        sMT_Sort(2) = ProductType
        sMT_Sort(3) = LoadCondition
        ' Assigning to the function name sets the return value; the array goes back as built, with
        ' index 4 still Nothing.
        MT_Sort = sMT_Sort

    End Function

End Class
