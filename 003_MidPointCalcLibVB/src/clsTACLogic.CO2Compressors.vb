' Estimates refrigerant mass flow, compressor power and discharge temperature for groups of
' booster compressors from ten-coefficient cubic curves held in class-level lists, with
' refrigerant properties looked up through objclsrefprop. The Sub functions evaluate their curves
' directly in Te and Tc. The Trans functions convert Te with (Te-32)*5/9 and evaluate at a
' pressure picked by CalculateOptimalP, divided by 14.5. Mass flows are scaled by the ratio of
' suction specific volumes at the old and new return-gas temperature, and the integer arguments
' multiply each curve's result by a compressor count. Every function but CalculateOptimalP
' swallows any exception and returns 0; CalculateOptimalP rethrows, so its failures reach the
' callers' handlers and also become 0.
Imports System.Math
Partial Public Class clsTACLogic

    ''' <summary>
    ''' Returns the total mass flow of the ZO34 and ZO104 groups at Te and Tc: each capacity curve
    ''' is divided by an enthalpy difference, the pair is weighted by the counts, and the sum is
    ''' scaled by a specific-volume ratio and rounded to 2 decimals. If any property call fails, the
    ''' exception is swallowed and 0 is returned.
    ''' </summary>
    Function CalculateSubMdot(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double, ByVal ZO34 As Integer, ByVal ZO104 As Integer) As Double
        Try
            Dim Capacity30, Capacity200, DeltaHB, DeltaHS, MS, MB, SubMdot, DsPb, DsPs, SMCF, BMCF As Double
            Dim vSmall, vSmallNew, vBig, vBigNew As Double
            ' DsPs is the suction pressure from Te. DsPb comes from Tc and is rounded to 2
            ' decimals, then turned back into a temperature (Tsb, 3 decimals), so DeltaHB is the
            ' saturation enthalpy after this rounded round trip.
            DsPs = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A") 'DsPressure small
            DsPb = System.Math.Round(objclsrefprop.SaturationPressure(Tc, 2, strUnits, "A"), 2) 'DsPressure big
            DeltaHS = objclsrefprop.SuperHeatEnthalpy(TRG, DsPs, strUnits, "")
            Dim Tsb As Double = System.Math.Round(objclsrefprop.SaturationTemperature(DsPb, 1, strUnits, "A"), 3)
            DeltaHB = System.Math.Round(objclsrefprop.SaturationEnthalpy(Tsb - 0, 1, strUnits), 2)
            vSmall = objclsrefprop.SuperHeatVolume(TRG, DsPs, "E", "") 'vSmall=1/density 
            vSmallNew = objclsrefprop.SuperHeatVolume(TRGNew, DsPs, "E", "")
            ' The curve terms come in the order 1, Te, Tc, Te², Te·Tc, Tc², Te³, Tc·Te², Te·Tc²,
            ' Tc³, so each list needs at least 10 entries. Te and Tc are used as passed, without
            ' conversion.
            Capacity30 = lstDblCompCap_BoosterZO34(0) + lstDblCompCap_BoosterZO34(1) * Te + lstDblCompCap_BoosterZO34(2) * Tc + lstDblCompCap_BoosterZO34(3) * Te ^ 2 + lstDblCompCap_BoosterZO34(4) * Te * Tc + lstDblCompCap_BoosterZO34(5) * Tc ^ 2 + lstDblCompCap_BoosterZO34(6) * Te ^ 3 + lstDblCompCap_BoosterZO34(7) * Tc * Te ^ 2 + lstDblCompCap_BoosterZO34(8) * Te * Tc ^ 2 + lstDblCompCap_BoosterZO34(9) * Tc ^ 3
            ' Dividing capacity by the enthalpy rise gives the flow of one compressor. If DeltaHS
            ' equals DeltaHB, this Double division yields Infinity or NaN rather than raising an
            ' exception.
            SMCF = Capacity30 / (DeltaHS - DeltaHB)
            Capacity200 = lstdblCompCap_BoosterZO104(0) + lstdblCompCap_BoosterZO104(1) * Te + lstdblCompCap_BoosterZO104(2) * Tc + lstdblCompCap_BoosterZO104(3) * Te ^ 2 + lstdblCompCap_BoosterZO104(4) * Te * Tc + lstdblCompCap_BoosterZO104(5) * Tc ^ 2 + lstdblCompCap_BoosterZO104(6) * Te ^ 3 + lstdblCompCap_BoosterZO104(7) * Tc * Te ^ 2 + lstdblCompCap_BoosterZO104(8) * Te * Tc ^ 2 + lstdblCompCap_BoosterZO104(9) * Tc ^ 3
            BMCF = Capacity200 / (DeltaHS - DeltaHB)
            ' The ratio vSmall/vSmallNew corrects for the return-gas temperature change at the
            ' same suction pressure. For example, with volumes 2.0 and 2.5 the ratio is 0.8, and
            ' SMCF 10, BMCF 20, ZO34 2, ZO104 1 give 0.8·(20+20) = 32.
            SubMdot = System.Math.Round(vSmall / vSmallNew * (ZO34 * SMCF + ZO104 * BMCF), 2)
            CalculateSubMdot = SubMdot

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Computes the same physical quantity as CalculateSubMdot, but it rounds the volumes and the
    ''' per-compressor flows to 2 decimals before combining them and leaves the total unrounded, so
    ''' the two results can differ slightly.
    ''' </summary>
    Function CalculateSubTotalMF(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double, ByVal intZO34 As Integer, ByVal intZO104 As Integer) As Double
        'Calculates mass flow of the sub booster
        Try


            'calculate capacity
            Dim DsPs, DsPb, Tsb As Double
            Dim Capacity34, Capacity104, DeltaHS, DeltaHB, dblSMCF, dblBMCF, dblTMF, dblSMF, dblBMF, MdotSmall, MdotBig As Double
            Dim vSmall, vSmallNew, vBig, vBigNew As Double
            DsPs = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A") 'DsPressure small
            DsPb = System.Math.Round(objclsrefprop.SaturationPressure(Tc, 2, strUnits, "A"), 2) 'DsPressure big
            DeltaHS = objclsrefprop.SuperHeatEnthalpy(TRG, DsPs, strUnits, "")
            Tsb = System.Math.Round(objclsrefprop.SaturationTemperature(DsPb, 1, strUnits, "A"), 3)
            DeltaHB = System.Math.Round(objclsrefprop.SaturationEnthalpy(Tsb - 0, 1, strUnits), 2) 'ENTHALPY SATURATION=1  'ENTHALPY LIQUID =0
            ' Because both volumes are rounded to 2 decimals, the ratio uses the rounded values. A
            ' new volume that rounds to 0 makes the ratio Infinity.
            vSmall = System.Math.Round(objclsrefprop.SuperHeatVolume(TRG, DsPs, "E", ""), 2) 'vSmall=1/density 
            vSmallNew = System.Math.Round(objclsrefprop.SuperHeatVolume(TRGNew, DsPs, "E", ""), 2)
            Capacity34 = lstDblCompCap_BoosterZO34(0) + lstDblCompCap_BoosterZO34(1) * Te + lstDblCompCap_BoosterZO34(2) * Tc + lstDblCompCap_BoosterZO34(3) * Te ^ 2 + lstDblCompCap_BoosterZO34(4) * Te * Tc + lstDblCompCap_BoosterZO34(5) * Tc ^ 2 + lstDblCompCap_BoosterZO34(6) * Te ^ 3 + lstDblCompCap_BoosterZO34(7) * Tc * Te ^ 2 + lstDblCompCap_BoosterZO34(8) * Te * Tc ^ 2 + lstDblCompCap_BoosterZO34(9) * Tc ^ 3
            dblSMCF = System.Math.Round(Capacity34 / (DeltaHS - DeltaHB), 2)
            ' As the code stands, MdotBig is built from the ZO34 curve and MdotSmall from the
            ' ZO104 curve, and they are weighted by intZO34 and intZO104 respectively.
            MdotBig = dblSMCF * (vSmall / vSmallNew)
            Capacity104 = lstdblCompCap_BoosterZO104(0) + lstdblCompCap_BoosterZO104(1) * Te + lstdblCompCap_BoosterZO104(2) * Tc + lstdblCompCap_BoosterZO104(3) * Te ^ 2 + lstdblCompCap_BoosterZO104(4) * Te * Tc + lstdblCompCap_BoosterZO104(5) * Tc ^ 2 + lstdblCompCap_BoosterZO104(6) * Te ^ 3 + lstdblCompCap_BoosterZO104(7) * Tc * Te ^ 2 + lstdblCompCap_BoosterZO104(8) * Te * Tc ^ 2 + lstdblCompCap_BoosterZO104(9) * Tc ^ 3
            dblBMCF = System.Math.Round(Capacity104 / (DeltaHS - DeltaHB), 2)
            MdotSmall = dblBMCF * (vSmall / vSmallNew)
            ' Example: MdotBig 8, MdotSmall 12, intZO34 2 and intZO104 1 give 2·8 + 1·12 = 28.
            dblTMF = MdotBig * intZO34 + MdotSmall * intZO104
            CalculateSubTotalMF = dblTMF

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the scaled mass flow of the Booster12 and Booster15 groups. Each group's flow curve
    ''' is evaluated at the converted Te and at the pressure that CalculateOptimalP picks for that
    ''' group, then corrected by the suction-volume ratio. x30 does not enter the result.
    ''' </summary>
    Function CalculateTransMdot(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal x12 As Integer, ByVal x15 As Integer, ByVal x30 As Integer) As Double
        Dim TransMdot, MdotB12F, MdotB12P, MdotB15F, MdotB15P, CompPowerRL, Ts20, DsPs As Double
        Dim vSuction, vSuctionNew As Double
        Dim Pdesorption, PDis As Double
        Dim DsPRG As Double
        Try

            ' Applies (Te-32)*5/9, the Fahrenheit-to-Celsius formula, and uses the result as the
            ' curves' first variable.
            CompPowerRL = (Te - 32) * 5 / 9
            DsPs = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            vSuction = objclsrefprop.SuperHeatVolume(RG, DsPs, "E", "")
            vSuctionNew = objclsrefprop.SuperHeatVolume(NewRG, DsPs, "E", "")
            ' Each group gets its own optimal pressure, because CalculateOptimalP weighs that
            ' group's own power and flow curves.
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_Booster12, lstDblMassFlow_Booster12)
            ' Dividing by 14.5 matches the VSuction value CalculateOptimalP fed to the same
            ' curves, so each flow is evaluated at the point the scan chose.
            DsPRG = Pdesorption / 14.5
            MdotB12F = lstDblMassFlow_Booster12(0) + lstDblMassFlow_Booster12(1) * CompPowerRL + lstDblMassFlow_Booster12(2) * DsPRG + lstDblMassFlow_Booster12(3) * CompPowerRL ^ 2 + lstDblMassFlow_Booster12(4) * CompPowerRL * DsPRG + lstDblMassFlow_Booster12(5) * DsPRG ^ 2 + lstDblMassFlow_Booster12(6) * CompPowerRL ^ 3 + lstDblMassFlow_Booster12(7) * DsPRG * CompPowerRL ^ 2 + lstDblMassFlow_Booster12(8) * CompPowerRL * DsPRG ^ 2 + lstDblMassFlow_Booster12(9) * DsPRG ^ 3 'value for BMR12F 
            MdotB12F = MdotB12F * vSuction / vSuctionNew
            'DSP15
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_Booster15, lstDblMassFlow_Booster15)
            DsPRG = Pdesorption / 14.5
            MdotB15F = lstDblMassFlow_Booster15(0) + lstDblMassFlow_Booster15(1) * CompPowerRL + lstDblMassFlow_Booster15(2) * DsPRG + lstDblMassFlow_Booster15(3) * CompPowerRL ^ 2 + lstDblMassFlow_Booster15(4) * CompPowerRL * DsPRG + lstDblMassFlow_Booster15(5) * DsPRG ^ 2 + lstDblMassFlow_Booster15(6) * CompPowerRL ^ 3 + lstDblMassFlow_Booster15(7) * DsPRG * CompPowerRL ^ 2 + lstDblMassFlow_Booster15(8) * CompPowerRL * DsPRG ^ 2 + lstDblMassFlow_Booster15(9) * DsPRG ^ 3 'value for BMR15F 
            MdotB15F = MdotB15F * vSuction / vSuctionNew
            ' The 7936.6414 factor is applied once to the weighted sum here. CalculateTransLoaded
            ' applies it to each compressor's flow instead, and it does not round.
            TransMdot = System.Math.Round(7936.6414 * (x12 * MdotB12F + x15 * MdotB15F), 2)
            CalculateTransMdot = TransMdot

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Works like CalculateTransMdot, returning intx12·MdotB12F + intx15·MdotB15F. It calls
    ''' CalculateOptimalP four times, and each call may scan up to 1901 property lookups, so this
    ''' method is comparatively slow.
    ''' </summary>
    Function CalculateTransLoaded(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal intx12 As Integer, ByVal intx15 As Integer, ByVal intx30 As Integer) As Double
        Dim TransMdot, MdotB12F, MdotB12P, MdotB15F, MdotB15P, MdotB30F, MdotB104F, CompPowerRL, Ts20, DsPs As Double
        Dim dblTransMdot As Double = 0
        Dim Pdesorption, PDis As Double
        Dim AA, DsPRG, DsPSuc, DsPsIdeal, DeltaT, DeltaHT, DsPRG12, DsPRG15 As Double
        Dim vSuction, vSuctionNew As Double
        Try
            CompPowerRL = (Te - 32) * 5 / 9
            DsPs = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            vSuction = objclsrefprop.SuperHeatVolume(RG, DsPs, "E", "")
            vSuctionNew = objclsrefprop.SuperHeatVolume(NewRG, DsPs, "E", "")
            'DSP12
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_Booster12, lstDblMassFlow_Booster12)
            DsPRG = Pdesorption / 14.5
            MdotB12F = lstDblMassFlow_Booster12(0) + lstDblMassFlow_Booster12(1) * CompPowerRL + lstDblMassFlow_Booster12(2) * DsPRG + lstDblMassFlow_Booster12(3) * CompPowerRL ^ 2 + lstDblMassFlow_Booster12(4) * CompPowerRL * DsPRG + lstDblMassFlow_Booster12(5) * DsPRG ^ 2 + lstDblMassFlow_Booster12(6) * CompPowerRL ^ 3 + lstDblMassFlow_Booster12(7) * DsPRG * CompPowerRL ^ 2 + lstDblMassFlow_Booster12(8) * CompPowerRL * DsPRG ^ 2 + lstDblMassFlow_Booster12(9) * DsPRG ^ 3 'value for BMR12F 
            ' Scaling each flow by 7936.6414 before the volume ratio gives the same product as
            ' scaling the weighted sum afterwards.
            MdotB12F = MdotB12F * 7936.6414
            MdotB12F = MdotB12F * vSuction / vSuctionNew
            'DSP15
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_Booster15, lstDblMassFlow_Booster15)
            DsPRG = Pdesorption / 14.5
            MdotB15F = lstDblMassFlow_Booster15(0) + lstDblMassFlow_Booster15(1) * CompPowerRL + lstDblMassFlow_Booster15(2) * DsPRG + lstDblMassFlow_Booster15(3) * CompPowerRL ^ 2 + lstDblMassFlow_Booster15(4) * CompPowerRL * DsPRG + lstDblMassFlow_Booster15(5) * DsPRG ^ 2 + lstDblMassFlow_Booster15(6) * CompPowerRL ^ 3 + lstDblMassFlow_Booster15(7) * DsPRG * CompPowerRL ^ 2 + lstDblMassFlow_Booster15(8) * CompPowerRL * DsPRG ^ 2 + lstDblMassFlow_Booster15(9) * DsPRG ^ 3 'value for BMR15F 
            MdotB15F = MdotB15F * 7936.6414
            MdotB15F = MdotB15F * vSuction / vSuctionNew
            'ZO34
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_BoosterZO34, lstDblMassFlow_BoosterZO34)
            DsPRG = Pdesorption / 14.5
            MdotB30F = lstDblMassFlow_BoosterZO34(0) + lstDblMassFlow_BoosterZO34(1) * CompPowerRL + lstDblMassFlow_BoosterZO34(2) * DsPRG + lstDblMassFlow_BoosterZO34(3) * CompPowerRL ^ 2 + lstDblMassFlow_BoosterZO34(4) * CompPowerRL * DsPRG + lstDblMassFlow_BoosterZO34(5) * DsPRG ^ 2 + lstDblMassFlow_BoosterZO34(6) * CompPowerRL ^ 3 + lstDblMassFlow_BoosterZO34(7) * DsPRG * CompPowerRL ^ 2 + lstDblMassFlow_BoosterZO34(8) * CompPowerRL * DsPRG ^ 2 + lstDblMassFlow_BoosterZO34(9) * DsPRG ^ 3
            MdotB30F = MdotB30F / dblDeltaH
            MdotB30F = MdotB30F * vSuction / vSuctionNew
            'ZO104
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_BoosterZO104, lstdblMassFlow_BoosterZO104)
            DsPRG = Pdesorption / 14.5
            MdotB104F = lstdblMassFlow_BoosterZO104(0) + lstdblMassFlow_BoosterZO104(1) * CompPowerRL + lstdblMassFlow_BoosterZO104(2) * DsPRG + lstdblMassFlow_BoosterZO104(3) * CompPowerRL ^ 2 + lstdblMassFlow_BoosterZO104(4) * CompPowerRL * DsPRG + lstdblMassFlow_BoosterZO104(5) * DsPRG ^ 2 + lstdblMassFlow_BoosterZO104(6) * CompPowerRL ^ 3 + lstdblMassFlow_BoosterZO104(7) * DsPRG * CompPowerRL ^ 2 + lstdblMassFlow_BoosterZO104(8) * CompPowerRL * DsPRG ^ 2 + lstdblMassFlow_BoosterZO104(9) * DsPRG ^ 3
            MdotB104F = MdotB104F / dblDeltaH
            MdotB104F = MdotB104F * vSuction / vSuctionNew
            ' Only the Booster12 and Booster15 flows reach the result. The value is not rounded.
            dblTransMdot = intx12 * MdotB12F + intx15 * MdotB15F
            CalculateTransLoaded = dblTransMdot

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the combined power of the Booster12 and Booster15 groups. It uses the same optimal
    ''' pressures as CalculateTransMdot for the same Te, Tgas and RG, with no volume-ratio
    ''' correction.
    ''' </summary>
    Function CalculateTransPower(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal NewRG As Double, ByVal x12 As Integer, ByVal x15 As Integer, ByVal x30 As Integer) As Double
        Dim TransPower, PwrB12F, PwrB12P, PwrB15F, PwrB15P, CompPowerRL, Ts20, DsPs As Double
        Dim Pdesorption, PDis, DsPRG As Double

        Try
            CompPowerRL = (Te - 32) * 5 / 9
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_Booster12, lstDblMassFlow_Booster12)
            DsPRG = Pdesorption / 14.5
            'call function CalculateOptimalP to get pdesorption(DsPRG), then calculate PwrB12F
            PwrB12F = lstdblCompPow_Booster12(0) + lstdblCompPow_Booster12(1) * CompPowerRL + lstdblCompPow_Booster12(2) * DsPRG + lstdblCompPow_Booster12(3) * CompPowerRL ^ 2 + lstdblCompPow_Booster12(4) * CompPowerRL * DsPRG + lstdblCompPow_Booster12(5) * DsPRG ^ 2 + lstdblCompPow_Booster12(6) * CompPowerRL ^ 3 + lstdblCompPow_Booster12(7) * DsPRG * CompPowerRL ^ 2 + lstdblCompPow_Booster12(8) * CompPowerRL * DsPRG ^ 2 + lstdblCompPow_Booster12(9) * DsPRG ^ 3
            'call function CalculateOptimalP to get pdesorption(DsPRG), then calculate PwrB15F
            Pdesorption = CalculateOptimalP(Te, Tgas, RG, lstdblCompPow_Booster15, lstDblMassFlow_Booster15)
            DsPRG = Pdesorption / 14.5
            PwrB15F = lstdblCompPow_Booster15(0) + lstdblCompPow_Booster15(1) * CompPowerRL + lstdblCompPow_Booster15(2) * DsPRG + lstdblCompPow_Booster15(3) * CompPowerRL ^ 2 + lstdblCompPow_Booster15(4) * CompPowerRL * DsPRG + lstdblCompPow_Booster15(5) * DsPRG ^ 2 + lstdblCompPow_Booster15(6) * CompPowerRL ^ 3 + lstdblCompPow_Booster15(7) * DsPRG * CompPowerRL ^ 2 + lstdblCompPow_Booster15(8) * CompPowerRL * DsPRG ^ 2 + lstdblCompPow_Booster15(9) * DsPRG ^ 3
            ' Math.Round without a digit count rounds to a whole number, and by default a value
            ' exactly halfway goes to the even neighbour, so 2.5 becomes 2.
            TransPower = System.Math.Round(x12 * PwrB12F + x15 * PwrB15F)
            CalculateTransPower = TransPower

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Estimates the discharge temperature. It first finds the mass flow from Capacity, then the
    ''' discharge enthalpy from Power, reduces that enthalpy by a KA-weighted loss, and converts the
    ''' result back through objclsrefprop.T_pe at the discharge pressure.
    ''' </summary>
    Function CalculateDLTEst(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double, ByVal Capacity As Double, ByVal Power As Double, ByVal KA As Double) As Double
        Dim DLT, Twb, TsPb, DsPb, DsPs, DeltaHB, DeltaHS, Twd, Tpe, ZM, Tsub, Tsc As Double
        Try
            DsPs = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A")
            DsPb = objclsrefprop.SaturationPressure(Tc, 2, strUnits, "A")
            DeltaHS = System.Math.Round(objclsrefprop.SuperHeatEnthalpy(RG, DsPs, strUnits, ""), 2)
            TsPb = objclsrefprop.SaturationTemperature(DsPb, 1, strUnits, "A")
            ' Subtracting SC from the saturation temperature at the discharge pressure gives the
            ' temperature at which the liquid enthalpy DeltaHB is read.
            Tsub = TsPb - SC
            DeltaHB = System.Math.Round(objclsrefprop.SaturationEnthalpy(Tsub, 1, strUnits), 2)
            ' ZM is the mass flow. If DeltaHS equals DeltaHB, ZM is Infinity, and Twb then equals
            ' DeltaHS.
            ZM = Capacity / (DeltaHS - DeltaHB)
            ' Power is divided by ZM·0.2931 to give an enthalpy rise, which is added to the
            ' suction enthalpy.
            Twb = Power / (ZM * 0.2931) + DeltaHS
            Tpe = objclsrefprop.T_pe(DsPb, Twb)
            Twd = 95
            ' Twd is fixed at 95. The enthalpy drops by KA·(Tpe−95)/ZM, so a larger KA or a lower
            ' flow cools the estimate more, and a Tpe below 95 raises it.
            Tsc = Twb - KA * (Tpe - Twd) / ZM
            DLT = objclsrefprop.T_pe(DsPb, Tsc)
            CalculateDLTEst = DLT

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Returns the pressure at which MassFlow * (DeltaHS - DeltaHT) / CompPower peaks for one
    ''' booster's pair of curves. Both lists need at least 10 coefficients. Any exception is
    ''' passed on to the caller.
    ''' </summary>
    Function CalculateOptimalP(ByVal Te As Double, ByVal Tgas As Double, ByVal RG As Double, ByVal lstdblCompPow As List(Of Double), ByVal lstDblMassFlow As List(Of Double)) As Double
        ' AddTemp is the scan step, set to 1 before the loop, so returning StartTemp − AddTemp
        ' steps back to the previous pressure.
        Dim AddTemp As Integer = 0
        Dim CompPowerRL, CompPower, TRG, DeltaHS, DeltaHT, DsPs, MassFlow, VSuction, OptInQ, PerformanceIndex, MaxPerformance, DsPdesorption, Optimal, MidPoint As Double
        Dim StartTemp, TempLimit, StartPress, StartEnth As Integer
        Dim DsPb As Double
        Dim Twb As Double
        Try
            MaxPerformance = 0
            CompPowerRL = (Te - 32) * 5 / 9
            DsPs = objclsrefprop.SaturationPressure(Te, 2, strUnits, "A") 'get press from temp from refprop
            DeltaHS = objclsrefprop.SuperHeatEnthalpy(RG, DsPs, strUnits, "")
            ' Below this Tgas threshold no scan runs, and only the first branch's saturation
            ' lookup is used.
            MidPoint = 87.76076

            ' If Tgas less than midpoint of each plant:
            If Tgas < MidPoint Then
                ' In this branch the result is the saturation pressure of Tgas, rounded to 2
                ' decimals.
                Optimal = System.Math.Round(objclsrefprop.SaturationPressure(Tgas, 2, strUnits, "A"), 2) 'ON THE SATURATION LINE CONVERT TEMP TO PRESSURE
                CalculateOptimalP = Optimal

            Else
                'optimal calculations 
                AddTemp = 1
                ' The loop variable is a pressure in the units SuperHeatEnthalpy takes, stepped by
                ' 1 from 1100 to 3000. It is passed directly as the property argument and, divided
                ' by 14.5, as the curve variable.
                For StartTemp = 1100 To 3000
                    DeltaHT = objclsrefprop.SuperHeatEnthalpy(Tgas, StartTemp, strUnits, "") 'B11=DELTA H SAVE AS LOGIC ONLY(INTERMEDIATE VARIABLE) YOU DONT SAVE ON FILE
                    VSuction = StartTemp / 14.5
                    CompPower = lstdblCompPow(0) + lstdblCompPow(1) * CompPowerRL + lstdblCompPow(2) * VSuction + lstdblCompPow(3) * CompPowerRL ^ 2 + lstdblCompPow(4) * CompPowerRL * VSuction + lstdblCompPow(5) * VSuction ^ 2 + lstdblCompPow(6) * CompPowerRL ^ 3 + lstdblCompPow(7) * VSuction * CompPowerRL ^ 2 + lstdblCompPow(8) * CompPowerRL * VSuction ^ 2 + lstdblCompPow(9) * VSuction ^ 3 'B14= BCOMPPOWER
                    MassFlow = lstDblMassFlow(0) + lstDblMassFlow(1) * CompPowerRL + lstDblMassFlow(2) * VSuction + lstDblMassFlow(3) * CompPowerRL ^ 2 + lstDblMassFlow(4) * CompPowerRL * VSuction + lstDblMassFlow(5) * VSuction ^ 2 + lstDblMassFlow(6) * CompPowerRL ^ 3 + lstDblMassFlow(7) * VSuction * CompPowerRL ^ 2 + lstDblMassFlow(8) * CompPowerRL * VSuction ^ 2 + lstDblMassFlow(9) * VSuction ^ 3 'G11=CALCULATE BMFLOWNR
                    ' The flow is scaled by the same factor the Trans functions use, so the ratio
                    ' is computed on that scale.
                    MassFlow = MassFlow * 7936.6414
                    OptInQ = MassFlow * (DeltaHS - DeltaHT)
                    ' A CompPower of 0 makes this Infinity or NaN, and NaN is neither greater nor
                    ' less than MaxPerformance, so that step changes nothing.
                    PerformanceIndex = OptInQ / CompPower
                    ' The scan stops at the first drop and returns the step just before it. For
                    ' example, indexes of 5, 6 and 5.9 at 1100, 1101 and 1102 return 1101. A
                    ' negative index at 1100 already returns 1099.
                    If PerformanceIndex < MaxPerformance Then 'Cell H13 In Excel Function Does Not Calc Backwards 
                        StartTemp = StartTemp - AddTemp
                        Optimal = StartTemp
                        CalculateOptimalP = Optimal
                        Return Optimal
                    ElseIf PerformanceIndex > MaxPerformance Then
                        MaxPerformance = PerformanceIndex
                        Optimal = StartTemp
                    End If
                Next
                ' If the index never drops, this is the last step that raised the maximum, up to
                ' 3000. If no index is above 0, Optimal stays 0.
                CalculateOptimalP = Optimal
            End If
        Catch ex As Exception
            ' Rethrowing hands the error to the calling function, whose empty handler then makes
            ' that function return 0.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Returns the total power of the ZO34 and ZO104 groups from their power curves, evaluated in
    ''' the unconverted Te and Tc and weighted by the counts. It makes no property calls.
    ''' </summary>
    Function CalculateSubPower(ByVal Te As Double, ByVal Tc As Double, ByVal TRG As Double, ByVal TRGNew As Double, ByVal ZO34 As Integer, ByVal ZO104 As Integer) As Double
        Try
            Dim CompPowerSmall, CompPowerLarge, SubPower As Double
            CompPowerSmall = lstdblCompPow_BoosterZO34(0) + lstdblCompPow_BoosterZO34(1) * Te + lstdblCompPow_BoosterZO34(2) * Tc + lstdblCompPow_BoosterZO34(3) * Te ^ 2 + lstdblCompPow_BoosterZO34(4) * Te * Tc + lstdblCompPow_BoosterZO34(5) * Tc ^ 2 + lstdblCompPow_BoosterZO34(6) * Te ^ 3 + lstdblCompPow_BoosterZO34(7) * Tc * Te ^ 2 + lstdblCompPow_BoosterZO34(8) * Te * Tc ^ 2 + lstdblCompPow_BoosterZO34(9) * Tc ^ 3
            CompPowerLarge = lstdblCompPow_BoosterZO104(0) + lstdblCompPow_BoosterZO104(1) * Te + lstdblCompPow_BoosterZO104(2) * Tc + lstdblCompPow_BoosterZO104(3) * Te ^ 2 + lstdblCompPow_BoosterZO104(4) * Te * Tc + lstdblCompPow_BoosterZO104(5) * Tc ^ 2 + lstdblCompPow_BoosterZO104(6) * Te ^ 3 + lstdblCompPow_BoosterZO104(7) * Tc * Te ^ 2 + lstdblCompPow_BoosterZO104(8) * Te * Tc ^ 2 + lstdblCompPow_BoosterZO104(9) * Tc ^ 3
            ' Example: powers 3 and 5 with ZO34 2 and ZO104 1 give 11. The sum is not rounded.
            SubPower = ZO34 * CompPowerSmall + ZO104 * CompPowerLarge
            CalculateSubPower = SubPower
        Catch ex As Exception

        End Try
    End Function

End Class
