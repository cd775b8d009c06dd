' Computes one compressor rating point at a given RPM and returns it as a pipe-delimited string.
' PerfVals_VSD first checks the point against the operating envelope and converts metric inputs to
' Fahrenheit. It then resolves the return-gas temperature from the Defaults mode and, for 407C,
' moves to mid-point pressures or temperatures. The four coefficient strings are evaluated with
' Calc20, and capacity and mass flow are corrected for the actual suction density through property
' calls on objclsRefrigProps. A discharge figure comes from an isentropic compression estimate or
' from CalcDischargeTemp_. Slot 0 of the result holds a status code, and any runtime error returns
' "|0|".
Option Strict Off
Option Explicit On
Imports System.Math

Partial Public Class clsCalculations

    ''' <summary>
    ''' Te and Tc are in Celsius when UseMetric is True and in Fahrenheit otherwise. cc, ww, aa and
    ''' mm are pipe-delimited coefficient lists for Calc20. Defaults selects how RGSH, SC_File,
    ''' RG_File and SH_File set suction conditions. CFH of zero selects the rated-flow path. The
    ''' returned string has ten numeric slots plus the message text str.
    ''' </summary>
    Public Function PerfVals_VSD(ByVal Te As Double, ByVal Tc As Double, ByVal RPM As Double, ByVal refr As String, ByVal RGSH As Double, _
            ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, _
            ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, _
            ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, _
            ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, _
            ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, _
            Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, _
            Optional ByVal UseTemplate As String = "") As String

        ' Any runtime error jumps to ErrHnd and returns only "|0|". The explicit GoTo ErrHnd lines
        ' also end there: an unknown Defaults value, unsupported units, a non-positive Vratio, or
        ' -999 pressures.
        On Error GoTo ErrHnd

        ' Names in this Dim that lack their own As clause take the Double of the next As clause.
        ' So cap, cflow, pow and ccap are Double arrays with indexes 0 to 20, and Vol_Flow is a
        ' Double too.
        Dim cap(20), cflow(20), pow(20), ccap(20), Vol_Flow, CC_Mass As Double
        Dim PerformanceString As String
        Dim j, m As Integer
        Dim MF, T_crit, CorrSH As Double
        Dim blnConstSH As Boolean

        Dim QatUE, QatM, PatUE, PatM, EERatUE As Double
        Dim informationfold As String 'holds the discharge temperature result

        Dim prod() As String
        ' Slot 0 is the status: 1 normal, 2 outside operating limits, 3 inside the restricted
        ' envelope, 4 superheat too low. Slots 1 to 9 hold the results, and any slot not assigned
        ' on a path stays 0.
        Dim PerfVals(9) As Double

        Dim str As String

        'Early Entry Stuff
        Dim P_mid As Double

        Dim Q_Evap, h_Dis As Double
        Dim InletLiq_T_Tc As Double
        Dim Vol_Flow_E As Double
        Dim P_dew_mid, P_dew_mid_E, P_mid_M, QatMid As Double

        Dim P_Tc_E, P_b_Tc_E, P_Te_E, P_b_Te_E, T_b_Tc_E, T_b_Tc_E_SC, T_b_Tc_mid_E, T_b_E_Ted, T_b_Te_E_ted, T_b_Te_mid_E As Double
        Dim h_b_L_SC, h_b_L_Te, h_d_V_Te, h_b_L_SC_b_L_Te, h_b_L_SC_d_V_Te, T_b_Te_E, T_d_Te_E, temp_Te, temp_Tc As Double
        Dim ER, VHratio, v_g_P_Te_Tc_SCT_b_Te, v_g_P_Te_TcRG, T_b_Te_E_FileSC, T_b_Te_E_SC, h_g_P_Te_TcRG, h_b_L_SC_file, Vol_Flow_M_star As Double
        Dim h_g_P_Te_Tc_SCT_b_Te, Q_Evap_M, MF_M, Q_Evap_E, T_d_Tc_E, T_b_Tc_E_FileSC As Double
        Dim deltaH_evap, deltaH_cond, TotalEnthalpy, vg_Tc_Te, Vair, Vol_Flow_d, Vratio, xx As Double
        Dim Entropy_Suc_new, T_ps_new, h_g_P_Te_TcRGNew As Double
        Dim Apply_Envelope As Boolean
        Dim TempString As String

        'for manual override use
        Dim TcTemp As Double
        ' TcTemp keeps the caller's Tc before metric conversion or mid-point replacement. The
        ' English-unit discharge temperature call uses this value rather than the adjusted Tc.
        TcTemp = Tc

        TempString = System.Windows.Forms.Application.StartupPath

        ' Status starts as normal and is overwritten only by the envelope and superheat checks
        ' below.
        PerfVals(0) = 1

        str = "Envelope Restrictions will be shown here."
        Dim blnEnvelope As Single
        ' Restricted-envelope checking is enabled only when RestrictEnvString holds something
        ' other than an empty string or a lone "|".
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            blnEnvelope = 0
        Else
            blnEnvelope = 1
        End If

        'Double check envelope //////////////////////////////////////////////////////////////
        If objclsTemplates.outsideEnv_(Te, Tc, 0, EnvString) = 1 And blnForceCalc = False Then
            ' This is the outside-limits branch. Only the pressure slots 7 and 8 are filled here,
            ' so capacity, power and flow slots stay 0 in the returned string.
            PerfVals(0) = 2
            str = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."

            ' For "704A" no pressures are computed, so slots 7 and 8 come from zero pressures.
            If refr <> "704A" Then
                If UseMetric = True Then
                    Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                    Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                    ' SC is a temperature difference, so it is only scaled by 9/5 with no offset;
                    ' for example 5 C of subcooling becomes 9 F.
                    SC = SC * 9 / 5
                    P_dew_mid_E = objclsRefrigProps.P_Dew(refr, Tc)
                    P_mid_M = objclsRefrigProps.P_Dew(refr, Te)
                Else
                    P_dew_mid_E = objclsRefrigProps.P_Dew(refr, Tc)
                    P_mid_M = objclsRefrigProps.P_Dew(refr, Te)
                End If

                If refr = "407C" Then
                    ' For 407C, a MidDewFlag of "D" forces the mid-temperature branch below. In
                    ' that branch the flag also keeps Te and Tc unchanged.
                    If MidDewFlag = "D" Then
                        ConvMid_Dew = True
                    End If
                End If

                ' Mid-pressure path: the condensing pressure becomes the average of the dew and
                ' bubble pressures at Tc. The suction pressure is rebuilt from an inlet
                ' temperature interpolated across the evaporating glide.
                If refr = "407C" And ConvMid_Dew = False Then
                    P_Tc_E = objclsRefrigProps.P_Dew(refr, Tc)

                    P_b_Tc_E = objclsRefrigProps.P_Bubble(refr, Tc)
                    P_dew_mid = (P_Tc_E + P_b_Tc_E) / 2
                    P_dew_mid_E = P_dew_mid

                    P_Te_E = objclsRefrigProps.P_Dew(refr, Te)

                    P_b_Te_E = objclsRefrigProps.P_Bubble(refr, Te)
                    P_mid = (P_Te_E + P_b_Te_E) / 2
                    P_mid_M = P_mid

                    T_b_Tc_E = objclsRefrigProps.T_Bubble(refr, P_Tc_E)

                    InletLiq_T_Tc = T_b_Tc_E - SC 'Inlet Liquid Temperature (F)
                    h_b_L_SC = objclsRefrigProps.Enthalpy_L(refr, InletLiq_T_Tc)

                    ' Here h_b_L_Te and h_d_V_Te hold the bubble and dew temperatures at P_Te_E.
                    ' They are passed as temperatures to Enthalpy_L and Enthalpy_V on the next two
                    ' lines.
                    h_b_L_Te = objclsRefrigProps.T_Bubble(refr, P_Te_E)
                    h_d_V_Te = objclsRefrigProps.T_Dew(refr, P_Te_E)

                    h_b_L_SC_b_L_Te = objclsRefrigProps.Enthalpy_L(refr, h_b_L_Te)
                    h_b_L_SC_d_V_Te = objclsRefrigProps.Enthalpy_V(refr, h_d_V_Te, P_Te_E)
                    ' The inlet liquid enthalpy's fractional position between the saturated liquid
                    ' and vapor enthalpies is applied to the temperature glide. For example, at
                    ' 25% with bubble 15 F and dew 25 F, T_b_E_Ted is 17.5 F.
                    T_b_E_Ted = (h_b_L_SC - h_b_L_SC_b_L_Te) / (h_b_L_SC_d_V_Te - h_b_L_SC_b_L_Te) * (h_d_V_Te - h_b_L_Te) + h_b_L_Te

                    ' This averages the interpolated inlet temperature with the dew temperature,
                    ' giving the mid-glide evaporating temperature.
                    T_b_Te_E_ted = (T_b_E_Ted + h_d_V_Te) / 2

                    ' P_mid_M becomes the average of the bubble pressure at that mid-glide
                    ' temperature and the dew pressure at Te.
                    P_mid_M = (objclsRefrigProps.P_Bubble(refr, T_b_Te_E_ted) + P_Te_E) / 2 'corrected 5/3/2008
                End If


                ' In this branch P_dew_mid_E stays the dew pressure at Tc, because P_dew_mid is
                ' computed but not copied into it.
                If ConvMid_Dew = True Then 'Makes E*= M* (condenser performs as it would in the evaporator condition and evaporator performs as it would in the condensing condition
                    P_Tc_E = objclsRefrigProps.P_Dew(refr, Tc)

                    P_b_Tc_E = objclsRefrigProps.P_Bubble(refr, Tc)
                    P_dew_mid = (P_Tc_E + P_b_Tc_E) / 2

                    P_Te_E = objclsRefrigProps.P_Dew(refr, Te)

                    T_b_Tc_E = objclsRefrigProps.T_Bubble(refr, P_Tc_E)
                    ' The condensing mid temperature is the average of the bubble temperature at
                    ' the Tc dew pressure and Tc itself.
                    T_b_Tc_mid_E = (T_b_Tc_E + Tc) / 2
                    T_b_Tc_E_SC = T_b_Tc_E - SC

                    h_b_L_SC = objclsRefrigProps.Enthalpy_L(refr, T_b_Tc_E_SC)
                    T_b_Te_E = objclsRefrigProps.T_Bubble(refr, P_Te_E)

                    T_d_Te_E = objclsRefrigProps.T_Dew(refr, P_Te_E)

                    h_b_L_Te = objclsRefrigProps.Enthalpy_L(refr, T_b_Te_E)
                    h_d_V_Te = objclsRefrigProps.Enthalpy_V(refr, T_d_Te_E, P_Te_E)

                    ' This uses the same glide interpolation as the mid-pressure path, but with
                    ' real liquid and vapor enthalpies. If h_b_L_SC lies 40% of the way from
                    ' h_b_L_Te to h_d_V_Te, the result is 40% along from T_b_Te_E to T_d_Te_E.
                    T_b_Te_E_ted = (h_b_L_SC - h_b_L_Te) / (h_d_V_Te - h_b_L_Te) * (T_d_Te_E - T_b_Te_E) + T_b_Te_E

                    T_b_Te_mid_E = (T_b_Te_E_ted + T_d_Te_E) / 2


                    'added after converting to mid dew
                    temp_Te = Te
                    temp_Tc = Tc
                    ' Te and Tc are replaced only for 407C with a flag other than "D". For other
                    ' refrigerants passed with ConvMid_Dew True, the values are computed but the
                    ' temperatures are kept.
                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            'do nothing
                        Else
                            Te = T_b_Te_mid_E
                            Tc = T_b_Tc_mid_E
                        End If
                    End If

                End If

                ' P_Dew returning -999 is treated as a failed lookup, and the function returns
                ' "|0|".
                If P_dew_mid_E = -999 Or P_mid_M = -999 Then
                    GoTo ErrHnd
                End If
            End If


            If UseMetric = True Then
                ' Format returns a string with one decimal, and Option Strict Off converts it back
                ' into the Double slot.
                PerfVals(7) = Format(Round(objclsRefrigProps.Cnvrt(P_mid_M, "PSItoBAR"), 1), "###.0")
                PerfVals(8) = System.Math.Round(objclsRefrigProps.Cnvrt(P_dew_mid_E, "PSItoBAR"), 0)
            Else
                ' English pressures have 14.7 subtracted. Below 10 they keep one decimal,
                ' otherwise they are whole numbers; for example 20.0 gives 5.3 and 60.0 gives 45.
                If P_mid_M - 14.7 < 10 Then
                    PerfVals(7) = System.Math.Round(P_mid_M - 14.7, 1)
                Else
                    PerfVals(7) = System.Math.Round(P_mid_M - 14.7, 0)
                End If
                PerfVals(8) = System.Math.Round(P_dew_mid_E - 14.7, 0)
            End If
        Else
            ' A return of 0 from outsideEnv_ against RestrictEnvString sets status 3 and the
            ' restriction notes. Unlike status 2, the calculation still continues.
            If blnEnvelope = 1 Then 'if envelope checked for new autorating/ autobalancing for efficiency checks only
                If objclsTemplates.outsideEnv_(Te, Tc, blnEnvelope, RestrictEnvString) = 0 Then
                    str = EnvelopeRestrictionNotes
                    PerfVals(0) = 3
                Else
                    str = "Envelope Restrictions will be shown here."
                End If
            End If

            ' RGSH is converted as an absolute temperature in "RG" mode and as a difference in
            ' "SH" mode. UsefulSH and SC are always differences.
            If UseMetric = True Then
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                SC = SC * 9 / 5
                UsefulSH = UsefulSH * 9 / 5
                If Defaults = "RG" Then
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                ElseIf Defaults = "SH" Then
                    RGSH = RGSH * 9 / 5
                End If
            End If

            'calculates rg sh for defaults = y
            If Defaults = "Y" Then
                ' "Y" takes subcooling from the file. With ConstSH "Y" or "YES"
                ' (case-insensitive), both CorrSH and RG_File become Te plus SH_File; otherwise
                ' the file return-gas temperature is used as is.
                blnConstSH = False

                SC = SC_File

                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    CorrSH = Te + SH_File
                    RG_File = Te + SH_File
                Else
                    CorrSH = RG_File
                End If
            ElseIf Defaults = "RG" Then
                ' In "RG" mode RGSH is the absolute return-gas temperature. RG_File is rebuilt
                ' from SH_File only when ConstSH says yes.
                blnConstSH = False
                CorrSH = RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If
            ElseIf Defaults = "SH" Then
                blnConstSH = False
                ' In "SH" mode RGSH is superheat above Te; for example Te 20 F with RGSH 20 gives
                ' CorrSH 40 F.
                CorrSH = Te + RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If
            Else
                ' Any other Defaults value, including an empty string, returns "|0|".
                GoTo ErrHnd
            End If

            ' The return gas must exceed Te by 5 F unless ProdType is "V" or Defaults is "Y". For
            ' example, Te 20 with CorrSH 23 fails, since 23 is less than 25.
            If CorrSH < Te + 5 And ProdType <> "V" And Defaults <> "Y" Then
                If UseMetric = True Then
                    str = "Compressor superheat too low.  Return gas temperature must be greater than " & Round(objclsRefrigProps.Cnvrt(Te + 5, "FtoC"), 1)
                Else
                    str = "Compressor superheat too low.  Return gas temperature must be greater than " & Te + 5
                End If

                ' Status 4 skips all calculations, so slots 1 to 9 stay 0 and str carries the
                ' message.
                PerfVals(0) = 4

            Else 'get on with Calcs

                m = -1
                PerformanceString = ""
                ' Pieces 1 through Length-2 are copied, skipping the empty pieces made by the
                ' leading and trailing "|". So "|1.5|2|3|" gives five pieces and fills cap(0) to
                ' cap(2). Text-to-Double conversion relies on Option Strict Off, and more than 21
                ' values raises an index error that goes to ErrHnd.
                prod = cc.Split("|")

                For j = 1 To prod.Length - 2
                    cap(j - 1) = prod(j)
                Next

                prod = ww.Split("|")
                For j = 1 To prod.Length - 2
                    cflow(j - 1) = prod(j)
                Next

                prod = aa.Split("|")
                For j = 1 To prod.Length - 2
                    pow(j - 1) = prod(j)
                Next

                prod = mm.Split("|")
                For j = 1 To prod.Length - 2
                    ccap(j - 1) = prod(j)
                Next

                'Capacity Calcs
                If refr <> "704A" Then
                    ' Dew pressures at the converted Tc and Te are the default condensing and
                    ' suction pressures for every property call below. The 407C blocks may
                    ' overwrite them.
                    P_dew_mid_E = objclsRefrigProps.P_Dew(refr, Tc)
                    P_mid_M = objclsRefrigProps.P_Dew(refr, Te)
                    If P_dew_mid_E = -999 Or P_mid_M = -999 Then
                        GoTo ErrHnd
                    End If
                End If


                ''''''''''Get mid-dew point conditions for 407C *********************************
                If refr = "407C" Then
                    If MidDewFlag = "D" Then
                        ConvMid_Dew = True
                    End If
                End If
                ' This repeats the outside-envelope mid-pressure derivation, now with the
                ' Fahrenheit temperatures. Afterwards P_dew_mid_E and P_mid_M are the averaged
                ' condensing pressure and the interpolated suction pressure.
                If refr = "407C" And ConvMid_Dew = False Then
                    P_Tc_E = objclsRefrigProps.P_Dew(refr, Tc)
                    P_b_Tc_E = objclsRefrigProps.P_Bubble(refr, Tc)
                    P_dew_mid = (P_Tc_E + P_b_Tc_E) / 2
                    P_dew_mid_E = P_dew_mid

                    P_Te_E = objclsRefrigProps.P_Dew(refr, Te)
                    P_b_Te_E = objclsRefrigProps.P_Bubble(refr, Te)
                    P_mid = (P_Te_E + P_b_Te_E) / 2
                    P_mid_M = P_mid

                    T_b_Tc_E = objclsRefrigProps.T_Bubble(refr, P_Tc_E)

                    InletLiq_T_Tc = T_b_Tc_E - SC 'Inlet Liquid Temperature (F)
                    h_b_L_SC = objclsRefrigProps.Enthalpy_L(refr, InletLiq_T_Tc)

                    h_b_L_Te = objclsRefrigProps.T_Bubble(refr, P_Te_E)
                    h_d_V_Te = objclsRefrigProps.T_Dew(refr, P_Te_E)

                    h_b_L_SC_b_L_Te = objclsRefrigProps.Enthalpy_L(refr, h_b_L_Te)
                    h_b_L_SC_d_V_Te = objclsRefrigProps.Enthalpy_V(refr, h_d_V_Te, P_Te_E)
                    T_b_E_Ted = (h_b_L_SC - h_b_L_SC_b_L_Te) / (h_b_L_SC_d_V_Te - h_b_L_SC_b_L_Te) * (h_d_V_Te - h_b_L_Te) + h_b_L_Te

                    T_b_Te_E_ted = (T_b_E_Ted + h_d_V_Te) / 2

                    P_mid_M = (objclsRefrigProps.P_Bubble(refr, T_b_Te_E_ted) + P_Te_E) / 2 'corrected 5/3/2008
                End If

                ' When this replaces Te and Tc for 407C, Calc20 below is evaluated at the
                ' mid-glide temperatures rather than the inputs.
                If ConvMid_Dew = True Then 'Makes E*= M* (condenser performs as it would in the evaporator condition and evaporator performs as it would in the condensing condition
                    P_Tc_E = objclsRefrigProps.P_Dew(refr, Tc)

                    P_b_Tc_E = objclsRefrigProps.P_Bubble(refr, Tc)
                    P_dew_mid = (P_Tc_E + P_b_Tc_E) / 2

                    P_Te_E = objclsRefrigProps.P_Dew(refr, Te)

                    T_b_Tc_E = objclsRefrigProps.T_Bubble(refr, P_Tc_E)
                    T_b_Tc_mid_E = (T_b_Tc_E + Tc) / 2 'moved 7/23/2014 for Mid dew update
                    T_b_Tc_E_SC = T_b_Tc_E - SC

                    h_b_L_SC = objclsRefrigProps.Enthalpy_L(refr, T_b_Tc_E_SC)
                    T_b_Te_E = objclsRefrigProps.T_Bubble(refr, P_Te_E)

                    T_d_Te_E = objclsRefrigProps.T_Dew(refr, P_Te_E)

                    h_b_L_Te = objclsRefrigProps.Enthalpy_L(refr, T_b_Te_E)
                    h_d_V_Te = objclsRefrigProps.Enthalpy_V(refr, T_d_Te_E, P_Te_E)

                    T_b_Te_E_ted = (h_b_L_SC - h_b_L_Te) / (h_d_V_Te - h_b_L_Te) * (T_d_Te_E - T_b_Te_E) + T_b_Te_E

                    T_b_Te_mid_E = (T_b_Te_E_ted + T_d_Te_E) / 2

                    'added after converting to mid dew
                    temp_Te = Te
                    temp_Tc = Tc
                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            'do nothing
                        Else
                            Te = T_b_Te_mid_E
                            Tc = T_b_Tc_mid_E
                        End If
                    End If
                End If

                ''''''''''Get mid-dew point conditions for 407C *********************************

                QatUE = Calc20(Te, Tc, cap, RPM)
                ' All four Calc20 evaluations share Te, Tc and RPM. cap gives QatUE, cflow gives
                ' QatMid, pow gives PatUE and ccap gives PatM. QatMid is later the divisor for the
                ' EER and mass-flow ratios.
                QatMid = Calc20(Te, Tc, cflow, RPM)


                ' For templates starting "HH", QatMid scaled by 3.41 is added to QatUE. Everything
                ' after this, including EERatUE, uses the summed value.
                If Left(UseTemplate, 2) = "HH" Then 'For heat pump templates
                    QatUE = QatUE + QatMid * 3.41
                End If

                PatUE = Calc20(Te, Tc, pow, RPM)
                PatM = Calc20(Te, Tc, ccap, RPM)

                'Now let's calculate MF
                EERatUE = QatUE / QatMid 'btuh per watt
                ' Apply_Envelope makes the English output use the early-entry values Q_Evap_M,
                ' Vol_Flow_E, MF_M and Q_Evap_E; metric output ignores it. A zero QatMid gives an
                ' infinite or NaN Double ratio rather than an error.
                Apply_Envelope = False

                'Get Mass_Flow at PH* then correct for VG
                'Early Entry**************************************************************************************

                If Defaults <> "Y" And (refr.Contains("407") Or refr.Contains("448") Or refr.Contains("449")) And ProdType.Length > 1 Then

                    ' Early entry runs only when Defaults is not "Y", the refrigerant name
                    ' contains 407, 448 or 449, and ProdType has more than one character.
                    Apply_Envelope = True

                    '**CALC ER**
                    ER = 0.02

                    '**CALC VHratio**
                    T_crit = 1.625 * Te + 130
                    ' The density correction is fully applied (1) when Tc exceeds 1.625*Te+130,
                    ' and partly (0.62) otherwise. For example, Te 20 gives 162.5, so Tc 165
                    ' selects 1 and Tc 120 selects 0.62.
                    If T_crit < Tc Then
                        VHratio = 1
                    Else
                        VHratio = 0.62
                    End If

                    '**Calc Vol_Flow M* **
                    v_g_P_Te_Tc_SCT_b_Te = objclsRefrigProps.Vapor_Vol(refr, CorrSH, P_mid_M)
                    ' These are specific volumes at the file return-gas temperature and at the
                    ' actual CorrSH, both at the suction pressure P_mid_M.
                    v_g_P_Te_TcRG = objclsRefrigProps.Vapor_Vol(refr, RG_File, P_mid_M)

                    'this needs to be the midpoint superheat since using midpoint densities
                    T_b_Te_E = objclsRefrigProps.T_Bubble(refr, P_dew_mid_E)
                    ' This is the bubble temperature at the condensing pressure, lowered by the
                    ' file subcooling to give the rated liquid inlet temperature.
                    T_b_Te_E_FileSC = T_b_Te_E - SC_File

                    h_g_P_Te_TcRG = objclsRefrigProps.Enthalpy_V(refr, RG_File, P_mid_M)
                    h_b_L_SC_file = objclsRefrigProps.Enthalpy_L(refr, T_b_Te_E_FileSC)

                    ' Rated capacity over the rated enthalpy rise gives the flow at file
                    ' conditions. Vol_Flow_E then scales it by 1+VHratio*(vRG/vCorrSH-1); a volume
                    ' ratio of 1.10 with VHratio 0.62 gives a factor of 1.062.
                    Vol_Flow_M_star = QatUE / (h_g_P_Te_TcRG - h_b_L_SC_file)

                    'M and E have same flow rates because the vapor inlet is at P dew for both. The actual superheat brings M and E to very similar enthalphy levels and if e uses the same superheat it will match perfectly
                    Vol_Flow_E = (1 + VHratio * (v_g_P_Te_TcRG / v_g_P_Te_Tc_SCT_b_Te - 1)) * Vol_Flow_M_star

                    'Capacity M (BTUH) ***
                    h_g_P_Te_Tc_SCT_b_Te = objclsRefrigProps.Enthalpy_V(refr, CorrSH, P_mid_M) ' the use of sh we set before.
                    T_b_Te_E_SC = T_b_Te_E - SC
                    h_b_L_SC = objclsRefrigProps.Enthalpy_L(refr, T_b_Te_E_SC)

                    ' Q_Evap_M is the corrected flow times the actual enthalpy rise, using the
                    ' input subcooling instead of SC_File.
                    Q_Evap_M = Vol_Flow_E * (h_g_P_Te_Tc_SCT_b_Te - h_b_L_SC)
                    ' MF_M is the corrected capacity divided by QatMid, the same ratio form as
                    ' EERatUE.
                    MF_M = Q_Evap_M / QatMid

                    'Capacity E & EER E
                    Q_Evap_E = Vol_Flow_E * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, P_mid_M) - h_b_L_SC)

                End If

                'END Early Entry *************************************************************************

                If refr = "407C" Then

                    ' For 407C, superheat is measured from the dew temperature at P_mid_M instead
                    ' of Te, so CorrSH and RG_File are rebuilt. Only here does Defaults "Y" set
                    ' blnConstSH True, which makes the discharge estimate use RG_File.
                    T_d_Tc_E = objclsRefrigProps.T_Dew(refr, P_mid_M)

                    'added after converting back to avg superheat
                    If Defaults = "Y" Then
                        blnConstSH = True
                        SC = SC_File
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                            CorrSH = T_d_Tc_E + SH_File
                            RG_File = T_d_Tc_E + SH_File
                        Else
                            CorrSH = RG_File
                        End If
                    ElseIf Defaults = "RG" Then
                        blnConstSH = False
                        CorrSH = RGSH
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                            RG_File = T_d_Tc_E + SH_File
                        End If
                    ElseIf Defaults = "SH" Then
                        blnConstSH = False
                        CorrSH = T_d_Tc_E + RGSH
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                            RG_File = T_d_Tc_E + SH_File
                        End If
                    Else
                        ' The same Defaults validation as before, so unknown modes return "|0|".
                        GoTo ErrHnd
                    End If

                    ' Tc becomes the bubble temperature at the condensing pressure for the later
                    ' discharge calculation.
                    Tc = objclsRefrigProps.T_Bubble(refr, P_dew_mid_E)
                End If
                T_b_Tc_E = objclsRefrigProps.T_Bubble(refr, P_dew_mid_E)
                T_b_Tc_E_FileSC = T_b_Tc_E - SC_File
                T_b_Tc_E_SC = T_b_Tc_E - SC
                h_g_P_Te_Tc_SCT_b_Te = objclsRefrigProps.Enthalpy_V(refr, CorrSH, P_mid_M)
                h_g_P_Te_TcRG = objclsRefrigProps.Enthalpy_V(refr, RG_File, P_mid_M)
                h_b_L_SC_file = objclsRefrigProps.Enthalpy_L(refr, T_b_Tc_E_FileSC)
                h_b_L_SC = objclsRefrigProps.Enthalpy_L(refr, T_b_Tc_E_SC)


                ' deltaH_evap is the rise from subcooled liquid to actual suction gas.
                ' TotalEnthalpy is the rise at file conditions, and dividing QatUE by it gives the
                ' rated flow.
                deltaH_evap = (h_g_P_Te_Tc_SCT_b_Te - h_b_L_SC)
                deltaH_cond = (h_g_P_Te_TcRG - h_g_P_Te_Tc_SCT_b_Te)
                TotalEnthalpy = (h_g_P_Te_TcRG - h_b_L_SC_file)

                ' The ratio vg_Tc_Te/Vair rescales the rated flow to the actual suction density. A
                ' warmer actual return gas has a larger Vair and so lowers the flow.
                vg_Tc_Te = objclsRefrigProps.Vapor_Vol(refr, RG_File, P_mid_M)
                Vair = objclsRefrigProps.Vapor_Vol(refr, CorrSH, P_mid_M)

                ' CFH is scaled by RPM with fixed constants before comparison. A zero input still
                ' gives zero and selects the rated path.
                CFH = CFH / 28320 * 60 * RPM

                ' On the rated path PatM ends as the corrected flow, QatUE as the corrected
                ' capacity, and EERatUE as the mass-flow ratio, not capacity over QatMid.
                If CFH = 0 Then
                    Vol_Flow = QatUE / TotalEnthalpy
                    Vol_Flow = Vol_Flow * vg_Tc_Te / Vair
                    Q_Evap = (Vol_Flow * deltaH_evap)
                    MF = Q_Evap / QatMid
                    QatUE = Q_Evap
                    PatM = Vol_Flow
                    EERatUE = MF
                Else
                    ' Vratio compares the rated flow with the scaled CFH, and a non-positive value
                    ' returns "|0|". flowcf receives only the first character of ProdType.
                    Vol_Flow_d = QatUE / TotalEnthalpy * vg_Tc_Te
                    Vratio = Vol_Flow_d / CFH
                    If Vratio <= 0 Then
                        GoTo ErrHnd
                    End If

                    xx = flowcf(Left(ProdType, 1), refr, RG_File, CorrSH, Vratio)

                    QatUE = (Vratio * xx * deltaH_evap * CFH) / Vair
                    PatM = QatUE / deltaH_evap
                    EERatUE = QatUE / QatMid

                End If

                ' For models starting "zw" (case-insensitive), PatM comes from Calc10 on the ccap
                ' coefficients, scaled by the same density ratio. This replaces both flow paths
                ' above.
                If Not Model Is Nothing Then
                    If Model.ToLower.StartsWith("zw") = True Then
                        PatM = Calc10(Te, Tc, ccap)
                        PatM = PatM * (vg_Tc_Te / Vair)
                    End If
                End If

                ' QatM uses only the useful superheat above Te, not the full CorrSH, so it is not
                ' larger than QatUE when UsefulSH is smaller.
                QatM = PatM * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, P_mid_M) - h_b_L_SC)

                'Start 407C capacity and MF comparison to Early Entry****************************************************************************************
                If refr <> "704A" Then
                    ' Discharge enthalpy is estimated isentropically. T_ps gives the temperature
                    ' at discharge pressure with the suction entropy, then Enthalpy_V gives h_Dis.
                    ' 407C uses the dew pressures P_Te_E and P_Tc_E, other refrigerants the mid
                    ' pressures. For "704A" both enthalpies stay 0, so CC_Mass is 0.
                    If blnConstSH = False Then
                        If refr = "407C" Then
                            Entropy_Suc_new = objclsRefrigProps.Entropy_V(refr, CorrSH, P_Te_E)
                            T_ps_new = objclsRefrigProps.T_ps(refr, P_Tc_E, Entropy_Suc_new)
                            h_Dis = objclsRefrigProps.Enthalpy_V(refr, T_ps_new, P_Tc_E)
                            h_g_P_Te_TcRGNew = objclsRefrigProps.Enthalpy_V(refr, CorrSH, P_Te_E)
                        Else
                            Entropy_Suc_new = objclsRefrigProps.Entropy_V(refr, CorrSH, P_mid_M)
                            T_ps_new = objclsRefrigProps.T_ps(refr, P_dew_mid_E, Entropy_Suc_new)
                            h_Dis = objclsRefrigProps.Enthalpy_V(refr, T_ps_new, P_dew_mid_E)
                            h_g_P_Te_TcRGNew = objclsRefrigProps.Enthalpy_V(refr, CorrSH, P_mid_M)
                        End If
                    Else 'constSH = True
                        ' With constant superheat the suction state is RG_File instead of CorrSH.
                        If refr = "407C" Then
                            Entropy_Suc_new = objclsRefrigProps.Entropy_V(refr, RG_File, P_Te_E)
                            T_ps_new = objclsRefrigProps.T_ps(refr, P_Tc_E, Entropy_Suc_new)
                            h_Dis = objclsRefrigProps.Enthalpy_V(refr, T_ps_new, P_Tc_E)
                            h_g_P_Te_TcRGNew = objclsRefrigProps.Enthalpy_V(refr, RG_File, P_Te_E)
                        Else
                            Entropy_Suc_new = objclsRefrigProps.Entropy_V(refr, RG_File, P_mid_M)
                            T_ps_new = objclsRefrigProps.T_ps(refr, P_dew_mid_E, Entropy_Suc_new)
                            h_Dis = objclsRefrigProps.Enthalpy_V(refr, T_ps_new, P_dew_mid_E)
                            h_g_P_Te_TcRGNew = objclsRefrigProps.Enthalpy_V(refr, RG_File, P_mid_M)
                        End If 'refr 407c
                    End If 'const sh
                End If 'refr 704

                ' For example, PatM 500, an enthalpy rise of 20 and QatMid 3000 give
                ' 100*500*0.2931*20/3000 = 97.7. Any result of 100 or more is replaced by 95.
                CC_Mass = 100 * PatM * 0.2931 * (h_Dis - h_g_P_Te_TcRGNew) / QatMid

                If CC_Mass >= 100 Then
                    CC_Mass = 95
                End If

                ' The unit choice is stored in shared fields before any CalcDischargeTemp_ call.
                blnIsMetricForDischargeTemp = UseMetric
                MFUnitsForDischargeTemp = MFUnits
                'if metric then convert
                If UseMetric = True Then
                    ' Only "watts" and "kcal/hr" (case-insensitive) are accepted; anything else
                    ' returns "|0|".
                    Select Case LCase(CapUnits)
                        Case "watts"
                            PerfVals(1) = myRound(objclsRefrigProps.Cnvrt(QatUE, "BTUHtoW"), 3, RoundingMethod)
                            PerfVals(9) = myRound(objclsRefrigProps.Cnvrt(QatM, "BTUHtoW"), 3, RoundingMethod)
                        Case "kcal/hr"
                            PerfVals(1) = myRound(objclsRefrigProps.Cnvrt(QatUE, "BTUHtokCalh"), 2, RoundingMethod)
                            PerfVals(9) = myRound(objclsRefrigProps.Cnvrt(QatM, "BTUHtokCalh"), 2, RoundingMethod)
                        Case Else
                            GoTo ErrHnd
                    End Select
                    PerfVals(2) = myRound(QatMid, 9, RoundingMethod)
                    PerfVals(3) = myRound(PatUE, 12, RoundingMethod)
                    ' Mass-flow units must be "g/s" or "kg/hr"; any other value returns "|0|".
                    Select Case LCase(MFUnits)
                        Case "g/s"
                            PerfVals(4) = System.Math.Round(objclsRefrigProps.Cnvrt(PatM, "LBHtoGS"), 0)
                        Case "kg/hr"
                            PerfVals(4) = System.Math.Round(objclsRefrigProps.Cnvrt(PatM, "LBStoKGH"), 0)
                        Case Else
                            GoTo ErrHnd
                    End Select
                    ' Slot 5 is EERatUE converted to COP, which on the rated path is the mass-flow
                    ' ratio.
                    PerfVals(5) = myRound(objclsRefrigProps.Cnvrt(EERatUE, "EERtoCOP"), 4, RoundingMethod)

                    ' The metric call passes the current Fahrenheit Tc, which may be a mid or
                    ' bubble value. It also passes already-rounded slots 4, 1 and 2 as flow,
                    ' capacity and power.
                    If blnIncDLT = True And blnFromRatingTable = True Then 'need to calc disch temp separately for metric and english
                        PerfVals(6) = CalcDischargeTemp_(refr, Te, Tc, CorrSH, SC, PerfVals(4), PerfVals(1), PerfVals(2), ProdType, AmbientTemp, AppCode, Model, False, 0, 0, 0, 0)
                    Else
                        PerfVals(6) = Math.Round(CC_Mass, 1)
                    End If
                    PerfVals(7) = Format(Round(objclsRefrigProps.Cnvrt(P_mid_M, "PSItoBAR"), 1), "###.0")
                    PerfVals(8) = System.Math.Round(objclsRefrigProps.Cnvrt(P_dew_mid_E, "PSItoBAR"), 0)
                Else
                    ' Early-entry mapping: slot 1 is Q_Evap_M, slot 4 Vol_Flow_E, slot 5 MF_M and
                    ' slot 9 Q_Evap_E.
                    If Apply_Envelope = True Then
                        PerfVals(1) = myRound(Q_Evap_M, 1, RoundingMethod)
                        PerfVals(2) = myRound(QatMid, 9, RoundingMethod)
                        PerfVals(3) = myRound(PatUE, 12, RoundingMethod)

                        PerfVals(4) = System.Math.Round(Vol_Flow_E, 0)
                        PerfVals(5) = myRound(MF_M, 5, RoundingMethod)
                        PerfVals(6) = System.Math.Round(CC_Mass, 1)

                        If P_mid_M - 14.7 < 10 Then
                            PerfVals(7) = System.Math.Round(P_mid_M - 14.7, 1)
                        Else
                            PerfVals(7) = System.Math.Round(P_mid_M - 14.7, 0)
                        End If
                        PerfVals(8) = System.Math.Round(P_dew_mid_E - 14.7, 0)
                        PerfVals(9) = myRound(Q_Evap_E, 1, RoundingMethod)
                    Else
                        ' In the standard mapping, slot 4 is PatM after the flow path or the "zw"
                        ' override.
                        PerfVals(1) = myRound(QatUE, 1, RoundingMethod)
                        PerfVals(2) = myRound(QatMid, 9, RoundingMethod)
                        PerfVals(3) = myRound(PatUE, 12, RoundingMethod)

                        PerfVals(4) = System.Math.Round(PatM, 0)
                        PerfVals(5) = myRound(EERatUE, 5, RoundingMethod)
                        PerfVals(6) = System.Math.Round(CC_Mass, 1)

                        If P_mid_M - 14.7 < 10 Then
                            PerfVals(7) = System.Math.Round(P_mid_M - 14.7, 1)
                        Else
                            PerfVals(7) = System.Math.Round(P_mid_M - 14.7, 0)
                        End If
                        PerfVals(8) = System.Math.Round(P_dew_mid_E - 14.7, 0)
                        PerfVals(9) = myRound(QatM, 1, RoundingMethod)
                    End If

                    ' Slot 6 is overwritten after both mappings. CalcDischargeTemp_ gets TcTemp,
                    ' the caller's original Tc, and its result is converted with CDbl.
                    If blnIncDLT = True And blnFromRatingTable = True Then
                        informationfold = CalcDischargeTemp_(refr, Te, TcTemp, CorrSH, SC, PerfVals(4), PerfVals(1), PerfVals(2), ProdType, AmbientTemp, AppCode, Model, False, 0, 0, 0, 0)
                        PerfVals(6) = CDbl(informationfold)
                    Else
                        PerfVals(6) = Math.Round(CC_Mass, 1)
                    End If

                End If

            End If
        End If  'included endif to integrate 407C Mid-dew change
10:
        ' Layout: "|status|1|2|3|4|5|6|7|8|message|9|". Slot 9 follows the message text, so
        ' readers must index by position.
        PerfVals_VSD = "|" & PerfVals(0) & "|" & PerfVals(1) & "|" & PerfVals(2) & "|" & PerfVals(3) & "|" & PerfVals(4) & "|" & PerfVals(5) & "|" & PerfVals(6) & "|" & PerfVals(7) & "|" & PerfVals(8) & "|" & str & "|" & PerfVals(9) & "|"
        Exit Function

ErrHnd:
        ' On failure only status 0 is returned, with no other fields or message.
        PerfVals_VSD = "|0|"
    End Function

End Class
