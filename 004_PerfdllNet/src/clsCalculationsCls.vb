' Rates a compressor at one evaporating and condensing temperature from four pipe-delimited
' polynomial coefficient strings (capacity, power, current, mass flow) and returns the results as
' one pipe-delimited string. Control runs in a fixed order: envelope-restriction check,
' metric-to-Fahrenheit input conversion, choice of return gas temperature from Defaults and
' ConstSH, coefficient parsing, saturation pressures with optional glide compensation for 407C,
' polynomial evaluation through Calc10, and a superheat and subcooling correction based on
' enthalpy and specific volume. It then computes an isentropic-work ratio, converts and rounds the
' outputs, and writes them into PerfVals. PerfVals(0) carries a status: 1 normal, 3 outside the
' restricted envelope, 4 superheat too low. Any runtime error or unsupported option jumps to L1,
' which returns "|0|".
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Windows.Forms
Partial Public Class clsCalculations


#Region "ONLY Perf Values - used by 253 template"

    ''' <summary>
    ''' On success the result reads
    ''' "|status|cap|watts|amps|massflow|eer|vol|evap|cond|message|useful|", with the message text
    ''' placed between PerfVals(8) and PerfVals(9).
    ''' </summary>
    Function PerfVals_NoEnvelope(ByVal Te As Double, _
                                ByVal Tc As Double, _
                                ByVal refr As String, _
                                ByVal RGSH As Double, _
                                ByVal SC As Double, _
                                ByVal Defaults As String, _
                                ByVal ConvMid_Dew As Boolean, _
                                ByVal MidDewFlag As String, _
                                ByVal UseVoltCode As String, _
                                ByVal Freq As Integer, _
                                ByVal SC_File As Double, _
                                ByVal RG_File As Double, _
                                ByVal SH_File As Double, _
                                ByVal ConstSH As String, _
                                ByVal cc As String, _
                                ByVal ww As String, _
                                ByVal aa As String, _
                                ByVal mm As String, _
                                ByVal TestedVolts As Double, _
                                ByVal Phase As Integer, _
                                ByVal ProdType As String, _
                                ByVal CFH As Double, _
                                ByVal EnvString As String, _
                                ByVal RestrictEnvString As String, _
                                ByVal EnvelopeRestrictionNotes As String, _
                                ByVal UseMetric As Boolean, _
                                ByVal UsefulSH As Double, _
                                Optional ByVal CapUnits As String = "", _
                                Optional ByVal MFUnits As String = "", _
                                Optional ByVal RoundingMethod As Integer = 0, _
                                Optional ByVal UseTemplate As String = "") As String


        ' RoundingMethod default = 0= do rounding
        On Error GoTo L1
        ' Slot 0 holds the status code and slots 1 to 9 hold the outputs; slots that are never
        ' filled stay 0 in the returned string.
        Dim PerfVals(9) As Double
        ' Each coefficient array holds up to eleven values, and a twelfth field in a coefficient
        ' string raises an index error that On Error sends to L1.
        Dim coeff(10) As Double
        Dim coeffAE(10) As Double
        Dim coeffA(10) As Double
        Dim coeffMF(10) As Double
        Dim Cop As Double

        Dim Evap As Double
        Dim Press As Double
        Dim dh As Double
        Dim mfr As Double
        Dim strCoef As String
        Dim Count As Integer
        Dim i As Integer
        Dim RestrictEnv_1_0 As Single
        Dim RestrictEnv_Message As String
        Dim UseFacA As Boolean
        Dim AmpFactor As Double
        Dim app_path As String
        Dim SC_new As Double
        Dim SC_use As Double
        Dim h6 As Double
        Dim h6c As Double
        Dim h7c As Double
        Dim hLiqEvap As Double
        Dim hVapEvap As Double
        Dim SH_FD As Double
        Dim Tevd As Double
        Dim Tcdd As Double
        Dim TcdBub As Double
        Dim TcdMid As Double
        Dim PcdDew As Double
        Dim PcdBub As Double
        Dim PcdMid As Double
        Dim PevDew As Double
        Dim PevBub As Double
        Dim PevMid As Double
        Dim TevBub As Double
        Dim TevDew As Double
        Dim TevIn As Double
        Dim TevMid As Double
        Dim Tliq As Double
        Dim Cap As Double
        Dim Watts As Double
        Dim Amps As Double
        Dim MassFlow As Double
        Dim EER As Double
        Dim TcdmC As Double
        Dim TcBub As Double
        Dim hvap_cp As Double
        Dim hvap_rg As Double
        Dim hliq_new As Double
        Dim hliq_evap As Double
        Dim DTcalc As Double
        Dim dhH6H7 As Double
        Dim delH As Double
        Dim vapor_vol1 As Double
        Dim vapor_vol2 As Double
        Dim VolFlow As Double
        Dim mfr_CF As Double
        Dim flow_cf As Double
        Dim Useful_DT As Double
        Dim Scvm As Double
        Dim T6c As Double
        Dim Vol As Double


        app_path = Application.StartupPath
        ' The status starts at normal and is overwritten only by the restriction and superheat
        ' checks below.
        PerfVals(0) = 1
        RestrictEnv_Message = "Envelope Restrictions will be shown here."


        ' An empty string or a lone pipe means no restriction is configured.
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            RestrictEnv_1_0 = 0
        Else
            RestrictEnv_1_0 = 1
        End If

        If RestrictEnv_1_0 = 1 Then
            ' When outsideEnv_ returns 0, the restriction notes become the message and the status
            ' becomes 3, but the rating still runs so values are reported alongside the note.
            If objclsTemplates.outsideEnv_(Te, Tc, RestrictEnv_1_0, RestrictEnvString) = 0 Then
                RestrictEnv_Message = EnvelopeRestrictionNotes
                'perf values will now just put restrictions in footer of standards sheets

                PerfVals(0) = 3
            Else
                RestrictEnv_Message = "Envelope Restrictions will be shown here."

            End If

        End If

        'Convert Temperature inputs if necessary before beginning calculations
        If UseMetric = True Then
            ' SC and UsefulSH are temperature differences, so they are scaled by 9/5 with no
            ' offset (5 C becomes 9 F), while RGSH is an absolute temperature in RG mode and a
            ' difference in SH mode.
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

        'Value of SH used in different cases
        If Defaults = "Y" Then
            ' SH_FD ends up as an absolute return gas temperature in F; with constant superheat it
            ' is Te + SH_File, so Te 20 and SH_File 20 give 40.
            UseFacA = True
            SC = SC_File
            If UCase(ConstSH) <> "Y" And UCase(ConstSH) <> "YES" Then
                SH_FD = RG_File
            Else
                SH_FD = Te + SH_File
                RG_File = Te + SH_File
            End If
        ElseIf Defaults = "RG" Then
            UseFacA = False
            SH_FD = RGSH
            If UCase(ConstSH) = "YES" Or UCase(ConstSH) = "Y" Then
                RG_File = Te + SH_File
            End If
        ElseIf Defaults = "SH" Then
            UseFacA = False
            SH_FD = Te + RGSH
            If UCase(ConstSH) = "YES" Or UCase(ConstSH) = "Y" Then
                RG_File = Te + SH_File
            End If
        Else
            ' Any Defaults value other than Y, RG or SH aborts with "|0|".
            GoTo L1

        End If

        'Validate results.

        If SH_FD < Te + 10 And ProdType <> "V" Then
            If UseMetric Then
                RestrictEnv_Message = "Compressor superheat too low.  Return gas temperature must be greater than " & Math.Round(objclsRefrigProps.Cnvrt(Te + 10, "FtoC"), 1)
            Else
                RestrictEnv_Message = "Compressor superheat too low.  Return gas temperature must be greater than " & Te + 10
            End If
            PerfVals(0) = 4
            GoTo 10
        End If

        '-------------------------------------------------------------------------
        'Do the rating (either full or partial load)
        '-------------------------------------------------------------------------

        '**********Full Load******************************************************

        Count = -1
        ' Each field is collected together with its leading pipe, and Right strips that pipe when
        ' the next pipe arrives: for "|1.5|2.0|", "|1.5" becomes 1.5 at the second pipe. A field
        ' is stored only once a closing pipe follows it, and a non-numeric field makes CDbl fail
        ' into L1.
        strCoef = ""
        For i = 1 To Len(cc)
            If Mid(cc, i, 1) = "|" Then
                If Len(strCoef) <> 0 Then
                    Count = Count + 1
                    coeff(Count) = CDbl(Right(strCoef, Len(strCoef) - 1))
                    strCoef = ""
                End If


            End If
            strCoef = strCoef & Mid(cc, i, 1)

        Next

        ' Same parsing as above, filling the power coefficients.
        Count = -1
        strCoef = ""
        For i = 1 To Len(ww)
            If Mid(ww, i, 1) = "|" Then
                If Len(strCoef) <> 0 Then
                    Count = Count + 1
                    coeffAE(Count) = CDbl(Right(strCoef, Len(strCoef) - 1))
                    strCoef = ""
                End If


            End If
            strCoef = strCoef & Mid(ww, i, 1)

        Next

        ' Same parsing, filling the current coefficients.
        Count = -1
        strCoef = ""
        For i = 1 To Len(aa)
            If Mid(aa, i, 1) = "|" Then
                If Len(strCoef) <> 0 Then
                    Count = Count + 1
                    coeffA(Count) = CDbl(Right(strCoef, Len(strCoef) - 1))
                    strCoef = ""
                End If


            End If
            strCoef = strCoef & Mid(aa, i, 1)

        Next
        ' Same parsing, filling the mass flow coefficients.
        Count = -1
        strCoef = ""
        For i = 1 To Len(mm)
            If Mid(mm, i, 1) = "|" Then
                If Len(strCoef) <> 0 Then
                    Count = Count + 1
                    coeffMF(Count) = CDbl(Right(strCoef, Len(strCoef) - 1))
                    strCoef = ""
                End If


            End If
            strCoef = strCoef & Mid(mm, i, 1)

        Next


        ' P_Dew returning -999 is treated as failure; for 704A the lookup is skipped and Press and
        ' Evap stay 0.
        If refr <> "704A" Then
            Press = objclsRefrigProps.P_Dew(refr, Tc)
            Evap = objclsRefrigProps.P_Dew(refr, Te)
            If Press = -999 Or Evap = -999 Then
                GoTo L1
            End If
        End If

        If refr = "407C" Then
            ' For 407C, a MidDewFlag of "D" forces the compensation block further down even if the
            ' caller passed False.
            If MidDewFlag = "D" Then ConvMid_Dew = True
        End If
        ' Without dew compensation, 407C pressures are the dew/bubble midpoints, and the
        ' evaporator inlet temperature is interpolated by the liquid's enthalpy position between
        ' saturated liquid and vapor. For example, 25% across a glide from TevBub 40 to TevDew 50
        ' gives TevIn 42.5 and TevMid 46.25.
        If (refr = "407C") And (ConvMid_Dew = False) Then
            PcdDew = objclsRefrigProps.P_Dew(refr, Tc)
            PcdBub = objclsRefrigProps.P_Bubble(refr, Tc)
            PcdMid = (PcdDew + PcdBub) / 2
            Press = PcdMid

            PevDew = objclsRefrigProps.P_Dew(refr, Te)
            PevBub = objclsRefrigProps.P_Bubble(refr, Te)
            PevMid = (PevDew + PevBub) / 2
            Evap = PevMid
            'high Temp condensers 
            TcdBub = objclsRefrigProps.T_Bubble(refr, PcdDew)

            Tliq = TcdBub - SC

            h7c = objclsRefrigProps.Enthalpy_L(refr, Tliq)

            TevBub = objclsRefrigProps.T_Bubble(refr, PevDew)
            TevDew = objclsRefrigProps.T_Dew(refr, PevDew)

            hLiqEvap = objclsRefrigProps.Enthalpy_L(refr, TevBub)
            hVapEvap = objclsRefrigProps.Enthalpy_V(refr, TevDew, PevDew)
            TevIn = ((h7c - hLiqEvap) / (hVapEvap - hLiqEvap) * (TevDew - TevBub)) + TevBub
            TevMid = (TevIn + TevDew) / 2
            ' Evap is finally set to the mean of the bubble pressure at TevMid and the dew
            ' pressure, replacing the simple midpoint set a few lines earlier.
            Evap = (objclsRefrigProps.P_Bubble(refr, TevMid) + PevDew) / 2
        End If


        ' if clicked a mid/dew field, componsate here. 
        If ConvMid_Dew Then
            PcdDew = objclsRefrigProps.P_Dew(refr, Tc)
            PcdBub = objclsRefrigProps.P_Bubble(refr, Tc)
            PcdMid = (PcdDew + PcdBub) / 2
            PevDew = objclsRefrigProps.P_Dew(refr, Te)

            'high Temp condensers 
            TcdBub = objclsRefrigProps.T_Bubble(refr, PcdDew)

            ' The condensing midpoint is the plain mean of the bubble temperature and the dew
            ' input, e.g. 100 and 110 give 105.
            TcdMid = (TcdBub + (Tc)) / 2
            Tliq = TcdBub - SC

            h7c = objclsRefrigProps.Enthalpy_L(refr, Tliq)

            'Evap TEMP
            TevBub = objclsRefrigProps.T_Bubble(refr, PevDew)
            TevDew = objclsRefrigProps.T_Dew(refr, PevDew)

            hLiqEvap = objclsRefrigProps.Enthalpy_L(refr, TevBub)
            hVapEvap = objclsRefrigProps.Enthalpy_V(refr, TevDew, PevDew)
            TevIn = ((h7c - hLiqEvap) / (hVapEvap - hLiqEvap) * (TevDew - TevBub)) + TevBub
            TevMid = (TevIn + TevDew) / 2


            Tevd = Te
            Tcdd = Tc

            If refr = "407C" Then 'produts to be adjusted here are in C
                If MidDewFlag = "D" Then 'if set to Dew compensatpon, do nothing
                Else ' if set to SI Avg, make adjustments
                    Te = TevMid
                    Tc = TcdMid

                End If


            End If

        End If


        ' All four coefficient sets are evaluated at the same Te and Tc, so any midpoint
        ' substitution above shifts every catalogue value alike.
        Cap = Calc10(Te, Tc, coeff)
        Watts = Calc10(Te, Tc, coeffAE)

        ' For HH templates, power converted at 3.41 per watt is added to capacity.
        If Left(UseTemplate, 2) = "HH" Then
            Cap = Cap + (Watts * 3.41)
        End If


        Amps = Calc10(Te, Tc, coeffA)
        MassFlow = Calc10(Te, Tc, coeffMF)

        EER = Cap / Watts

        'NEW STUFF HERE to use the correct envelope factor for amps
        If UseVoltCode = "XEX" Then
            ' Voltage code XEX leaves current unscaled; any other code takes its factor from
            ' DetermineAmpFactor_.
            AmpFactor = 1
        Else
            AmpFactor = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, ProdType)
        End If


        Amps = Amps * AmpFactor

        ' For 407C the superheat base is recomputed from TcdmC, the dew temperature at the final
        ' Evap pressure, instead of Te, and Tc is reset to the bubble temperature at Press for the
        ' steps that follow.
        If refr = "407C" Then
            TcdmC = objclsRefrigProps.T_Dew(refr, Evap)
            If Defaults = "Y" Then
                UseFacA = True
                SC = SC_File
                If UCase(ConstSH) <> "Y" And UCase(ConstSH) <> "YES" Then
                    SH_FD = RG_File
                Else
                    SH_FD = TcdmC + SH_File
                    RG_File = TcdmC + SH_File
                End If
            ElseIf Defaults = "RG" Then
                UseFacA = False
                SH_FD = RGSH
                If UCase(ConstSH) = "YES" Or UCase(ConstSH) = "Y" Then
                    RG_File = TcdmC + SH_File
                End If
            ElseIf Defaults = "SH" Then
                UseFacA = False
                SH_FD = TcdmC + RGSH
                If UCase(ConstSH) = "YES" Or UCase(ConstSH) = "Y" Then
                    RG_File = TcdmC + SH_File
                End If
            Else
                GoTo L1
            End If

            'end if for subsc possibilites
            Tc = objclsRefrigProps.T_Bubble(refr, Press)
        End If


        ' Without file defaults, mass flow is backed out of catalogue capacity using the file's
        ' return gas and subcooling, then rescaled to the requested suction state. For example,
        ' Cap 10000 and delH 80 give mfr 125, and a volume ratio of 1.05 gives 131.25. With DTcalc
        ' 75 the new Cap is 9843.75.
        If UseFacA = False Then
            TcBub = objclsRefrigProps.T_Bubble(refr, Press)
            SC_new = TcBub - SC_File
            SC_use = TcBub - SC
            hvap_cp = objclsRefrigProps.Enthalpy_V(refr, SH_FD, Evap)
            hvap_rg = objclsRefrigProps.Enthalpy_V(refr, RG_File, Evap)
            hliq_new = objclsRefrigProps.Enthalpy_L(refr, SC_new)
            hliq_evap = objclsRefrigProps.Enthalpy_L(refr, SC_use)
            DTcalc = hvap_cp - hliq_evap
            dhH6H7 = hvap_rg - hvap_cp
            delH = hvap_rg - hliq_new

            vapor_vol1 = objclsRefrigProps.Vapor_Vol(refr, RG_File, Evap)
            vapor_vol2 = objclsRefrigProps.Vapor_Vol(refr, SH_FD, Evap)
            ' CFH = 0 uses the plain specific-volume ratio; otherwise a volumetric flow per CFH is
            ' corrected by flowcf, and a non-positive flow aborts through L1.
            If CFH = 0 Then
                mfr = Cap / delH
                mfr = mfr * vapor_vol1 / vapor_vol2
                dh = mfr * DTcalc
                Cop = dh / Watts
                Cap = dh
                MassFlow = mfr
                EER = Cop
            Else
                VolFlow = Cap / delH * (vapor_vol1)
                mfr_CF = VolFlow / CFH
                If mfr_CF <= 0 Then GoTo L1
                flow_cf = flowcf(ProdType, refr, RG_File, SH_FD, mfr_CF)
                Cap = (mfr_CF * flow_cf) * DTcalc * CFH / vapor_vol2
                MassFlow = Cap / DTcalc
                EER = Cap / Watts

            End If

            ' Useful capacity uses the same mass flow and liquid enthalpy but a vapor state at Te
            ' + UsefulSH.
            Useful_DT = MassFlow * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, Evap) - hliq_evap)
        Else
            ' With file defaults, no correction is made and useful capacity equals capacity.
            Useful_DT = Cap
        End If

        ' The compression end state is found at constant entropy from the suction state up to
        ' condensing pressure, and h6c - h6 is the isentropic enthalpy rise. 407C uses dew
        ' pressures, and UseFacA chooses RG_File or SH_FD as the suction temperature. For 704A
        ' both enthalpies stay 0.
        If refr <> "704A" Then

            If UseFacA = False Then
                If refr = "407C" Then
                    Scvm = objclsRefrigProps.Entropy_V(refr, SH_FD, PevDew)

                    T6c = objclsRefrigProps.T_ps(refr, PcdDew, Scvm)

                    h6c = objclsRefrigProps.Enthalpy_V(refr, T6c, PcdDew)
                    h6 = objclsRefrigProps.Enthalpy_V(refr, SH_FD, PevDew)
                Else
                    Scvm = objclsRefrigProps.Entropy_V(refr, SH_FD, Evap)

                    T6c = objclsRefrigProps.T_ps(refr, Press, Scvm)

                    h6c = objclsRefrigProps.Enthalpy_V(refr, T6c, Press)
                    h6 = objclsRefrigProps.Enthalpy_V(refr, SH_FD, Evap)
                End If
            Else
                If refr = "407C" Then
                    Scvm = objclsRefrigProps.Entropy_V(refr, RG_File, PevDew)

                    T6c = objclsRefrigProps.T_ps(refr, PcdDew, Scvm)

                    h6c = objclsRefrigProps.Enthalpy_V(refr, T6c, PcdDew)
                    h6 = objclsRefrigProps.Enthalpy_V(refr, RG_File, PevDew)
                Else
                    Scvm = objclsRefrigProps.Entropy_V(refr, RG_File, Evap)

                    T6c = objclsRefrigProps.T_ps(refr, Press, Scvm)

                    h6c = objclsRefrigProps.Enthalpy_V(refr, T6c, Press)
                    h6 = objclsRefrigProps.Enthalpy_V(refr, RG_File, Evap)
                End If
            End If
        End If

        ' 0.2931 converts Btu/h to W, so Vol is isentropic power as a percentage of measured
        ' watts. For example, 100 lb/h times 20 Btu/lb gives 586.2 W, and against 900 W that is
        ' 65.1. For 704A it is 0.
        Vol = 100 * MassFlow * 0.2931 * (h6c - h6) / Watts

        'Convert Final Values to Metric Units if necessary before entering into PerfVals array.

        If UseMetric Then
            ' Both CapUnits and MFUnits must name a supported unit in metric mode; any other text
            ' aborts with "|0|". Each myRound call passes its own column number with
            ' RoundingMethod.
            Select Case LCase(CapUnits)
                Case "watts"
                    PerfVals(1) = myRound(objclsRefrigProps.Cnvrt(Cap, "BTUHtoW"), 3, RoundingMethod)
                    PerfVals(9) = myRound(objclsRefrigProps.Cnvrt(Useful_DT, "BTUHtoW"), 3, RoundingMethod)
                Case "kcal/hr"
                    PerfVals(1) = myRound(objclsRefrigProps.Cnvrt(Cap, "BTUHtokCalh"), 2, RoundingMethod)
                    PerfVals(9) = myRound(objclsRefrigProps.Cnvrt(Useful_DT, "BTUHtokCalh"), 2, RoundingMethod)
                Case Else
                    GoTo L1
            End Select

            PerfVals(2) = myRound(Watts, 9, RoundingMethod)
            PerfVals(3) = myRound(Amps, 12, RoundingMethod)
            Select Case LCase(MFUnits)
                Case "g/s"
                    PerfVals(4) = myRound(objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS"), 6, RoundingMethod)
                Case "kg/hr"
                    PerfVals(4) = myRound(objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH"), 7, RoundingMethod)
                Case Else
                    GoTo L1
            End Select
            PerfVals(5) = myRound(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"), 4, RoundingMethod)
            PerfVals(6) = Math.Round(Vol, 1)
            ' Format yields text that is stored back into the Double slot after conversion to bar.
            PerfVals(7) = Format(System.Math.Round(objclsRefrigProps.Cnvrt(Evap, "PSItoBAR"), 1), "###.0")
            PerfVals(8) = Math.Round(objclsRefrigProps.Cnvrt(Press, "PSItoBAR"), 0)
        Else
            PerfVals(1) = myRound(Cap, 1, RoundingMethod)
            PerfVals(2) = myRound(Watts, 9, RoundingMethod)
            PerfVals(3) = myRound(Amps, 12, RoundingMethod)
            PerfVals(4) = myRound(MassFlow, 8, RoundingMethod)
            PerfVals(5) = myRound(EER, 5, RoundingMethod)
            PerfVals(6) = Math.Round(Vol, 1)

            ' Imperial pressures are gauge values found by subtracting 14.7 psi. Below 10 psig,
            ' including vacuum, one decimal is kept (8.34 becomes 8.3); otherwise the value is
            ' rounded whole (60.6 becomes 61).
            If (Evap - 14.7) < 10 Then
                PerfVals(7) = Math.Round(Evap - 14.7, 1)
            Else
                PerfVals(7) = Math.Round(Evap - 14.7, 0)
            End If

            PerfVals(8) = Math.Round(Press - 14.7, 0)
            PerfVals(9) = myRound(Useful_DT, 1, RoundingMethod)
        End If


10:
        ' Both the success path and the low-superheat jump build the string here.
        PerfVals_NoEnvelope = "|" & PerfVals(0) & "|" & PerfVals(1) & "|" & PerfVals(2) & "|" & PerfVals(3) & "|" & PerfVals(4) & "|" & PerfVals(5) & "|" & PerfVals(6) & "|" & PerfVals(7) & "|" & PerfVals(8) & "|" & RestrictEnv_Message & "|" & PerfVals(9) & "|"
        Exit Function
L1:
        ' Status 0 with no further fields tells the caller that the rating failed.
        PerfVals_NoEnvelope = "|0|"

    End Function

#End Region


End Class
