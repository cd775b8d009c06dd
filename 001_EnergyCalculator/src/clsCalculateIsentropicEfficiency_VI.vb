' Computes a compressor's isentropic efficiency for a vapour-injection cycle from operating
' temperatures, flow rates and measured power. It runs seven numbered steps against the
' refrigerant property routines on CommonUtility.clsCommonUtility.objPerfDll.
' CalcIsentropicEfficiencyVI converts the inputs and then calls the step methods in a fixed order.
' Each step writes its results into the class's private fields, and later steps read those fields,
' so steps 1 through 7 must all run before the efficiency is taken. Most intermediate values pass
' through Format and back to Double, which rounds each one to a set number of decimals as it is
' stored. InjMassFlow_DownStreamExtraction is a separate calculation that works only on local
' variables and touches none of the step fields.
Imports System.Threading

Public Class clsCalculateIsentropicEfficiency_VI
    ''' <summary>
    ''' Sets the current thread's culture to en-US, so any code on this thread formats and parses
    ''' numbers with en-US conventions from here on, including the Format round trips in this class.
    ''' If setting it fails, the exception is swallowed and the thread keeps its previous culture.
    ''' </summary>
    Public Sub New()
        Try
            Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim str As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' Step 1 state: the dew pressure at the evaporator temperature, then the entropy and enthalpy
    ''' at the return-gas temperature and that pressure. Step 2 later copies this entropy.
    ''' </summary>
    Private dblPressureAtEvaporatorTemp_Step1 As Double
    ''' <summary>
    ''' These properties share their backing fields with the step methods, so setting one between
    ''' step calls changes what the later steps read.
    ''' </summary>
    Public Property PressureAtEvaporatorTemp_Step1() As Double
        Get
            Return dblPressureAtEvaporatorTemp_Step1
        End Get
        Set(value As Double)
            dblPressureAtEvaporatorTemp_Step1 = value
        End Set
    End Property
    Private dblEntropy_Step1 As Double
    Public Property Entropy_Step1() As Double
        Get
            Return Me.dblEntropy_Step1
        End Get
        Set(value As Double)
            Me.dblEntropy_Step1 = value
        End Set
    End Property

    Private dblEnthalpy_Step1 As Double
    Public Property Enthalpy_Step1() As Double
        Get
            Return Me.dblEnthalpy_Step1
        End Get
        Set(value As Double)
            Me.dblEnthalpy_Step1 = value
        End Set
    End Property
    ''' <summary>
    ''' Step 2 state: the discharge pressure at the condensing temperature, with step 1's entropy
    ''' carried over unchanged.
    ''' </summary>
    Private dblPressureAtCondensingTemp_Step2 As Double
    Public Property PressureAtCondensingTemp_Step2() As Double
        Get
            Return dblPressureAtCondensingTemp_Step2
        End Get
        Set(value As Double)
            dblPressureAtCondensingTemp_Step2 = value
        End Set
    End Property
    Private dblEntropy_Step2 As Double
    Public Property Entropy_Step2() As Double
        Get
            Return Me.dblEntropy_Step2
        End Get
        Set(value As Double)
            Me.dblEntropy_Step2 = value
        End Set
    End Property

    Private dblEnthalpy_Step2 As Double
    Public Property Enthalpy_Step2() As Double
        Get
            Return Me.dblEnthalpy_Step2
        End Get
        Set(value As Double)
            Me.dblEnthalpy_Step2 = value
        End Set
    End Property
    ''' <summary>
    ''' Step 3 state: the injection-side pressure, the temperature of the vapour leaving the
    ''' exchanger, and the entropy and enthalpy at those conditions.
    ''' </summary>
    Private dblPressureAtSaturatedInjectionTemp_Step3 As Double
    Public Property PressureAtSaturatedInjectionTemp_Step3() As Double
        Get
            Return dblPressureAtSaturatedInjectionTemp_Step3
        End Get
        Set(value As Double)
            dblPressureAtSaturatedInjectionTemp_Step3 = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a temperature, not a vapour quantity: the saturated injection temperature plus the
    ''' economizer superheat.
    ''' </summary>
    Private dblVaporLeavingHeatExchanger_Step3 As Double
    Public Property VaporLeavingHeatExchanger_Step3() As Double
        Get
            Return dblVaporLeavingHeatExchanger_Step3
        End Get
        Set(value As Double)
            dblVaporLeavingHeatExchanger_Step3 = value
        End Set
    End Property

    Private dblEntropy_Step3 As Double
    Public Property Entropy_Step3() As Double
        Get
            Return Me.dblEntropy_Step3
        End Get
        Set(value As Double)
            Me.dblEntropy_Step3 = value
        End Set
    End Property

    Private dblEnthalpy_Step3 As Double
    Public Property Enthalpy_Step3() As Double
        Get
            Return Me.dblEnthalpy_Step3
        End Get
        Set(value As Double)
            Me.dblEnthalpy_Step3 = value
        End Set
    End Property

    ''' <summary>
    ''' Step 4 state: step 2's pressure and step 3's entropy, copied in and used to get the
    ''' injection circuit's discharge enthalpy.
    ''' </summary>
    Private dblPressureAtCondensingTemp_Step4 As Double
    Public Property PressureAtCondensingTemp_Step4() As Double
        Get
            Return Me.dblPressureAtCondensingTemp_Step4
        End Get
        Set(value As Double)
            Me.dblPressureAtCondensingTemp_Step4 = value
        End Set
    End Property
    Private dblEntropy_Step4 As Double
    Public Property Entropy_Step4() As Double
        Get
            Return Me.dblEntropy_Step4
        End Get
        Set(value As Double)
            Me.dblEntropy_Step4 = value
        End Set
    End Property

    Private dblEnthalpy_Step4 As Double
    Public Property Enthalpy_Step4() As Double
        Get
            Return Me.dblEnthalpy_Step4
        End Get
        Set(value As Double)
            Me.dblEnthalpy_Step4 = value
        End Set
    End Property

    ''' <summary>
    ''' Power values from steps 5 to 7. Steps 5 and 6 are rounded to one decimal, and step 7 is
    ''' rounded to a whole number.
    ''' </summary>
    Private dblPower_Step5 As Double
    Public Property Power_Step5() As Double
        Get
            Return Me.dblPower_Step5
        End Get
        Set(value As Double)
            Me.dblPower_Step5 = value
        End Set
    End Property
    Private dblPower_Step6 As Double
    Public Property Power_Step6() As Double
        Get
            Return Me.dblPower_Step6
        End Get
        Set(value As Double)
            Me.dblPower_Step6 = value
        End Set
    End Property
    Private dblPower_Step7 As Double
    Public Property Power_Step7() As Double
        Get
            Return Me.dblPower_Step7
        End Get
        Set(value As Double)
            Me.dblPower_Step7 = value
        End Set
    End Property

    ''' <summary>
    ''' Percentage rounded to one decimal, before the cap in CalcIsentropicEfficiencyVI is applied.
    ''' </summary>
    Private dblIsentropicEfficiency As Double
    Public Property IsentropicEfficiency() As Double
        Get
            Return Me.dblIsentropicEfficiency
        End Get
        Set(value As Double)
            Me.dblIsentropicEfficiency = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the efficiency as a percentage, with results of 100 or more reported as 95. The
    ''' caller's variables are never changed, because every parameter is ByVal.
    ''' </summary>
    Public Function CalcIsentropicEfficiencyVI(ByVal RefrigernatSplitVal As String, ByVal EvaporatorTemperature As Double, ByVal CondensingTemperature As Double, ByVal ReturnGasTemp As Double, ByVal SaturatedInjectionTemp As Double, ByVal EconomizerSuperheat As Double, ByVal EvaporatorSideFlowRate As Double, ByVal InjectionFlowRate As Double, ByVal ActualPower As Double, ByVal Units As String, ByVal strPressureType As String) As Double
        Dim Enthalpy1 As Double = 0.0
        Dim Enthalpy2 As Double = 0.0
        Dim Enthalpy3 As Double = 0.0
        Dim Enthalpy4 As Double = 0.0
        Dim Power5 As Double = 0.0
        Dim Power6 As Double = 0.0
        Dim Power7 As Double = 0.0
        Dim IsentropicEff As Double = 0.0

        Units = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, "E", "E") 'in this form by default set to standard units to find IE
        ' Both branches assign "A", so strPressureType is "A" whatever UPressureUnit holds.
        If CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
            strPressureType = "A"
        Else
            strPressureType = "A"
        End If

        ' For metric projects, the library's MetricUnits flag is switched off while the steps run.
        ' The Finally block switches it back on for the same condition.
        If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Metric Then
            CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = False

        End If
        ' There is no Catch, so an exception from any conversion or step still propagates, but
        ' only after MetricUnits has been restored.
        Try
        ' IIf evaluates both value arguments, so UnitConvert runs even for Standard units and its
        ' result is simply discarded in that case.
        EvaporatorTemperature = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, EvaporatorTemperature, CommonUtility.UnitConversion.UnitConvert(EvaporatorTemperature, CommonUtility.UConversion.Temperature, 0))
        CondensingTemperature = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, CondensingTemperature, CommonUtility.UnitConversion.UnitConvert(CondensingTemperature, CommonUtility.UConversion.Temperature, 0))
        SaturatedInjectionTemp = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, SaturatedInjectionTemp, CommonUtility.UnitConversion.UnitConvert(SaturatedInjectionTemp, CommonUtility.UConversion.Temperature, 0))
        ' Superheat is converted as a temperature difference rather than as a temperature, because
        ' step 3 adds it to a temperature.
        EconomizerSuperheat = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, EconomizerSuperheat, CommonUtility.UnitConversion.UnitConvert(EconomizerSuperheat, CommonUtility.UConversion.TemperatureDifference, 0))
        ReturnGasTemp = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, ReturnGasTemp, CommonUtility.UnitConversion.UnitConvert(ReturnGasTemp, CommonUtility.UConversion.Temperature, 0))

        ' Flow rates are converted only for the "g/s" and "kg/hr" settings, and any other
        ' UUnitMassFlow string leaves them as entered. Inside this block the IIf test is always
        ' False, so the converted value is the one taken.
        If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Metric Then
            If CommonUtility.clsCommonUtility.UUnitMassFlow = "g/s" Then
                EvaporatorSideFlowRate = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, EvaporatorSideFlowRate, CommonUtility.UnitConversion.UnitConvert(EvaporatorSideFlowRate, CommonUtility.UConversion.Massflow_gsec, 0))
                InjectionFlowRate = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, InjectionFlowRate, CommonUtility.UnitConversion.UnitConvert(InjectionFlowRate, CommonUtility.UConversion.Massflow_gsec, 0))
            ElseIf CommonUtility.clsCommonUtility.UUnitMassFlow = "kg/hr" Then
                EvaporatorSideFlowRate = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, EvaporatorSideFlowRate, CommonUtility.UnitConversion.UnitConvert(EvaporatorSideFlowRate, CommonUtility.UConversion.MassFlow, 0))
                InjectionFlowRate = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Standard, InjectionFlowRate, CommonUtility.UnitConversion.UnitConvert(InjectionFlowRate, CommonUtility.UConversion.MassFlow, 0))
            End If
        End If

        ' The order matters because each step reads fields the earlier ones wrote. Step 2 uses
        ' step 1's entropy, and step 4 uses step 2's pressure and step 3's entropy. Steps 5 and 6
        ' use enthalpies 1–2 and 3–4, step 7 adds steps 5 and 6, and the final division uses step
        ' 7.
        Enthalpy1 = DetermineEnthalpyAt_SuctionCondition(RefrigernatSplitVal, EvaporatorTemperature, ReturnGasTemp, Units, strPressureType)
        Enthalpy2 = DetermineEnthalpyAt_DischargeCondition(RefrigernatSplitVal, CondensingTemperature, Units, strPressureType)
        Enthalpy3 = DetermineEnthalpyAt_InjectionCondition(RefrigernatSplitVal, SaturatedInjectionTemp, EconomizerSuperheat, Units, strPressureType)
        Enthalpy4 = DetermineEnthalpyAt_DischargeCondition_InjectionCircuit(RefrigernatSplitVal, CondensingTemperature, SaturatedInjectionTemp, Units, strPressureType)
        Power5 = Determine_TheoreticalPower_EvaporatorSide(EvaporatorSideFlowRate)
        Power6 = Determine_TheoreticalPower_InjectionCircuit(InjectionFlowRate)
        Power7 = DetermineTotal_TheoreticalPower_VICycle()
        IsentropicEff = Determine_IsentropicEfficiency_VI(ActualPower)

        Finally
        If CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.Metric Then
            CommonUtility.clsCommonUtility.objPerfDll.MetricUnits = True
        End If
        End Try

        ' A result of 100 or more becomes 95; for example, 102.3 returns 95. This also catches
        ' +Infinity when ActualPower is 0 and the step 7 power is positive. A value such as 99.9
        ' passes through unchanged.
        If IsentropicEff >= 100 Then IsentropicEff = 95
        Return IsentropicEff
    End Function


    ''' <summary>
    ''' The pressure is stored rounded to three decimals, and that rounded field is what S_tp and
    ''' E_tp then receive. For example, a raw 42.12345 is used as 42.123.
    ''' </summary>
    Function DetermineEnthalpyAt_SuctionCondition(ByVal RefrigernatSplitVal As String, ByVal EvaporatorTemperature As Double, ByVal ReturnGasTemp As Double, ByVal Units As String, ByVal strPressureType As String) As Double
        ''' <summary>
        ''' Calculate the enthalpy at suction conditon, i.e., step 1 of the VI processing.
        ''' </summary>

        dblPressureAtEvaporatorTemp_Step1 = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefrigernatSplitVal, EvaporatorTemperature), "0.000")
        dblEntropy_Step1 = Format(CommonUtility.clsCommonUtility.objPerfDll.S_tp(ReturnGasTemp, dblPressureAtEvaporatorTemp_Step1, RefrigernatSplitVal), "0.00000")
        dblEnthalpy_Step1 = Format(CommonUtility.clsCommonUtility.objPerfDll.E_tp(ReturnGasTemp, dblPressureAtEvaporatorTemp_Step1, RefrigernatSplitVal), "0.00")

        Return dblEnthalpy_Step1

    End Function

    ''' <summary>
    ''' Models compression at constant entropy: step 1's entropy, together with the condensing dew
    ''' pressure rounded to two decimals, gives the discharge enthalpy through E_ps. If called
    ''' without step 1 first, this method uses whatever dblEntropy_Step1 holds, which is 0 on a new
    ''' instance.
    ''' </summary>
    Function DetermineEnthalpyAt_DischargeCondition(ByVal RefrigernatSplitVal As String, ByVal CondensingTemperature As Double, ByVal Units As String, ByVal strPressureType As String) As Double
        ''' <summary>
        ''' Calculate the enthalpy at discharge condition, i.e., step 2 of the VI processing.
        ''' </summary>

        dblPressureAtCondensingTemp_Step2 = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefrigernatSplitVal, CondensingTemperature), "0.00")
        dblEntropy_Step2 = dblEntropy_Step1
        dblEnthalpy_Step2 = Format(CommonUtility.clsCommonUtility.objPerfDll.E_ps(dblPressureAtCondensingTemp_Step2, dblEntropy_Step2, RefrigernatSplitVal), "0.00")
        dblPressureAtCondensingTemp_Step2 = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefrigernatSplitVal, CondensingTemperature), "0.00")
        dblEntropy_Step2 = dblEntropy_Step1
        dblEnthalpy_Step2 = Format(CommonUtility.clsCommonUtility.objPerfDll.E_ps(dblPressureAtCondensingTemp_Step2, dblEntropy_Step2, RefrigernatSplitVal), "0.00")

        Return dblEnthalpy_Step2

    End Function

    ''' <summary>
    ''' The exchanger outlet temperature is the saturated injection temperature plus the superheat,
    ''' for example 50 + 10 = 60. Entropy and enthalpy are evaluated at that temperature and at the
    ''' dew pressure of the saturated injection temperature.
    ''' </summary>
    Function DetermineEnthalpyAt_InjectionCondition(ByVal RefrigernatSplitVal As String, ByVal SaturatedInjTemperature As Double, ByVal EconomizerSuperheat As Double, ByVal Units As String, ByVal strPressureType As String) As Double
        ''' <summary>
        ''' Calculate the enthalpy at injection condition, i.e., step 3 of the VI processing.
        ''' </summary>

        dblPressureAtSaturatedInjectionTemp_Step3 = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefrigernatSplitVal, SaturatedInjTemperature), "0.000")
        dblVaporLeavingHeatExchanger_Step3 = SaturatedInjTemperature + EconomizerSuperheat
        dblEntropy_Step3 = Format(CommonUtility.clsCommonUtility.objPerfDll.S_tp(dblVaporLeavingHeatExchanger_Step3, dblPressureAtSaturatedInjectionTemp_Step3, RefrigernatSplitVal), "0.00000")
        dblEnthalpy_Step3 = Format(CommonUtility.clsCommonUtility.objPerfDll.E_tp(dblVaporLeavingHeatExchanger_Step3, dblPressureAtSaturatedInjectionTemp_Step3, RefrigernatSplitVal), "0.00")

        Return dblEnthalpy_Step3

    End Function

    ''' <summary>
    ''' Makes only one property call, E_ps, using pressure and entropy copied from steps 2 and 3, so
    ''' both of those steps must run first.
    ''' </summary>
    Function DetermineEnthalpyAt_DischargeCondition_InjectionCircuit(ByVal RefrigernatSplitVal As String, ByVal CondensingTemperature As Double, ByVal SaturatedInjTemperature As Double, ByVal Units As String, ByVal strPressureType As String) As Double
        ''' <summary>
        ''' Calculate the enthalpy at step 4 of the VI processing.
        ''' </summary>

        dblPressureAtCondensingTemp_Step4 = dblPressureAtCondensingTemp_Step2
        dblEntropy_Step4 = dblEntropy_Step3
        dblEnthalpy_Step4 = Format(CommonUtility.clsCommonUtility.objPerfDll.E_ps(dblPressureAtCondensingTemp_Step4, dblEntropy_Step4, RefrigernatSplitVal), "0.00")

        Return dblEnthalpy_Step4

    End Function

    ''' <summary>
    ''' Multiplies the flow by the enthalpy rise from step 1 to step 2, divides by 3.413, and rounds
    ''' to one decimal. For example, 1000 × 20 / 3.413 = 5859.947…, which is stored as 5859.9.
    ''' </summary>
    Function Determine_TheoreticalPower_EvaporatorSide(ByVal RefrigerantMassFlowRate_evap As Double) As Double
        ''' <summary>
        ''' Determine the theoritical Power at Evaporator side, i.e., step 5 of the VI processing.
        ''' </summary>

        Power_Step5 = Format(RefrigerantMassFlowRate_evap * (dblEnthalpy_Step2 - dblEnthalpy_Step1) / 3.413, "0.0")

        Return Power_Step5

    End Function

    ''' <summary>
    ''' Does the same for the injection circuit, using the rise from step 3 to step 4. For example,
    ''' 200 × 15 / 3.413 = 878.992…, which is stored as 879.0.
    ''' </summary>
    Function Determine_TheoreticalPower_InjectionCircuit(ByVal RefrigerantMassFlowRate_Injection As Double) As Double
        ''' <summary>
        ''' Determine the theoritical Power at injection side, i.e., step 6 of the VI processing.
        ''' </summary>

        Power_Step6 = Format(RefrigerantMassFlowRate_Injection * (dblEnthalpy_Step4 - dblEnthalpy_Step3) / 3.413, "0.0")

        Return Power_Step6

    End Function

    ''' <summary>
    ''' Adds the two already-rounded powers and rounds the total to a whole number, for example
    ''' 5859.9 + 879.0 = 6738.9, stored as 6739.
    ''' </summary>
    Public Function DetermineTotal_TheoreticalPower_VICycle() As Double
        ''' <summary>
        ''' Calculate total theoritical power used in vapor at compression, i.e., step 7 of the VI processing.
        ''' </summary>

        Power_Step7 = Format(Power_Step5 + Power_Step6, "0")

        Return Power_Step7

    End Function

    ''' <summary>
    ''' Divides step 7 by the measured power and rounds to one decimal, for example 6739 / 9000 ×
    ''' 100 = 74.877…, which becomes 74.9. AwayFromZero only matters at an exact half, such as
    ''' 74.85. An ActualPower of 0 gives Infinity, or NaN if step 7 is also 0.
    ''' </summary>
    Function Determine_IsentropicEfficiency_VI(ByVal ActualPowerofCompressor As Double) As Double
        ''' <summary>
        ''' Calcualte the Ieseentropic Efficiency of vapor at compressor at full load.
        ''' </summary>

        dblIsentropicEfficiency = Math.Round(Power_Step7 / ActualPowerofCompressor * 100, 1, MidpointRounding.AwayFromZero)

        Return dblIsentropicEfficiency

    End Function

    ''' <summary>
    ''' Returns the evaporator-side flow × (SatEcono_Liquidenth −
    ''' SuperheatedVaporEnthatEconozPressure) / (SatVaporEnthatEconozPressure −
    ''' SatEcono_Liquidenth), rounded to one decimal. For example, 1000 × (40 − 30) / (110 − 40) =
    ''' 142.857…, which becomes 142.9. Every library call gets the refrigerant name with hyphens
    ''' removed. On any exception the Catch has no Return, so the function returns Double's default
    ''' value, 0.
    ''' </summary>
    Public Function InjMassFlow_DownStreamExtraction(ByVal RefrigernatSplitVal As String, ByVal EvaporatorTemperature As Double, ByVal CondensingTemperature As Double, ByVal dblCondExitSubcooling As Double, ByVal EvaporatorSideFlowRate As Double, ByVal SatEconoTemp As Double, ByVal EconomizerSuperheat As Double, ByVal EconomizerPressure As Double, ByVal Units As String, ByVal strPressureType As String) As Double
        Dim CondensingTemp As Double = 0.0
        Dim CondSaturatedtemp As Double = 0.0
        Dim SatEcono_Liquidenth As Double = 0.0
        Dim EconoSuperheatedTemp As Double = 0.0
        Dim SatVaporEnthatEconozPressure As Double = 0.0
        Dim SuperheatedVaporEnthatEconozPressure As Double = 0.0
        Dim dbInjDownStreamMassflow As Double = 0.0
        Try
            CondensingTemp = CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(CondensingTemperature, EvaporatorTemperature, dblCondExitSubcooling, RefrigernatSplitVal.Replace("-", ""))

            ' BPT, rounded to one decimal, is read right after the LiquidTemp call. The next line
            ' then replaces the LiquidTemp result with BPT minus the subcooling.
            CondSaturatedtemp = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
            CondensingTemp = Format(CondSaturatedtemp - dblCondExitSubcooling, "")

            SatEcono_Liquidenth = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(RefrigernatSplitVal.Replace("-", ""), CondensingTemp)
            ' Rounded to one decimal, for example 40 + 8.25 becomes 48.3. The same temperature
            ' feeds both Enthalpy_L_ and E_tp below.
            EconoSuperheatedTemp = Format(SatEconoTemp + EconomizerSuperheat, "0.0")

            SuperheatedVaporEnthatEconozPressure = CommonUtility.clsCommonUtility.objPerfDll.Enthalpy_L_(RefrigernatSplitVal.Replace("-", ""), EconoSuperheatedTemp)

            ' The caller's EconomizerPressure is replaced by the dew pressure at SatEconoTemp, so
            ' the value passed in has no effect.
            EconomizerPressure = Format(CommonUtility.clsCommonUtility.objPerfDll.P_Dew_(RefrigernatSplitVal.Replace("-", ""), SatEconoTemp), "0.000")
            SatVaporEnthatEconozPressure = Format(CommonUtility.clsCommonUtility.objPerfDll.E_tp(EconoSuperheatedTemp, EconomizerPressure, RefrigernatSplitVal.Replace("-", "")), "0.000")

            dbInjDownStreamMassflow = Format(EvaporatorSideFlowRate * ((SatEcono_Liquidenth - SuperheatedVaporEnthatEconozPressure) / (SatVaporEnthatEconozPressure - SatEcono_Liquidenth)), "0.0")
            Return dbInjDownStreamMassflow

        Catch ex As Exception
            dbInjDownStreamMassflow = 0.0
        End Try
    End Function

End Class
