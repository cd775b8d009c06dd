' Runs a search-by-model pass that rates every candidate compressor row and collects those with a
' positive capacity into the compressor list. For each row the template is built first, then its
' envelope is packed into a delimited string, then a one-row table is passed to PerformanceData
' for capacity and EER. Results go into class-level mdbl fields before they are copied into the
' list structure and table. GetEnvelopeString reads the class-level envelope tables, so those
' tables must be loaded before the loop starts.
Option Strict Off
Imports CommonUtility
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization
Imports DataAccessLayer
Imports EnergyCalculator

Partial Public Class clsCompressorSelector
    '========================================================
    'Function:  FilterSearchResults_SearchByModel
    'Description: This function calculates the performance of each compressor in the fullSearchResult
    ' (Having list of Compressors conforming to the input) and returns the compressor list table
    'Inputs:    fullSearchResult
    'Output:   Compressor list datatable
    '====================================================
#Region "Search By Model"




    ''' <summary>
    ''' Returns _dtCompressorList with one row per accepted compressor. Rows whose result is
    ''' missing, non-numeric or not positive are skipped without advancing CompressorCounter.
    ''' </summary>
    Public Function FilterSearchResults_SearchByModel(ByVal FullSearchResult As DataTable) As DataTable

        Dim CompressorCounter As Integer
        Dim Env As String
        Dim MFR As Double
        Dim compressorTotalCapacity As Double
        Dim calculatedEER As String
        Dim workingPerformanceData As PerformanceData
        Dim frontendUnit As String
        Dim oFinalTable As DataTable
        Dim row As DataRow = Nothing
        Dim exCapacity() As String
        Dim ex As Exception
        Try
            frontendUnit = IIf(clsCommonUtility.Unit = EnumUnit.USUnit, "E", "S")
            workingPerformanceData = New PerformanceData
            ' Loads the envelope restriction data, and CreateCompressorListTable then resets the
            ' output table, so both must run before any row is rated.
            GetEnvelopeRestriction()
            CreateCompressorListTable()    'create a DataTable that will contain the selector result full details (keeping /adding columns to same table)
            ' _totalRecords and _recordCounter are reset here and advanced per row so progress can
            ' be reported while the loop runs.
            _totalRecords = FullSearchResult.Rows.Count : _recordCounter = 0
            For Each row In FullSearchResult.Rows
                ' Cancellation ends the loop early; the partial table built so far is still
                ' returned.
                If Me.CancellationPending = True Then
                    Exit For
                End If
                _recordCounter += 1
                ' GetTemplate sets _strCompressorTemplate, which the next two calls read, so it
                ' must come first.
                Call GetTemplate(row, Nothing, Nothing, Nothing, 1)
                Env = GetEnvelopeString(_strCompressorTemplate, clsCommonUtility.UseMetric)("EnvData")
                Call GetMinCondensingFromEnvelope(_strCompressorTemplate)

                ' Clone copies only the schema, and ImportRow adds just this row, so
                ' GetCapacity_EER rates one compressor at a time.
                oFinalTable = FullSearchResult.Clone
                oFinalTable.ImportRow(row)
                exCapacity = workingPerformanceData.GetCapacity_EER(oFinalTable, _dtNormalEnvelope_Table, _dtNormalEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes, _perfConditions, True, Env, True)
                If Not exCapacity Is Nothing Then
                    ' Index 2 holds capacity and must be numeric and above zero. The EVI branch
                    ' reads indexes up to 18 and the other branch up to 16, so longer results are
                    ' expected there.
                    If exCapacity.Length > 2 AndAlso IsNumeric(exCapacity(2)) Then
                        If exCapacity(2) > 0 Then
                            ' In the EVI case the economizer load and injection flow come from
                            ' indexes 11 and 10, rounded to one decimal, and evaporator capacity
                            ' comes from index 18.
                            If PerformanceData.InputData.EVIFlag Then
                                compressorTotalCapacity = exCapacity(2) 'capacity
                                mdblCalculatedCompressorCapacity = exCapacity(2)
                                mdblCalculatedPower = exCapacity(3)
                                mdblCalculatedCurrent = exCapacity(4)
                                mdblCalculatedRefrigerantFlowRate = exCapacity(5)
                                mdblEconomizerLoad = FormatNumber(exCapacity(11), 1)
                                mdblInjFlowRate = FormatNumber(exCapacity(10), 1)
                                mdblLiquidTemp = exCapacity(7)
                                mdblCalculatedEvapCapacity = exCapacity(18)
                                If (clsCommonUtility.UUnitCapacity = "kcal/hr") Then
                                    ' For kcal/hr the capacity is converted to Btu/hr before
                                    ' dividing by power (index 3). The ratio is rounded to two
                                    ' decimals, then converted back with ConvBtuhroverkcal. Other
                                    ' units divide directly.
                                    calculatedEER = FormatNumber(UnitConversion.UnitConvert(exCapacity(2), UConversion.ConvKcalhrtoBtuhr, 1) / exCapacity(3), 2)
                                    mdblCalculatedEER = (UnitConversion.UnitConvert(calculatedEER, UConversion.ConvBtuhroverkcal, 1))
                                Else
                                    mdblCalculatedEER = FormatNumber(exCapacity(2) / exCapacity(3), 2)
                                End If

                                mdblCalculatedEvapCapacity = exCapacity(18)
                                ' When evaporator capacity equals compressor capacity, the
                                ' compressor EER is reused rather than recomputed.
                                If exCapacity(18) = exCapacity(2) Then
                                    mdblCalculatedEvapEER = mdblCalculatedEER
                                Else
                                    If (clsCommonUtility.UUnitCapacity = "kcal/hr") Then
                                        calculatedEER = FormatNumber(UnitConversion.UnitConvert(exCapacity(18), UConversion.ConvKcalhrtoBtuhr, 1) / exCapacity(3), 2)
                                        mdblCalculatedEvapEER = (UnitConversion.UnitConvert(calculatedEER, UConversion.ConvBtuhroverkcal, 1))
                                    Else
                                        mdblCalculatedEvapEER = FormatNumber(exCapacity(18) / exCapacity(3), 2)
                                    End If
                                End If

                                ' A liquid economizer setting gives subcooling as Tc minus the
                                ' liquid temperature at index 7. For example, Tc 45 with index 7
                                ' at 38 gives 7.
                                If PerformanceData.InputData.EconomizerSettings.ToLower.Contains("liq") Then
                                    clsCommonUtility.AutomaticSubcooling = PerformanceData.GlobalPerfConditions.Tc - exCapacity(7)
                                Else
                                    ' For any other economizer setting, subcooling is index 16
                                    ' plus the configured condenser subcooling.
                                    clsCommonUtility.AutomaticSubcooling = exCapacity(16) + clsCommonUtility.SetCondSubool
                                End If
                            Else
                                ' In the non-EVI path evaporator capacity is index 11, and
                                ' economizer load and injection flow are zero.
                                compressorTotalCapacity = exCapacity(2) 'capacity
                                mdblCalculatedCompressorCapacity = exCapacity(2)
                                mdblCalculatedPower = exCapacity(3)
                                mdblCalculatedCurrent = exCapacity(4)
                                mdblCalculatedRefrigerantFlowRate = exCapacity(5)
                                mdblCalculatedEER = exCapacity(6)
                                mdblCalculatedEvapCapacity = exCapacity(11)
                                mdblEconomizerLoad = 0
                                mdblInjFlowRate = 0
                                mdblLiquidTemp = exCapacity(7)

                                ' The index 6 EER set above is replaced here by the same
                                ' capacity-over-power rule used in the EVI path.
                                If (clsCommonUtility.UUnitCapacity = "kcal/hr") Then
                                    calculatedEER = FormatNumber(UnitConversion.UnitConvert(exCapacity(2), UConversion.ConvKcalhrtoBtuhr, 1) / exCapacity(3), 2)
                                    mdblCalculatedEER = (UnitConversion.UnitConvert(calculatedEER, UConversion.ConvBtuhroverkcal, 1))
                                Else
                                    mdblCalculatedEER = FormatNumber(exCapacity(2) / exCapacity(3), 2)
                                End If

                                mdblCalculatedEvapCapacity = exCapacity(11)
                                If exCapacity(11) = exCapacity(2) Then
                                    mdblCalculatedEvapEER = mdblCalculatedEER
                                Else
                                    If (clsCommonUtility.UUnitCapacity = "kcal/hr") Then
                                        calculatedEER = FormatNumber(UnitConversion.UnitConvert(exCapacity(11), UConversion.ConvKcalhrtoBtuhr, 1) / exCapacity(3), 2)
                                        mdblCalculatedEvapEER = (UnitConversion.UnitConvert(calculatedEER, UConversion.ConvBtuhroverkcal, 1))
                                    Else
                                        mdblCalculatedEvapEER = FormatNumber(exCapacity(11) / exCapacity(3), 2)
                                    End If
                                End If

                                If _blnConstantLiquidTemp = True Then
                                    clsCommonUtility.AutomaticSubcooling = "NA"
                                Else
                                    clsCommonUtility.AutomaticSubcooling = "NA"
                                End If
                            End If

                            ' ConstantRG is the inverse of whether ConstSuperHeat starts with "y",
                            ' compared case-insensitively.
                            If PerformanceData.InputData.ConstSuperHeat.ToLower.StartsWith("y") Then
                                clsCommonUtility.ConstantRG = False
                            Else
                                clsCommonUtility.ConstantRG = True
                            End If
                            ' ReDim Preserve grows the array to CompressorCounter+1 entries and
                            ' keeps earlier ones. The counter rises only after a row is filled, so
                            ' indexes stay dense.
                            ReDim Preserve _structCompressorList(CompressorCounter)
                            ' Passes the class-level results just computed, so these fields must
                            ' be set for this row before the call.
                            Call FillCompressorListStructure(row, CompressorCounter, compressorTotalCapacity, mdblCalculatedEER, mdblCalculatedEvapEER, _
                                                             mdblCalculatedPower, mdblCalculatedCurrent, mdblCalculatedRefrigerantFlowRate, _
                                                             mdblCalculatedEvapCapacity, mdblCalculatedCompressorCapacity, workingPerformanceData, mdbIsenEffi)
                            Call GetPlateVoltage(row, CompressorCounter)
                            ' Copies the structure entry at this index into the output table,
                            ' after the plate voltage has been added to it.
                            Call FillCompressorListTable(CompressorCounter, row)
7:                          CompressorCounter += 1
                        End If
                    End If
                End If
            Next
            ' Counts only accepted rows, not every row scanned.
            _intNoOfCompressorsFound = CompressorCounter
            Return _dtCompressorList

        Catch ex

            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns three delimited strings for one template: normal envelope points, restriction points
    ''' and restriction notes, each filtered by the metric flag.
    ''' </summary>
    Public Function GetEnvelopeString(ByVal Template As String, Optional ByVal Metric As Boolean = False) As System.Collections.Generic.Dictionary(Of String, String)
        Dim strStringList As New Dictionary(Of String, String)
        Dim Rowliststr As String = "|"
        Dim dtEnv As DataTable
        Dim dtrestrictEnv As DataTable
        Dim dtrestrictEnvNotes As DataTable
        ' Doubling single quotes keeps a quote in the template from ending the filter literal
        ' early.
        Dim escapedTemplate As String = Replace(Template, "'", "''")

        Dim counter As Integer = 1
        Dim drr() As DataRow
        Dim dtleft As DataRow
        dtEnv = New DataTable
        ' Metric True becomes "Metric = 1", and rows are sorted by DataOrder. For example, points
        ' (-10,30,N) and (5,50,N) give "|1;-10;30;N|2;5;50;N|". With no match the string stays
        ' "|".
        drr = _dtNormalEnvelope.Select("Template LIKE '" & escapedTemplate & "' AND Metric = " & IIf(Metric.ToString = "True", 1, 0).ToString, ("DataOrder"))
        For Each row As DataRow In drr
            dtleft = row
            Rowliststr = Rowliststr & counter.ToString & ";" & dtleft("Te").ToString & ";" & dtleft("Tc").ToString & ";" & _
            dtleft("EnvType").ToString & "|"

            counter = counter + 1
        Next

        strStringList.Add("EnvData", Rowliststr)

        Rowliststr = "|"
        dtrestrictEnv = New DataTable
        counter = 1
        ' Built the same way as EnvData but with no sort, so points follow the table's own order.
        drr = _dtEnvelopeRestriction.Select("Template LIKE '" & escapedTemplate & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
        For Each row As DataRow In drr
            dtleft = row
            Rowliststr = Rowliststr & counter.ToString & ";" & dtleft("Te").ToString & ";" & dtleft("Tc").ToString & ";" & _
            dtleft("EnvType").ToString & "|"

            counter = counter + 1
        Next
        strStringList.Add("RestrictEnvData", Rowliststr)

        Rowliststr = ""
        dtrestrictEnvNotes = New DataTable
        counter = 1
        ' Notes start as an empty string, so a template with no notes yields an empty entry.
        drr = _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & escapedTemplate & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
        For Each row As DataRow In drr
            dtleft = row
            ' Each matching row overwrites the string, so only the last row's Notes is kept.
            Rowliststr = dtleft("Notes").ToString
        Next
        strStringList.Add("EnvRestrictNotes", Rowliststr)
        ' Callers index the result by the keys "EnvData", "RestrictEnvData" and
        ' "EnvRestrictNotes".
        Return strStringList
    End Function

#End Region

End Class
