' Computes total refrigerant mass flow for banks of parallel compressors from pipe-delimited
' coefficient rows, each holding a unit count in field 0, ten power coefficients in fields 14 to
' 23 and ten mass-flow coefficients in fields 25 to 34. Each method finds a specific-volume ratio
' between the RG and NewRG states at the same dew value, evaluates a cubic in Te and an optimum
' pressure for every row, scales it by that ratio and by the unit count, and sums the rows. The
' instance lists lstdblCompPow_BoosterMT and lstDblMassFlow_BoosterMT are refilled for every row
' and passed to CalculateOptimalP, so after a call they hold the last row's coefficients.
' CalculateTransLoaded also reads tmpAdjMdot, dblBiPassRatio and gasCoolerVaporEnthalpy, so those
' fields need their values before it runs, and it rebuilds MT_ModelDetails with one record per
' row.
Partial Public Class clsPSSTACCalculation

    'parallel ST units
    ' Added on 29 jun 2015  for calculating gascooler Out vapor ENTHALPY

    Public Function CalculateTransMdot(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, Optional ByVal IsPC As Boolean = False) As Double
        Dim intErrCode As Integer = 0
        Try

            Dim Tc, Tdew, Psuc, Pdisc, vn, vs, ipopt, ms, mugc, Rn_s, Gc_N As Double
            Dim iVar As Integer

            '----------------
            Dim ActTmpMdot As Double   'refrigerant flow rate for the loop
            Dim totTest As Double   'to check the total Mdot by multiplying RG 
            Dim totalMdot As Double   'for total boosters Mdot to be returned
            Dim RG_multiplied As Double  'the result of totTest*RG

            Dim MTBooster1Mdot As Double  'Mt booster 1 Mdot
            Dim MTBooster2Mdot As Double  'Mt booster 2 Mdot
            Dim MTBoosterCapacity As Double  'Mt booster Capacity is same as Ge_MT
            Dim Vn_MT As Double    's=Suction Specific volume, Vn=Specific Volume at Discharge
            Dim Vs_MT As Double


            'Step 1: Calculate the super heated sp volume
            Tc = Te
            ' The dew value is taken from the performance library for R744 at Te, and both
            ' specific volumes below are read at this same value.
            Tdew = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_("R744", Te)

            ' Vs_MT is the volume at RG and Vn_MT the volume at NewRG, and every row's flow is
            ' later multiplied by Vs_MT / Vn_MT. Flow is taken as inversely proportional to
            ' specific volume, so the ratio moves the polynomial's flow from the RG state to the
            ' NewRG state.
            Vs_MT = CommonUtility.clsCommonUtility.objPerfDll.SuperHeatVolume(RG, Tdew)
            Vn_MT = CommonUtility.clsCommonUtility.objPerfDll.SuperHeatVolume(NewRG, Tdew)

            ' If the chosen coefficient table has no rows, the loop body never runs and the
            ' function returns 0.
            totalMdot = 0
            ' IsPC only chooses the table, PC_BaseCompressorCoeffData or
            ' MT_BaseCompressorCoeffData. Both branches run the same steps, so a change to one
            ' branch must be copied to the other.
            If IsPC = True Then
                For iVar = 0 To PC_BaseCompressorCoeffData.Length - 1
                    ActTmpMdot = 0.0#
                    ' Both lists are instance fields shared with CalculateOptimalP and the other
                    ' methods, so they must be cleared before each row is loaded, or the
                    ' coefficient indexes 0 to 9 would point into an earlier row's values.
                    lstdblCompPow_BoosterMT.Clear()
                    lstDblMassFlow_BoosterMT.Clear()
                    For i = 14 To 23
                        ' CDbl parses each field with the current culture, and a missing or
                        ' non-numeric field throws. The Catch below then logs it and the function
                        ' returns 0.
                        lstdblCompPow_BoosterMT.Add(CDbl(PC_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next
                    For i = 25 To 34
                        ' The order of fields 25 to 34 must match the order of the polynomial's
                        ' terms below, because each list index is tied to one fixed term.
                        lstDblMassFlow_BoosterMT.Add(CDbl(PC_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next

                    ' A fixed pressure from dblOptimumPressure overrides the search. Otherwise
                    ' CalculateOptimalP gets this row's coefficient lists, so each row can get a
                    ' different pressure.
                    If Me.OptimumPressureAsInput = True Then
                        ipopt = Me.dblOptimumPressure
                    Else
                        ipopt = CalculateOptimalP(Te, Tgas, RG, Me.lstdblCompPow_BoosterMT, Me.lstDblMassFlow_BoosterMT)
                    End If

                    ' Ten-term cubic in Tc (equal to Te) and ipopt, with coefficients c0 to c9
                    ' applied to 1, T, P, T², TP, P², T³, PT², TP² and P³. If every coefficient
                    ' except c0 is zero and c0 = 0.5, the row's single-unit flow is 0.5.
                    ActTmpMdot = Me.lstDblMassFlow_BoosterMT(0) + Me.lstDblMassFlow_BoosterMT(1) * Tc + Me.lstDblMassFlow_BoosterMT(2) * ipopt + Me.lstDblMassFlow_BoosterMT(3) * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(4) * Tc * ipopt + _
                                        Me.lstDblMassFlow_BoosterMT(5) * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(6) * Tc ^ 3 + Me.lstDblMassFlow_BoosterMT(7) * ipopt * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(8) * Tc * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(9) * ipopt ^ 3
                    'New Code for AERT(Mass flow rate is inversely proportional to Specific volume)
                    ' Adjusting Mdot at different Suction Pressure                                      

                    'Adjusting   Mdot  at different Suction Pressure  
                    'newadjmdot=AdjusmtMass*(VN/V2)
                    ActTmpMdot = ActTmpMdot * Vs_MT / Vn_MT

                    ' Field 0 is the number of identical units in the row, and CInt rounds it to
                    ' an integer. For example, a flow of 0.5 with Vs/Vn = 0.02/0.025 gives 0.4,
                    ' and with 3 units it gives 1.2 for the row.
                    ActTmpMdot = ActTmpMdot * CInt(PC_BaseCompressorCoeffData(iVar).Split("|")(0))
                    totalMdot = totalMdot + ActTmpMdot
                Next
            Else
                ' Same sequence as the PC branch, applied to the MT coefficient table.
                For iVar = 0 To MT_BaseCompressorCoeffData.Length - 1
                    ActTmpMdot = 0.0#
                    lstdblCompPow_BoosterMT.Clear()
                    lstDblMassFlow_BoosterMT.Clear()
                    For i = 14 To 23
                        lstdblCompPow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next
                    For i = 25 To 34
                        lstDblMassFlow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next

                    If Me.OptimumPressureAsInput = True Then
                        ipopt = Me.dblOptimumPressure
                    Else
                        ipopt = CalculateOptimalP(Te, Tgas, RG, Me.lstdblCompPow_BoosterMT, Me.lstDblMassFlow_BoosterMT)
                    End If

                    ActTmpMdot = Me.lstDblMassFlow_BoosterMT(0) + Me.lstDblMassFlow_BoosterMT(1) * Tc + Me.lstDblMassFlow_BoosterMT(2) * ipopt + Me.lstDblMassFlow_BoosterMT(3) * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(4) * Tc * ipopt + _
                                        Me.lstDblMassFlow_BoosterMT(5) * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(6) * Tc ^ 3 + Me.lstDblMassFlow_BoosterMT(7) * ipopt * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(8) * Tc * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(9) * ipopt ^ 3
                    'New Code for AERT(Mass flow rate is inversely proportional to Specific volume)
                    ' Adjusting Mdot at different Suction Pressure                                      

                    'Adjusting   Mdot  at different Suction Pressure  
                    'newadjmdot=AdjusmtMass*(VN/V2)
                    ActTmpMdot = ActTmpMdot * Vs_MT / Vn_MT

                    ActTmpMdot = ActTmpMdot * CInt(MT_BaseCompressorCoeffData(iVar).Split("|")(0))
                    totalMdot = totalMdot + ActTmpMdot
                Next

            End If
            ' The function value is only set here, so any exception raised earlier leaves the
            ' Double at its default of 0.
            CalculateTransMdot = totalMdot

        Catch ex As Exception
            ' The error is logged and not rethrown, so callers cannot tell a failure apart from a
            ' true zero flow.
            Call ErrorManager.clsErrorHandler.LogError(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Same calculation as CalculateTransMdot, but the pressure comes from the caller instead of
    ''' CalculateOptimalP, and the PC result is then scaled by a flash-gas percentage.
    ''' </summary>
    Public Function CalculateTransMdot_Revised(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal optimalGasCoolerPressureBasedOnBestEER As Double, Optional ByVal IsPC As Boolean = False) As Double
        Dim intErrCode As Integer = 0
        Try

            Dim Tc, Tdew, Psuc, Pdisc, vn, vs, ipopt, ms, mugc, Rn_s, Gc_N As Double
            Dim iVar As Integer

            '----------------
            Dim ActTmpMdot As Double   'refrigerant flow rate for the loop
            Dim totTest As Double   'to check the total Mdot by multiplying RG 
            Dim totalMdot As Double   'for total boosters Mdot to be returned
            Dim RG_multiplied As Double  'the result of totTest*RG

            Dim MTBooster1Mdot As Double  'Mt booster 1 Mdot
            Dim MTBooster2Mdot As Double  'Mt booster 2 Mdot
            Dim MTBoosterCapacity As Double  'Mt booster Capacity is same as Ge_MT
            Dim Vn_MT As Double    's=Suction Specific volume, Vn=Specific Volume at Discharge
            Dim Vs_MT As Double


            'Step 1: Calculate the super heated sp volume
            Tc = Te
            Tdew = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_("R744", Te)

            Vs_MT = CommonUtility.clsCommonUtility.objPerfDll.SuperHeatVolume(RG, Tdew)
            Vn_MT = CommonUtility.clsCommonUtility.objPerfDll.SuperHeatVolume(NewRG, Tdew)

            totalMdot = 0
            If IsPC = True Then
                For iVar = 0 To PC_BaseCompressorCoeffData.Length - 1
                    ActTmpMdot = 0.0#
                    lstdblCompPow_BoosterMT.Clear()
                    lstDblMassFlow_BoosterMT.Clear()
                    For i = 14 To 23
                        lstdblCompPow_BoosterMT.Add(CDbl(PC_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next
                    For i = 25 To 34
                        lstDblMassFlow_BoosterMT.Add(CDbl(PC_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next

                    If Me.OptimumPressureAsInput = True Then
                        ipopt = Me.dblOptimumPressure
                    Else
                        ' The caller's pressure is used unchanged for every row, so no optimum
                        ' search runs per row.
                        ipopt = optimalGasCoolerPressureBasedOnBestEER
                    End If

                    ActTmpMdot = Me.lstDblMassFlow_BoosterMT(0) + Me.lstDblMassFlow_BoosterMT(1) * Tc + Me.lstDblMassFlow_BoosterMT(2) * ipopt + Me.lstDblMassFlow_BoosterMT(3) * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(4) * Tc * ipopt + _
                                        Me.lstDblMassFlow_BoosterMT(5) * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(6) * Tc ^ 3 + Me.lstDblMassFlow_BoosterMT(7) * ipopt * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(8) * Tc * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(9) * ipopt ^ 3
                    'New Code for AERT(Mass flow rate is inversely proportional to Specific volume)
                    ' Adjusting Mdot at different Suction Pressure                                      

                    'Adjusting   Mdot  at different Suction Pressure  
                    'newadjmdot=AdjusmtMass*(VN/V2)
                    ActTmpMdot = ActTmpMdot * Vs_MT / Vn_MT

                    ActTmpMdot = ActTmpMdot * CInt(PC_BaseCompressorCoeffData(iVar).Split("|")(0))
                    totalMdot = totalMdot + ActTmpMdot
                Next
            Else
                For iVar = 0 To MT_BaseCompressorCoeffData.Length - 1
                    ActTmpMdot = 0.0#
                    lstdblCompPow_BoosterMT.Clear()
                    lstDblMassFlow_BoosterMT.Clear()
                    For i = 14 To 23
                        lstdblCompPow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next
                    For i = 25 To 34
                        lstDblMassFlow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(iVar).Split("|")(i)))
                    Next

                    If Me.OptimumPressureAsInput = True Then
                        ipopt = Me.dblOptimumPressure
                    Else
                        ipopt = optimalGasCoolerPressureBasedOnBestEER
                    End If

                    ActTmpMdot = Me.lstDblMassFlow_BoosterMT(0) + Me.lstDblMassFlow_BoosterMT(1) * Tc + Me.lstDblMassFlow_BoosterMT(2) * ipopt + Me.lstDblMassFlow_BoosterMT(3) * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(4) * Tc * ipopt + _
                                        Me.lstDblMassFlow_BoosterMT(5) * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(6) * Tc ^ 3 + Me.lstDblMassFlow_BoosterMT(7) * ipopt * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(8) * Tc * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(9) * ipopt ^ 3
                    'New Code for AERT(Mass flow rate is inversely proportional to Specific volume)
                    ' Adjusting Mdot at different Suction Pressure                                      

                    'Adjusting   Mdot  at different Suction Pressure  
                    'newadjmdot=AdjusmtMass*(VN/V2)
                    ActTmpMdot = ActTmpMdot * Vs_MT / Vn_MT

                    ActTmpMdot = ActTmpMdot * CInt(MT_BaseCompressorCoeffData(iVar).Split("|")(0))
                    totalMdot = totalMdot + ActTmpMdot
                Next

            End If

            If IsPC = True Then
                ' The PC total is reduced to the share given by
                ' interstageFlashGasRatioPercentageForAEER, read as a percentage. For example, 30
                ' percent of a 2.0 total gives 0.6. The MT result is left unscaled.
                totalMdot = Me.interstageFlashGasRatioPercentageForAEER * totalMdot / (100)
            End If
            CalculateTransMdot_Revised = totalMdot

        Catch ex As Exception
            ' As in CalculateTransMdot, a failure is logged and the function returns 0.
            Call ErrorManager.clsErrorHandler.LogError(ex)
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Runs two passes over the MT table. The first pass sums all rows' scaled flow to find the
    ''' share of flow that remains after tmpAdjMdot and the bypass ratio. The second pass records
    ''' each row's values in MT_ModelDetails and returns the summed flow.
    ''' </summary>
    Public Function CalculateTransLoaded(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal MdotMTPercentage As Double, ByVal MT_enthalpy As Double) As Double
        Dim intErrCode As Integer = 0
        Dim mdotEntities As String = String.Empty
        Try

            '---------------------------------
            Dim Tc, Td, Tdew, ipopt, Vs_MT, Vn_MT, Te_tp As Double
            'Step3:Model
            Dim lngloopindex As Integer
            Dim ActTmpMdot As Double 'refrigerant flow rate for the loop

            Dim totTest As Double   'to check the total Mdot by multiplying RG 
            Dim totalMdot As Double   'for total boosters Mdot to be returned
            Dim RG_multiplied As Double  'the result of totTest*RG

            Dim MTBooster1Mdot As Double  'Mt booster 1 Mdot
            Dim qMT As Double
            Dim totalloadMt As Double
            Dim MTBooster2Mdot As Double  'Mt booster 2 Mdot
            Dim MTBoosterCapacity As Double  'Mt booster Capacity is same as Ge_MT
            Dim existencetime, Mtbooster1existencepercentage, Mtbooster2existencepercentage As Integer
            Dim Mtbooster1existencetime, Mtbooster2existencetime As Integer


            Dim MT_PowerConsumption As Double
            Dim DIfferenceMdot As Double
            Dim ratioOfMT2ToMT1 As Double
            Dim dblTmp1, dblTmp2 As Object


            Dim Vn_mt_sys As Double
            Dim Vs_mt_sys As Double

            Tc = Te

            Tdew = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_("R744", Te)

            Vs_MT = CommonUtility.clsCommonUtility.objPerfDll.SuperHeatVolume(RG, Tdew)
            Vn_MT = CommonUtility.clsCommonUtility.objPerfDll.SuperHeatVolume(NewRG, Tdew)
            ' Te_tp is an enthalpy-like value from the library at NewRG and the dew value. It is
            ' paired with gasCoolerVaporEnthalpy below to weight each row's flow.
            Te_tp = CommonUtility.clsCommonUtility.objPerfDll.E_tp(NewRG, Tdew, "R744")

            qMT = 0
            totalMdot = 0.0

            ' The list is rebuilt on every call, so it only holds models from the latest run. If
            ' an exception is thrown, the list is cleared.
            MT_ModelDetails.Clear()

            totalloadMt = 0.0
            ' The first pass sums scaled flow over every row. Its total is needed before the
            ' second pass can compute the fraction of flow each row receives.
            For lngloopindex = 0 To MT_BaseCompressorCoeffData.Length - 1
                Me.lstDblMassFlow_BoosterMT.Clear()
                Me.lstdblCompPow_BoosterMT.Clear()
                For i = 25 To 34
                    Me.lstDblMassFlow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(i)))
                Next
                For i = 14 To 23
                    Me.lstdblCompPow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(i)))
                Next
                If Me.OptimumPressureAsInput = True Then
                    ipopt = Me.dblOptimumPressure
                Else
                    ipopt = CalculateOptimalP(Te, Tgas, RG, Me.lstdblCompPow_BoosterMT, Me.lstDblMassFlow_BoosterMT)
                End If

                ' Same cubic as the second pass, but written on the raw string fields, which are
                ' converted implicitly when they are multiplied. The fields and their order must
                ' stay in step with lstDblMassFlow_BoosterMT.
                totalloadMt = totalloadMt + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(25) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(26) * Tc) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(27) * ipopt) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(28) * Tc ^ 2) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(29) * Tc * ipopt) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(30) * ipopt ^ 2) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(31) * Tc ^ 3) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(32) * ipopt * Tc ^ 2) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(33) * Tc * ipopt ^ 2) + (Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(34) * ipopt ^ 3)) * (Vs_MT / Vn_MT) * CInt(Me.MT_BaseCompressorCoeffData(lngloopindex).Split("|")(0))

            Next

            ' The fraction of the total flow taken by tmpAdjMdot. A zero total gives an infinite
            ' or undefined value here rather than an exception.
            dblTmp1 = (Me.tmpAdjMdot / totalloadMt)
            ' The share left after bypass and the adjusted flow. For example, a bypass ratio of
            ' 0.1 and tmpAdjMdot of 0.2 against a total of 1.0 give 1 - 0.1 - 0.2 = 0.7.
            dblTmp2 = (1 - Me.dblBiPassRatio) - dblTmp1
            ' The second pass reloads each row's coefficients and repeats the pressure choice, so
            ' each row gets the same pressure the first pass used for it.
            For lngloopindex = 0 To MT_BaseCompressorCoeffData.Length - 1

                Me.lstDblMassFlow_BoosterMT.Clear()
                Me.lstdblCompPow_BoosterMT.Clear()

                For i = 25 To 34
                    Me.lstDblMassFlow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(i)))
                Next
                For i = 14 To 23
                    Me.lstdblCompPow_BoosterMT.Add(CDbl(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(i)))
                Next


                If Me.OptimumPressureAsInput = True Then
                    ipopt = Me.dblOptimumPressure
                Else
                    ipopt = CalculateOptimalP(Te, Tgas, RG, Me.lstdblCompPow_BoosterMT, Me.lstDblMassFlow_BoosterMT)
                End If

                ' totalloadMt is reused here as the current row's flow, so it is reset after
                ' holding the first-pass total.
                totalloadMt = 0.0#

                totalloadMt = Me.lstDblMassFlow_BoosterMT(0) + Me.lstDblMassFlow_BoosterMT(1) * Tc + Me.lstDblMassFlow_BoosterMT(2) * ipopt + Me.lstDblMassFlow_BoosterMT(3) * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(4) * Tc * ipopt + _
                                     Me.lstDblMassFlow_BoosterMT(5) * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(6) * Tc ^ 3 + Me.lstDblMassFlow_BoosterMT(7) * ipopt * Tc ^ 2 + Me.lstDblMassFlow_BoosterMT(8) * Tc * ipopt ^ 2 + Me.lstDblMassFlow_BoosterMT(9) * ipopt ^ 3

                'New Code for AERT(Mass flow rate is inversely proportional to Specific volume)
                ' Adjusting Mdot at different Suction Pressure                                      

                'Adjusting   Mdot  at different Suction Pressure  
                'newadjmdot=AdjusmtMass*(VN/V2)
                totalloadMt = totalloadMt * Vs_MT / Vn_MT

                ' Multiplies the row's flow for one unit by the enthalpy difference between Te_tp
                ' and gasCoolerVaporEnthalpy and by the unit count. This is done before the next
                ' line scales totalloadMt by the count, so the count is applied only once.
                MTBooster2Mdot = totalloadMt * (Te_tp - gasCoolerVaporEnthalpy) * CInt(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(0))

                ' From here on, totalloadMt holds the row's flow across all of its units.
                totalloadMt = totalloadMt * CInt(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(0))

                ' Power cubic with the same ten-term layout as the flow cubic, using coefficients
                ' 14 to 23, then scaled by the unit count.
                MT_PowerConsumption = lstdblCompPow_BoosterMT(0) + lstdblCompPow_BoosterMT(1) * Tc + lstdblCompPow_BoosterMT(2) * ipopt + lstdblCompPow_BoosterMT(3) * Tc ^ 2 + lstdblCompPow_BoosterMT(4) * Tc * ipopt + lstdblCompPow_BoosterMT(5) * ipopt ^ 2 + lstdblCompPow_BoosterMT(6) * Tc ^ 3 + lstdblCompPow_BoosterMT(7) * ipopt * Tc ^ 2 + lstdblCompPow_BoosterMT(8) * Tc * ipopt ^ 2 + lstdblCompPow_BoosterMT(9) * ipopt ^ 3
                MT_PowerConsumption = MT_PowerConsumption * CInt(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(0))

                ' A row with zero units records 0 instead of dividing by its count.
                If CInt(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(0)) = 0 Then
                    totalMdot = 0.0#
                Else
                    ' Dividing by the count gives back the flow for one unit. For example, 2 units
                    ' with a row total of 0.6 and a share of 0.7 give 0.6 × 0.7 / 2 = 0.21, which
                    ' is then multiplied by MT_enthalpy.
                    totalMdot = totalloadMt * dblTmp2 / CInt(MT_BaseCompressorCoeffData(lngloopindex).Split("|")(0)) * MT_enthalpy
                End If


                ' The record layout is field 1 of the row, then the enthalpy-weighted flow, the
                ' power, the row flow and the per-unit weighted value, separated by pipes. Readers
                ' of MT_ModelDetails rely on this order.
                mdotEntities = MT_BaseCompressorCoeffData(lngloopindex).Split("|")(1) & "|" & MTBooster2Mdot & "|" & MT_PowerConsumption & "|" & totalloadMt & "|" & totalMdot


                MT_ModelDetails.Add(mdotEntities)

                ' qMT adds up the same count-scaled row flows as the first pass, so both totals
                ' should match.
                qMT = qMT + totalloadMt

            Next

            ' Returns the total flow. The per-row detail is available only through
            ' MT_ModelDetails.
            CalculateTransLoaded = qMT

        Catch ex As Exception
            Call ErrorManager.clsErrorHandler.LogError(ex)
            ' Clearing the list on failure stops half-built records from being read, and the
            ' rethrow, unlike in the other two methods, passes the error on to the caller.
            MT_ModelDetails.Clear()
            Throw
        Finally
        End Try
    End Function

End Class
