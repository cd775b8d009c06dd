Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports PerfdllNet
Imports DataAccessLayer
Imports CommonUtility.UnitConversion
Imports ErrorManager
Imports CommonUtility

Partial Public Class PerformanceData

#Region " Declarations "

#End Region

    ''' <summary>
    ''' Returns a two-element array of default evaporating and condensing temperatures for an
    ''' application. Checks run in a fixed order, and the first match wins: model prefix, then the
    ''' application code lists, then the EvapTemp and CondTemp cells of dtInput's first row.
    ''' GetDataModel stores element 0 as GlobalPerfConditions.Te and element 1 as Tc.
    ''' </summary>
    Public Function GetModel_Te_Tc_Conditions(ByVal Application As String, Optional ByVal strModel As String = "", Optional ByVal strRefrigerant As String = "", Optional ByVal dtInput As DataTable = Nothing) As Double()
        Try
            ' Index 0 holds the evaporating temperature and index 1 the condensing temperature.
            Dim dblConditions(1) As Double

            ' Model prefixes are checked before the application code, but only when the
            ' refrigerant is not 22, 134a (any case) or 12. The default empty refrigerant
            ' therefore qualifies, and the default empty model matches no prefix. A Nothing
            ' strModel throws, and the catch returns Nothing.
            GetModel_Te_Tc_Conditions = Nothing
            'Evap temp and cond temp for residential scu
            If (strModel.ToLower.StartsWith("cs") Or strModel.ToLower.StartsWith("rst")) And (strRefrigerant <> "22" And strRefrigerant.ToLower <> "134a" And strRefrigerant <> "12") Then
                ' The literals are English-unit temperatures, used as they are in English mode and
                ' otherwise passed through UnitConvert with ENGLISHUnit. IIf evaluates both
                ' arguments, so UnitConvert is called in either case.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 20, UnitConvert(20, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                ' The "cs" and "rst" prefixes give Te 20 and Tc 120. These are the same values the
                ' M application list gives.
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 120, UnitConvert(120, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf (strModel.ToLower.StartsWith("cf") Or strModel.ToLower.StartsWith("rft")) And (strRefrigerant <> "22" And strRefrigerant.ToLower <> "134a" And strRefrigerant <> "12") Then
                ' The "cf" and "rft" prefixes give -10 and 120. These match the EA,EM application
                ' rule further down.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, -10, UnitConvert(-10, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 120, UnitConvert(120, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf (strModel.ToLower.StartsWith("cr") Or strModel.ToLower.StartsWith("rrt")) And (strRefrigerant <> "22" And strRefrigerant.ToLower <> "134a" And strRefrigerant <> "12") Then
                ' The "cr" and "rrt" prefixes give 45 and 130. These are the same values as the A
                ' and H application lists.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 45, UnitConvert(45, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 130, UnitConvert(130, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "MT,MV,MM,ML,MD,M0,M5", Application, CompareMethod.Text) Then
                ' InStr looks for Application inside the comma list, ignoring case, and any
                ' position above 0 counts as a match. A fragment therefore matches too: "t" is
                ' found in "MT". An empty or Nothing Application makes InStr return 1, so it
                ' always lands here with 20 and 120.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 20, UnitConvert(20, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 120, UnitConvert(120, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "LT,LV,LL,LD,L0,L5,LM,X3,O4,O5", Application, CompareMethod.Text) Then
                ' An application such as "LV" or "lv" reaches this list, because it is not in the
                ' M list. It gives Te -25 and Tc 105.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, -25, UnitConvert(-25, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 105, UnitConvert(105, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "LC", Application, CompareMethod.Text) Then
                ' This list holds a single code, so the test is true for "LC" or for any part of
                ' it that no earlier list caught. The result pairs Te -25 with a much lower Tc of
                ' 50.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, -25, UnitConvert(-25, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 50, UnitConvert(50, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "AO,A2,A3,A5,A6,A7,AH,AI,AL,AS,AC,AB,AP", Application, CompareMethod.Text) Then
                ' "AC" is in this list and also in the next one. Because this check comes first,
                ' AC always takes this branch. Both branches give 45 and 130.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 45, UnitConvert(45, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 130, UnitConvert(130, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "AC,AV,AM,AE", Application, CompareMethod.Text) Then
                ' In practice only AV, AM and AE reach this branch, since AC is taken by the list
                ' above.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 45, UnitConvert(45, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 130, UnitConvert(130, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "HG,HT,H3,HD,H5,HL,HS,HV,HW", Application, CompareMethod.Text) Then
                ' The H list with 45 and 130 is separate from the next H list. The two lists
                ' differ only in Te (45 here, 20 there).
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 45, UnitConvert(45, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 130, UnitConvert(130, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "HC,HI,HP,HA,HB,HE,HH,HM", Application, CompareMethod.Text) Then
                ' Codes such as "HI" and "HE" give Te 20 and Tc 130.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 20, UnitConvert(20, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 130, UnitConvert(130, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "XL", Application, CompareMethod.Text) Then
                ' XL is the only rule with a condensing temperature below 50 (-13 and 40).
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, -13, UnitConvert(-13, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 40, UnitConvert(40, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "X2", Application, CompareMethod.Text) Then
                ' "X2" gives 0 and 130. A bare "X" never gets here, because "X3" in the L list
                ' matches it first.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 0, UnitConvert(0, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 130, UnitConvert(130, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            ElseIf InStr(1, "EA,EM", Application, CompareMethod.Text) Then
                ' EA and EM give -10 and 120, the same pair as the "cf"/"rft" model prefixes.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, -10, UnitConvert(-10, UConversion.Temperature, EnumUnit.ENGLISHUnit))
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, 120, UnitConvert(120, UConversion.Temperature, EnumUnit.ENGLISHUnit))
            Else
                ' Only reached when no model or application rule matched. A Nothing dtInput, an
                ' empty table, a missing column or non-numeric text throws, and the catch returns
                ' Nothing. IIf evaluates both arguments, so CDbl runs even in English units.
                dblConditions(0) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, dtInput.Rows(0).Item("EvapTemp").ToString, UnitConvert(CDbl(dtInput.Rows(0).Item("EvapTemp").ToString), UConversion.Temperature, EnumUnit.ENGLISHUnit))
                ' In English units the cell text is assigned as it stands. With Option Strict Off
                ' it is converted to Double on assignment, so "105" becomes 105.
                dblConditions(1) = IIf(clsCommonUtility.Unit = EnumUnit.ENGLISHUnit, dtInput.Rows(0).Item("CondTemp").ToString, UnitConvert(CDbl(dtInput.Rows(0).Item("CondTemp").ToString), UConversion.Temperature, EnumUnit.ENGLISHUnit))
            End If

            ' Both elements are always set when a branch completes, so a returned array is never
            ' half filled.
            Return dblConditions
        Catch ex As Exception
            ' Callers get Nothing instead of an exception, so they must test for Nothing before
            ' indexing the result.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns "RG", "SH" or "Y". The result stays "" when SuctionCondition is none of the three
    ''' values tested.
    ''' </summary>
    Public Shared Function SetDefaultParameterValue(ByVal ConstRG As String, ByVal EVIFlag As Boolean)
        ' Starts empty, so a SuctionCondition value outside the three tested keeps the return at
        ' "".
        Dim strSuctionCondition As String = ""
        Try
            ' SEC with OLMByModel ignores the global suction setting. Every other case follows it,
            ' and only DefaultSettings falls back to the EVI rule.
            If clsCommonUtility.SeldalixParent = EnumSeldalixParent.SEC Then
                ' Under SEC with OLMByModel, the result depends only on EVIFlag and ConstRG.
                If clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.OLMByModel Then
                    If EVIFlag Then
                        ' Contains("y") tests anywhere in the text, ignoring case, so "Yes" or "
                        ' y" both count. GetDataModel instead tests whether the trimmed text
                        ' starts with "y".
                        If ConstRG.ToLower.Contains("y") = True Then
                            strSuctionCondition = "RG"
                        Else
                            strSuctionCondition = "SH"
                        End If
                    Else
                        ' Non-EVI models return "Y" here, whatever ConstRG holds.
                        strSuctionCondition = "Y"
                    End If
                Else
                    ' This nested block repeats the non-SEC rules below, so SEC without OLMByModel
                    ' behaves the same as any other parent.
                    If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                        strSuctionCondition = "RG"
                    ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantSuperHeat Then
                        strSuctionCondition = "SH"
                    ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.DefaultSettings Then
                        ' Only DefaultSettings consults EVIFlag. ConstantReturnGas and
                        ' ConstantSuperHeat force RG or SH even for EVI models.
                        If EVIFlag Then
                            If ConstRG.ToLower.Contains("y") = True Then
                                strSuctionCondition = "RG"
                            Else
                                strSuctionCondition = "SH"
                            End If
                        Else
                            strSuctionCondition = "Y"
                        End If
                    End If
                End If
            Else
                ' Same three-way choice as the SEC block above, applied to every parent other than
                ' SEC.
                If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas Then
                    strSuctionCondition = "RG"
                ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantSuperHeat Then
                    strSuctionCondition = "SH"
                ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.DefaultSettings Then
                    If EVIFlag Then
                        If ConstRG.ToLower.Contains("y") = True Then
                            strSuctionCondition = "RG"
                        Else
                            strSuctionCondition = "SH"
                        End If
                    Else
                        ' "Y" differs from the "RG" and "SH" codes and is returned only for
                        ' non-EVI models under default settings.
                        strSuctionCondition = "Y"
                    End If
                End If
            End If
            ' This runs whatever suction condition was chosen above, so a non-EVI "Y" result still
            ' records RG or SH here.
            If ConstRG.ToLower.Contains("y") = True Then
                ' DefaultParameterValue is a shared field that each call overwrites. Its value
                ' reflects the last ConstRG passed, not the suction condition returned.
                clsCommonUtility.DefaultParameterValue = "RG"
            Else
                clsCommonUtility.DefaultParameterValue = "SH"
            End If
            Return strSuctionCondition
        Catch ex As Exception
            ' Any exception, such as ToLower on a Nothing ConstRG, returns "RG". No thrown step
            ' follows the assignments above, so in this path DefaultParameterValue keeps its
            ' earlier value.
            strSuctionCondition = "RG"
            Return strSuctionCondition
        End Try
    End Function

    'Convert mid/dew point for mix Refrigerant
    Public Shared Function ConvertMixRefrigerant_MidToDewPoint(ByVal strRefg As String, ByVal strMidDewVal As String) As String
        ' The function-name variable starts as Nothing, and that is what Exit Function in the
        ' Catch returns.
        ConvertMixRefrigerant_MidToDewPoint = Nothing
        Dim strMidDewVal1 As String = ""

        Try
            ' A Nothing strMidDewVal also compares equal to "" in Visual Basic, so it gives "M"
            ' too. Any other text is returned unchanged.
            If strMidDewVal = "" Then
                ' An empty or missing value defaults to "M". For example, "" gives "M" and "D"
                ' gives "D".
                strMidDewVal1 = "M"
            Else
                strMidDewVal1 = strMidDewVal
            End If

            Return strMidDewVal1
        Catch ex As Exception
            ' This local is not what the function returns. Only the function-name value set at the
            ' top is returned from this path.
            strMidDewVal1 = "M"
            Exit Function
        End Try
    End Function
End Class
