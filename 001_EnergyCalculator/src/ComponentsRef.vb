''' <summary>
''' Holds the compressor performance data for one voltage and answers capacity, power, mass-flow and
''' economizer-subcooling queries from it. Each call to Upload reads one compressor row, reduces its
''' application code to a group such as "AC", "HT", "HP", "MT", "LT", "XL" or "Other", and hands the
''' row to the clsCompRefVoltRange kept for that group. That range turns the raw code into a load
''' percentage and keeps one clsCompRefVoltRangeMod per distinct percentage. The Calc methods walk
''' the same chain back down: first by group or raw code, then by modulation index. Upload must run
''' at least once before any Calc, ModulationSteps or ModulationValue call can return data.
''' </summary>
Public Class clsCompRefVolt
    Dim varVoltCode As String ' Code for voltage type
    Dim varVoltType As String ' 460, 208-230 etc...

    ''' <summary>
    ''' Application ranges for this voltage, filled from index 1 upward; element 0 is never used,
    ''' and CompRefVoltRangeCount is the highest filled index.
    ''' </summary>
    Dim CompRefVoltRange(3) As clsCompRefVoltRange
    Dim CompRefVoltRangeCount As Integer
    ''' <summary>
    ''' Loads one compressor row, the row at intCurrentComp, into the range for its application
    ''' group, creating that range on first sight. Calling it again for another row of the same
    ''' group adds that row's modulation level to the existing range instead of creating a new one.
    ''' </summary>
    Public Sub Upload(ByRef UnitSimData As DataTable, ByVal VoltType As String, ByVal VoltCode As String, Optional ByVal intCurrentComp As Integer = 0)
        Dim AppType As String
        Dim AppCode As String
        Dim Found As Boolean
        Dim I As Integer
        Dim X As Integer

        varVoltType = VoltType
        varVoltCode = VoltCode

        ' Lets the Windows message loop run so the UI keeps responding while many rows are
        ' uploaded; any queued UI event can run here before the row is read.
        System.Windows.Forms.Application.DoEvents()

        'READ COMPRESSOR AND APPLICATION TYPES ALLOWED FOR THIS VOLTAGE/COMPRESSOR
        'READ COMPRESSOR DETAILS
        If CommonUtility.clsCommonUtility.CompManufacture.ToLower().Contains("user") Then
            ' The application code comes from the RT_Application column when
            ' CommonUtility.clsCommonUtility.CompManufacture contains "user" in any letter case,
            ' and from fc_Application otherwise.
            AppType = UnitSimData.Rows(intCurrentComp).Item("RT_Application").ToString
        Else
            AppType = UnitSimData.Rows(intCurrentComp).Item("fc_Application").ToString
        End If
        ' Collapses the many raw application codes into one group code, which decides which range
        ' the row joins. For example "A5" and "AH" both become "AC", "HC" becomes "HP", and "O4"
        ' becomes "LT". The comparisons are exact and case-sensitive.
        If AppType = "AC" Or AppType = "AI" Or AppType = "AO" Or AppType = "AB" Or AppType = "AE" Then
            AppCode = "AC"
        ElseIf AppType = "A2" Then
            AppCode = "AC"
        ElseIf AppType = "A3" Or AppType = "AS" Then
            AppCode = "AC"
        ElseIf AppType = "A5" Or AppType = "AH" Then
            AppCode = "AC"
        ElseIf AppType = "A6" Or AppType = "AL" Then
            AppCode = "AC"
        ElseIf AppType = "A7" Then
            AppCode = "AC"
        ElseIf AppType = "HD" Or AppType = "HG" Or AppType = "HT" Or AppType = "HV" Then
            AppCode = "HT"
        ElseIf AppType = "H3" Or AppType = "HL" Then
            AppCode = "HT"
        ElseIf AppType = "HH" Or AppType = "H5" Then
            AppCode = "HT"
        ElseIf AppType = "HS" Then
            AppCode = "HT"
        ElseIf AppType = "AP" Or AppType = "HA" Or AppType = "HE" Or AppType = "HI" Or AppType = "HP" Or AppType = "HW" Then
            AppCode = "HP"
        ElseIf AppType = "HB" Then
            AppCode = "HP"
        ElseIf AppType = "HC" Then
            AppCode = "HP"
        ElseIf AppType = "EM" Or AppType = "EA" Or AppType = "MT" Or AppType = "MD" Or AppType = "ML" Or AppType = "MV" Or AppType = "M0" Then
            AppCode = "MT"
        ElseIf AppType = "LM" Or AppType = "MM" Or AppType = "M5" Then
            AppCode = "MT"
        ElseIf AppType = "LC" Or AppType = "LD" Or AppType = "LL" Or AppType = "LT" Or AppType = "LV" Or AppType = "L0" Or AppType = "DC" Or AppType = "O4" Then 'Danfoss Maneurops
            AppCode = "LT"
        ElseIf AppType = "L5" Then
            AppCode = "LT"
        ElseIf AppType = "X2" Or AppType = "XL" Or AppType = "BS" Or AppType = "CY" Or AppType = "O5" Then 'Danfoss Maneurops
            AppCode = "XL"
        Else
            ' Any code not listed, including an empty cell, is grouped as "Other", so all unknown
            ' codes share a single range.
            AppCode = "Other"
        End If

        ' Compares against the range's AppType, because Upload below stores the group code in that
        ' slot; the first matching range wins.
        Found = False
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppCode Then
                Found = True
                I = X
                Exit For
            End If
        Next X
        ' First row of a new group: append a fresh range after the last used slot.
        If Not Found Then
            CompRefVoltRangeCount = CompRefVoltRangeCount + 1
            CompRefVoltRange(CompRefVoltRangeCount) = New clsCompRefVoltRange
            I = CompRefVoltRangeCount
        End If
        ' The arguments are passed in swapped order on purpose. The group code lands in the
        ' range's AppType parameter and the raw code in its AppCode parameter, so the range stores
        ' the group as AppType and uses the raw code to pick the modulation percentage. For
        ' example, a row with "A5" arrives here with AppCode "AC".
        CompRefVoltRange(I).Upload(UnitSimData, AppCode, AppType, intCurrentComp)

    End Sub

    ''' <summary>
    ''' Finds the first range whose group code or raw code equals AppRange, so callers may pass
    ''' either "AC" or "A5". It then delegates to that range with ModIndex, a 1-based index into its
    ''' modulation list. If nothing matches, the loop ends without assigning and the function
    ''' returns 0.
    ''' </summary>
    Public Function CalcCapacity(ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, _
                                 ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                                 ByVal dtModulation As DataTable, _
                                 ByVal _dtNormalEnvelope_AEER As DataTable, _
                                 ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                                 ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        Dim X As Integer
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppRange Or _
               CompRefVoltRange(X).AppCode = AppRange Then
                CalcCapacity = CompRefVoltRange(X).CalcCapacity(ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                                                                 _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next X
    End Function
    ''' <summary>
    ''' Same lookup as CalcCapacity, returning the matched range's power at the given modulation
    ''' index, or 0 when no range matches AppRange.
    ''' </summary>
    Public Function CalcPower(ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, _
                                                   ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                              ByVal dtModulation As DataTable, _
                              ByVal _dtNormalEnvelope_AEER As DataTable, _
                              ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                              ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        Dim X As Integer
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppRange Or _
               CompRefVoltRange(X).AppCode = AppRange Then
                CalcPower = CompRefVoltRange(X).CalcPower(ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                                                           _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next X
    End Function
    ''' <summary>
    ''' Same lookup as CalcCapacity, returning the matched range's mass flow rate, or 0 when no
    ''' range matches AppRange.
    ''' </summary>
    Public Function CalcMassFlowRate(ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, _
                                                          ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                                     ByVal dtModulation As DataTable, _
                                     ByVal _dtNormalEnvelope_AEER As DataTable, _
                                     ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                                     ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        Dim X As Integer
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppRange Or _
               CompRefVoltRange(X).AppCode = AppRange Then
                CalcMassFlowRate = CompRefVoltRange(X).CalcMassFlowRate(ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                                                                         _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next X
    End Function
    ''' <summary>
    ''' Same lookup as CalcCapacity, returning the matched range's economizer subcooling, or 0 when
    ''' no range matches AppRange.
    ''' </summary>
    Public Function CalcEconoSubcooling(ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, _
                                                               ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                                        ByVal dtModulation As DataTable, _
                                        ByVal _dtNormalEnvelope_AEER As DataTable, _
                                        ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                                        ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        Dim X As Integer
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppRange Or _
               CompRefVoltRange(X).AppCode = AppRange Then
                CalcEconoSubcooling = CompRefVoltRange(X).CalcEconoSubcooling(ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                                                                               _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _
                                                                               _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next X
    End Function

    'clsCompRefVoltRange
    Public Function CalcCapacity_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        ' Skips the AppRange lookup entirely and always uses the first uploaded range, so results
        ' depend on which group was uploaded first. ModIndex is passed through unchanged to that
        ' range's first modulation entry.
        CalcCapacity_NonValrerix = CompRefVoltRange(1).CalcCapacity_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcPower_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcPower_NonValrerix = CompRefVoltRange(1).CalcPower_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcMassFlowRate_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcMassFlowRate_NonValrerix = CompRefVoltRange(1).CalcMassFlowRate_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcEconoSubcooling_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcEconoSubcooling_NonValrerix = CompRefVoltRange(1).CalcEconoSubcooling_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    ''' <summary>
    ''' Number of distinct modulation percentages held for the range matching AppRange, or 0 when
    ''' none matches. For example, after rows with "A5" and then "AC", group "AC" reports 2.
    ''' </summary>
    Public Function ModulationSteps(ByVal AppRange As String) As Integer
        Dim X As Integer
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppRange Or _
               CompRefVoltRange(X).AppCode = AppRange Then
                ModulationSteps = CompRefVoltRange(X).ModulationSteps
                Exit For
            End If
        Next X
    End Function
    ''' <summary>
    ''' Percentage stored at the 1-based Index of the matched range, in upload order, truncated from
    ''' Single to Integer. It returns 0 when no range matches AppRange.
    ''' </summary>
    Public Function ModulationValue(ByVal AppRange As String, ByVal Index As Integer) As Integer
        Dim X As Integer
        For X = 1 To CompRefVoltRangeCount
            If CompRefVoltRange(X).AppType = AppRange Or _
               CompRefVoltRange(X).AppCode = AppRange Then
                ModulationValue = CompRefVoltRange(X).ModulationValue(Index)
                Exit For
            End If
        Next X
    End Function
    Public Function VoltCode() As String
        VoltCode = varVoltCode
    End Function
    Public Function VoltType() As String
        VoltType = varVoltType
    End Function
End Class
''' <summary>
''' One application group for one voltage. It keeps the group and raw codes, a sticky part-load
''' flag, and one modulation entry per distinct load percentage seen for the group.
''' </summary>
Public Class clsCompRefVoltRange
    Private varAppType As String
    Private varAppCode As String
    ''' <summary>
    ''' Modulation entries filled from index 1 upward in upload order; element 0 stays empty, and
    ''' the count below is the highest filled index.
    ''' </summary>
    Private CompRefVoltRangeMod(5) As clsCompRefVoltRangeMod
    Private CompRefVoltRangeModCount As Integer
    ''' <summary>
    ''' Starts False and is only ever set to True, so the range counts as modulated once any
    ''' uploaded row carried a part-load code.
    ''' </summary>
    Private Modulated As Boolean = False
    ''' <summary>
    ''' Maps the raw application code to a load percentage M and adds a modulation entry for M
    ''' unless one already exists. For example, "A2" gives 25, "A5" gives 50, "HB" gives 67, "A7"
    ''' gives 75, and full-load codes such as "AC" or "LT" give 100. Every M other than 100 also
    ''' marks the range as modulated.
    ''' </summary>
    Public Sub Upload(ByRef UnitSimData As DataTable, ByVal AppType As String, ByVal AppCode As String, Optional ByVal intCurrentComp As Integer = 0)
        Dim Found As Boolean
        Dim X As Integer
        Dim M As Single

        ' Both codes are overwritten on every call, so after several rows AppCode holds the raw
        ' code of the most recent row only.
        varAppType = AppType
        varAppCode = AppCode


        'Find Min and Max Modulation for this model/voltage
        If AppCode = "AC" Or AppCode = "AI" Or AppCode = "AO" Or AppCode = "AB" Or AppCode = "AE" Then 'AO, AB, AE, AI not used in US 
            M = 100      'AC05, AC06, AC70, Hi-Ambient
        ElseIf AppCode = "A2" Then
            M = 25 : Modulated = True      'AC14, AC16, AC55
        ElseIf AppCode = "A3" Or AppCode = "AS" Then
            M = 33 : Modulated = True      'AC20, AC25, AC60
        ElseIf AppCode = "A5" Or AppCode = "AH" Then
            M = 50 : Modulated = True      'AC30, AC15, AC50, to be used also to Hi CrossReference HI03
        ElseIf AppCode = "A6" Or AppCode = "AL" Then
            M = 67 : Modulated = True
        ElseIf AppCode = "A7" Then
            M = 75 : Modulated = True
        ElseIf AppCode = "HD" Or AppCode = "HG" Or AppCode = "HT" Or AppCode = "HV" Then
            M = 100      'HT03, HT05, HT10, HT20
        ElseIf AppCode = "H3" Or AppCode = "HL" Then
            M = 67 : Modulated = True      'HT25
        ElseIf AppCode = "HH" Or AppCode = "H5" Then
            M = 50 : Modulated = True      'HT30
        ElseIf AppCode = "HS" Then
            M = 33 : Modulated = True      'HT40..Reciprocating only
        ElseIf AppCode = "AP" Or AppCode = "HA" Or AppCode = "HE" Or AppCode = "HI" Or AppCode = "HP" Or AppCode = "HW" Then
            M = 100      'AC100, HP70, HP80, HP90, HP97, HP98
        ElseIf AppCode = "HB" Then
            M = 67 : Modulated = True      'HP50, HP15..Reciprocating only
        ElseIf AppCode = "HC" Then
            M = 33 : Modulated = True      'HP40..Reciprocating only
        ElseIf AppCode = "EM" Or AppCode = "EA" Or AppCode = "MT" Or AppCode = "MD" Or AppCode = "ML" Or AppCode = "MV" Or AppCode = "M0" Then
            M = 100      'Med Temp 075, 0150, L25
        ElseIf AppCode = "LM" Or AppCode = "MM" Or AppCode = "M5" Then
            M = 50 : Modulated = True      'Med Temp All models, except 075, 0150, L25
        ElseIf AppCode = "LC" Or AppCode = "LD" Or AppCode = "LL" Or AppCode = "LT" Or AppCode = "LV" Or AppCode = "L0" Or AppCode = "DC" Or AppCode = "O4" Then
            M = 100      'All Low and Micro Temp models, except L20, L35, L45
        ElseIf AppCode = "L5" Then
            M = 50 : Modulated = True      'L20, L35, L45
        ElseIf AppCode = "X2" Or AppCode = "XL" Or AppCode = "BS" Or AppCode = "CY" Or AppCode = "O5" Then
            M = 100      'All Extra Low and Micro Temp models
        Else
            ' Any code not listed, including everything the caller grouped as "Other", is treated
            ' as full load and does not set Modulated.
            M = 100
        End If

        ' Yields to the message loop before the lookup below, as in clsCompRefVolt.Upload.
        System.Windows.Forms.Application.DoEvents()

        'Adds all the modulation setpoints
        Found = False
        ' A second row with a percentage already present is ignored entirely, so only the first
        ' row uploaded for each percentage supplies performance data.
        For X = 1 To CompRefVoltRangeModCount
            If CompRefVoltRangeMod(X).Modulation = M Then Exit Sub
        Next X
        ' The new entry is appended, so the modulation index order follows upload order, not
        ' percentage order.
        CompRefVoltRangeModCount = CompRefVoltRangeModCount + 1
        CompRefVoltRangeMod(CompRefVoltRangeModCount) = New clsCompRefVoltRangeMod
        CompRefVoltRangeMod(CompRefVoltRangeModCount).Upload(UnitSimData, M, intCurrentComp)
    End Sub

    ''' <summary>
    ''' ModIndex addresses CompRefVoltRangeMod directly, so it must lie between 1 and
    ''' ModulationSteps. Index 0 or an unfilled slot holds Nothing and fails on the call.
    ''' </summary>
    Public Function CalcCapacity(ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, _
                                 ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                                 ByVal dtModulation As DataTable, _
                                 ByVal _dtNormalEnvelope_AEER As DataTable, _
                                 ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                                 ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        CalcCapacity = CompRefVoltRangeMod(ModIndex).CalcCapacity(EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                             _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
    End Function
    ''' <summary>
    ''' Power at the modulation entry ModIndex, under the same 1-based index rule as CalcCapacity.
    ''' </summary>
    Public Function CalcPower(ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, _
                              ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                              ByVal dtModulation As DataTable, _
                              ByVal _dtNormalEnvelope_AEER As DataTable, _
                              ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                              ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        CalcPower = CompRefVoltRangeMod(ModIndex).CalcPower(EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                             _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
    End Function
    ''' <summary>
    ''' Mass flow rate at the modulation entry ModIndex, under the same 1-based index rule as
    ''' CalcCapacity.
    ''' </summary>
    Public Function CalcMassFlowRate(ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, _
                                     ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                                     ByVal dtModulation As DataTable, _
                                     ByVal _dtNormalEnvelope_AEER As DataTable, _
                                     ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                                     ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        CalcMassFlowRate = CompRefVoltRangeMod(ModIndex).CalcMassFlowRate(EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                             _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
    End Function
    ''' <summary>
    ''' Economizer subcooling at the modulation entry ModIndex, under the same 1-based index rule as
    ''' CalcCapacity.
    ''' </summary>
    Public Function CalcEconoSubcooling(ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, _
                                        ByVal RatingRefNo As String, ByVal ApplicationType As String, _
                                        ByVal dtModulation As DataTable, _
                                        ByVal _dtNormalEnvelope_AEER As DataTable, _
                                        ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                                        ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double
        CalcEconoSubcooling = CompRefVoltRangeMod(ModIndex).CalcEconoSubcooling(EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _
                             _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
    End Function

    'clsCompRefVoltRangeMod
    Public Function CalcCapacity_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        ' Always uses the first modulation entry, the first percentage uploaded for this group,
        ' and forwards ModIndex to it unchanged rather than using it to pick the entry.
        CalcCapacity_NonValrerix = CompRefVoltRangeMod(1).CalcCapacity_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcPower_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcPower_NonValrerix = CompRefVoltRangeMod(1).CalcPower_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcMassFlowRate_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcMassFlowRate_NonValrerix = CompRefVoltRangeMod(1).CalcMassFlowRate_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcEconoSubcooling_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcEconoSubcooling_NonValrerix = CompRefVoltRangeMod(1).CalcEconoSubcooling_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function

    ''' <summary>
    ''' Holds the group code such as "AC", as passed in by clsCompRefVolt.Upload.
    ''' </summary>
    Public Function AppType() As String
        AppType = varAppType
    End Function
    ''' <summary>
    ''' Holds the raw application code of the most recent uploaded row, such as "A5".
    ''' </summary>
    Public Function AppCode() As String 'instead of Modeltype ( EM01, LM10, etc...)
        AppCode = varAppCode
    End Function
    ''' <summary>
    ''' True once any row with a part-load percentage has been uploaded into this range.
    ''' </summary>
    Public Function IsModulated() As Boolean
        IsModulated = Modulated
    End Function
    ''' <summary>
    ''' Count of distinct load percentages uploaded, returned as Single.
    ''' </summary>
    Public Function ModulationSteps() As Single
        ModulationSteps = CompRefVoltRangeModCount
    End Function
    ''' <summary>
    ''' Load percentage of the entry at the 1-based Index; index 0 or an index above ModulationSteps
    ''' refers to an empty slot.
    ''' </summary>
    Public Function ModulationValue(ByVal Index As Integer) As Single
        ModulationValue = CompRefVoltRangeMod(Index).Modulation
    End Function

End Class
