' Estimates pack compressor power, an optimal R744 discharge pressure and compressor discharge
' temperatures, using shared class state and the refrigerant-property object objPerfDll.
' Compressor rows are pipe-delimited strings: field 0 holds a multiplier, and fields 14–23 hold
' ten coefficients of a cubic polynomial in two temperatures or a temperature and a pressure. The
' power functions load each row into shared coefficient lists, evaluate it, multiply by the row's
' multiplier and add up the results. CalculateOptimalP instead takes coefficient lists as
' arguments and scans pressures for the best capacity-to-power ratio. ClearAllLists resets the
' shared inputs and lists between runs, and most methods log exceptions and return their type's
' default value.
Imports CommonUtility.clsCommonUtility
Imports UIProps
Imports CommonUtility
Imports ErrorManager
Imports System.Data.OleDb
Imports System.Math
Partial Public Class clsPSSTACCalculation


    Public Enum EnumAddOrSubstract
        Add
        Substract
    End Enum
#Region "Variables "

    '----------------------------------------------
    'All Varibales Used For PACK DB Calculations 

    '----------

    '----------------------------------------------
    'All Varibales Used For New PACK DB Calculations 
    '// strings

    ' New Compressor Coefficients Lists

    '******For 2 separate SC for LT****

    '*******BUBBLE DEW=======================

    'Output for MT adj enthalpy/discahrge pressure outout for estimate plant energy
    '''' end: default project setup inputs
    'Area for AEER calculations
    '------------------------------------
    '// lists

#End Region


#Region "New Calculations for Trans and Sub compressors for PACK DB Calculations"
    '----------------------------------
    Public Function CalculateTransPower(ByVal Te As Double, ByVal Tgas As Double, ByVal optimalPressureBasedOnBestEER As Double, Optional ByVal IsPC As Boolean = False) As Double

        ' Returns the summed power of every row in PC_BaseCompressorCoeffData when IsPC is True,
        ' otherwise of every row in MT_BaseCompressorCoeffData. An empty array gives 0, and any
        ' exception is logged and also gives 0.
        Try

            Dim intIndex As Integer
            Dim _coeff As Double
            Dim _power As Double
            Dim _baseAEER As Double
            Dim _newAEER As Double
            ' _coeff carries Te as the first polynomial variable and _baseAEER carries the
            ' pressure as the second. The term order matches CalculateOptimalP, so one coefficient
            ' row predicts the same power in both methods.
            _coeff = Te

            _power = 0
            If IsPC = True Then
                For intIndex = 0 To (PC_BaseCompressorCoeffData.Length - 1)

                    ' The shared lists are cleared for each row so that indices 0–9 always hold
                    ' the current row's coefficients. After the loop they keep the last row's
                    ' values. Fields 25–34 go to lstDblMassFlow_BoosterMT.
                    lstdblCompPow_BoosterMT.Clear()
                    lstDblMassFlow_BoosterMT.Clear()

                    For i As Integer = 14 To 23
                        lstdblCompPow_BoosterMT.Add(CDbl(PC_BaseCompressorCoeffData(intIndex).Split("|")(i)))
                    Next

                    For j As Integer = 25 To 34
                        lstDblMassFlow_BoosterMT.Add(CDbl(PC_BaseCompressorCoeffData(intIndex).Split("|")(j)))
                    Next

                    ' When OptimumPressureAsInput is set, the shared dblOptimumPressure replaces
                    ' the caller's pressure for every row.
                    If OptimumPressureAsInput = True Then
                        optimalPressureBasedOnBestEER = dblOptimumPressure
                    End If

                    _baseAEER = optimalPressureBasedOnBestEER
                    _newAEER = 0
                    _newAEER = lstdblCompPow_BoosterMT.Item(0) + _
                               lstdblCompPow_BoosterMT.Item(1) * _coeff + _
                               lstdblCompPow_BoosterMT.Item(2) * _baseAEER + _
                               lstdblCompPow_BoosterMT.Item(3) * _coeff ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(4) * _coeff * _baseAEER + _
                               lstdblCompPow_BoosterMT.Item(5) * _baseAEER ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(6) * _coeff ^ 3 + _
                               lstdblCompPow_BoosterMT.Item(7) * _baseAEER * _coeff ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(8) * _coeff * _baseAEER ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(9) * _baseAEER ^ 3

                    ' Example: a row whose field 0 is "3" and whose polynomial evaluates to 4.2
                    ' adds 12.6 to _power. CInt rounds a fractional field to the nearest integer,
                    ' with halves going to even, and a non-numeric field throws into the Catch.
                    _newAEER *= CInt(PC_BaseCompressorCoeffData(intIndex).Split("|")(0))
                    _power += _newAEER
                Next
            Else
                ' Same per-row evaluation as the IsPC branch, reading the MT coefficient rows
                ' instead.
                For intIndex = 0 To (MT_BaseCompressorCoeffData.Length - 1)

                    lstdblCompPow_BoosterMT.Clear()
                    lstDblMassFlow_BoosterMT.Clear()

                    For i As Integer = 14 To 23
                        lstdblCompPow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(intIndex).Split("|")(i)))
                    Next

                    For j As Integer = 25 To 34
                        lstDblMassFlow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(intIndex).Split("|")(j)))
                    Next

                    If OptimumPressureAsInput = True Then
                        optimalPressureBasedOnBestEER = dblOptimumPressure
                    End If

                    _baseAEER = optimalPressureBasedOnBestEER
                    _newAEER = 0
                    _newAEER = lstdblCompPow_BoosterMT.Item(0) + _
                               lstdblCompPow_BoosterMT.Item(1) * _coeff + _
                               lstdblCompPow_BoosterMT.Item(2) * _baseAEER + _
                               lstdblCompPow_BoosterMT.Item(3) * _coeff ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(4) * _coeff * _baseAEER + _
                               lstdblCompPow_BoosterMT.Item(5) * _baseAEER ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(6) * _coeff ^ 3 + _
                               lstdblCompPow_BoosterMT.Item(7) * _baseAEER * _coeff ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(8) * _coeff * _baseAEER ^ 2 + _
                               lstdblCompPow_BoosterMT.Item(9) * _baseAEER ^ 3

                    _newAEER *= CInt(MT_BaseCompressorCoeffData(intIndex).Split("|")(0))
                    _power += _newAEER
                Next

            End If

            ' Only the IsPC total is scaled, treating interstageFlashGasRatioPercentageForAEER as
            ' a percentage. For example, 25 with a summed power of 40 returns 10.
            If IsPC = True Then
                _power = interstageFlashGasRatioPercentageForAEER * _power / 100
            End If

            Return _power
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

    Public Function CalculateSubPower(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double) As Double

        ' Sums power over every row of LT_BaseCompressorCoeffData, using the same row layout as
        ' CalculateTransPower but with Te and Tc as the two polynomial variables. Only the power
        ' coefficients are loaded, and lstdblCompPow_BoosterLT keeps the last row's values
        ' afterwards. An empty array returns 0, and errors are logged and return 0.
        Try
            Dim intIndex As Integer
            Dim _Coeff As Double
            Dim _Power As Double
            _Power = 0
            For intIndex = 0 To (LT_BaseCompressorCoeffData.Length - 1)

                lstdblCompPow_BoosterLT.Clear()

                For i As Integer = 14 To 23
                    lstdblCompPow_BoosterLT.Add(CDbl(LT_BaseCompressorCoeffData(intIndex).Split("|")(i)))
                Next


                _Coeff = 0

                ' Terms in order: constant, Te, Tc, Te², Te·Tc, Tc², Te³, Tc·Te², Te·Tc², Tc³.
                ' Fields 14–23 must be stored in this order.
                _Coeff = lstdblCompPow_BoosterLT.Item(0) + _
                           lstdblCompPow_BoosterLT.Item(1) * Te + _
                           lstdblCompPow_BoosterLT.Item(2) * Tc + _
                           lstdblCompPow_BoosterLT.Item(3) * Te ^ 2 + _
                           lstdblCompPow_BoosterLT.Item(4) * Te * Tc + _
                           lstdblCompPow_BoosterLT.Item(5) * Tc ^ 2 + _
                           lstdblCompPow_BoosterLT.Item(6) * Te ^ 3 + _
                           lstdblCompPow_BoosterLT.Item(7) * Tc * Te ^ 2 + _
                           lstdblCompPow_BoosterLT.Item(8) * Te * Tc ^ 2 + _
                           lstdblCompPow_BoosterLT.Item(9) * Tc ^ 3

                ' The row's field 0 multiplies its polynomial value, for example 2 × 5.5 = 11
                ' added to _Power.
                _Coeff *= CInt(LT_BaseCompressorCoeffData(intIndex).Split("|")(0))
                _Power += _Coeff
            Next
            Return _Power
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try
    End Function

#End Region

    Public Sub ClearAllLists()
        ' The LT lists are cleared only when strAppTempType is "mt" in any letter case. This test
        ' must run before strAppTempType is blanked below, or this method could never clear them.
        ' If strAppTempType is Nothing, ToLower throws, the error is logged and none of the later
        ' resets happen.
        Try

            If strAppTempType.ToLower = "mt" Then
                lstDesiredSCForLT.Clear()
                lstAdjustedMassFlowLT.Clear()
                lstEvapCapacityLT.Clear()
            End If

            '******

            'All Varibales Used For PACK DB Calculations 
            '// strings

            strCountry = ""
            strCity = ""
            dblDesignLoad = 0
            strSystem = ""
            strRef = ""
            strAppTempType = ""
            dblTe = 0
            dblMinCond = 0
            dblAmbTD = 0
            dblSC = 0
            strState = ""

            '//doubles
            dblTc.Clear()
            dblTcLT.Clear()
            lstDblLiqTemp.Clear()
            lstDblCompCap.Clear()
            lstdblCompPow.Clear()
            lstDblCompOnTime.Clear()
            lstDblTimeSpent.Clear()
            lstIntActPower.Clear()
            lstIntBinEnergy.Clear()

            lstDblDewPtCondTemp.Clear()
            lstDblDesiredLiqTemp.Clear()
            lstDblRatedEER.Clear()
            lstDblDisPressure.Clear()
            lstDblBubblePtTemp.Clear()
            lstDblSubCoolingEnthalpy.Clear()
            lstDblDeltaH.Clear()
            lstDblMassFlow.Clear()
            lstDesiredSC.Clear()
            lstAdjustedDeltaH.Clear()
            lstAdjustedMassFlow.Clear()
            lstEvapCapacity.Clear()
            lstNetEER.Clear()

            lstSuctionPressure.Clear()
            lstDblDewPtEvapTemp.Clear()

            lstDesiredRG.Clear()


            lstDblDewPtCondTempMechSC.Clear()
            lstDblDisPressureMechSC.Clear()
            lstDblBubblePtTempMechSC.Clear()
            lstDblLiqTempMechSC.Clear()
            lstDesiredSCMechSC.Clear()


            '******
            lstPfactor_VI.Clear()
            lstPmdoti_VI.Clear()
            lstPmdoti0_VI.Clear()
            lstPmdotc_VI.Clear()
            lstInjMF0_VI.Clear()
            lsthVOI_VI.Clear()
            lstVOTempI_VI.Clear()
            lstInjPO_VI.Clear()
            lsthLsiqInI_VI.Clear()
            lstLiqTempIn0I_VI.Clear()
            lstTBP_VI.Clear()
            lstPoutlet_VI.Clear()
            lstSIT0_VI.Clear()
            lstPcondDiff_VI.Clear()
            lstPRatio_VI.Clear()
            lstPower1_VI.Clear()
            lstPowerAdj_VI.Clear()
            lstInjMF_VI.Clear()
            lsthVO_VI.Clear()
            lstEconP_VI.Clear()
            lstEconT_VI.Clear()
            lstVOTemp_VI.Clear()
            lsthLiq_VI.Clear()
            lsth2s_VI.Clear()
            lstS1_VI.Clear()
            lstTcomp_VI.Clear()
            lstTcomp2_VI.Clear()
            lsth2sOther_VI.Clear()
            lsthNewRG_VI.Clear()
            lstPRG_VI.Clear()
            lstPsucEvapOut_VI.Clear()
            lstDblEvapPressure_VI.Clear()
            lstDblDesiredLiqTemp_VI.Clear()
            lstEER_VI.Clear()
            lstDblLiqTemp_VI.Clear()
            lstDblCompCap_VI.Clear()
            lstInjPO_VI.Clear()
            lstEvapCapacityLT_CO2.Clear()
            lstNetEER_CO2.Clear()

            ' New Compressor Coefficients Lists
            lstdblCompPow_BoosterMT.Clear()
            lstDblMassFlow_BoosterMT.Clear()
            lstDblDefaultCompPow_BoosterMT.Clear()
            lstDblDefaultMassFlow_BoosterMT.Clear()

            '******

        Catch ex As Exception
            ' Logging is the only failure handling, so every list after the failing statement
            ' keeps its previous contents.
            clsErrorHandler.LogError(ex)
            ex.ToString()

        End Try


    End Sub
#Region "Optimal Pressure Calculation"
    Public Function CalculateOptimalP_Original(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double,
                                               ByVal lstdblCompPow As Generic.List(Of Double), ByVal lstDblMassFlow As Generic.List(Of Double)) As Double
        ' Performs the same pressure search as CalculateOptimalP, step for step. The only
        ' difference is that it writes powers with ^ where that method uses Math.Pow, and both
        ' produce the same numbers.
        Try
            Dim _optimalPressure As Double
            Dim _baseAEER As Double
            Dim _adiabaticCompDischargePressure As Double
            _optimalPressure = 0

            Dim _newAEER As Double
            Dim _PE As Double
            Dim _PC As Double
            Dim _mf As Double
            Dim _subC As Double
            Dim _capacity As Double
            Dim _adj As Integer
            Dim _coeff As Double
            Dim _criticalTemp As Double

            _baseAEER = Te
            _PE = objPerfDll.P_Dew_("R744", Te)
            _subC = objPerfDll.E_tp(RG, _PE, "R744")
            _criticalTemp = co2CriticalTemperature

            ' Below co2CriticalTemperature, the P_Dew_ value at Tgas, rounded to two decimals, is
            ' returned without evaluating the polynomials.
            If (Tgas < _criticalTemp) Then
                _adiabaticCompDischargePressure = Math.Round(objPerfDll.P_Dew_("R744", Tgas), 2)
                Return _adiabaticCompDischargePressure

            End If

            _adj = 1
            For intPc = 1100 To 3000
                _PC = objPerfDll.E_tp(Tgas, CDbl(intPc), "R744")
                _coeff = CDbl(intPc)
                _newAEER = lstdblCompPow.Item(0) + lstdblCompPow.Item(1) * _baseAEER + lstdblCompPow.Item(2) * _coeff + lstdblCompPow.Item(3) * _baseAEER ^ 2 + lstdblCompPow.Item(4) * _baseAEER * _coeff + lstdblCompPow.Item(5) * _coeff ^ 2 + lstdblCompPow.Item(6) * _baseAEER ^ 3 + lstdblCompPow.Item(7) * _coeff * _baseAEER ^ 2 + lstdblCompPow.Item(8) * _baseAEER * _coeff ^ 2 + lstdblCompPow.Item(9) * _coeff ^ 3
                _mf = lstDblMassFlow.Item(0) + lstDblMassFlow.Item(1) * _baseAEER + lstDblMassFlow.Item(2) * _coeff + lstDblMassFlow.Item(3) * _baseAEER ^ 2 + lstDblMassFlow.Item(4) * _baseAEER * _coeff + lstDblMassFlow.Item(5) * _coeff ^ 2 + lstDblMassFlow.Item(6) * _baseAEER ^ 3 + lstDblMassFlow.Item(7) * _coeff * _baseAEER ^ 2 + lstDblMassFlow.Item(8) * _baseAEER * _coeff ^ 2 + lstDblMassFlow.Item(9) * _coeff ^ 3

                _capacity = _mf * (_subC - _PC)

                _newAEER = _capacity / _newAEER

                ' At the first fall in the ratio, this returns the previous integer pressure, as
                ' in CalculateOptimalP.
                If _newAEER < _optimalPressure Then
                    intPc -= _adj
                    _adiabaticCompDischargePressure = intPc
                    Return _adiabaticCompDischargePressure
                ElseIf _newAEER > _optimalPressure Then
                    _optimalPressure = _newAEER
                    _adiabaticCompDischargePressure = intPc


                End If

            Next
            Return _adiabaticCompDischargePressure

        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try

    End Function
    Public Function CalculateOptimalP(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double,
                                               ByVal lstdblCompPow As Generic.List(Of Double), ByVal lstDblMassFlow As Generic.List(Of Double)) As Double
        ' Returns the R744 discharge pressure that maximizes capacity divided by predicted power,
        ' given ten power and ten mass-flow coefficients. Both lists must hold at least ten items.
        ' On any exception the error is logged and 0 is returned.
        Try
            Dim _optimalPressure As Double
            Dim _baseAEER As Double
            Dim _adiabaticCompDischargePressure As Double
            _optimalPressure = 0

            Dim _newAEER As Double
            Dim _PE As Double
            Dim _PC As Double
            Dim _mf As Double
            Dim _subC As Double
            Dim _capacity As Double
            Dim _adj As Integer
            Dim _coeff As Double
            Dim _criticalTemp As Double

            _baseAEER = Te
            _PE = objPerfDll.P_Dew_("R744", Te)
            ' _subC is the R744 enthalpy at RG and the pressure found for Te. It stays fixed
            ' during the search, so only the outlet enthalpy _PC changes with pressure.
            _subC = objPerfDll.E_tp(RG, _PE, "R744")
            _criticalTemp = co2CriticalTemperature

            ' Below the critical temperature no search runs; the rounded P_Dew_ value at Tgas is
            ' returned directly.
            If (Tgas < _criticalTemp) Then
                _adiabaticCompDischargePressure = Math.Round(objPerfDll.P_Dew_("R744", Tgas), 2)
                Return _adiabaticCompDischargePressure

            End If

            _adj = 1
            ' Example: if the ratio rises at each step up to 1250 and falls at 1251, the branch
            ' below decrements intPc to 1250 and returns it. If the ratio never falls, the last
            ' pressure where it rose is returned, which is 3000 for a steadily rising ratio. A
            ' negative ratio at 1100 is already below the initial 0, so 1099 is returned.
            For intPc = 1100 To 3000
                _PC = objPerfDll.E_tp(Tgas, CDbl(intPc), "R744")
                _coeff = CDbl(intPc)
                ' Power polynomial in Te (_baseAEER) and pressure (_coeff), with the same term
                ' order as CalculateTransPower. Mass flow on the next line uses the same form.
                _newAEER = lstdblCompPow.Item(0) + lstdblCompPow.Item(1) * _baseAEER + lstdblCompPow.Item(2) * _coeff + lstdblCompPow.Item(3) * _baseAEER ^ 2 + lstdblCompPow.Item(4) * _baseAEER * _coeff + lstdblCompPow.Item(5) * _coeff ^ 2 + lstdblCompPow.Item(6) * Math.Pow(_baseAEER, 3) + lstdblCompPow.Item(7) * _coeff * _baseAEER ^ 2 + lstdblCompPow.Item(8) * _baseAEER * Math.Pow(_coeff, 2) + lstdblCompPow.Item(9) * _coeff ^ 3
                _mf = lstDblMassFlow.Item(0) + lstDblMassFlow.Item(1) * _baseAEER + lstDblMassFlow.Item(2) * _coeff + lstDblMassFlow.Item(3) * Math.Pow(_baseAEER, 2) + lstDblMassFlow.Item(4) * _baseAEER * _coeff + lstDblMassFlow.Item(5) * Math.Pow(_coeff, 2) + lstDblMassFlow.Item(6) * Math.Pow(_baseAEER, 3) + lstDblMassFlow.Item(7) * _coeff * Math.Pow(_baseAEER, 2) + lstDblMassFlow.Item(8) * _baseAEER * Math.Pow(_coeff, 2) + lstDblMassFlow.Item(9) * Math.Pow(_coeff, 3)
                _mf = _mf

                ' Capacity is mass flow times the enthalpy difference _subC − _PC. The ratio to
                ' predicted power is then compared with _optimalPressure, which holds the best
                ' ratio found so far, not a pressure.
                _capacity = _mf * (_subC - _PC)

                _newAEER = _capacity / _newAEER

                If _newAEER < _optimalPressure Then
                    intPc -= _adj
                    _adiabaticCompDischargePressure = intPc
                    Return _adiabaticCompDischargePressure
                ElseIf _newAEER > _optimalPressure Then
                    _optimalPressure = _newAEER
                    'calculating intermediate Pc at which Max Aeer is calculated
                    _adiabaticCompDischargePressure = intPc

                End If

            Next
            Return _adiabaticCompDischargePressure

        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try

    End Function

    ''' <summary>
    ''' Estimates a compressor discharge temperature for the named refrigerant and returns it as
    ''' text with one decimal. It returns "N/A" on any exception, without logging. As a side effect
    ''' it stores the enthalpy at the corrected temperature in the shared tmpLTRowDischargeEnthalpy.
    ''' </summary>
    Private Function CalcDischargeTemp(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double,
                                       ByVal dblSubcooling As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intPower As Double) As String
        Dim strBaseTemp As String
        Dim dblC0 As Double
        Dim dblC1 As Double
        Dim dblC2 As Double
        Dim dblC3 As Double
        Dim dblC4 As Double
        Dim dblC5 As Double
        Dim dblC6 As Double
        Dim dblC7 As Double
        Dim dblC8 As Double
        Dim dblC9 As Double
        Dim dblTpeFactor As Double
        Try
            Dim dblSuctionEnthalpy As Double
            Dim dblSuctionEntropy As Double
            Dim dblDischargeEnthalpy As Double
            Dim dblDischargePressure As Double
            Dim dblSuctionPressure As Double
            Dim dblCalcDischargeTemp As Double
            Dim dblFlowFactor As Double
            Dim dblTempDiff As Double
            Dim dblCorrection As Double
            Dim dblReserved As Double
            Dim dtData As DataTable
            Dim strDischargeTemp As String = "NA"

            ' 95 is the baseline that the computed discharge temperature is compared with in the
            ' correction below.
            strBaseTemp = CStr(95)
            dtData = New DataTable()
            ' Hyphens are removed, turning "R-744" into "R744", before the name is passed to
            ' objPerfDll.
            strRefrigerant = strRefrigerant.Replace("-", "")
            dblC0 = 7.7626506
            dblC1 = -0.0024886
            dblC2 = 0.0004406
            dblC3 = 0.0764987
            dblC4 = 0.0027517
            dblC5 = 0.0161853
            dblC6 = -0.0097354
            dblC7 = -0.463943
            dblC8 = 0.3032435
            dblC9 = -0.5724302
            dblFlowFactor = 0
            dblTempDiff = 0
            dblCorrection = 0
            dblReserved = 0

            ' Each intermediate value passes through Format and then CDbl, so it is rounded to the
            ' shown decimals before later steps use it. Pressures are rounded to three and two
            ' decimals, enthalpies to two and entropy to five.
            dblSuctionPressure = CDbl(Format(objPerfDll.P_Dew_(strRefrigerant, dblEvapTemp), "0.000"))
            dblDischargePressure = CDbl(Format(objPerfDll.P_Dew_(strRefrigerant, dblCondTemp), "0.00"))
            dblSuctionEnthalpy = CDbl(Format(objPerfDll.E_tp(dblRG, dblSuctionPressure, strRefrigerant), "0.00"))
            ' Division and multiplication run left to right, so this adds (intPower /
            ' dblRefrigerantMassFlowRate) × 3.412 to the suction enthalpy.
            dblDischargeEnthalpy = CDbl(Format(dblSuctionEnthalpy + intPower / dblRefrigerantMassFlowRate * 3.412, "0.00"))
            dblSuctionEntropy = CDbl(Format(objPerfDll.S_tp(dblRG, dblSuctionPressure, strRefrigerant), "0.00000"))
            ' dblTpeFactor goes into T_pe along with the discharge pressure and enthalpy. It then
            ' divides mass flow raised to −0.8 to form the flow factor.
            dblCalcDischargeTemp = CDbl(Format(objPerfDll.T_pe(dblDischargePressure, dblDischargeEnthalpy, strRefrigerant, dblTpeFactor), "0.00"))
            dblFlowFactor = CDbl(Format(Math.Pow(dblRefrigerantMassFlowRate, -0.8) / dblTpeFactor, "0.000"))
            dblTempDiff = CDbl(Format(dblCalcDischargeTemp - CDbl(strBaseTemp), "0.0"))
            ' Example: a computed 150 gives tempDiff 55. With a flow factor of 0.01 the correction
            ' is about 2.889, and 150 − 2.889 = 147.11. CInt makes that 147, and FormatNumber
            ' gives "147.0". Temperatures below 95 make tempDiff negative, which shrinks the
            ' correction.
            dblCorrection = 2.6564 * dblTempDiff * dblFlowFactor + 1.428
            strDischargeTemp = CStr(CInt(dblCalcDischargeTemp - dblCorrection))
            strDischargeTemp = FormatNumber(strDischargeTemp, 1)
            tmpLTRowDischargeEnthalpy = CDbl(Format(objPerfDll.E_tp(CDbl(strDischargeTemp), dblDischargePressure, strRefrigerant), "0.00"))
            Return strDischargeTemp

        Catch ex As Exception
            Return "N/A"
        End Try
    End Function

    ''' <summary>
    ''' Estimates the R744 discharge temperature at the given gas-cooler pressure. The temperature
    ''' from T_pe is treated as °C: it is rounded to one decimal in SI mode and otherwise converted
    ''' to °F first. On exception the error is logged and 0 is returned.
    ''' </summary>
    Public Function calcCO2DischargeTemp(ByVal EvapTemp As Double, ByVal dblRG As Double, ByVal dblPower As Double, ByVal dblMassFlow As Double, ByVal dblOPtGasCoolerPress As Double) As Double
        Try

            Dim Pe As Double
            Dim hdash As Double
            Dim h As Double
            Dim tHg As Double
            Dim Tout As Double
            EvapTemp = EvapTemp
            dblRG = dblRG

            ' Only 1 − 0.03, that is 97 % of the power, is added to the refrigerant's enthalpy.
            Dim exchangeEffectiveness As Double = 0.03


            Pe = objPerfDll.P_Dew_("R744", EvapTemp)
            hdash = objPerfDll.Enthalpy_V_("R744", dblRG, Pe)

            ' Example: power 10 with mass flow 1 adds 0.97 × 10 / 0.2931 ≈ 33.09 to the vapour
            ' enthalpy hdash taken at RG and the evaporating pressure.
            h = ((1 - exchangeEffectiveness) * CDbl(dblPower) / (CDbl(dblMassFlow) * 0.2931)) + hdash
            tHg = objPerfDll.T_pe(dblOPtGasCoolerPress, h, "R744")
            ' Stored before any rounding or unit conversion, so the shared value keeps full
            ' precision even when the returned temperature is in °F.
            MTAdjDischargeEnthalpy = h

            If Unit = CommonUtility.EnumUnit.SI Then
                Tout = Math.Round(tHg, 1)
            Else
                Tout = Math.Round(UnitConversion.UnitConvert(tHg, UConversion.C2F, 1), 1)
            End If

            Return Tout

        Catch ex As Exception
            clsErrorHandler.LogError(ex)

        End Try
    End Function

#End Region

#Region "Estimating Energy for Mechanical subcooed systems"


    ''' <summary>
    ''' Estimates an R744 discharge temperature from capacity, power and the factor KA. On exception
    ''' the error is logged and 0 is returned.
    ''' </summary>
    Public Function CalculateDLTEst(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double,
                                               ByVal Capacity As Double, ByVal Power As Double, ByVal KA As Double) As Double

        Try
            '-------------------------------------------------------------------------------------           

            Dim PDewTe As Double
            Dim PDewTC As Double
            Dim Eoutvout As Double
            Dim hLiq As Double
            Dim TRef As Double
            Dim MassFlow As Double
            Dim HtEx As Double
            Dim PDTDTCHLC As Double
            Dim HLIC As Double
            Dim test As Double
            Dim DLTEnthalpy As Double
            Dim DLT As Double

            '----------------------------------------------------------------------

            PDewTe = objPerfDll.P_Dew_("R744", Te)
            PDewTC = objPerfDll.P_Dew_("R744", Tc)

            Eoutvout = Math.Round(objPerfDll.E_tp(RG, PDewTe, "R744"), 2)
            ' The liquid temperature is the T_Dew_ value at the condensing pressure minus SC. hLiq
            ' is the liquid enthalpy there.
            HLIC = objPerfDll.T_Dew_("R744", PDewTC)
            TRef = HLIC - SC
            hLiq = Math.Round(objPerfDll.Enthalpy_L_("R744", TRef), 2)
            ' Mass flow is capacity divided by the rise from liquid enthalpy to the suction
            ' enthalpy at RG, both rounded to two decimals. Equal enthalpies make the divisor
            ' zero, which for Double gives infinity or NaN rather than an exception.
            MassFlow = Capacity / (Eoutvout - hLiq)

            ' Power per unit mass flow, scaled by 0.2931 as in calcCO2DischargeTemp, is added to
            ' the suction enthalpy to give the uncorrected discharge enthalpy.
            HtEx = Power / (MassFlow * 0.2931) + Eoutvout

            PDTDTCHLC = objPerfDll.T_pe(PDewTC, HtEx, "R744")
            test = 95
            ' Example: with PDTDTCHLC at 115, KA 2 and MassFlow 10, the enthalpy drops by 2 × 20 /
            ' 10 = 4. At exactly 95 nothing is removed, and below 95 the enthalpy is raised.
            DLTEnthalpy = HtEx - KA * (PDTDTCHLC - test) / (MassFlow)
            ' T_pe at the condensing pressure converts the corrected enthalpy back into the
            ' returned temperature.
            DLT = objPerfDll.T_pe(PDewTC, DLTEnthalpy, "R744")

            Return DLT

        Catch ex As Exception
            clsErrorHandler.LogError(ex)

        End Try

    End Function


#End Region

End Class
