' Computes annual power and related operating figures for an R744 booster refrigeration system,
' optionally with parallel compression, and returns them as one pipe-delimited label:value string.
' PerformTACCalculations_PSS prepares the property library and checks the coefficient inputs. It
' then runs an LT pass, an MT pass and, when parallel compression is on, a PC pass. Each pass
' reads one pipe-delimited system record by fixed field positions and hands the values to a
' calculation routine. The passes share results through instance fields rather than return values,
' so their call order matters. Failures inside a pass are reported through errorMessageCo2Booster
' and a Nothing result.
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports DataAccessLayer
Imports UIHelper


Partial Public Class clsPSSTACCalculation

#Region "Output as a string"

    ''' <summary>
    ''' Returns the result string, or "" when a coefficient list is empty or any pass left an error
    ''' message. It returns Nothing when an exception escapes, as with an unknown unit code. The LT
    ''' pass must run before the MT pass, because the LT pass is where this file sets EvapTempMT,
    ''' which the MT pass copies into dblTe_MT.
    ''' </summary>
    Public Function PerformTACCalculations_PSS(ByVal BaseInputs As String, ByVal LTCoefficientsData() As String, ByVal MTCoefficientsData() As String, ByVal MT_DefaultCoefficientsData() As String, ByVal BinHrs() As String, ByVal units As String, Optional ByVal OptimumPressure As Double = 0, Optional ByVal IsPC As Boolean = False, Optional ByVal PCCoefficientsData() As String = Nothing, Optional ByVal ByPassSH As Double = Nothing, Optional ByVal PCCrossOverPoint As Double = 30, Optional ByVal blnAdiabaticWeather As Boolean = Nothing) As String
        Dim strBaseResults_LT(2) As String
        Dim strBaseResults_MT(2) As String
        Dim Output As String

        Dim a_strBinData As New List(Of String)

        Try


            ' The property library is set to R744 with non-metric units before any pass, since the
            ' PC pass calls objPerfDll.T_Dew_ directly.
            objPerfDll.InitializeRefProps()
            objPerfDll.SetRefrigerant("R744")
            objPerfDll.MetricUnits = False


            ' Unit codes are case-insensitive. Any other value, such as "m", throws here; the
            ' outer Catch turns that into a Nothing return.
            If (units.ToLower() = "e") Then
                strUnits = "E"
            ElseIf (units.ToLower() = "s") Then
                strUnits = "S"
            Else
                Throw New Exception("Unexpected unit value " & units & ".")
            End If

            ' For a Double, comparing with Nothing compares with 0. The default of 0 therefore
            ' leaves the optimum pressure to be computed, while any non-zero value is stored and
            ' flagged as supplied.
            If OptimumPressure <> Nothing Then
                dblOptimumPressure = OptimumPressure
                OptimumPressureAsInput = True
            End If

            ' Set before the MT pass runs. CalcGraphParameters_BoosterPSS skips the MT power
            ' routines when this flag is on, so that pass then yields "0".
            If (IsPC = True AndAlso PCCoefficientsData.Length > 0) Then
                Me.isParallelCompressionEnabled = True
            End If


            ' Cleared first so that a message left by an earlier call cannot blank this call's
            ' output. Every pass writes here when it catches an exception.
            Me.errorMessageCo2Booster = ""

            ' The checks run in order and the first empty list decides the message. These cases
            ' return "" rather than Nothing.
            If LTCoefficientsData.Length <= 0 Then
                Me.errorMessageCo2Booster = "Select a Low Temperature Compressor."
                Return ""
            ElseIf MTCoefficientsData.Length <= 0 Then
                Me.errorMessageCo2Booster = "Select a Medium Temperature Compressor."
                Return ""
            ElseIf (IsPC = True AndAlso PCCoefficientsData.Length <= 0) Then
                Me.errorMessageCo2Booster = "Select a Parallel Compression Compressor."
                Return ""
            End If

            Me.blnAdiabaticWeather = blnAdiabaticWeather

            'MT Base case Power for the new refrigant for heat load calculation.
            strBaseResults_LT(0) = GetBaseAnnualPowerLT_PSS(BaseInputs, LTCoefficientsData, BinHrs)
            'Obtaining the base case power
            strBaseResults_LT(1) = GetBaseAnnualPowerMT_PSS(BaseInputs, MTCoefficientsData, MT_DefaultCoefficientsData, BinHrs, "std")

            ' ByPassSH and the crossover point are stored on the instance before the PC pass reads
            ' them. In this branch the MT Annual Power reported comes from the PC pass; the MT
            ' pass result in strBaseResults_LT(1) is not used.
            If (IsPC = True AndAlso PCCoefficientsData.Length > 0) Then
                ByPassCompSH = ByPassSH
                Me.PCCrossOverPoint = PCCrossOverPoint

                strBaseResults_MT(0) = GetBaseAnnualPowerPC_PSS(BaseInputs, PCCoefficientsData, MT_DefaultCoefficientsData, BinHrs)
                'pcLoad
                tmpTransLoadedForPC = Me.interstageFlashGasRatioPercentage

                ' Values are read from instance fields that the passes filled, so the string must
                ' be built after them. Compared with the non-PC branch, this variant reports
                ' tmpNewRGForPC in place of tmpNewRG and adds the PC fields. Fan power is rounded
                ' to 3 decimals.
                Output = "Optimal Gas Cooler P:" & dblOptimumPressure &
                        "|MT RG Calculated:" & tmpNewRGForPC & "|MT SH @ Compressor:" & tmpMTSuperheat & "|Sub Crit SH @ Compressor:" & tmpSubCriticalSH & "|% Loaded MT:" & tmpTransLoaded & "|% Loaded LT:" & tmpLTLoaded & "|LT Annual Power:" &
                        strBaseResults_LT(0) & "|MT Annual Power:" & strBaseResults_MT(0) & "|Annual Fan Power:" &
                        Math.Round(tmpAnnualCondFanPower, 3) & "|Bipass Massflow Ratio:" & dblBiPassRatio & "|Gas Cooler Flow Rate:" & MgcForHeatReclaim &
                        "|Heat Reclaim Annual Pump Power:" & HeatReclaimAnlPumpPower & "|%PC Loaded:" & tmpTransLoadedForPC & "|Mlte:" & Mlte & "|Mmte:" & Mmte & "|Mbp:" & Mbp & "|LT Wt. DLT:" & tmpLTWtDLT & "|MT Wt. DLT:" & MTWtDLT & "|GC HR MT:" & Q_gc &
                        "|PC Wt. DLT:" & PCWtDLT & "|GC HR PC:" & Q_gc_PC & "|PC HX Capacity:" & PCHXCapacity & "|HP Valve Inlet Temp:" & HPValveInletTemp

                ' A pass that caught an exception returns Nothing and sets the message. Blanking
                ' the output here lets the caller test for "" and then read
                ' errorMessageCo2Booster.
                If Me.errorMessageCo2Booster <> "" Then
                    Output = ""
                End If

                Return Output

            Else
                ' Without parallel compression, MT power comes from the MT pass stored in
                ' strBaseResults_LT(1), and no PC fields are added.
                Output = "Optimal Gas Cooler P:" & dblOptimumPressure &
                                "|MT RG Calculated:" & tmpNewRG & "|MT SH @ Compressor:" & tmpMTSuperheat & "|Sub Crit SH @ Compressor:" & tmpSubCriticalSH & "|% Loaded MT:" & tmpTransLoaded & "|% Loaded LT:" & tmpLTLoaded & "|LT Annual Power:" &
                                strBaseResults_LT(0) & "|MT Annual Power:" & strBaseResults_LT(1) & "|Annual Fan Power:" &
                                Math.Round(tmpAnnualCondFanPower, 3) & "|Bipass Massflow Ratio:" & dblBiPassRatio & "|Gas Cooler Flow Rate:" & MgcForHeatReclaim &
                                "|Heat Reclaim Annual Pump Power:" & HeatReclaimAnlPumpPower & "|Mlte:" & Mlte & "|Mmte:" & Mmte & "|Mbp:" & Mbp & "|LT Wt. DLT:" & tmpLTWtDLT & "|MT Wt. DLT:" & MTWtDLT & "|GC HR MT:" & Q_gc

                If Me.errorMessageCo2Booster <> "" Then
                    Output = ""
                End If

                Return Output
            End If

        Catch ex As Exception
            ' The exception text is discarded, and errorMessageCo2Booster is not updated here.
            ex.ToString()

            Return Nothing
        End Try

    End Function
#End Region


#Region "Annual Power Series LT"

    ''' <summary>
    ''' Reads the LT settings from the system record and runs the LT branch of
    ''' CalcGraphParameters_BoosterPSS. That branch also loads the bin lists and the LT
    ''' coefficients. The result is the rounded power as a string, or Nothing with
    ''' errorMessageCo2Booster set.
    ''' </summary>
    Public Function GetBaseAnnualPowerLT_PSS(ByVal strBaseInputSysData As String, ByVal strBaseCompressorCoeffData() As String, ByVal strBinHrs() As String) As String


        Dim strBaseInputSysDataArr() As String

        Dim dblCondInLT, dblDeltaT_LT, dblMinCondTemp, dblSubCooling, dblLiqPump, dblSprHeat, dblCondFanPwr As Double
        Dim dblPipe, dblNonUsefulSH, dblSurMassFlow, dblEvapSuperHeat, dblActLR, dblRefCharge, dblEGF As Double
        Dim strAppTemp, strBaseRef As String

        Dim strGCoutput As String = ""

        Try

            ' Fields up to index 32 are read, so the record needs at least 33 fields. A shorter
            ' record throws IndexOutOfRangeException, which the Catch handles.
            strBaseInputSysDataArr = strBaseInputSysData.Split("|")

            strBaseRef = strBaseInputSysDataArr(0)  'Refrigerant
            strAppTemp = strBaseInputSysDataArr(1)  'Application Temperature
            If strBaseInputSysDataArr(2) = "" Then dblCondInLT = 0 Else dblCondInLT = Convert.ToDouble(strBaseInputSysDataArr(2))    'Condensed Drain Temp:
            ' Delta T is forced to 0 when the field is empty or when field 0 reads "booster" in
            ' any letter case.
            If strBaseInputSysDataArr(3) = "" Then dblDeltaT_LT = 0 Else If strBaseInputSysDataArr(0).ToLower() = "booster" Then dblDeltaT_LT = 0 Else dblDeltaT_LT = Convert.ToDouble(strBaseInputSysDataArr(3)) 'Delta T
            If strBaseInputSysDataArr(4) = "" Then dblMinCondTemp = 0 Else dblMinCondTemp = Convert.ToDouble(strBaseInputSysDataArr(4))    'Minimum Condenser Temp:
            If strBaseInputSysDataArr(5) = "" Then dblSubCooling = 0 Else dblSubCooling = Convert.ToDouble(strBaseInputSysDataArr(5))    'Subcooling
            If strBaseInputSysDataArr(6) = "" Then dblLiqPump = 0 Else dblLiqPump = Convert.ToDouble(strBaseInputSysDataArr(6))    'LiquidPump
            If strBaseInputSysDataArr(7) = "" Then dblSprHeat = 0 Else dblSprHeat = Convert.ToDouble(strBaseInputSysDataArr(7))    'SuctionPiping

            If strBaseInputSysDataArr(11) = "" Then dblPipe = 0 Else dblPipe = Convert.ToDouble(strBaseInputSysDataArr(11)) 'PipeLoss

            If strBaseInputSysDataArr(8) = "" Then dblNonUsefulSH = 0 Else dblNonUsefulSH = Convert.ToDouble(strBaseInputSysDataArr(8)) 'Unuseful SH

            If strBaseInputSysDataArr(9) = "" Then dblSurMassFlow = 0 Else dblSurMassFlow = Convert.ToDouble(strBaseInputSysDataArr(9)) 'SurMassFlow
            If strBaseInputSysDataArr(10) = "" Then dblEvapSuperHeat = 0 Else dblEvapSuperHeat = Convert.ToDouble(strBaseInputSysDataArr(10)) 'EvapSuperHeat

            If strBaseInputSysDataArr(30) = "" Then dblRefCharge = 0 Else dblRefCharge = Convert.ToDouble(strBaseInputSysDataArr(30)) 'RefCharge

            EvapTempMT = Convert.ToDouble(strBaseInputSysDataArr(13)) 'EvapTemp

            CondIn = Convert.ToDouble(strBaseInputSysDataArr(13)) 'EvapTemp
            DeltaT_MT = 0

            If strBaseInputSysDataArr(21) = "" Then dblEGF = 0 Else dblEGF = Convert.ToDouble(strBaseInputSysDataArr(21)) 'EGF
            If strBaseInputSysDataArr(24) = "" Then dblCondFanPwr = 0 Else dblCondFanPwr = Convert.ToDouble(strBaseInputSysDataArr(24)) 'Condenser Fan Power
            If strBaseInputSysDataArr(29) = "" Then dblActLR = 0 Else dblActLR = Convert.ToDouble(strBaseInputSysDataArr(29)) 'Leak Rate

            ' A percentage becomes a fraction: "8" gives 0.08, and an empty field gives 0.06. The
            ' MT and PC passes reassign this same field from the same position.
            If strBaseInputSysDataArr(32) = "" Then dblCondPwrPercent = 0.06 Else dblCondPwrPercent = CDbl(strBaseInputSysDataArr(32)) / 100

            ' Arguments bind by position. dblRefCharge becomes _dblDesignLoad, strBaseRef becomes
            ' _strSystem, strAppTemp becomes _strRef, and "LT" selects the branch that loads the
            ' bins.
            strGCoutput = CalcGraphParameters_BoosterPSS(dblRefCharge, strBaseRef, strAppTemp, "LT", dblCondInLT, dblMinCondTemp, dblDeltaT_LT, dblLiqPump, dblSubCooling, dblSprHeat, dblPipe, dblNonUsefulSH, dblEGF, dblSurMassFlow, dblEvapSuperHeat, dblCondFanPwr, 0, 0, 0, dblActLR, strBinHrs, strBaseCompressorCoeffData, "std")


            Return strGCoutput

        Catch ex As Exception
            ex.ToString()
            ' Storing the message makes the caller blank its whole output, even though this method
            ' returns Nothing.
            Me.errorMessageCo2Booster = ex.Message

            Return Nothing
        End Try

    End Function

#End Region


#Region "Annual Power Series MT"
    ''' <summary>
    ''' The MT pass reads fields 12 to 32 of the record plus the first default-coefficient record.
    ''' functionType is forwarded unchanged to Fill_BoosterCalMTh2a_tmp.
    ''' </summary>
    Public Function GetBaseAnnualPowerMT_PSS(ByVal strBaseInputSysData As String, ByVal strBaseCompressorCoeffData() As String, ByVal strMT_DefaultCoefficientsData() As String, ByVal strBinHrs() As String, ByVal functionType As String) As String

        Dim strBaseInputSysDataArr() As String
        Dim dblCondInMT, dblDeltaT_MT, dblMinCondTemp, dblSubCooling, dblLiqPump, dblSprHeat As Double
        Dim dblNonUsefulSH, dblSurMassFlow, dblEvapSuperHeat, dblEGF, dblSC As Double
        Dim strBaseRef, strBaseCompressorData As String
        Dim dblPipeLoss, dblMidStageCurve, dblTransCritical, dblGasCooler, dblFlashTank, dblFlashTankP As Double

        Dim p As Integer
        Dim i As Integer
        Dim strGCoutputMT2 As String

        Try
            strBaseInputSysDataArr = strBaseInputSysData.Split("|")

            strBaseRef = strBaseInputSysDataArr(0)  'Refrigerant

            strBaseCompressorData = strBaseInputSysDataArr(12)
            If strBaseInputSysDataArr(13) = "" Then dblCondInMT = 0 Else dblCondInMT = Convert.ToDouble(strBaseInputSysDataArr(13))
            If strBaseInputSysDataArr(14) = "" Then dblDeltaT_MT = 0 Else dblDeltaT_MT = Convert.ToDouble(strBaseInputSysDataArr(14)) 'Delta T

            If strBaseInputSysDataArr(15) = "" Then dblMinCondTemp = 0 Else dblMinCondTemp = Convert.ToDouble(strBaseInputSysDataArr(15)) 'Minimum Condenser Temperature
            ' Empty or "default" in any case means 0. Or evaluates both sides, so the field must
            ' exist even when it is empty.
            If strBaseInputSysDataArr(16) = "" Or strBaseInputSysDataArr(16).ToLower() = "default" Then dblSubCooling = 0 Else dblSubCooling = Convert.ToDouble(strBaseInputSysDataArr(16)) 'Subcooling

            If strBaseInputSysDataArr(17) = "" Or strBaseInputSysDataArr(17).ToLower() = "default" Then dblLiqPump = 0 Else dblLiqPump = Convert.ToDouble(strBaseInputSysDataArr(17))  'LiquidPump

            If strBaseInputSysDataArr(18) = "" Then dblSprHeat = 0 Else dblSprHeat = Convert.ToDouble(strBaseInputSysDataArr(18))   'SuctionPiping

            If strBaseInputSysDataArr(19) = "" Then dblNonUsefulSH = 0 Else dblNonUsefulSH = Convert.ToDouble(strBaseInputSysDataArr(19)) 'Unuseful SH

            If strBaseInputSysDataArr(20) = "" Then dblSurMassFlow = 0 Else dblSurMassFlow = Convert.ToDouble(strBaseInputSysDataArr(20)) 'SurMassFlow
            If strBaseInputSysDataArr(21) = "" Then dblEvapSuperHeat = 0 Else dblEvapSuperHeat = Convert.ToDouble(strBaseInputSysDataArr(21)) 'EvapSuperHeat

            If strBaseInputSysDataArr(22) = "" Then dblSC = 0 Else dblSC = Convert.ToDouble(strBaseInputSysDataArr(22)) 'Subcritical
            If strBaseInputSysDataArr(23) = "" Then dblTransCritical = 0 Else dblTransCritical = Convert.ToDouble(strBaseInputSysDataArr(23)) 'Transcritical

            If strBaseInputSysDataArr(27) = "" Then dblPipeLoss = 0 Else dblPipeLoss = Convert.ToDouble(strBaseInputSysDataArr(27)) 'PipeLoss

            If strBaseInputSysDataArr(25) = "" Then dblMidStageCurve = 0 Else dblMidStageCurve = Convert.ToDouble(strBaseInputSysDataArr(25)) 'midstagecurve
            If strBaseInputSysDataArr(26) = "" Then dblFlashTank = 0 Else dblFlashTank = Convert.ToDouble(strBaseInputSysDataArr(26)) 'FlashTank
            If strBaseInputSysDataArr(28) = "" Then dblGasCooler = 0 Else dblGasCooler = Convert.ToDouble(strBaseInputSysDataArr(28)) 'GasCooler

            If strBaseInputSysDataArr(29) = "" Then dblFlashTankP = 0 Else dblFlashTankP = Convert.ToDouble(strBaseInputSysDataArr(29)) 'FlashTank

            ' The match is exact and case-sensitive. It replaces dblTe with field 2, and dblTe
            ' feeds DesiredRG for booster systems because the MT branch does not set dblTe itself.
            If strBaseRef = "Booster" Then
                If strBaseInputSysDataArr(2) = "" Then dblTe = 0 Else dblTe = Convert.ToDouble(strBaseInputSysDataArr(2)) 'dblTe
            End If

            If strBaseInputSysDataArr(31) = "" Then dblEGF = 0 Else dblEGF = Convert.ToDouble(strBaseInputSysDataArr(31)) 'EGF
            If strBaseInputSysDataArr(32) = "" Then dblCondPwrPercent = 0.06 Else dblCondPwrPercent = CDbl(strBaseInputSysDataArr(32)) / 100

            ' Fields 1 to 10 of the first default record go to the compressor power list, and
            ' fields 12 to 21 go to the mass flow list; field 11 is skipped. The record therefore
            ' needs at least 22 fields. This method appends to both lists without clearing them.
            For p = 1 To 10
                lstDblDefaultCompPow_BoosterMT.Add(strMT_DefaultCoefficientsData(0).Split("|")(p))
            Next


            For i = 12 To 21
                lstDblDefaultMassFlow_BoosterMT.Add(strMT_DefaultCoefficientsData(0).Split("|")(i))
            Next

            ' By position, dblEGF becomes _dblDesignLoad, strBaseRef becomes _strSystem,
            ' strBaseCompressorData becomes _strRef, and "MT" selects the MT branch.
            strGCoutputMT2 = CalcGraphParameters_BoosterPSS(dblEGF, strBaseRef, strBaseCompressorData, "MT", dblCondInMT, dblMinCondTemp, dblDeltaT_MT, dblLiqPump, dblSubCooling,
                                                        dblSprHeat, dblSurMassFlow, dblNonUsefulSH, dblEvapSuperHeat, dblSC, dblTransCritical, dblPipeLoss, dblMidStageCurve, dblFlashTank, dblGasCooler, dblFlashTankP, strBinHrs, strBaseCompressorCoeffData, functionType)

            Return strGCoutputMT2

        Catch ex As Exception
            ex.ToString()
            Me.errorMessageCo2Booster = ex.Message
            Return Nothing
        End Try

    End Function
#End Region


    ''' <summary>
    ''' The PC pass reads the same field layout as the MT pass, except that pipe loss is fixed at 0
    ''' and field 27 is ignored. Before calling the PC routine, it derives a dew temperature from
    ''' field 29.
    ''' </summary>
    Public Function GetBaseAnnualPowerPC_PSS(ByVal strBaseInputSysData As String, ByVal strPCCompressorCoeffData() As String, ByVal strMT_DefaultCoefficientsData() As String, ByVal strBinHrs() As String) As String

        Dim strBaseInputSysDataArr() As String
        Dim dblCondInMT, dblDeltaT_MT, dblMinCondTemp, dblSubCooling, dblLiqPump, dblSprHeat As Double
        Dim dblNonUsefulSH, dblSurMassFlow, dblEvapSuperHeat, dblEGF, dblSC As Double
        Dim strBaseRef, strBaseCompressorData As String
        Dim dblPipeLoss, dblMidStageCurve, dblTransCritical, dblGasCooler, dblFlashTank, dblFlashTankP As Double

        Dim strGCoutputMT As String
        Dim dblSubCoolingCO2Valve As Double


        Try

            strBaseInputSysDataArr = strBaseInputSysData.Split("|")

            strBaseRef = strBaseInputSysDataArr(0)  'Refrigerant

            strBaseCompressorData = strBaseInputSysDataArr(12)
            If strBaseInputSysDataArr(13) = "" Then dblCondInMT = 0 Else dblCondInMT = Convert.ToDouble(strBaseInputSysDataArr(13))
            If strBaseInputSysDataArr(14) = "" Then dblDeltaT_MT = 0 Else dblDeltaT_MT = Convert.ToDouble(strBaseInputSysDataArr(14)) 'Delta T

            If strBaseInputSysDataArr(15) = "" Then dblMinCondTemp = 0 Else dblMinCondTemp = Convert.ToDouble(strBaseInputSysDataArr(15)) 'Minimum Condenser Temperature
            If strBaseInputSysDataArr(16) = "" Or strBaseInputSysDataArr(16).ToLower() = "default" Then dblSubCooling = 0 Else dblSubCooling = Convert.ToDouble(strBaseInputSysDataArr(16)) 'Subcooling
            If strBaseInputSysDataArr(17) = "" Or strBaseInputSysDataArr(17).ToLower() = "default" Then dblLiqPump = 0 Else dblLiqPump = Convert.ToDouble(strBaseInputSysDataArr(17))  'LiquidPump

            If strBaseInputSysDataArr(18) = "" Then dblSprHeat = 0 Else dblSprHeat = Convert.ToDouble(strBaseInputSysDataArr(18))   'SuctionPiping
            If strBaseInputSysDataArr(19) = "" Then dblNonUsefulSH = 0 Else dblNonUsefulSH = Convert.ToDouble(strBaseInputSysDataArr(19)) 'Unuseful SH

            If strBaseInputSysDataArr(20) = "" Then dblSurMassFlow = 0 Else dblSurMassFlow = Convert.ToDouble(strBaseInputSysDataArr(20)) 'SurMassFlow
            If strBaseInputSysDataArr(21) = "" Then dblEvapSuperHeat = 0 Else dblEvapSuperHeat = Convert.ToDouble(strBaseInputSysDataArr(21)) 'EvapSuperHeat

            If strBaseInputSysDataArr(22) = "" Then dblSC = 0 Else dblSC = Convert.ToDouble(strBaseInputSysDataArr(22)) 'Subcritical
            If strBaseInputSysDataArr(23) = "" Then dblTransCritical = 0 Else dblTransCritical = Convert.ToDouble(strBaseInputSysDataArr(23)) 'Transcritical
            dblPipeLoss = 0

            If strBaseInputSysDataArr(25) = "" Then dblMidStageCurve = 0 Else dblMidStageCurve = Convert.ToDouble(strBaseInputSysDataArr(25)) 'midstagecurve
            If strBaseInputSysDataArr(26) = "" Then dblFlashTank = 0 Else dblFlashTank = Convert.ToDouble(strBaseInputSysDataArr(26)) 'FlashTank

            If strBaseInputSysDataArr(28) = "" Then dblGasCooler = 0 Else dblGasCooler = Convert.ToDouble(strBaseInputSysDataArr(28)) 'GasCooler

            If strBaseInputSysDataArr(29) = "" Then dblFlashTankP = 0 Else dblFlashTankP = Convert.ToDouble(strBaseInputSysDataArr(29)) 'FlashTank

            If strBaseRef = "Booster" Then
                If strBaseInputSysDataArr(2) = "" Then dblTe = 0 Else dblTe = Convert.ToDouble(strBaseInputSysDataArr(2)) 'dblTe
            End If

            ' The field 29 value is scaled by 14.5 before the dew lookup; for example, 30 becomes
            ' 435.
            dblSubCoolingCO2Valve = dblFlashTankP * 14.5

            ' Stored on the instance, rounded to 3 decimals, for use during the PC routine.
            dblTeForPCComp = Math.Round(objPerfDll.T_Dew_("R744", dblSubCoolingCO2Valve), 3) 'Dew Temp

            If strBaseInputSysDataArr(31) = "" Then dblEGF = 0 Else dblEGF = Convert.ToDouble(strBaseInputSysDataArr(31)) 'EGF
            If strBaseInputSysDataArr(32) = "" Then dblCondPwrPercent = 0.06 Else dblCondPwrPercent = CDbl(strBaseInputSysDataArr(32)) / 100

            ' A separate routine handles PC and takes no functionType. By position, "PC" lands in
            ' its fourth argument.
            strGCoutputMT = CalcGraphParameters_BoosterPSS_PC(dblEGF, strBaseRef, strBaseCompressorData, "PC", dblCondInMT, dblMinCondTemp, dblDeltaT_MT, dblLiqPump, dblSubCooling,
                                                        dblSprHeat, dblSurMassFlow, dblNonUsefulSH, dblEvapSuperHeat, dblSC, dblTransCritical, dblPipeLoss, dblMidStageCurve, dblFlashTank, dblGasCooler, dblFlashTankP, strBinHrs, strPCCompressorCoeffData)

            Return strGCoutputMT

        Catch ex As Exception
            ex.ToString()
            Me.errorMessageCo2Booster = ex.Message
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Copies the arguments into instance fields and sets temperature and superheat according to
    ''' the system type. It then runs the LT or MT power routines. The kilowatt result is returned
    ''' as a string rounded to 1 decimal. On an exception it stores the message, and the unassigned
    ''' function result comes back as Nothing.
    ''' </summary>
    Public Function CalcGraphParameters_BoosterPSS(ByVal _dblDesignLoad As Double, ByVal _strSystem As String, ByVal _strRef As String, ByVal _strAppTemp As String, ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double, ByVal _Subcooling As Double,
                                                           ByVal _sprHeat As Double, ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double, ByVal _egf As Double,
                                                           ByVal _condFanPwr As Double, ByVal _pumpPwr As Double, ByVal _NonUsefulSH As Double, ByVal _SubCritical As Double, ByVal _TransCritical As Double, ByVal _GasCooler As Double, ByVal _FlashTankP As Double, ByVal ArrBinHrs() As String, ByVal ArrBaseCompressorCoeffData() As String, ByVal functionType As String) As String

        Dim i As Integer
        Dim dblCurrKW As Double
        Dim strG_output As String


        Try

            strG_output = ""

            'These values are assigned to define application conditions for base cases
            dblDesignLoad = _dblDesignLoad
            strSystem = _strSystem
            strRef = _strRef
            strAppTempType = _strAppTemp
            dblMinCond = _MinCondTemp
            dblSubCritical = _SubCritical
            dblTransCritical = _TransCritical
            dblGasCooler = _GasCooler
            dblFlashTankP = _FlashTankP
            ' Holds whatever the LT pass last put in EvapTempMT.
            dblTe_MT = EvapTempMT


            ' For booster systems the ambient temperature difference is zero. The LT branch sets
            ' the LT design load, evaporator superheat and dblTe, while the MT branch sets only
            ' the unuseful superheat and keeps the earlier dblTe.
            If strSystem.ToLower() = "booster" Then
                dblAmbTD = 0

                If strAppTempType.ToLower() = "lt" Then
                    dblDesignLoadLT = dblDesignLoad
                    LTEvapSuperHeat = _usrevapSuperHeat
                    dblTe = _Te
                    dblNonUsefulSH_LT = _NonUsefulSH

                ElseIf strAppTempType.ToLower() = "mt" Then
                    dblNonUsefulSH_MT = _NonUsefulSH

                End If


            Else
                ' For any other system type, dblTe and the ambient temperature difference come
                ' straight from the arguments.
                dblTe = _Te
                dblAmbTD = _dblDeltaT

            End If

            dblSC = _Subcooling
            CompSuperHeat = _sprHeat


            ' DX and cascade DX systems take the suction piping value directly as DesiredRG. Other
            ' systems add it to dblTe; for example, dblTe of -25 with 10 gives -15.
            If strSystem.ToLower() = "dx" Or strSystem.ToLower() = "cascadedx" Then
                DesiredRG = _sprHeat
            Else
                DesiredRG = dblTe + CompSuperHeat
            End If
            ' Reset to 65 on every call, whichever branch follows.
            dblRG = 65

            'Evaporating Temperature and Superheat                    
            EvapSuperHeat = _usrevapSuperHeat

            If strAppTempType.ToLower() = "lt" Then
                ' Cleared first so that repeated LT passes do not add bins twice.
                lstIntMidPtCondTemp.Clear()
                lstIntBinHours.Clear()

                ' totBinCount holds the last index, not the count. For example, "10|20|30" gives 2
                ' with three bins. The hours row must have at least as many fields as the
                ' temperature row.
                totBinCount = (ArrBinHrs(0).Split("|").Length) - 1

                For i = 0 To (ArrBinHrs(0).Split("|").Length) - 1
                    lstIntMidPtCondTemp.Add(ArrBinHrs(0).Split("|")(i))
                    lstIntBinHours.Add(ArrBinHrs(1).Split("|")(i))
                Next
                LT_BaseCompressorCoeffData = ArrBaseCompressorCoeffData

            ElseIf strAppTempType.ToLower() = "mt" Then
                MT_BaseCompressorCoeffData = ArrBaseCompressorCoeffData
            End If


            ' Any application type other than lt or mt leaves dblCurrKW at 0, so the result is
            ' "0". An MT call with parallel compression on also returns "0".
            If strAppTempType.ToLower() = "lt" Then
                dblCurrKW = Fill_BoosterCalLTPower()
                ' Runs only after the LT power is taken.
                ClearAllLists()
            ElseIf strAppTempType.ToLower() = "mt" Then
                If Not isParallelCompressionEnabled Then
                    ' Fill_BoosterCalMTh2a runs before Fill_BoosterCalMTh2a_tmp, which produces
                    ' the MT power.
                    Fill_BoosterCalMTh2a()
                    dblCurrKW = Fill_BoosterCalMTh2a_tmp(functionType)
                End If
            End If

            ' Assigning to the function name sets the return value. The Double is converted to a
            ' String, so 152.46 becomes "152.5".
            CalcGraphParameters_BoosterPSS = Math.Round(dblCurrKW, 1)

        Catch ex As Exception
            ex.ToString()
            Me.errorMessageCo2Booster = ex.Message
        End Try

    End Function
    


End Class
