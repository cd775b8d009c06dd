' Computes one compressor rating point from the evaporating temperature Te and condensing
' temperature Tc and returns it as a pipe-delimited record. If the point falls outside the
' operating envelope, only the status and two pressures are filled in. Otherwise, metric inputs
' are first converted to °F-based units. Pipe-delimited arrays are evaluated through Calc10,
' corrected with refrigerant properties from objclsRefrigProps, combined into capacity, power,
' flow, efficiency and pressure values, and rounded into CalcRec. The string "|0|" is returned
' when the inputs cannot be used.
Option Strict Off
Option Explicit On

Partial Public Class clsCalculations

    Public Function PerfVals_Vapor1_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "", Optional ByRef EnvelopeRestrictionNotes As String = "") As String
        Dim DischTempBasedOnSat, SucEnthalpy, LiqTemp_N, RGPress_R, Pcon As Double
        Dim Linedrop, TotPressDrop, Disch_dlta_P, EER, Power, Amp As Double
        Dim PressureInterested, TDP, LiquidLineTemp_N_06072012 As Double
        Dim LLT_R_06072012 As Object
        Dim CondLiqEnth_R, LiqTemp_R, RGEnth1, RGEnth_C, RGEnth2, RGVol1, RGVol_C, CorrFlow As Double
        Dim FlowRate1, Tdis, CapUsed, InHeat, DischHP, HP, HP1, HP2 As Double
        Dim LiquidLineTempOrSubCooling_calc, LiquidLineTempOrSubCooling_ent As Double
        Dim BasedOnRating, EconPress, SucLineV_Sat, TdpDewTemp, Suc_Line_V As Double
        Dim SubCooling_ForInterp_R, SubCoolingEnth, SubCooling07242012, SubCoolingEnth_Ent As Double
        Dim EconHeat, EconLiqEnth, DischargeTemp, EconDewPress, EconFlow As Double
        Dim Entropy, IsenDischTemp, DischEnthalpy, DischHT, UsefulCapacity As Double
        Dim blnBasedOnDefaultArrangement As Boolean
        Dim i As Integer
        Dim para() As String
        Dim CalcRec(19) As Double
        Dim ceTemp(10) As Double
        Dim ap50CalcArray(10) As Double
        Dim ap20TempArray(10) As Double
        Dim FtTemp1(10) As Double
        Dim SampleInputTemp(10) As Double

        Dim WatThisOut As String = ""
        Dim Notes As String = "Envelope Restrictions will be shown here."
        Dim ThisOut, ceString As String
        Dim EnvelopeAltRestrictionNotesForBulletin As Single

        'If no restrictions imposed
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            EnvelopeAltRestrictionNotesForBulletin = 0
        Else
            EnvelopeAltRestrictionNotesForBulletin = 1
        End If

        ' When the point is outside EnvString and blnForceCalc is False, status 2 is reported with
        ' only the dew pressures at Tc and Te; every other CalcRec slot stays 0. Te and Tc are
        ' still in the caller's units here, so metric values are converted to °F inside each P_Dew
        ' call.
        If objclsTemplates.outsideEnv_(Te, Tc, EnvelopeAltRestrictionNotesForBulletin, EnvString) = 1 And blnForceCalc = False Then
            CalcRec(0) = 2
            Notes = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."
            If UseMetric = True Then
                PressureInterested = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Tc, "CtoF"))
                TDP = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Te, "CtoF"))
            Else
                PressureInterested = objclsRefrigProps.P_Dew(refr, Tc)
                TDP = objclsRefrigProps.P_Dew(refr, Te)
            End If
            ' A -999 from either pressure lookup abandons the record and returns "|0|".
            If PressureInterested = -999 Or TDP = -999 Then
                GoTo myend
            End If

            If UseMetric = True Then
                ' Format yields text that Option Strict Off converts back to Double when it is
                ' stored.
                CalcRec(7) = Microsoft.VisualBasic.Format(System.Math.Round(objclsRefrigProps.Cnvrt(TDP, "PSItoBAR"), 1), "###.0")
                CalcRec(8) = System.Math.Round(objclsRefrigProps.Cnvrt(PressureInterested, "PSItoBAR"), 0)
            Else
                ' Pressures are reported less 14.7 and keep one decimal only below 10; for
                ' example, 20.5 gives 5.8, while 60.3 gives 46.
                If TDP - 14.7 < 10 Then
                    CalcRec(7) = System.Math.Round(TDP - 14.7, 1)
                Else
                    CalcRec(7) = System.Math.Round(TDP - 14.7, 0)
                End If
                CalcRec(8) = System.Math.Round(PressureInterested - 14.7, 0)
            End If
        Else
            Dim tmp As Double

            ' Absolute temperatures go through CtoF, but differences such as superheat and
            ' subcooling are only scaled by 9/5, so a 5 °C subcooling becomes 9 °F. With "Const
            ' Liq", SC holds a liquid temperature, so it takes the full conversion.
            If UseMetric = True Then
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                UsefulSH = UsefulSH * 9 / 5
                If cmbAutoSC = "Const Liq" Then
                    SC = objclsRefrigProps.Cnvrt(SC, "CtoF")
                Else
                    SC = SC * 9 / 5
                End If

                ' With "RG", RGSH is an absolute return-gas temperature; with "SH", it is a
                ' superheat difference.
                If Defaults = "RG" Then
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                ElseIf Defaults = "SH" Then
                    RGSH = RGSH * 9 / 5
                End If

                CondSC = CondSC * 9 / 5
                TD = TD * 9 / 5
                ESH = ESH * 9 / 5
            End If

            ' tmp becomes the suction vapor temperature actually used, while RG_File stays the
            ' file's reference temperature. With "SH", Te = 20 and RGSH = 20 give tmp = 40. With a
            ' constant-superheat flag of Y or YES, RG_File is rebuilt as Te + SH_File. Any other
            ' Defaults value returns "|0|".
            If Defaults = "Y" Then
                blnBasedOnDefaultArrangement = True
                SC = SC_File
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then RG_File = Te + SH_File
                tmp = RG_File
            ElseIf Defaults = "RG" Then
                blnBasedOnDefaultArrangement = False
                tmp = RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then RG_File = Te + SH_File
            ElseIf Defaults = "SH" Then
                blnBasedOnDefaultArrangement = False
                tmp = Te + RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then RG_File = Te + SH_File
            Else
                GoTo myend
            End If

            ' Each string is split on "|" and its first and last elements are dropped, so
            ' "|1.5|2|3|" fills slots 0 to 2 with 1.5, 2 and 3. At most eleven inner fields fit
            ' the eleven-slot arrays, and every field must convert with CDbl.
            ceString = cc
            para = ceString.Split(CChar("|"))
            For i = 1 To para.Length - 2
                ceTemp(i - 1) = CDbl(para(i))
            Next

            ceString = ww
            para = ceString.Split(CChar("|"))
            For i = 1 To para.Length - 2
                ap50CalcArray(i - 1) = CDbl(para(i))
            Next

            ceString = aa
            para = ceString.Split(CChar("|"))
            For i = 1 To para.Length - 2
                ap20TempArray(i - 1) = CDbl(para(i))
            Next

            ceString = mm
            para = ceString.Split(CChar("|"))
            For i = 1 To para.Length - 2
                FtTemp1(i - 1) = CDbl(para(i))
            Next

            ceString = SIT_c
            para = ceString.Split(CChar("|"))
            For i = 1 To para.Length - 2
                SampleInputTemp(i - 1) = CDbl(para(i))
            Next

            ' Status 3 marks a point inside the restricted envelope. Later code keeps this status
            ' instead of overwriting it with 1.
            If EnvelopeAltRestrictionNotesForBulletin = 1 Then
                If objclsTemplates.outsideEnv_(Te, Tc, EnvelopeAltRestrictionNotesForBulletin, RestrictEnvString) = 0 Then
                    Notes = "Envelope Restrictions will be shown here."
                    CalcRec(0) = 3
                Else
                    Notes = "Envelope Restrictions will be shown here."
                End If
            End If

            ' From here, Te and Tc are in °F, so these dew pressures and the bubble temperature at
            ' the condensing pressure are in imperial units.
            PressureInterested = objclsRefrigProps.P_Dew(refr, Tc)
            TDP = objclsRefrigProps.P_Dew(refr, Te)
            LiquidLineTemp_N_06072012 = objclsRefrigProps.T_Bubble(refr, PressureInterested)
            ' The same Te and Tc are evaluated against three parsed arrays. Tdis later becomes
            ' CalcRec(2), and Power is scaled by the voltage-dependent factor before it becomes
            ' CalcRec(3).
            Tdis = Calc10(Te, Tc, ap50CalcArray)
            Power = Calc10(Te, Tc, ap20TempArray)
            FlowRate1 = Calc10(Te, Tc, FtTemp1)
            ' CLng rounds TestedVolts to a whole number before the factor lookup.
            Amp = DetermineAmpFactor_(CLng(TestedVolts), Freq, UseVoltCode, Phase, ProdType)

            Power = Power * Amp

            RGEnth1 = objclsRefrigProps.Enthalpy_V(refr, tmp, TDP)
            RGEnth_C = objclsRefrigProps.Enthalpy_V(refr, RG_File, TDP)

            LLT_R_06072012 = LiquidLineTemp_N_06072012 - CondSC
            CondLiqEnth_R = objclsRefrigProps.Enthalpy_L(refr, LLT_R_06072012)
            ' The fixed formula gives 45 for Te = 20 and Tc = 100, because 16 + 50 - 21 = 45.
            ' Otherwise the SampleInputTemp array is evaluated instead.
            If blnUseNewSITEquation = True Then
                LiquidLineTempOrSubCooling_ent = 0.8 * Te + 0.5 * Tc - 21
                LiquidLineTempOrSubCooling_calc = LiquidLineTempOrSubCooling_ent
            Else
                LiquidLineTempOrSubCooling_ent = Calc10(Te, Tc, SampleInputTemp)
                LiquidLineTempOrSubCooling_calc = LiquidLineTempOrSubCooling_ent
            End If

            ' With "Auto", the liquid temperature is derived and SC is recomputed as bubble
            ' temperature minus liquid temperature minus CondSC. With "Const Liq", SC is itself
            ' the liquid temperature. With "Const SC", SC is subtracted from the bubble
            ' temperature. With any other value, LiqTemp_N and DischTempBasedOnSat stay 0.
            If cmbAutoSC = "Auto" Then
                LiqTemp_N = LiquidLineTempOrSubCooling_calc + TD
                SC = LiquidLineTemp_N_06072012 - LiqTemp_N - CondSC
                DischTempBasedOnSat = LiquidLineTempOrSubCooling_calc
            ElseIf cmbAutoSC = "Const Liq" Then
                DischTempBasedOnSat = SC - TD
                LiqTemp_N = SC
            ElseIf cmbAutoSC = "Const SC" Then
                LiqTemp_N = LiquidLineTemp_N_06072012 - SC - CondSC
                DischTempBasedOnSat = LiqTemp_N - TD
            End If
            LiqTemp_R = objclsRefrigProps.Enthalpy_L(refr, LiqTemp_N)
            RGVol_C = objclsRefrigProps.Vapor_Vol(refr, RG_File, TDP)
            RGVol1 = objclsRefrigProps.Vapor_Vol(refr, tmp, TDP)

            ' Flow is rescaled by the ratio of vapor specific volumes at the reference and actual
            ' suction temperatures. A flow of 100 with volumes 1.0 and 1.25 becomes 80.
            CorrFlow = FlowRate1 * RGVol_C / RGVol1
            FlowRate1 = CorrFlow
            ' Linedrop is flow times the enthalpy rise from liquid to suction vapor, and it is
            ' reported as CalcRec(1). It is also the numerator of EER.
            Linedrop = FlowRate1 * (RGEnth1 - LiqTemp_R)

            ' For models beginning with "zw" in any letter case, the ceTemp array replaces the
            ' enthalpy product, corrected by the same volume ratio.
            If Model.ToLower.StartsWith("zw") Then
                Linedrop = Calc10(Te, Tc, ceTemp)
                Linedrop = Linedrop * (RGVol_C / RGVol1)
            End If

            TotPressDrop = FlowRate1 * (CondLiqEnth_R - LiqTemp_R)
            BasedOnRating = CondLiqEnth_R
            EconPress = objclsRefrigProps.P_Dew(refr, LiquidLineTempOrSubCooling_calc)
            SucLineV_Sat = DischTempBasedOnSat + ESH

            TdpDewTemp = objclsRefrigProps.P_Dew(refr, DischTempBasedOnSat)
            Suc_Line_V = objclsRefrigProps.Enthalpy_V(refr, SucLineV_Sat, TdpDewTemp)
            ' Dividing the heat TotPressDrop by the enthalpy difference of the secondary stream
            ' gives that stream's flow. EconFlow below uses the same pattern.
            Disch_dlta_P = TotPressDrop / (Suc_Line_V - BasedOnRating)
            SubCooling_ForInterp_R = LiquidLineTemp_N_06072012 - CondSC
            SubCoolingEnth = objclsRefrigProps.Enthalpy_L(refr, SubCooling_ForInterp_R)

            SubCooling07242012 = LiquidLineTempOrSubCooling_ent + TD

            SubCoolingEnth_Ent = objclsRefrigProps.Enthalpy_L(refr, SubCooling07242012)
            EconHeat = FlowRate1 * (SubCoolingEnth - SubCoolingEnth_Ent)
            EconLiqEnth = SubCoolingEnth
            DischargeTemp = LiquidLineTempOrSubCooling_ent + TD
            EconDewPress = objclsRefrigProps.P_Dew(refr, LiquidLineTempOrSubCooling_ent)
            RGEnth2 = objclsRefrigProps.Enthalpy_V(refr, DischargeTemp, EconDewPress)
            EconFlow = EconHeat / (RGEnth2 - EconLiqEnth)

            ' Each of the three blocks takes the entropy at a suction state, finds the temperature
            ' with that entropy at the condensing pressure through T_ps, and multiplies flow by
            ' the enthalpy rise and the fixed factor. The three states use the secondary stream,
            ' the economizer stream and the main stream.
            Entropy = objclsRefrigProps.Entropy_V(refr, SucLineV_Sat, TdpDewTemp)
            IsenDischTemp = objclsRefrigProps.T_ps(refr, PressureInterested, Entropy)
            DischEnthalpy = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, PressureInterested)
            HP = 0.29307112 * Disch_dlta_P * (DischEnthalpy - Suc_Line_V)

            Entropy = objclsRefrigProps.Entropy_V(refr, DischargeTemp, EconDewPress)
            IsenDischTemp = objclsRefrigProps.T_ps(refr, PressureInterested, Entropy)
            DischEnthalpy = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, PressureInterested)
            HP2 = 0.29307112 * EconFlow * (DischEnthalpy - RGEnth2)

            Entropy = objclsRefrigProps.Entropy_V(refr, tmp, TDP)
            IsenDischTemp = objclsRefrigProps.T_ps(refr, PressureInterested, Entropy)
            DischEnthalpy = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, PressureInterested)
            HP1 = 0.29307112 * FlowRate1 * (DischEnthalpy - RGEnth1)

            ' The two compression terms are removed from the rated Tdis and the main terms are
            ' added back. The ratio of the result to the original value then scales the remainder
            ' once more. For Tdis = 1000, HP2 = 100, HP1 = 200 and HP = 150, CapUsed is 700, the
            ' interim value is 1050 and the ratio is 1.05, so the final value is 700 × 1.05 + 150
            ' + 200 = 1085.
            CapUsed = Tdis - HP2 - HP1
            InHeat = Tdis
            Tdis = CapUsed + HP + HP1
            DischHP = Tdis / InHeat
            Tdis = CapUsed * DischHP + HP + HP1

            EER = Linedrop / Tdis
            ' Useful capacity takes the vapor enthalpy at Te plus UsefulSH rather than at the
            ' suction temperature tmp.
            UsefulCapacity = FlowRate1 * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, TDP) - LiqTemp_R)

            ' Except for refrigerant 704A, the discharge-heat ratio is based on tmp when values
            ' were entered, and on RG_File when the file defaults were used.
            If refr <> "704A" Then
                If blnBasedOnDefaultArrangement = False Then
                    Entropy = objclsRefrigProps.Entropy_V(refr, tmp, TDP)
                    IsenDischTemp = objclsRefrigProps.T_ps(refr, PressureInterested, Entropy)
                    DischEnthalpy = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, PressureInterested)
                    SucEnthalpy = objclsRefrigProps.Enthalpy_V(refr, tmp, TDP)
                Else
                    Entropy = objclsRefrigProps.Entropy_V(refr, RG_File, TDP)
                    IsenDischTemp = objclsRefrigProps.T_ps(refr, PressureInterested, Entropy)
                    DischEnthalpy = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, PressureInterested)
                    SucEnthalpy = objclsRefrigProps.Enthalpy_V(refr, RG_File, TDP)
                End If
            End If

            DischHT = 100 * FlowRate1 * 0.2931 * (DischEnthalpy - SucEnthalpy) / Tdis

            ' Results of 100 or more are reported as 95.
            If DischHT >= 100 Then DischHT = 95

            CalcRec(2) = myRound(Tdis, 9, RoundingMethod)
            CalcRec(3) = myRound(Power, 12, RoundingMethod)

            ' These class-level fields hold the unit choice before CalcDischargeTemp_ runs below.
            blnIsMetricForDischargeTemp = UseMetric
            MFUnitsForDischargeTemp = MFUnits
            If UseMetric = True Then
                If CalcRec(0) <> 3 Then
                    CalcRec(0) = 1
                End If

                CalcRec(7) = Microsoft.VisualBasic.Format(System.Math.Round(objclsRefrigProps.Cnvrt(TDP, "PSItoBAR"), 1), "###.0")
                CalcRec(8) = System.Math.Round(objclsRefrigProps.Cnvrt(PressureInterested, "PSItoBAR"), 0)
                CalcRec(12) = System.Math.Round(objclsRefrigProps.Cnvrt(LiquidLineTempOrSubCooling_calc, "FtoC"), 1)

                ' Only "watts" and "kcal/hr" are matched, ignoring case. Any other CapUnits leaves
                ' slots 1, 10, 14 and 16 at 0, and MFUnits works the same way for slots 4 and 9.
                Select Case LCase(CapUnits)
                    Case "watts"
                        CalcRec(1) = myRound(objclsRefrigProps.Cnvrt(Linedrop, "BTUHtoW"), 3, RoundingMethod)
                        CalcRec(10) = System.Math.Round(objclsRefrigProps.Cnvrt(TotPressDrop, "BTUHtoW"), 0)
                        CalcRec(16) = myRound(objclsRefrigProps.Cnvrt(UsefulCapacity, "BTUHtoW"), 3, RoundingMethod)
                        CalcRec(14) = System.Math.Round(objclsRefrigProps.Cnvrt(Pcon, "BTUHtoW"), 0)
                    Case "kcal/hr"
                        CalcRec(1) = myRound(objclsRefrigProps.Cnvrt(Linedrop, "BTUHtokCalh"), 2, RoundingMethod)
                        CalcRec(10) = System.Math.Round(objclsRefrigProps.Cnvrt(TotPressDrop, "BTUHtokCalh"), 0)
                        CalcRec(16) = myRound(objclsRefrigProps.Cnvrt(UsefulCapacity, "BTUHtokCalh"), 2, RoundingMethod)
                        CalcRec(14) = System.Math.Round(objclsRefrigProps.Cnvrt(Pcon, "BTUHtokCalh"), 0)
                End Select

                Select Case LCase(MFUnits)
                    Case "g/s"
                        CalcRec(4) = System.Math.Round(objclsRefrigProps.Cnvrt(FlowRate1, "LBHtoGS"), 0)
                        CalcRec(9) = System.Math.Round(objclsRefrigProps.Cnvrt(Disch_dlta_P, "LBHtoGS"), 1)
                    Case "kg/hr"
                        CalcRec(4) = System.Math.Round(objclsRefrigProps.Cnvrt(FlowRate1, "LBStoKGH"), 0)
                        CalcRec(9) = System.Math.Round(objclsRefrigProps.Cnvrt(Disch_dlta_P, "LBStoKGH"), 1)
                End Select
                CalcRec(5) = myRound(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"), 4, RoundingMethod)
                CalcRec(6) = System.Math.Round(objclsRefrigProps.Cnvrt(LiqTemp_N, "FtoC"), 1)

                If chkEconomizer = True Then
                    CalcRec(11) = System.Math.Round(objclsRefrigProps.Cnvrt(EconPress, "PSItoBAR"), 1)
                    CalcRec(18) = System.Math.Round(objclsRefrigProps.Cnvrt(TdpDewTemp, "PSItoBAR"), 1)
                End If

                CalcRec(13) = System.Math.Round(objclsRefrigProps.Cnvrt(RGPress_R, "GPMtoM3H"), 2)
                ' The liquid temperature in "Const Liq" mode is converted as an absolute value; a
                ' subcooling difference is only scaled by 5/9.
                If cmbAutoSC = "Const Liq" Then
                    CalcRec(15) = System.Math.Round(objclsRefrigProps.Cnvrt(SC, "FtoC"), 1)
                Else
                    CalcRec(15) = System.Math.Round(SC * 5 / 9, 1)
                End If
                CalcRec(17) = System.Math.Round(objclsRefrigProps.Cnvrt(DischTempBasedOnSat, "FtoC"), 1)
                CalcRec(19) = System.Math.Round(DischHT, 1)

                ' The discharge temperature replaces CalcRec(6). It is computed from the already
                ' rounded and unit-converted CalcRec values, with subcooling recomputed as bubble
                ' temperature minus liquid temperature minus CondSC.
                If blnIncDLT And blnFromRatingTable Then
                    CalcRec(6) = CalcDischargeTemp_(refr, Te, Tc, tmp, LiquidLineTemp_N_06072012 - LiqTemp_N - CondSC, CalcRec(4), CalcRec(1), CalcRec(2), ProdType, AmbientTemp, AppCode, Model, True, CalcRec(17), CondSC, CalcRec(9), CalcRec(11))
                End If

            Else
                If CalcRec(0) <> 3 Then
                    CalcRec(0) = 1
                End If

                CalcRec(1) = myRound(Linedrop, 1, RoundingMethod)
                CalcRec(4) = System.Math.Round(FlowRate1, 0)
                CalcRec(5) = myRound(EER, 5, RoundingMethod)
                CalcRec(6) = System.Math.Round(LiqTemp_N, 1)

                ' Product type "B" reports this flow as a whole number; other types keep one
                ' decimal.
                If ProdType = "B" Then
                    CalcRec(9) = System.Math.Round(Disch_dlta_P, 0)
                Else
                    CalcRec(9) = System.Math.Round(Disch_dlta_P, 1)
                End If

                If TDP - 14.7 < 10 Then
                    CalcRec(7) = System.Math.Round(TDP - 14.7, 1)
                Else
                    CalcRec(7) = System.Math.Round(TDP - 14.7, 0)
                End If
                CalcRec(8) = System.Math.Round(PressureInterested - 14.7, 0)
                CalcRec(10) = System.Math.Round(TotPressDrop, 0)
                ' Economizer and intermediate pressures are always filled in imperial output. In
                ' metric output, they are filled only when chkEconomizer is set.
                CalcRec(11) = System.Math.Round(EconPress - 14.7, 1)
                CalcRec(12) = System.Math.Round(LiquidLineTempOrSubCooling_calc, 1)
                CalcRec(13) = System.Math.Round(RGPress_R, 2)
                CalcRec(14) = System.Math.Round(Pcon, 0)
                CalcRec(15) = System.Math.Round(SC, 1)
                CalcRec(16) = myRound(UsefulCapacity, 1, RoundingMethod)
                CalcRec(18) = System.Math.Round(TdpDewTemp - 14.7, 1)
                CalcRec(17) = System.Math.Round(DischTempBasedOnSat, 1)
                CalcRec(19) = System.Math.Round(DischHT, 1)

                If blnIncDLT And blnFromRatingTable Then
                    ceString = CalcDischargeTemp_(refr, Te, Tc, tmp, LiquidLineTemp_N_06072012 - LiqTemp_N - CondSC, CalcRec(4), CalcRec(1), CalcRec(2), ProdType, AmbientTemp, AppCode, Model, True, CalcRec(17), CondSC, CalcRec(9), CalcRec(11))
                    CalcRec(6) = ceString
                End If
            End If
        End If

        ' The record begins and ends with "|". It holds status CalcRec(0) through CalcRec(15),
        ' then Notes, then CalcRec(16) through CalcRec(19), so consumers must expect Notes as the
        ' seventeenth field.
        ThisOut = "|" & CalcRec(0) & "|" & CalcRec(1) & "|" & CalcRec(2) _
            & "|" & CalcRec(3) & "|" & CalcRec(4) & "|" & CalcRec(5) _
            & "|" & CalcRec(6) & "|" & CalcRec(7) & "|" & CalcRec(8) _
            & "|" & CalcRec(9) & "|" & CalcRec(10) & "|" & CalcRec(11) _
            & "|" & CalcRec(12) & "|" & CalcRec(13) & "|" & CalcRec(14) _
            & "|" & CalcRec(15) & "|" & Notes _
            & "|" & CalcRec(16) & "|"
        WatThisOut = ThisOut & CalcRec(17) & "|" & CalcRec(18) & "|"
        ThisOut = WatThisOut & CalcRec(19) & "|"
        PerfVals_Vapor1_ = ThisOut
        Exit Function

myend:
        ' This path is taken for an unknown Defaults value or a -999 pressure, and it returns only
        ' a zero status.
        PerfVals_Vapor1_ = "|0|"
    End Function


End Class
