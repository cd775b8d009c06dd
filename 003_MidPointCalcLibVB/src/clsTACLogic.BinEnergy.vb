' Computes compressor performance for each mid-point condensing temperature bin, then turns it
' into per-bin energy figures. FillCompCap_Power reads one Models row and evaluates ten-term cubic
' polynomials to fill the capacity, power, mass-flow and vapor-injection capacity lists. The later
' Fill and Calculate methods walk the same bins by index, so they must run in order: time
' fraction, on-time (needs capacity), actual power (needs on-time and power), then bin energy
' (needs actual power). The count of lstIntMidPtCondTemp sets the number of bins everywhere. The
' data helpers run SQL text or stored procedures, log any failure to the Windows event log and
' return Nothing.
Imports System.Web.Configuration
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Public Class clsTACLogic


    ''' <summary>
    ''' Loads ten-element coefficient sets for the system, refrigerant and application class, then
    ''' evaluates c0 + c1·E + c2·C + c3·E² + c4·E·C + c5·C² + c6·E³ + c7·C·E² + c8·E·C² + c9·C³ per
    ''' bin. E is an evaporating temperature and C a condensing temperature; which variants are used
    ''' depends on the branch. Only the first returned row is read when several match.
    ''' </summary>
    Private Sub FillCompCap_Power()
        Try
            Dim dtModels As New DataTable
            ' Index i holds the column named prefix & i, so array order must match the column
            ' suffixes 0 to 9.
            Dim dblRTC(0 To 9) As Double
            Dim dblRTM(0 To 9) As Double
            Dim dblRTW(0 To 9) As Double
            Dim dblRVCC(0 To 9) As Double
            Dim dblM(0 To 9) As Double
            Dim strSystem1 As String = ""

            ' With "cascadedx", the lookup name becomes "cascade" for LT and "dx" for MT, and
            ' stays empty for any other type. All other systems are looked up under their own
            ' name.
            If (Me.strSystem.ToLower = "cascadedx") Then
                If (Me.strAppTempType.ToLower = "lt") Then
                    strSystem1 = "cascade"
                ElseIf (Me.strAppTempType.ToLower = "mt") Then
                    strSystem1 = "dx"
                End If
            Else
                strSystem1 = Me.strSystem
            End If

            Dim strQuery As String
            ' This comparison ignores case, like the ToLower checks elsewhere. If the type
            ' is neither "LT" nor "MT", dtModels stays an empty table and every coefficient below
            ' becomes 0.
            If Me.strAppTempType.ToUpper = "LT" Then
                ' Single quotes are doubled so the values stay inside their SQL literals. LT
                ' matches Appl XL, LD or LV, and MT matches MT or MD.
                strQuery = "Select * from Models where SystemName = '" + Replace(strSystem1, "'", "''") + "' and Refrigerant = '" & Replace(Me.strRef, "'", "''") & "' and Appl IN ('XL','LD','LV')"
                dtModels = GetSQLDataTable(strQuery)
            ElseIf Me.strAppTempType.ToUpper = "MT" Then
                strQuery = "Select * from Models where SystemName = '" + Replace(strSystem1, "'", "''") + "' and Refrigerant = '" & Replace(Me.strRef, "'", "''") & "' and Appl IN ('MT','MD')"
                dtModels = GetSQLDataTable(strQuery)
            End If

            Dim i, j, k, l, m As Integer

            ' A Nothing or empty table gives all-zero coefficients, so every bin's capacity and
            ' power become 0 instead of failing. A DBNull column makes CDbl throw, which ends the
            ' whole method through the outer Catch.
            For i = 0 To 9
                If Not (dtModels Is Nothing) Then
                    If dtModels.Rows.Count > 0 Then
                        dblRTC(i) = CDbl(dtModels.Rows(0).Item("RT_C" & i.ToString).ToString)
                    Else
                        dblRTC(i) = 0.0#
                    End If

                Else
                    dblRTC(i) = 0.0#
                End If
            Next

            For j = 0 To 9
                If Not (dtModels Is Nothing) Then
                    If dtModels.Rows.Count > 0 Then
                        dblRTW(j) = CDbl(dtModels.Rows(0).Item("RT_W" & j.ToString).ToString)
                    Else
                        dblRTW(j) = 0.0#
                    End If

                Else
                    dblRTW(j) = 0.0#
                End If
            Next

            ' Mass-flow coefficients are read only for non-booster systems whose type is not mt.
            ' In every other case dblM stays all zeros, so a booster LT bin records a mass flow of
            ' 0.
            If Me.strSystem.ToLower <> "booster" And Me.strAppTempType.ToLower <> "mt" Then
                For k = 0 To 9
                    If Not (dtModels Is Nothing) Then
                        If dtModels.Rows.Count > 0 Then
                            dblM(k) = CDbl(dtModels.Rows(0).Item("RT_M" & k.ToString).ToString)
                        Else
                            dblM(k) = 0.0#
                        End If

                    Else
                        dblRTW(k) = 0.0#
                    End If
                Next
            End If

            ' RV_CC coefficients are read under the same dx-dist and non-R410A condition that
            ' later guards the vapor-injection step. The refrigerant check is case-sensitive.
            Select Case Me.strSystem.ToLower
                Case "dx-dist"
                    If (Me.strRef <> "R410A") Then
                        For l = 0 To 9
                            If Not (dtModels Is Nothing) Then
                                If dtModels.Rows.Count > 0 Then
                                    dblRVCC(l) = CDbl(dtModels.Rows(0).Item("RV_CC" & l.ToString).ToString)
                                Else
                                    dblRVCC(l) = 0.0#
                                End If

                            Else
                                dblRTC(l) = 0.0#
                            End If
                        Next
                    End If
            End Select

            ' Clearing these lists stops a repeat call from appending to old results.
            ' lstDblDewPtEvapTemp and lstSuctionPressure are appended to below but are not cleared
            ' here.
            Me.lstDblCompCap.Clear()
            Me.lstdblCompPow.Clear()
            Me.lstDblMassFlow.Clear()
            Me.lstDblCompCap_VI.Clear()
            Me.lstDesiredRG.Clear()

            ' To remember the product type
            If dtModels Is Nothing OrElse dtModels.Rows.Count = 0 OrElse IsDBNull(dtModels.Rows(0).Item("Product_Type")) Then
                ' With no row, or a null Product_Type, the code falls back to Scroll with
                ' displacement factor 0, and strAppCode keeps its previous value.
                Me.strProductType = "Scroll"
                Me.dblDispFactor = 0
            Else
                Me.strProductType = dtModels.Rows(0).Item("Product_Type").ToString
                Me.strAppCode = dtModels.Rows(0).Item("Appl").ToString

                ' Only an exact, case-sensitive "Discus" reads Disp_Factor. A DBNull in that
                ' column makes CDbl throw.
                If (Me.strProductType = "Discus") Then
                    Me.dblDispFactor = CDbl(dtModels.Rows(0).Item("Disp_Factor"))
                Else
                    Me.dblDispFactor = 0
                End If
            End If


            ' Each pass handles one bin, so dblTc(m) and lstDblDewPtCondTemp(m) must have at least
            ' as many entries as lstIntMidPtCondTemp.
            For m = 0 To lstIntMidPtCondTemp.Count - 1
                Dim dblDesiredReturnGas As Double
                Dim dblPWRCorrCoeffSum1 As Double
                Dim dblPWRCorrCoeffSum2 As Double
                Dim dblCCorrCoeffSum1 As Double
                Dim dblCCorrCoeffSum2 As Double
                Dim dblP As Double
                Dim dblPWRCorrCoeffSum As Double
                Dim dblCap As Double
                Dim dblCPWR_VI_Sum As Double
                Dim dblMassFlow As Double


                ' dblDesiredReturnGas holds the saturation pressure at dblTe, and dblP converts it
                ' back to a saturation temperature rounded to a whole degree. Capacity and power
                ' from this branch are added to lstDblCompCap and lstdblCompPow like the others.
                If Me.strSystem.ToLower = "booster" Then
                    ' In the capacity polynomial dblP replaces E with dblTe snapped to a whole
                    ' degree, while the power polynomial uses dblTe unrounded. The booster path
                    ' adds nothing to lstDesiredRG, lstDblDewPtEvapTemp or lstSuctionPressure.
                    dblDesiredReturnGas = Math.Round(objclsrefprop.SaturationPressure(Me.dblTe, 2, strUnits, "A"), 2)
                    dblP = Math.Round(objclsrefprop.SaturationTemperature(dblDesiredReturnGas, 2, strUnits, "A"))
                    ' Booster MT uses dblTc(m) unrounded as C. Booster LT uses the dew-point
                    ' condensing temperature rounded to a whole degree.
                    If (Me.strAppTempType.ToLower = "mt") Then
                        ' = RT_C0 + RT_C1*A133+RT_C2*A138+RT_C3*A133^2+(RT_C4*A133*A138+RT_C5*A138^2+RT_C6*A133^3+RT_C7*A138*A133^2+RT_C8*A133*A138^2+RT_C9*A138^3)
                        dblCCorrCoeffSum1 = dblRTC(0) + dblRTC(1) * dblP + dblRTC(2) * dblTc(m) + dblRTC(3) * (dblP ^ 2)
                        ' These are the six cross and cubic terms, c4 to c9, with C = dblTc(m).
                        dblCCorrCoeffSum2 = (dblRTC(4) * dblP * dblTc(m) + dblRTC(5) * (dblTc(m) ^ 2) + dblRTC(6) * (dblP ^ 3) + dblRTC(7) * dblTc(m) * (dblP ^ 2) + dblRTC(8) * dblP * (dblTc(m) ^ 2) + dblRTC(9) * (dblTc(m) ^ 3))
                        dblCap = dblCCorrCoeffSum1 + dblCCorrCoeffSum2

                        ' = RT_W0 + RT_W1*$E197+RT_W2*$C210+RT_W3*$E197^2+(RT_W4*$E197*$C210+RT_W5*$C210^2+RT_W6*$E197^3+RT_W7*$C210*$E197^2+RT_W8*$E197*$C210^2+RT_W9*$C210^3)
                        dblPWRCorrCoeffSum1 = dblRTW(0) + dblRTW(1) * Me.dblTe + dblRTW(2) * dblTc(m) + dblRTW(3) * (Me.dblTe ^ 2)
                        dblPWRCorrCoeffSum2 = (dblRTW(4) * Me.dblTe * dblTc(m) + dblRTW(5) * (dblTc(m) ^ 2) + dblRTW(6) * (Me.dblTe ^ 3) + dblRTW(7) * dblTc(m) * (Me.dblTe ^ 2) + dblRTW(8) * Me.dblTe * (dblTc(m) ^ 2) + dblRTW(9) * (dblTc(m) ^ 3))
                        dblPWRCorrCoeffSum = dblPWRCorrCoeffSum1 + dblPWRCorrCoeffSum2
                    Else
                        ' = RT_C0 + RT_C1*A133+RT_C2*A138+RT_C3*A133^2+(RT_C4*A133*A138+RT_C5*A138^2+RT_C6*A133^3+RT_C7*A138*A133^2+RT_C8*A133*A138^2+RT_C9*A138^3)
                        dblCCorrCoeffSum1 = dblRTC(0) + dblRTC(1) * dblP + dblRTC(2) * Math.Round(lstDblDewPtCondTemp(m)) + dblRTC(3) * (dblP ^ 2)
                        dblCCorrCoeffSum2 = (dblRTC(4) * dblP * Math.Round(lstDblDewPtCondTemp(m)) + dblRTC(5) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblRTC(6) * (dblP ^ 3) + dblRTC(7) * Math.Round(lstDblDewPtCondTemp(m)) * (dblP ^ 2) + dblRTC(8) * dblP * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblRTC(9) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 3))
                        dblCap = dblCCorrCoeffSum1 + dblCCorrCoeffSum2
                        ' = RT_W0 + RT_W1*$E197+RT_W2*$C210+RT_W3*$E197^2+(RT_W4*$E197*$C210+RT_W5*$C210^2+RT_W6*$E197^3+RT_W7*$C210*$E197^2+RT_W8*$E197*$C210^2+RT_W9*$C210^3)
                        dblPWRCorrCoeffSum1 = dblRTW(0) + dblRTW(1) * Me.dblTe + dblRTW(2) * Math.Round(lstDblDewPtCondTemp(m)) + dblRTW(3) * (Me.dblTe ^ 2)
                        dblPWRCorrCoeffSum2 = (dblRTW(4) * Me.dblTe * Math.Round(lstDblDewPtCondTemp(m)) + dblRTW(5) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblRTW(6) * (Me.dblTe ^ 3) + dblRTW(7) * Math.Round(lstDblDewPtCondTemp(m)) * (Me.dblTe ^ 2) + dblRTW(8) * Me.dblTe * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblRTW(9) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 3))
                        dblPWRCorrCoeffSum = dblPWRCorrCoeffSum1 + dblPWRCorrCoeffSum2
                    End If
                    ' Math.Round uses banker's rounding: 10234.6 is stored as 10235, but 10234.5
                    ' is stored as 10234.
                    lstDblCompCap.Add(Math.Round(dblCap, 0))
                    lstdblCompPow.Add(Math.Round(dblPWRCorrCoeffSum, 0))
                Else

                    ' The secondary evaporating temperature is used for dx-dist with any
                    ' refrigerant, and for cascade, cascadedx or secondary only with R407A. The
                    ' refrigerant match is case-sensitive.
                    If Me.strSystem.ToLower = "dx-dist" Or (Me.strSystem.ToLower = "cascade" And Me.strRef = "R407A") Or (Me.strSystem.ToLower = "cascadedx" And Me.strRef = "R407A") Or (Me.strSystem.ToLower = "secondary" And Me.strRef = "R407A") Then
                        ' dblTeSec is kept on the instance because the dx-dist R407A mass-flow
                        ' formula reads it later in the same pass.
                        Me.dblTeSec = CalcDewPtEvapTemp(CDbl(lstDblDewPtCondTemp(m)), dblTc(m), dblTe, "SC", 0.0#)
                        lstDblDewPtEvapTemp.Add(Me.dblTeSec)
                        lstSuctionPressure.Add(Math.Round(objclsrefprop.SaturationPressure(Me.dblTeSec, 2, strUnits, "A"), 2))

                        ' = RT_C0 + RT_C1*A133+RT_C2*A138+RT_C3*A133^2+(RT_C4*A133*A138+RT_C5*A138^2+RT_C6*A133^3+RT_C7*A138*A133^2+RT_C8*A133*A138^2+RT_C9*A138^3)
                        dblCCorrCoeffSum1 = dblRTC(0) + dblRTC(1) * Me.dblTeSec + dblRTC(2) * CDbl(lstDblDewPtCondTemp(m)) + dblRTC(3) * (Me.dblTeSec ^ 2)
                        ' Here C is the dew-point condensing temperature unrounded, while the
                        ' other non-booster branch rounds dblTc(m).
                        dblCCorrCoeffSum2 = (dblRTC(4) * Me.dblTeSec * CDbl(lstDblDewPtCondTemp(m)) + dblRTC(5) * (CDbl(lstDblDewPtCondTemp(m)) ^ 2) + dblRTC(6) * (Me.dblTeSec ^ 3) + dblRTC(7) * CDbl(lstDblDewPtCondTemp(m)) * (Me.dblTeSec ^ 2) + dblRTC(8) * Me.dblTeSec * (CDbl(lstDblDewPtCondTemp(m)) ^ 2) + dblRTC(9) * (CDbl(lstDblDewPtCondTemp(m)) ^ 3))
                        dblCap = dblCCorrCoeffSum1 + dblCCorrCoeffSum2
                        ' = RT_W0 + RT_W1*$E197+RT_W2*$C210+RT_W3*$E197^2+(RT_W4*$E197*$C210+RT_W5*$C210^2+RT_W6*$E197^3+RT_W7*$C210*$E197^2+RT_W8*$E197*$C210^2+RT_W9*$C210^3)
                        dblPWRCorrCoeffSum1 = dblRTW(0) + dblRTW(1) * Me.dblTeSec + dblRTW(2) * CDbl(lstDblDewPtCondTemp(m)) + dblRTW(3) * (Me.dblTeSec ^ 2)
                        dblPWRCorrCoeffSum2 = (dblRTW(4) * Me.dblTeSec * CDbl(lstDblDewPtCondTemp(m)) + dblRTW(5) * (CDbl(lstDblDewPtCondTemp(m)) ^ 2) + dblRTW(6) * (Me.dblTeSec ^ 3) + dblRTW(7) * CDbl(lstDblDewPtCondTemp(m)) * (Me.dblTeSec ^ 2) + dblRTW(8) * Me.dblTeSec * (CDbl(lstDblDewPtCondTemp(m)) ^ 2) + dblRTW(9) * (CDbl(lstDblDewPtCondTemp(m)) ^ 3))
                        dblPWRCorrCoeffSum = dblPWRCorrCoeffSum1 + dblPWRCorrCoeffSum2


                        ' With the flag set, the desired return gas is an absolute temperature,
                        ' for example -25 + 10 = -15. Without it, the superheat value is stored as
                        ' it is.
                        If blnIsSuperheatFlag Then
                            lstDesiredRG.Add(Me.dblTeSec + Me.CompSuperHeat)
                        Else
                            lstDesiredRG.Add(Me.CompSuperHeat)
                        End If

                    Else
                        If blnIsSuperheatFlag Then
                            lstDesiredRG.Add(Me.dblTe + Me.CompSuperHeat)
                        Else
                            lstDesiredRG.Add(Me.CompSuperHeat)
                        End If

                        ' In this branch E is dblTe itself, and the suction pressure is its
                        ' saturation pressure rounded to two decimals.
                        lstDblDewPtEvapTemp.Add(dblTe)
                        lstSuctionPressure.Add(Math.Round(objclsrefprop.SaturationPressure(Me.dblTe, 2, strUnits, "A"), 2))

                        ' = RT_C0 + RT_C1*A133+RT_C2*A138+RT_C3*A133^2+(RT_C4*A133*A138+RT_C5*A138^2+RT_C6*A133^3+RT_C7*A138*A133^2+RT_C8*A133*A138^2+RT_C9*A138^3)
                        dblCCorrCoeffSum1 = dblRTC(0) + dblRTC(1) * Me.dblTe + dblRTC(2) * Math.Round(dblTc(m)) + dblRTC(3) * (Me.dblTe ^ 2)
                        ' Math.Round(dblTc(m)) rounds half to even, so 40.5 becomes 40 and 41.5
                        ' becomes 42.
                        dblCCorrCoeffSum2 = (dblRTC(4) * Me.dblTe * Math.Round(dblTc(m)) + dblRTC(5) * (Math.Round(dblTc(m)) ^ 2) + dblRTC(6) * (Me.dblTe ^ 3) + dblRTC(7) * Math.Round(dblTc(m)) * (Me.dblTe ^ 2) + dblRTC(8) * Me.dblTe * (Math.Round(dblTc(m)) ^ 2) + dblRTC(9) * (Math.Round(dblTc(m)) ^ 3))
                        dblCap = dblCCorrCoeffSum1 + dblCCorrCoeffSum2
                        ' = RT_W0 + RT_W1*$E197+RT_W2*$C210+RT_W3*$E197^2+(RT_W4*$E197*$C210+RT_W5*$C210^2+RT_W6*$E197^3+RT_W7*$C210*$E197^2+RT_W8*$E197*$C210^2+RT_W9*$C210^3)
                        dblPWRCorrCoeffSum1 = dblRTW(0) + dblRTW(1) * Me.dblTe + dblRTW(2) * Math.Round(dblTc(m)) + dblRTW(3) * (Me.dblTe ^ 2)
                        dblPWRCorrCoeffSum2 = (dblRTW(4) * Me.dblTe * Math.Round(dblTc(m)) + dblRTW(5) * (Math.Round(dblTc(m)) ^ 2) + dblRTW(6) * (Me.dblTe ^ 3) + dblRTW(7) * Math.Round(dblTc(m)) * (Me.dblTe ^ 2) + dblRTW(8) * Me.dblTe * (Math.Round(dblTc(m)) ^ 2) + dblRTW(9) * (Math.Round(dblTc(m)) ^ 3))
                        dblPWRCorrCoeffSum = dblPWRCorrCoeffSum1 + dblPWRCorrCoeffSum2
                    End If

                    ' Both non-booster branches store their capacity and power here, at the same
                    ' list index as the bin.
                    lstDblCompCap.Add(Math.Round(dblCap, 0))
                    lstdblCompPow.Add(Math.Round(dblPWRCorrCoeffSum, 0))

                End If

                'Calculate the mass flow.
                If Me.strSystem.ToLower <> "cascade" And Me.strSystem.ToLower <> "cascadedx" Then

                    ' Mass flow is recorded only for lt on non-cascade systems. Other bins add no
                    ' entry, so lstDblMassFlow can be shorter than the bin list and its indexes
                    ' need not match the bins.
                    If Me.strAppTempType.ToLower = "lt" Then
                        ' dx-dist R407A uses the dblTeSec set earlier in this pass. Every other
                        ' case uses dblTe, and both round the dew-point condensing temperature to
                        ' a whole degree.
                        If Me.strSystem.ToLower = "dx-dist" And Me.strRef = "R407A" Then
                            dblMassFlow = dblM(0) + dblM(1) * Me.dblTeSec + dblM(2) * Math.Round(lstDblDewPtCondTemp(m)) + dblM(3) * (Me.dblTeSec ^ 2) + (dblM(4) * Me.dblTeSec * Math.Round(lstDblDewPtCondTemp(m)) + dblM(5) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblM(6) * (Me.dblTeSec ^ 3) + dblM(7) * Math.Round(lstDblDewPtCondTemp(m)) * (Me.dblTeSec ^ 2) + dblM(8) * Me.dblTeSec * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblM(9) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 3))
                            lstDblMassFlow.Add(Math.Round(dblMassFlow, 2))
                        Else
                            dblMassFlow = dblM(0) + dblM(1) * Me.dblTe + dblM(2) * Math.Round(lstDblDewPtCondTemp(m)) + dblM(3) * (Me.dblTe ^ 2) + (dblM(4) * Me.dblTe * Math.Round(lstDblDewPtCondTemp(m)) + dblM(5) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblM(6) * (Me.dblTe ^ 3) + dblM(7) * Math.Round(lstDblDewPtCondTemp(m)) * (Me.dblTe ^ 2) + dblM(8) * Me.dblTe * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblM(9) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 3))
                            lstDblMassFlow.Add(Math.Round(dblMassFlow, 2))
                        End If

                    End If

                End If

                'Calculate the capacity as a result of VI  - Applicable for distributed Condensing Systems.
                Select Case Me.strSystem.ToLower
                    ' dx-dist bins already appended to these three lists in the branch above, so
                    ' for dx-dist lstDesiredRG, lstDblDewPtEvapTemp and lstSuctionPressure grow by
                    ' two entries per bin.
                    Case "dx-dist"
                        If blnIsSuperheatFlag Then
                            lstDesiredRG.Add(Me.dblTe + Me.CompSuperHeat)
                        Else
                            lstDesiredRG.Add(Me.CompSuperHeat)
                        End If
                        lstDblDewPtEvapTemp.Add(dblTe)
                        lstSuctionPressure.Add(Math.Round(objclsrefprop.SaturationPressure(Me.dblTe, 2, strUnits, "A"), 2))

                        ' The vapor-injection capacity uses dblTe and the rounded dew-point
                        ' condensing temperature, is kept to three decimals, and is skipped for
                        ' R410A.
                        If (strRef <> "R410A") Then
                            ' = RV_CC0 + RV_CC1*Et + RV_CC2*Tc + RV_CC3*Et^2+(RV_CC4*Et*Tc+RV_CC5*Tc^2+RV_CC6*Et^3+RV_CC7*Tc*Et^2+RV_CC8*Et*Tc^2+RV_CC9*Tc^3)
                            dblCPWR_VI_Sum = dblRVCC(0) + dblRVCC(1) * Me.dblTe + dblRVCC(2) * Math.Round(lstDblDewPtCondTemp(m)) + dblRVCC(3) * (Me.dblTe ^ 2) + (dblRVCC(4) * Me.dblTe * Math.Round(lstDblDewPtCondTemp(m)) + dblRVCC(5) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblRVCC(6) * (Me.dblTe ^ 3) + dblRVCC(7) * Math.Round(lstDblDewPtCondTemp(m)) * (Me.dblTe ^ 2) + dblRVCC(8) * Me.dblTe * (Math.Round(lstDblDewPtCondTemp(m)) ^ 2) + dblRVCC(9) * (Math.Round(lstDblDewPtCondTemp(m)) ^ 3))
                            lstDblCompCap_VI.Add(Math.Round(dblCPWR_VI_Sum, 3))
                        End If
                End Select


            Next

            ' Dispose is reached only when the loop finishes; an exception skips it.
            If dtModels IsNot Nothing Then dtModels.Dispose()

        Catch ex As Exception
            ' The failure is passed on, and the caller's Catch clears the partly filled lists.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Must run with lstIntBinHours holding at least one entry per bin.
    ''' </summary>
    Private Sub FillTimeSpent()
        Try
            'lstDblTimeSpent holds the time spent in each condensing point
            'Take each bin hours
            For p As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                ' Bin hours are turned into a fraction of 8760. For example, 876 hours gives 0.1.
                ' The "/" operator yields a Double even though both operands are integers.
                Me.lstDblTimeSpent.Add(Me.lstIntBinHours.Item(p) / 8760)
            Next
        Catch ex As Exception
            ' Errors such as too few bin-hour entries are discarded, leaving the entries added so
            ' far.
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Each bin gets the fraction of time the compressor runs to meet the design load. With a load
    ''' of 8000 and a capacity of 10000 this is 0.8; with a capacity of 7000 or 0, the compressor
    ''' runs all the time, giving 1. FillCompCap_Power must have filled lstDblCompCap first.
    ''' </summary>
    Private Sub FillCompOnTime()
        Try
            'lstDblCompOnTime holds ontime for each condensing point
            For q As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                If Me.lstDblCompCap(q) > dblDesignLoad Then
                    Me.lstDblCompOnTime.Add((dblDesignLoad) / Me.lstDblCompCap(q))
                Else
                    Me.lstDblCompOnTime.Add(CDbl(1))
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Actual power is the rated power times the on-time fraction. CInt rounds half to even, so
    ''' 0.75 × 5002 = 3751.5 becomes 3752.
    ''' </summary>
    Private Sub FillActPower()
        Try
            'lstIntActPower holds the actual power
            For r As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                Me.lstIntActPower.Add(CInt(Me.lstDblCompOnTime.Item(r) * Me.lstdblCompPow.Item(r)))
            Next
        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Bin energy is hours times actual power divided by 1000; for example, 500 × 4000 / 1000 =
    ''' 2000. The result is rounded by CInt.
    ''' </summary>
    Private Sub FillBinEnergy()
        Try
            'lstIntBinEnergy holds the bin energy
            For s As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                ' Both lists must already hold an entry for every bin, or the Catch ends the loop
                ' early.
                Me.lstIntBinEnergy.Add(CInt(Me.lstIntBinHours.Item(s) * Me.lstIntActPower.Item(s) / 1000))
            Next
        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the application's web configuration, takes the tacDataConnStr connection string and
    ''' runs sprocSelectModelsSystem with the three filters. The reader is loaded into a new table.
    ''' systemName is passed ByRef but is never assigned.
    ''' </summary>
    Private Function GetDataTable(ByRef systemName As String, ByVal appType As String, ByVal ref As String) As DataTable
        Try
            Dim config As Configuration = WebConfigurationManager.OpenWebConfiguration("/LifeCyclePerfEnergyTool")

            Dim ConnSection As ConnectionStringSettings

            If config.ConnectionStrings.ConnectionStrings.Count > 0 Then
                ConnSection = CType(config.ConnectionStrings.ConnectionStrings("tacDataConnStr"), ConnectionStringSettings)
            End If

            Using conn As New SqlConnection(ConnSection.ConnectionString)
                Using SelModelsSystem As New SqlCommand("sprocSelectModelsSystem", conn)
                    SelModelsSystem.CommandType = CommandType.StoredProcedure
                    SelModelsSystem.Parameters.AddWithValue("@systemName", systemName)
                    SelModelsSystem.Parameters.AddWithValue("@appType", appType)
                    SelModelsSystem.Parameters.AddWithValue("@ref", ref)

                    Dim dtModels As New DataTable

                    conn.Open()
                    Using dr As SqlDataReader = SelModelsSystem.ExecuteReader
                        ' When there are no rows, the returned table has no rows and no columns,
                        ' so callers must check Rows.Count before reading items.
                        If dr.HasRows Then
                            dtModels.Load(dr)
                        End If
                        dr.Close()
                    End Using
                    conn.Close()
                    Return dtModels

                End Using

            End Using

        Catch ex As Exception
            ' Every failure is logged with event ID 111, and the event source is created first if
            ' it is not registered yet.
            appLog = New System.Diagnostics.EventLog(eventLog)
            appLog.Source = eventSource
            If Not System.Diagnostics.EventLog.SourceExists(eventSource) Then
                System.Diagnostics.EventLog.CreateEventSource(eventSource, eventLog)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() + " An error occurred in the web app" + eventSource + "." + ex.Message, EventLogEntryType.Error, 111)
            Return Nothing
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs the given SQL text against CPIDConnStr. Any values built into strQuery must already be
    ''' escaped by the caller.
    ''' </summary>
    Private Function GetSQLDataTable_CPID(ByRef strQuery As String) As DataTable
        Dim dtResults As New DataTable
        Dim conn As New SqlConnection
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter(cmd)

        Try
            conn.ConnectionString = Me.CPIDConnStr
            conn.Open()
            cmd.CommandText = strQuery
            cmd.CommandType = CommandType.Text
            cmd.Connection = conn

            ' This is the same command the adapter was built with. Fill uses the connection that
            ' was opened above.
            da.SelectCommand = cmd
            da.Fill(dtResults)

            Return dtResults

        Catch ex As Exception
            appLog = New System.Diagnostics.EventLog(eventLog)
            appLog.Source = eventSource
            If Not System.Diagnostics.EventLog.SourceExists(eventSource) Then
                System.Diagnostics.EventLog.CreateEventSource(eventSource, eventLog)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() + " An error occurred in the web app" + eventSource + "." + ex.Message, EventLogEntryType.Error, 111)
            Return Nothing
        Finally
            ' Finally runs after the Return as well, so these disposals happen on success too.
            conn.Dispose()
            cmd.Dispose()
            da.Dispose()
            dtResults.Dispose()

        End Try
    End Function
    ''' <summary>
    ''' Overload chosen by having two parameters: it returns weather rows for a country and city,
    ''' built the same way as the Models lookup.
    ''' </summary>
    Private Function GetDataTable(ByRef country As String, ByVal city As String) As DataTable
        Try
            Dim config As Configuration = WebConfigurationManager.OpenWebConfiguration("/LifeCyclePerfEnergyTool")

            Dim ConnSection As ConnectionStringSettings

            If config.ConnectionStrings.ConnectionStrings.Count > 0 Then
                ConnSection = CType(config.ConnectionStrings.ConnectionStrings("tacDataConnStr"), ConnectionStringSettings)
            End If

            Using conn As New SqlConnection(ConnSection.ConnectionString)
                Using SelModelsSystem As New SqlCommand("sprocSelectWeatherInfoForCityCntry", conn)
                    SelModelsSystem.CommandType = CommandType.StoredProcedure
                    SelModelsSystem.Parameters.AddWithValue("@Country", country)
                    SelModelsSystem.Parameters.AddWithValue("@City", city)

                    Dim dtModels As New DataTable

                    conn.Open()
                    Using dr As SqlDataReader = SelModelsSystem.ExecuteReader
                        ' An empty result again gives a table without columns.
                        If dr.HasRows Then
                            dtModels.Load(dr)
                        End If
                        dr.Close()
                    End Using
                    conn.Close()
                    Return dtModels

                End Using

            End Using

        Catch ex As Exception
            appLog = New System.Diagnostics.EventLog(eventLog)
            appLog.Source = eventSource
            If Not System.Diagnostics.EventLog.SourceExists(eventSource) Then
                System.Diagnostics.EventLog.CreateEventSource(eventSource, eventLog)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() + " An error occurred in the web app" + eventSource + "." + ex.Message, EventLogEntryType.Error, 111)
            Return Nothing

        Finally

        End Try
    End Function
    ''' <summary>
    ''' Runs ad-hoc SQL against strSQLConnString; FillCompCap_Power uses it for the Models lookup.
    ''' On failure it returns Nothing, which that method turns into all-zero coefficients.
    ''' </summary>
    Private Function GetSQLDataTable(ByRef strQuery As String) As DataTable
        Dim dtResults As New DataTable
        Dim conn As New SqlConnection
        Dim conn_oledb As New OleDbConnection
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter(cmd)

        Try
            conn.ConnectionString = Me.strSQLConnString
            conn.Open()
            Dim tacDataConnStr As Configuration = WebConfigurationManager.OpenWebConfiguration("/LifeCyclePerfEnergyTool")
            cmd.CommandText = strQuery
            cmd.CommandType = CommandType.Text
            cmd.Connection = conn

            da.SelectCommand = cmd
            da.Fill(dtResults)

            Return dtResults


        Catch ex As Exception
            appLog = New System.Diagnostics.EventLog(eventLog)
            appLog.Source = eventSource
            If Not System.Diagnostics.EventLog.SourceExists(eventSource) Then
                System.Diagnostics.EventLog.CreateEventSource(eventSource, eventLog)
            End If
            appLog.WriteEntry(DateTime.Now.ToString() + " An error occurred in the web app" + eventSource + "." + ex.Message, EventLogEntryType.Error, 111)
            Return Nothing
        Finally
            conn.Dispose()
            cmd.Dispose()
            da.Dispose()
            dtResults.Dispose()

        End Try
    End Function
    ''' <summary>
    ''' Rated EER for each bin is capacity divided by power, for example 12000 / 4000 = 3. Zero
    ''' power gives 0 instead of a division by zero. Booster MT also copies each value into
    ''' lstNetEER.
    ''' </summary>
    Private Sub CalculateRatedEER()
        Try
            Dim dblRatedEER As Double
            For i As Integer = 0 To lstIntMidPtCondTemp.Count - 1
                If Not Me.lstdblCompPow(i) = 0 Then
                    dblRatedEER = Me.lstDblCompCap(i) / Me.lstdblCompPow(i)
                Else
                    dblRatedEER = 0
                End If
                If (Me.strSystem.ToLower = "booster" And Me.strAppTempType.ToLower = "mt") Then
                    lstNetEER.Add(dblRatedEER)
                End If
                lstDblRatedEER.Add(dblRatedEER)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    Private Sub CalculateDesiredReturnGas()
    End Sub
    ''' <summary>
    ''' Stores one suction pressure for dblTe, found in the same way as the per-bin suction-pressure
    ''' entries and rounded to two decimals.
    ''' </summary>
    Private Sub CalculateSuctionPressure()
        Try
            Me.SuctionPressure = Math.Round(objclsrefprop.SaturationPressure(Me.dblTe, 2, strUnits, "A"), 2)
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
End Class
