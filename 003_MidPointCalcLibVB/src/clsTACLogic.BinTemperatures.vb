' Builds the per-temperature-bin inputs for a seasonal calculation and keeps them in class-level
' lists shared across the partial class. It reads ambient bin hours for the location, turns each
' bin into a condensing temperature and then a liquid temperature, weights medium-temperature load
' by bin hours, and loads booster compressor rating coefficients. FillAmbient_BinHours must run
' first, because lstIntMidPtCondTemp sets the bin count that FillCondTemp and FillLiqTemp loop
' over. FillLiqTemp reads dblTc at the same indexes FillCondTemp wrote. Every method catches and
' discards exceptions, so a failure partway leaves lists partly filled instead of raising.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Web
Partial Public Class clsTACLogic

#Region "Private Data Members"

#End Region

    ''' <summary>
    ''' Uses only the first row of the location table; each column whose trimmed name ends in "Bin"
    ''' and whose value is not "0" becomes one bin. The bin temperature and its hours are appended
    ''' to two parallel lists, so the lists stay index-aligned. Neither list is cleared here, so a
    ''' second call appends duplicate bins.
    ''' </summary>
    Private Sub FillAmbient_BinHours()
        Dim objDataTable As New DataTable
        Dim obDataColumn As DataColumn
        Try

            If strCountry = "USA" Then
                objDataTable = Me.GetDataTable(strCountry, strCity)
            Else
                objDataTable = Me.GetDataTable(strCountry, strCity)
            End If

            If Not objDataTable Is Nothing Then
                If objDataTable.Rows.Count > 0 Then
                    For Each obDataColumn In objDataTable.Columns
                        ' And, not AndAlso, so both conditions are evaluated for every column.
                        If obDataColumn.ColumnName.Trim.EndsWith("Bin") And (Not objDataTable.Rows(0).Item(obDataColumn).ToString.Trim = "0") Then
                            ' Trim with a character array strips any of the characters F, space,
                            ' B, i and n from both ends, not the literal suffix; for example "95F
                            ' Bin" becomes "95" and then 95.
                            lstIntMidPtCondTemp.Add(CInt(obDataColumn.ColumnName.Trim.Trim("F Bin".ToCharArray)))
                            lstIntBinHours.Add(CInt(objDataTable.Rows(0).Item(obDataColumn).ToString()))
                        End If
                    Next
                    ' A missing "Total Hours" column throws after the bin lists are already
                    ' filled, and the exception is swallowed, leaving TotalBinHours unchanged.
                    TotalBinHours = CDbl(objDataTable.Rows(0).Item("Total Hours").ToString())
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Appends one condensing temperature per bin to dblTc, and for LT also to dblTcLT: the bin
    ''' temperature plus dblAmbTD, raised to dblMinCond when lower. Example with dblAmbTD 10 and
    ''' dblMinCond 70: bin 75 gives 85, bin 50 gives 60, which is floored to 70.
    ''' </summary>
    Private Sub FillCondTemp()
        Dim J As Integer
        Try

            ' Overwrites the dblAmbTD field itself, so the booster LT temperature difference
            ' persists for any later use.
            If (strSystem.ToLower = "booster") And (strAppTempType.ToLower = "lt") Then
                dblAmbTD = DeltaT_MT
            End If

            For J = 0 To lstIntMidPtCondTemp.Count - 1 Step 1

                ' Cascade LT uses the MT evaporating temperature plus dblAmbTD for every bin,
                ' independent of the bin temperature and without the dblMinCond floor.
                If ((strSystem.ToLower = "cascade") Or (strSystem.ToLower = "cascadedx")) And (strAppTempType.ToLower = "lt") Then
                    dblTc.Add(EvapTempMT + dblAmbTD)
                    dblTcLT.Add(EvapTempMT + dblAmbTD)
                    Continue For
                End If

                If lstIntMidPtCondTemp.Item(J) + dblAmbTD <= dblMinCond Then
                    dblTc.Add(dblMinCond)
                    If strAppTempType.ToLower = "lt" Then
                        dblTcLT.Add(dblMinCond)
                    End If
                Else
                    dblTc.Add(lstIntMidPtCondTemp.Item(J) + dblAmbTD)
                    If strAppTempType.ToLower = "lt" Then
                        dblTcLT.Add(lstIntMidPtCondTemp.Item(J) + dblAmbTD)
                    End If
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds lstDblLiqTemp with one entry per bin, passing dblTc at the same index to the shared
    ''' calculator together with the class-level evaporating temperature, subcooling, refrigerant
    ''' and units. dblTc must hold at least as many entries as there are bins.
    ''' </summary>
    Private Sub FillLiqTemp()
        Dim intCount As Integer
        Try
            lstDblLiqTemp.Clear()
            For intCount = 0 To lstIntMidPtCondTemp.Count - 1 Step 1
                lstDblLiqTemp.Add(CDbl(objclsrefprop.CalculateLiquidTemp(dblTc(intCount), dblTe, dblSC, strRef, strUnits, False)))
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Derives liquid temperature as bubble-point temperature minus a subcooling that depends on
    ''' the system type. Only lstDblLiqTemp is cleared; lstDblLiqTemp_VI and lstDblLiqTempMechSC are
    ''' appended to.
    ''' </summary>
    Private Sub FillLiqTempUsingBubblePtTemp()
        lstDblLiqTemp.Clear()
        Try
            ' Selecting on a Boolean splits LT from every other type. An LT system value not
            ' listed below leaves lstDblLiqTemp empty.
            Select Case (strAppTempType.ToLower = "lt")
                Case True
                    Select Case strSystem.ToLower
                        Case "dx"
                            Dim I As Integer
                            For I = 0 To lstDblBubblePtTemp.Count - 1 Step 1
                                ' dx subtracts a per-bin amount, so lstDblDesiredLiqTemp must be
                                ' at least as long as lstDblBubblePtTemp.
                                lstDblLiqTemp.Add(lstDblBubblePtTemp(I) - lstDblDesiredLiqTemp(I))
                            Next
                        Case "cascade", "booster", "cascadedx"
                            Dim I As Integer
                            For I = 0 To lstDblBubblePtTemp.Count - 1 Step 1
                                lstDblLiqTemp.Add(lstDblBubblePtTemp(I) - dblSC)
                            Next
                        Case "secondary"
                            Dim I As Integer
                            For I = 0 To lstDblBubblePtTemp.Count - 1 Step 1
                                ' Secondary subtracts a fixed 10 and rounds to 3 decimals, e.g.
                                ' 90.1234 gives 80.123. The per-bin difference goes to the
                                ' separate _VI list.
                                lstDblLiqTemp.Add(Math.Round(lstDblBubblePtTemp(I) - 10, 3))
                                lstDblLiqTemp_VI.Add(lstDblBubblePtTemp(I) - lstDblDesiredLiqTemp(I))
                            Next
                        Case "dx-dist"
                            Dim I As Integer
                            For I = 0 To lstDblBubblePtTemp.Count - 1 Step 1
                                lstDblLiqTemp.Add(Math.Round(lstDblBubblePtTemp(I) - lstDblDesiredLiqTemp(I), 3))
                                lstDblLiqTemp_VI.Add(lstDblBubblePtTemp(I) - lstDblDesiredLiqTemp(I))
                            Next
                    End Select
                ' Among non-LT types only "mt" fills anything; any other value leaves
                ' lstDblLiqTemp empty.
                Case Else
                    If strAppTempType.ToLower = "mt" Then
                        Dim I As Integer
                        For I = 0 To lstDblBubblePtTemp.Count - 1 Step 1
                            lstDblLiqTemp.Add(lstDblBubblePtTemp(I) - dblSC)
                            ' Builds a parallel mechanical-subcooling series, so
                            ' lstDblBubblePtTempMechSC must match lstDblBubblePtTemp in length.
                            lstDblLiqTempMechSC.Add(lstDblBubblePtTempMechSC(I) - dblSC)
                        Next
                    End If
            End Select
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Per bin, economizer load is the rounded difference between the two desired subcooling values
    ''' times LT mass flow. That load divided by LT evaporator capacity gives a fraction, and bin
    ''' hours are divided by the fraction. Example: (15 - 5) * 100 = 1000; 1000 / 5000 = 0.2; 200
    ''' hours / 0.2 = 1000.
    ''' </summary>
    Private Function CalculateMTNetLoad() As Double
        lstIntEconLoad.Clear()
        lstPercentageSubcool.Clear()
        Dim dblWeight As Double = 0
        TotalEconLoad = 0
        PercentageSubcool = 0
        TotalMTWeight = 0
        Dim I As Integer
        Try
            ' lstDesiredSC sets the count, so every other list indexed here must be at least that
            ' long.
            For I = 0 To lstDesiredSC.Count - 1 Step 1
                ' TotalEconLoad and PercentageSubcool end up holding only the last bin's values,
                ' not totals.
                TotalEconLoad = Math.Round((lstDesiredSCMechSC(I) - lstDesiredSCForLT(I)) * lstAdjustedMassFlowLT(I))
                lstIntEconLoad.Add(TotalEconLoad)
                PercentageSubcool = lstIntEconLoad(I) / lstEvapCapacityLT(I)
                dblWeight = lstIntBinHours(I) / PercentageSubcool
                TotalMTWeight = TotalMTWeight + dblWeight
                ' Appends the running sum, not the single bin weight. lstTotalWeightedMT is never
                ' cleared here.
                lstTotalWeightedMT.Add(TotalMTWeight)
            Next
            Return TotalMTWeight
        Catch ex As Exception
            ' After a caught exception the function falls through and returns the default 0.
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' For LT, reads capacity, power and mass-flow coefficients RT_?0 to RT_?9 for two fixed
    ''' models; for MT, reads only power and mass flow for two other models. Only the first matching
    ''' row is used, and nothing is cleared before appending.
    ''' </summary>
    Private Sub FillCompCap_PowerBooster()
        Dim objDataTableZO104, objDataTableZO34 As DataTable
        Dim intZO104, intZO34 As Integer
        Dim objDataTable12, objDataTable15 As DataTable
        Dim int12, int15 As Integer
        Try
            If strAppTempType.ToLower = "lt" Then
                objDataTableZO104 = New DataTable
                objDataTableZO34 = New DataTable
                objDataTableZO104 = Me.GetSQLDataTable("Select * from Models where SystemName = 'Booster' and Appl IN ('XL','LD','LV') and Model = 'ZO104KCE-TFD'")
                For intZO104 = 0 To 9 Step 1
                    ' A null table or one with no rows appends zeros instead, so each list still
                    ' gains exactly ten entries per call unless a conversion throws.
                    If Not objDataTableZO104 Is Nothing Then
                        If objDataTableZO104.Rows.Count > 0 Then
                            lstdblCompCap_BoosterZO104.Add(CDbl(objDataTableZO104.Rows(0).Item("RT_C" & intZO104.ToString()).ToString()))
                            lstdblCompPow_BoosterZO104.Add(CDbl(objDataTableZO104.Rows(0).Item("RT_W" & intZO104.ToString()).ToString()))
                            lstdblMassFlow_BoosterZO104.Add(CDbl(objDataTableZO104.Rows(0).Item("RT_M" & intZO104.ToString()).ToString()))
                        Else
                            lstdblCompCap_BoosterZO104.Add(0)
                            lstdblCompPow_BoosterZO104.Add(0)
                            lstdblMassFlow_BoosterZO104.Add(0)
                        End If
                    Else
                        lstdblCompCap_BoosterZO104.Add(0)
                        lstdblCompPow_BoosterZO104.Add(0)
                        lstdblMassFlow_BoosterZO104.Add(0)
                    End If
                Next
                objDataTableZO34 = Me.GetSQLDataTable("Select * from Models where SystemName = 'Booster' and Appl IN ('XL','LD','LV','LT') and Model = 'ZO34K3E-TFD'")
                For intZO34 = 0 To 9 Step 1
                    If Not objDataTableZO34 Is Nothing Then
                        If objDataTableZO34.Rows.Count > 0 Then
                            lstDblCompCap_BoosterZO34.Add(CDbl(objDataTableZO34.Rows(0).Item("RT_C" & intZO34.ToString()).ToString()))
                            lstdblCompPow_BoosterZO34.Add(CDbl(objDataTableZO34.Rows(0).Item("RT_W" & intZO34.ToString()).ToString()))
                            lstDblMassFlow_BoosterZO34.Add(CDbl(objDataTableZO34.Rows(0).Item("RT_M" & intZO34.ToString()).ToString()))
                        Else
                            lstDblCompCap_BoosterZO34.Add(0)
                            lstdblCompPow_BoosterZO34.Add(0)
                            lstDblMassFlow_BoosterZO34.Add(0)
                        End If
                    Else
                        lstDblCompCap_BoosterZO34.Add(0)
                        lstdblCompPow_BoosterZO34.Add(0)
                        lstDblMassFlow_BoosterZO34.Add(0)
                    End If
                Next
                objDataTableZO104.Dispose()
            ElseIf strAppTempType.ToLower = "mt" Then
                objDataTable12 = New DataTable
                objDataTable15 = New DataTable
                objDataTable12 = Me.GetSQLDataTable("Select * from Models where SystemName = 'Booster' and Appl IN ('MT','MD') and Model = '4MTL-12X-AWM'")
                For int12 = 0 To 9 Step 1
                    If Not objDataTable12 Is Nothing Then
                        If objDataTable12.Rows.Count > 0 Then
                            lstdblCompPow_Booster12.Add(CDbl(objDataTable12.Rows(0).Item("RT_W" & int12.ToString()).ToString()))
                            lstDblMassFlow_Booster12.Add(CDbl(objDataTable12.Rows(0).Item("RT_M" & int12.ToString()).ToString()))
                        Else
                            lstdblCompPow_Booster12.Add(0)
                            lstDblMassFlow_Booster12.Add(0)
                        End If
                    Else
                        lstdblCompPow_Booster12.Add(0)
                        lstDblMassFlow_Booster12.Add(0)
                    End If
                Next
                objDataTable12.Dispose()
                objDataTable15 = Me.GetSQLDataTable("Select * from Models where SystemName = 'Booster' and  Appl IN ('MT','MD') and Model = '4MTL-15X-AWM'")
                For int15 = 0 To 9 Step 1
                    If Not objDataTable15 Is Nothing Then
                        If objDataTable15.Rows.Count > 0 Then
                            lstdblCompPow_Booster15.Add(CDbl(objDataTable15.Rows(0).Item("RT_W" & int15.ToString()).ToString()))
                            lstDblMassFlow_Booster15.Add(CDbl(objDataTable15.Rows(0).Item("RT_M" & int15.ToString()).ToString()))
                        Else
                            lstdblCompPow_Booster15.Add(0)
                            lstDblMassFlow_Booster15.Add(0)
                        End If
                    Else
                        lstdblCompPow_Booster15.Add(0)
                        lstDblMassFlow_Booster15.Add(0)
                    End If
                Next
                objDataTable15.Dispose()
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

End Class
