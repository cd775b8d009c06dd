' Computes the annual compressor energy, CO2 figures and a per-bin power value for the
' low-temperature (LT) and medium-temperature (MT) sides of booster and related refrigeration
' systems. The two GetBaseAnnualPower functions parse a pipe-delimited system record and pass it
' to a calculator. The calculator copies its inputs into class-level fields, loads ambient
' temperature bins, and runs 18 bins of refprop-based calculations. It returns the results as a
' "~:~"-joined string. The steps share class fields and lists, so order matters: bin hours are
' loaded first, the LT calculation fills values that the MT calculation reads, and
' Fill_BoosterCalMTh2a must run before Fill_BoosterCalMTh2a_tmp.
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Web


Partial Public Class clsTACLogic


    ''' <summary>
    ''' Builds the LT annual power string from a pipe-delimited system record. Index 0 is the system
    ''' type and index 1 the refrigerant. The numeric fields go up to index 29, and a blank field
    ''' becomes 0. Non-"Booster" records go to CalcGraphParameters.
    ''' </summary>
    Private Function GetBaseAnnualPowerLT(ByVal Country As String, ByVal State As String, ByVal City As String, ByVal designLoad As String, ByVal strBaseSysData As String) As String
        Try
            Dim BaseAnnualPower As String = ""
            Dim arrBaseSysData As String()
            Dim dblBaseDesignLoad As Double, dblBaseTe As Double, dblTc As Double, dblBaseDeltaT As Double, dblBaseSC As Double
            Dim dblBaseRG As Double, dblBaseNonUsefulSH As Double, dblBaseFlashTankP As Double, dblBasePumpPwr As Double
            Dim dblBaseESH As Double, dblLeakRate As Double, dblRefCharge As Double, dblBaseEGF As Double, dblBaseCondfanPwr As Double
            Dim strBaseRefrigerant As String, strBaseSystemType As String

            arrBaseSysData = strBaseSysData.Split(New [Char]() {"|"c})
            strBaseSystemType = arrBaseSysData(0)
            strBaseRefrigerant = arrBaseSysData(1)
            If designLoad = "" Then dblBaseDesignLoad = 0 Else dblBaseDesignLoad = Convert.ToDouble(designLoad)
            ' These tests compare in lower case, so any casing of "booster" sets EvapTempMT and
            ' CondIn from field 13. The later branch on strBaseSystemType compares exact-case
            ' "Booster".
            If arrBaseSysData(0).ToLower = "cascade" Or arrBaseSysData(0).ToLower = "booster" Or arrBaseSysData(0).ToLower = "cascadedx" Then
                EvapTempMT = Convert.ToDouble(arrBaseSysData(13))
                CondIn = Convert.ToDouble(arrBaseSysData(13))
            End If
            If arrBaseSysData(0).ToLower = "secondary" Then
                DeltaT_MT = Convert.ToDouble(arrBaseSysData(14))
            ElseIf arrBaseSysData(0).ToLower = "booster" Then
                DeltaT_MT = 0
            End If
            If arrBaseSysData(2) = "" Then dblBaseTe = 0 Else dblBaseTe = Convert.ToDouble(arrBaseSysData(2))
            ' Booster systems have no ambient temperature difference, so field 3 is ignored for
            ' them even when it is filled.
            If arrBaseSysData(3) = "" Then
                dblBaseDeltaT = 0
            ElseIf arrBaseSysData(0).ToLower = "booster" Then
                dblBaseDeltaT = 0
            Else
                dblBaseDeltaT = Convert.ToDouble(arrBaseSysData(3))
            End If
            If arrBaseSysData(4) = "" Then dblTc = 0 Else dblTc = Convert.ToDouble(arrBaseSysData(4))
            If arrBaseSysData(5) = "" Then dblBaseRG = 0 Else dblBaseRG = Convert.ToDouble(arrBaseSysData(5))
            If arrBaseSysData(6) = "" Then dblBaseSC = 0 Else dblBaseSC = Convert.ToDouble(arrBaseSysData(6))
            If arrBaseSysData(7) = "" Then dblBaseESH = 0 Else dblBaseESH = Convert.ToDouble(arrBaseSysData(7))
            If arrBaseSysData(9) = "" Then dblLeakRate = 0 Else dblLeakRate = Convert.ToDouble(arrBaseSysData(9))
            If arrBaseSysData(8) = "" Then dblRefCharge = 0 Else dblRefCharge = Convert.ToDouble(arrBaseSysData(8))
            If arrBaseSysData(9) = "" Then dblBaseCondfanPwr = 0 Else dblBaseCondfanPwr = Convert.ToDouble(arrBaseSysData(9))
            If arrBaseSysData(10) = "" Then dblBasePumpPwr = 0 Else dblBasePumpPwr = Convert.ToDouble(arrBaseSysData(10))
            If arrBaseSysData(21) = "" Then dblBaseEGF = 0 Else dblBaseEGF = Convert.ToDouble(arrBaseSysData(21))
            If arrBaseSysData(24) = "" Then dblBaseNonUsefulSH = 0 Else dblBaseNonUsefulSH = Convert.ToDouble(arrBaseSysData(24))
            If arrBaseSysData(29) = "" Then dblBaseFlashTankP = 0 Else dblBaseFlashTankP = Convert.ToDouble(arrBaseSysData(29))

            ' The three zeros fill the subcritical, transcritical and gas cooler parameters. Only
            ' the MT path of CalcGraphParameters_Booster reads these.
            If strBaseSystemType = "Booster" Then
                BaseAnnualPower = CalcGraphParameters_Booster(Country, City, State, dblBaseDesignLoad, strBaseSystemType, strBaseRefrigerant, "LT", dblBaseTe, dblTc, dblBaseDeltaT, dblBaseSC, dblBaseRG, dblBaseESH, dblLeakRate, dblRefCharge, dblBaseEGF, dblBaseCondfanPwr, dblBasePumpPwr, dblBaseNonUsefulSH, 0, 0, 0, dblBaseFlashTankP)
            Else
                BaseAnnualPower = CalcGraphParameters(Country, City, State, dblBaseDesignLoad, strBaseSystemType, strBaseRefrigerant, "LT", dblBaseTe, dblTc, dblBaseDeltaT, dblBaseSC, dblBaseRG, dblBaseESH, dblLeakRate, dblRefCharge, dblBaseEGF, dblBaseCondfanPwr, dblBasePumpPwr)
            End If

            Return BaseAnnualPower
        Catch ex As Exception
            ex.ToString()
            ' Any failure returns Nothing, including a record with fewer than 30 fields
            ' (IndexOutOfRangeException).
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' MT counterpart of GetBaseAnnualPowerLT. It reads the app temperature type from field 12 and
    ''' the MT inputs from fields 13 to 29. Blank fields become 0.
    ''' </summary>
    Private Function GetBaseAnnualPowerMT(ByVal Country As String, ByVal State As String, ByVal City As String, ByVal designLoad As String, ByVal strBaseSysData As String) As String
        Try
            Dim BaseAnnualPower As String = ""
            Dim arrBaseSysData As String()
            Dim dblBaseDesignLoad As Double, dblBaseTe As Double, dblTc As Double, dblBaseDeltaT As Double, dblBaseSC As Double
            Dim dblBaseRG As Double, dblBaseNonUsefulSH As Double, dblBaseVolume As Double, dblBaseVoltage As Double, dblBaseAmp As Double
            Dim dblLeakRate As Double, dblRefCharge As Double, dblBaseCondfanPwr As Double
            Dim strBaseSystemType As String
            Dim strBaseAppTempType As String
            Dim dblBaseSuctionP As Double, dblBaseSuctionP_MT As Double, dblBaseIFlash As Double
            Dim dblBasePumpPwr As Double

            arrBaseSysData = strBaseSysData.Split(New [Char]() {"|"c})
            strBaseSystemType = arrBaseSysData(0)
            strBaseAppTempType = arrBaseSysData(12)

            If designLoad = "" Then dblBaseDesignLoad = 0 Else dblBaseDesignLoad = Convert.ToDouble(designLoad)
            If arrBaseSysData(13) = "" Then dblBaseSuctionP = 0 Else dblBaseSuctionP = Convert.ToDouble(arrBaseSysData(13))
            If arrBaseSysData(14) = "" Then dblBaseTe = 0 Else dblBaseTe = Convert.ToDouble(arrBaseSysData(14))
            If arrBaseSysData(15) = "" Then dblBaseSC = 0 Else dblBaseSC = Convert.ToDouble(arrBaseSysData(15))
            ' Fields 16 and 17 also accept "default" (any case), which is treated the same as
            ' blank and gives 0.
            If arrBaseSysData(16) = "" Or arrBaseSysData(16).ToLower = "default" Then dblBaseRG = 0 Else dblBaseRG = Convert.ToDouble(arrBaseSysData(16))
            If arrBaseSysData(17) = "" Or arrBaseSysData(17).ToLower = "default" Then dblTc = 0 Else dblTc = Convert.ToDouble(arrBaseSysData(17))
            If arrBaseSysData(18) = "" Then dblBaseVoltage = 0 Else dblBaseVoltage = Convert.ToDouble(arrBaseSysData(18))
            If arrBaseSysData(19) = "" Then dblBaseAmp = 0 Else dblBaseAmp = Convert.ToDouble(arrBaseSysData(19))
            If arrBaseSysData(20) = "" Then dblBaseVolume = 0 Else dblBaseVolume = Convert.ToDouble(arrBaseSysData(20))
            If arrBaseSysData(21) = "" Then dblBaseDeltaT = 0 Else dblBaseDeltaT = Convert.ToDouble(arrBaseSysData(21))
            If arrBaseSysData(22) = "" Then dblLeakRate = 0 Else dblLeakRate = Convert.ToDouble(arrBaseSysData(22))
            If arrBaseSysData(23) = "" Then dblRefCharge = 0 Else dblRefCharge = Convert.ToDouble(arrBaseSysData(23))
            If arrBaseSysData(27) = "" Then dblBaseCondfanPwr = 0 Else dblBaseCondfanPwr = Convert.ToDouble(arrBaseSysData(27))
            If arrBaseSysData(25) = "" Then dblBaseSuctionP_MT = 0 Else dblBaseSuctionP_MT = Convert.ToDouble(arrBaseSysData(25))
            If arrBaseSysData(26) = "" Then dblBaseIFlash = 0 Else dblBaseIFlash = Convert.ToDouble(arrBaseSysData(26))
            If arrBaseSysData(28) = "" Then dblBasePumpPwr = 0 Else dblBasePumpPwr = Convert.ToDouble(arrBaseSysData(28))
            If arrBaseSysData(29) = "" Then dblBaseNonUsefulSH = 0 Else dblBaseNonUsefulSH = Convert.ToDouble(arrBaseSysData(29))

            If strBaseSystemType = "Booster" Then
                ' dblTe is the shared class field. It is set here from field 2 because
                ' CalcGraphParameters_Booster assigns dblTe only on the LT path, so the MT
                ' calculation keeps this value.
                If arrBaseSysData(2) = "" Then dblTe = 0 Else dblTe = Convert.ToDouble(arrBaseSysData(2))
                BaseAnnualPower = CalcGraphParameters_Booster(Country, City, State, dblBaseDesignLoad, strBaseSystemType, strBaseAppTempType, "MT", dblBaseSuctionP, dblBaseSC, dblBaseTe, dblTc, dblBaseRG, dblBaseVoltage, dblBaseAmp, dblBaseVolume, dblBaseDeltaT, dblLeakRate, dblRefCharge, dblBaseCondfanPwr, dblBaseSuctionP_MT, dblBaseIFlash, dblBasePumpPwr, dblBaseNonUsefulSH)
            Else
                BaseAnnualPower = CalcGraphParameters(Country, City, State, dblBaseDesignLoad, strBaseSystemType, strBaseAppTempType, "MT", dblBaseSuctionP, dblBaseSC, dblBaseTe, dblTc, dblBaseRG, dblBaseVoltage, dblBaseAmp, dblBaseVolume, dblBaseDeltaT, dblLeakRate, dblRefCharge)
            End If
            Return BaseAnnualPower
        Catch ex As Exception
            ex.ToString()
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Copies its inputs into class fields, loads bin hours and compressor data, and runs the LT or
    ''' MT booster calculation. It returns "annualEnergy~:~CO2Leakage~:~CO2Power~:~peakPower", each
    ''' value rounded to a whole number. It returns Nothing when refprop initialisation does not
    ''' report "success" or when an exception occurs.
    ''' </summary>
    Private Function CalcGraphParameters_Booster(ByVal _strCountry As String, ByVal _strCity As String, _
                                         ByVal _strState As String, ByVal _dblDesignLoad As Double, _
                                         ByVal _strSystem As String, _
                                         ByVal _strRef As String, ByVal _strAppTemp As String,
                                         ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double,
                                         ByVal _Subcooling As Double, ByVal _sprHeat As Double,
                                         ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double,
                                         ByVal _egf As Double, ByVal _condFanPwr As Double, ByVal _pumpPwr As Double, ByVal _NonUsefulSH As Double, ByVal _SubCritical As Double, ByVal _TransCritical As Double,
                                         ByVal _GasCooler As Double, ByVal _FlashTankP As Double) As String
        Try
            Dim strError As String = "", strGraphParams As String = ""
            ' These assignments are the shared state that the Fill_* functions read, so they must
            ' all be set before those functions are called.
            strCountry = _strCountry
            strCity = _strCity
            dblDesignLoad = _dblDesignLoad
            strSystem = _strSystem
            strRef = _strRef
            strAppTempType = _strAppTemp
            dblMinCond = _MinCondTemp
            dblSubCritical = _SubCritical
            dblTransCritical = _TransCritical
            dblGasCooler = _GasCooler
            dblFlashTankP = _FlashTankP
            ' EvapTempMT is set by GetBaseAnnualPowerLT for cascade, booster and cascadedx
            ' records. Otherwise it keeps whatever value it held before.
            dblTe_MT = EvapTempMT

            ' For booster systems the ambient TD is zeroed. Te and the non-useful superheat are
            ' stored separately for LT and MT, and the MT path leaves dblTe untouched.
            If strSystem.ToLower = "booster" Then
                dblAmbTD = 0
                If strAppTempType.ToLower = "lt" Then
                    dblTe = _Te
                    dblNonUsefulSH_LT = _NonUsefulSH
                ElseIf strAppTempType.ToLower = "mt" Then
                    dblNonUsefulSH_MT = _NonUsefulSH
                End If
            Else
                dblTe = _Te
                dblAmbTD = _dblDeltaT
            End If
            dblSC = _Subcooling
            strState = _strState
            CompSuperHeat = _sprHeat
            ' For DX-type systems the superheat parameter is used directly as the return gas
            ' value. Other systems add it to Te. For example, Te -20 plus superheat 30 gives 10.
            If strSystem.ToLower = "dx" Or strSystem.ToLower = "cascadedx" Then
                DesiredRG = _sprHeat
            Else
                DesiredRG = dblTe + CompSuperHeat
            End If
            dblRG = 65
            EvapSuperHeat = _usrevapSuperHeat

            ' Refprop reports its status through strError. Any status other than "success" skips
            ' the calculation, and the function then ends without a Return, which yields Nothing.
            objclsrefprop.InitializeRefProp(_strRef, strError)
            If strError.ToLower = "success" Then
                ' The bin lists must be filled first, because every Fill_* function indexes
                ' lstIntBinHours and lstIntMidPtCondTemp for bins 0 to 17.
                FillAmbient_BoosterBinHours()
                FillCompCap_PowerBooster()

                Dim tmpBaseAnnualPower As Double
                ' If the temperature type is neither "lt" nor "mt", tmpBaseAnnualPower stays 0 and
                ' the output reports 0 energy.
                If strAppTempType.ToLower = "lt" Then
                    tmpBaseAnnualPower = Fill_BoosterCalLTPower()
                ElseIf strAppTempType.ToLower = "mt" Then
                    Fill_BoosterCalMTh2a()
                    tmpBaseAnnualPower = Fill_BoosterCalMTh2a_tmp()
                End If

                Dim tmpEGFpower As Double
                Dim tmpTotalCO2Leakage As Double = GetTotalCO2Leakage(strSystem, _leakRate, _refCharge)

                tmpEGFpower = CalculateCO2Power(tmpBaseAnnualPower)

                ' For example, 1234.6, 45.2, 67.4 and 8.9 produce "1234.6" → "1235~:~45~:~67~:~9".
                ' tmpPeakPwr_Booster is the value left by the last bin of the Fill_* loop.
                strGraphParams = Math.Round(tmpBaseAnnualPower, 0) & "~:~" & Math.Round(tmpTotalCO2Leakage, 0) & "~:~" & Math.Round(tmpEGFpower, 0) & "~:~" & Math.Round(tmpPeakPwr_Booster, 0)

                ClearAllLists()

                Return strGraphParams
            End If
        Catch ex As Exception
            ex.ToString()
            ClearAllLists()
        End Try
    End Function
    ''' <summary>
    ''' Appends one entry per usable ambient bin column to lstIntMidPtCondTemp and lstIntBinHours,
    ''' and sets TotalBinHours. Values are read from row 0 of the location table.
    ''' </summary>
    Private Sub FillAmbient_BoosterBinHours()
        Dim dv As New Data.DataTable
        Dim dc As DataColumn
        Try
            ' Both branches make the same call, so country does not change the lookup.
            If strCountry = "USA" Then
                dv = GetDataTable(strCountry, strCity)
            Else
                dv = GetDataTable(strCountry, strCity)
            End If

            If Not IsNothing(dv) Then
                If dv.Rows.Count > 0 Then
                    For Each dc In dv.Columns
                        ' A column is kept when it ends in "Bin", does not start with "-", is not
                        ' the "120F Bin" column, and holds a value other than "0". Dropping
                        ' zero-hour bins keeps later divisions by bin hours off zero.
                        If dc.ColumnName.Trim().EndsWith("Bin") And Not dc.ColumnName.Trim().StartsWith("-") And Not dc.ColumnName.Trim().EndsWith("120F Bin") And dv.Rows(0)(dc).ToString().Trim() <> "0" Then
                            ' Trim removes any of the characters F, space, B, i and n from both
                            ' ends. For example, "85F Bin" with value "412" adds 85 and 412 to the
                            ' two lists.
                            lstIntMidPtCondTemp.Add(CInt(dc.ColumnName.Trim().Trim("F Bin".ToCharArray())))
                            lstIntBinHours.Add(CInt(dv.Rows(0)(dc).ToString()))
                        End If
                    Next
                End If
                ' This is read even when the table has no rows. In that case the row access
                ' throws, and the error is rethrown.
                TotalBinHours = CDbl(dv.Rows(0)("Total Hours").ToString())
            End If
        Catch ex As Exception
            ex.ToString()
            ' The exception is rethrown so that CalcGraphParameters_Booster's Catch clears the
            ' lists and returns Nothing.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Estimates compressor current draw. Suction and discharge pressures are converted to
    ''' saturation temperatures, and the ten RT_A coefficients of the matching Rating row are
    ''' evaluated. It returns 0 when no row matches, and also when an exception occurs, because the
    ''' empty Catch falls through to the default Double.
    ''' </summary>
    Public Function MOB_CalculateCurrentDraw(ByVal CompModelName As String, ByVal CompAppType As String, _strRef As String, _
                                         ByVal CompFrequency As String, ByVal CompTestedVolts As String, ByVal CompPhase As String, ByVal tmpSucInterP As Double, ByVal tmpDischargeInterP As Double) As Double
        Dim strError As String = ""
        Dim dtRating As New Data.DataTable
        Dim dblCompA() As Double = New Double(9) {}
        Dim dblTc As Double, tmpAmp As Double, tmpTe As Double
        Try

            Dim strFiling As String = ""
            objclsrefprop.InitializeRefProp(_strRef, strError)

            ' The suction pressure gives Te and the discharge pressure gives Tc. Both are rounded
            ' to 3 decimals before going into the polynomial.
            tmpTe = Math.Round(objclsrefprop.SaturationTemperature(tmpSucInterP, 2, "E", "G"), 3)
            dblTc = Math.Round(objclsrefprop.SaturationTemperature(tmpDischargeInterP, 2, "E", "G"), 3)

            ' Single quotes in each value are doubled so the literals stay intact. Every "R" is
            ' removed from the refrigerant, so "R404A" is matched as "404A".
            dtRating = GetSQLDataTable_CPID("Select * from Rating where RT_Model = '" & Replace(CompModelName, "'", "''") & "' and RT_Refrigerant = '" & _strRef.Replace("R", "").Replace("'", "''") & "' and RT_Application = '" & Replace(CompAppType, "'", "''") & "'and RT_TestedVolts = '" & Replace(CompTestedVolts, "'", "''") & "'and RT_Frequency = '" & Replace(CompFrequency, "'", "''") & "'and RT_Phase = '" & Replace(CompPhase, "'", "''") & "'")


            If dtRating.Rows.Count > 0 Then

                ' Copies RT_A0 to RT_A9 into dblCompA(0) to dblCompA(9). The outer row-count check
                ' means the inner checks always take the first branch.
                For i As Integer = 0 To 9
                    If Not dtRating Is Nothing Then
                        If dtRating.Rows.Count > 0 Then
                            dblCompA(i) = CDbl(dtRating.Rows(0)("RT_A" & i.ToString()).ToString())
                        Else
                            dblCompA(i) = 0
                        End If
                    Else
                        dblCompA(i) = 0
                    End If
                Next

                ' Ten-coefficient cubic in Te and Tc: A0 + A1·Te + A2·Tc + A3·Te² + A4·Te·Tc +
                ' A5·Tc² + A6·Te³ + A7·Tc·Te² + A8·Te·Tc² + A9·Tc³.
                tmpAmp = dblCompA(0) + dblCompA(1) * tmpTe + dblCompA(2) * dblTc + dblCompA(3) * Math.Pow(tmpTe, 2) + (dblCompA(4) * tmpTe * dblTc + dblCompA(5) * Math.Pow(dblTc, 2) + dblCompA(6) * Math.Pow(tmpTe, 3) + dblCompA(7) * dblTc * Math.Pow(tmpTe, 2) + dblCompA(8) * tmpTe * Math.Pow(dblTc, 2) + dblCompA(9) * Math.Pow(dblTc, 3))
                Return tmpAmp
            Else
                Return 0
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' LT booster energy. It derives one LT mass flow from the design load and the enthalpy change,
    ''' scales the rated subcritical power by actual over rated mass flow, and multiplies by the
    ''' hours in each of 18 bins. It also sets RG_desired, tmpAdjMdot, tmpSubPower, tmpMeLT and
    ''' lstMeLT_Booster, which Fill_BoosterCalMTh2a_tmp reads later.
    ''' </summary>
    Public Function Fill_BoosterCalLTPower() As Double
        Dim h1 As Double, h2 As Double, h4 As Double, hESH As Double, dblX As Double, dblUsefulLoad As Double
        Dim dblCompCapI As Double, dblPowerI As Double
        Dim dblTc_LT As Double, sum As Double
        Dim tmpOptimumPressure As Double
        Dim tmpTe_LT As Double
        Dim dblPe_LT As Double
        ' The flash-tank value is multiplied by 14.5 before it is used as a pressure in the
        ' refprop calls.
        Dim tmpFlashTankP As Double = dblFlashTankP * 14.5

        tmpTe_LT = Math.Round(objclsrefprop.SaturationTemperature(tmpFlashTankP, 2, strUnits, "A"), 3)
        h1 = Math.Round(objclsrefprop.SaturationEnthalpy(tmpTe_LT, 1, strUnits), 2)
        h2 = objclsrefprop.SaturationEnthalpy_Pressure(tmpFlashTankP, 2, strUnits, "A")

        Dim dblTc_LTa As Double = Math.Round(objclsrefprop.SaturationTemperature(tmpFlashTankP, 2, strUnits, "A"), 2)

        dblPe_LT = Math.Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2)
        ' The liquid enthalpy is taken at the flash-tank saturation temperature minus subcooling.
        h4 = Math.Round(objclsrefprop.SaturationEnthalpy(dblTc_LTa - dblSC, 1, strUnits), 2)
        hESH = Math.Round(objclsrefprop.SuperHeatEnthalpy(dblTe + EvapSuperHeat, dblPe_LT, strUnits, ""), 3)
        dblUsefulLoad = Math.Round(h1 - h4 + hESH, 2)

        ' From here the refprop object is initialised for R744, whatever refrigerant the caller
        ' passed, and it stays on R744 after this function returns.
        objclsrefprop.InitializeRefProp("R744", "")
        tmpOptimumPressure = objclsrefprop.T_pe(dblPe_LT, dblUsefulLoad)
        dblTc_LT = dblNonUsefulSH_LT
        ' For example, a T_pe result of 24.6 plus a non-useful superheat of 10 rounds to 35.
        RG_desired = Math.Round(tmpOptimumPressure + dblTc_LT)

        tmpAdjMdot = CalculateSubMdot(dblTe, dblTe_MT, dblTe + CompSuperHeat, RG_desired, 2, 1)
        tmpSubPower = CalculateSubPower(dblTe, dblTe_MT, dblTe + CompSuperHeat, RG_desired, 2, 1)

        Dim tmpMeLT_TestVal As Double = CalculateSubTotalMF(dblTe, dblTe_MT, dblTe + 36, Math.Round(tmpOptimumPressure) + dblNonUsefulSH_LT, 2, 1)
        ' Mass flow equals design load divided by the enthalpy rise. For example, 100000 / (190 −
        ' 90) = 1000.0.
        tmpMeLT = Math.Round(dblDesignLoad / (hESH - h4), 1)

        tmpMeLT_TestVal = (tmpMeLT_TestVal - tmpMeLT) / tmpMeLT * 100

        dblX = Math.Round(tmpOptimumPressure) + dblNonUsefulSH_LT - dblTe

        ' Assumes at least 18 bins were loaded. Each bin appends the same h4 and hESH, so tmpMeLT
        ' and the power are identical per bin, and only the bin hours differ.
        For i As Integer = 0 To 17
            lsth4a_Booster.Add(h4)
            lsthESH_Booster.Add(hESH)
            tmpMeLT = Math.Round(dblDesignLoad / (lsthESH_Booster(i) - lsth4a_Booster(i)), 1)
            lstMeLT_Booster.Add(tmpMeLT)
            ' Rated power is scaled by the ratio of required mass flow to rated mass flow. For
            ' example, 1000 / 1200 × 6000 = 5000.
            dblPowerI = Math.Round(tmpMeLT / tmpAdjMdot * tmpSubPower)
            dblCompCapI = dblPowerI * lstIntBinHours(i)
            ' Dividing the bin energy by the bin hours gives dblPowerI / 1000. The value is
            ' overwritten on each pass, so it ends holding bin 17's value.
            tmpPeakPwr_Booster = dblCompCapI / lstIntBinHours(i) / 1000

            sum = sum + dblCompCapI
        Next
        ' The summed power-hours are divided by 1,000,000 and kept to 3 decimals. For example,
        ' 5000 × 400 hours = 2,000,000, which gives 2.0.
        sum = Math.Round((sum / 1000) / 1000, 3)

        Return sum
    End Function
    ''' <summary>
    ''' MT energy using a fixed flash-tank pressure and fixed scaling constants. Per bin, the power
    ''' is mass flow / 1370 × 11962.41. The total is rounded to a whole number, not to 3 decimals.
    ''' </summary>
    Public Function Fill_BoosterCalMTPower() As Double

        Dim dblPe_MT As Double, dblCompCapI As Double, dblPowerI As Double, sum As Double, tmpMeLT As Double

        Dim tmpFlashTankP As Double = 580
        Dim dblTc_MTa As Double = Math.Round(objclsrefprop.SaturationTemperature(tmpFlashTankP, 2, strUnits, "A"), 2)

        dblPe_MT = Math.Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2)
        For i As Integer = 0 To 17
            lsth4a_Booster.Add(Math.Round(objclsrefprop.SaturationEnthalpy(dblTc_MTa - dblSC, 1, strUnits), 2))
            lsthESH_Booster.Add(Math.Round(objclsrefprop.SuperHeatEnthalpy(dblTe + CompSuperHeat, dblPe_MT, strUnits, ""), 3))
            tmpMeLT = Math.Round(dblDesignLoad / (lsthESH_Booster(i) - lsth4a_Booster(i)), 1)
            dblPowerI = Math.Round(tmpMeLT / 1370 * 11962.41)
            dblCompCapI = dblPowerI * lstIntBinHours(i)
            sum = sum + dblCompCapI
        Next
        sum = Math.Round((sum / 1000) / 1000)

        Return sum
    End Function
    ''' <summary>
    ''' Chooses each bin's condenser temperature difference. It also stores the MT enthalpies at the
    ''' design gas cooler outlet (lstMTh2_Booster) and at 100 (lstMTh2a_Booster), which
    ''' Fill_BoosterCalMTh2a_tmp reads at index 0. The return value is never assigned, so it is
    ''' always 0.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a() As Double
        lstOptimumPressure.Clear()
        lstCondDeltaT.Clear()
        Dim sum As Double
        tmpCriticalPressure = 1069.987
        For i As Integer = 0 To 17
            ' Uses the transcritical TD only when both midpoint + subcritical and midpoint +
            ' transcritical exceed 87.76. For example, midpoint 80 with sub 10 and trans 5 gives
            ' 90 and 85, so subcritical is chosen. Midpoint 85 gives 95 and 90, so transcritical
            ' is chosen.
            If lstIntMidPtCondTemp(i) + dblSubCritical > 87.76 Then
                If lstIntMidPtCondTemp(i) + dblTransCritical > 87.76 Then
                    lstCondDeltaT.Add(dblTransCritical)
                Else
                    lstCondDeltaT.Add(dblSubCritical)
                End If

            Else
                lstCondDeltaT.Add(dblSubCritical)
            End If
        Next
        ' The +32 and −32 cancel, so this is EvapSuperHeat × 9 / 5. For example, 10 gives 18.
        Dim tmpESH_MT As Double = EvapSuperHeat * 9 / 5 + 32 - 32
        Dim tmpEvapT_MT As Double = dblTe_MT + tmpESH_MT
        Dim tmpGC_MT As Double
        tmpMTGasCooler = dblGasCooler - dblSC
        tmpOptimumPressure = CalculateOptimalP(dblTe_MT, tmpMTGasCooler, tmpEvapT_MT, lstdblCompPow_Booster12, lstDblMassFlow_Booster12)

        lstOptimumPressure.Add(tmpOptimumPressure)
        ' Below tmpCriticalPressure the saturated enthalpy at the temperature is used. At or above
        ' it, the superheat enthalpy at that temperature and pressure is used.
        If lstOptimumPressure(0) < tmpCriticalPressure Then
            tmpGC_MT = Math.Round(objclsrefprop.SaturationEnthalpy(tmpMTGasCooler, 1, strUnits), 2)
        Else
            tmpGC_MT = Math.Round(objclsrefprop.SuperHeatEnthalpy(tmpMTGasCooler, lstOptimumPressure(0), strUnits, ""), 2)
        End If
        lstMTh2_Booster.Add(tmpGC_MT)

        tmpOptimumPressure = CalculateOptimalP(dblTe_MT, 100, tmpEvapT_MT, lstdblCompPow_Booster12, lstDblMassFlow_Booster12)

        lstOptimumPressure.Add(tmpOptimumPressure)
        If lstOptimumPressure(1) < tmpCriticalPressure Then
            tmpGC_MT = Math.Round(objclsrefprop.SaturationEnthalpy(100, 1, strUnits), 2)
        Else
            tmpGC_MT = Math.Round(objclsrefprop.SuperHeatEnthalpy(100, lstOptimumPressure(1), strUnits, ""), 2)
        End If
        lstMTh2a_Booster.Add(tmpGC_MT)
        Return sum
    End Function
    ''' <summary>
    ''' MT booster energy per bin. It mixes the flash-tank vapour, the MT evaporator outlet and the
    ''' LT compressor discharge to find the MT suction state. It then sets each bin's gas cooler
    ''' temperature and optimal pressure, and scales the transcritical rated power by the
    ''' intermediate mass flow, adding 6%. It depends on the LT results and on Fill_BoosterCalMTh2a
    ''' having run first.
    ''' </summary>
    Public Function Fill_BoosterCalMTh2a_tmp() As Double
        Dim sum1 As Double
        Dim tmpEvapT_MT As Double, h4_LT As Double
        Dim dblMeLT As Double, dblMTh2a As Double, dblMT_IntI As Double, dblNetEvap As Double, dblMTh2 As Double, h5 As Double, dblEvap_MT As Double, dblPe_LT As Double
        Dim dblEGF_MT As Double, tmpMT As Double, dblCompCapI As Double
        Dim tmpFlashTankP As Double = dblFlashTankP * 14.5
        tmpEvapT_MT = dblTe_MT + EvapSuperHeat * 9 / 5

        Dim tmpTc_LT_I As Double = Math.Round(objclsrefprop.SaturationTemperature(tmpFlashTankP, 2, strUnits, "A"), 3)
        h4_LT = Math.Round(objclsrefprop.SaturationEnthalpy(tmpTc_LT_I, 1, strUnits), 2)
        ' dblPressure4a holds the value returned by SaturationEnthalpy_Pressure at the flash-tank
        ' pressure. It is used as an enthalpy in the mass balances below.
        Dim dblPressure4a As Double = Math.Round(objclsrefprop.SaturationEnthalpy_Pressure(tmpFlashTankP, 2, strUnits, "A"), 2)
        dblPe_LT = Math.Round(objclsrefprop.SaturationPressure(dblTe, 2, strUnits, "A"), 2)
        Dim dblPe_MT As Double = objclsrefprop.SaturationPressure(dblTe_MT, 2, strUnits, "A")
        ' Clearing drops the two entries that Fill_BoosterCalMTh2a added, so that index i here
        ' lines up with the bin.
        lstOptimumPressure.Clear()
        For i As Integer = 0 To 17
            Dim dblPe_MT_I As Double = Math.Round(objclsrefprop.SaturationPressure(dblTe_MT, 2, strUnits, "A"), 2)
            Dim h4a_MT_I As Double = Math.Round(objclsrefprop.SuperHeatEnthalpy(tmpEvapT_MT, dblPe_MT_I, strUnits, ""), 2)
            ' MT evaporator mass flow is design load divided by the MT enthalpy rise. The inputs
            ' are the same on each pass, so the value is the same for every bin.
            dblMeLT = Math.Round(dblDesignLoad / (h4a_MT_I - h4_LT), 1)
            ' Intermediate (flash-tank) mass flow from an energy balance on the combined LT and MT
            ' liquid flows, using the h2a enthalpy at index 0.
            dblMT_IntI = Math.Round(((dblMeLT + lstMeLT_Booster(i)) * (h4_LT - dblPressure4a)) / (lstMTh2a_Booster(0) - dblPressure4a))
            dblMTh2a = Math.Round(dblMT_IntI - lstMeLT_Booster(i) - dblMeLT)
            dblMTh2 = dblPressure4a + dblMT_IntI / dblMTh2a * (lstMTh2_Booster(0) - lstMTh2a_Booster(0))
            Dim dblHIn As Double = Math.Round(objclsrefprop.SuperHeatEnthalpy(RG_desired, dblPe_LT, strUnits, ""), 2)
            Dim dblDeltaHIn As Double = dblHIn - h4_LT
            Dim dblDeltaMass As Double = tmpAdjMdot * dblDeltaHIn
            ' The LT compressor discharge temperature is estimated from the return gas temperature
            ' and the enthalpy gain times the adjusted LT mass flow. Its enthalpy at MT pressure
            ' is then rounded to a whole number.
            Dim dblConverged As Double = CalculateDLTEst(dblTe, dblTe_MT, RG_desired, 0, dblDeltaMass, tmpSubPower, 11)
            Dim dblH4_MT_Entering As Double = Math.Round(objclsrefprop.SuperHeatEnthalpy(dblConverged, dblPe_MT, strUnits, ""))
            ' Mass-weighted mix of the flash-tank vapour, the MT evaporator outlet and the LT
            ' discharge. tmpMeLT is the LT mass flow left by Fill_BoosterCalLTPower.
            h5 = (dblMTh2a * dblMTh2 + dblMeLT * h4a_MT_I + tmpMeLT * dblH4_MT_Entering) / dblMT_IntI
            Dim dblTe_LT As Double = Math.Round(objclsrefprop.T_pe(dblPe_MT_I, h5), 2)
            dblEvap_MT = dblTe_LT + dblNonUsefulSH_MT

            dblNetEvap = dblEvap_MT - dblTe_MT
            ' The gas cooler temperature never goes below dblMinCond. For example, midpoint 50 +
            ' TD 10 = 60 < 70 gives 70, and midpoint 90 + TD 5 gives 95.
            If lstIntMidPtCondTemp(i) + lstCondDeltaT(i) < dblMinCond Then
                tmpMTGasCooler = dblMinCond
            Else
                tmpMTGasCooler = lstIntMidPtCondTemp(i) + lstCondDeltaT(i)
            End If
            lstMTGasCooler_Booster.Add(tmpMTGasCooler)
            lstT2a_Booster.Add(tmpMTGasCooler - dblSC)

            tmpOptimumPressure = CalculateOptimalP(dblTe_MT, tmpMTGasCooler, tmpEvapT_MT, lstdblCompPow_Booster12, lstDblMassFlow_Booster12)
            lstOptimumPressure.Add(tmpOptimumPressure)
            ' The suction argument equals tmpEvapT_MT. Mass flow and power are kept per bin so the
            ' second loop can scale them.
            Dim dblMassFlow_Transz As Double = CalculateTransMdot(dblTe_MT, lstMTGasCooler_Booster(i), ((EvapSuperHeat * 9 / 5 + 32) - 32) + dblTe_MT, dblEvap_MT, 3, 1, 0)
            lstTransMdot_Booster.Add(dblMassFlow_Transz)
            Dim dblPower_Transz As Double = CalculateTransPower(dblTe_MT, lstMTGasCooler_Booster(i), ((EvapSuperHeat * 9 / 5 + 32) - 32) + dblTe_MT, dblEvap_MT, 3, 1, 0)
            lstTransPower_Booster.Add(dblPower_Transz)

        Next
        Dim dblMTTransLoaded As Double
        dblMTTransLoaded = CalculateTransLoaded(dblTe_MT, dblGasCooler, ((EvapSuperHeat * 9 / 5 + 32) - 32) + dblTe_MT, dblEvap_MT, 3, 1, 0)
        dblMTTransLoaded = (dblMTTransLoaded - dblMT_IntI) / dblMT_IntI * 100
        ' Second pass. The intermediate mass flow is recomputed with each bin's gas cooler outlet
        ' enthalpy, then used to scale the rated transcritical power. dblMeLT here is the value
        ' from the last pass of the first loop.
        For i As Integer = 0 To 17
            'MT Unit Compressor Power
            Dim dblMTh3 As Double
            If lstOptimumPressure(i) < tmpCriticalPressure Then
                dblMTh3 = Math.Round(objclsrefprop.SaturationEnthalpy(lstT2a_Booster(i), 1, strUnits), 2)
            Else
                dblMTh3 = Math.Round(objclsrefprop.SuperHeatEnthalpy(lstT2a_Booster(i), lstOptimumPressure(i), strUnits, ""), 2)
            End If
            ' lstMTh3_Booster(i) below reads the entry just added only when the list starts this
            ' loop empty.
            lstMTh3_Booster.Add(dblMTh3)
            dblMT_IntI = Math.Round(((dblMeLT + lstMeLT_Booster(i)) * (h4_LT - dblPressure4a)) / (lstMTh3_Booster(i) - dblPressure4a))
            tmpMT = dblMT_IntI / lstTransMdot_Booster(i) * lstTransPower_Booster(i)
            ' Adds 6% of the scaled power. For example, 5000 gives 300, and bin energy =
            ' round(5300 × hours).
            dblEGF_MT = Math.Round(tmpMT * 0.06, 2)
            dblCompCapI = Math.Round((tmpMT + dblEGF_MT) * lstIntBinHours(i))
            tmpPeakPwr_Booster = dblCompCapI / lstIntBinHours(i) / 1000
            sum1 = sum1 + dblCompCapI
        Next
        ' Like the LT result, the total is divided by 1,000,000 and kept to 3 decimals.
        sum1 = Math.Round((sum1 / 1000) / 1000, 3)
        Return sum1
    End Function


End Class
