' Turns an unfiltered list of candidate compressor rows into the result table, keeping only rows
' that pass an envelope check, get positive capacity and power from the performance calculation,
' and fall inside the requested capacity band. For each row, template and envelope data are loaded
' into class fields, and a one-row table goes to PerformanceData.GetCapacity_EER. The string array
' it returns is unpacked into class-level result fields. Accepted rows are added to
' _structCompressorList and _dtCompressorList at the same running index, so the array and the
' table stay aligned. ForceCalculate on the shared performance object and the outside-envelope
' flag are reset when the method ends, even on error. Option Strict Off lets the strings from
' FormatNumber be assigned straight to Double fields.
Option Strict Off

Imports System
Imports System.Math
Imports System.Data
Imports System.Xml

Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.ControlChars

Imports DataAccessLayer
Imports CommonUtility.clsCommonUtility
Imports CommonUtility.UnitConversion
Imports EnergyCalculator.PerformanceData
Imports CommonUtility

Partial Public Class clsCompressorSelector

#Region "Class Variables and Properties"


#End Region

#Region "Perform Search"

    ''' <summary>
    ''' Filter the Full Search Result based on the capacity desired and envelope
    ''' The Result is converted into the table format before returning it back to the 
    ''' calling form
    ''' </summary>
    ''' <param name="FullSearchResult">Full search result without any filteration of capacity and envelope</param>
    Public Function FilterSearchResults(ByVal FullSearchResult As DataTable) As DataTable
        ' _strUnit is a one-letter unit code, "E" for English units and "S" otherwise, passed on
        ' to SetAutomaticSubcoolingValue.
        Dim strEnvelope, _strUnit As String
        ' i counts accepted compressors and is also the next free index into _structCompressorList
        ' and the row index passed to FillCompressorListTable; as a local it starts at 0 on every
        ' call.
        Dim i As Integer
        Dim perf As PerformanceData
        Dim dblMinCapacityDesired, dblMaxCapacityDesired As Double
        Dim dblCalculatedEER As Double
        Dim dblEvapEER As Double
        ' Holds the string array from GetCapacity_EER; below, index 2 is read as capacity, 3 as
        ' power, 4 as current, 5 as refrigerant flow rate and 7 as liquid temperature, while 10,
        ' 11 and 18 mean different things on the EVI and non-EVI paths.
        Dim ECONORestriction() As String
        Dim Capacity As Double
        ' Any exception is passed to the caller; the Finally block still resets the shared flags.
        Try
            _strUnit = IIf(clsCommonUtility.Unit = EnumUnit.Eng, "E", "S")
            perf = New PerformanceData()
            dblCalculatedEER = 0.0
            dblEvapEER = 0.0
            CreateCompressorListTable()
            ' The counter rises for every row visited, including rows later skipped, so
            ' _recordCounter against _totalRecords shows progress through the input.
            _totalRecords = FullSearchResult.Rows.Count : _recordCounter = 0
            ' The shared performance object is switched to match the selected unit system before
            ' any calculation in the loop uses it.
            If clsCommonUtility.Unit = EnumUnit.SI Then
                clsCommonUtility.objPerfDll.MetricUnits = True
            Else
                clsCommonUtility.objPerfDll.MetricUnits = False
            End If
            ' Cleared before the loop so a value left by an earlier search does not carry into
            ' this one.
            clsCommonUtility.strPrevRefrigerant = ""
            For Each dr As DataRow In FullSearchResult.Rows
                ' Cancelling leaves the loop early; the rows accepted so far are still counted and
                ' returned.
                If CancellationPending Then Exit For
                _recordCounter = _recordCounter + 1
                ' Clone copies only the schema, so after ImportRow this table holds just the
                ' current row, which is what GetCapacity_EER receives.
                Dim drCompressor As DataTable = FullSearchResult.Clone()
                ' The next two calls read _strCompressorTemplate for this row, so the template
                ' step must come first.
                GetTemplate(dr, Nothing, Nothing, Nothing, 1)
                strEnvelope = GetEnvelopeString(_strCompressorTemplate, clsCommonUtility.UseMetric).Item("EnvData")
                GetMinCondensingFromEnvelope(_strCompressorTemplate)
                ' When outside-envelope calculation is allowed, ForceCalculate is decided from the
                ' original mid-point temperatures: off if outsideEnv returns 1 for them, on
                ' otherwise. The setting then carries over to later rows until it is set again or
                ' reset in Finally.
                If AllowOutSideEnvelopeCalculationsFromSBCOrAEER Then
                    If clsCommonUtility.objPerfDll.outsideEnv(clsCompressorSelector.TeMidOriginal, clsCompressorSelector.TcMidOriginal, 0, strEnvelope) = 1 Then
                        clsCommonUtility.objPerfDll.ForceCalculate = False
                    Else
                        clsCommonUtility.objPerfDll.ForceCalculate = True
                    End If
                End If
                ' Transcritical rows with application "tc" take the empty branch and skip the
                ' envelope check. Other rows, when ForceCalculate is off, are dropped if
                ' outsideEnv returns 1 for the requested Te and Tc.
                If clsCommonUtility.IsTranscritical And dr.Item("RT_Application").ToString().ToLower = "tc" Then
                ElseIf clsCommonUtility.objPerfDll.ForceCalculate = False Then
                    If clsCommonUtility.objPerfDll.outsideEnv(_perfConditions.Te, _perfConditions.Tc, 0, strEnvelope) = 1 Then
                        Continue For
                    End If
                End If
                drCompressor.ImportRow(dr)
                ECONORestriction = perf.GetCapacity_EER(drCompressor, _dtNormalEnvelope_Table, _dtNormalEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes, _perfConditions, False, strEnvelope, False)

                ' A Nothing result skips the row. A returned array also needs a numeric value at
                ' index 2; otherwise the row is dropped without any message.
                If Not (ECONORestriction Is Nothing) Then
                    If ECONORestriction.Length > 2 AndAlso IsNumeric(ECONORestriction(2)) Then
                        ' The row is kept only with capacity above 0, power above 0 and current at
                        ' least 0; failing rows fall through the nested Ifs and are not added.
                        If (CDbl(ECONORestriction(2)) > 0 And CDbl(ECONORestriction(4)) >= 0 And CDbl(ECONORestriction(3)) > 0) Then
                            ' Added for JIRA-6695
                            If InputData.EVIFlag Then
                                ' With the EVI flag set, economizer load and injection flow come
                                ' from indexes 11 and 10, rounded to one decimal, and evaporator
                                ' capacity comes from index 18.
                                Capacity = CDbl(ECONORestriction(2))
                                mdblCalculatedCompressorCapacity = CDbl(ECONORestriction(2))
                                mdblCalculatedPower = CDbl(ECONORestriction(3))
                                mdblCalculatedCurrent = CDbl(ECONORestriction(4))
                                mdblCalculatedRefrigerantFlowRate = CDbl(ECONORestriction(5))
                                mdblEconomizerLoad = FormatNumber(ECONORestriction(11), 1)
                                mdblInjFlowRate = FormatNumber(ECONORestriction(10), 1)
                                mdblLiquidTemp = CDbl(ECONORestriction(7))
                                ' If the second-to-last element is the marker "VapourInjected",
                                ' the last element is the isentropic efficiency; otherwise index
                                ' 7, rounded to one decimal, is used.
                                If ECONORestriction(ECONORestriction.Length - 2) = "VapourInjected" Then
                                    mdbIsenEffi = CDbl(ECONORestriction(ECONORestriction.Length - 1))
                                Else
                                    mdbIsenEffi = CDbl(FormatNumber(ECONORestriction(7), 1))
                                End If

                                ' EER is capacity over power, rounded to two decimals; for example
                                ' 10000 / 2500 gives 4.00. For kcal/hr, the capacity is converted
                                ' first, the ratio is rounded, and the result is converted again
                                ' as an EER.
                                If clsCommonUtility.UUnitCapacity = "kcal/hr" Then   ''Added for Bug 44713
                                    Dim DblCurrValue As String
                                    DblCurrValue = FormatNumber(UnitConvert(CDbl(ECONORestriction(2)), UConversion.Capacity, 1) / CDbl(ECONORestriction(3)), 2)
                                    mdblCalculatedEER = UnitConvert(CDbl(DblCurrValue), UConversion.EER, 1)
                                Else
                                    mdblCalculatedEER = FormatNumber(CDbl(ECONORestriction(2)) / CDbl(ECONORestriction(3)), 2)
                                End If
                                mdblCalculatedEvapCapacity = CDbl(ECONORestriction(18))
                                ' Index 18 and index 2 are compared as text. If they match, the
                                ' evaporator EER reuses the compressor EER; otherwise it is
                                ' computed from index 18 over power with the same unit handling.
                                If ECONORestriction(18) = ECONORestriction(2) Then
                                    mdblCalculatedEvapEER = mdblCalculatedEER
                                Else

                                    If clsCommonUtility.UUnitCapacity = "kcal/hr" Then   ''Added for Bug 44713
                                        Dim DblCurrValue As String
                                        DblCurrValue = FormatNumber(UnitConvert(CDbl(ECONORestriction(18)), UConversion.Capacity, 1) / CDbl(ECONORestriction(3)), 2)
                                        mdblCalculatedEvapEER = UnitConvert(CDbl(DblCurrValue), UConversion.EER, 1)
                                    Else
                                        mdblCalculatedEvapEER = FormatNumber(CDbl(ECONORestriction(18)) / CDbl(ECONORestriction(3)), 2)
                                    End If
                                End If

                                ' Automatic subcooling is calculated only on the EVI path; the
                                ' non-EVI path sets it to "NA" instead.
                                SetAutomaticSubcoolingValue(perf, ECONORestriction(7), ECONORestriction(16), dr.Item("FC_Refrigerant"), _strUnit)

                                ' Condition end here
                            Else
                                Capacity = CDbl(ECONORestriction(2))
                                mdblCalculatedCompressorCapacity = CDbl(ECONORestriction(2))
                                mdblCalculatedPower = CDbl(ECONORestriction(3))
                                mdblCalculatedCurrent = CDbl(ECONORestriction(4))
                                mdblCalculatedRefrigerantFlowRate = CDbl(ECONORestriction(5))
                                mdblCalculatedEER = CDbl(ECONORestriction(6))
                                mdblEconomizerLoad = 0.0
                                mdblInjFlowRate = 0.0
                                mdblLiquidTemp = CDbl(ECONORestriction(7))
                                If ECONORestriction(ECONORestriction.Length - 2) = "VapourInjected" Then
                                    mdbIsenEffi = CDbl(ECONORestriction(ECONORestriction.Length - 1))
                                Else
                                    mdbIsenEffi = CDbl(FormatNumber(ECONORestriction(7), 1))
                                End If
                                ' EER is recomputed from capacity and power as on the EVI path,
                                ' replacing the value taken from index 6 just above.
                                If clsCommonUtility.UUnitCapacity = "kcal/hr" Then   ''Added for the Bug 44713
                                    Dim DblCurrValue As String
                                    DblCurrValue = FormatNumber(UnitConvert(CDbl(ECONORestriction(2)), UConversion.Capacity, 1) / CDbl(ECONORestriction(3)), 2)
                                    mdblCalculatedEER = UnitConvert(CDbl(DblCurrValue), UConversion.EER, 1)
                                Else
                                    mdblCalculatedEER = FormatNumber(CDbl(ECONORestriction(2)) / CDbl(ECONORestriction(3)), 2)
                                End If
                                ' On the non-EVI path, evaporator capacity comes from index 10 for
                                ' "TC" applications and from index 11 otherwise; the string is
                                ' converted to Double implicitly.
                                If dr.Item("FC_Application").ToString().ToUpper() = "TC" Then
                                    mdblCalculatedEvapCapacity = ECONORestriction(10)
                                Else
                                    mdblCalculatedEvapCapacity = ECONORestriction(11)
                                End If

                                ' Unlike the EVI path, this comparison is numeric, not textual.
                                If mdblCalculatedEvapCapacity = CDbl(ECONORestriction(2)) Then
                                    mdblCalculatedEvapEER = mdblCalculatedEER
                                Else
                                    If clsCommonUtility.UUnitCapacity = "kcal/hr" Then   ''Added for Bug 44713
                                        Dim DblCurrValue As String
                                        DblCurrValue = FormatNumber(UnitConvert(mdblCalculatedEvapCapacity, UConversion.Capacity, 1) / CDbl(ECONORestriction(3)), 2)
                                        mdblCalculatedEvapEER = UnitConvert(CDbl(DblCurrValue), UConversion.EER, 1)
                                    Else
                                        If dr.Item("FC_Application").ToString().ToUpper() = "TC" Then
                                            mdblCalculatedEvapEER = FormatNumber(CDbl(ECONORestriction(10)) / CDbl(ECONORestriction(3)), 2)
                                        Else
                                            mdblCalculatedEvapEER = FormatNumber(CDbl(ECONORestriction(11)) / CDbl(ECONORestriction(3)), 2)
                                        End If
                                    End If
                                End If

                                clsCommonUtility.AutomaticSubcooling = "NA"

                            End If

                            ' Runs for every row that passed the capacity, power and current
                            ' checks, before the capacity band decides whether the row is kept.
                            GetEnvelopeCorners(0)

                            ' With a desired capacity of 10000, plus 10 and minus 5,
                            ' dblMinCapacityDesired becomes 11000 and acts as the upper bound,
                            ' while dblMaxCapacityDesired becomes 9500 and acts as the lower
                            ' bound. A capacity of 10500 is kept and 9000 is dropped.
                            If _structCompressorSearchCriteria.CapacityDesired > 0 Then
                                dblMinCapacityDesired = _structCompressorSearchCriteria.CapacityDesired * (1 + _structCompressorSearchCriteria.CapacityDesiredPercentPlus / 100)
                                dblMaxCapacityDesired = _structCompressorSearchCriteria.CapacityDesired * (1 - _structCompressorSearchCriteria.CapacityDesiredPercentMinus / 100)
                                ' For AEER primary searches, both branches add the row without any
                                ' capacity band check, whatever ISFromAEERMechanical is.
                                If ISFromAEERPrimary Then
                                    If Not (ISFromAEERMechanical) Then
                                        ' ReDim Preserve grows the array by one and keeps earlier
                                        ' entries. The structure, plate voltage and table row are
                                        ' then filled at the same index i, in this order, before i
                                        ' moves on.
                                        ReDim Preserve _structCompressorList(i)
                                        FillCompressorListStructure(dr, i, Capacity, mdblCalculatedEER, mdblCalculatedEvapEER, mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, perf, mdbIsenEffi)
                                        GetPlateVoltage(dr, i)
                                        FillCompressorListTable(i, dr)
                                        i = i + 1
                                    Else
                                        ReDim Preserve _structCompressorList(i)
                                        FillCompressorListStructure(dr, i, Capacity, mdblCalculatedEER, mdblCalculatedEvapEER, mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, perf, mdbIsenEffi)
                                        GetPlateVoltage(dr, i)
                                        FillCompressorListTable(i, dr)
                                        i = i + 1
                                    End If
                                Else
                                    ' Compressor searches test the compressor capacity against the
                                    ' band; otherwise the evaporator capacity is tested.
                                    Select Case PerfConditions.IsCompressor
                                        Case True
                                            If Capacity <= dblMinCapacityDesired And Capacity >= dblMaxCapacityDesired Then
                                                ReDim Preserve _structCompressorList(i)
                                                FillCompressorListStructure(dr, i, Capacity, mdblCalculatedEER, mdblCalculatedEvapEER, mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, perf, mdbIsenEffi)
                                                GetPlateVoltage(dr, i)
                                                FillCompressorListTable(i, dr)
                                                i = i + 1
                                            End If

                                        Case False
                                            If mdblCalculatedEvapCapacity <= dblMinCapacityDesired And mdblCalculatedEvapCapacity >= dblMaxCapacityDesired Then
                                                ReDim Preserve _structCompressorList(i)
                                                FillCompressorListStructure(dr, i, Capacity, mdblCalculatedEER, mdblCalculatedEvapEER, mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, perf, mdbIsenEffi)
                                                GetPlateVoltage(dr, i)
                                                FillCompressorListTable(i, dr)
                                                i = i + 1
                                            End If
                                    End Select
                                End If
                            Else
                                ' With no positive desired capacity, every row that passed the
                                ' checks is added, on either branch.
                                If ISFromAEERPrimary = True Then
                                    ReDim Preserve _structCompressorList(i)
                                    FillCompressorListStructure(dr, i, Capacity, mdblCalculatedEER, mdblCalculatedEvapEER, mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, perf, mdbIsenEffi)
                                    GetPlateVoltage(dr, i)
                                    FillCompressorListTable(i, dr)
                                    i = i + 1
                                Else
                                    ReDim Preserve _structCompressorList(i)
                                    FillCompressorListStructure(dr, i, Capacity, mdblCalculatedEER, mdblCalculatedEvapEER, mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, perf, mdbIsenEffi)
                                    GetPlateVoltage(dr, i)
                                    FillCompressorListTable(i, dr)
                                    i = i + 1
                                End If
                            End If
                        End If
                    End If
                Else
                    Continue For
                End If
            Next
            ' Equals the number of rows added to both the array and the table, including when
            ' cancellation cut the loop short.
            _intNoOfCompressorsFound = i
            Return _dtCompressorList
        Catch ex As Exception
            ' Rethrowing with Throw alone keeps the original stack trace for the caller.
            Throw
        Finally
            ' Reset on success, on error and on cancellation, so a later search starts with
            ' outside-envelope calculation off and ForceCalculate false unless they are set again.
            AllowOutSideEnvelopeCalculationsFromSBCOrAEER = False
            clsCommonUtility.objPerfDll.ForceCalculate = False
        End Try
    End Function

#End Region

End Class
