' Works out a weighted annual EER from 36 temperature bins: each bin's share of total hours, a
' published EER, capacity and power for each bin, and per-bin products of these. The steps share
' state through class arrays indexed 0 to 35 (BinHours, TimeSpentAtTemp, PublishedEER,
' PublishedCapacity, PublishedPower, WeightedHourlyCapacity, AEER) and running totals.
' CalcTimeSpentAtEachTemp and CalculatePublishEERAtTemp fill the arrays that
' CalculateWeightHourCapacity, CalculateAEER and the subcooler helpers then read, so those later
' steps depend on both having run. Every method catches and discards any exception, leaving arrays
' as far as they had been filled.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
#End Region

Partial Public Class clsCalcAEER


#Region "<Variable Declaration>"



#End Region
#Region "<< Calculates the total time spent at each temp(%)>>"

    ''' <summary>
    ''' Turns bin hours into percentages of the year, then totals them, so BinHours and
    ''' TotalBinHours have to be set first.
    ''' </summary>
    Public Sub CalcTimeSpentAtEachTemp()
        Try
            For i = 0 To 35
                ' Each share is a percentage rounded to two decimals through Format: 219 of 8760
                ' hours gives 2.5, stored as 2.50.
                TimeSpentAtTemp(i) = Format(((BinHours(i) / TotalBinHours) * 100), "0.00")
            Next
            'Calculate the total time spent at all temp
            CalcTotalTimeSpent()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "<<Calculated the total time spent at all temp>>"
    ''' <summary>
    ''' Sums the 36 percentages, which should come to about 100 apart from rounding.
    ''' </summary>
    Public Sub CalcTotalTimeSpent()
        Try
            For i = 0 To 35
                ' The sum is added onto whatever value the field already holds; it is not reset to
                ' zero here.
                TotalTimeSpentAtAllTemp = TotalTimeSpentAtAllTemp + TimeSpentAtTemp(i)
            Next
        Catch ex As Exception

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Loads the ten capacity and ten power coefficients, then fills PublishedEER,
    ''' PublishedCapacity and PublishedPower for every bin at one evaporating temperature and a
    ''' condensing temperature per bin.
    ''' </summary>
    Public Sub CalculatePublishEERAtTemp(ByVal _objNonValrerix As Object, ByVal strRatingRefNo As String)
        Dim dtRating As DataTable
        Dim dblPrevEER As Double
        Dim dblCondTemp As Double
        Dim dblEvapTemp As Double
        Dim strConnection As String
        Dim strSql As String
        Try
            dtRating = New DataTable()
            strConnection = CommonUtility.clsCommonUtility.ConnectionStringCPSEC
            If CommonUtility.clsCommonUtility.ISMechanicalTab Then
                RatingRefNo = strRatingRefNo
            Else
                RatingRefNo = strRatingRefNo
            End If
            ' A compressor manufacturer containing "user" in any letter case takes its
            ' coefficients from the passed object's late-bound cc and ww members instead of the
            ' rating table.
            If objProjectDetails.Design.Conditions.CompressorManufacture.ToLower().Contains("user") Then
                CapacityCoefficient(0) = _objNonValrerix.cc(0)
                CapacityCoefficient(1) = _objNonValrerix.cc(1)
                CapacityCoefficient(2) = _objNonValrerix.cc(2)
                CapacityCoefficient(3) = _objNonValrerix.cc(3)
                CapacityCoefficient(4) = _objNonValrerix.cc(4)
                CapacityCoefficient(5) = _objNonValrerix.cc(5)
                CapacityCoefficient(6) = _objNonValrerix.cc(6)
                CapacityCoefficient(7) = _objNonValrerix.cc(7)
                CapacityCoefficient(8) = _objNonValrerix.cc(8)
                CapacityCoefficient(9) = _objNonValrerix.cc(9)
                PowerCoefficient(0) = _objNonValrerix.ww(0)
                PowerCoefficient(1) = _objNonValrerix.ww(1)
                PowerCoefficient(2) = _objNonValrerix.ww(2)
                PowerCoefficient(3) = _objNonValrerix.ww(3)
                PowerCoefficient(4) = _objNonValrerix.ww(4)
                PowerCoefficient(5) = _objNonValrerix.ww(5)
                PowerCoefficient(6) = _objNonValrerix.ww(6)
                PowerCoefficient(7) = _objNonValrerix.ww(7)
                PowerCoefficient(8) = _objNonValrerix.ww(8)
                PowerCoefficient(9) = _objNonValrerix.ww(9)
                If Not CommonUtility.clsCommonUtility.ISMechanicalTab Then
                    dblEvapTemp = PerformanceData.GlobalPerfConditions.Te
                Else
                    dblEvapTemp = PerformanceData.GlobalPerfConditions.Te
                End If
                ' In this branch every bin is computed from the polynomial, with no reuse between
                ' bins.
                For i = 0 To 35
                    dblCondTemp = CalcCondensingTemp(i)
                    PublishedEER(i) = ViewCapacity_Power_NonValrerix(dblEvapTemp, dblCondTemp, i)
                Next
            Else
                ' Single quotes in the reference number are doubled so it stays inside the SQL
                ' string literal; the twenty columns come back in order C0 to C9 then W0 to W9,
                ' matching the indexes read below.
                strSql = "SELECT RT_C0,RT_C1,RT_C2,RT_C3,RT_C4,RT_C5,RT_C6,RT_C7,RT_C8,RT_C9,RT_W0,RT_W1,RT_W2,RT_W3,RT_W4,RT_W5,RT_W6,RT_W7,RT_W8,RT_W9 FROM dbo_rating where rt_RatingRefNo = '" & Replace(RatingRefNo, "'", "''") & "' "
                dtRating = DataAccessLayer.clsDataAccessLayer.GetDatatable(strConnection, CommandType.Text, strSql)
                ' With no matching row the coefficient arrays keep whatever values they held
                ' before.
                If dtRating.Rows.Count > 0 Then
                    CapacityCoefficient(0) = CDbl(dtRating.Rows(0)(0))
                    CapacityCoefficient(1) = CDbl(dtRating.Rows(0)(1))
                    CapacityCoefficient(2) = CDbl(dtRating.Rows(0)(2))
                    CapacityCoefficient(3) = CDbl(dtRating.Rows(0)(3))
                    CapacityCoefficient(4) = CDbl(dtRating.Rows(0)(4))
                    CapacityCoefficient(5) = CDbl(dtRating.Rows(0)(5))
                    CapacityCoefficient(6) = CDbl(dtRating.Rows(0)(6))
                    CapacityCoefficient(7) = CDbl(dtRating.Rows(0)(7))
                    CapacityCoefficient(8) = CDbl(dtRating.Rows(0)(8))
                    CapacityCoefficient(9) = CDbl(dtRating.Rows(0)(9))
                    PowerCoefficient(0) = CDbl(dtRating.Rows(0)(10))
                    PowerCoefficient(1) = CDbl(dtRating.Rows(0)(11))
                    PowerCoefficient(2) = CDbl(dtRating.Rows(0)(12))
                    PowerCoefficient(3) = CDbl(dtRating.Rows(0)(13))
                    PowerCoefficient(4) = CDbl(dtRating.Rows(0)(14))
                    PowerCoefficient(5) = CDbl(dtRating.Rows(0)(15))
                    PowerCoefficient(6) = CDbl(dtRating.Rows(0)(16))
                    PowerCoefficient(7) = CDbl(dtRating.Rows(0)(17))
                    PowerCoefficient(8) = CDbl(dtRating.Rows(0)(18))
                    PowerCoefficient(9) = CDbl(dtRating.Rows(0)(19))
                End If
                If Not CommonUtility.clsCommonUtility.ISMechanicalTab Then
                    dblEvapTemp = PerformanceData.GlobalPerfConditions.Te
                Else
                    dblEvapTemp = PerformanceData.GlobalPerfConditions.Te
                End If
                ' A refrigerant design containing "744" uses the one design condensing temperature
                ' for all bins instead of a per-bin value.
                If objProjectDetails.Design.Conditions.RefrigerantDesign.Contains("744") Then
                    For i = 0 To 35
                        dblCondTemp = objProjectDetails.Design.Conditions.CondTemp
                        PublishedEER(i) = ViewCapacity_Power(dblEvapTemp, dblCondTemp, i)
                    Next
                Else
                    For i = 0 To 35
                        ' Neighbouring bins with the same condensing temperature reuse the
                        ' previous EER, capacity and power and skip the lookup.
                        If i = 0 OrElse dblCondTemp <> CalcCondensingTemp(i) Then
                            ' Example: if bins 3 and 4 both give a condensing temperature of 30,
                            ' bin 3 is computed and bin 4 copies bin 3's EER, capacity and power.
                            dblCondTemp = CalcCondensingTemp(i)
                            PublishedEER(i) = ViewCapacity_Power(dblEvapTemp, dblCondTemp, i)
                        Else
                            PublishedEER(i) = dblPrevEER
                            If i > 0 Then PublishedCapacity(i) = PublishedCapacity(i - 1) : PublishedPower(i) = PublishedPower(i - 1)
                        End If
                        dblPrevEER = PublishedEER(i)
                    Next
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Packs the capacities of bins that have hours into the front of SubcoolerCapacity, keeping
    ''' bin order.
    ''' </summary>
    Private Sub GetSubcoolerCapacityData()
        Dim k As Integer
        Try
            ' ReDim (37) gives 38 zeroed slots, 0 to 37, so slots after the last copied bin stay
            ' 0.
            ReDim SubcoolerCapacity(37)
            k = 0
            For j = 0 To 35
                ' Example: if only bins 5 and 9 have hours, slot 0 gets bin 5's capacity and slot
                ' 1 gets bin 9's.
                If BinHours(j) <> 0 Then
                    SubcoolerCapacity(k) = PublishedCapacity(j)
                    k = k + 1
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Packs the power of bins with hours the same way, so slot k here matches slot k of
    ''' SubcoolerCapacity.
    ''' </summary>
    Private Sub GetSubcoolerPowerData()
        Dim k As Integer
        Try
            ReDim SubcoolerPower(37)
            k = 0
            For j = 0 To 35
                If BinHours(j) <> 0 Then
                    SubcoolerPower(k) = PublishedPower(j)
                    k = k + 1
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the EER for one bin and stores that bin's capacity and power, preferring tabulated
    ''' values from GetCapacity_EERValues and falling back to the coefficient polynomial.
    ''' </summary>
    Public Function ViewCapacity_Power(ByVal mdblEvaporatorTemp As Double, ByVal mdblCondensingTemp As Double, ByVal intcount As Integer) As Double
        Dim dblResult As Double
        Dim dblCapacity As Double
        Dim dblCalcCapacity As Double
        Dim dblEER As Double
        Dim dblRatedEER As Double
        Dim dblPower As Double
        Dim dblCalcPower As Double
        Dim strValues() As String
        Try
            ' In the returned array, index 2 is read as capacity, 3 as power and 5 as rated EER.
            strValues = GetCapacity_EERValues(CStr(mdblEvaporatorTemp), CStr(mdblCondensingTemp))
            ' A zero tabulated capacity means the polynomial is used instead.
            If CDbl(strValues(2)) = 0 Then
                ' Ten-term cubic in evaporating (Te) and condensing (Tc) temperature: constant,
                ' Te, Tc, Te², Te·Tc, Tc², Te³, Tc·Te², Te·Tc², Tc³; Convert.ToSingle cuts the
                ' result to single precision.
                dblCalcCapacity = Convert.ToSingle(CapacityCoefficient(0) + CapacityCoefficient(1) * mdblEvaporatorTemp + CapacityCoefficient(2) * mdblCondensingTemp + CapacityCoefficient(3) * mdblEvaporatorTemp ^ 2 + CapacityCoefficient(4) * mdblEvaporatorTemp * mdblCondensingTemp + CapacityCoefficient(5) * mdblCondensingTemp ^ 2 + CapacityCoefficient(6) * mdblEvaporatorTemp ^ 3 + CapacityCoefficient(7) * mdblCondensingTemp * mdblEvaporatorTemp ^ 2 + CapacityCoefficient(8) * mdblEvaporatorTemp * mdblCondensingTemp ^ 2 + CapacityCoefficient(9) * mdblCondensingTemp ^ 3)
                dblCalcPower = Convert.ToSingle(PowerCoefficient(0) + PowerCoefficient(1) * mdblEvaporatorTemp + PowerCoefficient(2) * mdblCondensingTemp + PowerCoefficient(3) * mdblEvaporatorTemp ^ 2 + PowerCoefficient(4) * mdblEvaporatorTemp * mdblCondensingTemp + PowerCoefficient(5) * mdblCondensingTemp ^ 2 + PowerCoefficient(6) * mdblEvaporatorTemp ^ 3 + PowerCoefficient(7) * mdblCondensingTemp * mdblEvaporatorTemp ^ 2 + PowerCoefficient(8) * mdblEvaporatorTemp * mdblCondensingTemp ^ 2 + PowerCoefficient(9) * mdblCondensingTemp ^ 3)
                ' Included condenser and evaporator fan power is added to compressor power, so the
                ' EER below is capacity over total power.
                If objProjectDetails.Design.Fans.CondenserInclude Then
                    dblCalcPower += objProjectDetails.Design.Fans.CondenserTemp
                End If
                If objProjectDetails.Design.Fans.EvapratorInclude Then
                    dblCalcPower += objProjectDetails.Design.Fans.Evaparator
                End If
            Else
                dblCalcCapacity = CDbl(strValues(2))
                If objProjectDetails.Design.Fans.CondenserInclude Then
                    dblCalcPower = CDbl(strValues(3)) + objProjectDetails.Design.Fans.CondenserTemp
                Else
                    dblCalcPower = CDbl(strValues(3))
                End If
                If objProjectDetails.Design.Fans.EvapratorInclude Then
                    dblCalcPower += objProjectDetails.Design.Fans.Evaparator
                End If
                dblRatedEER = CDbl(strValues(5))
            End If
            ' A zero capacity gives an EER of 0 with zero capacity and power stored, and no
            ' division is done.
            If dblCalcCapacity = 0 Then
                dblCapacity = 0
                dblPower = 0
                PublishedCapacity(intcount) = 0
                PublishedPower(intcount) = 0
                dblEER = 0
                dblEER = CDbl(Format(dblEER, "0.00"))
            Else
                dblCapacity = dblCalcCapacity
                dblPower = dblCalcPower
                ' Stored capacity and power are rounded to whole numbers by CInt, but the EER
                ' below uses the unrounded values: 10000.4 over 4000.4 gives an EER of 2.50.
                PublishedCapacity(intcount) = CInt(dblCapacity)
                PublishedPower(intcount) = CInt(dblPower)
                dblEER = dblCapacity / dblPower
                dblEER = CDbl(Format(dblEER, "0.00"))
            End If
            dblResult = dblEER
        Catch ex As Exception
        End Try
        Return dblResult
    End Function

    ''' <summary>
    ''' Always uses the polynomial with the loaded coefficients and never a tabulated lookup;
    ''' otherwise it follows ViewCapacity_Power.
    ''' </summary>
    Public Function ViewCapacity_Power_NonValrerix(ByVal mdblEvaporatorTemp As Double, ByVal mdblCondensingTemp As Double, ByVal intcount As Integer) As Double
        Dim dblResult As Double
        Dim dblCapacity As Double
        Dim dblCalcCapacity As Double
        Dim dblEER As Double
        Dim dblPower As Double
        Dim dblCalcPower As Double
        Try
            dblCalcCapacity = Convert.ToSingle(CapacityCoefficient(0) + CapacityCoefficient(1) * mdblEvaporatorTemp + CapacityCoefficient(2) * mdblCondensingTemp + CapacityCoefficient(3) * mdblEvaporatorTemp ^ 2 + CapacityCoefficient(4) * mdblEvaporatorTemp * mdblCondensingTemp + CapacityCoefficient(5) * mdblCondensingTemp ^ 2 + CapacityCoefficient(6) * mdblEvaporatorTemp ^ 3 + CapacityCoefficient(7) * mdblCondensingTemp * mdblEvaporatorTemp ^ 2 + CapacityCoefficient(8) * mdblEvaporatorTemp * mdblCondensingTemp ^ 2 + CapacityCoefficient(9) * mdblCondensingTemp ^ 3)
            dblCalcPower = Convert.ToSingle(PowerCoefficient(0) + PowerCoefficient(1) * mdblEvaporatorTemp + PowerCoefficient(2) * mdblCondensingTemp + PowerCoefficient(3) * mdblEvaporatorTemp ^ 2 + PowerCoefficient(4) * mdblEvaporatorTemp * mdblCondensingTemp + PowerCoefficient(5) * mdblCondensingTemp ^ 2 + PowerCoefficient(6) * mdblEvaporatorTemp ^ 3 + PowerCoefficient(7) * mdblCondensingTemp * mdblEvaporatorTemp ^ 2 + PowerCoefficient(8) * mdblEvaporatorTemp * mdblCondensingTemp ^ 2 + PowerCoefficient(9) * mdblCondensingTemp ^ 3)
            If objProjectDetails.Design.Fans.CondenserInclude Then
                dblCalcPower += objProjectDetails.Design.Fans.CondenserTemp
            End If
            If objProjectDetails.Design.Fans.EvapratorInclude Then
                dblCalcPower += objProjectDetails.Design.Fans.Evaparator
            End If
            If dblCalcCapacity = 0 Then
                dblCapacity = 0
                dblPower = 0
                PublishedCapacity(intcount) = 0
                PublishedPower(intcount) = 0
                dblEER = 0
                dblEER = CDbl(Format(dblEER, "0.00"))
            Else
                dblCapacity = dblCalcCapacity
                dblPower = dblCalcPower
                ' Stored capacity and power pass through objPerfDll.COPRound with 1 before CInt,
                ' while the EER still uses the unrounded values.
                PublishedCapacity(intcount) = CInt(CommonUtility.clsCommonUtility.objPerfDll.COPRound(dblCapacity, 1))
                PublishedPower(intcount) = CInt(CommonUtility.clsCommonUtility.objPerfDll.COPRound(dblPower, 1))
                dblEER = dblCapacity / dblPower
                dblEER = CDbl(Format(dblEER, "0.00"))
            End If
            dblResult = dblEER
        Catch ex As Exception
        End Try
        Return dblResult
    End Function

    ''' <summary>
    ''' Weights each bin's capacity by its share of hours, then totals them; the time shares and
    ''' published capacities have to be filled first.
    ''' </summary>
    Public Sub CalculateWeightHourCapacity()
        Try
            For i = 0 To 35
                ' Because the share is a percentage, the product is 100 times the fractional
                ' weight: 2.5 percent at 10000 gives 25000.
                WeightedHourlyCapacity(i) = CInt(Format(TimeSpentAtTemp(i) * PublishedCapacity(i), "0"))
            Next
            TotalWeightedHourlyCapacity()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds all 36 weighted capacities onto the current value of TotalWghHrCapacity, which is not
    ''' reset here, then rounds the total to a whole number.
    ''' </summary>
    Public Sub TotalWeightedHourlyCapacity()
        Try
            For i = 0 To 35
                TotalWghHrCapacity = TotalWghHrCapacity + WeightedHourlyCapacity(i)
            Next
            TotalWghHrCapacity = CInt(Format(TotalWghHrCapacity, "0"))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Forms each bin's share of the weighted EER, then calls CalcTotalAEER; PublishedEER and
    ''' TimeSpentAtTemp have to be filled first.
    ''' </summary>
    Public Sub CalculateAEER()
        Try
            For i = 0 To 35
                ' Example: an EER of 2.50 at 2.50 percent of hours gives 6.250, kept to three
                ' decimals; the values carry the percentage scale, so they sum to 100 times a
                ' fraction-weighted EER.
                AEER(i) = CDbl(Format(PublishedEER(i) * TimeSpentAtTemp(i), "0.000"))
            Next
            CalcTotalAEER()
        Catch ex As Exception
        End Try
    End Sub
End Class
