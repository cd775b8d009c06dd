' Loads compressor performance rows into one object per model. It then builds every combination of
' up to ten chosen compressors, with their modulation levels, totals each combination's capacity
' and power at one operating point, and picks the combination that meets a load. clsCPID.Upload
' groups table rows by model into clsComp objects, and clsRack.UploadComps looks those objects up
' by name, so the upload must run first and both must derive the name key the same way. Inits
' fills the Capacities table, CalcCap_Power writes each row's totals into columns 21 to 23, and
' FindCombo reads column 21, so the calls must come in that order. The manufacturer setting, the
' per-slot voltage, rating and application arrays, and the running totals are shared state in
' CommonUtility.clsCommonUtility, which these classes read and write.
Imports Perfdllnet
Imports System.Data.OleDb
Imports clsCOP


''' <summary>
''' Holds one clsComp per distinct model found in a modulation table, and answers per-model
''' calculation requests by finding that object and reading one indexed result from it.
''' </summary>
Public Class clsCPID
    ''' <summary>
    ''' Set only when Upload finishes without an exception. A failed later upload leaves a True from
    ''' an earlier success in place.
    ''' </summary>
    Dim Initialized As Boolean = False
    ''' <summary>
    ''' Used from index 1 up to CompCount; slot 0 is never filled. Searches stop at CompCount, so
    ''' slots beyond it are ignored even if they still hold objects.
    ''' </summary>
    Dim Compressors(10000) As clsComp
    ''' <summary>
    ''' Shared by every instance of the class while the arrays are per instance, so an Upload on any
    ''' instance resets the count that all instances search with.
    ''' </summary>
    Public Shared CompCount As Integer
    ''' <summary>
    ''' Walks the table row by row, derives a model name from each row, reuses the clsComp already
    ''' made for that name or appends a new one, and hands the row index to that object. Rows with
    ''' the same name all go to the same object, in table order.
    ''' </summary>
    Public Sub Upload(ByVal dtModulation As DataTable)
        Try
            Dim i As Integer
            Dim CompIndex As Integer
            Dim FoundComp As Boolean
            Dim j As Integer
            Dim CompressorName As String
            Dim dt As New DataTable
            ' Lets the Windows Forms message loop run so the UI keeps responding during a long
            ' upload.
            System.Windows.Forms.Application.DoEvents()
            ' dt now refers to the caller's table, and the DataTable created on its declaration is
            ' no longer used.
            dt = dtModulation
            CompCount = 0
            For i = 0 To dt.Rows.Count - 1

                ' User-supplied compressors are keyed by the full RT_Model text. Other models drop
                ' the last four characters of fc_Model, so rows differing only in those characters
                ' share one object.
                If CommonUtility.clsCommonUtility.CompManufacture.ToLower.Contains("user") Then
                    CompressorName = dt.Rows(i)("RT_Model").ToString()
                Else
                    CompressorName = dt.Rows(i)("fc_Model").ToString()
                    ' For example, a 10-character fc_Model keeps its first 6 characters. A value
                    ' shorter than four characters gives Left a negative length, which throws and
                    ' ends the upload through the Catch.
                    CompressorName = Left(CompressorName, Len(CompressorName) - 4)
                End If

                FoundComp = False
                ' Linear search over the filled slots, so the upload costs grows with rows times
                ' distinct models. The match is an exact, case-sensitive string comparison.
                For j = 1 To CompCount
                    If Not Compressors(j) Is Nothing Then
                        If Compressors(j).Model = CompressorName Then
                            FoundComp = True
                            CompIndex = j
                            Exit For
                        End If
                    End If
                Next
                System.Windows.Forms.Application.DoEvents()
                If Not FoundComp Then
                    ' Slots are taken in order of first appearance, so the first new model goes to
                    ' index 1.
                    CompCount = CompCount + 1
                    Compressors(CompCount) = New clsComp
                    CompIndex = CompCount
                End If
                System.Windows.Forms.Application.DoEvents()
                If Not Compressors(CompIndex) Is Nothing Then
                    ' Passes the whole table with the current row index and the derived name. How
                    ' the row is stored is up to clsComp.
                    Compressors(CompIndex).Upload(dt, CompressorName, i)

                End If
            Next i
            ' This acts on the same object the caller passed in, because dt holds that reference.
            dt.Dispose()
            Initialized = True


        Catch ex As Exception
            ' Errors are shown to the user as a stack trace and not rethrown, so the caller
            ' continues with whatever compressors were added before the failure.
            System.Windows.Forms.MessageBox.Show(ex.StackTrace)
        End Try
    End Sub

    Public Function IsInitialized() As Boolean
        IsInitialized = Initialized
    End Function

    ''' <summary>
    ''' Returns the first stored compressor whose Model equals the given name exactly, or Nothing
    ''' when none matches or nothing has been uploaded.
    ''' </summary>
    Public Function Compressor(ByVal Model As String) As clsComp
        Dim i As Integer
        Compressor = Nothing
        For i = 1 To CompCount
            If Not Compressors(i) Is Nothing Then
                If Compressors(i).Model = Model Then
                    Compressor = Compressors(i)
                    Exit For
                End If
            End If
        Next i
        Return Compressor
    End Function

    ''' <summary>
    ''' Finds the model, has its clsComp compute capacities for the given conditions, then returns
    ''' the entry at ModIndex from its Capacity array. With no matching model the loop never assigns
    ''' the function's value, so the result is 0.
    ''' </summary>
    Public Function CalcCapacity _
    (ByVal Model As String, _
     ByVal Refrigerant As String, _
     ByVal VoltCode As String, _
     ByVal AppRange As String, _
     ByVal ModIndex As Integer, _
     ByVal EvapTemp As Double, _
     ByVal CondTemp As Double, _
     ByVal RatingRefno As String, _
     ByVal ApplicationType As String, _
     ByVal dtModulation As Datatable, _
     ByVal _dtNormalEnvelope_AEER As DataTable, _
     ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
     ByVal _dtEnvelopeRestriction_AEER As Datatable) As Double

        Dim i As Integer
        For i = 1 To CompCount
            If Not Compressors(i) Is Nothing Then
                If Compressors(i).Model = Model Then
                    ' Only the first matching compressor is calculated. ModIndex is not passed to
                    ' the calculation; it selects which stored result is read afterwards.
                    Compressors(i).CalcCapacity(Refrigerant, VoltCode, AppRange, EvapTemp, CondTemp, RatingRefno, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                    CalcCapacity = Compressors(i).Capacity(ModIndex)
                    Exit For
                End If
            End If
        Next i
        Return CalcCapacity

    End Function

    ''' <summary>
    ''' Same lookup-calculate-read pattern as CalcCapacity, returning MassFlowRate(ModIndex). It
    ''' returns 0 when the model is not found, because the function's implicit return value is never
    ''' set.
    ''' </summary>
    Public Function CalcMassFlowRate _
    (ByVal Model As String, _
     ByVal Refrigerant As String, _
     ByVal VoltCode As String, _
     ByVal AppRange As String, _
     ByVal ModIndex As Integer, _
     ByVal EvapTemp As Double, _
     ByVal CondTemp As Double, _
     ByVal RatingRefno As String, _
     ByVal ApplicationType As String, _
     ByVal dtModulation As Datatable, _
     ByVal _dtNormalEnvelope_AEER As DataTable, _
     ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
     ByVal _dtEnvelopeRestriction_AEER As Datatable) As Double

        Dim i As Integer
        For i = 1 To CompCount
            If Not Compressors(i) Is Nothing Then
                If Compressors(i).Model = Model Then
                    Compressors(i).CalcMassFlowRate(Refrigerant, VoltCode, AppRange, EvapTemp, CondTemp, RatingRefno, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                    CalcMassFlowRate = Compressors(i).MassFlowRate(ModIndex)
                    Exit For
                End If
            End If
        Next i

    End Function

    ''' <summary>
    ''' Same pattern, returning EconoSubcooling(ModIndex) for the first matching model, or 0 when
    ''' none matches.
    ''' </summary>
    Public Function CalcEconoSubcooling _
    (ByVal Model As String, _
     ByVal Refrigerant As String, _
     ByVal VoltCode As String, _
     ByVal AppRange As String, _
     ByVal ModIndex As Integer, _
     ByVal EvapTemp As Double, _
     ByVal CondTemp As Double, _
     ByVal RatingRefno As String, _
     ByVal ApplicationType As String, _
     ByVal dtModulation As Datatable, _
     ByVal _dtNormalEnvelope_AEER As DataTable, _
     ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
     ByVal _dtEnvelopeRestriction_AEER As Datatable) As Double

        Dim i As Integer
        For i = 1 To CompCount
            If Not Compressors(i) Is Nothing Then
                If Compressors(i).Model = Model Then
                    Compressors(i).CalcEconoSubcooling(Refrigerant, VoltCode, AppRange, EvapTemp, CondTemp, RatingRefno, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                    CalcEconoSubcooling = Compressors(i).EconoSubcooling(ModIndex)
                    Exit For
                End If
            End If
        Next i

    End Function


    ''' <summary>
    ''' Same pattern, returning Power(ModIndex) for the first matching model, or 0 when none
    ''' matches.
    ''' </summary>
    Public Function CalcPower _
    (ByVal Model As String, _
     ByVal Refrigerant As String, _
     ByVal VoltCode As String, _
     ByVal AppRange As String, _
     ByVal ModIndex As Integer, _
     ByVal EvapTemp As Double, _
     ByVal CondTemp As Double, _
     ByVal RatingRefno As String, _
     ByVal ApplicationType As String, _
     ByVal dtModulation As Datatable, _
     ByVal _dtNormalEnvelope_AEER As DataTable, _
     ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
     ByVal _dtEnvelopeRestriction_AEER As Datatable) As Double

        Dim i As Integer
        For i = 1 To CompCount
            If Not Compressors(i) Is Nothing Then
                If Compressors(i).Model = Model Then
                    Compressors(i).CalcPower(Refrigerant, VoltCode, AppRange, EvapTemp, CondTemp, RatingRefno, ApplicationType, dtModulation, _dtNormalEnvelope_AEER, _dtEnvelopeRestrictionNotes_AEER, _dtEnvelopeRestriction_AEER)
                    CalcPower = Compressors(i).Power(ModIndex)
                    Exit For
                End If
            End If
        Next i

    End Function

    ''' <summary>
    ''' Returns a fresh, unloaded clsComp. clsRack puts it in slot 0 so that index is never Nothing.
    ''' </summary>
    Public Function NullComp() As clsComp
        NullComp = New clsComp
    End Function
End Class



''' <summary>
''' Holds up to ten selected compressors and a table of their combinations, totals capacity and
''' power per combination, and chooses one for a required load.
''' </summary>
Public Class clsRack

    ''' <summary>
    ''' Shared across all instances; CalcCap_Power overwrites it on each call.
    ''' </summary>
    Public Shared SubcoolingTempModulation As Double

    ''' <summary>
    ''' The upload object passed to UploadComps, kept for later lookups.
    ''' </summary>
    Dim CPIDData As clsCPID
    ''' <summary>
    ''' Slot 0 holds the empty compressor from NullComp; slots 1 to NumberOfCompressors hold the
    ''' looked-up models. A slot can be Nothing when its name had no match.
    ''' </summary>
    Public Compressors(10) As clsComp
    ''' <summary>
    ''' The untrimmed names from the list, kept by slot next to the objects found with trimmed keys.
    ''' </summary>
    Public CompressorsFullModel(10) As String
    ''' <summary>
    ''' One row per combination, starting at row 1. Columns 1-10 hold compressor slot numbers in
    ''' ascending order, with 0 meaning empty. Column k+10 holds the level for the compressor in
    ''' column k: 1 for the base level, a step number, or 100 for digital. Columns 21-23 hold total
    ''' capacity, total power and their ratio. The first row whose column 1 is 0 marks the end.
    ''' </summary>
    Dim Capacities(300000, 25) As Double
    ''' <summary>
    ''' Set by UploadComps and used as a loop bound everywhere in the class. It must be set before
    ''' Inits runs.
    ''' </summary>
    Dim NumberOfCompressors As Double
    Public Digital As Boolean
    Public RequiredCapacity As Double


    ''' <summary>
    ''' Builds the combination table. It first lists every non-empty subset of compressors 1..N with
    ''' all levels at 1, then appends copies that change one compressor's level. Must run after
    ''' UploadComps.
    ''' </summary>
    Public Sub Inits(ByVal Refrigerant As String, ByVal AppRange As String, ByVal VoltCode As String)

        Dim i, j, k, l, m, n, o, p, q, r, s As Integer
        Dim FoundArrangement As Boolean
        Dim NumMods As Integer
        ' The nesting depth reaches ten, one loop per position. For N = 3 the rows come out as
        ' {1},{1,2},{1,2,3},{1,3},{2},{2,3},{3}, which is 2^N - 1 = 7 rows, and i ends at that
        ' count.
        i = 0
        For m = 1 To NumberOfCompressors
            i = i + 1
            Capacities(i, 1) = m
            For n = m + 1 To NumberOfCompressors
                i = i + 1
                Capacities(i, 1) = m
                Capacities(i, 2) = n
                For o = n + 1 To NumberOfCompressors
                    i = i + 1
                    Capacities(i, 1) = m
                    Capacities(i, 2) = n
                    Capacities(i, 3) = o
                    For p = o + 1 To NumberOfCompressors
                        i = i + 1
                        Capacities(i, 1) = m
                        Capacities(i, 2) = n
                        Capacities(i, 3) = o
                        Capacities(i, 4) = p
                        For q = p + 1 To NumberOfCompressors
                            i = i + 1
                            Capacities(i, 1) = m
                            Capacities(i, 2) = n
                            Capacities(i, 3) = o
                            Capacities(i, 4) = p
                            Capacities(i, 5) = q
                            For r = q + 1 To NumberOfCompressors
                                i = i + 1
                                Capacities(i, 1) = m
                                Capacities(i, 2) = n
                                Capacities(i, 3) = o
                                Capacities(i, 4) = p
                                Capacities(i, 5) = q
                                Capacities(i, 6) = r
                                For s = r + 1 To NumberOfCompressors
                                    i = i + 1
                                    Capacities(i, 1) = m
                                    Capacities(i, 2) = n
                                    Capacities(i, 3) = o
                                    Capacities(i, 4) = p
                                    Capacities(i, 5) = q
                                    Capacities(i, 6) = r
                                    Capacities(i, 7) = s
                                    For t As Integer = s + 1 To NumberOfCompressors
                                        i = i + 1
                                        Capacities(i, 1) = m
                                        Capacities(i, 2) = n
                                        Capacities(i, 3) = o
                                        Capacities(i, 4) = p
                                        Capacities(i, 5) = q
                                        Capacities(i, 6) = r
                                        Capacities(i, 7) = s
                                        Capacities(i, 8) = t
                                        For u As Integer = t + 1 To NumberOfCompressors
                                            i = i + 1
                                            Capacities(i, 1) = m
                                            Capacities(i, 2) = n
                                            Capacities(i, 3) = o
                                            Capacities(i, 4) = p
                                            Capacities(i, 5) = q
                                            Capacities(i, 6) = r
                                            Capacities(i, 7) = s
                                            Capacities(i, 8) = t
                                            Capacities(i, 9) = u
                                            For v As Integer = u + 1 To NumberOfCompressors
                                                i = i + 1
                                                Capacities(i, 1) = m
                                                Capacities(i, 2) = n
                                                Capacities(i, 3) = o
                                                Capacities(i, 4) = p
                                                Capacities(i, 5) = q
                                                Capacities(i, 6) = r
                                                Capacities(i, 7) = s
                                                Capacities(i, 8) = t
                                                Capacities(i, 9) = u
                                                Capacities(i, 10) = v
                                            Next
                                        Next
                                    Next
                                Next
                            Next
                        Next
                    Next
                Next
            Next
        Next

        ' Sets the level columns 11 to 10+N to 1 on every subset row. Level columns beside an
        ' empty position also get 1, but the 0 in the index column keeps them from being counted.
        For j = 1 To NumberOfCompressors
            For k = 1 To i
                Capacities(k, j + 10) = 1
            Next
        Next
        ' NumMods is the next free row counter. Added rows go after the i subset rows.
        NumMods = i
        For l = 1 To NumberOfCompressors
            ' Compressors past the end of the shared approved-voltage array are skipped. The
            ' VoltCode argument is replaced by that compressor's own entry, index l-1, before its
            ' steps are queried.
            If l <= CommonUtility.clsCommonUtility.ModApprovedVoltageArray.Length Then
                VoltCode = CommonUtility.clsCommonUtility.ModApprovedVoltageArray(l - 1)
                If Not Compressors(l) Is Nothing Then
                    ' A compressor that reports more than one step and is not digital gets one
                    ' copy of each row per extra step. A digital compressor falls to the Else
                    ' branch whatever its step count. Because VB's And evaluates both sides,
                    ' ModulationSteps is called even for digital ones.
                    If Compressors(l).ModulationSteps(Refrigerant, VoltCode, AppRange) > 1 And Not Compressors(l).IsDigital Then
                        For m = 2 To Compressors(l).ModulationSteps(Refrigerant, VoltCode, AppRange)
                            ' Only rows 1 to i, the base subsets, are copied, so each added row
                            ' has exactly one compressor off level 1. Example: N = 2 with
                            ' compressor 1 having 3 steps gives base rows {1},{1,2},{2}, then rows
                            ' 4-5 with compressor 1 at level 2 and rows 6-7 at level 3.
                            For j = 1 To i
                                FoundArrangement = False
                                For k = 1 To 10
                                    If Capacities(j, k) = l And Capacities(j, k + 10) = 1 Then
                                        FoundArrangement = True
                                        Exit For
                                    End If
                                Next


                                ' The copy keeps every position of the base row and changes only
                                ' compressor l's level to m.
                                If FoundArrangement Then
                                    NumMods = NumMods + 1
                                    For k = 1 To 10
                                        If Capacities(j, k) = l And Capacities(j, k + 10) = 1 Then
                                            Capacities(NumMods, k) = l
                                            Capacities(NumMods, k + 10) = m
                                        Else
                                            Capacities(NumMods, k) = Capacities(j, k)
                                            Capacities(NumMods, k + 10) = Capacities(j, k + 10)
                                        End If
                                    Next
                                End If
                            Next
                        Next
                        ' Digital Modulation
                    Else
                        ' Digital compressors get one extra copy of each base row containing them,
                        ' with their level set to 100.
                        If Compressors(l).IsDigital Then
                            For j = 1 To i
                                FoundArrangement = False
                                For k = 1 To 10
                                    If Capacities(j, k) = l And Capacities(j, k + 10) = 1 Then
                                        FoundArrangement = True
                                        Exit For
                                    End If
                                Next


                                If FoundArrangement Then
                                    NumMods = NumMods + 1
                                    For k = 1 To 10
                                        Capacities(NumMods, k) = Capacities(j, k)
                                        If Capacities(j, k) = l And Capacities(j, k + 10) = 1 Then
                                            Capacities(NumMods, k + 10) = 100 ' 100 percent modulation for level 1
                                        Else
                                            Capacities(NumMods, k + 10) = Capacities(j, k + 10)
                                        End If
                                    Next
                                End If
                            Next
                        End If

                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Points slots 1..NumberOfComps at the matching uploaded compressors. Complist is read from
    ''' index 1, and its element 0 is ignored.
    ''' </summary>
    Public Sub UploadComps _
    (ByRef clsCPIDData As clsCPID, ByRef Complist() As String, ByVal NumberOfComps As Integer)
        Dim i As Integer
        NumberOfCompressors = NumberOfComps
        CPIDData = clsCPIDData
        ' Filling slot 0 means an empty index column in Capacities still finds an object in
        ' CalcCap_Power.
        Compressors(0) = CPIDData.NullComp

        If CommonUtility.clsCommonUtility.CompManufacture.ToLower.Contains("user") Then
            'Assign the Complist array 
            For i = 1 To NumberOfCompressors
                ' The full name is the key clsCPID.Upload builds for user compressors. It is kept
                ' beside it, and a name with no match leaves Nothing in the slot.
                Compressors(i) = CPIDData.Compressor(Complist(i))
                CompressorsFullModel(i) = Complist(i)
            Next
        Else
            For i = 1 To NumberOfCompressors
                ' Drops the last four characters to match the key clsCPID.Upload builds from
                ' fc_Model. A name with no match leaves Nothing in the slot.
                Compressors(i) = CPIDData.Compressor(Left(Complist(i), Len(Complist(i)) - 4))
                CompressorsFullModel(i) = Complist(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Calculates every selected compressor at one evaporating and condensing point, adds their
    ''' slot-0 mass flow and subcooling into shared totals, then fills columns 21-23 of every
    ''' Capacities row. Inits must have built the rows first.
    ''' </summary>
    Public Sub CalcCap_Power(ByVal EvapTemp As Double, _
                             ByVal CondTemp As Double, _
                             ByVal Refrigerant As String, _
                             ByVal AppRange As String, _
                             ByVal VoltCode As String, _
                             ByVal RG_Superheat As Double, _
                             ByVal SubcoolingTemp As Double, _
                             ByVal dtModulation As DataTable, _
                             ByVal _dtNormalEnvelope_AEER As DataTable, _
                             ByVal _dtEnvelopeRestrictionNotes_AEER As DataTable, _
                             ByVal _dtEnvelopeRestriction_AEER As Datatable)


        Dim i, j, k As Single
        ' The shared totals are reset on each call, so they hold only this operating point's sums.
        CommonUtility.clsCommonUtility.ModTotalMassFlowRateatEachBin = 0
        CommonUtility.clsCommonUtility.TotalAutomaticSubcooling = 0
        'sending the subcooling in module level
        SubcoolingTempModulation = SubcoolingTemp
        If CommonUtility.clsCommonUtility.CompManufacture.ToLower.Contains("user") Then
            For i = 1 To NumberOfCompressors
                j = i
                ' A model the loaded table does not hold is skipped, as in the branch below.
                If Not Compressors(i) Is Nothing Then
                    ' The slot number is passed as the third argument. RG_Superheat and the table
                    ' arguments are not used in this branch.
                    Compressors(i).CalcCapacity_NonValrerix(EvapTemp, CondTemp, j)
                    Compressors(i).CalcPower_NonValrerix(EvapTemp, CondTemp, j)
                    Compressors(i).CalcMassFlowRate_NonValrerix(EvapTemp, CondTemp, j)
                    Compressors(i).CalcEconoSubcooling_NonValrerix(EvapTemp, CondTemp, j)
                    ' Index 0 of the compressor's result arrays is what the shared totals sum,
                    ' whichever levels the rows use.
                    CommonUtility.clsCommonUtility.ModTotalMassFlowRateatEachBin = CommonUtility.clsCommonUtility.ModTotalMassFlowRateatEachBin + Compressors(i).MassFlowRate(0)

                    CommonUtility.clsCommonUtility.TotalAutomaticSubcooling = CommonUtility.clsCommonUtility.TotalAutomaticSubcooling + Compressors(i).EconoSubcooling(0)
                End If
            Next i
        Else
            For i = 1 To NumberOfCompressors
                If Not Compressors(i) Is Nothing Then
                    ' Each slot uses its own voltage, rating reference and application entry from
                    ' the shared arrays, at zero-based index i-1, so slot 1 reads element 0. These
                    ' arrays need at least NumberOfCompressors entries.
                    Compressors(i).CalcCapacity _
                    (Refrigerant, _
                     CommonUtility.clsCommonUtility.ModApprovedVoltageArray(i - 1), _
                     AppRange, _
                     EvapTemp, _
                     CondTemp, _
                     CommonUtility.clsCommonUtility.ModRatingRefNoArray(i - 1), _
                     CommonUtility.clsCommonUtility.ModApplicationArray(i - 1), _
                     dtModulation, _
                     _dtNormalEnvelope_AEER, _
                     _dtEnvelopeRestrictionNotes_AEER, _
                     _dtEnvelopeRestriction_AEER)
                    Compressors(i).CalcPower _
                    (Refrigerant, _
                     CommonUtility.clsCommonUtility.ModApprovedVoltageArray(i - 1), _
                     AppRange, _
                     EvapTemp, _
                     CondTemp, _
                     CommonUtility.clsCommonUtility.ModRatingRefNoArray(i - 1), _
                     CommonUtility.clsCommonUtility.ModApplicationArray(i - 1), _
                     dtModulation, _
                     _dtNormalEnvelope_AEER, _
                     _dtEnvelopeRestrictionNotes_AEER, _
                     _dtEnvelopeRestriction_AEER)
                    Compressors(i).CalcMassFlowRate _
                    (Refrigerant, _
                     CommonUtility.clsCommonUtility.ModApprovedVoltageArray(i - 1), _
                     AppRange, _
                     EvapTemp, _
                     CondTemp, _
                     CommonUtility.clsCommonUtility.ModRatingRefNoArray(i - 1), _
                     CommonUtility.clsCommonUtility.ModApplicationArray(i - 1), _
                     dtModulation, _
                     _dtNormalEnvelope_AEER, _
                     _dtEnvelopeRestrictionNotes_AEER, _
                     _dtEnvelopeRestriction_AEER)
                    Compressors(i).CalcEconoSubcooling _
                    (Refrigerant, _
                     CommonUtility.clsCommonUtility.ModApprovedVoltageArray(i - 1), _
                     AppRange, _
                     EvapTemp, _
                     CondTemp, _
                     CommonUtility.clsCommonUtility.ModRatingRefNoArray(i - 1), _
                     CommonUtility.clsCommonUtility.ModApplicationArray(i - 1), _
                     dtModulation, _
                     _dtNormalEnvelope_AEER, _
                     _dtEnvelopeRestrictionNotes_AEER, _
                     _dtEnvelopeRestriction_AEER)

                    CommonUtility.clsCommonUtility.ModTotalMassFlowRateatEachBin = CommonUtility.clsCommonUtility.ModTotalMassFlowRateatEachBin + Compressors(i).MassFlowRate(0)

                    CommonUtility.clsCommonUtility.TotalAutomaticSubcooling = CommonUtility.clsCommonUtility.TotalAutomaticSubcooling + Compressors(i).EconoSubcooling(0)
                End If
            Next i
        End If

        ' Scans rows until the first one whose column 1 is 0, the end marker left after the last
        ' filled row.
        For i = 1 To 300000

            If Capacities(i, 1) = Nothing Then Exit For
            ' Totals are rebuilt from zero on each call, so results from an earlier operating
            ' point do not carry over.
            Capacities(i, 21) = 0
            Capacities(i, 22) = 0

            For j = 1 To NumberOfCompressors
                ' The Double in the index column is converted to an Integer index. An empty column
                ' points at slot 0's empty compressor, and the zero test below skips it.
                If Not Compressors(Capacities(i, j)) Is Nothing Then
                    If Capacities(i, j) <> Nothing Then
                        ' Level 100 marks a digital row and reads the level-1 results. Other
                        ' levels read the stored result at that level number, so a level of 2
                        ' reads Capacity(2) and Power(2).
                        If Capacities(i, j + 10) = 100 Then
                            Capacities(i, 21) = Capacities(i, 21) + Compressors(Capacities(i, j)).Capacity(1)
                            Capacities(i, 22) = Capacities(i, 22) + Compressors(Capacities(i, j)).Power(1)
                        Else
                            Capacities(i, 21) = Capacities(i, 21) + Compressors(Capacities(i, j)).Capacity(Capacities(i, j + 10))
                            Capacities(i, 22) = Capacities(i, 22) + Compressors(Capacities(i, j)).Power(Capacities(i, j + 10))
                        End If
                    End If
                End If
            Next

            ' Column 23 is capacity over power; for example 30000 over 10000 gives 3. When total
            ' power is 0 the division is skipped, and column 23 keeps whatever value it already
            ' had.
            If Capacities(i, 22) <> Nothing Then Capacities(i, 23) = Capacities(i, 21) / Capacities(i, 22)

        Next
    End Sub

    ''' <summary>
    ''' Sets RequiredCapacity as a fraction of DesignCapacity that depends on load type and ambient
    ''' and returns the combination that meets it. Any load type other than "1" to "4" leaves the
    ''' previous value unchanged.
    ''' </summary>
    Function FindCombo _
    (ByVal DesignCapacity As Double, _
     ByVal Ambient As Single, _
     ByVal Range As Double, _
     ByVal strLoadtype As String) As Double()

        ' Receives a copy of the chosen row, columns 0 to 25.
        Dim ComboValues(25) As Double

        Dim CapRange As Double

        Try
            CapRange = Range
            ' For types 2 to 4 the ramps meet the flat parts at their ends. Type 2 gives 0.62 +
            ' 0.004 × 20 = 0.70 at 20 and 1.0 at 95; type 3 gives 0.8 at 40 and 1.0 at 80; type 4
            ' gives 0.66 at 40 and 1.0 at 80.
            Select Case strLoadtype
                Case "1"
                    RequiredCapacity = (1 + 0) * DesignCapacity
                Case "2"
                    If Ambient >= 0 And Ambient <= 20 Then
                        RequiredCapacity = (0.7 + 0) * DesignCapacity
                    ElseIf Ambient > 20 And Ambient <= 95 Then
                        ' Example: load type 2 at ambient 50 gives 0.62 + 0.2 = 0.82 of
                        ' DesignCapacity.
                        RequiredCapacity = (0.62 + 0.004 * Ambient) * DesignCapacity
                    ElseIf Ambient > 95 Then
                        RequiredCapacity = (1 + 0) * DesignCapacity
                    ElseIf Ambient < 0 Then
                        RequiredCapacity = (0.7 + 0) * DesignCapacity
                    Else
                        RequiredCapacity = (0.7 + 0) * DesignCapacity
                    End If
                Case "3"
                    If Ambient >= 0 And Ambient <= 40 Then
                        RequiredCapacity = (0.8 + 0) * DesignCapacity
                    ElseIf Ambient > 40 And Ambient <= 80 Then
                        RequiredCapacity = (0.6 + 0.005 * Ambient) * DesignCapacity
                    ElseIf Ambient > 80 Then
                        RequiredCapacity = (1 + 0) * DesignCapacity
                    ElseIf Ambient < 40 Then
                        RequiredCapacity = (0.8 + 0) * DesignCapacity
                    Else
                        RequiredCapacity = (0.8 + 0) * DesignCapacity
                    End If
                Case "4"
                    If Ambient >= 0 And Ambient <= 40 Then
                        RequiredCapacity = (0.66 + 0) * DesignCapacity
                    ElseIf Ambient > 40 And Ambient <= 80 Then
                        RequiredCapacity = (0.32 + 0.0085 * Ambient) * DesignCapacity
                    ElseIf Ambient > 80 Then
                        RequiredCapacity = (1 + 0) * DesignCapacity
                    ElseIf Ambient < 40 Then
                        RequiredCapacity = (0.66 + 0) * DesignCapacity
                    Else
                        RequiredCapacity = (0.66 + 0) * DesignCapacity
                    End If
            End Select
            ' The combination returned (its Capacities row, columns 0-25) is the smallest one whose
            ' capacity (column 21) reaches RequiredCapacity less Range percent; with none, the largest.
            Dim intBest As Integer = 0
            ' Example: RequiredCapacity 1000 and Range 10 give a floor of 900.
            Dim dblLeast As Double = RequiredCapacity * (1 - CapRange / 100)
            For i As Integer = 1 To 300000
                If Capacities(i, 1) = Nothing Then Exit For
                ' The first row is taken, then replaced by a row that reaches the floor when the
                ' current pick does not or is larger. While no row reaches the floor, a larger row
                ' replaces it. With capacities 850, 950 and 1200 and a floor of 900, 950 wins;
                ' with only 700 and 850, 850 wins. On a tie the earlier row stays.
                If intBest = 0 OrElse (Capacities(i, 21) >= dblLeast And (Capacities(intBest, 21) < dblLeast Or Capacities(i, 21) < Capacities(intBest, 21))) OrElse (Capacities(intBest, 21) < dblLeast And Capacities(i, 21) > Capacities(intBest, 21)) Then intBest = i
            Next
            ' With no rows, intBest stays 0 and row 0, which is never written, is returned as all
            ' zeros.
            For j As Integer = 0 To 25
                ComboValues(j) = Capacities(intBest, j)
            Next
            Return ComboValues

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Slot 0 returns the empty compressor; indexes past 10 throw.
    ''' </summary>
    Public Function Compressor(ByVal i As Integer) As clsComp
        '-------------------------------------------------------
        ' Returns Requested Compressor
        '-------------------------------------------------------
        Compressor = Compressors(i)
    End Function
    ''' <summary>
    ''' Drops all arrays and references. Any later call that indexes them fails, so this must be the
    ''' last call on the instance. The shared subcooling value is reset for every instance.
    ''' </summary>
    Public Sub DisposeObjects()
        SubcoolingTempModulation = Nothing
        CPIDData = Nothing
        Compressors = Nothing
        CompressorsFullModel = Nothing
        Capacities = Nothing
        NumberOfCompressors = Nothing
        Digital = Nothing
        RequiredCapacity = Nothing

    End Sub

End Class
''' <summary>
''' Four public ten-element string arrays, indexes 0 to 9, with a constructor that does nothing
''' beyond the base one.
''' </summary>
Public Class clsNonValrerixCompressorList

#Region " - Declarations "


    ''' <summary>
    ''' Each array is created by its field initializer, with every element Nothing until assigned.
    ''' </summary>
    Public cc(9) As String
    Public mm(9) As String
    Public ww(9) As String
    Public aa(9) As String

#End Region

#Region " - Destructors / Constructors "


    ''' <summary>
    ''' The arrays already exist by the time this body runs, because field initializers run as part
    ''' of construction.
    ''' </summary>
    Public Sub New()

        ' Constructs a new List instance.
        MyBase.New()


    End Sub

#End Region

End Class
