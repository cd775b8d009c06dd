' Maps a compressor selection to a report template name and three heading strings, with one
' function for the LV family and one for the LT family. Each function branches first on the
' trimmed product type code, then on the trimmed, upper-cased refrigerant, and in some branches on
' the Application code, Yes/Y option flags, or prefixes and suffixes of the model string. Results
' come back as a string array whose indices 0 to 3 hold template, title, subtitle and subsubtitle.
' An unknown product type yields "0" in template, subtitle and subsubtitle, with an error message
' as the title. A known product type whose other inputs match no case leaves the affected strings
' empty instead.
Partial Public Class clsTemplates


#Region "Template Data"

    ''' <summary>
    ''' Custom selection criteria for a LV Model
    ''' </summary>
    Public Function LV_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Application As String, ByVal Model As String) As String()

        ' All four result strings start empty, so any input combination that no inner Case handles
        ' returns empty strings rather than the "0" values used for an unknown product type.
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        ' Declared with upper bound 4, so it has five slots; only indices 0 to 3 are filled below,
        ' in the order template, title, subtitle, subsubtitle.
        Dim ReturnData(4) As String

        ' Set before the product switch and kept for every known product type, including ones
        ' whose refrigerant matches nothing; only the unknown-product branch overwrites it with
        ' "0". Application is compared as given, without trimming or case change.
        If Application = "LM" Then
            Subsubtitle = "50% LOADED"
        End If

        ' Only the product type is trimmed here. Refrigerant matching below uses the trimmed,
        ' upper-cased value, but titles concatenate Refrigerant exactly as passed, so an input of
        ' " 404a" matches the 404A case and yields the title "HFC- 404a".
        Select Case Trim(ProdType)

            ' Refrigerants outside the four listed groups leave title, subtitle and template empty
            ' but keep any 50% LOADED subsubtitle.
            Case "Z"
                Select Case UCase(Trim(Refrigerant))

                    Case "404A", "507"
                        Title = "HFC-" & Refrigerant
                        ' ChrW(174) appends the registered-trademark sign to the brand text.
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        ' Mid with start 1 and length 3 takes the first three characters,
                        ' returning a shorter string when Model is shorter. A model beginning ZFD
                        ' or ZMD in any case selects the LM template, and every other model
                        ' selects the LV one.
                        If UCase(Mid(Model, 1, 3)) = "ZFD" Or UCase(Mid(Model, 1, 3)) = "ZMD" Then
                            Template = "LM_404A_Scroll"
                        Else
                            Template = "LV_404A_Scroll"
                        End If
                    Case "22"
                        Title = "HCFC-" & Refrigerant
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        Template = "LV_22_Scroll"
                    Case "407A", "407C", "407F"
                        Title = "HCFC-" & Refrigerant
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        ' InStr returns the 1-based position of KVE, or 0 when it is absent. An
                        ' occurrence anywhere in Model selects the plain 407A template; otherwise
                        ' the K5 variant is used for all three 407 refrigerants.
                        If InStr(1, Model, "KVE") > 0 Then
                            Template = "LV_407A_Scroll"
                        Else
                            Template = "LV_407A_Scroll_K5"
                        End If
                    Case "134A"
                        Title = "HFC-" & Refrigerant
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        Template = "LV_134a_Scroll"
                End Select

            ' The screw branch handles only 404A and 22; any other refrigerant leaves template,
            ' title and subtitle empty.
            Case "B"
                Select Case UCase(Trim(Refrigerant))

                    Case "404A"
                        Title = "VALRERIX" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "SCREW COMPRESSOR"
                        Template = "LV_404A_Screw"
                    Case "22"
                        Title = "VALRERIX" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "SCREW COMPRESSOR"
                        Template = "LV_22_Screw"
                End Select

            ' Result for an unrecognised product type. Callers can test index 0 for "0" to detect
            ' it, and the title carries the message text.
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

        ' Assigning to the function name sets the return value.
        LV_Sort = ReturnData

    End Function

    ''' <summary>
    ''' Custom selection criteria for a LT Model
    ''' </summary>
    Public Function LT_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Booster As String, ByVal DemCool As String, ByVal Model As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal Application As String) As String()

        ' Same result layout and empty defaults as LV_Sort. Here the subsubtitle is set only to
        ' "0" for an unknown product type, so index 3 is otherwise empty.
        Dim Template As String = ""
        Dim Title As String = ""
        Dim Subtitle As String = ""
        Dim Subsubtitle As String = ""
        Dim ReturnData(4) As String

        Select Case Trim(ProdType)

            ' Product type V ignores Refrigerant, Application and Model and always returns the
            ' same template; the refrigerant only appears in the title.
            Case "V"
                Title = "Vilter" & ChrW(174) & "  HFC-" & Refrigerant
                Subtitle = "COMPRESSOR"
                Template = "2V_22_SHVilter"
            Case "A"
                ' Unlisted refrigerants leave all strings empty for product type A.
                Select Case UCase(Trim(Refrigerant))

                    Case "134A"
                        Title = "COPELAWELD" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_134a_Aspera"
                    Case "404A"
                        Title = "COPELAWELD" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_404A_Aspera"
                    Case "502"
                        Title = "COPELAWELD" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_502_Aspera"
                    Case "22"
                        Title = "VALRERIX" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_22_Aspera"

                    ' For 290 the Application must be exactly LT or LA; any other value leaves all
                    ' strings empty.
                    Case "290"
                        Select Case Application
                            Case "LT"
                                Title = "VALRERIX" & ChrW(174) & "  HF-" & Refrigerant
                                Subtitle = "COMPRESSOR"
                                Template = "LT_290_Aspera"

                            Case "LA"
                                Title = "VALRERIX" & ChrW(174) & "  HF-" & Refrigerant
                                Subtitle = "COMPRESSOR"
                                Template = "LA_290_Aspera"
                        End Select

                End Select
            Case "B"
                Select Case UCase(Trim(Refrigerant))

                    Case "404A"
                        Title = "VALRERIX" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "SCREW COMPRESSOR"
                        Template = "LT_404A_Screw"
                    Case "22"
                        Title = "VALRERIX" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "SCREW COMPRESSOR"
                        Template = "LT_22_Screw"
                End Select

            Case "H"
                ' The hermetic branch picks one template per refrigerant, except 290 and
                ' 448A/449A, which further depend on Application and Model.
                Select Case UCase(Trim(Refrigerant))

                    Case "22"
                        Title = "COPELAWELD" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_22_Hermetic"
                    Case "404A", "507"
                        Title = "COPELAWELD" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_404A_Hermetic"
                    Case "502"
                        Title = "COPELAWELD" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_502_Hermetic"
                    Case "12"
                        Title = "COPELAWELD" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_12_Hermetic"
                    Case "290"
                        Select Case Application
                            Case "LT"
                                Title = "COPELAWELD" & ChrW(174) & "  HF-" & Refrigerant
                                Subtitle = "COMPRESSOR"
                                Template = "LT_290_Hermetic"

                            Case "LA"
                                Title = "COPELAWELD" & ChrW(174) & "  HF-" & Refrigerant
                                Subtitle = "COMPRESSOR"
                                Template = "LA_290_Hermetic"

                        End Select
                    ' 448A and 449A share one template pair and are handled only when Application
                    ' is LT. The model check trims and upper-cases first, so " rft..." also
                    ' selects the RFT template. Model must not be Nothing here because instance
                    ' methods are called on it.
                    Case "448A", "449A"
                        Select Case Application
                            Case "LT"
                                If Model.Trim().ToUpper().StartsWith("RFT") Then
                                    Title = "COPELAWELD" & ChrW(174) & "  HFO-" & Refrigerant
                                    Subtitle = "COMPRESSOR"
                                    Template = "LT_448A_Hermetic_RFT"
                                Else
                                    Title = "COPELAWELD" & ChrW(174) & "  HFO-" & Refrigerant
                                    Subtitle = "COMPRESSOR"
                                    Template = "LT_448A_Hermetic"
                                End If
                        End Select
                End Select

            Case "D"
                Select Case UCase(Trim(Refrigerant))

                    Case "22"
                        ' Booster is tested first, so a model flagged both as booster and
                        ' demand-cooled gets the booster template. A flag counts as set only when
                        ' it trims to exactly Yes or Y.
                        If Trim(Booster) = "Yes" Or Trim(Booster) = "Y" Then
                            Template = "BS_22_Discus_Booster"
                            Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                            Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                        ElseIf Trim(DemCool) = "Yes" Or Trim(DemCool) = "Y" Then
                            Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                            Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                            ' Right takes the last three characters of the trimmed model, so a
                            ' model ending in AWX selects the AWX template.
                            If Right(Trim(Model), 3) = "AWX" Then
                                Template = "LD_22_Discus_AWX"
                            Else
                                Template = "LT_22_Discus_DemCool"
                            End If

                        Else
                            Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                            Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                            Template = "LT_22_Discus"
                        End If
                    Case "404A"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"

                        ' Only the LD application distinguishes model variants; any other
                        ' application uses the single LT template.
                        If Application = "LD" Then
                            ' The prefix test runs before the AWX suffix test, so a 3DG model that
                            ' also ends in AWX still gets the MOD template.
                            If UCase(Mid(Model, 1, 3)) = "3DG" Or UCase(Mid(Model, 1, 3)) = "3DH" Or UCase(Mid(Model, 1, 3)) = "3DJ" Or UCase(Mid(Model, 1, 3)) = "3DR" Then
                                Template = "LD_404A_DiscusMOD"
                            ElseIf Right(Trim(Model), 3) = "AWX" Then
                                Template = "LD_404A_Discus_AWX"
                            Else
                                Template = "LD_404A_Discus"
                            End If
                        Else
                            Template = "LT_404A_Discus"
                        End If

                    Case "502"
                        Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                        Template = "LT_502_Discus"
                    ' 507 reuses the 404A templates but skips the prefix and AWX checks done for
                    ' 404A.
                    Case "507"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"

                        If Application = "LD" Then
                            Template = "LD_404A_Discus"
                        Else
                            Template = "LT_404A_Discus"
                        End If

                    Case "12"
                        Title = "COPELAMETIC" & ChrW(174) & "  CFC-" & Refrigerant
                        Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                        Template = "LT_12_Discus"

                    Case "407A", "407C", "407F"
                        ' For LD, the title is shorter and the subtitle reads semi-hermetic, while
                        ' LS and every other application use the branded Discus wording. LD models
                        ' with the same four prefixes checked for 404A reuse the 404A MOD
                        ' template.
                        If Application = "LD" Then
                            If UCase(Mid(Model, 1, 3)) = "3DG" Or UCase(Mid(Model, 1, 3)) = "3DH" Or UCase(Mid(Model, 1, 3)) = "3DJ" Or UCase(Mid(Model, 1, 3)) = "3DR" Then
                                Title = "HFC-" & Refrigerant
                                Subtitle = " Semi-Hermetic"
                                Template = "LD_404A_DiscusMOD"
                            Else
                                Title = "HFC-" & Refrigerant
                                Subtitle = " Semi-Hermetic"
                                Template = "LD_407A_Discus"
                            End If
                        ElseIf Application = "LS" Then
                            Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                            Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                            Template = "LS_407A_Discus"
                        Else
                            Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                            Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                            Template = "LT_407A_Discus"
                        End If


                    Case "410A"
                        Title = "HFC-" & Refrigerant
                        Subtitle = "DISCUS" & ChrW(174) & " COMPRESSOR"
                        Template = "LT_410A_Discus_3P"
                End Select

            ' Application LN is checked before the refrigerant and always selects the LN 404A
            ' scroll template, whatever refrigerant is given.
            Case "Z"
                Select Case Application
                    Case "LN"
                        Title = "HFC-" & Refrigerant
                        Subtitle = "VALRERIX SCROLL" & ChrW(174)
                        Template = "LN_404A_Scroll"

                    Case Else
                        Select Case UCase(Trim(Refrigerant))
                            Case "404A", "507", "448A", "449A"
                                ' 448A and 449A share the 404A template and differ only in the HFO
                                ' title prefix.
                                If UCase(Trim(Refrigerant)) = "448A" Or UCase(Trim(Refrigerant)) = "449A" Then
                                    Title = "HFO-" & Refrigerant
                                Else
                                    Title = "HFC-" & Refrigerant
                                End If

                                Subtitle = "VALRERIX SCROLL" & ChrW(174)
                                Template = "LT_404A_Scroll"
                            Case "134A"
                                Title = "HFC-" & Refrigerant
                                Subtitle = "VALRERIX SCROLL" & ChrW(174)
                                Template = "LT_134a_Scroll"
                            Case "290"
                                ' Searching from position 2, InStr returns a position of at least
                                ' 2 when KCU is present, so the > 1 test means KCU occurs after
                                ' the first character. For example, ZB15KCU gives position 5 and
                                ' selects the 290 template, while a 290 model failing either test
                                ' leaves all strings empty.
                                If Model.ToUpper().StartsWith("ZB") And InStr(2, Model, "KCU") > 1 Then
                                    Title = "HC-" & Refrigerant
                                    Subtitle = "VALRERIX SCROLL" & ChrW(174)
                                    Template = "LT_290_Scroll"
                                End If
                            ' Refrigerants not listed fall through with empty results.
                            Case Else

                        End Select
                End Select
            Case "S"
                Select Case UCase(Trim(Refrigerant))

                    Case "22"
                        Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"

                        ' Model prefixes are checked in order: 9T, then 4S or 6S, then a leading
                        ' K, then the default template. For 9T the two-stage-with-subcooling flag
                        ' wins over plain two-stage; if neither is Yes or Y, the template stays
                        ' empty while title and subtitle are already set.
                        If UCase(Mid(Model, 1, 2)) = "9T" Then
                            If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                                Template = "LT_22_Semi-Herm_2St_SC"
                            ElseIf Trim(TwoStg) = "Yes" Or Trim(TwoStg) = "Y" Then
                                Template = "LT_22_Semi-Herm_2St"
                            End If
                        ElseIf UCase(Mid(Model, 1, 2)) = "4S" Or UCase(Mid(Model, 1, 2)) = "6S" Then
                            Template = "LT_22_Semi-Herm-S"
                        ElseIf UCase(Left(Model, 1)) = "K" Then
                            Template = "LT_22_Semi-Herm_K"
                        Else
                            Template = "LT_22_Semi-Herm"
                        End If
                    ' 407F is not listed in this branch, so for product type S it returns empty
                    ' strings.
                    Case "404A", "407A", "407C"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"

                        If Application = "LD" Then
                            Template = "LD_404A_Semi-Herm"
                        Else
                            Template = "LT_404A_Semi-Herm"
                        End If

                    Case "12"
                        Title = "COPELAMETIC" & ChrW(174) & "  CFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        ' Order matters here. The 9R test comes first, then the listed K and E
                        ' prefixes pick LT_502_Semi-Herm, and only then does any remaining K
                        ' model, or one of the listed H prefixes, pick the _0 variant. For
                        ' example, KWT... goes to LT_502_Semi-Herm, KAJ... to LT_502_Semi-Herm_0,
                        ' and other models to LT_12_Semi-Herm.
                        If UCase(Mid(Model, 1, 2)) = "9R" Then
                            Template = "LT_12_Semi-Herm_9R"
                        ElseIf UCase(Mid(Model, 1, 3)) = "KWT" Or UCase(Mid(Model, 1, 3)) = "KWA" Or UCase(Mid(Model, 1, 4)) = "KAT1" Or UCase(Mid(Model, 1, 4)) = "KWT1" Or UCase(Mid(Model, 1, 4)) = "KAG2" Or UCase(Mid(Model, 1, 4)) = "KWG2" Or UCase(Mid(Model, 1, 4)) = "EWJ2" Or UCase(Mid(Model, 1, 4)) = "EWV2" Then
                            Template = "LT_502_Semi-Herm"
                        ElseIf UCase(Mid(Model, 1, 1)) = "K" Or UCase(Mid(Model, 1, 4)) = "HWT2" Or UCase(Mid(Model, 1, 4)) = "HWK2" Or UCase(Mid(Model, 1, 4)) = "HAJ2" Or UCase(Mid(Model, 1, 4)) = "HWJ2" Then
                            Template = "LT_502_Semi-Herm_0"
                        Else
                            Template = "LT_12_Semi-Herm"
                        End If
                    Case "502"
                        Title = "COPELAMETIC" & ChrW(174) & "  HCFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        ' The first test compares a nine-character prefix, so only models starting
                        ' with that full string qualify; the other three tests use four-character
                        ' prefixes.
                        If UCase(Mid(Model, 1, 9)) = "9RS3-1010" Or UCase(Mid(Model, 1, 4)) = "EWA1" Or UCase(Mid(Model, 1, 4)) = "HWK2" Or UCase(Mid(Model, 1, 4)) = "HWF2" Then
                            Template = "LT_502_Semi-Herm_0"
                        Else
                            Template = "LT_502_Semi-Herm"
                        End If
                    Case "507"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_404A_Semi-Herm"
                    Case "134A"
                        Title = "COPELAMETIC" & ChrW(174) & "  HFC-" & Refrigerant
                        Subtitle = "COMPRESSOR"
                        Template = "LT_134A_Semi-Herm"
                End Select

            ' Same "0" result and message as in LV_Sort.
            Case Else
                Template = "0"
                Title = "The Product Type " & Trim(ProdType) & " does not exist."
                Subtitle = "0"
                Subsubtitle = "0"
        End Select

        ' The index order matches LV_Sort, so callers can read both results the same way.
        ReturnData(0) = Template
        ReturnData(1) = Title
        ReturnData(2) = Subtitle
        ReturnData(3) = Subsubtitle

        LT_Sort = ReturnData

    End Function

#End Region

End Class
