Imports System.Windows.Forms

Partial Public Class clsCalculations


    ''' <summary>
    ''' Returns "|status|capacity|power|amps|mass flow|EER or COP|discharge or flow
    ''' value|suction|discharge|message|shading|". Status 1 means normal results, 2 means outside
    ''' the envelope (only the pressures are filled), 3 means inside the restricted envelope (the
    ''' notes are shown), 4 means superheat is too low, and "|0|" means the calculation failed.
    ''' </summary>
    Public Function PerfVals_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String

        ' Any runtime error ends at curveFitErr and returns "|0|". This covers a non-numeric curve
        ' field, too many curve fields and an unparseable discharge temperature. Double division
        ' by zero does not raise an error; it yields Infinity or NaN.
        On Error GoTo curveFitErr

        Dim Fp As Double
        Dim Fs As Double
        Dim Ft As Double
        Dim Ba As Double
        Dim Q As Double
        Dim Q_850 As Double
        Dim Hi As Double
        Dim Amps As Double
        Dim Am As Double
        Dim QL As Double
        Dim QV As Double
        Dim Ft_sh As Double
        Dim Hsg As Double
        Dim Vcr As Double
        Dim Calc_WOPD As Double
        Dim refrData() As Double, refrData10() As Double
        Dim absData As Double, absData10() As Double
        Dim IVData As Double(), IVData10 As Double()
        Dim IVAbsData As Double()
        Dim VSShieldFactor As Double
        Dim VS10 As Double
        Dim pressureString As String
        Dim st1 As Single
        Dim amp_factor As Double
        Dim cpFlag As Boolean
        Dim RSH As Double, RSC As Double
        Dim Maxvar As Double
        Dim Pi As Double, Pi_dew As Double, Vcd As Double
        Dim Flow_empir As Double
        Dim words() As String
        Dim RG As Double
        Dim Shading As Double
        Dim Perf_Percent As Double
        Dim amps10 As Double, HSG10 As Double
        Dim tbub As Double
        Dim Indx As Integer
        Dim newAns As Double
        Dim MDenthropy As Double
        Dim ConverTcond As Double, convTdew As Double, convTbubble As Double
        Dim pressure As Double, Pi_sat As Double, Msat As Double, Ti_sat As Double, Qact As Double
        Dim Mact As Double, Meff As Double, Teff As Double, Vcr2 As Double
        Dim Flow_empir2 As Double, Chng_Mass As Double
        Dim useC As Boolean
        Dim Te2 As Double, Tc2 As Double
        Dim RestrictEnvMsg_ As String
        Dim bUseRestrictEnv_ As Single
        Dim IV As Double, IVAbs As Double, Amps_ As Double, Ampsa_ As Double, EER_ As Double
        Dim RG_Gas As Double
        Dim Ti As Double, Tb As Double, Td As Double, Q_L As Double, Q_V As Double
        Dim Meff_X As Double, Meff_TDB As Double, Teff_Tsat As Double
        Dim Tcc As Double, Tbf As Double, QBf As Double, QVF As Double, QLF As Double
        Dim Q_Prw As Double, Q_ACTW As Double, EER_ACTW As Double, Q_USEFUL As Double
        Dim QB As Double, QB_file As Double, Qsh As Double, QV_QL As Double
        Dim VVFile As Double, VV As Double
        Dim Qtot As Double, Massflow As Double, Tval As Double
        Dim TdewEvap As Double
        Dim sDLT As String

        Dim Tc3 As Double                   ' Original Tc passed in.  Tc can be changed in the case of Te/Tc convertion
        ' Needed for compressor envelope calculations

        Dim RG_Convert As Double
        Dim calcs_done As Boolean

        ' Initialize answerstring (results table)
        Dim answerstring_(9) As Double
        ' Each curve array holds 11 values (indices 0..10). Fields the curve string does not
        ' supply stay 0.
        refrData = New Double(10) {}
        refrData10 = New Double(10) {}
        IVData = New Double(10) {}
        IVAbsData = New Double(10) {}
        Tc3 = Tc
        Dim modStartupPath_ As String = Application.StartupPath
        answerstring_(0) = 1   ' Results are good.


        RestrictEnvMsg_ = "Envelope Restrictions will be shown here."
        ' An empty string or a lone "|" means no restricted envelope is in use.
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            bUseRestrictEnv_ = 0
        Else
            bUseRestrictEnv_ = 1
        End If


        ' Draw compressor envelope limits and check values against envelope values
        ' Envelope check always happens regardless of the restricted envelope checkbox 
        If objclsTemplates.outsideEnv_(Te, Tc, 0, EnvString) = 1 And blnForceCalc = False Then

            ' Off-envelope results keep capacity, power, amps, flow and EER at 0. Only fields 7
            ' and 8 are filled below.
            answerstring_(0) = 2  ' Results are probably correct.
            RestrictEnvMsg_ = "Evap: " & CStr(Te) & "  Cond: " & CStr(Tc) & " is outside compressor operating limits."

            ' refrigerant mid/dew point adjustments for ratings within the compressor envelope
            ' This determines whether the conditions dictate that we use the normal temperatures
            ' or adjusted temps (mid/dew)  -- these are calculated values.
            ' Found pressure_ does not represent the headers metric/english conditions but is correct for the calc
            ' used only locally


            If refr <> "704A" Then
                ' The pressure functions are fed °F here, so metric Te, Tc and SC are converted
                ' for all the lookups below; the message above already holds the caller's values.
                If UseMetric = True Then
                    Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                    Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                    SC = SC * 9 / 5
                    Pi_dew = objclsRefrigProps.P_Dew(refr, Tc)
                    pressure = objclsRefrigProps.P_Dew(refr, Te)
                    ' Always set to Dew for off envelope because there really isn't a mid pressure value.
                Else
                    Pi_dew = objclsRefrigProps.P_Dew(refr, Tc)
                    pressure = objclsRefrigProps.P_Dew(refr, Te)
                    ' Always set to Dew for off envelope because there really isn't a mid pressure value.
                End If

                ' A 407C dew flag forces the mid/dew conversion block below. The plain 407C block
                ' then does not run.
                If refr = "407C" Then       ' Only two 407C curves exist for G-Series compressors.
                    If MidDewFlag = "D" Then
                        ConvMid_Dew = True
                    End If
                End If

                If refr = "407C" And ConvMid_Dew = False Then
                    ' Find the Btemp and add make Btemp the mid point between Btemp and Dtemp.  
                    ' Find DewPi and BubblePi and calculate the average.
                    ConverTcond = objclsRefrigProps.P_Dew(refr, Tc)                   ' Dew Pressure
                    convTbubble = objclsRefrigProps.P_Bubble(refr, Tc)                      ' Bubble Pressure 
                    ' The condensing pressure is the mean of the dew and bubble pressures. For
                    ' example, dew 300 and bubble 280 give 290.
                    Pi_sat = (ConverTcond + convTbubble) / 2                        ' Converted Pi at Cond
                    Pi_dew = Pi_sat
                    convTdew = objclsRefrigProps.P_Dew(refr, Te)                      ' Dew Pressure
                    convTbubble = objclsRefrigProps.P_Bubble(refr, Te)      ' Bubble Pressure 
                    Msat = (convTdew + convTbubble) / 2                            ' Converted Pi at Evap
                    pressure = Msat

                    ' Get Teff 
                    ' ***********************************************************************
                    Ti = objclsRefrigProps.T_Bubble(refr, ConverTcond)    ' Refrig Tbubble at Converted Tcond
                    ' Liquid line temperature is the bubble temperature less subcooling. For
                    ' example, a bubble point of 100 with SC 10 gives 90.
                    Teff = Ti - SC                                                  ' Sc unchanged
                    QL = objclsRefrigProps.Enthalpy_L(refr, Teff)                    ' Refrig enthalpyL (Qc) using Teff

                    ' Get Meff  -- Linear interpolation of Teffective
                    '****************************************************************************
                    Tb = objclsRefrigProps.T_Bubble(refr, convTdew)                    ' Refrig Tbubble at Evap
                    Td = objclsRefrigProps.T_Dew(refr, convTdew)
                    Q_L = objclsRefrigProps.Enthalpy_L(refr, Tb)                                 ' Refrig enthalpy L using Tbubble
                    Q_V = objclsRefrigProps.Enthalpy_V(refr, Td, convTdew)

                    ' Effective X from enthalpy of mid_based Teffective (Qc) on a Meff curve (linear interpolation)
                    Meff_X = (QL - Q_L) / (Q_V - Q_L) * (Td - Tb) + Tb


                    ' The evaporating temperature is taken halfway between the interpolated point
                    ' and the dew temperature. For example, Meff_X 40 and Td 50 give 45.
                    Meff_TDB = (Meff_X + Td) / 2
                    pressure = (objclsRefrigProps.P_Bubble(refr, Meff_TDB) + convTdew) / 2

                End If


                ' Convert Mid/Dew
                If ConvMid_Dew = True Then
                    ' Find the Btemp and add make Btemp the mid point between Btemp and Dtemp.  
                    ' Find DewPi and BubblePi and calculate the average.
                    ConverTcond = objclsRefrigProps.P_Dew(refr, Tc)                   ' Dew Pressure
                    convTbubble = objclsRefrigProps.P_Bubble(refr, Tc)                      ' Bubble Pressure 
                    Pi_sat = (ConverTcond + convTbubble) / 2                        ' Converted Pi at Cond
                    convTdew = objclsRefrigProps.P_Dew(refr, Te)

                    ' Get Teff assuming Tbubble 
                    Ti = objclsRefrigProps.T_Bubble(refr, ConverTcond)    ' Refrig Tbubble at Converted Tcond
                    ' Mid condensing temperature is halfway between the bubble and the dew (Tc)
                    ' temperatures. For example, 100 and 110 give 105.
                    Teff_Tsat = (Ti + Tc) / 2
                    Teff = Ti - SC                                                  ' Sc unchanged
                    QL = objclsRefrigProps.Enthalpy_L(refr, Teff)                    ' Refrig enthalpyL (Qc) using Teff

                    Tb = objclsRefrigProps.T_Bubble(refr, convTdew)                    ' Refrig Tbubble at Evap
                    Td = objclsRefrigProps.T_Dew(refr, convTdew)
                    Q_L = objclsRefrigProps.Enthalpy_L(refr, Tb)                                 ' Refrig enthalpy L using Tbubble
                    Q_V = objclsRefrigProps.Enthalpy_V(refr, Td, convTdew)

                    ' Effective X from enthalpy of mid_based Teffective (Qc) on a Meff curve (linear interpolation)
                    Meff_X = (QL - Q_L) / (Q_V - Q_L) * (Td - Tb) + Tb


                    Meff_TDB = (Meff_X + Td) / 2

                    ' keep the original temps for printout 
                    Te2 = Te
                    Tc2 = Tc


                    ' Only the 407C mid-point case replaces Te and Tc. The dew case and other
                    ' refrigerants keep the given temperatures.
                    If refr = "407C" Then       ' dependant upon if it's 
                        If MidDewFlag = "D" Then         'Dew
                        Else                               ' Or mid point
                            Te = Meff_TDB
                            Tc = Teff_Tsat
                        End If
                    End If
                End If


                ' A -999 from either pressure lookup is treated as a failed lookup and returns the
                ' error result.
                If Pi_dew = -999 Or pressure = -999 Then
                    GoTo curveFitErr
                End If
            End If


            If UseMetric = True Then
                ' Metric pressures are reported in bar: suction to one decimal, discharge to a
                ' whole number.
                answerstring_(7) = Format(System.Math.Round(objclsRefrigProps.Cnvrt(pressure, "PSItoBAR"), 1), "###.0")
                answerstring_(8) = System.Math.Round(objclsRefrigProps.Cnvrt(Pi_dew, "PSItoBAR"), 0)
            Else
                ' US pressures are gauge values (absolute minus 14.7). Suction below 10 psig keeps
                ' one decimal. For example, 20.0 psia gives 5.3 psig, and 60 psia gives 45.
                If (pressure - 14.7) < 10 Then
                    answerstring_(7) = System.Math.Round(pressure - 14.7, 1)
                Else
                    answerstring_(7) = System.Math.Round(pressure - 14.7, 0)
                End If
                answerstring_(8) = System.Math.Round(Pi_dew - 14.7, 0)
            End If

        Else

            ' Use RestrictEnv_ to pick Restricted or regular envelope
            ' Useful for shrinking box with Max. Vol and Max. HP Reports
            ' or less restrictive for TMATS
            If bUseRestrictEnv_ = 1 Then
                ' A 0 from the restricted check sets status 3 and returns the restriction notes as
                ' the message.
                If objclsTemplates.outsideEnv_(Te, Tc, bUseRestrictEnv_, RestrictEnvString) = 0 Then
                    RestrictEnvMsg_ = EnvelopeRestrictionNotes
                    answerstring_(0) = 3
                Else
                    RestrictEnvMsg_ = "Envelope Restrictions will be shown here."
                End If
            End If

            ' Convert temps to get the correct coeficients for US
            '
            '    OK...here's what must happen to the coefficients before converting temps
            '    CDt's SH and SC must be converted  
            '    QT RGSH must be converted ONLY if it was defined in °F when in US UsMode
            If UseMetric = True Then

                ' All following work is in °F. Te, Tc and an RG value are absolute temperatures
                ' and get the full C-to-F conversion. SC, UsefulSH and an SH value are differences
                ' and only scale by 9/5. For example, SC 5 K becomes 9 °F and RG 20 °C becomes 68
                ' °F.
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                SC = SC * 9 / 5
                UsefulSH = UsefulSH * 9 / 5
                If Defaults = "RG" Then
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                Else
                    If Defaults = "SH" Then
                        RGSH = RGSH * 9 / 5
                    End If
                End If

            End If


            ' Defaults picks the return gas source. "Y" uses the file values, "RG" uses RGSH as a
            ' temperature, and "SH" uses Te plus RGSH. Any other value returns the error result.
            If Defaults = "Y" Then
                useC = False
                SC = SC_File
                ' With constant superheat ("Y" or "YES", any case), the file return gas follows
                ' the evaporating temperature. For example, Te 20 with SH_File 20 gives 40.
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then ' set RG equal to conditions.
                    RG_Gas = Te + SH_File
                    RG_File = Te + SH_File
                Else
                    RG_Gas = RG_File
                End If

            ElseIf Defaults = "RG" Then

                useC = False
                RG_Gas = RGSH

                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then ' set RG equal to conditions.
                    RG_File = Te + SH_File
                End If

            ElseIf Defaults = "SH" Then
                useC = False
                RG_Gas = Te + RGSH

                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then ' set RG equal to conditions.
                    RG_File = Te + SH_File
                End If
            Else
                GoTo curveFitErr
            End If

            ' Te is in °F here, so the limit is 5 °F of superheat. For example, Te 20 requires
            ' return gas of at least 25. Product type "V" and file defaults skip this check.
            If RG_Gas < Te + 5 And ProdType <> "V" And Defaults <> "Y" Then
                If UseMetric = True Then
                    RestrictEnvMsg_ = "Compressor superheat too low.  Return gas temperature must be greater than " & System.Math.Round(objclsRefrigProps.Cnvrt(Te + 5, "FtoC"), 1)
                Else
                    RestrictEnvMsg_ = "Compressor superheat too low.  Return gas temperature must be greater than " & CStr(Te + 5)
                End If
                answerstring_(0) = 4
                ' Jumps straight to building the result, with status 4 and every value field left
                ' at 0.
                GoTo 10
            End If


            Indx = -1
            pressureString = ""
            ' Parse the ratingtable string into an array to make disply simpler
            words = cc.Split("|")
            ' Curve strings are expected to begin and end with "|". The first and last split
            ' fields are skipped, so "|1|2|3|" fills indices 0..2. More than 11 values raise an
            ' index error and return "|0|".
            For Ind As Integer = 1 To words.Length - 2
                refrData(Ind - 1) = CDbl(words(Ind))
            Next
            words = ww.Split("|")
            For Ind As Integer = 1 To words.Length - 2
                refrData10(Ind - 1) = CDbl(words(Ind))
            Next

            words = aa.Split("|")
            For Ind As Integer = 1 To words.Length - 2
                IVData(Ind - 1) = CDbl(words(Ind))
            Next
            words = mm.Split("|")
            For Ind As Integer = 1 To words.Length - 2
                IVAbsData(Ind - 1) = CDbl(words(Ind))
            Next
            ' first make sure it is possible to calculate the envelope values.

            If refr <> "704A" Then
                ' Te and Tc are in °F at this point in both unit modes.
                Pi_dew = objclsRefrigProps.P_Dew(refr, Tc)
                pressure = objclsRefrigProps.P_Dew(refr, Te)
                ' Always set to Dew for off envelope because there really isn't a mid pressure value.
                If Pi_dew = -999 Or pressure = -999 Then
                    GoTo curveFitErr
                End If
            End If

            If refr = "407C" Then       ' Only two 407C curves exist for G-Series compressors.
                If MidDewFlag = "D" Then
                    ConvMid_Dew = True
                End If
            End If

            If refr = "407C" And ConvMid_Dew = False Then
                ' Find the Btemp and add make Btemp the mid point between Btemp and Dtemp.  
                ' Find DewPi and BubblePi and calculate the average.
                ConverTcond = objclsRefrigProps.P_Dew(refr, Tc)                   ' Dew Pressure
                convTbubble = objclsRefrigProps.P_Bubble(refr, Tc)                      ' Bubble Pressure 
                Pi_sat = (ConverTcond + convTbubble) / 2                        ' Converted Pi at Cond
                Pi_dew = Pi_sat
                convTdew = objclsRefrigProps.P_Dew(refr, Te)                      ' Dew Pressure
                convTbubble = objclsRefrigProps.P_Bubble(refr, Te)      ' Bubble Pressure 
                Msat = (convTdew + convTbubble) / 2                            ' Converted Pi at Evap
                pressure = Msat

                ' Get Teff 
                ' ***********************************************************************
                Ti = objclsRefrigProps.T_Bubble(refr, ConverTcond)    ' Refrig Tbubble at Converted Tcond
                Teff = Ti - SC                                                  ' Sc unchanged
                QL = objclsRefrigProps.Enthalpy_L(refr, Teff)                    ' Refrig enthalpyL (Qc) using Teff

                ' Get Meff  -- Linear interpolation of Teffective
                '****************************************************************************
                Tb = objclsRefrigProps.T_Bubble(refr, convTdew)                    ' Refrig Tbubble at Evap
                Td = objclsRefrigProps.T_Dew(refr, convTdew)
                Q_L = objclsRefrigProps.Enthalpy_L(refr, Tb)                                 ' Refrig enthalpy L using Tbubble
                Q_V = objclsRefrigProps.Enthalpy_V(refr, Td, convTdew)

                ' Effective X from enthalpy of mid_based Teffective (Qc) on a Meff curve (linear interpolation)
                Meff_X = (QL - Q_L) / (Q_V - Q_L) * (Td - Tb) + Tb


                Meff_TDB = (Meff_X + Td) / 2
                pressure = (objclsRefrigProps.P_Bubble(refr, Meff_TDB) + convTdew) / 2

            End If


            ' Convert Mid/Dew
            If ConvMid_Dew = True Then

                ' Find the Btemp and add make Btemp the mid point between Btemp and Dtemp.  
                ' Find DewPi and BubblePi and calculate the average.
                ConverTcond = objclsRefrigProps.P_Dew(refr, Tc)                   ' Dew Pressure
                convTbubble = objclsRefrigProps.P_Bubble(refr, Tc)                      ' Bubble Pressure 
                Pi_sat = (ConverTcond + convTbubble) / 2                        ' Converted Pi at Cond
                convTdew = objclsRefrigProps.P_Dew(refr, Te)

                ' Get Teff assuming Tbubble 
                Ti = objclsRefrigProps.T_Bubble(refr, ConverTcond)    ' Refrig Tbubble at Converted Tcond
                Teff_Tsat = (Ti + Tc) / 2
                Teff = Ti - SC                                                  ' Sc unchanged
                QL = objclsRefrigProps.Enthalpy_L(refr, Teff)                    ' Refrig enthalpyL (Qc) using Teff

                Tb = objclsRefrigProps.T_Bubble(refr, convTdew)                    ' Refrig Tbubble at Evap
                Td = objclsRefrigProps.T_Dew(refr, convTdew)
                Q_L = objclsRefrigProps.Enthalpy_L(refr, Tb)                                 ' Refrig enthalpy L using Tbubble
                Q_V = objclsRefrigProps.Enthalpy_V(refr, Td, convTdew)

                ' Effective X from enthalpy of mid_based Teffective (Qc) on a Meff curve (linear interpolation)
                Meff_X = (QL - Q_L) / (Q_V - Q_L) * (Td - Tb) + Tb


                Meff_TDB = (Meff_X + Td) / 2

                ' keep the original temps for printout 
                Te2 = Te
                Tc2 = Tc


                If refr = "407C" Then       ' dependant upon if it's 
                    If MidDewFlag = "D" Then         'Dew
                    Else                               ' Or mid point
                        Te = Meff_TDB
                        Tc = Teff_Tsat
                    End If
                End If
                ' At this point the EER and Capacity are for Mdew or Mid.  For 407C
            End If


            ' Find capacity at given temp
            IV = Calc10(Te, Tc, refrData)
            ' cc and ww give capacity (IV) and power (IVAbs); aa and mm give amps and mass flow.
            ' All four are evaluated at the possibly converted Te and Tc.
            IVAbs = Calc10(Te, Tc, refrData10)

            If Left(UseTemplate, 2) = "HH" Then
                ' For "HH" templates, power in watts is added to capacity using 3.41 Btu/h per
                ' watt.
                IV = IV + IVAbs * 3.41       ' Add Abs power to the IV model.
            End If
            Amps_ = Calc10(Te, Tc, IVData)
            Ampsa_ = Calc10(Te, Tc, IVAbsData)


            ' Calculate COP
            EER_ = IV / IVAbs

            ' "XEX" leaves the amps unscaled. Every other code is adjusted by DetermineAmpFactor_.
            If UseVoltCode = "XEX" Then
                amp_factor = 1
            Else
                amp_factor = DetermineAmpFactor_(CLng(TestedVolts), Freq, UseVoltCode, Phase, Left$(ProdType, 1))
            End If

            Amps_ = Amps_ * amp_factor


            cpFlag = False

            ' These results are used only in the US output. The metric branch ignores cpFlag.
            If Defaults <> "Y" And (refr.Contains("407") Or refr.Contains("448") Or refr.Contains("449")) And ProdType.Length > 1 Then
                cpFlag = True
                Ft_sh = 0.02
                ' Ft is 1 when the condensing temperature is above the 1.625*Te+130 line, and 0.62
                ' otherwise. For example, Te 20 gives a line at 162.5.
                Tcc = 1.625 * Te + 130
                If Tcc < Tc Then
                    Ft = 1
                Else
                    Ft = 0.62
                End If

                VV = objclsRefrigProps.Vapor_Vol(refr, RG_Gas, pressure)
                VVFile = objclsRefrigProps.Vapor_Vol(refr, RG_File, pressure)
                Tbf = objclsRefrigProps.T_Bubble(refr, Pi_dew)

                QBf = Tbf - SC_File

                QVF = objclsRefrigProps.Enthalpy_V(refr, RG_File, pressure)
                QLF = objclsRefrigProps.Enthalpy_L(refr, QBf)

                ' This is file-condition mass flow: capacity over enthalpy difference. For
                ' example, 30000 Btu/h over 75 Btu/lb gives 400 lb/h.
                Hi = IV / (QVF - QLF)

                ' Mass flow is corrected by only the Ft share of the density change. For example,
                ' a volume ratio of 1.1 with Ft 0.62 gives a factor of 1.062.
                Q_Prw = (1 + Ft * (VVFile / VV - 1)) * Hi

                Q = objclsRefrigProps.Enthalpy_V(refr, RG_Gas, pressure)

                QB = Tbf - SC
                QL = objclsRefrigProps.Enthalpy_L(refr, QB)
                Q_ACTW = Q_Prw * (Q - QL)

                EER_ACTW = Q_ACTW / IVAbs

                Q_USEFUL = Q_Prw * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, pressure) - QL)

            End If

            ' For 407C, return gas is recomputed relative to the dew temperature at the
            ' evaporating pressure. Tc becomes the bubble temperature at the condensing pressure.
            ' File defaults set useC, which selects the file return gas for the discharge enthalpy
            ' below.
            If refr = "407C" Then
                ' Find the Btemp and set Td equal
                TdewEvap = objclsRefrigProps.T_Dew(refr, pressure)

                If Defaults = "Y" Then
                    useC = True
                    SC = SC_File

                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then ' set RG equal to conditions.
                        RG_Gas = TdewEvap + SH_File
                        RG_File = TdewEvap + SH_File
                    Else
                        RG_Gas = RG_File
                    End If

                ElseIf Defaults = "RG" Then
                    useC = False
                    RG_Gas = RGSH

                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then ' set RG equal to conditions.
                        RG_File = TdewEvap + SH_File
                    End If

                ElseIf Defaults = "SH" Then
                    useC = False
                    RG_Gas = TdewEvap + RGSH

                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then ' set RG equal to conditions.
                        RG_File = TdewEvap + SH_File
                    End If

                Else
                    GoTo curveFitErr
                End If
                Tc = objclsRefrigProps.T_Bubble(refr, Pi_dew)

            End If

            ' Calculate enthalpy at file condenser temperature
            Ti = objclsRefrigProps.T_Bubble(refr, Pi_dew)
            ' Liquid enthalpies use the bubble temperature at condensing pressure less the file
            ' subcooling or the actual subcooling.
            QB_file = Ti - SC_File
            QB = Ti - SC    ' use SC for actual condition

            QV = objclsRefrigProps.Enthalpy_V(refr, RG_Gas, pressure)
            QVF = objclsRefrigProps.Enthalpy_V(refr, RG_File, pressure)
            QLF = objclsRefrigProps.Enthalpy_L(refr, QB_file)
            QL = objclsRefrigProps.Enthalpy_L(refr, QB)

            ' Calculate Latent heat - at file condition.
            Q = QV - QL
            ' superheat heat _ at file condition.
            Qsh = QVF - QV

            ' Includes the file superheat, so that Q_850 below is file-condition mass flow.
            QV_QL = QVF - QLF ' include superheat heat if not 850.02 info

            VVFile = objclsRefrigProps.Vapor_Vol(refr, RG_File, pressure)
            VV = objclsRefrigProps.Vapor_Vol(refr, RG_Gas, pressure)

            ' With CFH 0, mass flow is scaled by the file-to-actual specific volume ratio.
            ' Otherwise flowcf gives the correction. In both cases Ampsa_ becomes mass flow and
            ' EER_ is recalculated.
            If CFH = 0 Then
                Q_850 = IV / QV_QL

                Q_850 = Q_850 * VVFile / VV

                Qact = Q_850 * Q

                Mact = Qact / IVAbs

                IV = Qact
                Ampsa_ = Q_850
                EER_ = Mact

            Else

                Qtot = IV / QV_QL * VVFile

                Massflow = Qtot / CFH

                ' Zero or negative mass flow would make the correction meaningless, so it returns
                ' the error result.
                If Massflow <= 0 Then
                    GoTo curveFitErr
                End If

                Tval = flowcf(Left$(ProdType, 1), refr, RG_File, RG_Gas, Massflow)

                ' Change in mass flow from guideline * cooling factor * true enthalpy diff/RG density
                IV = Massflow * Tval * Q * CFH / VV
                ' Mass flow is recomputed from the corrected capacity and the actual enthalpy
                ' difference.
                Ampsa_ = IV / Q
                EER_ = IV / IVAbs

            End If


            ' For models starting with "zw" (any case), the mass flow curve replaces the result
            ' above and is scaled only by the volume ratio.
            If Not Model Is Nothing Then
                If Model.ToLower().StartsWith("zw") Then
                    Ampsa_ = Calc10(Te, Tc, IVAbsData)          ' calculate in english and then convert if UseMetric is true

                    Ampsa_ = Ampsa_ * VVFile / VV
                End If
            End If

            ' Useful capacity is mass flow times the enthalpy rise from the liquid up to Te plus
            ' UsefulSH. It is reported as the last field.
            Shading = Ampsa_ * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, pressure) - QL)


            If refr <> "704A" Then

                ' Discharge enthalpy comes from compressing the return gas at constant entropy to
                ' condensing pressure. useC selects the file return gas instead of the actual one.
                ' For 704A, Hsg and Vcr stay 0.
                If useC = False Then


                    ' For 407C one of the two conversion blocks above has always run, so
                    ' ConverTcond and convTdew are set.
                    If refr = "407C" Then
                        MDenthropy = objclsRefrigProps.Entropy_V(refr, RG_Gas, convTdew)
                        Ti_sat = objclsRefrigProps.T_ps(refr, ConverTcond, MDenthropy)
                        Hsg = objclsRefrigProps.Enthalpy_V(refr, Ti_sat, ConverTcond)
                        Vcr = objclsRefrigProps.Enthalpy_V(refr, RG_Gas, convTdew)

                    Else
                        MDenthropy = objclsRefrigProps.Entropy_V(refr, RG_Gas, pressure)
                        Ti_sat = objclsRefrigProps.T_ps(refr, Pi_dew, MDenthropy)
                        Hsg = objclsRefrigProps.Enthalpy_V(refr, Ti_sat, Pi_dew)
                        Vcr = objclsRefrigProps.Enthalpy_V(refr, RG_Gas, pressure)
                    End If

                Else
                    If refr = "407C" Then
                        MDenthropy = objclsRefrigProps.Entropy_V(refr, RG_File, convTdew)
                        Ti_sat = objclsRefrigProps.T_ps(refr, ConverTcond, MDenthropy)
                        Hsg = objclsRefrigProps.Enthalpy_V(refr, Ti_sat, ConverTcond)
                        Vcr = objclsRefrigProps.Enthalpy_V(refr, RG_File, convTdew)

                    Else
                        MDenthropy = objclsRefrigProps.Entropy_V(refr, RG_File, pressure)
                        Ti_sat = objclsRefrigProps.T_ps(refr, Pi_dew, MDenthropy)
                        Hsg = objclsRefrigProps.Enthalpy_V(refr, Ti_sat, Pi_dew)
                        Vcr = objclsRefrigProps.Enthalpy_V(refr, RG_File, pressure)

                    End If

                End If

            End If

            ' Calculate FLOW EFF
            Flow_empir = 100 * Ampsa_ * 0.2931 * (Hsg - Vcr) / IVAbs

            ' The 0.2931 factor converts Btu/h to watts. A value of 100 or more is reported as 95.
            If Flow_empir >= 100 Then
                Flow_empir = 95 ' set flow eff at a maximum value of 95 
            End If

            blnIsMetricForDischargeTemp = UseMetric
            MFUnitsForDischargeTemp = MFUnits
            If UseMetric = True Then
                ' Only watts and kcal/hr are accepted. Other capacity units return the error
                ' result.
                Select Case LCase(CapUnits)
                    Case "watts"
                        answerstring_(1) = myRound(objclsRefrigProps.Cnvrt(IV, "BTUHtoW"), 3, RoundingMethod)
                        answerstring_(9) = myRound(objclsRefrigProps.Cnvrt(Shading, "BTUHtoW"), 3, RoundingMethod)
                    Case "kcal/hr"
                        answerstring_(1) = myRound(objclsRefrigProps.Cnvrt(IV, "BTUHtokCalh"), 2, RoundingMethod)
                        answerstring_(9) = myRound(objclsRefrigProps.Cnvrt(Shading, "BTUHtokCalh"), 2, RoundingMethod)
                    Case Else
                        GoTo curveFitErr
                End Select

                answerstring_(2) = myRound(IVAbs, 9, RoundingMethod)
                answerstring_(3) = myRound(Amps_, 12, RoundingMethod)
                ' Only g/s and kg/hr are accepted. Other mass flow units return the error result.
                Select Case LCase(MFUnits)
                    Case "g/s"
                        answerstring_(4) = System.Math.Round(objclsRefrigProps.Cnvrt(Ampsa_, "LBHtoGS"), 0)
                    Case "kg/hr"
                        answerstring_(4) = System.Math.Round(objclsRefrigProps.Cnvrt(Ampsa_, "LBStoKGH"), 0)
                    Case Else
                        GoTo curveFitErr
                End Select

                answerstring_(5) = myRound(objclsRefrigProps.Cnvrt(EER_, "EERtoCOP"), 4, RoundingMethod)

                If blnIncDLT = True And blnFromRatingTable = True Then
                    answerstring_(6) = CalcDischargeTemp_(refr, Te, Tc, RG_Gas, SC, answerstring_(4), answerstring_(1), answerstring_(2), ProdType, AmbientTemp, AppCode, Model, False, 0, 0, 0, 0)
                Else
                    answerstring_(6) = System.Math.Round(Flow_empir, 1)
                End If
                answerstring_(7) = Format(System.Math.Round(objclsRefrigProps.Cnvrt(pressure, "PSItoBAR"), 1), "###.0")

                answerstring_(8) = System.Math.Round(objclsRefrigProps.Cnvrt((Pi_dew), "PSItoBAR"), 0)
            Else
                ' When cpFlag is set, the density-corrected capacity, mass flow, EER and useful
                ' capacity replace the curve values.
                If cpFlag = True Then
                    answerstring_(1) = myRound(Q_ACTW, 1, RoundingMethod)
                    answerstring_(2) = myRound(IVAbs, 9, RoundingMethod)
                    answerstring_(3) = myRound(Amps_, 12, RoundingMethod)
                    answerstring_(4) = System.Math.Round(Q_Prw, 0)
                    answerstring_(5) = myRound(EER_ACTW, 5, RoundingMethod)
                    answerstring_(6) = System.Math.Round(Flow_empir, 1)
                    If pressure - 14.7 < 10 Then
                        answerstring_(7) = System.Math.Round(pressure - 14.7, 1)
                    Else
                        answerstring_(7) = System.Math.Round(pressure - 14.7, 0)
                    End If
                    answerstring_(8) = System.Math.Round(Pi_dew - 14.7, 0)
                    answerstring_(9) = myRound(Q_USEFUL, 1, RoundingMethod)
                Else
                    answerstring_(1) = myRound(IV, 1, RoundingMethod)
                    answerstring_(2) = myRound(IVAbs, 9, RoundingMethod)
                    answerstring_(3) = myRound(Amps_, 12, RoundingMethod)
                    answerstring_(4) = System.Math.Round(Ampsa_, 0)
                    answerstring_(5) = myRound(EER_, 5, RoundingMethod)
                    answerstring_(6) = System.Math.Round(Flow_empir, 1)
                    If (pressure - 14.7) < 10 Then
                        answerstring_(7) = System.Math.Round(pressure - 14.7, 1)
                    Else
                        answerstring_(7) = System.Math.Round(pressure - 14.7, 0)
                    End If
                    answerstring_(8) = System.Math.Round(Pi_dew - 14.7, 0)
                    answerstring_(9) = myRound(Shading, 1, RoundingMethod)

                End If

                ' Calculate discharge temp if—running QT and need DLT and DLT not otherwise calculated.
                If blnIncDLT = True And blnFromRatingTable = True Then
                    ' Passes the condensing temperature as given by the caller, before any 407C or
                    ' unit change. The metric branch passes the current Tc instead.
                    sDLT = CalcDischargeTemp_(refr, Te, Tc3, RG_Gas, SC, answerstring_(4), answerstring_(1), answerstring_(2), ProdType, AmbientTemp, AppCode, Model, False, 0, 0, 0, 0)   ' Temp in F
                    ' A non-numeric return raises an error here and gives "|0|".
                    answerstring_(6) = CDbl(sDLT)
                Else
                    ' Adding this calculation here is to clear out the memory of the more detailed discharge temp calculation
                    answerstring_(6) = System.Math.Round(Flow_empir, 1)
                End If


            End If

        End If

10:
        ' There are always 12 fields between the pipes. The message sits between the discharge
        ' pressure and the useful capacity.
        PerfVals_ = "|" & answerstring_(0) & "|" & answerstring_(1) & "|" & answerstring_(2) & "|" & answerstring_(3) & "|" & answerstring_(4) & "|" & answerstring_(5) & "|" & answerstring_(6) & "|" & answerstring_(7) & "|" & answerstring_(8) & "|" & RestrictEnvMsg_ & "|" & answerstring_(9) & "|"
        Exit Function

curveFitErr:
        ' The error result carries only a status of 0, with no other fields.
        PerfVals_ = "|0|"
    End Function


End Class
