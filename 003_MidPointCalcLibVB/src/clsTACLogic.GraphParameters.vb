' Computes four annual figures for one refrigeration system setup: net energy, CO2 leakage, CO2
' from power, and peak power. It returns them as one "~:~"-joined string. Each calculation method
' copies its arguments into shared instance fields, initializes the refrigerant property object,
' and runs a fixed chain of Fill and Calculate members. A per-bin loop then reads lists by index
' to build mass flow and evaporator capacity. Because state passes through these shared lists and
' fields, the call order matters, and ClearAllLists must run before the next call. flowcf supplies
' a volume correction factor used here on the Discus product path.
Imports System.Math
Partial Public Class clsTACLogic







    ''' <summary>
    ''' Returns "annualNetPower~:~CO2 leakage~:~CO2 power~:~peak", each rounded to a whole number,
    ''' e.g. "80000~:~1200~:~50000~:~30". Returns Nothing when refrigerant property initialization
    ''' does not report "success", or when any step throws.
    ''' </summary>
    Private Function CalcGraphParameters(ByVal _strCountry As String, ByVal _strCity As String, ByVal _strState As String, ByVal _dblDesignLoad As Double, ByVal _strSystem As String, ByVal _strRef As String, ByVal _strAppTemp As String, _
                                         ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double, ByVal _Subcooling As Double, ByVal _sprHeat As Double, ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double,
                                         ByVal _egf As Double, ByVal _condFanPwr As Double, ByVal _pumpPwr As Double) As String


        Try
            Dim _MassFlow As Double
            Dim strRefrigerantError As String = ""
            Dim strGraphPar As String = ""
            ' Input Data

            Me.strCountry = _strCountry
            Me.strCity = _strCity
            Me.dblDesignLoad = _dblDesignLoad
            Me.strSystem = _strSystem
            Me.strRef = _strRef
            Me.strAppTempType = _strAppTemp
            Me.dblTe = _Te
            Me.dblMinCond = _MinCondTemp




            ' Sets, per system type, the superheat flag, the rated condensing temperature, and
            ' whether the subcooling input is taken directly as the liquid temperature
            ' (blnIsLiquidFlag). For cascade or cascadedx LT the rated value is dblTe_MT plus
            ' dblMinCond, e.g. 20 and 10 give 30. A system string that matches no case leaves
            ' these fields as they were.
            Select Case strSystem.ToLower
                Case "dx"
                    If strAppTempType.ToLower = "lt" Then
                        Me.blnIsLiquidFlag = True
                        Me.dblRatedCondTemp = 105
                    Else
                        Me.blnIsLiquidFlag = False
                        Me.dblRatedCondTemp = 110
                    End If

                    Me.blnIsSuperheatFlag = False
                Case "dx-dist"
                    If strRef = "R404A" Or strRef = "R407A" Then
                        If strAppTempType.ToLower = "lt" Then
                            Me.blnIsLiquidFlag = True
                            Me.dblRatedCondTemp = 105
                        Else
                            Me.blnIsLiquidFlag = False
                            Me.dblRatedCondTemp = 110
                        End If
                    Else
                        ' For dx-dist with refrigerants other than R404A and R407A,
                        ' dblRatedCondTemp is not assigned here, so it keeps the value the object
                        ' already holds.
                        Me.blnIsLiquidFlag = False
                    End If
                    Me.blnIsSuperheatFlag = True
                Case "booster"
                    Me.blnIsSuperheatFlag = True
                    Me.dblRatedCondTemp = Me.dblTe_MT
                Case "secondary"
                    Me.blnIsSuperheatFlag = True
                    If strAppTempType.ToLower = "lt" Then
                        Me.dblRatedCondTemp = 105
                    Else
                        Me.dblRatedCondTemp = 110
                    End If
                Case "cascade"
                    Me.blnIsSuperheatFlag = True
                    If strAppTempType.ToLower = "lt" Then
                        Me.dblRatedCondTemp = Me.dblTe_MT + Me.dblMinCond
                    Else
                        Me.dblRatedCondTemp = 110
                    End If
                Case "cascadedx"
                    If strAppTempType.ToLower = "lt" Then
                        Me.blnIsSuperheatFlag = True
                        Me.dblRatedCondTemp = Me.dblTe_MT + Me.dblMinCond
                    Else
                        Me.blnIsSuperheatFlag = False
                        Me.dblRatedCondTemp = 110
                    End If
            End Select
            ' Booster LT runs with no ambient temperature difference; every other combination uses
            ' the caller's delta T.
            If strSystem.ToLower = "booster" And strAppTempType.ToLower = "lt" Then
                Me.dblAmbTD = 0
            Else : Me.dblAmbTD = _dblDeltaT
            End If
            
            Me.dblSC = _Subcooling
            Me.strState = _strState
            Me.CompSuperHeat = _sprHeat


            ' For dx and cascadedx the superheat argument is taken as the desired return-gas
            ' temperature itself. Other systems add it to the evaporating temperature, e.g. Te -20
            ' and superheat 45 give 25.
            If Me.strSystem.ToLower = "dx" Or Me.strSystem.ToLower = "cascadedx" Then
                Me.DesiredRG = _sprHeat
            Else
                Me.DesiredRG = Me.dblTe + Me.CompSuperHeat
            End If

            ' 65 is the fixed rated return-gas temperature. The loop below and flowcf compare the
            ' desired return gas against it.
            Me.dblRG = 65
            Me.EvapSuperHeat = _usrevapSuperHeat

            ' The property object must be set up for this refrigerant before any saturation or
            ' superheat lookup below. Any status other than "success" (compared
            ' case-insensitively) ends the call.
            Me.objclsrefprop.InitializeRefProp(_strRef, strRefrigerantError)
            If strRefrigerantError.ToLower <> "success" Then Exit Function


            ' These Fill calls run in this sequence and populate instance state that the pressure,
            ' temperature and EER steps and the per-bin loop read afterwards.
            Me.FillAmbient_BinHours()
            Me.FillCondTemp()
            Me.FillDewPtCondTemp()
            Me.FillCompCap_Power()
            Me.FillCompOnTime()
            Me.FillActPower()
            Me.FillBinEnergy()

            ' LTLoad is computed only for LT applications.
            If strAppTempType.ToLower = "lt" Then
                Me.LTLoad = Me.GetLTLoad(Me.dblDesignLoad)
            End If


            Me.CalculateSuctionPressure()
            Me.CalculateDischargePressure()


            Me.CalculateBubblePtTemp()


            If strAppTempType.ToLower = "lt" Then
                Me.CalcDesiredLiquidTemp()
            End If


            Me.FillLiqTempUsingBubblePtTemp()




            Me.CalculateRatedEER()


            ' The per-bin loop serves secondary, cascade, dx, cascadedx, and every dx-dist case
            ' except dx-dist LT with R407A, which goes through the step chain below. Booster uses
            ' neither. The loop runs over lstDblLiqTemp, so lstSuctionPressure, lstDesiredRG,
            ' dblTc, lstDblCompCap and lstDblDewPtEvapTemp must each hold at least that many
            ' entries. lstAdjustedMassFlow must start empty so that index Count reads the value
            ' just added.
            If strSystem.ToLower = "secondary" Or (strSystem.ToLower = "dx-dist" And (strAppTempType.ToLower <> "lt" Or strRef <> "R407A")) Or strSystem.ToLower = "cascade" Or strSystem.ToLower = "dx" Or strSystem.ToLower = "cascadedx" Then
                For Count = 0 To Me.lstDblLiqTemp.Count - 1
                    ' Rated enthalpy is taken at the fixed 65 degree return gas and desired
                    ' enthalpy at this bin's desired return-gas temperature, both at the bin's
                    ' suction pressure.
                    Me.dblEnthalpyRG = Me.objclsrefprop.SuperHeatEnthalpy(65, Me.lstSuctionPressure(Count), strUnits, "")

                    Me.dblDesiredEnthalpyRG = Me.objclsrefprop.SuperHeatEnthalpy(Me.lstDesiredRG(Count), Me.lstSuctionPressure(Count), strUnits, "")



                    ' The condensing pressure from dblTc gives the saturated liquid temperature
                    ' and its enthalpy hSC, the rated liquid state used for deltaH.
                    Me.dblPcond = Me.objclsrefprop.SaturationPressure(dblTc(Count), 2, Me.strUnits, "A")

                    Me.dblTliq = Me.objclsrefprop.SaturationTemperature(Me.dblPcond, 1, Me.strUnits, "A")

                    Me.dblhSC = Round(Me.objclsrefprop.SaturationEnthalpy(Me.dblTliq - 0.0, 1, Me.strUnits), 2)


                    ' Without the liquid flag, subcooling is subtracted, e.g. Tliq 100 and dblSC
                    ' 10 give 90. With the flag, dblSC is itself the liquid temperature.
                    If blnIsLiquidFlag = False Then
                        Me.dblTliqNew = Me.dblTliq - Me.dblSC

                    Else
                        Me.dblTliqNew = Me.dblSC
                    End If

                    Me.dblhNewSC = Round(Me.objclsrefprop.SaturationEnthalpy(Me.dblTliqNew, 1, Me.strUnits), 2)
                    ' deltaH is the rated refrigeration effect (rated return gas minus rated
                    ' liquid). adjdeltah is the effect at the desired return gas and subcooled
                    ' liquid.
                    Me.dblDeltaH = Me.dblEnthalpyRG - Me.dblhSC
                    Me.dbladjdeltah = Me.dblDesiredEnthalpyRG - Me.dblhNewSC


                    Dim dblRGvol, dbldesiredRGvol As Double


                    dblRGvol = Me.objclsrefprop.SuperHeatVolume(Me.dblRG, Me.lstSuctionPressure(Count), "E", "")
                    dbldesiredRGvol = Me.objclsrefprop.SuperHeatVolume(Me.lstDesiredRG(Count), Me.lstSuctionPressure(Count), "E", "")

                    ' On the Discus path, adjdeltah and the displacement terms cancel, so the
                    ' adjusted flow equals CompCap / deltaH * dblRGvol / dbldesiredRGvol * cf.
                    ' That is the plain path's adjusted flow scaled by flowcf. This path adds
                    ' nothing to lstDblMassFlow.
                    If strProductType = "Discus" Then


                        Dim dblAdjDispFactor As Double = dblDispFactor * 1800 / 1728

                        Dim DiscusCFM, DiscusLBM, cf, Discusmass As Double

                        DiscusCFM = lstDblCompCap(Count) / Me.dblDeltaH * dblRGvol
                        DiscusLBM = DiscusCFM / (dblAdjDispFactor * 60)

                        ' DiscusLBM is passed as flowcf's volume argument, which flowcf caps at 1.
                        ' The rated and desired return-gas temperatures go in as Fahrenheit.
                        cf = Me.flowcf("S", strRef, dblRG, DesiredRG, DiscusLBM)

                        Discusmass = DiscusLBM * cf * dbladjdeltah * (dblAdjDispFactor * 60) / dbldesiredRGvol


                        Me.lstAdjustedMassFlow.Add(Discusmass / dbladjdeltah)

                    Else
                        ' Mass flow is capacity over the rated effect, then scaled by rated over
                        ' desired suction specific volume. For example, 60000 / 60 = 1000, and
                        ' with volumes 2.0 and 1.8 the adjusted flow is about 1111.1.
                        _MassFlow = lstDblCompCap(Count) / Me.dblDeltaH

                        Me.lstDblMassFlow.Add(_MassFlow)

                        Me.lstAdjustedMassFlow.Add(_MassFlow * dblRGvol / dbldesiredRGvol)

                    End If

                    ' Capacity uses the enthalpy at the bin's dew-point evaporating temperature
                    ' plus evaporator superheat, minus the subcooled liquid enthalpy. The result
                    ' is rounded to three places.
                    Me.EnthalpySH = objclsrefprop.SuperHeatEnthalpy(Me.lstDblDewPtEvapTemp(Count) + Me.EvapSuperHeat, Me.lstSuctionPressure(Count), strUnits, "")


                    Dim _cap = Round(Me.lstAdjustedMassFlow(Count) * (Round(EnthalpySH, 2) - Me.dblhNewSC), 3)


                    Me.lstEvapCapacity.Add(_cap)


                Next
            End If
            ' Within this block only dx-dist with R407A does any work, and only when the
            ' application type is not MT.
            If Not strSystem.ToLower = "cascade" And Not strSystem.ToLower = "secondary" And Not strAppTempType.ToLower = "mt" Then
                Select Case strSystem.ToLower
                    Case "dx-dist"
                        If strRef = "R407A" Then
                            Me.CalculateDesiredReturnGas()
                            Me.dblEnthalpyRG = Me.GetSuperHeatEnthalpy()
                            Me.CalculateSubCoolingEnthalpy()
                            Me.CalculateDeltaH()
                            Me.GetSpecificVol()
                            Me.CalculateMassFlow()
                            Me.GetEnthalpyAtSuperHeat()
                            Me.CalcDesiredEnthalpySC()
                            Me.GetDesiredEnthalpyRG()
                            Me.CalcAdjustedDeltaH()
                            Me.CalcDesiredSpVolume()
                            Me.CalcAdjustedMassFlow()
                            Me.CalcEvapCapacity()
                        End If
                End Select


            End If


            ' dx-dist LT with any refrigerant other than R410A uses CalculateNetEER_VI; every
            ' other listed system uses CalculateNetEER.
            Select Case Me.strSystem.ToLower
                Case "dx", "cascade", "cascadedx"
                    Me.CalculateNetEER()

                Case "secondary"
                    Me.CalculateNetEER()

                Case "dx-dist"
                    If strAppTempType.ToLower = "lt" And strRef <> "R410A" Then
                        Me.CalculateNetEER_VI()
                    Else
                        Me.CalculateNetEER()
                    End If
                Case "booster"
                    Me.CalculateNetEER()
                Case "cascadedx"
                    Me.CalculateNetEER()


            End Select

            Me.TotalNetWEER = Me.CalculateNetWEER()

            

            Dim annualNetPower, co2Power As Double

            
            
            Dim Peak As Double
            annualNetPower = Me.GetAnnualNetPower(_condFanPwr, _pumpPwr)
            Dim estcapehtmbase As Double
            ' Base energy is load / totalAEER * TotalBinHours / 1000, e.g. 100000 / 10 * 8000 /
            ' 1000 = 80000. LT, dx-dist and secondary use the design load alone; the remaining
            ' cases add dblMechSCLoadLT.
            If Me.strAppTempType.ToLower = "lt" Or Me.strSystem.ToLower = "dx-dist" Or Me.strSystem.ToLower = "secondary" Then
                estcapehtmbase = Me.dblDesignLoad / Me.totalAEER * TotalBinHours / 1000
            Else
                estcapehtmbase = (Me.dblMechSCLoadLT + Me.dblDesignLoad) / Me.totalAEER * TotalBinHours / 1000
            End If


            Dim estServFacLighEne As Double
            ' This term is 10% of the base energy for every refrigerant except R744, where the
            ' factor 0 makes it zero.
            If Me.strRef = "R744" Then
                estServFacLighEne = estcapehtmbase * 0.1 * 0
            Else
                estServFacLighEne = estcapehtmbase * 0.1 * 1
            End If

            'Code for Display Graph Parameters

            Dim estMechSCDefrost, estDefrostLT As Double

            ' Both defrost terms carry a factor of 0, so each evaluates to zero whatever the
            ' loads.
            estMechSCDefrost = 0.03 * Me.dblMechSCLoadLT * 0.293071 * 0 * 8760 / 1000
            If Me.strAppTempType.ToLower = "lt" Or Me.strSystem.ToLower = "dx-dist" Or Me.strSystem.ToLower = "secondary" Then

                estDefrostLT = 0.013 * Me.dblDesignLoad * 0.293071 * 0 * 8760 / 1000
            Else

                estDefrostLT = 0.013 * (Me.dblMechSCLoadLT + Me.dblDesignLoad) * 0.293071 * 0 * 8760 / 1000
            End If


            ' annualNetPower is the sum of these four terms. It feeds CalculateCO2Power and is the
            ' first field of the result.
            annualNetPower = estcapehtmbase + estServFacLighEne + estMechSCDefrost + estDefrostLT


            Dim co2TotalLeakage As Double
            co2TotalLeakage = Me.GetTotalCO2Leakage(strSystem, _leakRate, _refCharge)

            co2Power = Me.CalculateCO2Power(annualNetPower)

            Peak = Me.GetPeakPower()

            ' Fields are joined by "~:~", so a caller splitting on that token gets four values in
            ' this order.
            strGraphPar = Round(annualNetPower, 0) & "~:~" & Round(co2TotalLeakage, 0) & "~:~" & Round(co2Power, 0) & "~:~" & Round(Peak, 0)

            ' Lists grow by Add and are read by index, so each call needs them emptied here and in
            ' the Catch. The early exit comes before any list is filled.
            ClearAllLists()
            Return strGraphPar

        Catch ex As Exception
            ex.ToString()
            ClearAllLists()
        End Try
    End Function
    ''' <summary>
    ''' Follows the same sequence as CalcGraphParameters, with these differences. No rated
    ''' condensing temperature is set. The loop covers every dx-dist case. The step chain runs for
    ''' non-MT systems other than dx-dist, cascade and secondary. dx-dist always uses
    ''' CalculateNetEER. annualNetPower comes straight from GetAnnualNetPower. It returns the same
    ''' four-field string, or Nothing on initialization failure or exception.
    ''' </summary>
    Private Function CalcGraphParameters_Original(ByVal _strCountry As String, ByVal _strCity As String, ByVal _strState As String, ByVal _dblDesignLoad As Double, ByVal _strSystem As String, ByVal _strRef As String, ByVal _strAppTemp As String, _
                                        ByVal _Te As Double, ByVal _MinCondTemp As Double, ByVal _dblDeltaT As Double, ByVal _Subcooling As Double, ByVal _sprHeat As Double, ByVal _usrevapSuperHeat As Double, ByVal _leakRate As Double, ByVal _refCharge As Double,
                                        ByVal _egf As Double, ByVal _condFanPwr As Double, ByVal _pumpPwr As Double) As String


        Try
            Dim _MassFlow As Double
            Dim strRefrigerantError As String = ""
            Dim strGraphPar As String = ""
            ' Input Data

            Me.strCountry = _strCountry
            Me.strCity = _strCity
            Me.dblDesignLoad = _dblDesignLoad
            Me.strSystem = _strSystem
            Me.strRef = _strRef
            Me.strAppTempType = _strAppTemp
            Me.dblTe = _Te
            Me.dblMinCond = _MinCondTemp


            Select Case strSystem.ToLower
                Case "dx"
                    If strAppTempType.ToLower = "lt" Then
                        Me.blnIsLiquidFlag = True
                    Else
                        Me.blnIsLiquidFlag = False
                    End If

                    Me.blnIsSuperheatFlag = False
                Case "dx-dist"
                    If strRef = "R404A" Or strRef = "R407A" Then
                        If strAppTempType.ToLower = "lt" Then
                            Me.blnIsLiquidFlag = True
                        Else
                            Me.blnIsLiquidFlag = False
                        End If
                    Else
                        Me.blnIsLiquidFlag = False
                    End If
                    Me.blnIsSuperheatFlag = True
                Case "booster", "secondary", "cascade"
                    Me.blnIsSuperheatFlag = True
                Case "cascadedx"
                    If strAppTempType.ToLower = "lt" Then
                        Me.blnIsSuperheatFlag = True
                    Else
                        Me.blnIsSuperheatFlag = False
                    End If
            End Select
            If strSystem.ToLower = "booster" And strAppTempType.ToLower = "lt" Then
                Me.dblAmbTD = 0
            Else : Me.dblAmbTD = _dblDeltaT
            End If
            Me.dblSC = _Subcooling
            Me.strState = _strState
            Me.CompSuperHeat = _sprHeat


            If Me.strSystem.ToLower = "dx" Or Me.strSystem.ToLower = "cascadedx" Then
                Me.DesiredRG = _sprHeat
            Else
                Me.DesiredRG = Me.dblTe + Me.CompSuperHeat
            End If

            Me.dblRG = 65
            Me.EvapSuperHeat = _usrevapSuperHeat

            Me.objclsrefprop.InitializeRefProp(_strRef, strRefrigerantError)
            If strRefrigerantError.ToLower <> "success" Then Exit Function



            Me.FillAmbient_BinHours()
            Me.FillCondTemp()
            Me.FillDewPtCondTemp()
            Me.FillCompCap_Power()
            Me.FillCompOnTime()
            Me.FillActPower()

            Me.FillBinEnergy()

            If strAppTempType.ToLower = "lt" Then
                Me.LTLoad = Me.GetLTLoad(dblDesignLoad)
            End If

            Me.CalculateSuctionPressure()
            Me.CalculateDischargePressure()


            Me.CalculateBubblePtTemp()


            If strAppTempType.ToLower = "lt" Then
                Me.CalcDesiredLiquidTemp()
            End If


            Me.FillLiqTempUsingBubblePtTemp()

            Me.CalculateRatedEER()



            If strSystem.ToLower = "secondary" Or strSystem.ToLower = "dx-dist" Or strSystem.ToLower = "cascade" Or strSystem.ToLower = "dx" Or strSystem.ToLower = "cascadedx" Then
                For Count = 0 To Me.lstDblLiqTemp.Count - 1
                    Me.dblEnthalpyRG = Me.objclsrefprop.SuperHeatEnthalpy(65, Me.lstSuctionPressure(Count), strUnits, "")
                    Me.dblDesiredEnthalpyRG = Me.objclsrefprop.SuperHeatEnthalpy(Me.lstDesiredRG(Count), Me.lstSuctionPressure(Count), strUnits, "")

                    ' Condensing pressure here comes from the dew-point condensing temperature
                    ' list rather than dblTc.
                    Me.dblPcond = Me.objclsrefprop.SaturationPressure(lstDblDewPtCondTemp(Count), 2, Me.strUnits, "A")

                    Me.dblTliq = Me.objclsrefprop.SaturationTemperature(Me.dblPcond, 1, Me.strUnits, "A")

                    Me.dblhSC = Round(Me.objclsrefprop.SaturationEnthalpy(Me.dblTliq - 0.0, 1, Me.strUnits), 2)


                    If blnIsLiquidFlag = False Then
                        Me.dblTliqNew = Me.dblTliq - Me.dblSC

                    Else
                        Me.dblTliqNew = Me.dblSC
                    End If

                    Me.dblhNewSC = Round(Me.objclsrefprop.SaturationEnthalpy(Me.dblTliqNew, 1, Me.strUnits), 2)
                    Me.dblDeltaH = Me.dblEnthalpyRG - Me.dblhSC
                    Me.dbladjdeltah = Me.dblDesiredEnthalpyRG - Me.dblhNewSC


                    Dim dblRGvol, dbldesiredRGvol As Double


                    dblRGvol = Me.objclsrefprop.SuperHeatVolume(Me.dblRG, Me.lstSuctionPressure(Count), "E", "")
                    dbldesiredRGvol = Me.objclsrefprop.SuperHeatVolume(Me.lstDesiredRG(Count), Me.lstSuctionPressure(Count), "E", "")

                    If strProductType = "Discus" Then


                        Dim dblAdjDispFactor As Double = dblDispFactor * 1800 / 1728

                        Dim DiscusCFM, DiscusLBM, cf, Discusmass As Double

                        DiscusCFM = lstDblCompCap(Count) / Me.dblDeltaH * dblRGvol
                        DiscusLBM = DiscusCFM / (dblAdjDispFactor * 60)

                        cf = Me.flowcf("S", strRef, dblRG, DesiredRG, DiscusLBM)

                        Discusmass = DiscusLBM * cf * dbladjdeltah * (dblAdjDispFactor * 60) / dbldesiredRGvol


                        Me.lstAdjustedMassFlow.Add(Discusmass / dbladjdeltah)

                    Else
                        _MassFlow = lstDblCompCap(Count) / Me.dblDeltaH

                        Me.lstDblMassFlow.Add(_MassFlow)

                        Me.lstAdjustedMassFlow.Add(_MassFlow * dblRGvol / dbldesiredRGvol)

                    End If

                    Me.EnthalpySH = objclsrefprop.SuperHeatEnthalpy(Me.lstDblDewPtEvapTemp(Count) + Me.EvapSuperHeat, Me.lstSuctionPressure(Count), strUnits, "")


                    Dim _cap = Round(Me.lstAdjustedMassFlow(Count) * (Round(EnthalpySH, 2) - Me.dblhNewSC), 3)


                    Me.lstEvapCapacity.Add(_cap)


                Next
            End If
            ' The chain runs for non-MT dx, cascadedx and booster, so non-MT dx and cascadedx pass
            ' through both the loop above and this chain.
            If Not strSystem.ToLower = "dx-dist" And Not strSystem.ToLower = "cascade" And Not strSystem.ToLower = "secondary" And Not strAppTempType.ToLower = "mt" Then


                Me.CalculateDesiredReturnGas()
                Me.dblEnthalpyRG = Me.GetSuperHeatEnthalpy()

                Me.CalculateSubCoolingEnthalpy()
                Me.CalculateDeltaH()
                Me.GetSpecificVol()
                Me.CalculateMassFlow()
                Me.GetEnthalpyAtSuperHeat()
                Me.CalcDesiredEnthalpySC()
                Me.GetDesiredEnthalpyRG()
                Me.CalcAdjustedDeltaH()
                Me.CalcDesiredSpVolume()
                Me.CalcAdjustedMassFlow()
                Me.CalcEvapCapacity()


            End If
            Select Case Me.strSystem.ToLower
                Case "dx", "dx-dist", "cascade", "cascadedx"
                    Me.CalculateNetEER()

                Case "secondary"
                    Me.CalculateNetEER()

                Case "booster"
                    Me.CalculateNetEER()

                Case "cascadedx"
                    Me.CalculateNetEER()

            End Select

            Me.TotalNetWEER = Me.CalculateNetWEER()

            ' For MT systems other than dx, LTLoad is set from GetLTLoadforMT after the EER steps
            ' and before the power totals.
            If strAppTempType.ToLower = "mt" And strSystem.ToLower <> "dx" Then
                LTLoad = Me.GetLTLoadforMT()
            End If

            Dim annualNetPower, co2Power As Double

            Dim Peak As Double
            ' annualNetPower is used as GetAnnualNetPower returns it, with no extra estimate terms
            ' added.
            annualNetPower = Me.GetAnnualNetPower(_condFanPwr, _pumpPwr)
            Dim co2TotalLeakage As Double
            co2TotalLeakage = Me.GetTotalCO2Leakage(strSystem, _leakRate, _refCharge)

            co2Power = Me.CalculateCO2Power(annualNetPower)

            Peak = Me.GetPeakPower()

            strGraphPar = Round(annualNetPower, 0) & "~:~" & Round(co2TotalLeakage, 0) & "~:~" & Round(co2Power, 0) & "~:~" & Round(Peak, 0)

            ClearAllLists()
            Return strGraphPar

        Catch ex As Exception
            ex.ToString()
            ClearAllLists()
        End Try

    End Function
    ''' <summary>
    ''' Returns a dimensionless factor in three steps. It solves for a corrected volume at rgtemp,
    ''' evaluates a clamped polynomial factor at agtemp, and scales that factor by corrected volume
    ''' over input volume. With both temperatures at 77 F (25 C) the result is exactly 1. If
    ''' anything throws, the function falls out of the Try and returns 0.
    ''' </summary>
    Public Function flowcf(ByVal ProdType As String, ByVal refr As String, ByVal rgtemp As Double, ByVal agtemp As Double, ByVal vol As Double) As Double
        ' this subroutine will submit for a given refrigerant and a given volume,
        ' temperature, and FAMLU, the specific volume at the reference point for the
        ' manifold. The reference point is always at 70 degrees Fahrenheit.
        ' cf  = volume correction factor
        ' lc  = volume temperature coefficient
        ' lp1 = volume pressure coefficient
        ' lp2 = volume pressure coefficient
        Try

            Dim fctsf, lc, lp1, lp2, _Tcf, _Vf, dblFlowcf, rgtempdiff, fctcf As Double
            Dim MaxVol, MinVol, Volf, VP_Flow As Double
            Dim MaxFlowcf, MinFlowcf As Double

            rgtemp = UnitConversion.UnitConvert(rgtemp, UConversion.Fahrenheit_To_Celcius, 9) 'ReturnGas temp is from input screen which is always in Fahrenheit
            agtemp = UnitConversion.UnitConvert(agtemp, UConversion.Fahrenheit_To_Celcius, 9) 'ReturnGas temp is from input screen which is always in Fahrenheit

            'fctsf is the correction factor specific to LPT or VI machine and has to be adjusted for R404A
            If ProdType = "D" Or ProdType = "S" Then
                If UCase(refr) = "R404A" Then
                    fctsf = 1.2
                Else
                    fctsf = 1.0
                End If
            Else
                fctsf = 1.0
            End If

            ' lp2 scales linearly with fctsf and _Tcf with its square, so for R404A _Tcf is
            ' 0.018368 * 1.44. A vol above 1 is capped at 1 before use.
            lc = 0.015
            If vol > 1 Then vol = 1.0
            lp1 = 0.0186
            lp2 = -0.03673 * fctsf
            _Tcf = 0.018368 * fctsf * fctsf
            _Vf = vol

            ' At exactly 25 C the temperature difference is zero, so the jump skips the solve and
            ' clamping and leaves _Vf equal to vol.
            If rgtemp = 25 Then
                GoTo Outside
            End If

            rgtempdiff = rgtemp - 25
            Volf = 0
            ' Newton iteration solving Volf*(1 + d*lp1) + Volf^2*d*lp2 + Volf^3*d*_Tcf = vol for
            ' Volf, with d = rgtemp - 25. The divisor is the derivative of the left side. Volf
            ' starts at 0, so the first pass runs whenever vol's magnitude exceeds 0.0001. It
            ' stops when successive estimates differ by at most 0.0001.
            Do While Abs(_Vf - Volf) > 0.0001
                Volf = _Vf
                VP_Flow = Volf * Volf
                dblFlowcf = Volf * VP_Flow
                _Vf = Volf - (Volf * (1 + rgtempdiff * lp1) + VP_Flow * rgtempdiff * lp2 + dblFlowcf * rgtempdiff * _Tcf - vol) / (1 + rgtempdiff * lp1 + 2 * Volf * rgtempdiff * lp2 + 3 * VP_Flow * rgtempdiff * _Tcf)
            Loop

            ' The solved volume is clamped between vol and vol / (1 + d*lc), the larger being the
            ' upper bound. For example, vol 1 and d -10 give bounds 1 to about 1.176.
            fctcf = vol / (1 + rgtempdiff * lc)

            MaxVol = vol
            MinVol = vol

            If fctcf >= MaxVol Then
                MaxVol = fctcf
            Else
                MinVol = fctcf
            End If


            If _Vf >= MaxVol Then
                _Vf = MaxVol
            ElseIf _Vf <= MinVol Then
                _Vf = MinVol
            End If

Outside:

            Volf = _Vf        'Need to do this as the logic does not work for temp less than 25 degree celcius

            VP_Flow = Volf * Volf
            ' The factor is evaluated at the desired gas temperature with d = agtemp - 25, using
            ' the solved volume, and clamped between 1 and 1 + d*lc. At agtemp 25 C both bounds
            ' are 1, so the factor is 1.
            rgtempdiff = agtemp - 25
            dblFlowcf = 1 + rgtempdiff * lp1 + Volf * rgtempdiff * lp2 + VP_Flow * rgtempdiff * _Tcf
            fctcf = (1 + rgtempdiff * lc)

            MaxFlowcf = 1.0
            MinFlowcf = 1.0

            If fctcf >= MaxFlowcf Then
                MaxFlowcf = fctcf
            Else
                MinFlowcf = fctcf
            End If

            If dblFlowcf >= MaxFlowcf Then
                dblFlowcf = MaxFlowcf
            ElseIf dblFlowcf <= MinFlowcf Then
                dblFlowcf = MinFlowcf
            End If

            ' Scaling by Volf / vol leaves the clamped factor unchanged when no volume correction
            ' occurred, as at rgtemp 25 C.
            dblFlowcf = dblFlowcf * Volf / vol

            Return dblFlowcf
        Catch ex As Exception
        End Try
    End Function

End Class
