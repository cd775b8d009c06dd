' Computes the per-compressor values shown in the selector's compressor list: condenser heat
' rejection, subcooling capacities, annual EER and a modulation flag, and copies one list entry's
' fields into the next slot. CalcCHR hands refrigerant, temperatures and the class fields for flow
' rate, capacity, power and liquid temperature to clsCalcCondenserHeatRejection, so those fields
' must be filled for the current compressor first. GetCHRValue instead builds heat rejection
' directly from capacity, power and condensing temperature, less heat lost to the machine room.
' CalculateSubcoolingCapacity returns the mechanical subcooling capacity and also writes the
' condenser and natural capacities into class fields. Most of these methods catch any exception
' and return a fallback value, while GetCHRValue rethrows.
Imports System.Globalization.CultureInfo
Imports System.Data.SqlClient
Imports ProductSelector.clsConstants.enumSortOrder
Imports ProductSelector.clsConstants.enumSortOrderDirection
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports EnergyCalculator
Imports EnergyCalculator.PerformanceDLLCalls
Imports EnergyCalculator.PerformanceData
Imports EnergyCalculator.clsMechanicalSubcooling
Imports ProductSelector.clsCompressorSelector
Imports CommonUtility.ProjectInfo
Imports EnergyCalculator.clsCombinedcompressorPerfomance
Imports System.Math
Imports System.Data.OleDb


Partial Public Class clsCompressorSelector

    ''' <summary>
    ''' Condenser heat rejection is capacity plus compressor power in capacity units, less heat lost
    ''' to the machine room. Any exception is passed on to the caller.
    ''' </summary>
    Private Function GetCHRValue(ByVal CompCapacity As Double, ByVal CompPower As Double, ByVal Tc As Double) As Double
        ' Rethrows rather than returning a default, so a bad unit setting or failed conversion
        ' stops the caller's list build instead of showing a wrong value.
        Try
            Dim dblCHR_BTUHr As Double
            Dim dblBPT_Tc As Double
            Dim dblOilCooler As Double
            Dim dblContentHeatLoss_BTUHr As Double
            Dim dblContentHeatLoss As Double
            Dim dblTotalHeatRejection As Double
            Dim dblTotalCHR As Double
            ' Power is scaled into the capacity unit before adding: unchanged for watt capacities,
            ' by 0.85984 for other SI capacities and by 3.413 for IP. Format "0" rounds to a whole
            ' number before the implicit conversion back to Double. IP example: capacity 50000 and
            ' power 5000 give 50000 + 17065 = 67065.
            If (Unit = EnumUnit.SI) Then
                If (UUnitCapacity.ToLower.StartsWith("w")) Then
                    dblTotalHeatRejection = Format(CompCapacity + CompPower, "0")
                Else
                    dblTotalHeatRejection = Format(CompCapacity + CompPower * 0.85984, "0")
                End If
            Else
                dblTotalHeatRejection = Format(CompCapacity + CompPower * 3.413, "0")
            End If

            ' The polynomial below is fitted in Fahrenheit, so an SI condensing temperature is
            ' converted first; only the local Tc is changed.
            If Unit = EnumUnit.SI Then
                Dim dblTc As Object
                dblTc = Tc
                Tc = UnitConversion.UnitConvert(Tc, UConversion.Temp_C_F, 1)
            End If
            ' Quadratic factor for the share of power rejected through oil cooling. Example at Tc
            ' = 100 F: -1.704 + 0.561 + 1.314 = 0.171.
            dblBPT_Tc = (-0.01704) * Tc + (Math.Pow(Tc, 2) * 0.0000561) + 1.314

            ' Oil-cooler heat is power times the factor, e.g. 5000 * 0.171 = 855, rounded to a
            ' whole number.
            dblOilCooler = FormatNumber(CompPower * dblBPT_Tc, 0)

            ' Continuing the example: 855 * 3.413 / 10.85 = 268.95, rounded to 269.
            dblContentHeatLoss_BTUHr = FormatNumber(dblOilCooler * 3.413 / 10.85, 0)

            ' 269 * 1.085 * 10 = 2918.65, rounded to 2919. This is the full heat lost to the room,
            ' in the IP unit used here.
            dblContentHeatLoss = FormatNumber(dblContentHeatLoss_BTUHr * 1.085 * 10, 0)

            ' In SI the loss is converted with the KBTUHr conversions to watts or kilowatts to
            ' match the capacity unit chosen in the earlier branch.
            If (Unit = EnumUnit.SI) Then
                If (UUnitCapacity.ToLower.StartsWith("w")) Then
                    dblContentHeatLoss = UnitConversion.UnitConvert(dblContentHeatLoss, UConversion.KBTUHr_W, 0)
                Else
                    dblContentHeatLoss = UnitConversion.UnitConvert(dblContentHeatLoss, UConversion.KBTUHr_KW, 0)
                End If

            End If
            ' One fifth of the room loss, e.g. 0.2 * 2919 = 583.8, rounded to 584; used when the
            ' room has natural ventilation.
            dblCHR_BTUHr = FormatNumber(0.2 * dblContentHeatLoss, 0)

            ' Only an "include" setting reduces the result: forced ventilation subtracts the full
            ' loss (67065 - 2919 = 64146), natural ventilation subtracts the 20% share (67065 -
            ' 584 = 66481). Any other combination returns the gross total. The settings are
            ' matched case-insensitively by substring.
            If MechanicalRoomVentilAir.ToLower.Contains("forced") AndAlso CHRIncludeOrExclude.ToLower.Contains("include") Then
                dblTotalCHR = dblTotalHeatRejection - dblContentHeatLoss
            ElseIf MechanicalRoomVentilAir.ToLower.Contains("natural") AndAlso CHRIncludeOrExclude.ToLower.Contains("include") Then
                dblTotalCHR = dblTotalHeatRejection - dblCHR_BTUHr
            Else
                dblTotalCHR = dblTotalHeatRejection
            End If

            Return dblTotalCHR
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Mechanical subcooling capacity is mass flow times the liquid enthalpy drop from the
    ''' bubble-point temperature down by the subcooling amount. The condenser and natural subcooling
    ''' capacities are stored in intCondSCCap and intNaturalSCCap rather than returned. No return
    ''' type is declared, so the result is an Object holding an Integer.
    ''' </summary>
    Private Function CalculateSubcoolingCapacity(ByVal dblMFRate As Double, ByVal dblTotSC As Double)
        Try
            Dim objSCCapacity As New clsMechanicalSubcooling
            Dim dblBPT_Temp_d1 As Double    'BPT UNDER NAOMOCOL COND
            Dim dblIdleBPT_EvN_Sh As Double    ' IDLE BPT-EVAP PRESS-SH FOR NAT SC
            Dim dblCondPress As Double      ' COND-PRESS
            Dim dblH_L2 As Double
            Dim dblH_SC_Natural As Double
            Dim dblH_SC_Cond As Double
            Dim dblLiqHeat_COP2 As Double
            Dim dblEvPress As Double
            Dim dblEvapSHpoint As Double
            Dim dblIdleBPT As Double                  ' IDLE-BPT
            Dim dblIdleEvPress As Double             ' IDLE-EVAP PRESS
            Dim dblH4 As Double
            Dim dblH5 As Double
            Dim dblNatSCFactor As Double
            Dim dblNatSCTemp As Double
            Dim dblNatSCCapacity As Double
            Dim dblNaturalLIQHEAT_COP2 As Double
            Dim dblNat_Liq_Heat As Double
            Dim dblCH_C As Double
            Dim dblQp_Idle As Double                  ' Q - Prime
            Dim dblCOP_L2_Cond As Double              ' COP_L2
            Dim dblCondLiqEnthIdleSysH As Double      ' Liq-enth
            Dim dblCondLiqEnth As Double              ' Liq-enth
            Dim CondenserSubCooling As Double
            Dim MechanicalSubCooling As Double
            Dim NaturalSubCooling As Double
            Dim TotalSubCooling As Double

            If (CommonUtility.clsCommonUtility.ObjProjectInfo.Design.VICompressors.YesVI) Then

                If ProjectVICompressorEconoSettings = 0 Then 'Balanced Mission and EER
                    MechanicalSubCooling = CommonUtility.clsCommonUtility.AutomaticSubcooling - 10
                    NaturalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp
                    TotalSubCooling = CommonUtility.clsCommonUtility.AutomaticSubcooling
                    CondenserSubCooling = SetCondSubool
                ElseIf ProjectVICompressorEconoSettings = 1 Then 'Maximum EER Subcooling
                    MechanicalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp
                    NaturalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp
                    TotalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Conditions.SubcoolingDesign
                    CondenserSubCooling = SetCondSubool
                ElseIf ProjectVICompressorEconoSettings = 2 Then 'Maximum Mission
                    MechanicalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp
                    NaturalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp
                    TotalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Conditions.SubcoolingDesign
                    CondenserSubCooling = SetCondSubool
                End If
            Else
                MechanicalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp
                NaturalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp
                TotalSubCooling = CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Conditions.SubcoolingDesign
                CondenserSubCooling = SetCondSubool
            End If

            ' In VI mode with setting 0, the liquid end point is lowered by the dblTotSC argument;
            ' in every other case it is lowered by the project's mechanical subcooling
            ' temperature.
            If (CommonUtility.clsCommonUtility.ObjProjectInfo.Design.VICompressors.YesVI) Then
                If ProjectVICompressorEconoSettings = 0 Then
                    dblBPT_Temp_d1 = CommonUtility.clsCommonUtility.objPerfDll.BPT - dblTotSC
                Else
                    dblBPT_Temp_d1 = CommonUtility.clsCommonUtility.objPerfDll.BPT - CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp
                End If
            Else
                dblBPT_Temp_d1 = CommonUtility.clsCommonUtility.objPerfDll.BPT - CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp
            End If

            dblEvPress = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, mdlCommon.objProjectDetails.Design.Conditions.EvapTemp)
            dblCH_C = mdlCommon.objProjectDetails.Design.Conditions.DesignSystem.DesignLoadEvap
            dblEvapSHpoint = CommonUtility.clsCommonUtility.objPerfDll.E_tp(mdlCommon.objProjectDetails.Design.Conditions.EvapTemp + mdlCommon.objProjectDetails.Design.Conditions.EvapSuperheatDesign, dblEvPress, mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign)
            dblCondLiqEnthIdleSysH = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, dblBPT_Temp_d1)
            ' The dblMFRate argument is the mass flow that every enthalpy difference below is
            ' multiplied by.
            dblQp_Idle = dblMFRate
            dblCondPress = CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, mdlCommon.objProjectDetails.Design.Conditions.CondTemp)
            dblCondLiqEnth = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, CommonUtility.clsCommonUtility.objPerfDll.BPT)
            ' Example: flow 100, liquid enthalpy 110 at BPT and 100 at the lowered temperature
            ' give 100 * (110 - 100) = 1000.
            dblCOP_L2_Cond = dblQp_Idle * (dblCondLiqEnth - dblCondLiqEnthIdleSysH)

            '*Condenser SC Capacity
            If SetCondSubool = 0 Then
                dblH_SC_Cond = 0
            Else
                dblIdleBPT = CommonUtility.clsCommonUtility.objPerfDll.BPT - SetCondSubool
                ' Despite its name, this value is a temperature: BPT less condenser subcooling
                ' less natural subcooling. It is passed to the liquid-enthalpy call as such.
                dblIdleEvPress = CommonUtility.clsCommonUtility.objPerfDll.BPT - SetCondSubool - (CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp)
                dblH4 = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, CommonUtility.clsCommonUtility.objPerfDll.BPT)
                dblH_L2 = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, dblIdleBPT)
                dblH5 = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(mdlCommon.objProjectDetails.Design.Conditions.RefrigerantDesign, dblIdleEvPress)

                ' Condenser capacity covers the span from BPT down to BPT minus condenser
                ' subcooling. Natural capacity covers the next span down by the natural subcooling
                ' temperature, so the two ranges join end to end.
                dblH_SC_Cond = dblQp_Idle * (dblH4 - dblH_L2)
                dblH_SC_Natural = dblQp_Idle * (dblH_L2 - dblH5)
            End If

            ' The class fields hold whole numbers; Math.Round with 0 decimals uses banker's
            ' rounding, so 2.5 becomes 2.
            intCondSCCap = CInt(Math.Round(dblH_SC_Cond, 0))
            intNaturalSCCap = CInt(Math.Round(dblH_SC_Natural, 0))
            Dim intMechSCCap As Integer
            ' Implicit Double-to-Integer conversion rounds to nearest (ties to even) and can
            ' overflow for very large values, which then falls into the catch.
            intMechSCCap = dblCOP_L2_Cond
            CalculateSubcoolingCapacity = intMechSCCap
        Catch ex As Exception
            ' On any failure the method returns 0, and the two class fields may keep values from
            ' an earlier call.
            CalculateSubcoolingCapacity = 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the annual EER for the compressor identified by the row's FC_RatingRefNo, rounded to
    ''' two decimals. No return type is declared, so the caller gets an Object. It is a Double
    ''' normally and the string "7.28" when an exception occurs.
    ''' </summary>
    Private Function CalcAEER(ByRef mdrRow As DataRow)
        Try

            Dim dblActualAEER As Double
            Dim objAEER As clsCalcAEER
            Dim strAEERCalculateFrom As String = ""

            objAEER = New clsCalcAEER
            objAEER.Calculate(True, CommonUtility.clsCommonUtility.ProjectFilePath, _
                              CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Conditions.SubcoolingDesign,
                              Convert.ToString(mdrRow("FC_RatingRefNo")), False, Nothing)
            ' The value is first formatted as text so that a not-a-number result can be detected
            ' by its printed form. In that case the fixed value 7.28 is returned instead.
            Dim AEERStr As String = Format(objAEER.TotalAEER, "0.00")
            If (AEERStr.ToLower = "nan" Or AEERStr.ToLower = "neun") Then
                dblActualAEER = Format("7.28", "0.00")
            Else
                dblActualAEER = Format(objAEER.TotalAEER, "0.00")
            End If
            Return dblActualAEER
        Catch ex As Exception
            Return "7.28"
        End Try
    End Function

    ''' <summary>
    ''' Returns the total condenser heat rejection for the row's refrigerant and rating reference,
    ''' or 0 on any failure. Sets the class field VI_NONVI as a side effect.
    ''' </summary>
    Private Function CalcCHR(ByRef mdrRow As DataRow) As Double
        Try
            Dim objCHR As clsCalcCondenserHeatRejection
            Dim dblCHR() As Double

            objCHR = New clsCalcCondenserHeatRejection

            Dim TCondEvap As Double
            ' Picks the suction temperature passed on as TCondEvap. In liquid-chill reciprocating
            ' mode, a row whose RT_ConstRG starts with "y" uses the return gas temperature as is.
            ' Other cases use it as an offset above Te, for example Te 20 plus 20 gives 40.
            If CommonUtility.clsCommonUtility.SeldalixParent = EnumSeldalixParent.LiquidChill Then
                If ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.Reciprocating Then
                    If mdrRow("RT_ConstRG").ToString.ToLower.StartsWith("y") Then
                        TCondEvap = CDbl(InputData.ReturnGasTemp)
                    Else
                        TCondEvap = CDbl(InputData.ReturnGasTemp) + GlobalPerfConditions.Te
                    End If
                Else
                    If GlobalPerfConditions.SuctionCondition = enumSuctionCondition.TeplusForReturnGasDuringRating Then
                        TCondEvap = CDbl(InputData.ReturnGasTemp) + GlobalPerfConditions.Te
                    Else
                        TCondEvap = CDbl(InputData.ReturnGasTemp)
                    End If
                End If
            Else
                ' Pre-2002 rating treats the return gas temperature as absolute, rounded to one
                ' decimal. Otherwise it is added to Te.
                If GlobalPerfConditions.SuctionCondition = enumSuctionCondition.Pre2002Method Then
                    TCondEvap = Format(GlobalPerfConditions.ReturnGasTemp, "0.0")
                Else
                    TCondEvap = GlobalPerfConditions.Te + GlobalPerfConditions.ReturnGasTemp
                End If
            End If


            ' The calculator receives different inputs depending on whether vapor injection is
            ' active. With injection, injection flow, economizer load and the summed economizer
            ' and normal subcooling are passed; without injection, zero injection flow is passed.
            If CommonUtility.clsCommonUtility.SeldalixParent = EnumSeldalixParent.VaporInjection Then
                If InputData.EVIFlag Then
                    VI_NONVI = EnumVI_NONVI.VI
                    dblCHR = objCHR.CalculateCondenserHeatRejection_VI _
                        (Convert.ToString(mdrRow("FC_Refrigerant")), GlobalPerfConditions.Te, GlobalPerfConditions.Tc, TCondEvap, mdblCalculatedRefrigerantFlowRate, mdblInjFlowRate, mdblEconomizerLoad, Convert.ToDouble(InputData.EconCondenserSubcool + InputData.Subcool), SetCondSubool, mdblLiquidTemp, _
                         mdblCalculatedCompressorCapacity, mdblCalculatedPower, CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp, Convert.ToString(mdrRow("FC_RatingRefNo")), "", CommonUtility.clsCommonUtility.ObjProjectInfo.Design.VICompressors.Settings)
                Else
                    VI_NONVI = EnumVI_NONVI.NONVI
                    ' When mechanical subcooling is required but the mechanical tab is not in use,
                    ' the capacity without mechanical subcooling (dblCap_WOMechSC) is passed
                    ' instead of the calculated compressor capacity.
                    If CommonUtility.clsCommonUtility.IsMechSCRequired And Not CommonUtility.clsCommonUtility.ISMechanicalTab Then
                        dblCHR = objCHR.CalculateCondenserHeatRejection_VI _
                            (Convert.ToString(mdrRow("FC_Refrigerant")), GlobalPerfConditions.Te, GlobalPerfConditions.Tc, TCondEvap, mdblCalculatedRefrigerantFlowRate, 0, CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp, Convert.ToDouble(InputData.Subcool), SetCondSubool, mdblLiquidTemp, _
                             dblCap_WOMechSC, mdblCalculatedPower, CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp, Convert.ToString(mdrRow("FC_RatingRefNo")), "", "")

                    Else
                        dblCHR = objCHR.CalculateCondenserHeatRejection_VI _
                            (Convert.ToString(mdrRow("FC_Refrigerant")), GlobalPerfConditions.Te, GlobalPerfConditions.Tc, TCondEvap, mdblCalculatedRefrigerantFlowRate, 0, CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.MechanicalTemp, Convert.ToDouble(InputData.Subcool), SetCondSubool, mdblLiquidTemp, _
                             mdblCalculatedCompressorCapacity, mdblCalculatedPower, CommonUtility.clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp, Convert.ToString(mdrRow("FC_RatingRefNo")), "", "")
                    End If
                End If
            Else
                ' Outside the vapor-injection parent, natural subcooling is passed as 0.0 and the
                ' VI settings text as empty.
                If InputData.EVIFlag Then
                    VI_NONVI = EnumVI_NONVI.VI
                    dblCHR = objCHR.CalculateCondenserHeatRejection_VI _
                        (Convert.ToString(mdrRow("FC_Refrigerant")), GlobalPerfConditions.Te, GlobalPerfConditions.Tc, TCondEvap, mdblCalculatedRefrigerantFlowRate, mdblInjFlowRate, mdblEconomizerLoad, Convert.ToDouble(InputData.EconCondenserSubcool + InputData.Subcool), SetCondSubool, mdblLiquidTemp, _
                         mdblCalculatedCompressorCapacity, mdblCalculatedPower, 0.0, Convert.ToString(mdrRow("FC_RatingRefNo")), "", "")
                Else
                    VI_NONVI = EnumVI_NONVI.NONVI
                    ' The plain non-injection case passes 0 for both injection flow and the
                    ' mechanical subcooling slot.
                    dblCHR = objCHR.CalculateCondenserHeatRejection_VI _
                        (Convert.ToString(mdrRow("FC_Refrigerant")), GlobalPerfConditions.Te, GlobalPerfConditions.Tc, TCondEvap, mdblCalculatedRefrigerantFlowRate, 0, 0, Convert.ToDouble(InputData.Subcool), SetCondSubool, mdblLiquidTemp, _
                         mdblCalculatedCompressorCapacity, mdblCalculatedPower, 0.0, Convert.ToString(mdrRow("FC_RatingRefNo")), "", "")
                End If
            End If

            Dim dblCompTotCHRBTUHr As Double
            ' The total is built from the first three elements of the calculator's result. A
            ' shorter array raises an exception, which the catch turns into 0.
            dblCompTotCHRBTUHr = objCHR.CalcTotalCHR(dblCHR(0), dblCHR(1), dblCHR(2))

            Dim dblCompTotCHR As Double
            dblCompTotCHR = dblCompTotCHRBTUHr

            Return dblCompTotCHR
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns the text "Yes" or "No" depending on whether the model code matches one of the prefix
    ''' patterns below. Mid is 1-based, so Mid(Model, 3, 1) is the third character. A null model
    ''' throws inside the Try and yields "No". An empty model yields "Yes", because InStr finds an
    ''' empty search string at position 1.
    ''' </summary>
    Private Function ISModulatedDisplay(ByVal Model As String) As String
        Try
            Dim strReturn As String = ""
            Dim strResult As String = ""
            Dim ModulatedModels As String
            ModulatedModels = "Z_D,Z_DT,Z_DU,Z_U,Z_T,ZZ,3DE,3DJ,3DG,3DR,3DJ,3DG,3DR,3DT,3DH,3DD,4DC,4DS,4DE,4DK,4DN,4DP,4DR,4DD,4DM,4DW,4DY,6DC,6DD,4DF,3DK,6DS,6DE,6DK,6DN,6DP,6DM,6DF,6DW,6DY,8D,9RT,9RP,SCH,SCA,3__D,Z_S,CT,ZO"


            ' Example: "ZXD..." matches here because the third character is "D"; "3XXD..." matches
            ' on the next branch through its fourth character.
            If Model.StartsWith("Z") And Mid(Model, 3, 1) = "D" Then
                strReturn = "Yes"
            ElseIf Model.StartsWith("Z") And Mid(Model, 3, 1) = "D" And Mid(Model, 3, 1) = "T" Then
                strReturn = "Yes"
            ElseIf Model.StartsWith("3") And Mid(Model, 4, 1) = "D" Then
                strReturn = "Yes"

            ElseIf Model.StartsWith("Z") And Mid(Model, 3, 1) = "S" Then
                strReturn = "Yes"

            ElseIf InStr(1, ModulatedModels, Mid(Model, 1, 3), CompareMethod.Text) Then
                strReturn = "Yes"
            ElseIf Model.StartsWith("ZFD") And Mid(Model, 6, 3) = "KVE" Then
                strReturn = "Yes"
            Else
                strReturn = "No"
            End If
            strResult = strReturn
            Return strResult
        Catch ex As Exception
            Return "No"
        End Try
    End Function


    ''' <summary>
    ''' Copies the previous entry's identity, rating and coefficient fields (RT_C0 to RT_C9, RT_W0
    ''' to RT_W9) into the entry at mintRecordCounter. The index must be at least 1 and within the
    ''' array's bounds, otherwise an IndexOutOfRangeException propagates, since nothing is caught
    ''' here. Fields not listed keep whatever the target entry already holds.
    ''' </summary>
    Private Sub SetDefaultsForComprssorListStructure(ByVal mintRecordCounter As Integer)
        _structCompressorList(mintRecordCounter).CompressorModelNo = _structCompressorList(mintRecordCounter - 1).CompressorModelNo
        _structCompressorList(mintRecordCounter).CompressorTemperatureRange = _structCompressorList(mintRecordCounter - 1).CompressorTemperatureRange
        _structCompressorList(mintRecordCounter).CompressorFrequency = _structCompressorList(mintRecordCounter - 1).CompressorFrequency
        _structCompressorList(mintRecordCounter).CompressorPhase = _structCompressorList(mintRecordCounter - 1).CompressorPhase
        _structCompressorList(mintRecordCounter).CompressorProductType = _structCompressorList(mintRecordCounter - 1).CompressorProductType
        _structCompressorList(mintRecordCounter).CompressorPubCode = _structCompressorList(mintRecordCounter - 1).CompressorPubCode
        _structCompressorList(mintRecordCounter).CompressorRefrigerant = _structCompressorList(mintRecordCounter - 1).CompressorRefrigerant
        _structCompressorList(mintRecordCounter).CompressorRatingRefNo = _structCompressorList(mintRecordCounter - 1).CompressorRatingRefNo
        _structCompressorList(mintRecordCounter).Superheat = _structCompressorList(mintRecordCounter - 1).Superheat
        _structCompressorList(mintRecordCounter).Subcooling = _structCompressorList(mintRecordCounter - 1).Subcooling
        _structCompressorList(mintRecordCounter).Status = _structCompressorList(mintRecordCounter - 1).Status
        _structCompressorList(mintRecordCounter).ProductType = _structCompressorList(mintRecordCounter - 1).ProductType
        _structCompressorList(mintRecordCounter).ModelType = _structCompressorList(mintRecordCounter - 1).ModelType
        _structCompressorList(mintRecordCounter).ApplicationAbbreviation = _structCompressorList(mintRecordCounter - 1).ApplicationAbbreviation
        _structCompressorList(mintRecordCounter).RatedCapacity = _structCompressorList(mintRecordCounter - 1).RatedCapacity
        _structCompressorList(mintRecordCounter).MatchPercentage = _structCompressorList(mintRecordCounter - 1).MatchPercentage
        _structCompressorList(mintRecordCounter).RatedEER = _structCompressorList(mintRecordCounter - 1).RatedEER
        _structCompressorList(mintRecordCounter).RT_C0 = _structCompressorList(mintRecordCounter - 1).RT_C0
        _structCompressorList(mintRecordCounter).RT_C1 = _structCompressorList(mintRecordCounter - 1).RT_C1
        _structCompressorList(mintRecordCounter).RT_C2 = _structCompressorList(mintRecordCounter - 1).RT_C2
        _structCompressorList(mintRecordCounter).RT_C3 = _structCompressorList(mintRecordCounter - 1).RT_C3
        _structCompressorList(mintRecordCounter).RT_C4 = _structCompressorList(mintRecordCounter - 1).RT_C4
        _structCompressorList(mintRecordCounter).RT_C5 = _structCompressorList(mintRecordCounter - 1).RT_C5
        _structCompressorList(mintRecordCounter).RT_C6 = _structCompressorList(mintRecordCounter - 1).RT_C6
        _structCompressorList(mintRecordCounter).RT_C7 = _structCompressorList(mintRecordCounter - 1).RT_C7
        _structCompressorList(mintRecordCounter).RT_C8 = _structCompressorList(mintRecordCounter - 1).RT_C8
        _structCompressorList(mintRecordCounter).RT_C9 = _structCompressorList(mintRecordCounter - 1).RT_C9
        _structCompressorList(mintRecordCounter).RT_W0 = _structCompressorList(mintRecordCounter - 1).RT_W0
        _structCompressorList(mintRecordCounter).RT_W1 = _structCompressorList(mintRecordCounter - 1).RT_W1
        _structCompressorList(mintRecordCounter).RT_W2 = _structCompressorList(mintRecordCounter - 1).RT_W2
        _structCompressorList(mintRecordCounter).RT_W3 = _structCompressorList(mintRecordCounter - 1).RT_W3
        _structCompressorList(mintRecordCounter).RT_W4 = _structCompressorList(mintRecordCounter - 1).RT_W4
        _structCompressorList(mintRecordCounter).RT_W5 = _structCompressorList(mintRecordCounter - 1).RT_W5
        _structCompressorList(mintRecordCounter).RT_W6 = _structCompressorList(mintRecordCounter - 1).RT_W6
        _structCompressorList(mintRecordCounter).RT_W7 = _structCompressorList(mintRecordCounter - 1).RT_W7
        _structCompressorList(mintRecordCounter).RT_W8 = _structCompressorList(mintRecordCounter - 1).RT_W8
        _structCompressorList(mintRecordCounter).RT_W9 = _structCompressorList(mintRecordCounter - 1).RT_W9

    End Sub

End Class
