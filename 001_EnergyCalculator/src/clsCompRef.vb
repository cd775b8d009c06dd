''' <summary>
''' Holds one refrigerant's compressor data as a list of clsCompRefVolt entries, one per approved
''' voltage code. Upload splits the approved-voltage-code text of a data row into three-character
''' codes, derives a two-character replacement value for each, and creates or refreshes the matching
''' voltage entry. The Calc, modulation and FullModel lookups take the first entry whose VoltCode or
''' VoltType equals the given code and pass the call on. When none matches, the numeric lookups
''' return 0 and FullModel returns "".
''' </summary>
Public Class clsCompRef
    Private varRefrigerant As String
    ''' <summary>
    ''' Voltage entries sit in slots 1 to CompRefVoltCount and slot 0 is unused, leaving room for
    ''' fifteen.
    ''' </summary>
    Private CompRefVolt(15) As clsCompRefVolt
    Private CompRefVoltCount As Integer

    ''' <summary>
    ''' Stores the refrigerant upper-cased so clsComp can compare it against UCase of its input. If
    ''' RT_ApprVoltageCodes is null, it returns before adding any voltage entry, and later lookups
    ''' on this refrigerant return defaults.
    ''' </summary>
    Public Sub Upload(ByRef UnitSimData As DataTable, ByVal Refrigerant As String, Optional ByVal intCurrentComp As Integer = 0)
        Dim intCompRefVoltIndex As Integer
        varRefrigerant = UCase(Refrigerant)
        Windows.Forms.Application.DoEvents()

        Dim Replacement, TotalVoltCode, PublicCode As String
        If Not IsDBNull(UnitSimData.Rows(intCurrentComp)("RT_ApprVoltageCodes")) Then
            TotalVoltCode = UnitSimData.Rows(intCurrentComp)("RT_ApprVoltageCodes").ToString
        Else
            Exit Sub
        End If
        Dim UnitSimData_LastRow As Boolean
        ' Each pass handles the first three characters of TotalVoltCode and then drops four, the
        ' code plus one separator. For example, "TF5,TD5" gives code "TF5" with replacement "35"
        ' and leaves "TD5". The second pass handles "TD5", and because its length is 3 the flag
        ' turns False and the loop stops.
        Do
            '-- INSERT CASE
            If CommonUtility.clsCommonUtility.CompManufacture.ToLower.Contains("user") Then
                PublicCode = UnitSimData.Rows(intCurrentComp)("rt_Pubcode").ToString.ToLower
                Replacement = "3"
            Else
                PublicCode = UnitSimData.Rows(intCurrentComp)("fc_Pubcode").ToString.ToLower
                If Left$(TotalVoltCode, 1) = "T" Or Left$(TotalVoltCode, 1) = "E" Or Left$(TotalVoltCode, 1) = "F" Or Left$(TotalVoltCode, 3) = "42C" Or Left$(TotalVoltCode, 1) = "A" Or PublicCode = "e" Then
                    Replacement = "3"
                Else
                    Replacement = "1"
                End If
            End If
            Dim Test As Boolean = False


            ' Appends the third character of the current code, so the replacement is two
            ' characters long; "1" plus "5" gives "15".
            Replacement = Replacement & Mid$(TotalVoltCode, 3, 1)
            For i As Integer = 1 To CompRefVoltCount
                ' An existing entry for the same three-character code is reused and uploaded
                ' again, so a repeated code never adds a second entry.
                If CompRefVolt(i).VoltCode = Left$(TotalVoltCode, 3) Then
                    Test = True
                    intCompRefVoltIndex = i
                    Exit For
                End If
            Next
            If Not Test Then
                CompRefVoltCount += 1
                CompRefVolt(CompRefVoltCount) = New clsCompRefVolt
                intCompRefVoltIndex = CompRefVoltCount
            End If
            CompRefVolt(intCompRefVoltIndex).Upload(UnitSimData, Replacement, Left$(TotalVoltCode, 3), intCurrentComp)
            ' A code string of exactly 3 characters, or a remainder shorter than 3 after trimming,
            ' ends the loop.
            If Len(TotalVoltCode) > 3 Then
                TotalVoltCode = Right$(TotalVoltCode, Len(TotalVoltCode) - 4)
                UnitSimData_LastRow = True
            Else
                UnitSimData_LastRow = False
            End If
        Loop Until Len(TotalVoltCode) < 3 Or Not UnitSimData_LastRow
    End Sub
    ''' <summary>
    ''' Compares the given code with each entry's VoltCode or VoltType and uses the first match.
    ''' With no match, the result stays 0.
    ''' </summary>
    Public Function CalcCapacity(ByVal VoltCode As String, ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double

        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltCode Or CompRefVolt(i).VoltType = VoltCode Then
                CalcCapacity = CompRefVolt(i).CalcCapacity(AppRange, ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Uses the same first-match voltage lookup as CalcCapacity and returns 0 when no entry
    ''' matches.
    ''' </summary>
    Public Function CalcPower(ByVal VoltCode As String, ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double

        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltCode Or CompRefVolt(i).VoltType = VoltCode Then
                CalcPower = CompRefVolt(i).CalcPower(AppRange, ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Uses the same first-match voltage lookup as CalcCapacity and returns 0 when no entry
    ''' matches.
    ''' </summary>
    Public Function CalcMassFlowRate(ByVal VoltCode As String, ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double

        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltCode Or CompRefVolt(i).VoltType = VoltCode Then
                CalcMassFlowRate = CompRefVolt(i).CalcMassFlowRate(AppRange, ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Uses the same first-match voltage lookup as CalcCapacity and returns 0 when no entry
    ''' matches.
    ''' </summary>
    Public Function CalcEconoSubcooling(ByVal VoltCode As String, ByVal AppRange As String, ByVal ModIndex As Integer, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable) As Double

        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltCode Or CompRefVolt(i).VoltType = VoltCode Then
                CalcEconoSubcooling = CompRefVolt(i).CalcEconoSubcooling(AppRange, ModIndex, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' A user compressor has one voltage entry, CompRefVolt(1); ModIndex is passed on.
    ''' </summary>
    Public Function CalcCapacity_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcCapacity_NonValrerix = CompRefVolt(1).CalcCapacity_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcPower_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcPower_NonValrerix = CompRefVolt(1).CalcPower_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcMassFlowRate_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcMassFlowRate_NonValrerix = CompRefVolt(1).CalcMassFlowRate_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function
    Public Function CalcEconoSubcooling_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer) As Double
        CalcEconoSubcooling_NonValrerix = CompRefVolt(1).CalcEconoSubcooling_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Function

    ''' <summary>
    ''' Returns 0 when no voltage entry matches, so the step loops in clsComp then run zero times.
    ''' </summary>
    Public Function ModulationSteps(ByVal VoltCode As String, ByVal AppRange As String) As Integer
        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltCode Or CompRefVolt(i).VoltType = VoltCode Then
                ModulationSteps = CompRefVolt(i).ModulationSteps(AppRange)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns 0 when no voltage entry matches; otherwise the entry's value at Index for the
    ''' application range.
    ''' </summary>
    Public Function ModulationValue(ByVal VoltCode As String, ByVal AppRange As String, ByVal Index As Integer) As Integer
        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltCode Or CompRefVolt(i).VoltType = VoltCode Then
                ModulationValue = CompRefVolt(i).ModulationValue(AppRange, Index)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the stored three-character VoltCode of the first entry that matches by code or type,
    ''' or "" if none does. This lets a VoltType be mapped back to its code.
    ''' </summary>
    Public Function FullModel(ByVal VoltType As String) As String
        FullModel = ""
        For i As Integer = 1 To CompRefVoltCount
            If CompRefVolt(i).VoltCode = VoltType Or CompRefVolt(i).VoltType = VoltType Then
                FullModel = CompRefVolt(i).VoltCode
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the upper-cased name stored by Upload, or Nothing if Upload has not run.
    ''' </summary>
    Public Function Refrigerant() As String
        Dim varRefrigerant1 As String = varRefrigerant
        Refrigerant = varRefrigerant1
    End Function

End Class
