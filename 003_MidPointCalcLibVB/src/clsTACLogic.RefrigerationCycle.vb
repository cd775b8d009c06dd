Imports System.Configuration.ConfigurationManager
Imports System.Data.SqlClient
Partial Public Class clsTACLogic
    ''' <summary>
    ''' Method to calculate Discharge Pressure
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateDischargePressure()
        ' Walks the count of lstIntMidPtCondTemp but reads lstDblDewPtCondTemp (and the MechSC
        ' list for MT) by the same index, so those lists must be at least as long. Nothing is
        ' cleared first, so a second call appends another set of pressures.
        Try
            For intIndex As Integer = 0 To lstIntMidPtCondTemp.Count - 1

                ' The dew-point temperature is rounded to a whole degree before the lookup, so
                ' 84.4 and 83.6 both give the pressure for 84. The result is kept to 2 decimals.
                lstDblDisPressure.Add(Math.Round(objclsrefprop.SaturationPressure(Math.Round(lstDblDewPtCondTemp(intIndex)), 2, strUnits, "A"), 2))

                'TFS#2264-Apply same dewpoint condensing to MechSC
                If strAppTempType.ToLower = "mt" Then
                    lstDblDisPressureMechSC.Add(Math.Round(objclsrefprop.SaturationPressure(Math.Round(lstDblDewPtCondTempMechSC(intIndex)), 2, strUnits, "A"), 2))
                End If

            Next
        Catch ex As Exception
            ex.ToString()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Method to Calculate Bubble Pt. Temp
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateBubblePtTemp()
        ' The main list is cleared, but lstDblBubblePtTempMechSC is not, so for MT repeated calls
        ' append to it.
        Try
            lstDblBubblePtTemp.Clear()
            For intIndex As Integer = 0 To lstDblDisPressure.Count - 1
                ' The loop is driven by lstDblDisPressure, so CalculateDischargePressure must run
                ' first. For MT, lstDblDisPressureMechSC must be at least as long.
                lstDblBubblePtTemp.Add(GetBubblePtTemp(lstDblDisPressure(intIndex) - 0))

                'OBJ-105 Modified the Method to calculate BubblePt.Temp with minus PressureDrop_Cond 
                'TFS#2264-Apply same dewpoint condensing to MechSC
                If strAppTempType.ToLower = "mt" Then
                    lstDblBubblePtTempMechSC.Add(GetBubblePtTemp(lstDblDisPressureMechSC(intIndex) - 0))
                End If

            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to get Bubble pt. temp
    ''' </summary>
    ''' <param name="pressure">discharge pressure</param>
    ''' <returns>bubble point temp</returns>
    ''' <remarks></remarks>
    Private Function GetBubblePtTemp(ByVal pressure As Double) As Double
        ' Passes the exception on if the property lookup throws.
        Dim dblResult As Double
        Try
            Dim dblSatTemp As Double = objclsrefprop.SaturationTemperature(pressure, 1, strUnits, "A")
            dblResult = Math.Round(dblSatTemp, 2)
        Catch ex As Exception
            ex.ToString()
            Throw
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Method to calculate Superheat enthalpy
    ''' </summary>
    ''' <returns>dblResult</returns>
    ''' <remarks></remarks>
    Private Function GetSuperHeatEnthalpy() As Double
        Dim dblResult As Double
        Dim dblSuperHeatEnthalpy As Double
        Try
            ' If strAppTempType is neither "lt" nor "mt", the enthalpy stays 0 and the function
            ' returns 0.
            If strAppTempType.ToLower = "lt" Then
                ' Only LT cascade, booster and cascadedx evaluate at evaporating temperature plus
                ' compressor superheat. Every other LT system and every MT system uses the fixed
                ' 65.
                If strSystem.ToLower = "cascade" Or strSystem.ToLower = "booster" Or strSystem.ToLower = "cascadedx" Then
                    dblSuperHeatEnthalpy = objclsrefprop.SuperHeatEnthalpy(dblTe + CompSuperHeat, SuctionPressure, strUnits, "")
                Else
                    dblSuperHeatEnthalpy = objclsrefprop.SuperHeatEnthalpy(65, SuctionPressure, strUnits, "")
                End If
            ElseIf strAppTempType.ToLower = "mt" Then
                dblSuperHeatEnthalpy = objclsrefprop.SuperHeatEnthalpy(65, SuctionPressure, strUnits, "")
            End If
            dblResult = Math.Round(dblSuperHeatEnthalpy, 2)
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Method to calculate return gas temp.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetReturnGas() As Double
        Dim dblResult As Double
        Try
            ' Example: dblTe = -20 and CompSuperHeat = 10 give a return gas of -10.
            Dim dblReturnGas As Double = CompSuperHeat + dblTe
            dblResult = dblReturnGas
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblResult
    End Function

    ''' <summary>
    ''' Method to calculate Subcooling ethalpy
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateSubCoolingEnthalpy()
        Try
            ' Appends without clearing, one enthalpy per liquid temperature, rounded to 2
            ' decimals.
            For intIndex As Integer = 0 To lstDblLiqTemp.Count - 1
                lstDblSubCoolingEnthalpy.Add(Math.Round(objclsrefprop.SaturationEnthalpy(lstDblLiqTemp(intIndex), 1, strUnits), 2))
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calculate Delta H
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateDeltaH()
        Try
            For intIndex As Integer = 0 To lstDblSubCoolingEnthalpy.Count - 1
                ' Example: dblEnthalpyRG = 180 and a liquid enthalpy of 110 give a delta H of 70.
                ' The list is appended, not cleared, so it stays index-aligned with
                ' lstDblSubCoolingEnthalpy only on a single call.
                lstDblDeltaH.Add(dblEnthalpyRG - lstDblSubCoolingEnthalpy(intIndex))
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calculate Specific Volume
    ''' </summary>
    ''' <returns>Specific volume</returns>
    ''' <remarks></remarks>
    Private Function GetSpecificVol() As Double
        Dim dblResult As Double
        Try
            ' Sets the SpecificVolume property as a side effect. CalcAdjustedMassFlow later reads
            ' or overwrites that same property.
            SpecificVolume = objclsrefprop.SuperHeatVolume(dblRG, SuctionPressure, strUnits, "")
            dblResult = SpecificVolume
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Method to calculate mass flow
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateMassFlow()
        Dim dblResult As Double
        Try
            ' And binds tighter than Or, so this is true for any MT, for any cascade, or for
            ' booster only when LT. Otherwise the list is left as it was.
            If strAppTempType.ToLower = "mt" Or strSystem.ToLower = "cascade" Or strSystem.ToLower = "booster" And strAppTempType.ToLower = "lt" Then

                'Clear list MassFlowList before using it
                lstDblMassFlow.Clear()

                ' lstDblDeltaH must have at least as many entries as lstDblCompCap, or the indexer
                ' throws and the rest of the list is not filled.
                For intIndex As Integer = 0 To lstDblCompCap.Count - 1
                    'To avoid divide by zero
                    If lstDblDeltaH(intIndex) <> 0 Then
                        ' Example: a capacity of 60000 divided by a delta H of 70 gives about
                        ' 857.14.
                        dblResult = lstDblCompCap(intIndex) / lstDblDeltaH(intIndex)
                        lstDblMassFlow.Add(dblResult)
                    Else
                        lstDblMassFlow.Add(0)
                    End If
                Next
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to Get Enthalpy AT Superheat
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetEnthalpyAtSuperHeat()
        Try
            ' EnthalpySH uses evaporator superheat and EnthalpySH_LT uses compressor superheat,
            ' both at the same suction pressure.
            EnthalpySH = objclsrefprop.SuperHeatEnthalpy(dblTe + EvapSuperHeat, SuctionPressure, strUnits, "")
            EnthalpySH_LT = objclsrefprop.SuperHeatEnthalpy(dblTe + CompSuperHeat, SuctionPressure, strUnits, "")
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to get Desired Enthalpy RG
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetDesiredEnthalpyRG() As Double
        Dim dblResult As Double
        Try
            ' The unrounded value is stored in dblDesiredEnthalpyRG. Only the return value is
            ' rounded, and CalcAdjustedDeltaH reads the field.
            dblDesiredEnthalpyRG = (objclsrefprop.SuperHeatEnthalpy(DesiredRG, SuctionPressure, strUnits, ""))
            dblResult = Math.Round(dblDesiredEnthalpyRG, 2)
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Method to get adjusted Liquid Line temp
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcDesiredLiquidTemp()
        Try
            Dim dblResult As Double
            Dim dblBubblePtTemp As Double
            ' Needs lstDblBubblePtTemp to be filled first. The list is appended without clearing.
            For intIndex As Integer = 0 To lstDblBubblePtTemp.Count - 1
                dblBubblePtTemp = lstDblBubblePtTemp(intIndex)
                ' Example: a bubble point of 95 with dblSC = 10 gives a desired liquid temperature
                ' of 85.
                dblResult = dblBubblePtTemp - dblSC 'OBJ-135
                lstDblDesiredLiqTemp.Add(dblResult)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Method to get New liquid line enthalpy and MechSC
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcDesiredEnthalpySC()
        Try
            Dim dblResult As Double
            ' For MT, lstDblLiqTempMechSC must be at least as long as lstDblLiqTemp. For LT,
            ' lstDesiredSC and lstDesiredSCForLT receive identical values.
            For intIndex As Integer = 0 To lstDblLiqTemp.Count - 1
                dblResult = (objclsrefprop.SaturationEnthalpy(lstDblLiqTemp(intIndex), 1, strUnits))
                lstDesiredSC.Add(Math.Round(dblResult, 2))

                'TFS#2221 Populating lstDesiredSCForLT because to only be used for LT with MechSCEnthalpy column
                If strAppTempType.ToLower = "lt" Then
                    lstDesiredSCForLT.Add(Math.Round(objclsrefprop.SaturationEnthalpy(lstDblLiqTemp(intIndex), 1, strUnits), 2))
                ElseIf strAppTempType.ToLower = "mt" Then
                    lstDesiredSCMechSC.Add(Math.Round(objclsrefprop.SaturationEnthalpy(lstDblLiqTempMechSC(intIndex), 1, strUnits), 2))
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Method to calculate  Entalhpy TAC
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcAdjustedDeltaH()
        ' The clear sits outside the Try, so it always runs even if the loop later throws.
        lstAdjustedDeltaH.Clear()
        Try
            Dim dblResult As Double
            For intIndex As Integer = 0 To lstDesiredSC.Count - 1
                ' Uses the unrounded dblDesiredEnthalpyRG field, so GetDesiredEnthalpyRG must have
                ' run first.
                dblResult = (dblDesiredEnthalpyRG - lstDesiredSC(intIndex))
                lstAdjustedDeltaH.Add(dblResult)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calculate desired special volume
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcDesiredSpVolume()
        Dim dblResult As Double
        Try
            DesiredSpVolume = objclsrefprop.SuperHeatVolume(DesiredRG, SuctionPressure, strUnits, "")
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calculate adjusted mass flow
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcAdjustedMassFlow()
        Dim dblResult As Double
        Try

            'Calculating spec volume and dsired spec vol to  be independent of MechSC
            If strAppTempType.ToLower = "lt" Then
                ' For LT systems other than cascade, booster and cascadedx, both volumes keep
                ' whatever values earlier calls left in them. For these three, both use DesiredRG,
                ' so the ratio is 1 and adjusted flow equals mass flow rounded to 3 decimals.
                If strSystem.ToLower = "cascade" Or strSystem.ToLower = "booster" Or strSystem.ToLower = "cascadedx" Then
                    SpecificVolume = objclsrefprop.SuperHeatVolume(DesiredRG, SuctionPressure, strUnits, "")
                    DesiredSpVolume = objclsrefprop.SuperHeatVolume(DesiredRG, SuctionPressure, strUnits, "")
                End If
            ElseIf strAppTempType.ToLower = "mt" Then
                SpecificVolume = objclsrefprop.SuperHeatVolume(dblRG, SuctionPressure, strUnits, "")
                DesiredSpVolume = objclsrefprop.SuperHeatVolume(DesiredRG, SuctionPressure, strUnits, "")
            End If

            'Modifications for TC48
            For intIndex As Integer = 0 To lstDblMassFlow.Count - 1

                'TFS#3992 -The volume at the compressor suction should be used instead of the default value
                'This is only for DX-Dist and R407A
                If strSystem.ToLower = "dx-dist" And strRef = "R407A" Then
                    SpecificVolume = objclsrefprop.SuperHeatVolume(dblRG, lstSuctionPressure(intIndex), strUnits, "")
                    DesiredSpVolume = objclsrefprop.SuperHeatVolume(DesiredRG, lstSuctionPressure(intIndex), strUnits, "")
                End If

                'To avoid divide by zero into Excel file which would not be generated
                If DesiredSpVolume = 0 Or lstDblMassFlow(intIndex) = 0 Or SpecificVolume = 0 Then
                    lstAdjustedMassFlow.Add(0)
                Else
                    ' Example: a mass flow of 10 with SpecificVolume 2.0 and DesiredSpVolume 2.5
                    ' gives 8.000.
                    dblResult = Math.Round(lstDblMassFlow(intIndex) * (SpecificVolume) / DesiredSpVolume, 3)
                    lstAdjustedMassFlow.Add(dblResult)

                    'TFS#5065
                    If strAppTempType.ToLower = "lt" Then
                        ' Only non-zero results are added here, so lstAdjustedMassFlowLT can be
                        ' shorter than lstAdjustedMassFlow and its indexes need not line up with
                        ' bins.
                        lstAdjustedMassFlowLT.Add(dblResult)
                    End If
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calcualte Evap capacity
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcEvapCapacity()
        Try
            lstEvapCapacity.Clear()
            Dim dblResult As Double
            Dim dblEvapCapacity As Double
            Dim dblEvapCapacityCO2 As Double
            ' lstDesiredSC (and lstDesiredSCMechSC for MT) is read by the same index, so it must
            ' be at least as long as lstAdjustedMassFlow.
            For intIndex As Integer = 0 To lstAdjustedMassFlow.Count - 1

                'OBJ-392 Handling LT array differently when system type is cascade
                If strAppTempType.ToLower = "lt" Then
                    If strSystem.ToLower = "cascade" Or strSystem.ToLower = "cascadedx" Then
                        ' LT cascade uses the compressor-superheat enthalpy, rounded to 2 decimals
                        ' before subtracting. Example: 8 * (185.00 - 110) = 600.000.
                        dblEvapCapacityCO2 = Math.Round((lstAdjustedMassFlow(intIndex) * (Math.Round(EnthalpySH_LT, 2) - lstDesiredSC(intIndex))), 3)
                        lstEvapCapacityLT_CO2.Add(dblEvapCapacityCO2)
                    End If
                    ' LT rounds EnthalpySH to 2 decimals before subtracting, while the MT branch
                    ' below uses it unrounded. The two can differ in the third decimal.
                    dblEvapCapacity = Math.Round((lstAdjustedMassFlow(intIndex) * (Math.Round(EnthalpySH, 2) - lstDesiredSC(intIndex))), 3)

                    'LT: Calculating LT Capacity
                    lstEvapCapacityLT.Add(dblEvapCapacity)

                    'TFS#3130 Moved to CalcAnnualPower NetLTPwrCO2 = massflow * (hasc2-liqenthalpy)
                ElseIf strAppTempType.ToLower = "mt" Then
                    dblEvapCapacity = Math.Round((lstAdjustedMassFlow(intIndex) * (EnthalpySH - lstDesiredSC(intIndex))), 3)
                    Dim dblMechSCEvapCapacity As Double = Math.Round((lstAdjustedMassFlow(intIndex) * (EnthalpySH - lstDesiredSCMechSC(intIndex))), 3)
                End If
                ' dblEvapCapacity is declared outside the loop. For a type other than lt or mt, it
                ' adds the previous bin's value, or 0 on the first bin.
                lstEvapCapacity.Add(dblEvapCapacity)
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calculate NetEER
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculateNetEER()
        Try
            lstNetEER.Clear()
            Dim dblResult As Double
            ' lstdblCompPow must be at least as long as lstEvapCapacity.
            For intIndex As Integer = 0 To lstEvapCapacity.Count - 1

                'To avoid divide by zero into Excel file that would not be generated
                If lstdblCompPow(intIndex) = 0 Then
                    lstNetEER.Add(0)
                Else
                    ' Example: a capacity of 560 over a power of 40 gives 14.000.
                    dblResult = Math.Round(lstEvapCapacity(intIndex) / lstdblCompPow(intIndex), 3)
                    lstNetEER.Add(dblResult)
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to calculate NetWEER
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CalculateNetWEER() As Double
        Dim dblResult As Double
        Try
            lstNetWEER.Clear()
            Dim dblNetWEER As Double = 0
            Dim dblTAC As Double
            ' lstIntBinHours must be at least as long as lstNetEER.
            For intIndex As Integer = 0 To lstNetEER.Count - 1

                'To avoid divide by zero into Excel file which would not be generated
                If lstNetEER(intIndex) = 0 Then
                    lstNetWEER.Add(0)
                Else
                    ' Example: 100 bin hours over an EER of 14 gives about 7.142857. Zero-EER bins
                    ' add 0 to both the list and the total.
                    dblTAC = lstIntBinHours(intIndex) / lstNetEER(intIndex)
                    dblNetWEER += dblTAC
                    lstNetWEER.Add(dblTAC)
                End If
            Next
            ' Returns the sum over all bins. It returns 0 if the list is empty or an exception
            ' occurs.
            dblResult = dblNetWEER
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Method to fill DewPtCondTemp 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillDewPtCondTemp()
        Try
            lstDblDewPtCondTemp.Clear()
            Dim dblResult As Double
            Dim dblResult_MechSC As Double
            ' One entry per element of dblTc. The MechSC list is not cleared here, so for MT
            ' repeated calls append to it.
            For intIndex As Integer = 0 To dblTc.Count - 1
                If strSystem.ToLower = "booster" Then
                    ' Booster uses the same CondIn value for every bin, independent of dblTc.
                    dblResult = CondIn

                ElseIf strSystem.ToLower = "dx" Then
                    dblResult = dblMinCond


                ElseIf strSystem.ToLower = "cascade" Or strSystem.ToLower = "cascadedx" Then
                    'TFS#4300 CO2 cascade cases are having condenser temperature = EvapTempMT (Mid point AddedAmbTD.)
                    If strRef = "R744" Then
                        ' Example: EvapTempMT = 20 and dblAmbTD = 10 give 30 for every bin.
                        dblResult = EvapTempMT + dblAmbTD
                    ElseIf strAppTempType.ToLower = "mt" And strRef = "R407A" Then
                        dblResult = CalcDewPtCondTemp(dblTc(intIndex), dblTe, strRef)
                    Else
                        'Default to min cond for LT and/or other refrigerants.
                        dblResult = dblMinCond
                    End If

                    'OBJ-1518 else condition was not applying min cond for rest of the cascade cases.
                Else
                    dblResult = CalcDewPtCondTemp(dblTc(intIndex), dblTe, strRef)
                End If

                lstDblDewPtCondTemp.Add(dblResult)

                'TFS#2264-Apply same dewpoint condensing temp to MechSCCondTemp
                If strAppTempType.ToLower = "mt" Then
                    'OBJ-3849 Adding min condensing condition for Cascade
                    If strSystem.ToLower = "cascade" Then
                        ' Only "cascade" is matched here. "cascadedx" MT goes to the iterative
                        ' calculation.
                        dblResult_MechSC = dblMinCond
                    Else
                        dblResult_MechSC = CalcDewPtCondTemp(dblTc(intIndex), dblTe, strRef)
                    End If
                    lstDblDewPtCondTempMechSC.Add(dblResult_MechSC)
                End If
            Next
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Method to get DewPtEvapTemp value
    ''' </summary>
    ''' <param name="dewPtCondTemp"></param>
    ''' <param name="midPtCondTemp"></param>
    ''' <param name="midPtEvapTemp"></param>
    ''' <param name="LiqScFlag"></param>
    ''' <param name="TLiqSC"></param>
    ''' <returns>DewPtEvapTemp value</returns>
    ''' <remarks></remarks>
    Public Function CalcDewPtEvapTemp(ByVal dewPtCondTemp As Double, ByVal midPtCondTemp As Double, ByVal midPtEvapTemp As Double, ByVal LiqScFlag As String, ByVal TLiqSC As Double) As Double
        Dim dblResult As Double
        Try
            Dim dblDewPtLiqTemp As Double
            Dim dblDewPtLiqEnthalpy As Double
            'TFS#2195
            If LiqScFlag = "Liq" Then
                ' With "Liq", TLiqSC is used directly as the liquid temperature. Otherwise it is
                ' subtracted from the bubble point at the dew-point condensing pressure.
                dblDewPtLiqEnthalpy = (Math.Round(objclsrefprop.SaturationEnthalpy(TLiqSC, 1, strUnits), 2))
            Else
                Dim dblDewPtPressure As Double
                dblDewPtPressure = objclsrefprop.SaturationPressure(dewPtCondTemp, 2, strUnits, "A")
                dblDewPtLiqTemp = objclsrefprop.SaturationTemperature(dblDewPtPressure, 1, strUnits, "A")
                dblDewPtLiqEnthalpy = (Math.Round(objclsrefprop.SaturationEnthalpy(dblDewPtLiqTemp - TLiqSC, 1, strUnits), 2))
            End If
            ' The search starts 5 degrees above the target midpoint and only ever moves the guess
            ' down. A midpoint at or below the target plus 0.015 ends it, including an overshoot.
            Dim dblGuessEvapTemp As Double = midPtEvapTemp + 5
            Dim dblLoopKey As Double = 1
            While dblLoopKey >= 0.01
                ' The guess is rounded to a whole degree before the pressure lookup, using
                ' Math.Round's default round-half-to-even. So the pressure only changes in
                ' whole-degree steps while the guess moves by fractions.
                Dim dblPressureDP As Double = Math.Round(objclsrefprop.SaturationPressure(Math.Round(dblGuessEvapTemp), 2, strUnits, "A"), 2)
                Dim dblDewPtNewTemp As Double = Math.Round(objclsrefprop.T_pe(dblPressureDP, dblDewPtLiqEnthalpy), 2)
                ' The new midpoint is the average of the guessed dew point and the outlet
                ' temperature at that pressure and liquid enthalpy.
                Dim dblNewMidPtCondTemp As Double = (dblGuessEvapTemp + dblDewPtNewTemp) / 2
                dblLoopKey = dblNewMidPtCondTemp - midPtEvapTemp
                If (dblLoopKey <= 0.015) Then
                    Exit While
                End If
                ' Example: for a target of -20 and a midpoint of -19, loopKey = 1, so the guess
                ' drops by 0.5.
                dblGuessEvapTemp = dblGuessEvapTemp - (dblLoopKey / 2)
            End While
            dblResult = dblGuessEvapTemp
            ' If an exception is thrown, it is passed on to the caller.
            Return dblResult
        Catch ex As Exception
            ex.ToString()
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Method to get DewPtCondTemp value
    ''' </summary>
    ''' <param name="midPtCondTemp"></param>
    ''' <param name="midPtEvapTemp"></param>
    ''' <param name="strRef"></param>
    ''' <returns>DewPtCondTemp value</returns>
    ''' <remarks></remarks>
    Private Function CalcDewPtCondTemp(ByVal midPtCondTemp As Double, ByVal midPtEvapTemp As Double, ByVal strRef As String) As Double
        Dim dblResult As Double
        Try
            ' The search starts 5 degrees above the target midpoint and only moves down. It stops
            ' once the computed midpoint is no more than 0.1 above the target.
            Dim dblGuessCondTemp As Double = midPtCondTemp + 5
            Dim strQuality As String = strRef
            Dim strLiqScFlag As String = ""
            Dim dblOut As Double = 1
            Dim dblBubblePtTemp As Double
            While dblOut > 0.1
                ' GetMidBubblePtTemp always works in unit code "E", regardless of strUnits.
                dblBubblePtTemp = GetMidBubblePtTemp(dblGuessCondTemp)
                dblOut = dblBubblePtTemp
                Dim dblNewMidPtCondTemp As Double = (dblGuessCondTemp + dblBubblePtTemp) / 2
                Dim intPrevCondTemp As Integer = CInt(Math.Truncate(dblNewMidPtCondTemp))
                dblOut = dblNewMidPtCondTemp - midPtCondTemp
                dblOut = dblOut
                If (dblOut <= 0.1) Then
                    Exit While
                End If
                ' Example: a target of 100, a guess of 105 and a bubble point of 99 give a
                ' midpoint of 102. The error is 2, so the next guess is 104.
                Dim dblNewCondTemp As Double = dblOut / 2
                dblGuessCondTemp = dblGuessCondTemp - dblNewCondTemp
            End While
            dblResult = dblBubblePtTemp
            ' The guessed dew-point temperature is returned, not the bubble point. An exception is
            ' passed on to the caller.
            dblResult = dblGuessCondTemp
        Catch ex As Exception
            ex.ToString()
            Throw
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Method to get MidBubblePtTemp value
    ''' </summary>
    ''' <param name="temp"></param>
    ''' <returns>MidBubblePtTemp value</returns>
    ''' <remarks></remarks>
    Private Function GetMidBubblePtTemp(ByVal temp As Double) As Double
        Dim dblResult As Double
        Try
            ' Fixed to "E" rather than strUnits, so temp must be in the units that code expects.
            Dim strUnit As String = "E"
            Dim dblSatPressure As Double = objclsrefprop.SaturationPressure(temp, 2, strUnit, "A")
            Dim dblSatTemp As Double = objclsrefprop.SaturationTemperature(dblSatPressure, 1, strUnit, "A")
            dblResult = dblSatTemp
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblResult
    End Function
    ''' <summary>
    ''' Desired return gas temp at evaporator
    ''' </summary>
    Private Property DesiredRG As Double
        Get
            Return dbldesiredRG
        End Get
        Set(ByVal value As Double)
            dbldesiredRG = value
        End Set
    End Property

    ''' <summary>
    ''' Compressor superHeat value
    ''' </summary>
    Private Property CompSuperHeat As Double
        Get
            Return dblCompSuperHeat
        End Get
        Set(ByVal value As Double)
            dblCompSuperHeat = value
        End Set
    End Property

    ''' <summary>
    ''' Evaporator superHeat Value
    ''' </summary>
    Private Property EvapSuperHeat As Double
        Get
            Return dbleevapSuperHeat
        End Get
        Set(ByVal value As Double)
            dbleevapSuperHeat = value
        End Set
    End Property

    ''' <summary>
    ''' Suction Pressure of compressor
    ''' </summary>
    Private Property SuctionPressure As Double
        Get
            Return dblsuctionPressure
        End Get
        Set(ByVal value As Double)
            dblsuctionPressure = value
        End Set
    End Property

    ''' <summary>
    ''' Desired enthalpy of return gas
    ''' </summary>
    Private Property DesiredEnthalpyRG As Double
        Get
            Return dblDesiredEnthalpyRG
        End Get
        Set(ByVal value As Double)
            dblDesiredEnthalpyRG = value
        End Set
    End Property

    ''' <summary>
    ''' Enthalpy at SuperHeat
    ''' </summary>
    Private Property EnthalpySH As Double
        Get
            Return dblEnthalpySH
        End Get
        Set(ByVal value As Double)
            dblEnthalpySH = value
        End Set
    End Property
    ''' <summary>
    ''' Enthalpy at Superheat for LT
    ''' </summary>
    Private Property EnthalpySH_LT As Double
        Get
            Return dblEnthalpySH_LT
        End Get
        Set(ByVal value As Double)
            dblEnthalpySH_LT = value
        End Set
    End Property

    ''' <summary>
    ''' Desired Specific volume
    ''' </summary>
    Private Property DesiredSpVolume As Double
        Get
            Return dblDesiredSpVolume
        End Get
        Set(ByVal value As Double)
            dblDesiredSpVolume = value
        End Set
    End Property

    ''' <summary>
    ''' Total NetWEER value
    ''' </summary>
    Private Property TotalNetWEER As Double
        Get
            Return dblTotalNetWEER
        End Get
        Set(ByVal value As Double)
            dblTotalNetWEER = value
        End Set
    End Property

    ''' <summary>
    ''' Total NetWEER value for CO2
    ''' </summary>
    Private Property TotalNetWEER_CO2 As Double
        Get
            Return dblTotalNetWEER_CO2
        End Get
        Set(ByVal value As Double)
            dblTotalNetWEER_CO2 = value
        End Set
    End Property

    ''' <summary>
    ''' ACOP value
    ''' </summary>
    Private Property ACOP As Double
        Get
            Return dblACOP
        End Get
        Set(ByVal value As Double)
            dblACOP = value
        End Set
    End Property

    ''' <summary>
    ''' ACOP value for CO2
    ''' </summary>
    Private Property ACOP_CO2 As Double
        Get
            Return dblACOP_CO2
        End Get
        Set(ByVal value As Double)
            dblACOP_CO2 = value
        End Set
    End Property

    ''' <summary>
    ''' NetLT Power
    ''' </summary>
    Private Property NetLTPower_CO2 As Double
        Get
            Return dblNetLTPower_CO2
        End Get
        Set(ByVal value As Double)
            dblNetLTPower_CO2 = value
        End Set
    End Property

    ''' <summary>
    ''' LT Load
    ''' </summary>
    Private Property LTLoad As Double
        Get
            Return dblLTLoad
        End Get
        Set(ByVal value As Double)
            dblLTLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Net LT Power
    ''' </summary>
    Private Property NetLTPower As Double
        Get
            Return dblNetLTPower
        End Get
        Set(ByVal value As Double)
            dblNetLTPower = value
        End Set
    End Property

    ''' <summary>
    ''' Var Holding value of Fan Pump power
    ''' </summary>
    ''' <remarks></remarks>
    Private Property FanPumpPower As Double
        Get
            Return dblFanPumpPower
        End Get
        Set(ByVal value As Double)
            dblFanPumpPower = value
        End Set
    End Property

    ''' <summary>
    ''' Var Holding Annual LT Power
    ''' </summary>
    ''' <remarks></remarks>
    Private Property AnnualLTPower As Double
        Get
            Return dblAnnualPwrLT
        End Get
        Set(ByVal value As Double)
            dblAnnualPwrLT = value
        End Set
    End Property

    ''' <summary>
    ''' MT Load
    ''' </summary>
    Private Property MTLoad As Double
        Get
            Return dblMTLoad
        End Get
        Set(ByVal value As Double)
            dblMTLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Mechanical Subcooling
    ''' </summary>
    Private Property MechanicalSubcool As Double
        Get
            Return dblMechanicalSubcool
        End Get
        Set(ByVal value As Double)
            dblMechanicalSubcool = value
        End Set
    End Property
    ''' <summary>
    ''' Total Econ Load
    ''' </summary>
    Private Property TotalEconLoad As Double
        Get
            Return dblTotalEconLoad
        End Get
        Set(ByVal value As Double)
            dblTotalEconLoad = value
        End Set
    End Property

    ''' <summary>
    ''' Total MT weight
    ''' </summary>
    Private Property TotalMTWeight As Double
        Get
            Return dblTotalMTWeight
        End Get
        Set(ByVal value As Double)
            dblTotalMTWeight = value
        End Set
    End Property
    ''' <summary>
    ''' Percentage subcooled
    ''' </summary>
    Private Property PercentageSubcool As Double
        Get
            Return dblPercentageSubcool
        End Get
        Set(ByVal value As Double)
            dblPercentageSubcool = value
        End Set
    End Property

    ''' <summary>
    ''' Adjusted power for VI
    ''' </summary>
    Private Property AdjustedPowerForVI As Double
        Get
            Return dblAdjustedPowerForVI
        End Get
        Set(ByVal value As Double)
            dblAdjustedPowerForVI = value
        End Set
    End Property

    ''' <summary>
    ''' EvapTempMT property for calculating dewpointcondensing temp.
    ''' </summary>
    Private Property EvapTempMT As Double
        Get
            Return dblEvapTempMT
        End Get
        Set(ByVal value As Double)
            dblEvapTempMT = value
        End Set
    End Property

    ''' <summary>
    ''' DeltaT_MT property is used to calculate dewpointcondenser temp
    ''' </summary>
    Private Property DeltaT_MT As Double
        Get
            Return dblAmbTD_MT
        End Get
        Set(ByVal value As Double)
            dblAmbTD_MT = value
        End Set
    End Property

    ''' <summary>
    ''' FillDewPtCondTemp uses this as the dew-point condensing temperature for every bin of a
    ''' booster system.
    ''' </summary>
    Private Property CondIn As Double
        Get
            Return dblCondIn
        End Get
        Set(ByVal value As Double)
            dblCondIn = value
        End Set
    End Property
    ''' <summary>
    ''' Public method exposed to pass data required for calculation
    ''' </summary>
    ''' <param name="country">Country</param>
    ''' <param name="state">State</param>
    ''' <param name="city">City</param>
    ''' <param name="LTLoad">LT Load</param>
    ''' <param name="MTLoad">MT Load</param>
    ''' <param name="baseSysData">Base system data to be calculated</param>
    ''' <param name="caseOneSysData">case one system data to be calculated</param>
    ''' <param name="caseTwoSysData">case two system data to be calculated</param>
    ''' <param name="units">metric or standard unit</param>
    ''' <returns>array of annual power values of base, caseone and casetwo system</returns>
    ''' <remarks></remarks>
    Public Function PerformTACCalculations(ByVal country As String, ByVal state As String, ByVal city As String, _
            ByVal LTLoad As String, ByVal MTLoad As String, ByVal baseSysData As String, _
            ByVal caseOneSysData As String, ByVal caseTwoSysData As String, ByVal units As String) As String()

        'String array to hold annual power values of base, casse1 and case2
        Dim strArrAnnualPwr(6) As String

        Try
            ' Units are matched case-insensitively and stored in upper case for the property
            ' calls. Any other value throws, which is caught below, so the caller gets Nothing.
            If (units.ToLower = "e") Then
                strUnits = "E"
            ElseIf units.ToLower = "s" Then
                strUnits = "S"
            Else
                Throw New Exception("Unexpected unit value " + strUnits + ".")
            End If


            'Getting  Annual Power for all three system types
            strArrAnnualPwr(0) = GetBaseAnnualPowerLT(country, state, city, LTLoad, baseSysData)
            ' Each system is calculated LT then MT. The index pairs 0-1, 2-3 and 4-5 are base,
            ' case one and case two.
            strArrAnnualPwr(1) = GetBaseAnnualPowerMT(country, state, city, MTLoad, baseSysData)

            strArrAnnualPwr(2) = GetBaseAnnualPowerLT(country, state, city, LTLoad, caseOneSysData)
            strArrAnnualPwr(3) = GetBaseAnnualPowerMT(country, state, city, MTLoad, caseOneSysData)

            strArrAnnualPwr(4) = GetBaseAnnualPowerLT(country, state, city, LTLoad, caseTwoSysData)
            strArrAnnualPwr(5) = GetBaseAnnualPowerMT(country, state, city, MTLoad, caseTwoSysData)

            ' The array has seven slots (0 to 6). Slot 6 is never set and stays Nothing.
            Return strArrAnnualPwr

        Catch ex As Exception
            ex.ToString()
            ' An exception in any of the six calculations discards all results, and Nothing is
            ' returned instead of a partial array.
            Return Nothing
        End Try
    End Function
End Class
