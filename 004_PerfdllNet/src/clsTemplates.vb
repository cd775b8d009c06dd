' Maps a compressor's product type, refrigerant, model, manufacturer and application codes to a
' template name and the title lines shown with it. Each *_Sort method stands alone and keeps no
' state. It walks nested Select Case blocks on trimmed selectors and returns a String array
' holding the template, title, subtitle and second title at indexes 0 to 3. Outside HR_Sort, an
' unknown product type gives template "0" and an error message as the title. A known type with no
' matching refrigerant, manufacturer or application leaves those entries Nothing. Option Strict
' Off lets CA_Sort, CL_Sort and CM_Sort omit a return type and return the array as Object.
Option Strict Off
Option Explicit On
Partial Public Class clsTemplates


    ''' <summary>
    ''' ProdType is trimmed but not upper-cased, so "z" falls to Case Else. Refrigerant is matched
    ''' upper-cased, but the title uses the raw argument, so "410a" gives "HFC-410a". Both
    ''' refrigerants share one scroll template and differ only in the title prefix. Model is never
    ''' read.
    ''' </summary>
    Public Function CA_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal mfg As String)
        Dim sTitle As String
        Dim sSubTitle As String
        Dim sTitle2 As String
        ' Five slots are declared, 0 through 4. Only 0 to 3 are filled, so slot 4 always stays
        ' Nothing.
        Dim varray(4) As String
        Dim template As String

        Select Case Trim(ProdType)
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        sTitle = "HCFC-" & Refrigerant
                        sSubTitle = Trim(mfg) & " SCROLL"
                        template = "CA_22_Scroll"
                    Case "410A"
                        sTitle = "HFC-" & Refrigerant
                        sSubTitle = Trim(mfg) & " SCROLL"
                        template = "CA_22_Scroll"
                End Select


            ' Only 404A is handled under "D". Any other refrigerant returns all four entries as
            ' Nothing.
            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        sTitle = "HFC-" & Refrigerant
                        sSubTitle = Trim(mfg) & " Semi-Hermetic"

                        template = "LD_404A_Discus"
                End Select
            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        sTitle = "HCFC-" & Refrigerant
                        sSubTitle = Trim(mfg) & " Semi-Hermetic"

                        template = "CA_22_SH"

                End Select

            ' In this method sTitle2 is set only here. Successful matches leave slot 3 Nothing,
            ' while this sentinel case puts "0" in every slot except the title.
            Case Else
                template = "0"
                sTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                sSubTitle = "0"
                sTitle2 = "0"

        End Select

        varray(0) = template
        varray(1) = sTitle
        varray(2) = sSubTitle
        varray(3) = sTitle2
        CA_Sort = varray

    End Function
    ''' <summary>
    ''' Under "D", the manufacturer picks the template. The two consecutive Selects test the same
    ''' upper-cased manufacturer against different names, so at most one of them assigns. The
    ''' subtitle keeps the trimmed manufacturer in the caller's original case.
    ''' </summary>
    Public Function CL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal mfg As String)
        Dim sTitle As String
        Dim sSubTitle As String
        Dim sTitle2 As String
        Dim varray(4) As String
        Dim template As String

        Select Case Trim(ProdType)


            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        Select Case Trim(UCase(mfg))
                            Case "CARLYLE"

                                sTitle = "HFC-" & Refrigerant
                                sSubTitle = Trim(mfg) & " Semi-Hermetic"
                                template = "LD_404A_Discus_CA"

                        End Select
                        Select Case Trim(UCase(mfg))
                            Case "BITZER"

                                sTitle = "HFC-" & Refrigerant
                                sSubTitle = Trim(mfg) & " Semi-Hermetic"
                                template = "LD_404A_Discus_B"

                        End Select

                    ' For refrigerant 22 only one manufacturer is matched. Any other manufacturer
                    ' leaves template and titles Nothing, not the "0" sentinel.
                    Case "22"
                        Select Case Trim(UCase(mfg))
                            Case "BITZER"

                                sTitle = "HCFC-" & Refrigerant
                                sSubTitle = Trim(mfg) & " Semi-Hermetic"
                                template = "LD_22_Discus"
                        End Select
                End Select

            Case Else
                template = "0"
                sTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                sSubTitle = "0"
                sTitle2 = "0"

        End Select

        varray(0) = template
        varray(1) = sTitle
        varray(2) = sSubTitle
        varray(3) = sTitle2
        CL_Sort = varray

    End Function

    ''' <summary>
    ''' Same shape and matching rules as CL_Sort, but each manufacturer maps to a different template
    ''' name.
    ''' </summary>
    Public Function CM_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal mfg As String)
        Dim sTitle As String
        Dim sSubTitle As String
        Dim sTitle2 As String
        Dim varray(4) As String
        Dim template As String

        Select Case Trim(ProdType)


            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        Select Case Trim(UCase(mfg))
                            Case "BITZER"

                                sTitle = "HFC-" & Refrigerant
                                sSubTitle = Trim(mfg) & " Semi-Hermetic"
                                template = "MB_404A_Discus"
                        End Select
                        Select Case Trim(UCase(mfg))
                            Case "CARLYLE"
                                sTitle = "HFC-" & Refrigerant
                                sSubTitle = Trim(mfg) & " Semi-Hermetic"
                                template = "MD_404A_Discus_CA"
                        End Select
                    Case "22"
                        Select Case Trim(UCase(mfg))
                            Case "BITZER"
                                sTitle = "HCFC-" & Refrigerant
                                sSubTitle = Trim(mfg) & " Semi-Hermetic"
                                template = "MB_22_Discus"
                        End Select

                End Select

            Case Else
                template = "0"
                sTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                sSubTitle = "0"
                sTitle2 = "0"

        End Select

        varray(0) = template
        varray(1) = sTitle
        varray(2) = sSubTitle
        varray(3) = sTitle2
        CM_Sort = varray

    End Function

    ''' <summary>
    ''' Application, not Refrigerant, chooses the template. Refrigerant only appears in the title,
    ''' so any refrigerant still returns one of these fixed template names.
    ''' </summary>
    Public Function X2_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Application As String) As String()
        Dim sTitle As String
        Dim sSubTitle As String
        Dim sTitle2 As String
        Dim varray(4) As String
        Dim template As String

        Select Case Trim(ProdType)
            Case "S"
                Select Case UCase(Trim(Application))
                    Case "X2"


                        ' The title reads "HFC- " with a space before the refrigerant, so "404A"
                        ' gives "RENVEDEX® HFC- 404A".
                        sTitle = "RENVEDEX® HFC- " & Refrigerant
                        sSubTitle = "COMPRESSOR"

                        template = "X2_404A_Semi-Herm"
                    Case "X3"

                        sTitle = "RENVEDEX® HFC- " & Refrigerant
                        sSubTitle = "COMPRESSOR"

                        template = "X3_404A_Semi-Herm"
                End Select


            ' Under "H", X2 reuses the template chosen for "S" with X2, while X3 gets its own
            ' template.
            Case "H"
                Select Case UCase(Trim(Application))
                    Case "X2"

                        sTitle = "RENVEDEX® HFC- " & Refrigerant
                        sSubTitle = "COMPRESSOR"
                        template = "X2_404A_Semi-Herm"
                    Case "X3"


                        sTitle = "RENVEDEX® HFC- " & Refrigerant
                        sSubTitle = "COMPRESSOR"

                        template = "X3_404A_Hermetic"
                End Select


            Case Else
                template = "0"
                sTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                sSubTitle = "0"
                sTitle2 = "0"

        End Select

        varray(0) = template
        varray(1) = sTitle
        varray(2) = sSubTitle
        varray(3) = sTitle2
        X2_Sort = varray

    End Function

    ''' <summary>
    ''' HR_Sort has no Case Else. An unknown product type returns all entries Nothing instead of the
    ''' "0" sentinel used by the other methods.
    ''' </summary>
    Public Function HR_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Dim sTitle As String
        Dim sSubTitle As String
        Dim sTitle2 As String
        Dim varray(4) As String
        Dim template As String

        Select Case Trim(ProdType)
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"

                        ' The model must start with "ZH" in any case and contain "KCE" from the
                        ' second character on; InStr is case-sensitive here. For "ZH13KCE-TFD",
                        ' InStr returns 5, which is greater than 1, so it matches. "And" evaluates
                        ' both sides, so a Nothing Model fails on ToUpper before InStr runs.
                        If Model.ToUpper.StartsWith("ZH") And InStr(2, Model, "KCE") > 1 Then

                            sTitle = "HFC-" & Refrigerant
                            sSubTitle = "VALRERIX SCROLL®"

                            template = "HR_134a_Scroll"
                        End If

                End Select

        End Select

        varray(0) = template
        varray(1) = sTitle
        varray(2) = sSubTitle
        varray(3) = sTitle2
        HR_Sort = varray

    End Function

    ''' <summary>
    ''' sTitle2 starts as the literal text "Null", not Nothing. Slot 3 therefore always holds a
    ''' string: "Null", one of the tandem descriptions, or "0".
    ''' </summary>
    Public Function HP_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()

        Dim sTitle As String
        Dim sSubTitle As String
        Dim sTitle2 As String = "Null"
        Dim varray(4) As String
        Dim template As String

        ' Application is compared exactly, with no Trim or case folding, so "hb" leaves sTitle2 as
        ' "Null". This runs before the product-type Select, so Case Else below can still replace
        ' it.
        If Application = "HB" Then sTitle2 = "Larger Model Of Uneven Tandem" Else If Application = "HC" Then sTitle2 = "Smaller Model Of Uneven Tandem"

        Select Case Trim(ProdType)
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "407C"
                        Select Case Microsoft.VisualBasic.Left(Model, 2)
                            Case "ZW"

                                sTitle = "HCFC-" & Refrigerant
                                sSubTitle = "VALRERIX SCROLL®"

                                template = "HE_22_Scroll_ZW"

                                sTitle = "HCFC-" & Refrigerant
                                sSubTitle = "VALRERIX SCROLL®"

                                template = "HP_407C_Scroll"
                            Case Else
                                sTitle = "HCFC-" & Refrigerant
                                sSubTitle = "VALRERIX SCROLL®"

                                template = "HP_407C_Scroll"
                        End Select

                    Case "134A"


                        sTitle = "HFC-" & Refrigerant
                        sSubTitle = "VALRERIX SCROLL®"

                        template = "HP_134a_Scroll"

                    Case "22"

                        sTitle = "HCFC-" & Refrigerant
                        sSubTitle = "VALRERIX SCROLL®"

                        ' The titles are set before this Select. An application outside the listed
                        ' codes returns the titles with template Nothing. HB and HC share the HA
                        ' template and differ only in sTitle2.
                        Select Case Application

                            Case "HI"

                                template = "HI_22_Scroll"

                            Case "HH"

                                template = "HH_22_Scroll"

                            Case "HE"

                                template = "HE_22_Scroll"
                            Case "HA", "HB", "HC"
                                template = "HA_22_Scroll"

                        End Select

                    ' The three refrigerants share one branch. Only application "HE" yields a
                    ' template for all of them; other applications leave every entry Nothing
                    ' except sTitle2.
                    Case "404A", "507", "410A"

                        Select Case Application

                            Case "HE"

                                sTitle = "HFC-" & Refrigerant
                                sSubTitle = "VALRERIX SCROLL®"

                                template = "HE_22_Scroll"

                            ' Under "HI", only refrigerant 410A with a model starting "ZPI" in any
                            ' case gets a template. 404A and 507 under "HI" return template and
                            ' titles as Nothing.
                            Case "HI"
                                If UCase(Trim(Refrigerant)) = "410A" And Model.ToUpper.StartsWith("ZPI") And Model.ToUpper.Contains("ZPI") Then

                                    sTitle = "HFC-" & Refrigerant
                                    sSubTitle = "VALRERIX SCROLL®"

                                    template = "HT_410A_Scroll_ZHI_K1P"

                                End If
                        End Select
                End Select

            ' Under "H" only refrigerant 22 is handled; other refrigerants leave template and
            ' titles Nothing.
            Case "H"
                Select Case UCase(Trim(Refrigerant))

                    Case "22"

                        sTitle = "DORVINO®  HCFC-" & Refrigerant
                        sSubTitle = "COMPRESSOR"

                        template = "HP_22_Hermetic"

                End Select

            ' Setting sTitle2 to "0" here overrides any tandem description set earlier for HB or
            ' HC.
            Case Else
                template = "0"
                sTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                sSubTitle = "0"
                sTitle2 = "0"

        End Select

        varray(0) = template
        varray(1) = sTitle
        varray(2) = sSubTitle
        varray(3) = sTitle2
        HP_Sort = varray

    End Function

End Class
