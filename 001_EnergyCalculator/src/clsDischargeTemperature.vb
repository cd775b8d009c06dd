' Works out compressor discharge temperatures by calling the refrigerant property library held in
' clsCommonUtility.objPerfDll. CalcDischargeTemp returns text and the two CO2 methods return
' numbers. CalcDischargeTemp reads the rating row for a reference number. Hermetic models with
' certain prefixes go to CalcDischargeTemp_Hermetic. Otherwise the method subtracts an empirical
' correction from the temperature Tpe that the library gives for the condensing pressure and an
' enthalpy. Every calculation sets the shared MetricUnits flag to False before its property calls
' (the rating methods only for SI users) and sets it back to True in Finally for SI users, so
' overlapping calls on that shared object would see each other's setting.
Imports PerfdllNet.clsPerfdll
Imports ErrorManager.clsErrorHandler
Imports PerfdllNet
Imports System.Globalization
Imports CommonUtility
Imports CommonUtility.UnitConversion

Public Class clsDischargeTemperature
  Sub New()
    Try
      ' Fixes the thread culture to en-US because the methods below round values through Format
      ' and FormatNumber text and turn that text back into Double; a comma-decimal culture would
      ' read those digits differently.
      Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
    Catch ex As Exception
      Dim str As String = ""
    End Try
  End Sub
#Region "Discharge Temp Calculation"
    'Description: To calculate the discharge temperature
  Public Function CalcDischargeTemp(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, _
  ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblSubcooling As Double, ByVal dblRefrigerantMassFlowRate As Double, _
  ByVal intCapacity As Integer, ByVal intPower As Integer, _
  ByVal strRatingRefNo As String, Optional ByVal IsEVI As Boolean = False, Optional ByVal dblSET As Double = 0, _
  Optional ByVal dblCondenserExitSubcooling As Double = 0, Optional ByVal dblInjectionFlowRate As Double = 0, _
  Optional ByVal dblInjectionPressure As Double = 0) As String
    ' Returns "NA" when no formula applies or the result is within 10 degrees of the condensing
    ' temperature. Returns "N/A" when anything throws, including a reference number with no rating
    ' row. Otherwise returns the temperature as text with one decimal, in the user's unit system.
    Try
      Dim Tdew As Double
      Dim H_Evap_tp As Double
      Dim PreCond As Double
      Dim Tp_dis As Double

      Dim JHtot As Double
      Dim Tpe As Double
      Dim DisTemp As String = "NA"
      Dim PI As Double
      Dim dblTotalPower As Double
      Dim dtRating As New DataTable
      Dim strSql, strProdType, strAmbient, strApplication As String

      strRefrigerant = strRefrigerant.Replace("-", "")
      ' Single quotes in the reference number are doubled so the value stays one SQL string
      ' literal.
      strSql = "SELECT RT_ProdType,RT_Ambient,RT_Application,RT_Model FROM dbo_rating where rt_RatingRefNo = '" & strRatingRefNo.Replace("'", "''") & "' "
      dtRating = DataAccessLayer.clsDataAccessLayer.GetDatatable(CommonUtility.clsCommonUtility.ConnectionStringCPSEC, CommandType.Text, strSql)
      ' Rows(0) throws when no rating matches, and the Catch then returns "N/A".
      strProdType = dtRating.Rows(0)("RT_ProdType").ToString()
      ' A null or empty ambient falls back to 95; this value later enters P1, Xp and dENTHALPYdis2
      ' through CDbl.
      strAmbient = IIf(IsDBNull(dtRating.Rows(0)("rt_Ambient")) = True, 95, IIf(dtRating.Rows(0)("rt_Ambient").ToString() = "", 95, dtRating.Rows(0)("rt_Ambient").ToString()))
      strApplication = dtRating.Rows(0)("RT_Application").ToString()

      Dim strVoltCodeCal As String
      Dim strWhichPressureCal As String
      Dim PressureRatio As Double
      Dim T32 As Double
      Dim T18_ As Double
      Dim T_62 As Double
      Dim T06 As Double
      Dim T92 As Double
      Dim A9 As Double
      Dim EMFDisTemp As Double = 0.0
      Dim dENTHALPYdis1 As Double = 0.0
      Dim dENTHALPYdis2 As Double = 0.0
      Dim vdperf As Double = 0
      Dim diffenthlpy As Double = 0

      Dim DenTho1 As Double
      Dim DenTho2 As Double
      Dim ddischargechamber As Double
      ' True only for product type h with a model starting cr, cs, cf or cp, compared
      ' case-insensitively. These go to the hermetic formula, while other h models return "NA" at
      ' once.
      Dim flagNA As Boolean = ((strProdType.ToLower() = "h" And (dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cr") Or dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cs") _
                    Or dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cf") Or dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cp"))))
      If flagNA Then ' IGSHP Hermetic
        ' The hermetic method gets the caller's unconverted inputs and does its own unit handling,
        ' so its result and dblCondTemp share a unit system for the guard below.
        DisTemp = CalcDischargeTemp_Hermetic(strRefrigerant, dblEvapTemp, dblCondTemp, dblRG, dblRefrigerantMassFlowRate, intPower)
        If Not DisTemp = "NA" Then
          ' DisTemp is text here, and VB converts it to Double for the comparison. Example: with
          ' condensing 120, a result of 128 becomes "NA" and 131 is kept.
          If DisTemp <= dblCondTemp + 10 Then
            DisTemp = "NA"
          End If
        End If
        Return DisTemp
      ElseIf strProdType.ToLower() = "h" And Not (dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cr") Or dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cs") _
                    Or dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cf") Or dtRating.Rows(0)("RT_Model").ToString().ToLower().StartsWith("cp")) Then
        Return DisTemp
      Else
        ' Default coefficients of the quadratic correction. The injection branch uses them as they
        ' are, and the d branch overwrites them.
        PressureRatio = 7.7626506
        DenTho1 = -0.0024886
        DenTho2 = 0.0004406
        ddischargechamber = 0.0764987
        T32 = 0.0027517
        T18_ = 0.0161853
        T_62 = -0.0097354
        T06 = -0.463943
        T92 = 0.3032435
        A9 = -0.5724302
        EMFDisTemp = 0.0
        dENTHALPYdis1 = 0.0
        dENTHALPYdis2 = 0.0
        diffenthlpy = 0.0

        ' Read through the negation, this returns "NA" when the product type is neither z nor d
        ' and the application is tc. Every other combination goes on to the calculation.
        If Not (strProdType.ToLower() = "z" OrElse strProdType.ToLower() = "d" OrElse strApplication.ToLower() <> "tc") Then
          Return DisTemp
        Else
          strVoltCodeCal = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.IP, "E", "E")
          If CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
            strWhichPressureCal = "A"
          Else
            strWhichPressureCal = "A"
          End If

          ' For SI users the library leaves metric mode so all following property calls work in IP
          ' units. The Finally block turns it back on even if a call throws.
          If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
            CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = False
          End If
          If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
            ' Inputs are converted with direction 0 into the units the library now expects.
            ' dblCondTemp is overwritten too, so the final guard compares in these units.
            dblEvapTemp = CommonUtility.UnitConversion.UnitConvert(dblEvapTemp, CommonUtility.UConversion.Temperature, 0)
            dblCondTemp = CommonUtility.UnitConversion.UnitConvert(dblCondTemp, CommonUtility.UConversion.Temperature, 0)
            dblRG = CommonUtility.UnitConversion.UnitConvert(dblRG, CommonUtility.UConversion.Temperature, 0)
            dblSET = CommonUtility.UnitConversion.UnitConvert(dblSET, CommonUtility.UConversion.Temperature, 0)
            dblInjectionPressure = CommonUtility.UnitConversion.UnitConvert(dblInjectionPressure, CommonUtility.UConversion.Pressure, 0)
            ' Any mass-flow label containing kg/hr uses Kg_Hr; every other label uses Lb_Hr.
            If CommonUtility.clsCommonUtility.UUnitMassFlow.ToLower().Contains("kg/hr") Then
              dblRefrigerantMassFlowRate = CommonUtility.UnitConversion.UnitConvert(dblRefrigerantMassFlowRate, CommonUtility.UConversion.Kg_Hr, 0)
              dblInjectionFlowRate = CommonUtility.UnitConversion.UnitConvert(dblInjectionFlowRate, CommonUtility.UConversion.Kg_Hr, 0)
            Else
              dblRefrigerantMassFlowRate = CommonUtility.UnitConversion.UnitConvert(dblRefrigerantMassFlowRate, CommonUtility.UConversion.Lb_Hr, 0)
              dblInjectionFlowRate = CommonUtility.UnitConversion.UnitConvert(dblInjectionFlowRate, CommonUtility.UConversion.Lb_Hr, 0)
            End If
            dblCondenserExitSubcooling = CommonUtility.UnitConversion.UnitConvert(dblCondenserExitSubcooling, CommonUtility.UConversion.TemperatureDifference, 0)
          Else
            If CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
              ' For IP users with gage display, 14.69 is added to make the injection pressure
              ' absolute. SI pressure goes through the Pressure conversion instead.
              dblInjectionPressure = dblInjectionPressure + 14.69
            End If
          End If

          ' Tdew holds the P_Dew_ result at the evaporating temperature and is used as a pressure:
          ' it fixes the suction state in E_tp and forms CI = PreCond / Tdew. Format to fixed
          ' decimals rounds each property value before it is reused.
          Tdew = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(strRefrigerant, dblEvapTemp), ("0.000"))
          PreCond = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(strRefrigerant, dblCondTemp), ("0.00"))
          H_Evap_tp = Format(CommonUtility.clsCommonUtility.objPerfDll.E_tp(dblRG, Tdew, strRefrigerant), "0.00")

          ' With injection, the power and both streams are balanced into one mixed enthalpy.
          ' Example: power 5000, flow 400, suction enthalpy 110, injection flow 50 and injection
          ' enthalpy 40 give (5000*3.412 + 44000 + 2000) / 450, about 140.13.
          If IsEVI = True Then
            ' The injection-state temperature is dblSET plus the condenser exit subcooling, paired
            ' with dblInjectionPressure in E_tp.
            dblTotalPower = dblSET + dblCondenserExitSubcooling
            PI = Format(CommonUtility.clsCommonUtility.objPerfDll.E_tp(dblTotalPower, dblInjectionPressure, strRefrigerant), "0.00")
            JHtot = Format(((intPower * 3.412) + (dblRefrigerantMassFlowRate * H_Evap_tp) + (dblInjectionFlowRate * PI)) / (dblRefrigerantMassFlowRate + dblInjectionFlowRate), ("0.00"))
            Tpe = Format(CommonUtility.clsCommonUtility.objPerfDll.T_pe(PreCond, JHtot, strRefrigerant), ("0.00"))
            ' P1 is ambient minus dblRG, scaled by (flow/100)^-0.8. Example: ambient 95, dblRG 65
            ' and flow 400 give 30 * 4^-0.8, about 9.8963.
            Dim P1 As Double = Format((CDbl(strAmbient) - dblRG) * (Math.Pow(dblRefrigerantMassFlowRate / 100, (-0.8))), "0.0000")
            ' Xp uses the combined main and injection flow, while P1 here and both terms in the d
            ' branch use the main flow only.
            Dim Xp As Double = Format((Tpe - CDbl(strAmbient)) * (Math.Pow((dblRefrigerantMassFlowRate + dblInjectionFlowRate) / 100, (-0.8))), "0.0000")
            Dim CI As Double = Format(PreCond / Tdew, "0.0000")
            ' A full quadratic in P1, Xp and CI: a constant, three squares, three cross products
            ' and three linear terms.
            EMFDisTemp = PressureRatio + DenTho1 * (Math.Pow(P1, 2)) + DenTho2 * (Math.Pow(Xp, 2)) + ddischargechamber * (Math.Pow(CI, 2)) + _
              T32 * P1 * Xp + T18_ * P1 * CI + _
              T_62 * Xp * CI + T06 * P1 + _
              T92 * Xp + A9 * CI
            ' CInt rounds to a whole degree, sending halves to the even number, so the value has
            ' no decimals until FormatNumber adds ".0".
            DisTemp = CInt(Tpe - EMFDisTemp)
          Else
            ' Without injection, the power is spread over the main flow only: suction enthalpy
            ' plus power / flow times 3.412.
            JHtot = Format(H_Evap_tp + ((intPower / dblRefrigerantMassFlowRate) * 3.412), ("0.00"))
            Tp_dis = Format(CommonUtility.clsCommonUtility.objPerfDll.S_tp(dblRG, Tdew, strRefrigerant), ("0.00000"))
            ' vdperf is passed as T_pe's fourth argument. The value it holds afterwards is the
            ' divisor in dENTHALPYdis1.
            Tpe = Format(CommonUtility.clsCommonUtility.objPerfDll.T_pe(PreCond, JHtot, strRefrigerant, vdperf), ("0.00"))

            ' Product type d refits the same quadratic with its own coefficients.
            If strProdType.ToLower() = "d" Then
              PressureRatio = 12.2610259
              DenTho1 = 0.3409135
              DenTho2 = 0.0020147
              ddischargechamber = 0.1370218

              T32 = -0.0489965
              T18_ = -0.0804921
              T_62 = -0.0081664
              T06 = -4.1955993
              T92 = 0.8759201
              A9 = -1.0445701
              Dim P1 As Double = Format((CDbl(strAmbient) - dblRG) * (Math.Pow(dblRefrigerantMassFlowRate / 100, (-0.8))), "0.0000")
              Dim Xp As Double = Format((Tpe - CDbl(strAmbient)) * (Math.Pow(dblRefrigerantMassFlowRate / 100, (-0.8))), "0.0000")
              Dim CI As Double = Format(PreCond / Tdew, "0.0000")
              EMFDisTemp = PressureRatio + DenTho1 * (Math.Pow(P1, 2)) + DenTho2 * (Math.Pow(Xp, 2)) + ddischargechamber * (Math.Pow(CI, 2)) + _
              T32 * P1 * Xp + T18_ * P1 * CI + _
              T_62 * Xp * CI + T06 * P1 + _
              T92 * Xp + A9 * CI
              DisTemp = CInt(Tpe - EMFDisTemp)
            Else
              ' The remaining cases use a linear correction: 2.6564 * (Tpe - ambient) * flow^-0.8
              ' / vdperf + 1.428. Example: Tpe 200, ambient 95, flow 400 and vdperf 1 give 2.6564
              ' * 105 * 0.330 + 1.428, about 93.47 degrees subtracted.
              dENTHALPYdis1 = Format(((Math.Pow(dblRefrigerantMassFlowRate, (-0.8))) / vdperf), ("0.000"))
              dENTHALPYdis2 = Format((Tpe - CDbl(strAmbient)), ("0.0"))
              diffenthlpy = (((2.6564 * dENTHALPYdis2) * dENTHALPYdis1) + 1.428)
              DisTemp = CInt(Tpe - diffenthlpy)
            End If
          End If
        End If
      End If
      ' Same guard as the hermetic path, applied before converting back to SI. On this return the
      ' Finally below sets MetricUnits back to True for SI users.
      If Not (DisTemp = "NA") Then
        ' Returning here skips the SI conversion and the formatting, which "NA" does not need.
        If (DisTemp <= dblCondTemp + 10) Then
          DisTemp = "NA"
          Return DisTemp
        End If
      End If
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
        ' Every path that reaches this point has a numeric DisTemp, because each earlier "NA" case
        ' has already returned.
        DisTemp = CommonUtility.UnitConversion.UnitConvert(DisTemp, CommonUtility.UConversion.TemperatureToSI, 0)
      End If

      ' FormatNumber keeps one decimal, so 185 becomes "185.0".
      DisTemp = FormatNumber(DisTemp, 1, , , )
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
        CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = True
      End If
      Return DisTemp
    Catch ex As Exception
      LogError(ex)
      ' Failure gives "N/A", a different string from the "NA" used when no formula applies.
      Return "N/A"
    Finally
      ' Also runs after each early Return above, so metric mode comes back on even when the body's
      ' own reset is skipped.
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = True
    End Try
  End Function
#End Region

    'Description : Function to calculate the discharge temperature for CO2 systems
    Public Function calcCO2DischargeTemp(ByVal EvapTemp As Double, _
            ByVal dblRG As Double, ByVal dblPower As Double, ByVal dblMassFlow As Double, _
            ByVal dblOPtGasCoolerPress As Double) As Double

        Try
            ' Unlike the rating methods, metric mode is switched off for IP users too, and only SI
            ' users get it back.
            clsCommonUtility.objPerfDll.MetricUnits = False

            If clsCommonUtility.Unit = CommonUtility.EnumUnit.IP Then
                EvapTemp = EvapTemp

                dblRG = dblRG

                If (CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)") Then
                    ' Gage psi become absolute by adding 14.696.
                    dblOPtGasCoolerPress = dblOPtGasCoolerPress + 14.696
                Else
                    dblOPtGasCoolerPress = dblOPtGasCoolerPress
                End If
            Else
                ' SI temperatures are turned into Fahrenheit by hand, so -10 C becomes 14 F. The
                ' pressure goes through the library conversion with direction 2.
                EvapTemp = (EvapTemp * 9 / 5) + 32

                dblRG = (dblRG * 9 / 5) + 32
                dblOPtGasCoolerPress = UnitConversion.UnitConvert(dblOPtGasCoolerPress, CommonUtility.UConversion.Pressure, 2)
            End If

            Dim dblMyEvapPressure As Double
            Dim dblMyEnthalpyAtCurrentCapacity As Double
            Dim dblMyLMTD As Double
            Dim dblTD1 As Double
            Dim dblTempApproachTemperature As Double

            ' The evaporating pressure from P_Dew_ and dblRG fix the suction vapor enthalpy.
            dblMyEvapPressure = clsCommonUtility.objPerfDll.P_Dew_("R744", EvapTemp)
            dblMyEnthalpyAtCurrentCapacity = clsCommonUtility.objPerfDll.Enthalpy_V_("R744", dblRG, dblMyEvapPressure)
            ' The fraction 0.03 of the power is held back, so 97 percent of it raises the enthalpy
            ' of the flow.
            dblTempApproachTemperature = 0.03
            If clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
                If clsCommonUtility.UUnitMassFlow = "g/s" Then
                    ' SI mass flow is multiplied by 0.2931 and converted according to the g/s or
                    ' kg/hr label before it divides the power.
                    dblTD1 = ((1 - dblTempApproachTemperature) * dblPower) / UnitConversion.UnitConvert((dblMassFlow * 0.2931), CommonUtility.UConversion.Lb_Hr, 0) + dblMyEnthalpyAtCurrentCapacity
                    dblMyLMTD = clsCommonUtility.objPerfDll.T_pe(dblOPtGasCoolerPress, dblTD1, "R744")
                ElseIf clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                    dblTD1 = ((1 - dblTempApproachTemperature) * dblPower) / UnitConversion.UnitConvert((dblMassFlow * 0.2931), CommonUtility.UConversion.Kg_Hr, 0) + dblMyEnthalpyAtCurrentCapacity
                    dblMyLMTD = clsCommonUtility.objPerfDll.T_pe(dblOPtGasCoolerPress, dblTD1, "R744")
                End If
            Else
                ' IP example: power 1000 and flow 100 give 970 / 29.31, about 33.09, added to the
                ' suction enthalpy. T_pe then finds the temperature at the gas cooler pressure and
                ' that enthalpy.
                dblTD1 = ((1 - dblTempApproachTemperature) * dblPower) / (dblMassFlow * 0.2931) + dblMyEnthalpyAtCurrentCapacity
                dblMyLMTD = clsCommonUtility.objPerfDll.T_pe(dblOPtGasCoolerPress, dblTD1, "R744")
            End If
            If clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
                clsCommonUtility.objPerfDll.MetricUnits = True
            End If
            If clsCommonUtility.Unit = CommonUtility.EnumUnit.IP Then
                ' IP results are rounded to one decimal; SI results are first converted back with
                ' TemperatureToSI.
                Return Math.Round(dblMyLMTD, 1)
            End If
            Return Math.Round(UnitConversion.UnitConvert(dblMyLMTD, CommonUtility.UConversion.TemperatureToSI, 1), 1)
        Catch ex As Exception
            ' The failure is logged and passed on, so that no 0 is taken for a temperature.
            LogError(ex)
            Throw
        Finally
            If clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then clsCommonUtility.objPerfDll.MetricUnits = True
        End Try

    End Function

    ''' <summary>
    ''' Finds the discharge temperature of a subcritical R744 compression from the isentropic
    ''' enthalpy rise, scaled by an efficiency given in percent.
    ''' </summary>
    Public Function calcCO2SubcriticalDischargeTemp(ByVal EvapTemp As Double, ByVal CondTemp As Double, _
            ByVal dblRG As Double, ByVal IsenEfficiency As Double) As Double
        Try
            Dim dblIsenEnthalpySuction As Double
            Dim dblEnthalpySuction As Double
            Dim dblIsenEntropySuction As Double
            Dim dblIsenEnthalpyDiff As Double
            Dim dblActualEnthalpyDiff As Double
            Dim DischargeActualEnthalpy As Double
            Dim dblCondDewP As Double
            Dim dblEvapDewP As Double

            ' Metric mode is turned off for every call, and only SI users get it back, both in the
            ' body and again in Finally.
            clsCommonUtility.objPerfDll.MetricUnits = False

            If clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
                ' SI inputs are turned into Fahrenheit by hand before any property call.
                EvapTemp = (EvapTemp * 9 / 5) + 32

                CondTemp = (CondTemp * 9 / 5) + 32

                dblRG = (dblRG * 9 / 5) + 32
            End If

            dblCondDewP = clsCommonUtility.objPerfDll.P_Dew_("R744", CondTemp)
            dblEvapDewP = clsCommonUtility.objPerfDll.P_Dew_("R744", EvapTemp)

            dblEnthalpySuction = clsCommonUtility.objPerfDll.Enthalpy_V_("R744", dblRG, dblEvapDewP)
            ' The suction entropy lets E_ps find the enthalpy at condensing pressure with the same
            ' entropy, which is the ideal compression end point.
            dblIsenEntropySuction = clsCommonUtility.objPerfDll.Entropy_V_("R744", dblRG, dblEvapDewP)

            dblIsenEnthalpySuction = clsCommonUtility.objPerfDll.E_ps(dblCondDewP, dblIsenEntropySuction, "R744")


            dblIsenEnthalpyDiff = dblIsenEnthalpySuction - dblEnthalpySuction

            ' IsenEfficiency is a percentage. Example: suction enthalpy 180, isentropic enthalpy
            ' 200 and efficiency 70 give 20 / 0.7, about 28.57, so the discharge enthalpy is about
            ' 208.57.
            dblActualEnthalpyDiff = dblIsenEnthalpyDiff / (IsenEfficiency / 100)

            DischargeActualEnthalpy = dblEnthalpySuction + dblActualEnthalpyDiff

            ' T_pe turns the condensing pressure and the actual discharge enthalpy into the
            ' discharge temperature.
            Dim TempDischarge As Double = clsCommonUtility.objPerfDll.T_pe(dblCondDewP, DischargeActualEnthalpy, "R744")

            If clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
                clsCommonUtility.objPerfDll.MetricUnits = True
            End If

            If clsCommonUtility.Unit = CommonUtility.EnumUnit.IP Then
                ' FormatNumber returns text rounded to one decimal, which becomes a Double again
                ' on return.
                Return FormatNumber(TempDischarge, 1)
            End If
            Return Math.Round(UnitConversion.UnitConvert(TempDischarge, CommonUtility.UConversion.TemperatureToSI, 1), 1)
        Catch ex As Exception
            ' The failure is logged and passed on, so that no 0 is taken for a temperature.
            LogError(ex)
            Throw
        Finally
            If clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then clsCommonUtility.objPerfDll.MetricUnits = True
        End Try

    End Function


  'Calculates the Discharge Temperature for Hermetic
  Public Function CalcDischargeTemp_Hermetic(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, _
  ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intPower As Integer) As String
    Dim strDischargeTemp As String
    Try
      Dim JPower As Double
      Dim H_Evap_tp As Double
      Dim JHtot As Double
      Dim Tpe As Double
      Dim PreCond As Double
      Dim Tdew As Double

      ' Preset to "NA", but a successful run overwrites it with a number, and a failure returns
      ' "N/A" from the Catch.
      strDischargeTemp = "NA"
      Dim strVoltCodeCal As String = "E"
      Dim strWhichPressureCal As String = "A"

      'Unit Conversions
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
        CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = False
      End If
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
        dblEvapTemp = CommonUtility.UnitConversion.UnitConvert(dblEvapTemp, CommonUtility.UConversion.Temperature, 0)
        dblCondTemp = CommonUtility.UnitConversion.UnitConvert(dblCondTemp, CommonUtility.UConversion.Temperature, 0)
        dblRG = CommonUtility.UnitConversion.UnitConvert(dblRG, CommonUtility.UConversion.Temperature, 0)
        ' The inline If picks Kg_Hr for any label containing kg/hr and Lb_Hr otherwise, matching
        ' the main method.
        dblRefrigerantMassFlowRate = CommonUtility.UnitConversion.UnitConvert(dblRefrigerantMassFlowRate, If(CommonUtility.clsCommonUtility.UUnitMassFlow.ToLower().Contains("kg/hr"), CommonUtility.UConversion.Kg_Hr, CommonUtility.UConversion.Lb_Hr), 0)

      End If

      Tdew = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(strRefrigerant, dblEvapTemp), ("0.000"))

      H_Evap_tp = Format(CommonUtility.clsCommonUtility.objPerfDll.E_tp(dblRG, Tdew, strRefrigerant), "0.00")

      ' Same balance as the non-injection path of CalcDischargeTemp: suction enthalpy plus power
      ' per unit flow times 3.412.
      JHtot = Format(H_Evap_tp + ((intPower / dblRefrigerantMassFlowRate) * 3.412), ("0.00"))
      PreCond = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(strRefrigerant, dblCondTemp), ("0.00"))
      ' JPower is not set before this call. The value it holds after T_pe divides the correction
      ' below.
      Tpe = Format(CommonUtility.clsCommonUtility.objPerfDll.T_pe(PreCond, JHtot, strRefrigerant, JPower), ("0.00"))
      ' The constant 95 takes the place of the rating ambient used in the main method. Example:
      ' Tpe 200, flow 400 and JPower 2 give 200 - (3.1798 * 105 * 0.3299) / 2 - 2.3427, about
      ' 142.59.
      strDischargeTemp = Tpe - (((3.1798 * (Tpe - 95)) * (Math.Pow(dblRefrigerantMassFlowRate, (-0.8)))) / JPower) - 2.3427

      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
        ' The formula's Double result was stored as text in strDischargeTemp and is converted back
        ' here for SI users.
        strDischargeTemp = CommonUtility.UnitConversion.UnitConvert(strDischargeTemp, CommonUtility.UConversion.TemperatureToSI, 0)
      End If

      strDischargeTemp = FormatNumber(strDischargeTemp, 1, , , )
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then
        CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = True
      End If
      Return strDischargeTemp
    Catch ex As Exception
      LogError(ex)
      Return "N/A"
    Finally
      ' Restores metric mode for SI users on every exit, including after an exception.
      If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.SI Then CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = True
    End Try
  End Function
End Class
