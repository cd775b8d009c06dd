' Holds one compressor model's results per modulation step, found through a list of refrigerant
' entries. Upload adds or refreshes a clsCompRef for the refrigerant read from the current data
' row. Each Calc method finds that entry by upper-cased refrigerant name, asks it for the number
' of modulation steps for a voltage code and application range, and fills slots 1 onward of the
' matching result array. The NonValrerix variants skip the lookup and write slot 1 from the first
' entry. The accessors only read the arrays, so they reflect the last Calc call made for each
' quantity.
Option Strict Off
Option Explicit On

Imports CommonUtility.clsCommonUtility

Public Class clsComp
    Private varModel As String
    ''' <summary>
    ''' Set True by Upload when the third character of the model is "D"; nothing in this class sets
    ''' it back to False.
    ''' </summary>
    Private Digital As Boolean = False
    ''' <summary>
    ''' Result arrays are indexed by modulation step from 1, and slot 0 is never written. A step
    ''' count above 5 would raise an IndexOutOfRangeException.
    ''' </summary>
    Private varCapacity(5) As Double
    Private varMassFlowRate(5) As Double
    Private varPower(5) As Double
    Private varEconoSubcooling(5) As Double
    ''' <summary>
    ''' Refrigerant entries sit in slots 1 to CompRefCount and slot 0 stays empty, so at most eight
    ''' refrigerants fit.
    ''' </summary>
    Private CompRef(8) As clsCompRef
    Private CompRefCount As Integer

    ''' <summary>
    ''' Keeps the model, then reads the refrigerant of row intCurrentComp and either reuses its
    ''' entry or appends a new one. In both cases that entry loads its voltage data from the same
    ''' row. Calling it twice with the same refrigerant uploads again into one entry instead of
    ''' adding a second.
    ''' </summary>
    Public Sub Upload(ByRef UnitSimData As DataTable, ByVal Model As String, Optional ByVal intCurrentComp As Integer = 0)
        Dim CompRefIndex As Integer
        varModel = Model
        If Mid(Model, 3, 1) = "D" Then Digital = True
        System.Windows.Forms.Application.DoEvents()
        '-- Find out if refrigerant is already included in the data
        Dim Refrigerant As String
        ' User-defined compressors are flagged by a manufacturer name containing "user" in any
        ' case, and they take the refrigerant from the RT_ column. All others take it from the fc_
        ' column.
        If CompManufacture.ToLower.Contains("user") Then
            Refrigerant = UnitSimData.Rows(intCurrentComp)("RT_Refrigerant").ToString
        Else
            Refrigerant = UnitSimData.Rows(intCurrentComp)("fc_Refrigerant").ToString
        End If

        Dim Test As Boolean = False
        For j As Integer = 1 To CompRefCount
            ' clsCompRef stores names upper-cased, so this match ignores the case of the data
            ' value.
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                Test = True
                CompRefIndex = j
                Exit For
            End If
        Next
        '-- If the refrigerant is not included in the data ADD
        If Not Test Then
            CompRefCount += 1
            CompRef(CompRefCount) = New clsCompRef
            CompRefIndex = CompRefCount
        End If
        CompRef(CompRefIndex).Upload(UnitSimData, Refrigerant, intCurrentComp)
    End Sub
    ''' <summary>
    ''' If no entry matches the refrigerant, nothing is written and the array keeps earlier results.
    ''' Slots above the returned step count also keep what an earlier call left there. For example,
    ''' with 3 steps, slots 1 to 3 are refreshed and slots 4 and 5 are untouched.
    ''' </summary>
    Public Sub CalcCapacity(ByVal Refrigerant As String, ByVal VoltCode As String, ByVal AppRange As String, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable)

        For j As Integer = 1 To CompRefCount
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                Dim ModulationSteps As Integer = CompRef(j).ModulationSteps(VoltCode, AppRange)
                For i As Integer = 1 To ModulationSteps
                    varCapacity(i) = CompRef(j).CalcCapacity(VoltCode, AppRange, i, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Next
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Uses the same lookup and step loop as CalcCapacity and fills the power array. An unknown
    ''' refrigerant leaves the old values in place.
    ''' </summary>
    Public Sub CalcPower(ByVal Refrigerant As String, ByVal VoltCode As String, ByVal AppRange As String, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable)

        For j As Integer = 1 To CompRefCount
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                Dim ModulationSteps As Integer = CompRef(j).ModulationSteps(VoltCode, AppRange)
                For i As Integer = 1 To ModulationSteps
                    varPower(i) = CompRef(j).CalcPower(VoltCode, AppRange, i, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Next
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Uses the same lookup and step loop as CalcCapacity and fills the mass flow array.
    ''' </summary>
    Public Sub CalcMassFlowRate(ByVal Refrigerant As String, ByVal VoltCode As String, ByVal AppRange As String, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable)

        For j As Integer = 1 To CompRefCount
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                Dim ModulationSteps As Integer = CompRef(j).ModulationSteps(VoltCode, AppRange)
                For i As Integer = 1 To ModulationSteps
                    varMassFlowRate(i) = CompRef(j).CalcMassFlowRate(VoltCode, AppRange, i, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Next
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same lookup and step loop as CalcCapacity and fills the economizer subcooling
    ''' array.
    ''' </summary>
    Public Sub CalcEconoSubcooling(ByVal Refrigerant As String, ByVal VoltCode As String, ByVal AppRange As String, ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal RatingRefNo As String, ByVal ApplicationType As String, ByVal dtModulation As DataTable, ByVal _dtNormalEnvelope_AEER As DataTable, ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, ByVal _dtEnvelopeRestriction_AEER As DataTable)

        For j As Integer = 1 To CompRefCount
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                Dim ModulationSteps As Integer = CompRef(j).ModulationSteps(VoltCode, AppRange)
                For i As Integer = 1 To ModulationSteps
                    varEconoSubcooling(i) = CompRef(j).CalcEconoSubcooling(VoltCode, AppRange, i, EvapTemp, CondTemp, RatingRefNo, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                Next
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' A user compressor has one entry: its result goes to slot 1 from CompRef(1). ModIndex is its
    ''' position in mdlCommon.NonValrerixCompList (1-based).
    ''' </summary>
    Public Sub CalcCapacity_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer)
        varCapacity(1) = CompRef(1).CalcCapacity_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Sub
    Public Sub CalcPower_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer)
        varPower(1) = CompRef(1).CalcPower_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Sub
    Public Sub CalcMassFlowRate_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer)
        varMassFlowRate(1) = CompRef(1).CalcMassFlowRate_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Sub
    Public Sub CalcEconoSubcooling_NonValrerix(ByVal EvapTemp As Double, ByVal CondTemp As Double, ByVal ModIndex As Integer)
        varEconoSubcooling(1) = CompRef(1).CalcEconoSubcooling_NonValrerix(EvapTemp, CondTemp, ModIndex)
    End Sub

    ''' <summary>
    ''' An index of 0 or below, including the default, reads step 1, so MassFlowRate() and
    ''' MassFlowRate(1) return the same value.
    ''' </summary>
    Public Function MassFlowRate(Optional ByVal ModulationIndex As Integer = 0) As Double
        If ModulationIndex <= 0 Then ModulationIndex = 1
        MassFlowRate = varMassFlowRate(ModulationIndex)
    End Function
    Public Function EconoSubcooling(Optional ByVal ModulationIndex As Integer = 0) As Double
        If ModulationIndex <= 0 Then ModulationIndex = 1
        EconoSubcooling = varEconoSubcooling(ModulationIndex)
    End Function
    Public Function Capacity(Optional ByVal ModulationIndex As Integer = 0) As Double
        If ModulationIndex <= 0 Then ModulationIndex = 1
        Capacity = varCapacity(ModulationIndex)
    End Function
    Public Function Power(Optional ByVal ModulationIndex As Integer = 0) As Double
        If ModulationIndex <= 0 Then ModulationIndex = 1
        Power = varPower(ModulationIndex)
    End Function
    ''' <summary>
    ''' Divides capacity by power for one step, using the last CalcCapacity and CalcPower calls.
    ''' Because this is Double division, zero power gives Infinity or NaN instead of an exception.
    ''' For example, capacity 30000 and power 3000 give 10.
    ''' </summary>
    Public Function EER(Optional ByVal ModulationIndex As Integer = 0) As Double
        If ModulationIndex <= 0 Then ModulationIndex = 1
        EER = varCapacity(ModulationIndex) / varPower(ModulationIndex)
    End Function
    ''' <summary>
    ''' Returns 0 when no entry matches the refrigerant, because the function value is never
    ''' assigned in that case.
    ''' </summary>
    Public Function ModulationSteps(ByVal Refrigerant As String, ByVal VoltCode As String, ByVal AppRange As String) As Integer
        Dim j As Integer
        For j = 1 To CompRefCount
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                ModulationSteps = CompRef(j).ModulationSteps(VoltCode, AppRange)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns 0 when no entry matches the refrigerant; otherwise the entry's value for the given
    ''' step index.
    ''' </summary>
    Public Function ModulationValue(ByVal Refrigerant As String, ByVal VoltCode As String, ByVal AppRange As String, ByVal Index As Integer) As Integer
        Dim j As Integer
        For j = 1 To CompRefCount
            If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                ModulationValue = CompRef(j).ModulationValue(VoltCode, AppRange, Index)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns "" when no refrigerant matches. Otherwise it returns the stored model joined to
    ''' ApprovedVoltageCode by a hyphen, so model "XY10" with code "TF5" gives "XY10-TF5". Any
    ''' exception makes it return Nothing.
    ''' </summary>
    Public Function FullModel(ByVal Refrigerant As String, ByVal VoltType As String, ByVal ApprovedVoltageCode As String) As String
        Dim j As Integer
        Try

            FullModel = ""
            For j = 1 To CompRefCount
                If CompRef(j).Refrigerant = UCase(Refrigerant) Then
                    FullModel = varModel
                    FullModel = FullModel & "-" & ApprovedVoltageCode
                    Exit For
                End If
            Next
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Function Model() As String
        Return varModel
    End Function

    Public Function IsDigital() As Boolean
        Return Digital
    End Function
End Class
