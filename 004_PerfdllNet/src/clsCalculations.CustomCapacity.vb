' Estimates compressor capacity, efficiency, mass flow and discharge temperature at an operating
' condition other than the rated one. Both capacity functions follow the same path. For 407C they
' first move the suction pressure Ps to a mid-point value. They then evaluate Calc10 at Te and Tc
' with the capacity and power coefficient sets, derive mass flow from the rated capacity and the
' rated enthalpy rise, rescale it by a vapor volume ratio, and rebuild capacity from the new
' enthalpy difference before unit conversion and rounding. CalcCustCap_FE_ takes coefficient
' arrays and returns a Double array, while CalcCustCap_ parses pipe-delimited coefficient strings
' and returns a pipe-delimited string. The discharge temperature functions read the class-level
' blnIsMetricForDischargeTemp and MFUnitsForDischargeTemp, work internally in degrees F and lb/h,
' and send some hermetic models to CalcDischargeTemp_Hermetic.
Option Strict Off
Option Explicit On


Partial Public Class clsCalculations


    '************************************************************************************************
    'Calculates Capacity for a custom standard condition ( input values for the operating Tc and Te,subcooling- deg F and Return gas temp - degF)

    ''' <summary>
    ''' Calculates Capacity for a custom standard condition
    ''' </summary>
    ''' <returns>Array with capacity (1), EER or COP (2), mass flow rate (3), their unrounded values (4 to 6) and the capacity based on useful superheat (9)</returns>
    Public Function CalcCustCap_FE_(ByVal myrefr As String, _
                                    ByVal myTe As Single, _
                                    ByVal myTc As Single, _
                                    ByVal myRG As Single, _
                                    ByVal mySC As Single, _
                                    ByVal mychkUseDefaults As Integer, _
                                    ByVal myConvMid_Dew As Integer, _
                                    ByVal myUseVoltCode As String, _
                                    ByVal myFreq As Long, _
                                    ByVal mySC_File As Single, _
                                    ByVal myRG_File As Single, _
                                    ByRef cc() As Double, _
                                    ByRef ww() As Double, _
                                    ByVal UseMetric As Boolean, _
                                    ByVal CapUnits As String, _
                                    ByVal MFUnits As String, _
                                    ByVal myUsefulSH As Double, _
                                    ByVal Pc As Double, _
                                    ByVal Ps As Double, _
                                    ByVal hNewRG As Double, _
                                    ByVal hNewSC As Double, _
                                    ByVal vNewRG As Double, _
                                    ByVal hNewUSH As Double, _
                                    Optional ByVal CFH As Double = 0, _
                                    Optional ByVal ProdType As String = "", _
                                    Optional ByVal RoundingMethod As Integer = 0) As Double()
        '-------------------------------------------------------------------------------
        Dim Capacity As Double
        ' All results of CalcCustCap_FE_ stay 0 unless mychkUseDefaults is 0, because only that
        ' branch sets Capacity, myEER, edMassFlowRate and mydT.
        Dim hDiffNew As Double
        Dim myEER As Double
        Dim edMassFlowRate As Double
        Dim RatedCapacity As Double
        Dim uRG As Double
        Dim hRG As Double
        Dim mydT As Double
        Dim h2dew As Double
        Dim rhoRG As Double
        Dim Pv As Double
        Dim rhoSC As Double
        Dim hLiquid As Double
        Dim TLiquid As Single
        Dim T6 As Double
        Dim s3 As Double
        Dim myPe As Double
        Dim d3 As Double
        Dim T3 As Double
        Dim myPc As Double
        Dim edbhp As Double
        Dim Pv2 As Double
        Dim s2 As Double
        Dim v2 As Double
        Dim TermT1 As Double
        Dim h2 As Double
        Dim rhoNewLiquid As Double
        Dim vRG As Double
        ' Index layout: 1 is rounded capacity, 2 is rounded EER or COP, 3 is rounded mass flow, 4
        ' to 6 hold the same three before rounding, and 9 is the rounded useful-superheat
        ' capacity; indices 0, 7 and 8 are never set and stay 0.
        Dim arrTemp(9) As Double
        Dim strUnits As String
        Dim strMFUnits As String

        ' For 407C, unless myConvMid_Dew is 1, the Ps used by the rated lookups below is replaced
        ' by a mid-point value. The names here do not match their contents: T6, s3, d3 and T3 hold
        ' pressures from P_Dew and P_Bubble, and Pv holds an enthalpy.
        If myrefr = "407C" And myConvMid_Dew <> 1 Then
            d3 = objclsRefrigProps.P_Dew(myrefr, myTc)
            T3 = objclsRefrigProps.P_Bubble(myrefr, myTc)
            myPc = (d3 + T3) / 2
            Pc = myPc
            T6 = objclsRefrigProps.P_Dew(myrefr, myTe)
            s3 = objclsRefrigProps.P_Bubble(myrefr, myTe)
            myPe = (T6 + s3) / 2
            Ps = myPe
            '////////////////////////////////////////////////////////////////////////
            '////// REPLACE Ps WITH NOMINAL MID-POINT VALUE /////////////////////////
            h2 = objclsRefrigProps.T_Bubble(myrefr, d3)
            '////////////////////////////////////////////////////////////////////////
            rhoNewLiquid = h2 - mySC
            ' The liquid temperature is the T_Bubble value at the condensing dew pressure d3 minus
            ' mySC, and Pv is the liquid enthalpy at that temperature.
            Pv = objclsRefrigProps.Enthalpy_L(myrefr, rhoNewLiquid)
            ' Pv2 and s2 are the bubble and dew temperatures at the evaporating dew pressure T6,
            ' and h2dew and rhoRG are the liquid and vapor enthalpies at those two ends.
            Pv2 = objclsRefrigProps.T_Bubble(myrefr, T6)
            s2 = objclsRefrigProps.T_Dew(myrefr, T6)
            h2dew = objclsRefrigProps.Enthalpy_L(myrefr, Pv2)
            rhoRG = objclsRefrigProps.Enthalpy_V(myrefr, s2, T6)
            ' v2 interpolates linearly between the bubble and dew temperatures by where Pv falls
            ' between h2dew and rhoRG. Example: Pv2 = 40, s2 = 50 and a fraction of 0.3 give v2 =
            ' 43. TermT1 averages that with the dew temperature to get 46.5, and Ps becomes the
            ' mean of the P_Bubble value at 46.5 and the dew pressure T6.
            v2 = ((Pv - h2dew) / (rhoRG - h2dew)) * (s2 - Pv2) + Pv2
            TermT1 = (v2 + s2) / 2
            Ps = (objclsRefrigProps.P_Bubble(myrefr, TermT1) + T6) / 2
        End If

        'Calculate Bphor
        RatedCapacity = Calc10(myTe, myTc, cc)

        ' For 704A the rated capacity is rounded to one decimal and passed through a "###.00"
        ' string that Option Strict Off turns back into a Double; for example, 30123.46 becomes
        ' 30123.5.
        If myrefr = "704A" Then
            RatedCapacity = Format(System.Math.Round(RatedCapacity, 1), "###.00")
        End If
        '------------------------------------
        'mix
        edbhp = Calc10(myTe, myTc, ww)
        ' The "####" format rounds the 704A power to a whole number; for example, 2512.37 rounds
        ' to 2512.4 and formats as 2512.
        If myrefr = "704A" Then edbhp = Format(System.Math.Round(edbhp, 1), "####")
        '------------------------------------

        If mychkUseDefaults = 0 Then
            ' The rated-condition terms use the file's subcooling and return gas at pressure Ps.
            ' uRG, the vapor enthalpy at myRG_File minus the liquid enthalpy at Tc - mySC_File, is
            ' the enthalpy rise the rated capacity is divided by.
            TLiquid = myTc - mySC_File
            rhoSC = objclsRefrigProps.Enthalpy_V(myrefr, myRG_File, Ps) 'Hg
            hLiquid = objclsRefrigProps.Enthalpy_L(myrefr, TLiquid) 'Hvf
            ' hNewRG, hNewSC and vNewRG arrive from the caller already worked out for the custom
            ' condition, and hDiffNew is the new enthalpy rise per unit mass.
            hDiffNew = hNewRG - hNewSC
            hRG = rhoSC - hNewRG
            uRG = rhoSC - hLiquid
            vRG = objclsRefrigProps.Vapor_Vol(myrefr, myRG_File, Ps) ' Vg
            ' Mass flow is the rated capacity over the rated enthalpy rise, scaled by vRG /
            ' vNewRG. Example: 30000 / 75 = 400, times 1.0 / 1.25 = 320; with hDiffNew = 80 the
            ' capacity is 25600. A zero uRG or vNewRG makes the flow non-finite rather than
            ' throwing.
            edMassFlowRate = RatedCapacity / uRG
            'New MF
            edMassFlowRate = edMassFlowRate * vRG / vNewRG
            ' Capacity is rounded to a whole number before the EER is taken, so with edbhp = 2500
            ' the example gives EER 25600 / 2500 = 10.24.
            Capacity = System.Math.Round(edMassFlowRate * hDiffNew, 0)
            ' After the EER, mydT reuses the rescaled mass flow with hNewUSH - hNewSC in place of
            ' hDiffNew; with the flow of 320 and a difference of 70 it is 22400.
            myEER = System.Math.Round(Capacity / edbhp, 2)
            'DT from new MF
            mydT = edMassFlowRate * (hNewUSH - hNewSC)
        End If

        If UseMetric = True Then
            'convert to Watts
            strUnits = LCase(CapUnits)
            ' CapUnits is compared in lower case. Any other unit leaves arrTemp(1) and arrTemp(4)
            ' at 0. arrTemp(9), the useful capacity, is converted to the same unit.
            Select Case strUnits
                Case "watts"
                    arrTemp(4) = objclsRefrigProps.Cnvrt(Capacity, "BTUHtoW")
                    arrTemp(1) = myRound(arrTemp(4), 3, RoundingMethod)
                    arrTemp(9) = myRound(objclsRefrigProps.Cnvrt(mydT, "BTUHtoW"), 3, RoundingMethod)
                Case "kcal/hr"
                    arrTemp(4) = objclsRefrigProps.Cnvrt(Capacity, "BTUHtokCalh")
                    arrTemp(1) = myRound(arrTemp(4), 2, RoundingMethod)
                    arrTemp(9) = myRound(objclsRefrigProps.Cnvrt(mydT, "BTUHtokCalh"), 2, RoundingMethod)
            End Select
            ' MFUnits is matched the same way: anything other than g/s or kg/hr leaves indices 3
            ' and 6 at 0.
            strMFUnits = LCase(MFUnits)
            Select Case strMFUnits
                Case "g/s"
                    arrTemp(6) = objclsRefrigProps.Cnvrt(edMassFlowRate, "LBHtoGS")
                    arrTemp(3) = myRound(arrTemp(6), 6, RoundingMethod)
                Case "kg/hr"
                    arrTemp(6) = objclsRefrigProps.Cnvrt(edMassFlowRate, "LBStoKGH")
                    arrTemp(3) = myRound(arrTemp(6), 7, RoundingMethod)
            End Select
            ' COP is set in every metric case, whatever the unit strings are.
            arrTemp(5) = objclsRefrigProps.Cnvrt(myEER, "EERtoCOP")
            arrTemp(2) = myRound(arrTemp(5), 4, RoundingMethod)

        Else
            ' Without metric no conversion is applied; the rounded values go to indices 1 to 3 and
            ' 9, and the raw capacity, EER and mass flow go to 4 to 6.
            arrTemp(1) = myRound(Capacity, 1, RoundingMethod)

            arrTemp(2) = myRound(myEER, 5, RoundingMethod)
            arrTemp(3) = myRound(edMassFlowRate, 8, RoundingMethod)

            arrTemp(4) = Capacity
            arrTemp(5) = myEER
            arrTemp(6) = edMassFlowRate
            arrTemp(9) = myRound(mydT, 1, RoundingMethod)
        End If

        Return arrTemp

    End Function
    'Calculates Capacity for a custom standard condition ( input values for the operating Tc and Te,subcooling- deg F and Return gas temp - degF)
    ''************************************************************************************************
    ''' <summary>
    ''' Calculates the CustomStandardCapacity
    ''' </summary>
    ''' <returns>Capacity, power and EER (or COP), separated by |</returns>
    Public Function CalcCustCap_( _
     ByVal myrefr As String, _
     ByVal myTe As Single, _
     ByVal myTc As Single, _
     ByVal myRG As Single, _
     ByVal mySC As Single, _
     ByVal mychkUseDefaults As Integer, _
     ByVal myConvMid_Dew As Integer, _
     ByVal myUseVoltCode As String, _
     ByVal myFreq As Long, _
     ByVal mySC_File As Single, _
     ByVal myRG_File As Single, _
     ByVal cc As String, _
     ByVal ww As String, _
     ByVal UseMetric As Boolean, _
     ByVal CapUnits As String, _
     ByVal MFUnits As String, _
     ByVal myUsefulSH As Double, _
     ByVal Pc As Double, _
     ByVal Ps As Double, _
     ByVal hNewRG As Double, _
     ByVal hNewSC As Double, _
     ByVal vNewRG As Double, _
     Optional ByVal CFH As Double = 0, _
     Optional ByVal ProdType As String = "", _
     Optional ByVal RoundingMethod As Integer = 0) As String

        '-------------------------------------------------------------------------------
        Dim Capacity As Double
        ' The calculation matches CalcCustCap_FE_, except that coefficients arrive as
        ' pipe-delimited strings, mydT is not computed, only capacity and EER are converted, and
        ' the result is the string capacity|power|EER-or-COP.
        Dim hDiffNew As Double
        Dim myEER As Double
        Dim edMassFlowRate As Double
        Dim RatedCapacity As Double
        Dim uRG As Double
        Dim hRG As Double
        Dim h2dew As Double
        Dim rhoRG As Double
        Dim Pv As Double
        Dim rhoSC As Double
        Dim hLiquid As Double
        Dim TLiquid As Single
        Dim T6 As Double
        Dim s3 As Double
        Dim myPe As Double
        Dim d3 As Double
        Dim T3 As Double
        Dim myPc As Double
        Dim edbhp As Double
        Dim Pv2 As Double
        Dim s2 As Double
        Dim v2 As Double
        Dim TermT1 As Double
        Dim h2 As Double
        Dim rhoNewLiquid As Double
        Dim vRG As Double

        Dim arrTemp(9) As Double
        ' arrCC and arrWW hold at most 11 coefficients, indices 0 to 10, so a twelfth value in the
        ' string overruns the array.
        Dim arrCC(10) As Double
        Dim arrWW(10) As Double
        Dim temp1 As String
        Dim j As Integer
        Dim x As String
        ' cm is the index of the last stored coefficient; -1 means none has been stored yet.
        Dim cm As Integer

        'init counter for counting coeffs
        cm = -1

        'reset temp var for collecting coeff digits
        x = ""

        'capacity Input
        For j = 1 To Len(cc)

            ' Each | flushes the characters gathered since the previous |, and then the | itself
            ' is appended, so x always starts with a | that Right(x, Len(x) - 1) drops. Example:
            ' "|1.5|-0.02|" stores 1.5 and -0.02. Text after the last | is never flushed, so every
            ' value must sit between two | characters.
            If (Mid(cc, j, 1) = "|") Then

                ' With Option Strict Off, a nonzero length counts as True, so a leading | with
                ' nothing gathered yet is skipped.
                If Len(x) Then
                    cm = cm + 1
                    arrCC(cm) = CDbl(Right(x, Len(x) - 1))
                    x = ""
                End If

            End If

            x = x & Mid(cc, j, 1)

        Next

        'power Input
        'init counter for counting coeffs
        cm = -1

        'reset temp var for collecting coeff digits
        x = ""

        ' The power coefficients in ww are parsed the same way into arrWW, after cm and x are
        ' reset so the count restarts at index 0.
        For j = 1 To Len(ww)

            If (Mid(ww, j, 1) = "|") Then

                If Len(x) Then
                    cm = cm + 1
                    arrWW(cm) = CDbl(Right(x, Len(x) - 1))
                    x = ""
                End If

            End If

            x = x & Mid(ww, j, 1)

        Next

        ' This is the same 407C mid-point block as in CalcCustCap_FE_; the Ps it leaves feeds the
        ' Enthalpy_V and Vapor_Vol lookups below.
        If myrefr = "407C" And myConvMid_Dew <> 1 Then
            d3 = objclsRefrigProps.P_Dew(myrefr, myTc)
            T3 = objclsRefrigProps.P_Bubble(myrefr, myTc)
            myPc = (d3 + T3) / 2
            Pc = myPc
            T6 = objclsRefrigProps.P_Dew(myrefr, myTe)
            s3 = objclsRefrigProps.P_Bubble(myrefr, myTe)
            myPe = (T6 + s3) / 2
            Ps = myPe
            '////////////////////////////////////////////////////////////////////////
            '////// REPLACE Ps WITH NOMINAL MID-POINT VALUE /////////////////////////
            h2 = objclsRefrigProps.T_Bubble(myrefr, d3)
            '////////////////////////////////////////////////////////////////////////
            rhoNewLiquid = h2 - mySC
            Pv = objclsRefrigProps.Enthalpy_L(myrefr, rhoNewLiquid)
            Pv2 = objclsRefrigProps.T_Bubble(myrefr, T6)
            s2 = objclsRefrigProps.T_Dew(myrefr, T6)
            h2dew = objclsRefrigProps.Enthalpy_L(myrefr, Pv2)
            rhoRG = objclsRefrigProps.Enthalpy_V(myrefr, s2, T6)
            v2 = ((Pv - h2dew) / (rhoRG - h2dew)) * (s2 - Pv2) + Pv2
            TermT1 = (v2 + s2) / 2
            Ps = (objclsRefrigProps.P_Bubble(myrefr, TermT1) + T6) / 2
        End If

        'Calculate Bphor
        RatedCapacity = Calc10(myTe, myTc, arrCC)

        ' The 704A rounding is the same as in CalcCustCap_FE_, applied to both capacity and power.
        If myrefr = "704A" Then
            RatedCapacity = Format(System.Math.Round(RatedCapacity, 1), "###.00")
        End If
        '------------------------------------
        'mix
        edbhp = Calc10(myTe, myTc, arrWW)
        If myrefr = "704A" Then edbhp = Format(System.Math.Round(edbhp, 1), "####")
        '------------------------------------

        If mychkUseDefaults = 0 Then
            ' With mychkUseDefaults other than 0, Capacity and myEER stay 0, but edbhp is still
            ' returned as the power field.
            TLiquid = myTc - mySC_File
            rhoSC = objclsRefrigProps.Enthalpy_V(myrefr, myRG_File, Ps) 'Hg
            hLiquid = objclsRefrigProps.Enthalpy_L(myrefr, TLiquid) 'Hvf
            hDiffNew = hNewRG - hNewSC
            hRG = rhoSC - hNewRG
            uRG = rhoSC - hLiquid
            vRG = objclsRefrigProps.Vapor_Vol(myrefr, myRG_File, Ps) ' Vg
            edMassFlowRate = RatedCapacity / uRG
            'New MF
            edMassFlowRate = edMassFlowRate * vRG / vNewRG
            Capacity = System.Math.Round(edMassFlowRate * hDiffNew, 0)
            myEER = System.Math.Round(Capacity / edbhp, 2)
        End If

        ' The power field at index 2 is never converted and is rounded the same way in both unit
        ' modes.
        If UseMetric = True Then
            'convert to Watts
            temp1 = LCase(CapUnits)
            ' An unmatched CapUnits leaves the capacity field at 0.
            Select Case temp1
                Case "watts"
                    arrTemp(1) = objclsRefrigProps.Cnvrt(Capacity, "BTUHtoW")
                    arrTemp(1) = myRound(arrTemp(1), 3, RoundingMethod)
                Case "kcal/hr"
                    arrTemp(1) = objclsRefrigProps.Cnvrt(Capacity, "BTUHtokCalh")
                    arrTemp(1) = myRound(arrTemp(1), 2, RoundingMethod)
            End Select
            arrTemp(3) = objclsRefrigProps.Cnvrt(myEER, "EERtoCOP")
            arrTemp(3) = myRound(arrTemp(3), 4, RoundingMethod)
        Else
            arrTemp(1) = myRound(Capacity, 1, RoundingMethod)

            arrTemp(3) = myRound(myEER, 5, RoundingMethod)
        End If
        arrTemp(2) = myRound(edbhp, 9, RoundingMethod)
        Return arrTemp(1) & "|" & arrTemp(2) & "|" & arrTemp(3)

    End Function

    ''' <summary>
    ''' Returns the discharge temperature as a string with one decimal: degrees C when
    ''' blnIsMetricForDischargeTemp is set, F otherwise. It returns "NA" for hermetic ("h") models
    ''' outside the cr, cs, cf and cp prefixes, and "N/A" when any step throws, such as CDbl on a
    ''' non-numeric dblAmbientTemp. Metric mass flows are first turned into lb/h according to
    ''' MFUnitsForDischargeTemp, since the calculation runs in English units.
    ''' </summary>
    Public Function CalcDischargeTemp_(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblSubcooling As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intCapacity As Integer, ByVal intPower As Integer, ByVal strProductType As String, ByVal dblAmbientTemp As String, ByVal strAppCode As String, ByVal Model As String, Optional ByVal IsEVI As Boolean = False, Optional ByVal dblSET As Double = 0, Optional ByVal dblCondenserExitSubcooling As Double = 0, Optional ByVal dblInjectionFlowRate As Double = 0, Optional ByVal dblInjectionPressure As Double = 0) As String

        'This functions calculates the compressor discharge temperature in F units.  The units screen
        'does the conversion of metric to english for output.  Must calculate with English units.

        Dim x1 As Double, x2 As Double, x3 As Double, y1 As Double, y2 As Double, y3 As Double, y4 As Double, y5 As Double, y6 As Double, z As Double '* coefficients from Dischrg Temp Model
        Dim dblSpecificVolumeRG3 As Double
        Dim dblEnthalpyRG As Double, dblEnthalpy1 As Double, dblEnthalpy2 As Double '* enthalpys  (h)
        Dim dblEntropyRG As Double
        Dim dblSudoTemp As Double, dblTempE As Double 'temps
        Dim dblPressureRG As Double, dblPressureC As Double '* pressures
        Dim dblDischargeTempCorrection As Double
        Dim dblDeltaTAmbient As Double
        Dim dblNormalizedDeltaTLC As Double
        Dim dblTEVI As Double
        Dim strResult As String
        Dim dblNormalizedDeltaTLRG As Double
        Dim dblNormalizedDeltaTEVI As Double
        Dim dblTLRG As Double

        Try

            strResult = "NA"

            ' OA-2053 - Start
            strRefrigerant = strRefrigerant.Replace("-", "")
            ' OA-2053 - End

            If strProductType.ToLower() = "h" And (Model.ToLower().StartsWith("cr") Or Model.ToLower().StartsWith("cs") Or Model.ToLower().StartsWith("cf") Or Model.ToLower().StartsWith("cp")) Then
                ' This return comes before the unit conversions below, so a metric mass flow is
                ' turned into lb/h here and the answer into whole degrees C, as they do.
                If blnIsMetricForDischargeTemp Then dblRefrigerantMassFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblRefrigerantMassFlowRate, If(MFUnitsForDischargeTemp.ToLower().Contains("kg/hr"), "KGHtoLBH", "GStoLBH")), 0)
                ' The hermetic path gets the hyphen-free refrigerant name and a mass flow rounded
                ' to whole lb/h. In metric mode, if it returns "N/A", the CDbl on the next line
                ' throws and the outer Catch returns "N/A" as well.
                strResult = CalcDischargeTemp_Hermetic(strRefrigerant, dblEvapTemp, dblCondTemp, dblRG, dblRefrigerantMassFlowRate, intPower)
                If blnIsMetricForDischargeTemp Then strResult = FormatNumber(Math.Round(objclsRefrigProps.Cnvrt(CDbl(strResult), "FtoC"), 0), 1)

                Return strResult
            End If

            ' Other hermetic models get "NA" without any calculation.
            If strProductType.ToLower() = "h" And Not (Model.ToLower().StartsWith("cr") Or Model.ToLower().StartsWith("cs") Or Model.ToLower().StartsWith("cf") Or Model.ToLower().StartsWith("cp")) Then
                Return strResult
            End If

            ' These coefficients serve the EVI path for every product type; the non-EVI path
            ' replaces them only for "d" and "d_correction" and otherwise does not use them.
            x1 = 7.7626506
            x2 = -0.0024886
            x3 = 0.0004406

            y1 = 0.0764987
            y2 = 0.0027517
            y3 = 0.0161853
            y4 = -0.0097354
            y5 = -0.463943
            y6 = 0.3032435
            z = -0.5724302

            'Initialize variables 
            dblDischargeTempCorrection = 0.0
            dblDeltaTAmbient = 0.0
            dblNormalizedDeltaTLC = 0.0
            dblTEVI = 0.0

            ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxx Units conversion
            If blnIsMetricForDischargeTemp Then
                ' Both flows are rounded to whole lb/h, and the injection flow is converted even
                ' when IsEVI is False.
                If (MFUnitsForDischargeTemp.ToLower().Contains("kg/hr")) Then
                    dblRefrigerantMassFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblRefrigerantMassFlowRate, "KGHtoLBH"), 0)
                    dblInjectionFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblInjectionFlowRate, "KGHtoLBH"), 0)
                Else
                    dblRefrigerantMassFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblRefrigerantMassFlowRate, "GStoLBH"), 0)
                    dblInjectionFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblInjectionFlowRate, "GStoLBH"), 0)
                End If

            End If
            ' xxxxxxxxxxxxxxxxxxxxxxxxxxxxxx Units conversion

            dblPressureRG = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblEvapTemp), "0.000") '* pressure at Suction
            ' Both pressures come from P_Dew at the evaporating and condensing temperatures. Each
            ' property result is cut to fixed decimals through Format, so this rounding is part of
            ' the result and changing it shifts the output.
            dblPressureC = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblCondTemp), "0.00") '* pressure at Condensor
            dblEnthalpyRG = Format(objclsRefrigProps.E_tp(dblRG, dblPressureRG, strRefrigerant), "0.00")

            If IsEVI Then

                ' The injected enthalpy is taken at dblSET + dblCondenserExitSubcooling and
                ' dblInjectionPressure. dblEnthalpy1 is the flow-weighted mix of suction and
                ' injected enthalpy plus the power at 3.412 Btu/h per watt. Example: 5000 W gives
                ' 17060; adding 400 lb/h at 110 and 80 lb/h at 40 gives 64260, and 64260 / 480 =
                ' 133.88.
                dblTempE = dblSET + dblCondenserExitSubcooling
                dblEnthalpy2 = Format(objclsRefrigProps.E_tp(dblTempE, dblInjectionPressure, strRefrigerant), "0.00")
                dblEnthalpy1 = Format((intPower * 3.412 + dblRefrigerantMassFlowRate * dblEnthalpyRG + dblInjectionFlowRate * dblEnthalpy2) /
                    (dblRefrigerantMassFlowRate + dblInjectionFlowRate), "0.00")
                '//////////////////////////////////////////////////
                'temperature at discharge pressure
                dblSudoTemp = Format(objclsRefrigProps.T_pe(dblPressureC, dblEnthalpy1, strRefrigerant, 0), "0.00")

                ' Each normalized delta scales a temperature difference by (flow / 100)^-0.8, and
                ' the EVI side uses the total flow. Example: 400 lb/h gives 4^-0.8 ≈ 0.330, so an
                ' ambient of 95 and a return gas of 65 give about 9.90.
                dblNormalizedDeltaTLRG = Format(((CDbl(dblAmbientTemp) - dblRG) * (dblRefrigerantMassFlowRate / 100.0) ^ (-0.8)), "0.0000")
                dblNormalizedDeltaTEVI = Format(((dblSudoTemp - CDbl(dblAmbientTemp)) * ((dblRefrigerantMassFlowRate + dblInjectionFlowRate) / 100.0) ^ (-0.8)), "0.0000")
                'ratio of Pc/Pe
                dblTLRG = Format((dblPressureC / dblPressureRG), "0.0000")
                ' The correction is a quadratic in the two normalized deltas and dblTLRG, which
                ' despite its name is the condensing-to-suction pressure ratio. The integer result
                ' is dblSudoTemp minus the correction, with CInt rounding halves to even.
                dblDischargeTempCorrection = x1 + x2 * dblNormalizedDeltaTLRG ^ 2.0 + x3 * dblNormalizedDeltaTEVI ^ 2.0 + y1 * dblTLRG ^ 2.0 +
                    y2 * dblNormalizedDeltaTLRG * dblNormalizedDeltaTEVI + y3 *
                    dblNormalizedDeltaTLRG * dblTLRG + y4 * dblNormalizedDeltaTEVI *
                    dblTLRG + y5 * dblNormalizedDeltaTLRG + y6 * dblNormalizedDeltaTEVI + z * dblTLRG
                strResult = CInt(dblSudoTemp - dblDischargeTempCorrection)

            Else

                ' Without EVI, the discharge enthalpy is the suction enthalpy plus power × 3.412 /
                ' mass flow; for example, 110 + 5000 / 400 × 3.412 = 152.65.
                dblEnthalpy1 = Format(dblEnthalpyRG + intPower / dblRefrigerantMassFlowRate * 3.412, "0.00")
                '* enthalpy at Suction
                dblEntropyRG = Format(objclsRefrigProps.S_tp(dblRG, dblPressureRG, strRefrigerant), "0.00000") '* entropy at Suction

                ' dblSpecificVolumeRG3 is passed to T_pe here and later used as a divisor in the
                ' branch for product types other than "d".
                dblSudoTemp = Format(objclsRefrigProps.T_pe(dblPressureC, dblEnthalpy1, strRefrigerant, dblSpecificVolumeRG3), "0.00")

                ' The "d" and "d_correction" types use the same quadratic form as the EVI path,
                ' with their own coefficients and the single refrigerant flow in both deltas.
                If strProductType.ToLower() = "d" Or strProductType.ToLower() = "d_correction" Then
                    x1 = 12.2610259
                    x2 = 0.3409135
                    x3 = 0.0020147

                    y1 = 0.1370218
                    y2 = -0.0489965
                    y3 = -0.0804921
                    y4 = -0.0081664
                    y5 = -4.1955993
                    y6 = 0.8759201
                    z = -1.0445701

                    dblNormalizedDeltaTLRG = Format(((CDbl(dblAmbientTemp) - dblRG) * (dblRefrigerantMassFlowRate / 100.0) ^ (-0.8)), "0.0000")
                    dblNormalizedDeltaTEVI = Format(((dblSudoTemp - CDbl(dblAmbientTemp)) * (dblRefrigerantMassFlowRate / 100.0) ^ (-0.8)), "0.0000")
                    dblTLRG = Format((dblPressureC / dblPressureRG), "0.0000")
                    dblDischargeTempCorrection = x1 + x2 * dblNormalizedDeltaTLRG ^ 2.0 + x3 * dblNormalizedDeltaTEVI ^ 2.0 + y1 * dblTLRG ^ 2.0 +
                    y2 * dblNormalizedDeltaTLRG * dblNormalizedDeltaTEVI + y3 *
                   dblNormalizedDeltaTLRG * dblTLRG + y4 * dblNormalizedDeltaTEVI *
                   dblTLRG + y5 * dblNormalizedDeltaTLRG + y6 * dblNormalizedDeltaTEVI + z * dblTLRG
                    strResult = CInt(dblSudoTemp - dblDischargeTempCorrection)

                Else
                    ' Other product types use one linear correction. Example: 400^-0.8 / 1.0 cuts
                    ' to 0.008; with dblSudoTemp 250 and an ambient of 95, 2.6564 × 155 × 0.008 +
                    ' 1.428 ≈ 4.72, so the result is CInt(245.28) = 245.
                    dblDischargeTempCorrection = Format(((dblRefrigerantMassFlowRate ^ (-0.8)) / dblSpecificVolumeRG3), "0.000") '* a correction factor

                    dblDeltaTAmbient = Format((dblSudoTemp - CDbl(dblAmbientTemp)), "0.0")
                    dblNormalizedDeltaTLC = 2.6564 * dblDeltaTAmbient * dblDischargeTempCorrection + 1.428
                    strResult = CInt(dblSudoTemp - dblNormalizedDeltaTLC)

                End If
            End If

            ' Metric output is converted from F to C and rounded to whole degrees, so 245 F
            ' becomes 118; FormatNumber then shows it with one decimal as 118.0.
            If blnIsMetricForDischargeTemp Then
                strResult = Math.Round(objclsRefrigProps.Cnvrt(CDbl(strResult), "FtoC"), 0)
            End If
            strResult = FormatNumber(strResult, 1)

            Return strResult

        Catch ex As Exception
            ' Any exception gives "N/A", which callers can tell apart from the "NA" returned for
            ' unsupported hermetic models.
            Return "N/A"
        End Try

    End Function

    ''' <summary>
    ''' Works only in degrees F and lb/h, since CalcDischargeTemp_ converts metric values before and
    ''' after the call; it returns one decimal, or "N/A" on any exception.
    ''' </summary>
    Public Function CalcDischargeTemp_Hermetic(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intPower As Integer) As String

        Dim dblEnthalpy1 As Double, dblpressureC As Double, dblEnthalpyRG As Double, dblEntropyE As Double
        Dim strResult As String
        Dim dblSudoTemp As Double
        Dim dblPressureDew As Double

        Try

            strResult = "NA"

            'Retrieve the pressure at dew point
            dblPressureDew = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblEvapTemp), "0.000")

            'Enthalpy at return gas temperature and suction pressure
            dblEnthalpy1 = Format(objclsRefrigProps.E_tp(dblRG, dblPressureDew, strRefrigerant), "0.00")
            ' The names are swapped compared with CalcDischargeTemp_: here dblEnthalpy1 is the
            ' suction enthalpy, and dblEnthalpyRG adds power × 3.412 / mass flow to it.
            dblEnthalpyRG = Format(dblEnthalpy1 + intPower / dblRefrigerantMassFlowRate * 3.412, "0.00")

            'Retrieve pressure at Tc (Pc)
            dblpressureC = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblCondTemp), "0.00")

            'Temperature at Pc and discharge enthalpy
            dblSudoTemp = Format(objclsRefrigProps.T_pe(dblpressureC, dblEnthalpyRG, strRefrigerant, dblEntropyE), "0.00")

            'Finally, calculate discharge temp
            strResult = CStr(dblSudoTemp - 3.1798 * (dblSudoTemp - 95.0) * (dblRefrigerantMassFlowRate) ^ (-0.8) / dblEntropyE - 2.3427)
            ' The temperature above subtracts a term that uses a fixed 95 where the other paths
            ' use ambient temperature, and divides by dblEntropyE, the variable passed to T_pe.
            ' Example: dblSudoTemp 250, flow 400 (400^-0.8 ≈ 0.00829) and dblEntropyE 1.0 give 250
            ' - 4.09 - 2.34 ≈ 243.6.
            strResult = FormatNumber(strResult, 1)

            Return strResult

        Catch ex As Exception
            Return "N/A"
        End Try

    End Function

End Class
