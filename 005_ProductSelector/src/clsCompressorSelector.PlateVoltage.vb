Option Strict Off
Option Explicit On
Imports EnergyCalculator.clsNewUnit
Imports System.Xml
Imports EnergyCalculator
Imports CommonUtility
Imports EnergyCalculator.clsEnergyCalculator
Imports System.Math
Imports ProductSelector.clsStandardUnitSelector
Imports ProductSelector.clsProductSelectorEngineInterface


Partial Public Class clsCompressorSelector

    ''' <summary>
    ''' Get Plate Voltage for voltage Range
    ''' </summary>
    Private Sub GetPlateVoltage(ByVal mdrRow As DataRow, ByVal mintRecordCounter As Integer)
        ' The data row's NominalVoltage wins. Otherwise the model number's last character picks a
        ' voltage table, and any other suffix falls back to the performance library lookup. An
        ' unmatched voltage range or frequency leaves the nameplate voltage unchanged.
        Try
            ' Holds either the row's NominalVoltage or the string returned by
            ' DetermineVoltageValue; the suffix branches write literal voltages directly and never
            ' use it.
            Dim strPlateVoltage As String
            ' A blank or whitespace-only NominalVoltage falls through to the suffix rules.
            If Not String.IsNullOrEmpty(mdrRow.Item("NominalVoltage").ToString.Trim) Then
                ' Only the emptiness test trims, so the stored text keeps any surrounding spaces.
                ' This branch applies whatever the model suffix, frequency or requested voltage
                ' range.
                strPlateVoltage = mdrRow.Item("NominalVoltage").ToString()
                ' Only the first two parts are kept, so "208/230" becomes "208-230" and
                ' "200/220/240" becomes "200-220".
                Dim strPlateVoltageArray As String() = strPlateVoltage.Split(CChar("/"))
                ' A value with no slash splits into a single element, so "460" is stored
                ' unchanged.
                If strPlateVoltageArray.Length = 1 Then
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = strPlateVoltageArray(0)
                Else
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = strPlateVoltageArray(0) + "-" + strPlateVoltageArray(1)
                End If
            ElseIf Right(Trim(_structCompressorList(mintRecordCounter).CompressorModelNo), 1) = "K" Then
                ' The suffix is read from CompressorModelNo in the structure entry that
                ' FilterSearchResults fills with FillCompressorListStructure just before this
                ' call, whereas the fallback branch reads FC_Model from the data row.
                If _structCompressorList(mintRecordCounter).CompressorFrequency = 60 Then
                    ' Only "ALL" is compared case-insensitively. The specific ranges must match
                    ' exactly after trimming.
                    If UCase(Trim(_structCompressorSearchCriteria.VoltageRange)) = "ALL" Then
                        ' With "ALL" one search row yields two structure entries, the current one
                        ' carrying the lower voltage and a new one the higher; for example, a 60
                        ' Hz K model gives "208-230" here and "460" in the added entry.
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "208-230"
                        ' mintRecordCounter is ByVal, so this increment and the added entry's
                        ' index are not seen by the caller. ReDim Preserve keeps earlier entries
                        ' and grows the array by one to hold the second voltage.
                        mintRecordCounter = mintRecordCounter + 1
                        ' Redimensioning to the incremented index makes room for exactly one more
                        ' entry after the current one, so entries 0 to 3 become 0 to 4 when the
                        ' current index is 3.
                        ReDim Preserve _structCompressorList(mintRecordCounter)
                        ' The added entry is prepared only by
                        ' SetDefaultsForComprssorListStructure; nothing from the current entry,
                        ' such as its model or capacity, is copied into it here.
                        SetDefaultsForComprssorListStructure(mintRecordCounter)
                        ' Set after the defaults so the second entry's voltage is the last value
                        ' written.
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "460"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "200-240" Then
                        ' For a 60 Hz K model a "200-240" request stores "208-230" and a "380-460"
                        ' request stores "460"; any other range, including "100-200", leaves the
                        ' voltage as it was.
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "208-230"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "380-460" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "460"

                    End If

                ElseIf _structCompressorList(mintRecordCounter).CompressorFrequency = 50 Then

                    ' The 50 Hz mapping is the same for the K and N suffixes: "200" for the low
                    ' ranges and "400" for "380-460", with "ALL" giving both as two entries.
                    If UCase(Trim(_structCompressorSearchCriteria.VoltageRange)) = "ALL" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"
                        mintRecordCounter = mintRecordCounter + 1
                        ReDim Preserve _structCompressorList(mintRecordCounter)
                        SetDefaultsForComprssorListStructure(mintRecordCounter)
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "400"


                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "100-200" Then
                        ' At 50 Hz both the "100-200" and "200-240" ranges map to "200".
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "200-240" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"

                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "380-460" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "400"

                    End If
                End If
            ElseIf Right(Trim(_structCompressorList(mintRecordCounter).CompressorModelNo), 1) = "N" Then


                ' The N suffix differs from K only at 60 Hz, where the low voltage is "230" rather
                ' than "208-230".
                If _structCompressorList(mintRecordCounter).CompressorFrequency = 60 Then
                    If UCase(Trim(_structCompressorSearchCriteria.VoltageRange)) = "ALL" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "230"
                        mintRecordCounter = mintRecordCounter + 1
                        ReDim Preserve _structCompressorList(mintRecordCounter)
                        SetDefaultsForComprssorListStructure(mintRecordCounter)
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "460"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "200-240" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "230"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "380-460" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "460"

                    End If

                ElseIf _structCompressorList(mintRecordCounter).CompressorFrequency = 50 Then

                    If UCase(Trim(_structCompressorSearchCriteria.VoltageRange)) = "ALL" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"
                        mintRecordCounter = mintRecordCounter + 1
                        ReDim Preserve _structCompressorList(mintRecordCounter)
                        SetDefaultsForComprssorListStructure(mintRecordCounter)
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "400"


                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "100-200" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "200-240" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"

                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "380-460" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "400"

                    End If
                End If
            ElseIf Right(Trim(_structCompressorList(mintRecordCounter).CompressorModelNo), 1) = "L" Then
                ' This suffix ignores frequency, so the same voltages apply at 50 and 60 Hz.
                If UCase(Trim(_structCompressorSearchCriteria.VoltageRange)) = "ALL" Then
                    ' For an L model, "ALL" stores "210-240" here and "380-420" in the added
                    ' entry, whether the frequency is 50 or 60 Hz.
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "210-240"
                    mintRecordCounter = mintRecordCounter + 1
                    ReDim Preserve _structCompressorList(mintRecordCounter)
                    SetDefaultsForComprssorListStructure(mintRecordCounter)
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "380-420"
                ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "200-240" Then
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "210-240"
                ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "380-460" Then
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "380-420"

                End If
            ElseIf Right(Trim(_structCompressorList(mintRecordCounter).CompressorModelNo), 1) = "8" Then

                ' Unlike K and N, the 60 Hz branch for suffix 8 also accepts "100-200", mapping it
                ' to "200-220" just like "200-240".
                If _structCompressorList(mintRecordCounter).CompressorFrequency = 60 Then
                    If UCase(Trim(_structCompressorSearchCriteria.VoltageRange)) = "ALL" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200-220"
                        mintRecordCounter = mintRecordCounter + 1
                        ReDim Preserve _structCompressorList(mintRecordCounter)
                        SetDefaultsForComprssorListStructure(mintRecordCounter)
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "380"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "100-200" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200-220"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "200-240" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200-220"
                    ElseIf Trim(_structCompressorSearchCriteria.VoltageRange) = "380-460" Then
                        _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "380"

                    End If

                Else
                    ' Any frequency other than 60 gives "200", whatever range was requested.
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = "200"

                End If
            Else
                ' Passes the last three characters of the trimmed FC_Model together with the row's
                ' frequency, phase and product type.
                strPlateVoltage = clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(Trim(Convert.ToString(mdrRow("FC_Model"))), 3),
                    Convert.ToString(mdrRow("FC_Frequency")), Convert.ToString(mdrRow("RT_Phase")), Trim(Convert.ToString(mdrRow("RT_ProdType"))))
                ' Unlike the suffix branches, this one does not look at the requested
                ' VoltageRange; the library value is passed through ConvertVoltageRange and its
                ' ToString result is stored.
                _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = ConvertVoltageRange(strPlateVoltage).ToString()
                ' When the converted range is empty, the row's tested voltage is used instead.
                If String.IsNullOrEmpty(_structCompressorList(mintRecordCounter).CompressorNamePlateVoltage) Then
                    ' Convert.ToString turns a DBNull RT_TestedVolts into an empty string, so a
                    ' missing tested voltage leaves the nameplate voltage empty.
                    _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage = Convert.ToString(mdrRow("RT_TestedVolts"))
                End If
            End If
        Catch ex As Exception
            ' The bare Throw keeps the original stack trace; FilterSearchResults rethrows it too,
            ' so a failure here ends the whole search after its Finally has reset the
            ' forced-calculation flags.
            Throw
        End Try
    End Sub

End Class
