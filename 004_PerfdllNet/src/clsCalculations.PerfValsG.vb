' Computes compressor performance at one evaporating and condensing temperature and returns it as
' a pipe-delimited string. First it checks the point against the operating envelope held in
' EnvString. A point outside that envelope returns only saturation pressures. Otherwise it applies
' unit conversions, picks the return-gas temperature and checks superheat. Capacity, watts, amps
' and mass flow come from Calc10, using the coefficient strings. Capacity and mass flow are then
' moved from the file's rating return-gas condition to the requested one, using objclsRefrigProps,
' and rounded into the chosen units. Any failure, including runtime errors, ends in the "|0|"
' result.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Windows.Forms
Partial Public Class clsCalculations

#Region " PerfValsG_ "

    ''' <summary>
    ''' Returns "|status|capacity|watts|amps|massflow|EER or COP|SD|evap pressure|cond
    ''' pressure|message|useful capacity|". The status is 1 for normal, 2 for outside the envelope,
    ''' 3 for inside a restricted region (still fully calculated) and 4 for superheat too low. The
    ''' error result "|0|" holds only the status field.
    ''' </summary>
    Public Function PerfValsG_(ByVal Te As Double _
                              , ByVal Tc As Double _
                              , ByVal refr As String _
                              , ByVal RGSH As Double _
                              , ByVal SC As Double _
                              , ByVal Defaults As String _
                              , ByVal ConvMid_Dew As Boolean _
                              , ByVal MidDewFlag As String _
                              , ByVal UseVoltCode As String _
                              , ByVal Freq As Integer _
                              , ByVal SC_File As Double _
                              , ByVal RG_File As Double _
                              , ByVal SH_File As Double _
                              , ByVal ConstSH As String _
                              , ByVal cc As String _
                              , ByVal ww As String _
                              , ByVal aa As String _
                              , ByVal mm As String _
                              , ByVal TestedVolts As Double _
                              , ByVal Phase As Integer _
                              , ByVal ProdType As String _
                              , ByVal CFH As Double _
                              , ByVal EnvString As String _
                              , ByVal RestrictEnvString As String _
                              , ByVal EnvelopeRestrictionNotes As String _
                              , ByVal UseMetric As Boolean _
                              , ByVal UsefulSH As Double _
                               , Optional ByVal CapUnits As String = "" _
                              , Optional ByVal MFUnits As String = "" _
                              , Optional ByVal RoundingMethod As Integer = 0 _
                              ) As String

        Dim CompCodes() As Double
        Dim CapFit As Double
        Dim AmpFactor As Double
        Dim Amps As Double
        Dim Watts As Double
        Dim EER As Double
        Dim CF As Double
        Dim EnvFlag As Single
        Dim EnvMessage As String
        Dim Env1part4 As Double
        Dim Env1part5 As Double
        Dim Env1part6 As Double
        Dim HE As Double
        Dim HG As Double
        Dim SUS As Double
        Dim SD As Double
        Dim Cnst3 As Double
        Dim Cnst4 As Double
        Dim Cnst5 As Double
        Dim Cnst6 As Double
        Dim Cnst7 As Double
        Dim Cnst8 As Double
        Dim Cnst9 As Double
        Dim E() As Double
        Dim MassFlow As Double
        Dim OP_Plot As String

        Dim slash() As String
        Dim i As Integer
        Dim p As Integer

        Dim HTI As Double
        Dim A() As Double
        Dim B() As Double
        Dim C() As Double

        Dim OrigTe As Double
        Dim OrigTc As Double
        Dim TF2 As Double
        Dim SatEvapP As Double
        Dim SatCondP As Double
        Dim CondDewP As Double
        Dim CondBubP As Double
        Dim CondMidDew As Double
        Dim CondMidT As Double
        Dim EvapDewP As Double
        Dim EvapBubP As Double
        Dim EvapMidDew As Double
        Dim EvapMidBubT As Double
        Dim EvapMidP As Double
        Dim SpecVolRG_File As Double
        Dim SpecVolTF2 As Double
        Dim UsedDefaults As Boolean

        Dim CurrentDir As String

        ' Any runtime error jumps to the error return, for example CDbl on a non-numeric
        ' coefficient or more than 11 coefficients in one string.
        On Error GoTo ErrorExiting

        ' CompCodes has slots 0 to 9 and the coefficient arrays have slots 0 to 10. Slots never
        ' assigned stay 0, so early exits print zeros for the performance fields.
        ReDim CompCodes(9)
        ReDim E(10)
        ReDim B(10)
        ReDim A(10)
        ReDim C(10)

        CurrentDir = Application.StartupPath
        CompCodes(0) = 1

        EnvMessage = "Envelope Restrictions will be shown here."

        'Should I show Envelope Restrictions?
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            ' "|" or an empty string means no restriction envelope, so the restricted-region check
            ' below is skipped.
            EnvFlag = 0
        Else
            EnvFlag = 1
        End If
        'If outside compressor operating limits, flag CompCodes(0) = 2
        'and return only the saturation pressures
        If objclsTemplates.outsideEnv_(Te, Tc, 0, EnvString) = 1 Then
            ' A result of 1 from outsideEnv_ with flag 0 means outside the main envelope. This
            ' branch computes only the pressure fields and then jumps straight to output.
            CompCodes(0) = 2
            EnvMessage = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."

            ' For 704A no pressures are looked up here, so both stay 0. In English units the
            ' evaporating field then prints 0 - 14.7 = -14.7.
            If refr <> "704A" Then 'Ammonia is a single refrigerant

                'If metric then assume that Tc and Te are in C
                If UseMetric Then
                    ' The message above already holds the Celsius values, so Te, Tc and SC are
                    ' converted here for all the property lookups that follow.
                    Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                    ' SC is a temperature difference, so it is only scaled by 9/5: 5 °C of
                    ' subcooling becomes 9 °F.
                    Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                    SC = SC * 9 / 5
                    'Get pressures in psig
                    SatCondP = objclsRefrigProps.P_Dew(refr, Tc)
                    SatEvapP = objclsRefrigProps.P_Dew(refr, Te)
                Else
                    'Get pressures in psig
                    SatCondP = objclsRefrigProps.P_Dew(refr, Tc)
                    SatEvapP = objclsRefrigProps.P_Dew(refr, Te)
                End If

                ' MidDewFlag "D" forces the ConvMid_Dew branch, which skips the mid-point pressure
                ' block below. Inside that branch the flag also keeps Te and Tc unchanged.
                If refr = "407C" Then
                    If MidDewFlag = "D" Then
                        ConvMid_Dew = True
                    End If
                End If

                ' For 407C without the D flag, both reported pressures become the mean of dew and
                ' bubble pressure. The evaporator inlet temperature is estimated from where the
                ' subcooled liquid enthalpy Cnst5 lies between Cnst8 and Cnst9, mapped onto the
                ' span Cnst6 to Cnst7. For example, with Cnst6=40, Cnst7=50, Cnst8=20, Cnst9=110
                ' and Cnst5=38, the fraction is 18/90=0.2, so EvapMidBubT=42.
                If refr = "407C" And ConvMid_Dew = False Then
                    CondDewP = objclsRefrigProps.P_Dew(refr, Tc)
                    CondBubP = objclsRefrigProps.P_Bubble(refr, Tc)
                    CondMidDew = (CondDewP + CondBubP) / 2
                    SatCondP = CondMidDew 'overwrite

                    EvapDewP = objclsRefrigProps.P_Dew(refr, Te)
                    EvapBubP = objclsRefrigProps.P_Bubble(refr, Te)
                    EvapMidDew = (EvapDewP + EvapBubP) / 2
                    SatEvapP = EvapMidDew 'overwrite

                    '	Const3 is the bubble point temperature corresponding to
                    '   condensing dew point pressure
                    Cnst3 = objclsRefrigProps.T_Bubble(refr, CondDewP)
                    '	Const4 is condensing bubble point temperature less subcooling
                    Cnst4 = Cnst3 - SC
                    '	Const5 is the enthalpy of the condensing bubble pt refrigerant
                    Cnst5 = objclsRefrigProps.Enthalpy_L(refr, Cnst4)
                    '	Const6 is the bubble pt temperature corresponding to the dewpoint evap pressure
                    Cnst6 = objclsRefrigProps.T_Bubble(refr, EvapDewP)
                    '	Const7 is the dewpoint temp corresponding to the evap dewpoint pressure
                    Cnst7 = objclsRefrigProps.T_Dew(refr, EvapDewP)
                    '	Const8 is bubble point enthalpy
                    Cnst8 = objclsRefrigProps.Enthalpy_L(refr, Cnst6)
                    Cnst9 = objclsRefrigProps.Enthalpy_V(refr, Cnst7, EvapDewP)
                    EvapMidBubT = ((Cnst5 - Cnst8) / (Cnst9 - Cnst8) * (Cnst7 - Cnst6)) + Cnst6
                    ' EvapMidP is a temperature, the mean of the estimated inlet and dew
                    ' temperatures; with the example values above it is (42+50)/2 = 46. The
                    ' evaporating pressure is then averaged from the bubble pressure at that
                    ' temperature and the dew pressure.
                    EvapMidP = (EvapMidBubT + Cnst7) / 2
                    SatEvapP = (objclsRefrigProps.P_Bubble(refr, EvapMidP) + EvapDewP) / 2 'overwrite
                End If

                ' Computes the mid-point condensing temperature, the mean of Tc and the bubble
                ' temperature at condensing dew pressure, and the evaporating mid temperature.
                ' Only 407C without the D flag replaces Te and Tc with them; for other
                ' refrigerants they are computed and left unused.
                If ConvMid_Dew = True Then
                    CondDewP = objclsRefrigProps.P_Dew(refr, Tc)
                    CondBubP = objclsRefrigProps.P_Bubble(refr, Tc)
                    CondMidDew = (CondDewP + CondBubP) / 2
                    EvapDewP = objclsRefrigProps.P_Dew(refr, Te)
                    '   Const3 is the bubble point temperature corresponding to
                    '   condensing dew point pressure
                    Cnst3 = objclsRefrigProps.T_Bubble(refr, CondDewP)
                    '   CondMidT is the midpt condensing temp
                    CondMidT = (Cnst3 + Tc) / 2
                    '   Const5 is the enthalpy of the condensing bubble pt refrigerant
                    '   including subcooling
                    Cnst4 = Cnst3 - SC
                    Cnst5 = objclsRefrigProps.Enthalpy_L(refr, Cnst4)
                    Cnst6 = objclsRefrigProps.T_Bubble(refr, EvapDewP)
                    Cnst7 = objclsRefrigProps.T_Dew(refr, EvapDewP)
                    Cnst8 = objclsRefrigProps.Enthalpy_L(refr, Cnst6)
                    Cnst9 = objclsRefrigProps.Enthalpy_V(refr, Cnst7, EvapDewP)
                    EvapMidBubT = ((Cnst5 - Cnst8) / (Cnst9 - Cnst8) * (Cnst7 - Cnst6)) + Cnst6
                    EvapMidP = (EvapMidBubT + Cnst7) / 2

                    OrigTe = Te
                    OrigTc = Tc

                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            'Just Continue as in R-22
                        Else
                            Te = EvapMidP
                            Tc = CondMidT
                        End If
                    End If
                End If

                ' P_Dew signals a failed lookup with -999, which turns into the error return.
                If SatCondP = -999 Or SatEvapP = -999 Then
                    GoTo ErrorExiting
                End If
            End If 'If Not R-704A

            If UseMetric Then
                ' Metric output is in bar: evaporating to one decimal, condensing to whole bar.
                CompCodes(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(SatEvapP, "PSItoBAR"), 1), "###.0")
                CompCodes(8) = Math.Round(objclsRefrigProps.Cnvrt(SatCondP, "PSItoBAR"), 0)
            Else
                ' 14.7 is subtracted before output. Results below 10 keep one decimal and larger
                ' ones are whole: 20 becomes 5.3, and 84.7 becomes 70.
                If SatEvapP - 14.7 < 10 Then
                    CompCodes(7) = Math.Round(SatEvapP - 14.7, 1)
                Else
                    CompCodes(7) = Math.Round(SatEvapP - 14.7, 0)
                End If
                CompCodes(8) = Math.Round(SatCondP - 14.7, 0)
            End If

            ' Capacity, power, amps, mass flow, EER, SD and useful capacity stay 0 in this result.
            GoTo 10

        Else
            If EnvFlag = 1 Then
                ' Against the restriction string a result of 0 marks the point as inside the
                ' restricted region. The point gets status 3 and the restriction notes, but the
                ' calculation continues.
                If objclsTemplates.outsideEnv_(Te, Tc, EnvFlag, RestrictEnvString) = 0 Then
                    EnvMessage = EnvelopeRestrictionNotes
                    CompCodes(0) = 3
                Else
                    EnvMessage = "Envelope Restrictions will be shown here."
                End If
            End If

            'If metric then convert the desired T"s from C to F
            If UseMetric Then
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                'Metric Celsius temperature differences are converted
                'to Fahrenheit temperature differences.
                SC = SC * 9 / 5
                UsefulSH = UsefulSH * 9 / 5
                'Convert RGSH to Fahrenheit
                If Defaults = "RG" Then
                    ' Under "RG", RGSH is an absolute return-gas temperature and gets a full
                    ' conversion; 10 °C becomes 50 °F. Under "SH" it is a superheat difference and
                    ' is only scaled, so 10 K becomes 18 °F.
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                Else
                    If Defaults = "SH" Then
                        'Convert Superheat to Fahrenheit difference from evap temp
                        RGSH = RGSH * 9 / 5
                    End If
                End If
            End If

            ' TF2 is the requested return-gas temperature and RG_File is the rating return-gas
            ' temperature of the coefficients. With "Y" and constant superheat both become Te +
            ' SH_File, so the correction below leaves capacity and mass flow as given. With "RG"
            ' or "SH", TF2 comes from the caller and RG_File may be reset to Te + SH_File. Any
            ' other Defaults value is an error.
            If Defaults = "Y" Then
                UsedDefaults = True
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    TF2 = Te + SH_File
                    RG_File = Te + SH_File
                Else
                    TF2 = RG_File
                End If
            Else
                If Defaults = "RG" Then
                    UsedDefaults = False
                    TF2 = RGSH
                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                        RG_File = Te + SH_File
                    End If
                Else
                    If Defaults = "SH" Then
                        UsedDefaults = False
                        TF2 = Te + RGSH
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                        RG_File = Te + SH_File
                        End If
                    Else
                        GoTo ErrorExiting
                    End If
                End If
            End If

            'If suction superheat is less than 5 deg., flag CompCodes(0) = 4
            If TF2 < Te + 5 Then
                If UseMetric Then
                    EnvMessage = "Compressor superheat too low.  Return gas temperature must be greater than " & Math.Round(objclsRefrigProps.Cnvrt(Te + 5, "FtoC"), 1)
                Else
                    EnvMessage = "Compressor superheat too low.  Return gas temperature must be greater than " & Te + 5
                End If
                CompCodes(0) = 4
                GoTo 10
            End If

            i = -1
            OP_Plot = ""
            ' Each coefficient string is expected to begin and end with "|", so the first and last
            ' split elements are skipped. For example, "|1|2|3|" splits into 5 elements, and p
            ' runs from 1 to 3, filling E(0) to E(2).
            slash = cc.Split("|")

            For p = 1 To slash.Length - 2
                E(p - 1) = CDbl(slash(p))
            Next

            slash = ww.Split("|")

            For p = 1 To slash.Length - 2
                B(p - 1) = CDbl(slash(p))
            Next

            slash = aa.Split("|")

            For p = 1 To slash.Length - 2
                A(p - 1) = CDbl(slash(p))
            Next

            slash = mm.Split("|")

            For p = 1 To slash.Length - 2
                C(p - 1) = CDbl(slash(p))

            Next

            If refr <> "704A" Then 'Ammonia is a single refrigerant
                ' Pressures are looked up again here because Te and Tc are now in Fahrenheit. For
                ' 704A they stay 0.
                SatCondP = objclsRefrigProps.P_Dew(refr, Tc)
                SatEvapP = objclsRefrigProps.P_Dew(refr, Te)
                If SatCondP = -999 Or SatEvapP = -999 Then
                    GoTo ErrorExiting
                End If
            End If

            If refr = "407C" Then
                If MidDewFlag = "D" Then
                    ConvMid_Dew = True
                End If
            End If

            ' This repeats the 407C mid-point and ConvMid_Dew handling of the envelope branch, now
            ' on the converted temperatures.
            If refr = "407C" And ConvMid_Dew = False Then
                CondDewP = objclsRefrigProps.P_Dew(refr, Tc)
                CondBubP = objclsRefrigProps.P_Bubble(refr, Tc)
                CondMidDew = (CondDewP + CondBubP) / 2
                SatCondP = CondMidDew 'overwrite

                EvapDewP = objclsRefrigProps.P_Dew(refr, Te)
                EvapBubP = objclsRefrigProps.P_Bubble(refr, Te)
                EvapMidDew = (EvapDewP + EvapBubP) / 2
                SatEvapP = EvapMidDew 'overwrite

                '	Const3 is the bubble point temperature corresponding to
                '   condensing dew point pressure
                Cnst3 = objclsRefrigProps.T_Bubble(refr, CondDewP)
                '	Const4 is condensing bubble point temperature less subcooling
                Cnst4 = Cnst3 - SC
                '	Const5 is the enthalpy of the condensing bubble pt refrigerant
                Cnst5 = objclsRefrigProps.Enthalpy_L(refr, Cnst4)
                '	Const6 is the bubble pt temperature corresponding to the dewpoint evap pressure
                Cnst6 = objclsRefrigProps.T_Bubble(refr, EvapDewP)
                '	Const7 is the dewpoint temp corresponding to the evap dewpoint pressure
                Cnst7 = objclsRefrigProps.T_Dew(refr, EvapDewP)
                '	Const8 is bubble point enthalpy
                Cnst8 = objclsRefrigProps.Enthalpy_L(refr, Cnst6)
                Cnst9 = objclsRefrigProps.Enthalpy_V(refr, Cnst7, EvapDewP)
                EvapMidBubT = ((Cnst5 - Cnst8) / (Cnst9 - Cnst8) * (Cnst7 - Cnst6)) + Cnst6
                EvapMidP = (EvapMidBubT + Cnst7) / 2
                SatEvapP = (objclsRefrigProps.P_Bubble(refr, EvapMidP) + EvapDewP) / 2 'overwrite
            End If

            If ConvMid_Dew = True Then
                CondDewP = objclsRefrigProps.P_Dew(refr, Tc)
                CondBubP = objclsRefrigProps.P_Bubble(refr, Tc)
                CondMidDew = (CondDewP + CondBubP) / 2
                EvapDewP = objclsRefrigProps.P_Dew(refr, Te)
                '   Const3 is the bubble point temperature corresponding to
                '   condensing dew point pressure
                Cnst3 = objclsRefrigProps.T_Bubble(refr, CondDewP)
                '   CondMidT is the midpt condensing temp
                CondMidT = (Cnst3 + Tc) / 2
                '   Const5 is the enthalpy of the condensing bubble pt refrigerant
                '   including subcooling
                Cnst4 = Cnst3 - SC
                Cnst5 = objclsRefrigProps.Enthalpy_L(refr, Cnst4)
                Cnst6 = objclsRefrigProps.T_Bubble(refr, EvapDewP)
                Cnst7 = objclsRefrigProps.T_Dew(refr, EvapDewP)
                Cnst8 = objclsRefrigProps.Enthalpy_L(refr, Cnst6)
                Cnst9 = objclsRefrigProps.Enthalpy_V(refr, Cnst7, EvapDewP)
                EvapMidBubT = ((Cnst5 - Cnst8) / (Cnst9 - Cnst8) * (Cnst7 - Cnst6)) + Cnst6
                EvapMidP = (EvapMidBubT + Cnst7) / 2


                OrigTe = Te
                OrigTc = Tc

                If refr = "407C" Then
                    If MidDewFlag = "D" Then
                        'Just Continue as in R-22
                    Else
                        Te = EvapMidP
                        Tc = CondMidT
                    End If
                End If
            End If

            ' These are evaluated at Te and Tc after any 407C mid-point replacement. E gives
            ' capacity, B gives watts, A gives amps and C gives mass flow.
            CF = Calc10(Te, Tc, E)
            Watts = Calc10(Te, Tc, B)
            Amps = Calc10(Te, Tc, A)
            MassFlow = Calc10(Te, Tc, C)
            EER = CF / Watts

            'Get Amperage factor
            AmpFactor = DetermineAmpFactor_(CType(TestedVolts, Long), Freq, UseVoltCode, Phase, ProdType)


            Amps = Amps * AmpFactor

            ' Env1part4 and Env1part5 are vapour enthalpies at the requested and the rating
            ' return-gas temperatures. Env1part6 first holds the liquid enthalpy implied at
            ' rating: Env1part5 minus capacity per unit mass flow. For example, 110 - 30000/400 =
            ' 35.
            Env1part4 = objclsRefrigProps.Enthalpy_V(refr, TF2, SatEvapP)
            Env1part5 = objclsRefrigProps.Enthalpy_V(refr, RG_File, SatEvapP)
            Env1part6 = Env1part5 - CF / MassFlow

            ' The FindSoln result is used as a temperature. SC is subtracted from it, and
            ' Enthalpy_L at the result gives the liquid enthalpy used for all capacities below; it
            ' is also reported as SD.
            CapFit = FindSoln(refr, Env1part6)

            CapFit = CapFit - SC
            Env1part6 = objclsRefrigProps.Enthalpy_L(refr, CapFit)

            HE = Env1part5 - Env1part6 'delivered capacity BTU/lb

            SpecVolRG_File = objclsRefrigProps.Vapor_Vol(refr, RG_File, SatEvapP)
            SpecVolTF2 = objclsRefrigProps.Vapor_Vol(refr, TF2, SatEvapP)
            HTI = CF / HE
            HTI = (HTI * SpecVolRG_File) / SpecVolTF2
            ' Mass flow is scaled by the ratio of suction specific volumes, so the same swept
            ' volume gives less mass at a warmer return gas. For example, 1.00 at rating and 1.05
            ' at TF2 multiplies mass flow by about 0.952.
            HG = (MassFlow * SpecVolRG_File) / SpecVolTF2


            MassFlow = HG

            ' Capacity is recomputed from the corrected mass flow and the enthalpy rise up to the
            ' requested return gas. EER is recomputed from it with the uncorrected watts.
            CF = MassFlow * (Env1part4 - Env1part6)
            EER = CF / Watts

            SD = CapFit
            ' Useful capacity uses the same mass flow and liquid enthalpy, but vapour enthalpy at
            ' Te + UsefulSH. In the 407C mid-point case Te is the mid temperature.
            SUS = MassFlow * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, SatEvapP) - Env1part6) 'Useful capacity @ useful superheat

            If UseMetric Then
                ' In metric mode, CapUnits must be "watts" or "kcal/hr" and MFUnits "g/s" or
                ' "kg/hr", in any letter case. Anything else, including the empty defaults, gives
                ' the error result.
                Select Case LCase(CapUnits)
                    Case "watts"
                        CompCodes(1) = myRound(objclsRefrigProps.Cnvrt(CF, "BTUHtoW"), 3, RoundingMethod)
                        CompCodes(9) = myRound(objclsRefrigProps.Cnvrt(SUS, "BTUHtoW"), 3, RoundingMethod)
                    Case "kcal/hr"
                        CompCodes(1) = myRound(objclsRefrigProps.Cnvrt(CF, "BTUHtokCalh"), 2, RoundingMethod)
                        CompCodes(9) = myRound(objclsRefrigProps.Cnvrt(SUS, "BTUHtokCalh"), 2, RoundingMethod)
                    Case Else
                        GoTo ErrorExiting
                End Select

                CompCodes(2) = myRound(Watts, 9, RoundingMethod) 'Watts
                CompCodes(3) = myRound(Amps, 12, RoundingMethod)
                Select Case LCase(MFUnits)
                    Case "g/s"
                        CompCodes(4) = myRound((objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS")), 6, RoundingMethod)
                    Case "kg/hr"
                        CompCodes(4) = myRound((objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH")), 7, RoundingMethod)
                    Case Else
                        GoTo ErrorExiting
                End Select
                ' In metric mode the efficiency field holds COP converted from EER, and SD is
                ' reported in Celsius.
                CompCodes(5) = myRound(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"), 4, RoundingMethod)
                CompCodes(6) = Math.Round(objclsRefrigProps.Cnvrt(SD, "FtoC"), 1)
                CompCodes(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(SatEvapP, "PSItoBAR"), 1), "###.0")
                CompCodes(8) = Math.Round(objclsRefrigProps.Cnvrt(SatCondP, "PSItoBAR"), 0)

            Else 'Return English CompCodes
                CompCodes(1) = myRound(CF, 1, RoundingMethod) 'BTUH
                CompCodes(2) = myRound(Watts, 9, RoundingMethod)
                CompCodes(3) = myRound(Amps, 12, RoundingMethod)
                CompCodes(4) = myRound(MassFlow, 8, RoundingMethod) 'lbs/hr
                CompCodes(5) = myRound(EER, 5, RoundingMethod) 'EER
                CompCodes(6) = Math.Round(SD, 1)
                If SatEvapP - 14.7 < 10 Then
                    CompCodes(7) = Math.Round(SatEvapP - 14.7, 1)
                Else
                    CompCodes(7) = Math.Round(SatEvapP - 14.7, 0)
                End If
                CompCodes(8) = Math.Round(SatCondP - 14.7, 0)
                CompCodes(9) = myRound(SUS, 1, RoundingMethod)

            End If
        End If

10:

        ' EnvMessage sits between the condensing pressure and useful capacity fields. A caller
        ' splitting on "|" must allow for that field and for the empty first and last elements.
        PerfValsG_ = "|" & CompCodes(0) & "|" & CompCodes(1) & "|" & CompCodes(2) & "|" & CompCodes(3) & "|" & CompCodes(4) _
                 & "|" & CompCodes(5) & "|" & CompCodes(6) & "|" & CompCodes(7) & "|" & CompCodes(8) & "|" & EnvMessage & "|" _
                 & CompCodes(9) & "|"

        Exit Function

' Only the status field, 0, is returned, with no message or values.
ErrorExiting:
        'Error exit--return error code

        PerfValsG_ = "|0|"
        Exit Function


    End Function
#End Region

End Class
