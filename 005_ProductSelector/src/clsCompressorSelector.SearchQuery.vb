' Builds the SQL text that lists candidate compressors, with their rating coefficients, from the
' current search criteria. The criteria are read from _structCompressorSearchCriteria and from the
' CompressorSearchCriteria property, and shared flags come from clsCommonUtility. BuildSearchQuery
' first prepares reusable condition fragments for modulation, family and model-prefix rules. It
' then picks one fragment each for refrigerant, frequency, voltage, phase, product type,
' application and availability. Non-empty fragments are joined with AND behind a fixed SELECT over
' CompressorList, dbo_Rating, ProductType, PublicationCode and Application, then oil type and
' ordering are added. In "digital & std." mode the statement is doubled into a UNION, and the
' finished text is returned without being run.
#Region " Imports "

Imports DataAccessLayer
Imports System.Data.SqlClient
Imports EnergyCalculator.clsEnergyCalculator
Imports ProjectInfo
Imports CommonUtility
Imports PerfDLL.SelectorDataTypes


#End Region

Partial Public Class clsCompressorSelector

#Region "Private Methods"

    ''' <summary>
    ''' Reads the criteria and the shared utility flags and returns one SQL statement. Every
    ''' fragment is a local variable rebuilt on each call, so nothing carries over from an earlier
    ''' search and the order of earlier calls does not matter.
    ''' </summary>
    Private Function BuildSearchQuery() As String
        ' Any exception raised while building is thrown on to the caller by the Catch below.
        ' Examples are a criteria string left as Nothing reaching ToLower, or a TemperatureRange
        ' shorter than three characters reaching Substring(0, 3).
        Try
            'construct SQL string
            ''''''''''''''''''''''''''''''''
            'Where Clause Variable
            ''''''''''''''''''''''''''''''''
            Dim szWhere_Application As String = ""
            Dim szWhere_Voltage As String = ""
            Dim szWhere_Frequency As String = ""
            Dim szWhere_RefNo As String = ""
            Dim szWhere_Model As String = ""
            Dim szWhere_Availability As String = ""
            Dim szWhere_Phase As String = ""
            Dim szWhere_Product As String = ""
            Dim szWhere_Family As String = ""
            Dim szWhere_Modulated As String = ""
            Dim szWhere_OilType As String = ""
            Dim szWhere_ModelNoLike As String = ""
            Dim szWhere_ExcludeFamily As String = ""
            Dim szWhere_IsNewDiscus As String = ""
            Dim szWhere_UnloadersAndTandem As String = ""
            Dim szWhere_3DX4DX As String = ""
            Dim szWhere_StandardCubs As String = ""
            Dim szWhere_Digital As String = ""
            Dim szWhere_Standard As String = ""
            Dim szWhere_Scroll As String = ""

            ' Every fragment starts as "". A Select Case with no matching branch therefore leaves
            ' its fragment empty, and the assembly near the end checks each optional fragment for
            ' "" before writing it, so no empty AND term appears.
            szWhere_Digital = "" : szWhere_Standard = "" : szWhere_Scroll = "" : szWhere_Family = "" : szWhere_RefNo = "" : szWhere_Model = ""
            szWhere_OilType = "" : szWhere_Application = "" : szWhere_Voltage = "" : szWhere_Frequency = "" : szWhere_Phase = ""
            szWhere_Product = "" : szWhere_ModelNoLike = "" : szWhere_Availability = ""
            ' Leaves out rows whose FC_Family begins with 4d or 6d. The leading and trailing
            ' spaces let this text sit after And or after other text without words running
            ' together. It is used directly by the "all" and "digital & std." modes and inside the
            ' two fragments below when IsNewDiscusModelSelected is set.
            szWhere_ExcludeFamily = " Not FC_Family like '4d%' and Not FC_Family like '6d%' "
            ' Starts with And so it can be appended straight onto a finished modulation condition.
            ' For example, a condition X followed by this text reads "X And  Not FC_Family like
            ' '4d%' and Not FC_Family like '6d%'".
            szWhere_IsNewDiscus = "And " & szWhere_ExcludeFamily
            ' Besides the family exclusion, drops models matching 4D_X% or 6D_X%, where the
            ' underscore matches any one character in the same LIKE dialect that uses % for any
            ' run. It is appended to the non-modulated condition when IsNewDiscusModelSelected is
            ' set.
            szWhere_3DX4DX = "And FC_Model Not Like '4D_X%' And FC_Model Not Like '6D_X%' And" & szWhere_ExcludeFamily

            ' Builds an OR chain of model-position tests. Mid(FC_Model, 3, 1) is the third
            ' character, counting from 1, so a model text starting 'ZBD' gives 'D'. The chain also
            ' accepts any row whose FC_Tandem, FC_Unloader1 or FC_Unloader2 is 'Y' on its own, so
            ' the narrower terms that also require one of those flags add no further rows.
            szWhere_UnloadersAndTandem = " (Mid(FC_Model, 3, 1) = 'U' And (FC_Tandem = 'Y'))"
            szWhere_UnloadersAndTandem &= "  or (Mid(FC_Model, 4, 1) = 'U' And (FC_Tandem = 'Y') And Mid(FC_Model, 3, 1) = 'D')"
            szWhere_UnloadersAndTandem &= "  or ((FC_Tandem = 'Y') And Mid(FC_Model, 3, 1) = 'D')"
            szWhere_UnloadersAndTandem &= "  or (FC_Tandem = 'Y')"
            szWhere_UnloadersAndTandem &= "  or (Mid(FC_Model, 4, 1) = 'D' And RT_ProdType = 'D')"
            szWhere_UnloadersAndTandem &= "  or (Mid(FC_Model, 4, 1) = 'X' And RT_ProdType = 'D')"
            szWhere_UnloadersAndTandem &= "  or (Mid(FC_Model, 3, 1) = 'D' And RT_ProdType = 'Z')"
            szWhere_UnloadersAndTandem &= "  or ((FC_Unloader1 = 'Y') And RT_ProdType = 'D')"
            szWhere_UnloadersAndTandem &= "  or (Mid(FC_Model, 3, 1) = 'S' And RT_ProdType = 'Z')"
            szWhere_UnloadersAndTandem &= "  or ((FC_Unloader2 = 'Y') And RT_ProdType = 'D')"
            szWhere_UnloadersAndTandem &= "  or (FC_Unloader2 = 'Y') or (FC_Unloader1 = 'Y') "

            ' Negates nearly the same OR chain as szWhere_UnloadersAndTandem. It leaves out the
            ' fourth-character 'X' with RT_ProdType 'D' term, and models with 'X' in fourth place
            ' are instead kept out by the Not Mid(FC_Model,4,1) = 'X' test at the end of
            ' szStdCubs50Hz.
            szWhere_StandardCubs = " not ((Mid(FC_Model, 3, 1) = 'U' And (FC_Tandem = 'Y')"
            szWhere_StandardCubs &= "  or (Mid(FC_Model, 4, 1) = 'U' And (FC_Tandem = 'Y') And Mid(FC_Model, 3, 1) = 'D')"
            szWhere_StandardCubs &= "  or ((FC_Tandem = 'Y') And Mid(FC_Model, 3, 1) = 'D')"
            szWhere_StandardCubs &= "  or (FC_Tandem = 'Y')"
            szWhere_StandardCubs &= "  or (Mid(FC_Model, 4, 1) = 'D' And RT_ProdType = 'D')"
            szWhere_StandardCubs &= "  or (Mid(FC_Model, 3, 1) = 'D' And RT_ProdType = 'Z')"
            szWhere_StandardCubs &= "  or ((FC_Unloader1 = 'Y') And RT_ProdType = 'D')"
            szWhere_StandardCubs &= "  or (Mid(FC_Model, 3, 1) = 'S' And RT_ProdType = 'Z')"
            szWhere_StandardCubs &= "  or ((FC_Unloader2 = 'Y') And RT_ProdType = 'D')"
            szWhere_StandardCubs &= "  or (FC_Unloader2 = 'Y')or (FC_Unloader1 = 'Y'))) "

            ' Lists model prefixes to keep out of the non-modulated result, and also excludes any
            ' model whose fourth character is 'X'. szStdCubs60Hz below holds the same prefix list
            ' as positive matches, so the two are complements apart from the 'X' test.
            Dim szStdCubs50Hz = "  (FC_Model Not like '4de%' and FC_Model Not like '4dc%' and FC_Model Not like '4dk%' and FC_Model Not like '4dr%' and FC_Model Not like '6dk%'"
            szStdCubs50Hz &= "  and FC_Model Not like '6dw%' and FC_Model Not like '6dm%' and FC_Model Not like '6dr%' and FC_Model Not like '6dc%' and FC_Model Not like '6de%'"
            szStdCubs50Hz &= "  and FC_Model Not like '4dn%' and FC_Model Not like '4dp%' and FC_Model Not like '4DS%' and FC_Model Not like '3de%' and FC_Model Not like '3dp%'"
            szStdCubs50Hz &= "  and FC_Model Not like '3dk%' and FC_Model Not like '3dt%' and FC_Model Not like '3dh%' and FC_Model Not like '3dj%' and FC_Model Not like '3dg%'"
            szStdCubs50Hz &= "  and FC_Model Not like '3dr%' and FC_Model Not like '6dp%' and FC_Model Not like '6dy%' and FC_Model Not like '6dn%' and FC_Model Not like '6ds%' and FC_Model Not like '6dd%'"
            szStdCubs50Hz &= "  and FC_Model Not like '6df%' and Not Mid(FC_Model,4,1) = 'X' )"

            ' Joins the prefix exclusions onto the negated chain, so a non-modulated row must pass
            ' both.
            szWhere_StandardCubs &= " and " & szStdCubs50Hz


            ' Holds the same prefixes as szStdCubs50Hz, but OR-ed so that any match passes. Its
            ' only use is to widen the modulated condition just below.
            Dim szStdCubs60Hz = "  (FC_Model like '4de%' or FC_Model  like '4dc%' or FC_Model  like '4dk%' or FC_Model like '4dr%' or FC_Model like '6dk%'"
            szStdCubs60Hz &= "  or FC_Model like '6dw%' or FC_Model like '6dm%' or FC_Model like '6dr%' or FC_Model like '6dc%' or FC_Model like '6de%'"
            szStdCubs60Hz &= "  or FC_Model like '4dn%' or FC_Model like '4dp%' or FC_Model like '4DS%' or FC_Model like '3de%' or FC_Model like '3dp%'"
            szStdCubs60Hz &= "  or FC_Model like '3dk%' or FC_Model like '3dt%' or FC_Model like '3dh%' or FC_Model like '3dj%' or FC_Model like '3dg%'"
            szStdCubs60Hz &= "  or FC_Model like '3dr%' or FC_Model like '6dp%' or FC_Model like '6dy%' or FC_Model like '6dn%' or FC_Model like '6ds%' or FC_Model like '6dd%'"
            szStdCubs60Hz &= "  or FC_Model like '6df%')"


            ' Wraps the whole OR chain, together with the prefix list, in one pair of parentheses.
            ' Without it, an AND placed after it, such as the IsNewDiscus exclusion, would bind
            ' only to the last OR term. For "modulated only", a row passes if any chain term holds
            ' or its model starts with one of those prefixes.
            szWhere_UnloadersAndTandem = "(" & szWhere_UnloadersAndTandem & " or " & szStdCubs60Hz & ")"

            ' Excludes much the same model prefixes as szStdCubs50Hz, but for 6dm it drops only
            ' 6dm3 and 6dmn rather than every 6dm model. It has no fourth-character 'X' test.
            szWhere_Digital = " (FC_Model Not like '4de%' and FC_Model Not like '4dc%' and FC_Model Not like '4dk%' and FC_Model Not like '4dr%' and FC_Model Not like '6dk%'"
            szWhere_Digital &= "  and FC_Model Not like '6dw%' and FC_Model Not like '6dm3%'and FC_Model Not like '6dmn%' and FC_Model Not like '6dr%' and FC_Model Not like '6dr%' and FC_Model Not like '6dc%'"
            szWhere_Digital &= "  and FC_Model Not like '6de%' and FC_Model Not like '4dn%' and FC_Model Not like '4dp%' and FC_Model Not like '4ds%' and FC_Model Not like '3de%'"
            szWhere_Digital &= "  and FC_Model Not like '3dp%' and FC_Model Not like '3dk%' and FC_Model Not like '3dt%' and FC_Model Not like '6dp%' and FC_Model Not like '6dy%'"
            szWhere_Digital &= "  and FC_Model Not like '6dn%' and FC_Model Not like '6ds%' and FC_Model Not like '6dd%' and FC_Model Not like '6df%' and FC_Model Not like '3de%'"
            szWhere_Digital &= "  and FC_Model Not like '3dp%' and FC_Model Not like '3dk%' and FC_Model Not like '3dt%'"
            szWhere_Digital &= "  and FC_Model Not like '3dh%' and FC_Model Not like '3dj%' and FC_Model Not like '3dg%' and FC_Model Not like '3dr%') "

            ' Matches rows whose two unloader columns hold the empty string. This exact text is
            ' also searched for by String.Replace when the "digital & std." union is built, and
            ' that search is case- and space-sensitive. Changing the spacing or casing here stops
            ' the substitution from matching.
            szWhere_Scroll = " FC_unloader1='' and FC_Unloader2='' "

            ' Default family condition: scroll rows with 'D' as the third model character, or
            ' tandem rows with 'D' as the third character. It is used only as the replacement for
            ' szWhere_Scroll in the second half of the "digital & std." union. It is narrowed
            ' further down for scroll products.
            szWhere_Family = " ((Mid(FC_Model, 3, 1) = 'D' And RT_ProdType = 'Z') or (Mid(FC_Model, 4, 1) = 'U' And (FC_Tandem = 'Y') And Mid(FC_Model, 3, 1) = 'D')  or ((FC_Tandem = 'Y') And Mid(FC_Model, 3, 1) = 'D'))"

            '********************************Refrigerant******************************
            Select Case UCase(_structCompressorSearchCriteria.Refrigerant.RefrigerantName)


                ' The name is upper-cased first, so "r-410a" matches "R-410A" and yields
                ' FC_Refrigerant = '410A'. The column is compared against the code without the R-
                ' prefix.
                Case "R-12"
                    szWhere_RefNo = " FC_Refrigerant = '12' "
                Case "R-134A"
                    szWhere_RefNo = " FC_Refrigerant = '134A' "
                Case "R-22"
                    szWhere_RefNo = " FC_Refrigerant = '22' "
                Case "R-245FA"
                    szWhere_RefNo = " FC_Refrigerant = '245FA' "
                Case "R-290"
                    szWhere_RefNo = " FC_Refrigerant = '290' "
                Case "R-404A"
                    szWhere_RefNo = " FC_Refrigerant = '404A' "
                Case "R-407C"
                    szWhere_RefNo = " FC_Refrigerant = '407C' "
                Case "R-407A"
                    szWhere_RefNo = " FC_Refrigerant = '407A' "
                Case "R-407F"
                    szWhere_RefNo = " FC_Refrigerant = '407F' "
                Case "R-407H"
                    szWhere_RefNo = " FC_Refrigerant = '407H' "
                Case "R-410A"
                    szWhere_RefNo = " FC_Refrigerant = '410A' "
                Case "R-502"
                    szWhere_RefNo = " FC_Refrigerant = '502' "
                Case "R-507"
                    szWhere_RefNo = " FC_Refrigerant = '507' "

                Case "R-32"
                    szWhere_RefNo = " FC_Refrigerant = '32' "
                Case "R-448A"
                    szWhere_RefNo = " FC_Refrigerant = '448A' "
                Case "R-449A"
                    szWhere_RefNo = " FC_Refrigerant = '449A' "
                Case "R-450A"
                    szWhere_RefNo = " FC_Refrigerant = '450A' "
                Case "R-452A"
                    szWhere_RefNo = " FC_Refrigerant = '452A' "
                Case "R-452B"
                    szWhere_RefNo = " FC_Refrigerant = '452B' "
                Case "R-454B"
                    szWhere_RefNo = " FC_Refrigerant = '454B' "
                Case "R-454A"
                    szWhere_RefNo = " FC_Refrigerant = '454A' "
                Case "R-454C"
                    szWhere_RefNo = " FC_Refrigerant = '454C' "
                Case "R-455A"
                    szWhere_RefNo = " FC_Refrigerant = '455A' "
                Case "R-744"
                    szWhere_RefNo = " FC_Refrigerant = '744' "
                Case "R-513A"
                    szWhere_RefNo = " FC_Refrigerant = '513A' "
                ' Any other name, including an empty one, selects a list of codes instead of a
                ' single code. Every path through this Select Case therefore leaves szWhere_RefNo
                ' non-empty, and the WHERE assembly relies on that when the application filter is
                ' empty.
                Case Else

                    ' The mode is compared lower-cased, so "Vapor Injected" matches.
                    ' Vapor-injected searches get a shorter list. With preliminary models enabled
                    ' that list also holds '22', '245FA' and '32'.
                    If CompressorSearchCriteria.Modulated.ToLower() = "vapor injected" Then
                        If clsCommonUtility.IsPreliminaryModels Then
                            szWhere_RefNo = " FC_Refrigerant IN ('22', '245FA','32','404A','410A','407A','448A','449A','450A','507','513A','452A','452B','454B','407H', '454A', '454C', '455A') "

                        Else
                            szWhere_RefNo = " FC_Refrigerant IN ('404A','407A','448A','449A','450A','410A','507','513A','452A','452B','454B','407H', '454A', '454C', '455A') "

                        End If

                    Else
                        ' All other modes accept a wider list, which adds codes such as '12',
                        ' '134A', '407C', '502' and '744'.
                        szWhere_RefNo = " FC_Refrigerant IN  ('12','134A','22', '245FA', '32','404A','410A','407C','407A','407F','448A','449A','450A','502','507','744','513A','452A','452B','454B','407H', '454A', '454C', '455A') "


                    End If

            End Select

            '********************************Frequency*******************************
            Select Case _structCompressorSearchCriteria.Frequency
                ' A setting of 50 or 60 pins FC_Frequency to that value. The voltage range is then
                ' mapped to a set of allowed last characters of FC_Model, plus a check on
                ' NominalVoltage.
                Case 50
                    szWhere_Frequency = " FC_Frequency = 50 "

                    ' For a range, the first three characters of NominalVoltage are compared as
                    ' text. A value '220-240' gives '220', which lies between '200' and '240', so
                    ' it passes "200-240". A VoltageRange that matches no case leaves
                    ' szWhere_Voltage empty, and no voltage term is added.
                    Select Case UCase(_structCompressorSearchCriteria.VoltageRange)
                        Case "100-200"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN  ('V','T','A','5','R','C','8','K','N','U') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='100' AND Mid([NominalVoltage],1,3)<='200')"
                        Case "200-240"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN  ('V','T','J','Z','G','Z','S','5','R','C','8','K','N','U','L') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='200' AND Mid([NominalVoltage],1,3)<='240')"
                        Case "265"
                            ' LIKE 'NA' has no wildcard here, so only models whose last two
                            ' characters are exactly NA pass.
                            szWhere_Voltage = " RIGHT(FC_Model,2) LIKE 'NA' "
                            szWhere_Voltage &= " AND NominalVoltage='265'"
                        Case "380-420"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','M','L','K','N','P') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='380' AND Mid([NominalVoltage],1,3)<='420')"
                        Case "460"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','M','L','K','N') "
                            szWhere_Voltage &= " AND NominalVoltage='460'"
                        Case "500"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                            szWhere_Voltage &= " AND NominalVoltage='500'"
                        Case "575"
                            szWhere_Voltage = " RIGHT(FC_Model,2) LIKE 'NA' "
                            szWhere_Voltage &= " AND NominalVoltage='575'"
                    End Select

                ' Same structure as the 50 case, with its own last-character set for each range.
                ' For example, "575" at 60 looks for models ending in 'E', while at 50 it looks
                ' for models ending in NA.
                Case 60
                    szWhere_Frequency = " FC_Frequency = 60 "

                    Select Case UCase(_structCompressorSearchCriteria.VoltageRange)
                        Case "100-200"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('A','5','8','U') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='100' AND Mid([NominalVoltage],1,3)<='200')"
                        Case "200-240"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('V','H','B','5','C','K','8','U','N') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='200' AND Mid([NominalVoltage],1,3)<='240')"
                        Case "265"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('J','Q')"
                            szWhere_Voltage &= " AND NominalVoltage='265'"
                        Case "380-420"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','N','X','8','7','P') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='380' AND Mid([NominalVoltage],1,3)<='420')"
                        Case "460"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','N','X','8','7') "
                            szWhere_Voltage &= " AND NominalVoltage='460'"
                        Case "500"
                            szWhere_Voltage = " RIGHT(FC_Model,2) LIKE 'NA' "
                            szWhere_Voltage &= " AND NominalVoltage='500'"
                        Case "575"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                            szWhere_Voltage &= " AND NominalVoltage='575'"

                    End Select

                ' Any frequency other than 50 or 60, including 0, keeps every row with a positive
                ' frequency. Each voltage range then gets its own wider set of last characters.
                ' For example, "200-240" combines the letters used at 50 and at 60.
                Case Else
                    szWhere_Frequency = " FC_Frequency > 0 "
                    Select Case UCase(_structCompressorSearchCriteria.VoltageRange)
                        Case "100-200"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('V','T','A','5','R','C','8','K','N','U') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='100' AND Mid([NominalVoltage],1,3)<='200')"
                        Case "200-240"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('H','B','5','V','T','J', 'Z','G','Z','S','5','R','C','8','K','N','U','L') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='200' AND Mid([NominalVoltage],1,3)<='240')"
                        Case "265"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('J','Q')"
                            szWhere_Voltage &= " AND NominalVoltage='265'"
                        Case "380-420"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','L','M','N','X','8','7') "
                            szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='380' AND Mid([NominalVoltage],1,3)<='420')"
                        Case "460"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','L','M','N','X','8','7') "
                            szWhere_Voltage &= " AND NominalVoltage='460'"
                        Case "500"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                            szWhere_Voltage &= " AND NominalVoltage='500'"
                        Case "575"
                            szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                            szWhere_Voltage &= " AND NominalVoltage='575'"

                    End Select
            End Select

            ' R-744 is handled again after the general mapping and overwrites the frequency and
            ' voltage fragments. For 100-200, 200-240, 265, 500 and 575, only the model's last
            ' characters are checked and the NominalVoltage test is dropped. 380-420 and 460 keep
            ' the NominalVoltage test, and their 380-420 letter sets are narrower than the general
            ' ones.
            If UCase(_structCompressorSearchCriteria.Refrigerant.RefrigerantName) = "R-744" Then
                szWhere_RefNo = " FC_Refrigerant = '744' "
                Select Case (_structCompressorSearchCriteria.Frequency)
                    Case 50
                        szWhere_Frequency = " FC_Frequency = 50 "
                        Select Case UCase(_structCompressorSearchCriteria.VoltageRange)
                            Case "100-200"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN  ('V','T','A','5','R','C','8','K','N','U') "
                            Case "200-240"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN  ('V','T','J','Z','G','Z','S','5','R','C','8','K','N','U','L') "
                            Case "265"
                                szWhere_Voltage = " RIGHT(FC_Model,2) LIKE 'NA' "
                            Case "380-420"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','M','L','K','N') "
                                szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='380' AND Mid([NominalVoltage],1,3)<='420')"
                            Case "460"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','M','L','K','N') "
                                szWhere_Voltage &= " AND NominalVoltage='460'"
                            Case "500"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                            Case "575"
                                szWhere_Voltage = " RIGHT(FC_Model,2) LIKE 'NA' "
                        End Select
                    Case 60
                        szWhere_Frequency = " FC_Frequency = 60 "
                        Select Case UCase(_structCompressorSearchCriteria.VoltageRange)
                            Case "100-200"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('A','5','8','U') "
                            Case "200-240"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('V','H','B','5','C','K','8','U','N') "
                            Case "265"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('J','Q')"
                            Case "380-420"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','N','X','8','7') "
                                szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='380' AND Mid([NominalVoltage],1,3)<='420')"
                            Case "460"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','N','X','8','7') "
                                szWhere_Voltage &= " AND NominalVoltage='460'"
                            Case "500"
                                szWhere_Voltage = " RIGHT(FC_Model,2) LIKE 'NA' "
                            Case "575"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                        End Select
                    Case Else
                        szWhere_Frequency = " FC_Frequency > 0 "
                        Select Case UCase(_structCompressorSearchCriteria.VoltageRange)
                            Case "100-200"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('V','T','A','5','R','C','8','K','N','U') "
                            Case "200-240"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('H','B','5','V','T','J', 'Z','G','Z','S','5','R','C','8','K','N','U','L') "
                            Case "265"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('J','Q')"
                            Case "380-420"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','N','X','8','7') "
                                szWhere_Voltage &= " AND (Mid([NominalVoltage],1,3)>='380' AND Mid([NominalVoltage],1,3)<='420')"
                            Case "460"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('D','K','N','X','8','7') "
                                szWhere_Voltage &= " AND NominalVoltage='460'"
                            Case "500"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                            Case "575"
                                szWhere_Voltage = " RIGHT(FC_Model,1) IN ('E') "
                        End Select
                End Select
            End If
            '*************************************Phase*******************************
            Select Case _structCompressorSearchCriteria.Phase
                ' Only 1 and 3 add a phase test. Any other value leaves blank spaces, which the
                ' assembly trims to empty and skips, so rows of every phase are returned.
                Case 1
                    szWhere_Phase = " RT_Phase = 1"
                Case 3
                    szWhere_Phase = " RT_Phase = 3 "
                Case Else
                    szWhere_Phase = "  "
            End Select

            '*************************************Product*******************************
            Select Case LCase(_structCompressorSearchCriteria.ProductType)
                ' Product type is compared lower-cased. The fallback list has no 'B', so rows of
                ' that product type appear only when "screw" is chosen.
                Case "scroll"
                    szWhere_Product = "    RT_ProdType = 'Z' "
                Case "discus"
                    szWhere_Product = "    RT_ProdType = 'D' "
                Case "hermetic"
                    szWhere_Product = "    RT_ProdType IN('H','A') "
                Case "screw"
                    szWhere_Product = "    RT_ProdType = 'B' "
                Case "semi-hermetic"
                    szWhere_Product = "    RT_ProdType = 'S' "
                Case Else
                    szWhere_Product = "    RT_ProdType IN('H','A','S','D','Z') "
            End Select

            '**************************************************AI/Rack*******************************************************
            If CommonUtility.clsCommonUtility.SeldalixParent = EnumSeldalixParent.ElleTec Then
                If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                    ' Only the first three letters of TemperatureRange count, so "High" and "high
                    ' temp" both match "hig". The range must be at least three characters long. A
                    ' range that matches no case leaves szWhere_Application as it was, which is
                    ' empty at this point.
                    Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                        Case "all"
                            ' For the full range, this branch takes its list from
                            ' ApplicationTempType instead of a fixed literal.
                            szWhere_Application = ApplicationTempType()
                        Case "low"
                            szWhere_Application = "FC_Application in ('LL','LT','LC','XL','BS','EA','L0','L5','LV','DC','EM','EF','X2','O4','O5','LM','LD','TC','LA')"
                        Case "med"
                            szWhere_Application = "FC_Application in('ML','MT','MV','EM','EA','EF','M0','M5','MV','MM','MD','TC')"
                        Case "hig"
                            szWhere_Application = "FC_Application in('HT','H5','HH','HL','HS','H3','H7','HV','HG','HD')"
                        Case "ext"
                            szWhere_Application = "FC_Application in('EM','EA','EF')"
                    End Select
                ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                    ' This list includes 'AE', which the plain branch leaves out. 'AE' is also one
                    ' of the codes that the query's Type column labels as VI.
                    szWhere_Application = "FC_Application in('AC','A2','A3','A5','A6','A7','AB','AH','AI','AL','AS','AO','AP','AE','WC','W4')"
                ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                    ' Adds 'HE' and 'HI' to 'HP'; the plain branch accepts 'HP' alone.
                    szWhere_Application = "FC_Application in('HP','HE','HI')"
                Else
                    ' Any other application text leaves no application filter in this branch.
                    szWhere_Application = ""
                End If

                Dim FC_Application As String = ""

                ' The modulation mode picks the model-shape condition. "all", "modulated only" and
                ' "non modulated" keep the application filter chosen above. "digital & std.",
                ' "vapor injected" and "liquid injected" overwrite it with their own lists. An
                ' unmatched mode leaves szWhere_Modulated empty.
                Select Case CompressorSearchCriteria.Modulated.ToLower()
                    Case "all"
                        szWhere_Modulated = ""
                        ' With IsNewDiscusModelSelected, "all" still drops the 4d and 6d families.
                        ' The fragment then starts with Not and receives its leading AND in the
                        ' folding step further down.
                        If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                            szWhere_Modulated &= szWhere_ExcludeFamily

                        End If

                    Case "modulated only"
                        '**************************************************Modulated*******************************************************
                        szWhere_Modulated = szWhere_UnloadersAndTandem
                        If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                            szWhere_Modulated &= szWhere_IsNewDiscus
                        End If

                    Case "non modulated"
                        ' Uses the negated chain plus the prefix exclusions. With
                        ' IsNewDiscusModelSelected, the X-model and family exclusions are appended
                        ' with their own leading And.
                        szWhere_Modulated = szWhere_StandardCubs
                        If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                            szWhere_Modulated &= szWhere_3DX4DX
                        End If

                    Case "digital & std."
                        ' Requires the model to avoid the digital-list prefixes and both unloader
                        ' columns to be empty. The szWhere_Scroll text placed here is the part
                        ' that the union step later replaces for "ai" applications.
                        szWhere_Modulated = szWhere_Digital & " AND " & szWhere_Scroll
                        If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                            szWhere_Modulated &= " And " & szWhere_ExcludeFamily
                        End If

                        ' In digital & std. mode the rack lists are narrowed. The full range is a
                        ' fixed literal without 'LV', 'MV' or 'HV', and the "ai" and "h" lists
                        ' lose 'AE', 'HE' and 'HI'.
                        If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                            Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                Case "all"
                                    szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','EF','X2','O4','O5','LD','ML','MT','EM','EA','M0','M5','MD','HT','H5','HH','HL','HS','H3','H7','HD')"
                                Case "low"
                                    szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','EF','X2','O4','O5','LD')"
                                Case "med"
                                    szWhere_Application = "FC_Application in('ML','MT','EM','EF','EA','M0','M5','MD')"
                                Case "hig"
                                    szWhere_Application = "FC_Application in('HT','H5','HH','HL','HS','H3','H7','HG','HD')"
                                Case "ext"
                                    szWhere_Application = "FC_Application in('EM','EA','EF')"
                            End Select

                        ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                            szWhere_Application = "FC_Application in('AC','A2','A3','A5','A6','A7','AB','AH','AI','AL','AS','AO','AP','WC','W4')"
                        ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                            szWhere_Application = "FC_Application in('HP')"
                        Else
                            szWhere_Application = ""
                        End If

                    ' Vapor-injected mode maps the temperature range to vapor codes; for example,
                    ' "low" gives ('LV','LM'). An "ext" range sets no application filter, so that
                    ' search is not limited by application.
                    Case "vapor injected"
                        If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                            Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                Case "all"
                                    szWhere_Application = " FC_Application IN ('LV','LM','MM','MV','HV','HG') AND FC_Application NOT IN ('HE','HI')"
                                Case "low"
                                    szWhere_Application = " FC_Application IN ('LV','LM')"
                                Case "med"
                                    szWhere_Application = " FC_Application IN ('MM','MV')"
                                Case "hig"
                                    szWhere_Application = " FC_Application IN ('HV','HG')"
                                Case "ext"
                                    szWhere_Application = ""

                            End Select
                        ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                            szWhere_Application = ""
                            szWhere_Application = " FC_Application IN ('AE')"
                        ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                            szWhere_Application = " FC_Application IN ('HE','HI')"
                        Else
                            ' For applications outside r, ai and h, "all" covers the vapor codes
                            ' for rack, ai and h together.
                            Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                Case "all"
                                    szWhere_Application = " FC_Application IN ('LV','LM','MM','MV','HV','HG','AE','HE','HI')"
                                Case "low"
                                    szWhere_Application = " FC_Application IN ('LV','LM')"
                                Case "med"
                                    szWhere_Application = " FC_Application IN ('MM','MV')"
                                Case "hig"
                                    szWhere_Application = " FC_Application IN ('HV','HG')"
                                Case "ext"
                                    szWhere_Application = ""
                            End Select
                        End If


                    ' Liquid-injected mode sets codes only for "all", "low" and "med". A "hig" or
                    ' "ext" range keeps whatever application filter was chosen earlier in this
                    ' branch.
                    Case "liquid injected"
                        Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                            Case "all"
                                szWhere_Application = " FC_Application IN ('LL','ML')"
                            Case "low"
                                szWhere_Application = " FC_Application IN ('LL')"
                            Case "med"
                                szWhere_Application = " FC_Application IN ('ML')"
                        End Select


                End Select
            Else
                ' VI-compressor projects use the same structure as the branch above. Here the
                ' fixed lists include the vapor codes for rack, ai and h, and the rack "all" list
                ' is a literal instead of coming from ApplicationTempType.
                If (CommonUtility.clsCommonUtility.IsProjectDetailsVICompressor) Then
                    'DI-3084 -----below lines needs to be added application types Rack Compressor (For VI only)--RACK
                    If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                        Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                            Case "all"
                                szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','LV','DC','EM','EF','X2','O4','O5','LM','LD','ML','MT','MV','EM','EA','M0','M5','MV','MM','MD','HT','H5','HH','HL','HS','H3','H7','HV','HG','HD')"
                            Case "low"
                                szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','LV','DC','EM','EF','X2','O4','O5','LM','LD')"
                            Case "med"
                                szWhere_Application = "FC_Application in('ML','MT','MV','EM','EA','EF','M0','M5','MV','MM','MD','TC')"
                            Case "hig"
                                szWhere_Application = "FC_Application in('HT','H5','HH','HL','HS','H3','H7','HV','HG','HD')"
                            Case "ext"
                                szWhere_Application = "FC_Application in('EM','EA','EF')"
                        End Select
                    ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                        szWhere_Application = "FC_Application in('AC','A2','A3','A5','A6','A7','AB','AH','AI','AL','AS','AO','AP','AE','WC','W4')"
                    ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                        szWhere_Application = "FC_Application in('HP','HE','HI')"
                    Else
                        szWhere_Application = ""
                    End If
                    Dim FC_Application As String = ""
                    Select Case CompressorSearchCriteria.Modulated.ToLower()
                        Case "all"
                            szWhere_Modulated = ""
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= szWhere_ExcludeFamily

                            End If
                        Case "modulated only"
                            szWhere_Modulated = szWhere_UnloadersAndTandem
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= szWhere_IsNewDiscus
                            End If
                        Case "non modulated"
                            szWhere_Modulated = szWhere_StandardCubs
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= szWhere_3DX4DX
                            End If
                        Case "digital & std."
                            szWhere_Modulated = szWhere_Digital & " AND " & szWhere_Scroll
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= " And " & szWhere_ExcludeFamily
                            End If

                            If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                                Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                    Case "all"
                                        ' As in the other branches, digital & std. replaces the
                                        ' rack lists with ones that contain no 'LV', 'MV' or 'HV'
                                        ' codes.
                                        szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','X2','O4','O5','LD','ML','MT','EF','EA','M0','M5','MD','HT','H5','HH','HL','HS','H3','H7','HD')"

                                    Case "low"
                                        szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','EF','X2','O4','O5','LD')"
                                    Case "med"
                                        szWhere_Application = "FC_Application in('ML','MT','EM','EA','EF','M0','M5','MD')"
                                    Case "hig"
                                        szWhere_Application = "FC_Application in('HT','H5','HH','HL','HS','H3','H7','HG','HD')"
                                    Case "ext"
                                        szWhere_Application = "FC_Application in('EM','EA','EF')"
                                End Select
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                                szWhere_Application = "FC_Application in('AC','A2','A3','A5','A6','A7','AB','AH','AI','AL','AS','AO','AP','WC','W4')"
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                                szWhere_Application = "FC_Application in('HP')"
                            Else
                                szWhere_Application = ""
                            End If

                        ' Same vapor-injected mapping as in the ElleTec branch, including "all"
                        ' for other applications covering 'AE', 'HE' and 'HI'.
                        Case "vapor injected"
                            If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                                Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                    Case "all"
                                        szWhere_Application = " FC_Application IN ('LV','LM','MM','MV','HV','HG') AND FC_Application NOT IN ('HE','HI')"
                                    Case "low"
                                        szWhere_Application = " FC_Application IN ('LV','LM')"
                                    Case "med"
                                        szWhere_Application = " FC_Application IN ('MM','MV')"
                                    Case "hig"
                                        szWhere_Application = " FC_Application IN ('HV','HG')"
                                    Case "ext"
                                        szWhere_Application = ""

                                End Select
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                                szWhere_Application = ""
                                szWhere_Application = " FC_Application IN ('AE')"
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                                szWhere_Application = " FC_Application IN ('HE','HI')"
                            Else
                                Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                    Case "all"
                                        szWhere_Application = " FC_Application IN ('LV','LM','MM','MV','HV','HG','AE','HE','HI')"
                                    Case "low"
                                        szWhere_Application = " FC_Application IN ('LV','LM')"
                                    Case "med"
                                        szWhere_Application = " FC_Application IN ('MM','MV')"
                                    Case "hig"
                                        szWhere_Application = " FC_Application IN ('HV','HG')"
                                    Case "ext"
                                        szWhere_Application = ""
                                End Select
                            End If
                        Case "liquid injected"
                            Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                Case "all"
                                    szWhere_Application = " FC_Application IN ('LL','ML')"
                                Case "low"
                                    szWhere_Application = " FC_Application IN ('LL')"
                                Case "med"
                                    szWhere_Application = " FC_Application IN ('ML')"
                            End Select
                    End Select
                Else

                    '**************************************************Rack*******************************************************
                    If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                        ' Plain branch: the rack lists carry no vapor codes such as 'LV', 'MV' or
                        ' 'HV', "ai" has no 'AE', and "h" accepts 'HP' only.
                        Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                            Case "all"
                                szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','X2','O4','O5','LD','ML','MT','EM','EA','EF','M0','M5','MD','HT','H5','HH','HL','HS','H3','H7','HD')"
                            Case "low"
                                szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','EF','X2','O4','O5','LD')"
                            Case "med"
                                szWhere_Application = "FC_Application in('ML','MT','EM','EA','EF','M0','M5','MD','TC')"
                            Case "hig"
                                szWhere_Application = "FC_Application in('HT','H5','HH','HL','HS','H3','H7','HD')"
                            Case "ext"
                                szWhere_Application = "FC_Application in('EM','EA','EF')"
                        End Select
                    ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                        szWhere_Application = "FC_Application in('AC','A2','A3','A5','A6','A7','AB','AH','AI','AL','AS','AO','AP','WC','W4')"
                    ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                        szWhere_Application = "FC_Application in('HP')"
                    Else
                        If Not clsCommonUtility.IsProjectDetailsVICompressor Then
                            ' For any other application text in this branch, every code except the
                            ' vapor ones is kept, so the application is still limited rather than
                            ' left open.
                            szWhere_Application = " FC_Application NOT IN ('LV','LM','MM','MV','HV','HG','AE')"
                        Else

                            szWhere_Application = "FC_Application NOT IN ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','X2','O4','O5','LD','ML','MT','EM','EA','EF','M0','M5','MD','HT','H5','HH','HL','HS','H3','H7','HD')"
                        End If
                    End If
                    Dim FC_Application As String = ""
                    ' Modulation handling matches the other two branches. Only the application
                    ' lists set by the last three modes differ.
                    Select Case CompressorSearchCriteria.Modulated.ToLower()
                        Case "all"
                            szWhere_Modulated = ""
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= szWhere_ExcludeFamily

                            End If
                        Case "modulated only"
                            szWhere_Modulated = szWhere_UnloadersAndTandem
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= szWhere_IsNewDiscus
                            End If
                        Case "non modulated"
                            szWhere_Modulated = szWhere_StandardCubs
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= szWhere_3DX4DX
                            End If
                        Case "digital & std."
                            szWhere_Modulated = szWhere_Digital & " AND " & szWhere_Scroll
                            If _structCompressorSearchCriteria.IsNewDiscusModelSelected Then
                                szWhere_Modulated &= " And " & szWhere_ExcludeFamily
                            End If

                            If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                                Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                    Case "all"
                                        szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','X2','O4','O5','LD','ML','MT','EM','EA','EF','M0','M5','MD','HT','H5','HH','HL','HS','H3','H7','HD')"

                                    Case "low"
                                        szWhere_Application = "FC_Application in ('LL','LT','LC','LA','XL','BS','EA','L0','L5','DC','EM','EF','X2','O4','O5','LD')"
                                    Case "med"
                                        szWhere_Application = "FC_Application in('ML','MT','EM','EA','EF','M0','M5','MD')"
                                    Case "hig"
                                        szWhere_Application = "FC_Application in('HT','H5','HH','HL','HS','H3','H7','HG','HD')"
                                    Case "ext"
                                        szWhere_Application = "FC_Application in('EM','EA','EF')"
                                End Select
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                                szWhere_Application = "FC_Application in('AC','A2','A3','A5','A6','A7','AB','AH','AI','AL','AS','AO','AP','WC','W4')"
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                                szWhere_Application = "FC_Application in('HP')"
                            Else
                                szWhere_Application = ""
                            End If

                        Case "vapor injected"
                            If CompressorSearchCriteria.Application.ToLower.StartsWith("r") Then
                                Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                    Case "all"
                                        szWhere_Application = " FC_Application IN ('LV','LM','MM','MV','HV','HG') AND FC_Application NOT IN ('HE','HI')"
                                    Case "low"
                                        szWhere_Application = " FC_Application IN ('LV','LM')"
                                    Case "med"
                                        szWhere_Application = " FC_Application IN ('MM','MV')"
                                    Case "hig"
                                        szWhere_Application = " FC_Application IN ('HV','HG')"
                                    Case "ext"
                                        szWhere_Application = ""

                                End Select
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                                szWhere_Application = ""
                                szWhere_Application = " FC_Application IN ('AE')"
                            ElseIf CompressorSearchCriteria.Application.ToLower.StartsWith("h") Then
                                szWhere_Application = " FC_Application IN ('HE','HI')"
                            Else

                                Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                    Case "all"
                                        ' Unlike the other two branches, "all" for other
                                        ' applications here keeps 'AE' but excludes 'HE' and 'HI'.
                                        szWhere_Application = " FC_Application IN ('LV','LM','MM','MV','HV','HG','AE') AND FC_Application NOT IN ('HE','HI')"
                                    Case "low"
                                        szWhere_Application = " FC_Application IN ('LV','LM')"
                                    Case "med"
                                        szWhere_Application = " FC_Application IN ('MM','MV')"
                                    Case "hig"
                                        szWhere_Application = " FC_Application IN ('HV','HG')"
                                    Case "ext"
                                        szWhere_Application = ""
                                End Select
                            End If
                        ' As elsewhere, only "all", "low" and "med" replace the application filter
                        ' in liquid-injected mode.
                        Case "liquid injected"
                            Select Case CompressorSearchCriteria.TemperatureRange.Substring(0, 3).ToLower
                                Case "all"
                                    szWhere_Application = " FC_Application IN ('LL','ML')"
                                Case "low"
                                    szWhere_Application = " FC_Application IN ('LL')"
                                Case "med"
                                    szWhere_Application = " FC_Application IN ('ML')"
                            End Select
                    End Select
                End If
            End If


            ' A model filter is added only for non-blank text. Each '*' becomes the wildcard '%',
            ' a single quote is doubled so it stays inside the literal, and a trailing '%' makes
            ' it a prefix match. Example: "zb*k" gives FC_Model like 'zb%k%'.
            If Not Trim(_structCompressorSearchCriteria.CompressorModelNoLike) = "" Then
                szWhere_ModelNoLike = "FC_Model like '" & CompressorSearchCriteria.CompressorModelNoLike.Trim.Replace("*", "%").Replace("'", "''") & "%'"
            End If

            ' Folds the model filter into szWhere_Modulated and gives the result a leading AND, so
            ' it can be appended directly after the earlier terms.
            If (Not szWhere_ModelNoLike = "") And (Not szWhere_Modulated = "") Then
                szWhere_Modulated = " AND (" & szWhere_Modulated & ")  AND " & szWhere_ModelNoLike
            ElseIf szWhere_ModelNoLike = "" And Not szWhere_Modulated = " " Then
                szWhere_Modulated = " AND " & szWhere_Modulated
            ElseIf szWhere_ModelNoLike = "" And szWhere_Modulated = " " Then
                szWhere_Modulated = " "
            Else
                ' Reached when a model filter exists but the modulation fragment is empty.
                szWhere_Modulated = " AND " & szWhere_ModelNoLike
            End If


            ' Availability values other than "all" map to FC_PubCode tests, compared lower-cased.
            ' With IsExcludeObsolete, every case except "preliminary only" and "obsolete" also
            ' requires FC_PubCode <> 'O'.
            If Not LCase(CompressorSearchCriteria.Availability) = "all" Then

                Select Case LCase(CompressorSearchCriteria.Availability.ToLower)
                    '*****************************************Availability***********************************************

                    Case "oem production"

                        ' OEM production accepts codes 'Y' and 'F'.
                        If clsCommonUtility.IsExcludeObsolete Then
                            szWhere_Availability = " ( FC_PubCode = 'Y' OR FC_PubCode = 'F' ) AND FC_PubCode <> 'O' "
                        Else
                            szWhere_Availability = " ( FC_PubCode = 'Y' OR FC_PubCode = 'F' ) "
                        End If

                    Case "service replacement"
                        If clsCommonUtility.IsExcludeObsolete Then
                            ' Service replacement accepts code 'W' only.
                            szWhere_Availability = " FC_PubCode In ('W') AND FC_PubCode <> 'O' "
                        Else
                            szWhere_Availability = " FC_PubCode = 'W' "
                        End If

                    Case "international availability"
                        If clsCommonUtility.IsExcludeObsolete Then
                            szWhere_Availability = " FC_PubCode = 'E' AND FC_PubCode <> 'O' "
                        Else
                            szWhere_Availability = " FC_PubCode = 'E' "
                        End If

                    Case "preliminary only"
                        If clsCommonUtility.IsPreliminaryModels Then
                            ' With preliminary models enabled, the spellings 'PRE', 'Pre' and 'P'
                            ' are each tested separately. Otherwise only rows whose code lies
                            ' outside the whole known list pass.
                            szWhere_Availability = " ((FC_PubCode = 'PRE') or  (FC_PubCode = 'Pre') or (FC_PubCode = 'P'))"
                        Else
                            szWhere_Availability = "(FC_PubCode Not In ('PRE','Pre','P','O','Y','R','N','W','E','C','A','F','X'))"
                        End If

                    Case "obsolete"
                        ' Returns obsolete rows only, whatever IsExcludeObsolete says.
                        szWhere_Availability = " FC_PubCode = 'O' "
                    Case "reference only"
                        If clsCommonUtility.IsExcludeObsolete Then
                            szWhere_Availability = " FC_PubCode = 'R' AND FC_PubCode <> 'O' "
                        Else
                            szWhere_Availability = " FC_PubCode = 'R' "
                        End If
                    Case "china use only"
                        If clsCommonUtility.IsExcludeObsolete Then
                            szWhere_Availability = " FC_PubCode = 'C' AND FC_PubCode <> 'O' "
                        Else
                            szWhere_Availability = " FC_PubCode = 'C' "
                        End If

                    Case Else ' including Obsoletes
                        If clsCommonUtility.IsExcludeObsolete Then ' If IsExcludeObsolete is set then the SZWhere_Availibility should always have this condition added.
                            szWhere_Availability = " FC_PubCode <> 'O' "
                        Else
                            szWhere_Availability = ""
                        End If
                End Select

            Else ''''''' For All condition
                ' For "all", obsolete rows are dropped when IsExcludeObsolete is set. In
                ' vapor-injected mode with preliminary models enabled, rows with ZXModel = 1 pass
                ' even when obsolete; without preliminary models, only ZXModel = 0 rows that are
                ' not obsolete pass.
                If clsCommonUtility.IsExcludeObsolete Then
                    If CompressorSearchCriteria.Modulated.ToLower() = "vapor injected" Then
                        If clsCommonUtility.IsPreliminaryModels Then
                            szWhere_Availability = " (FC_PubCode <> 'O' or ZXModel = 1)"
                        Else
                            szWhere_Availability = " (FC_PubCode <> 'O' and ZXModel = 0)"
                        End If
                    Else
                        szWhere_Availability = " FC_PubCode <> 'O' "
                    End If
                Else
                    ' Always-true term, so the code list appended next has a condition to follow.
                    szWhere_Availability = " 1=1 "
                End If
            End If

            ' For "all", a publication-code list is appended to whatever availability text was
            ' built. Rows whose code is outside that list never appear.
            If LCase(CompressorSearchCriteria.Availability) = "all" Then
                If clsCommonUtility.IsPreliminaryModels Then
                    ' The exact text " 1=1 " marks that obsolete rows are allowed, so 'O' is kept
                    ' in the code list. Any other availability text already decides which obsolete
                    ' rows pass, so 'O' is kept here as well. The preliminary codes are listed only
                    ' when preliminary models are enabled.
                    If szWhere_Availability = " 1=1 " Then
                        szWhere_Availability &= " AND FC_PubCode in ('PRE','Pre','P','O','Y','R','N','W','E','C','A','F','X', 'Z') "
                    Else
                        szWhere_Availability &= " AND FC_PubCode in ('PRE','Pre','P','O','Y','R','N','W','E','C','A','F','X', 'Z') "
                    End If
                Else
                    ' Without preliminary models, 'O' is in the list only when obsolete rows were
                    ' allowed. Example: with IsExcludeObsolete False the text becomes " 1=1  AND
                    ' FC_PubCode in ('O','Y',...)", and with it True the list starts at 'Y'.
                    If szWhere_Availability = " 1=1 " Then
                        szWhere_Availability &= " AND FC_PubCode in ('O','Y','W','R','N','E','C','A','F','X','Z') "
                    Else
                        szWhere_Availability &= " AND FC_PubCode in ('Y','W','R','N','E','C','A','F','X','Z') "
                    End If
                End If

            End If

            ' Every clause here ends with "AND ", because szWhere_Application, or szWhere_RefNo
            ' when the application filter is empty, is written directly after it. The API parent
            ' also drops ZPV and ZMD models.
            Dim szNotLikeClause = ""
            If clsCommonUtility.SeldalixParent = EnumSeldalixParent.API Then
                szNotLikeClause = "FC_Model Not like 'VS%' AND FC_Model Not like 'ZPV%' AND FC_Model Not like 'T%' AND FC_Model Not like 'ZMD%' AND "
            Else
                szNotLikeClause = "FC_Model Not like 'VS%' AND FC_Model Not like 'T%' AND "
            End If

            ' added K5 condition (2178)
            If (_structCompressorSearchCriteria.IsK5ScrollSelected) Then
                ' With IsK5ScrollSelected, the listed model prefixes and every model starting with
                ' Q are left out. The group also ends with AND, for the same reason as above.
                szNotLikeClause += " ( FC_Model Not like 'ZB56KC%' AND FC_Model Not like 'ZB75KC%' AND FC_Model Not like 'ZB92KC%' AND FC_Model Not like 'ZB11MC%' AND FC_Model Not like 'ZB56KCE%' AND FC_Model Not like 'ZB75KCE%' AND FC_Model Not like 'ZB92KCE%' AND FC_Model Not like 'ZB11MCE%' AND " & _
                                        " FC_Model Not like 'ZS56K4%' AND FC_Model Not like 'ZS75K4%' AND FC_Model Not like 'ZS92K4%' AND FC_Model Not like 'ZS11M4%' AND  FC_Model Not like 'ZS56K4E%' AND FC_Model Not like 'ZS75K4E%' AND FC_Model Not like 'ZS92K4E%' AND FC_Model Not like 'ZS11M4E%' AND " & _
                                        " FC_Model Not like 'ZF24K4%' AND FC_Model Not like 'ZF33K4%' AND FC_Model Not like 'ZF40K4%' AND FC_Model Not like 'ZF48K4%' AND  FC_Model Not like 'ZF24K4E%' AND FC_Model Not like 'ZF33K4E%' AND FC_Model Not like 'ZF40K4E%' AND FC_Model Not like 'ZF48K4E%' AND " & _
                                        " FC_Model Not like 'ZF24KVE%' AND FC_Model Not like 'ZF33KVE%' AND FC_Model Not like 'ZF40KVE%' AND FC_Model Not like 'ZF48KVE%' AND FC_Model Not like 'Q%') AND "
            End If

            ' added Rack condition (DI-2178)
            If (_structCompressorSearchCriteria.IsRackApproved) Then
                ' With IsRackApproved, further prefixes are left out. 'ZB%KQE%' uses % inside the
                ' pattern, and 'Z_H%' uses the underscore for any one character in second place.
                szNotLikeClause += " ( FC_Model Not like 'ZB50KCE%' AND  FC_Model Not like 'ZB58KCE%' AND FC_Model Not like 'ZB66KCE%' AND FC_Model Not like 'ZB76KCE%' AND FC_Model Not like 'ZB88KCE%' AND FC_Model Not like 'ZB95KCE%' AND  " & _
                                        " FC_Model Not like 'ZB114KCE%' AND FC_Model Not like 'ZBD107KCP%' AND FC_Model Not like 'ZBD58KCE%' AND FC_Model Not like 'ZBD76KCE%' AND FC_Model Not like 'ZBD69KCP%' AND FC_Model Not like 'ZBD78KCP%' AND FC_Model Not like 'ZP90KCE%' AND FC_Model Not like 'ZPD103KCE%' AND " & _
                                        " FC_Model Not like 'ZPD120KCE%' AND FC_Model Not like 'ZPD137KCE%' AND FC_Model Not like 'ZP144KCE%' AND FC_Model Not like 'ZPD154KCE%' AND FC_Model Not like 'ZPD181KCE%' AND FC_Model Not like 'ZPD182KCE%' AND " & _
                                        " FC_Model Not like 'ZMD%' AND FC_Model Not like 'ZX%' AND FC_Model Not like 'ZXI%' AND FC_Model Not like 'ZB%KQE%' AND FC_Model Not like 'ZS%KAE%' AND FC_Model Not like 'ZF%KAE%' AND FC_Model Not like 'Z_H%' ) AND "
            End If

            ' added NOT LIKE clause (meaning 'Not VS% and not %T') to exclude products (DI-84)
            Dim szQuery As String = "SELECT DISTINCT CompressorList.FC_RatingRefNo, CompressorList.FC_Model, CompressorList.FC_HighVoltage, CompressorList.FC_Refrigerant, CompressorList.FC_Frequency, CompressorList.FC_CFH, CompressorList.Unloader, dbo_Rating.RT_ApprVoltageCodes, dbo_Rating.RT_TestedVolts, dbo_Rating.RT_Phase, dbo_Rating.RT_Subcool, dbo_Rating.RT_Superheat, dbo_Rating.RT_ConstSuperHeat, dbo_Rating.RT_ReturnGasTemp, dbo_Rating.RT_ConstRG, dbo_Rating.RT_MinCond, dbo_Rating.RT_MaxCond, dbo_Rating.RT_MinEvap, dbo_Rating.RT_MaxEvap,dbo_Rating.RT_Ambient, dbo_Rating.RT_DemCool, dbo_Rating.RT_Booster, dbo_Rating.RT_TwoStg, dbo_Rating.RT_TwoStgwSC, dbo_Rating.RT_C0, dbo_Rating.RT_C1, dbo_Rating.RT_C2, dbo_Rating.RT_C3, dbo_Rating.RT_C4, dbo_Rating.RT_C5, dbo_Rating.RT_C6, dbo_Rating.RT_C7,dbo_Rating.RT_C8, dbo_Rating.RT_C9, dbo_Rating.RT_W0, dbo_Rating.RT_W1, dbo_Rating.RT_W2, dbo_Rating.RT_W3, dbo_Rating.RT_W4, dbo_Rating.RT_W5, dbo_Rating.RT_W6, dbo_Rating.RT_W7, dbo_Rating.RT_W8, dbo_Rating.RT_W9, dbo_Rating.RT_A0, dbo_Rating.RT_A1, dbo_Rating.RT_A2,dbo_Rating.RT_A3, dbo_Rating.RT_A4, dbo_Rating.RT_A5, dbo_Rating.RT_A6, dbo_Rating.RT_A7, dbo_Rating.RT_A8, dbo_Rating.RT_A9, dbo_Rating.RT_M0, dbo_Rating.RT_M1, dbo_Rating.RT_M2, dbo_Rating.RT_M3, dbo_Rating.RT_M4, dbo_Rating.RT_M5, dbo_Rating.RT_M6, dbo_Rating.RT_M7, dbo_Rating.RT_M8,dbo_Rating.RT_M9, dbo_Rating.RT_MidDew, dbo_Rating.RT_Accuracy, dbo_Rating.RT_Template, ProductType.Product_Type_Description, PublicationCode.Pub_Code_Description, CompressorList.FC_PubCode, dbo_Rating.RT_Application, dbo_Rating.RT_ProdType, CompressorList.FC_Application, dbo_Rating.RT_PubPerfNo,IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV') And Left([FC_Model],1)='z' And Mid([FC_Model],3,1)='d','VID',IIf([FC_Application] In ('HE','MM','LM','HG','HI','AE','LV','MV','HV'),'VI','Normal')) AS Type, dbo_Rating.RT_RecordDate, dbo_Rating.RT_RoundingMethod, Application.ApplicationDescription, Application.ApplicationAbbreviation, CompressorList.RLA1 AS RLA, CompressorList.HiLRA1 AS LRA, Application.EvapTemp AS EvapTemp,Application.CondTemp AS CondTemp,NominalVoltage, LTrim(RTrim([NominalVoltage])), IIf([Unloader]>0,IIf([Unloader]=1,'One Bank',IIf([Unloader]=2,'Two Bank','NA')),'NA') AS NoOfUnloaders,CompressorList.FC_Family as FCFamily, CompressorList.FC_ProductLine as CompressorFamily,CompressorList.FC_HP as HorsePower, CompressorList.Modulated,CompressorList.FC_MCC,CompressorList.ZXModel, CompressorList.FC_Tandem as FCTandem,CompressorList.FC_Unloader1 as FCUnloader1,CompressorList.FC_Unloader2 as FCUnloader2 " & _
                             "FROM ((CompressorList INNER JOIN (dbo_Rating INNER JOIN ProductType ON dbo_Rating.RT_ProdType = ProductType.Product_Type_ID) ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo) INNER JOIN PublicationCode ON CompressorList.FC_PubCode = PublicationCode.Pub_code) INNER JOIN Application ON dbo_Rating.RT_Application = Application.ApplicationCode " & _
                             " WHERE " & szNotLikeClause & szWhere_Application

            'Remove filtering of Application if usage is ALL.
            If (szWhere_Application = " " Or szWhere_Application = "") Then
                ' When the application filter is empty, the text so far ends with "AND ", so the
                ' refrigerant term must follow without another AND. szWhere_RefNo is never empty
                ' here.
                szQuery += szWhere_RefNo
            Else
                If (Not (szWhere_RefNo = "")) Then szQuery += " AND " & szWhere_RefNo
            End If

            ' Each remaining fragment is added with AND only when it holds text. The phase
            ' fragment is trimmed first because its default is blank spaces.
            If (Not (szWhere_Frequency = "")) Then szQuery += " AND " & szWhere_Frequency
            If (Not (szWhere_Phase.Trim() = "")) Then szQuery += " AND " & szWhere_Phase
            If (Not (szWhere_Voltage = "")) Then szQuery += " AND " & szWhere_Voltage
            If (Not (szWhere_Product = "")) Then szQuery += " AND " & szWhere_Product
            If (Not (szWhere_Availability = "")) Then szQuery += " AND " & szWhere_Availability
            ' These tests against "", " AND " and " " skip a modulation fragment that holds no
            ' real condition. A real one already carries its leading AND from the folding step.
            If (Not (szWhere_Modulated = "") And Not (szWhere_Modulated = " AND ") And Not (szWhere_Modulated = " ")) And Not (szWhere_ModelNoLike = "") Then
                szQuery += szWhere_Modulated & " AND " & szWhere_ModelNoLike
            ElseIf ((Not (szWhere_Modulated = "")) And Not (szWhere_Modulated = " AND ") And Not (szWhere_Modulated = " ")) And (szWhere_ModelNoLike = "") Then
                szQuery += szWhere_Modulated
            ElseIf (Not (szWhere_ModelNoLike = "")) And Not szWhere_ModelNoLike = " " Then
                szQuery += " AND " & szWhere_ModelNoLike

            End If


            ' An oil type is matched against the ninth character of FC_Model, and models whose
            ' fourth character is '8' are then excluded. A quote in the value is doubled.
            If (Not (_structCompressorSearchCriteria.OilType = "")) Then
                szQuery += " AND mid(FC_Model,9,1)='" & _structCompressorSearchCriteria.OilType.Replace("'", "''") & "'"
                szQuery += " AND mid(FC_Model,4,1)<>'8'"
            End If

            ' Order by clause is added to fix the bug DI-1287
            szQuery += "  ORDER BY FC_Refrigerant, FC_Model, FC_Frequency, RT_Phase, RT_ApprVoltageCodes"
            ' For digital & std. with a scroll product, szWhere_Family is narrowed to scroll rows
            ' whose third model character is 'D'. It affects the result only through the Replace
            ' in the union step below; a product type of "all" leaves the default family
            ' condition.
            If CompressorSearchCriteria.Modulated.ToLower() = "digital & std." Then
                Select Case LCase(_structCompressorSearchCriteria.ProductType)
                    Case "all"
                    Case "scroll"
                        szWhere_Family = "(Mid(FC_Model, 3, 1) = 'D' OR (Mid(FC_Model, 4, 1) = 'U' And Mid(FC_Model, 3, 1) = 'D')) AND RT_ProdType = 'Z'"

                End Select
            End If

            Dim DigStdQuery = ""
            Dim DigStdQueryUnion = ""
            If CompressorSearchCriteria.Modulated.ToLower() = "digital & std." Then
                ' The first half is the query up to the "  ORDER BY " text, found with
                ' LastIndexOf, so that ordering text must keep its exact two leading spaces. The
                ' second half is the full query, so its single ORDER BY ends the combined UNION.
                DigStdQuery = szQuery.Substring(0, szQuery.LastIndexOf("  ORDER BY "))
                DigStdQueryUnion = "  UNION  " + szQuery

                Select Case LCase(_structCompressorSearchCriteria.ProductType)
                    Case "scroll"
                        ' For scroll with an "ai" application, szWhere_Scroll in the second half
                        ' is replaced with szWhere_Family. That half then returns the family rows
                        ' instead of rows with empty unloader columns. Otherwise both halves are
                        ' the same text, and UNION's duplicate removal leaves the same rows as one
                        ' query.
                        If CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                            szQuery = DigStdQuery + "   " + DigStdQueryUnion.Replace(szWhere_Scroll, szWhere_Family)
                        Else
                            szQuery = DigStdQuery + "   " + DigStdQueryUnion
                        End If

                    Case "discus"
                        szQuery = DigStdQuery + "   " + DigStdQueryUnion

                    Case "hermetic"
                        szQuery = DigStdQuery + "   " + DigStdQueryUnion

                    Case "screw"
                        szQuery = DigStdQuery + "   " + DigStdQueryUnion

                    Case "semi-hermetic"
                        szQuery = DigStdQuery + "   " + DigStdQueryUnion


                    Case Else

                        ' Same substitution as for scroll. A product type not listed above, such
                        ' as "all", uses the default szWhere_Family set at the top.
                        If CompressorSearchCriteria.Application.ToLower.StartsWith("ai") Then
                            szQuery = DigStdQuery + "   " + DigStdQueryUnion.Replace(szWhere_Scroll, szWhere_Family)
                        Else
                            szQuery = DigStdQuery + "   " + DigStdQueryUnion
                        End If

                End Select

            End If

            ' Returned as text only; nothing here runs it.
            Return szQuery

        Catch ex As Exception
            Throw ex
        End Try

    End Function

#End Region

End Class
