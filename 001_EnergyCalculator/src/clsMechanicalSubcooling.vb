' Splits a refrigeration system's design load into primary, condenser-subcooling,
' natural-subcooling and mechanical-subcooling shares, both on the evaporator side and on the
' compressor side, using refrigerant properties from objPerfDll. ComputeSystemBreakDown_Loads is
' the entry point. It copies its arguments into fields, then runs CalculateTemperatures and
' CalculateRequiredThings, which fill the shared temperature, enthalpy and capacity fields that
' every later step reads. Results go to the PrimaryLoad, NaturalLoad, MechanicalLoad and
' CondenserLoad families of members, and one primary figure is returned. The helpers swallow their
' own exceptions, and the functions among them then return 0, so a failed property lookup appears
' as a zero figure rather than an error.
Imports PerfdllNet.cPerfdllNetClass
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports DataAccessLayer.clsDataAccessLayer
Imports ProjectInfo
Imports ErrorManager.clsErrorHandle
Public Class clsMechanicalSubcooling
    Dim objProjectDetails As New ProjectInfo.clsProjectDetails
    Dim objProjectInfo As New ProjectInfo.clsProjectInfo
    ''' <summary>
    ''' Liquid temperatures L1 to L4 and their enthalpies are filled by CalculateTemperatures in a
    ''' fixed order and read by the enthalpy-difference and capacity methods. They keep the values
    ''' from the last ComputeSystemBreakDown_Loads call.
    ''' </summary>
    Dim dblL1LiquidTemp, dblL2LiquidTemp, dblL3LiquidTemp, dblL4LiquidTemp As Double
    Dim dblH1Enthalpy_Hfsc0F, dblH2Enthalpy_Hfn, dblH3Enthalpy_Hftsc, dblH4Enthalpy, dblH5Enthalpy, dblH6Enthalpy As Double
    Dim dblComputeEnthalpyatEvapExit, dblComputeEnthalpyatCompressorInlet As Double
    Dim objRef As New clsCalculateIsentropicEfficiency_VI
    Dim strRefgri As String
    Dim dblCondTemp, dblEvapTemp, dblEvapSuperheat, dblSubcoolingTemp As Double
    Dim dblCondSubcool_Val, dblReturnGasTemp, dblEvaporatorFan As Double
    Dim intDesignLoad As Integer
    Dim dblMechanicalTemp, dblNaturalTemp As Double
    Dim Units As String
    Dim strPressureType As String = ""
    Dim TempVal As Double
    Dim dblTotalEnthalpyChangeFromNStoEvapExit, dblTotalEnthalpyChangeFromMStoEvapExit, dblTotalEnthalpyChangeFromCStoEvapExit, dblRatioMSandCS, dblRatioTotalEnthalpyandCS As Double
    Dim dblMSLoad, dblNSLoad, dblPrimaryCOmpressorLoad As Double
    Private IsVICompSelected As Boolean
    Dim dblEvapPressure, dblCondensingPressure, dblLiquidTemp, dblBubblePointTempNew, hgVaporEnthalpyAtSuctionCondition As Double
    Dim hfLiquidEnthalpyAtLiquidTemp, dblRefFlowRate, QcCondSCCap, hfcLiquidEnthalpyAtCondenserExit As Double
    Dim hbptLiquidEnthalpyAtBubbleTemp, LcLiquidTempAtCondenserExit, QnNaturalSCCap, hnLiquidEnthalpyAtNaturalSubcoolerExit As Double
    Dim LnLiquidTempAtNaturalSubcoolerExit, QmMechSCCap, hmLiquidEnthalpyAtMEchSubcoolerExit, LmLiquidTempAtMechSubcoolerExit As Double
    Dim QComp, QevapAtZeroCondSC, heVaporEnthalpyAtEvapExitConditions, Qevap_cAtGivenCondSC, QceCapacityContributionFromCondSC As Double
    Dim Qevap_nAtNaturalSC, QneCapacityContributionFromNaturalSC, Qevap_mAtMechanicalSC, QmeCapacityContributionFromMechSC As Double
    Dim dblEvapExitPressureTemp, dblEvaporatorExitTemp, dblCompInletPressureTemp As Double
    ''' <summary>
    ''' Refrigerant flow rate cached by CalculateEvap_CompCapacityAtTsc. A value of 0 means it has
    ''' not yet been derived.
    ''' </summary>
    Dim _RefrigerantFlowRate As Double = 0
    Dim dblBubblePointTemp As Double

    Public Sub New()
        Try
            ' Pins the calling thread's culture so that numbers passed through Format and parsed
            ' back with CDbl and Val use a period as the decimal separator. The change applies to
            ' the whole thread, not just this object, and a failure to set it is ignored.
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim sMessage As String = ""
        End Try
    End Sub
    Public Function ComputeL2() As Double
        Try
            Dim dblResult As Double = 0
            ' Example: a condensing temperature of 100 and a subcooling temperature of 15 give 85.
            dblResult = Val(dblCondTemp - dblSubcoolingTemp)
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeL3() As Double
        Try
            Dim dblResult As Double = 0
            dblResult = Val(dblSubcoolingTemp)
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeL4() As Double
        Try
            Dim dblResult As Double = 0
            ' Measured down from the condensing temperature itself, not from the bubble point. For
            ' example, condensing 100, natural 10 and mechanical 15 give 75.
            dblResult = Val(dblCondTemp - 0 - dblNaturalTemp - dblMechanicalTemp)
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthpalyH1(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try
            ' Liquid-phase enthalpy of the refrigerant at the given temperature. A library
            ' exception is swallowed and the function returns 0, the default Double; H2 to H6
            ' perform the same lookup.
            Return objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthpalyH2(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try
            Return objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthpalyH3(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try
            Return objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthpalyH4(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try
            Return objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthpalyH5(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try
            Return objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthpalyH6(ByVal Refgri As String, ByVal IntLTemp As Double) As Double
        Try
            Return objPerfDll.Enthalpy_L_(Refgri, IntLTemp)
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthalpyatEvapExit() As Double
        Try
            ' The exit temperature is the evaporating temperature plus superheat, rounded to two
            ' decimals and kept in a field. For example, 20 and 10 give 30.00.
            dblEvaporatorExitTemp = CDbl(Format(Val(dblEvapTemp) + Val(dblEvapSuperheat), "0.00"))
            ' The dew-point pressure at the evaporating temperature serves as the exit pressure,
            ' so the vapor is evaluated superheated at that pressure.
            Dim dblEvapExitPressure As Double = CDbl(Format(objPerfDll.P_Dew_(strRefgri, dblEvapTemp), "0.000"))
            Dim dblEvapExitEntropy As Double = CDbl(Format(objPerfDll.S_tp(dblEvaporatorExitTemp, dblEvapExitPressure, strRefgri), "0.00000"))
            Dim dblEvapExitEnthalpy As Double = CDbl(Format(objPerfDll.E_tp(dblEvaporatorExitTemp, dblEvapExitPressure, strRefgri), "0.000"))
            Return dblEvapExitEnthalpy
        Catch ex As Exception
        End Try
    End Function
    Public Function ComputeEnthalpyatCompressorInlet() As Double
        Try
            ' Uses the same evaporator dew pressure but evaluates at the return gas temperature,
            ' so dblReturnGasTemp must already be set by ComputeSystemBreakDown_Loads.
            Dim dblEvapExitPressure As Double = CDbl(Format(objPerfDll.P_Dew_(strRefgri, dblEvapTemp), "0.000"))
            Dim dblEvapExitEntropy As Double = CDbl(Format(objPerfDll.S_tp(dblReturnGasTemp, dblEvapExitPressure, strRefgri), "0.00000"))
            Dim dblEvapExitEnthalpy As Double = CDbl(Format(objPerfDll.E_tp(dblReturnGasTemp, dblEvapExitPressure, strRefgri), "0.000"))
            Return dblEvapExitEnthalpy
        Catch ex As Exception
        End Try
    End Function

    Public Function TotalEnthalpyChangeFromNStoEvapExit() As Double
        Try
            ' Reads dblComputeEnthalpyatEvapExit and dblH4Enthalpy, both of which
            ' CalculateTemperatures fills before calling this.
            Dim dblResult As Double = dblComputeEnthalpyatEvapExit - dblH4Enthalpy
            Return dblResult
        Catch ex As Exception

        End Try
    End Function
    Public Function TotalEnthalpyChangeFromMStoEvapExit() As Double
        Try
            ' Enthalpy drop between liquid at L1 and liquid at L3.
            Dim dblResult As Double = dblH1Enthalpy_Hfsc0F - dblH3Enthalpy_Hftsc
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Public Function TotalEnthalpyChangeFromCStoEvapExit() As Double
        Try
            ' Enthalpy drop from liquid at L3 to liquid at L4.
            Dim dblResult As Double = dblH3Enthalpy_Hftsc - dblH4Enthalpy
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Private Function ComputeQMsc() As Integer
        Try
            ' Scales the design load by the ratio of two enthalpy changes; for example, 20 over 80
            ' with a design load of 10000 gives 2500. The Double is converted to Integer on
            ' return. A zero denominator gives Infinity or NaN, whose conversion throws, so the
            ' function returns 0.
            Dim dblResult As Double = (dblTotalEnthalpyChangeFromMStoEvapExit * intDesignLoad) / dblTotalEnthalpyChangeFromNStoEvapExit
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Private Function ComputeQNsc() As Integer
        Try
            ' Same scaling as ComputeQMsc but with the L3-to-L4 change, with the same Integer
            ' conversion and the same result for a zero denominator.
            Dim dblResult As Double = (dblTotalEnthalpyChangeFromCStoEvapExit * intDesignLoad) / dblTotalEnthalpyChangeFromNStoEvapExit
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Private Function ComputeQPriComp() As Integer
        Try
            ' Design load less the mechanical and natural loads, converted to Integer on return.
            Dim dblResult As Double = intDesignLoad - dblMSLoad - dblNSLoad
            Return dblResult
        Catch ex As Exception
        End Try
    End Function
    Public Function RatioMSandCS() As Double
        Try
        Catch ex As Exception
        End Try
    End Function
    Public Function RatioTotalEnthalpyandCS() As Double
        Try
        Catch ex As Exception
        End Try
    End Function
    Private Sub CalculateTemperatures()
        Try
            Dim strString As String = IIf(Unit = EnumUnit.BigE, "E", "E")
            If Unit = EnumUnit.Metric Then
                ' In metric mode the library's MetricUnits flag is switched off for these lookups
                ' and switched back on at the end of the block.
                objPerfDll.MetricUnits = False
            End If
            ' LiquidTemp is called before BPT is read. The L2 value it returns is replaced in both
            ' branches below.
            dblL2LiquidTemp = objPerfDll.LiquidTemp(dblCondTemp, dblEvapTemp, dblCondSubcool_Val, strRefgri)
            ' Bubble point is rounded to one decimal, and L1 and L2 are measured down from it.
            dblBubblePointTemp = Math.Round(objPerfDll.BPT, 1)
            If IsVICompSelected = True Then
                ' Example: bubble point 105.0, condenser subcool 5 and natural 10 give L1 100.0.
                ' L2 is then 90.0 in either branch.
                dblL1LiquidTemp = dblBubblePointTemp - dblCondSubcool_Val
                dblL2LiquidTemp = dblBubblePointTemp - dblCondSubcool_Val - dblNaturalTemp
            Else
                dblL1LiquidTemp = dblBubblePointTemp - dblCondSubcool_Val
                dblL2LiquidTemp = dblL1LiquidTemp - dblNaturalTemp
            End If
            ' L3 comes from the library's liquid-temperature routine using the subcooling
            ' temperature instead of the condenser subcool.
            dblL3LiquidTemp = objPerfDll.LiquidTemp(dblCondTemp, dblEvapTemp, dblSubcoolingTemp, strRefgri)
            dblH1Enthalpy_Hfsc0F = CDbl(Format(ComputeEnthpalyH1(strRefgri, dblL1LiquidTemp), "0.000"))
            dblH2Enthalpy_Hfn = CDbl(Format(ComputeEnthpalyH2(strRefgri, dblL2LiquidTemp), "0.000"))
            dblH3Enthalpy_Hftsc = CDbl(Format(ComputeEnthpalyH3(strRefgri, dblL3LiquidTemp), "0.000"))
            dblComputeEnthalpyatEvapExit = CDbl(Format(ComputeEnthalpyatEvapExit, "0.000"))
            dblComputeEnthalpyatCompressorInlet = CDbl(Format(ComputeEnthalpyatCompressorInlet, "0.000"))
            ' L4 must exist before H4, and H4 and the evaporator-exit enthalpy must exist before
            ' the three differences below, which read those fields.
            dblL4LiquidTemp = ComputeL4()
            dblH4Enthalpy = CDbl(Format(ComputeEnthpalyH4(strRefgri, dblL4LiquidTemp), "0.000"))
            dblTotalEnthalpyChangeFromNStoEvapExit = TotalEnthalpyChangeFromNStoEvapExit()
            dblTotalEnthalpyChangeFromMStoEvapExit = TotalEnthalpyChangeFromMStoEvapExit()
            dblTotalEnthalpyChangeFromCStoEvapExit = TotalEnthalpyChangeFromCStoEvapExit()
            If Unit = EnumUnit.Metric Then
                objPerfDll.MetricUnits = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Derives the refrigerant flow from the design load, then works stage by stage down from the
    ''' bubble point to get the liquid temperature, enthalpy and capacity for condenser, natural and
    ''' mechanical subcooling. It reads L3 from CalculateTemperatures, so it must run after it.
    ''' </summary>
    Private Sub CalculateRequiredThings()
        Try
            Dim strString As String = IIf(Unit = EnumUnit.BigE, "E", "E")
            If Unit = EnumUnit.Metric Then
                objPerfDll.MetricUnits = False
            End If
            dblEvapPressure = CDbl(Format(objPerfDll.P_Dew_(strRefgri, dblEvapTemp), "0.000"))
            dblLiquidTemp = objPerfDll.LiquidTemp(dblCondTemp, dblEvapTemp, dblCondSubcool_Val, strRefgri)
            dblBubblePointTempNew = Math.Round(objPerfDll.BPT, 1)
            hgVaporEnthalpyAtSuctionCondition = CDbl(Format(objPerfDll.E_tp(dblReturnGasTemp, dblEvapPressure, strRefgri), "0.00000"))
            hfLiquidEnthalpyAtLiquidTemp = CDbl(Format(ComputeEnthpalyH2(strRefgri, dblL3LiquidTemp), "0.000"))
            ' Flow is the design load divided by the difference between suction vapor enthalpy and
            ' liquid enthalpy at L3, rounded to three decimals. For example, 10000 / (110 - 40)
            ' gives 142.857.
            dblRefFlowRate = CDbl(Format(intDesignLoad / (hgVaporEnthalpyAtSuctionCondition - hfLiquidEnthalpyAtLiquidTemp), "0.000"))
            ' Each stage starts where the previous one ended. A bubble point of 105 with condenser
            ' subcool 5 gives 100, natural 10 then gives 90, and mechanical 15 then gives 75.
            LcLiquidTempAtCondenserExit = dblBubblePointTempNew - dblCondSubcool_Val
            hfcLiquidEnthalpyAtCondenserExit = CDbl(Format(ComputeEnthpalyH1(strRefgri, LcLiquidTempAtCondenserExit), "0.000"))
            hbptLiquidEnthalpyAtBubbleTemp = CDbl(Format(ComputeEnthpalyH1(strRefgri, dblBubblePointTempNew), "0.000"))
            QcCondSCCap = dblRefFlowRate * (hbptLiquidEnthalpyAtBubbleTemp - hfcLiquidEnthalpyAtCondenserExit)
            LnLiquidTempAtNaturalSubcoolerExit = LcLiquidTempAtCondenserExit - dblNaturalTemp
            hnLiquidEnthalpyAtNaturalSubcoolerExit = CDbl(Format(ComputeEnthpalyH1(strRefgri, LnLiquidTempAtNaturalSubcoolerExit), "0.000"))
            QnNaturalSCCap = dblRefFlowRate * (hfcLiquidEnthalpyAtCondenserExit - hnLiquidEnthalpyAtNaturalSubcoolerExit)
            LmLiquidTempAtMechSubcoolerExit = LnLiquidTempAtNaturalSubcoolerExit - dblMechanicalTemp
            hmLiquidEnthalpyAtMEchSubcoolerExit = CDbl(Format(ComputeEnthpalyH1(strRefgri, LmLiquidTempAtMechSubcoolerExit), "0.000"))
            QmMechSCCap = dblRefFlowRate * (hnLiquidEnthalpyAtNaturalSubcoolerExit - hmLiquidEnthalpyAtMEchSubcoolerExit)
            ' QComp uses the suction vapor enthalpy with liquid at the bubble point, that is, with
            ' no condenser subcooling.
            QComp = dblRefFlowRate * (hgVaporEnthalpyAtSuctionCondition - hbptLiquidEnthalpyAtBubbleTemp)
            heVaporEnthalpyAtEvapExitConditions = CDbl(Format(objPerfDll.E_tp(dblEvapTemp + dblEvapSuperheat, dblEvapPressure, strRefgri), "0.00000"))
            ' Evaporator capacity with liquid at the bubble point. The capacities below differ
            ' from it only in the liquid enthalpy used.
            QevapAtZeroCondSC = dblRefFlowRate * (heVaporEnthalpyAtEvapExitConditions - hbptLiquidEnthalpyAtBubbleTemp)
            Qevap_cAtGivenCondSC = dblRefFlowRate * (heVaporEnthalpyAtEvapExitConditions - hfcLiquidEnthalpyAtCondenserExit)
            ' Each contribution is the difference of two consecutive evaporator capacities, so
            ' flow and exit enthalpy cancel. Qce works out to flow times (hbpt - hfc), the same
            ' expression as QcCondSCCap, and likewise Qne matches QnNaturalSCCap and Qme matches
            ' QmMechSCCap.
            QceCapacityContributionFromCondSC = Qevap_cAtGivenCondSC - QevapAtZeroCondSC
            Qevap_nAtNaturalSC = dblRefFlowRate * (heVaporEnthalpyAtEvapExitConditions - hnLiquidEnthalpyAtNaturalSubcoolerExit)
            QneCapacityContributionFromNaturalSC = Qevap_nAtNaturalSC - Qevap_cAtGivenCondSC
            Qevap_mAtMechanicalSC = dblRefFlowRate * (heVaporEnthalpyAtEvapExitConditions - hmLiquidEnthalpyAtMEchSubcoolerExit)
            QmeCapacityContributionFromMechSC = Qevap_mAtMechanicalSC - Qevap_nAtNaturalSC
            If Unit = EnumUnit.Metric Then
                objPerfDll.MetricUnits = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Function ComputeSystemBreakDown_Loads(ByVal RefgriTemp As String, ByVal CondTempTemp As Double, ByVal EvapTempTemp As Double, ByVal EvapSuperheatTemp As Double, ByVal SubcoolingTempTemp As Double,
                                          ByVal dblCondSubcool As Double, ByVal ReturnGasTempTemp As Double, ByVal DesignLoadTemp As Integer, ByVal dblDesignLoadEvap As Integer, ByVal MechanicalTempTemp As Double,
                                          ByVal NaturalTempTemp As Double, ByVal EvaporatorFanTemp As Double, Optional ByVal IsCompSelected As Boolean = False, Optional ByVal IsVIComp As Boolean = False, Optional ByVal IsConstantRG As Boolean = False,
                                          Optional ByVal MassFlowRateVal As Double = 0, Optional ByVal ReComputed As Boolean = False, Optional ByVal IsMAXSubcooling As Integer = 0, Optional dblEconomizerLoad As Integer = 0) As Integer
        Try
            Dim dblReturnVal As Double = 0
            IsVICompSelected = IsVIComp
            strRefgri = RefgriTemp
            dblCondTemp = CondTempTemp
            dblEvapTemp = EvapTempTemp
            dblEvapSuperheat = EvapSuperheatTemp
            dblSubcoolingTemp = SubcoolingTempTemp
            dblCondSubcool_Val = dblCondSubcool
            Units = IIf(Unit = EnumUnit.BigE, "E", "S")
            strPressureType = "A"
            ' The cached flow rate is set to 0 on every call, so CalculateEvap_CompCapacityAtTsc
            ' derives it afresh from this call's loads.
            If MassFlowRateVal = 0 Then
                _RefrigerantFlowRate = 0
            Else
                _RefrigerantFlowRate = 0
            End If
            ' With a constant return gas, the value is an absolute temperature. Otherwise it is
            ' added to the evaporating temperature and rounded to one decimal, so 20 and 45 give
            ' 65.0.
            If IsConstantRG = True Then
                dblReturnGasTemp = ReturnGasTempTemp
            Else
                Dim dblRGAT As Double = ReturnGasTempTemp
                dblReturnGasTemp = CDbl(Format(Val(dblEvapTemp) + dblRGAT, "0.0"))
            End If
            intDesignLoad = DesignLoadTemp
            dblMechanicalTemp = MechanicalTempTemp
            dblNaturalTemp = NaturalTempTemp
            ' Fan input is multiplied by 3.413 and rounded to a whole number; for example, 1000
            ' gives 3413.
            dblEvaporatorFan = FormatNumber(Math.Round(EvaporatorFanTemp * 3.413), 0)

            ' Order matters here. CalculateTemperatures fills L3 and the enthalpies that
            ' CalculateRequiredThings reads, and both must finish before ComputeQMsc and
            ' ComputeQNsc use the enthalpy differences.
            CalculateTemperatures()
            CalculateRequiredThings()
            dblMSLoad = ComputeQMsc()
            dblNSLoad = ComputeQNsc()

            ' When recomputing, the design loads passed in become the primary loads unchanged. The
            ' return value is PrimaryLoad when no compressor is selected and PrimaryLoadEvap when
            ' one is.
            If ReComputed = True Then
                If IsCompSelected = False Then
                    PrimaryLoad = DesignLoadTemp
                    PrimaryLoadEvap = dblDesignLoadEvap
                    dblReturnVal = PrimaryLoad
                Else
                    PrimaryLoadEvap = dblDesignLoadEvap
                    PrimaryLoad = DesignLoadTemp
                    dblReturnVal = PrimaryLoadEvap
                End If

                ' The zero-subcool primary loads come from CalculateRequiredThings, and
                ' CalculateNaturalAtEvapCapacity and CalculateNaturalAtCompCapacity subtract them.
                PrimaryLoadEvapAtZeroSubcool = QevapAtZeroCondSC
                PrimaryLoadAtZeroSubcool = QComp
                If NaturalTempTemp = 0 Then
                    NaturalLoadEvap = 0
                    NaturalLoad = 0
                Else
                    NaturalLoadEvap = QneCapacityContributionFromNaturalSC
                    NaturalLoad = QnNaturalSCCap
                End If
                ' When the two natural figures differ, one is copied over the other. With a
                ' compressor selected, NaturalLoadEvap takes NaturalLoad's value; otherwise
                ' NaturalLoad takes NaturalLoadEvap's.
                If NaturalLoad <> 0 Then
                    If NaturalLoad = NaturalLoadEvap Then
                    Else
                        If IsCompSelected = True Then
                            NaturalLoadEvap = NaturalLoad
                        Else
                            NaturalLoad = NaturalLoadEvap
                        End If
                    End If
                End If
                If MechanicalTempTemp = 0 Then
                    MechanicalLoadEvap = 0
                    MechanicalLoad = 0
                Else
                    MechanicalLoadEvap = QmeCapacityContributionFromMechSC
                    MechanicalLoad = QmMechSCCap
                End If
                ' Condenser loads are zeroed only when the condensing temperature is 0, not when
                ' the condenser subcool is 0.
                If dblCondTemp = 0 Then
                    CondenserLoadEvap = 0
                    CondenserLoad = 0
                Else
                    CondenserLoadEvap = QceCapacityContributionFromCondSC
                    CondenserLoad = QcCondSCCap
                End If
            Else
                ' When not recomputing, PrimaryLoad is derived from the evaporator design load if
                ' no compressor is selected, and PrimaryLoadEvap is derived from DesignLoadTemp if
                ' one is.
                If IsCompSelected = False Then
                    PrimaryLoad = CalculateEvap_CompCapacityAtTsc(DesignLoadTemp, dblDesignLoadEvap, IsCompSelected)
                    PrimaryLoadEvap = dblDesignLoadEvap
                    dblReturnVal = PrimaryLoad
                Else
                    PrimaryLoadEvap = CalculateEvap_CompCapacityAtTsc(DesignLoadTemp, dblDesignLoadEvap, IsCompSelected)
                    PrimaryLoad = DesignLoadTemp
                    dblReturnVal = PrimaryLoadEvap
                End If

                PrimaryLoadEvapAtZeroSubcool = QevapAtZeroCondSC
                PrimaryLoadAtZeroSubcool = QComp
                If NaturalTempTemp = 0 Then
                    NaturalLoadEvap = 0
                    NaturalLoad = 0
                Else
                    NaturalLoadEvap = QneCapacityContributionFromNaturalSC
                    NaturalLoad = QnNaturalSCCap
                End If
                ' In this branch NaturalLoad always takes NaturalLoadEvap's value, whatever the
                ' selection.
                If NaturalLoad = NaturalLoadEvap Then
                Else
                    NaturalLoad = NaturalLoadEvap
                End If
                If MechanicalTempTemp = 0 Then
                    MechanicalLoadEvap = 0
                    MechanicalLoad = 0
                Else
                    MechanicalLoadEvap = QmeCapacityContributionFromMechSC
                    MechanicalLoad = QmMechSCCap
                End If
                If dblCondTemp = 0 Then
                    CondenserLoadEvap = 0
                    CondenserLoad = 0
                Else
                    CondenserLoadEvap = QceCapacityContributionFromCondSC
                    CondenserLoad = QcCondSCCap
                End If
            End If
            ' The Double is converted to Integer on return.
            Return dblReturnVal
        Catch ex As Exception
            ' Only failures raised by this method's own statements reach here, because the helpers
            ' it calls swallow their own exceptions.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Converts between evaporator and compressor capacity through a flow rate based on liquid
    ''' enthalpy at L3. With no compressor selected, flow is the evaporator capacity divided by
    ''' (exit enthalpy - H3), and the result is flow times (inlet enthalpy - H3); with one selected,
    ''' the roles swap. A nonzero cached flow is reused. For example, 10000 / (110 - 40) = 142.857,
    ''' and times (115 - 40) that gives 10714 after Integer conversion.
    ''' </summary>
    Private Function CalculateEvap_CompCapacityAtTsc(ByVal _CompCap As Double, ByVal _EvapCap As Double, ByVal IsSelected As Boolean) As Integer
        Try
            If IsSelected = False Then
                If _RefrigerantFlowRate = 0 Then
                    _RefrigerantFlowRate = CDbl(Format(_EvapCap / (dblComputeEnthalpyatEvapExit - dblH3Enthalpy_Hftsc), "0.000"))
                End If
                Return _RefrigerantFlowRate * (dblComputeEnthalpyatCompressorInlet - dblH3Enthalpy_Hftsc)
            Else
                If _RefrigerantFlowRate = 0 Then
                    _RefrigerantFlowRate = CDbl(Format(_CompCap / (dblComputeEnthalpyatCompressorInlet - dblH3Enthalpy_Hftsc), "0.000"))
                End If
                Return _RefrigerantFlowRate * (dblComputeEnthalpyatEvapExit - dblH3Enthalpy_Hftsc)
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function CalculateEvapCapacityAt0Tsc(ByVal _EvapCap As Double) As Integer
        Try
            ' Rescales the evaporator capacity from liquid at L3 to liquid at L1. For example,
            ' 10000 * (110 - 45) / (110 - 40) = 9285.714, which CInt rounds to 9286.
            Return CInt(Format(_EvapCap * ((dblComputeEnthalpyatEvapExit - dblH1Enthalpy_Hfsc0F) / (dblComputeEnthalpyatEvapExit - dblH3Enthalpy_Hftsc)), "0.000"))
        Catch ex As Exception
        End Try
    End Function
    Private Function CalculateCompCapacityAt0Tsc(ByVal _CompCap As Double) As Integer
        Try
            ' Same rescaling on the compressor side, using the compressor-inlet enthalpy.
            Return CInt(Format(_CompCap * ((dblComputeEnthalpyatCompressorInlet - dblH1Enthalpy_Hfsc0F) / (dblComputeEnthalpyatCompressorInlet - dblH3Enthalpy_Hftsc)), "0.000"))
        Catch ex As Exception
        End Try
    End Function
    Private Function CalculateNaturalAtEvapCapacity(ByVal _EvapCap As Double) As Integer
        Try
            ' Capacity with liquid at L2, minus PrimaryLoadEvapAtZeroSubcool, which must already
            ' be set.
            Return CInt(Format(_EvapCap * ((dblComputeEnthalpyatEvapExit - dblH2Enthalpy_Hfn) / (dblComputeEnthalpyatEvapExit - dblH3Enthalpy_Hftsc)) - PrimaryLoadEvapAtZeroSubcool, "0.000"))
        Catch ex As Exception
        End Try
    End Function
    Private Function CalculateNaturalAtCompCapacity(ByVal _CompCap As Double) As Integer
        Try
            Dim actCompCap As Integer = 0
            ' Compressor-side counterpart of the previous method, subtracting
            ' PrimaryLoadAtZeroSubcool instead.
            Return CInt(Format(_CompCap * ((dblComputeEnthalpyatCompressorInlet - dblH2Enthalpy_Hfn) / (dblComputeEnthalpyatCompressorInlet - dblH3Enthalpy_Hftsc)) - PrimaryLoadAtZeroSubcool, "0.000"))
        Catch ex As Exception
        End Try
    End Function
    Private Function CalculateMechanicalAtEvapCapacity(ByVal Input1 As Double, ByVal Input2 As Double, ByVal Input3 As Double) As Integer
        Try
            ' Remainder after subtracting two loads from a total, rounded to a whole number and
            ' made non-negative. For example, 5000 - 4000 - 2000 gives 1000.
            Return Math.Abs(CInt(Format(Input1 - Input2 - Input3, "0")))
        Catch ex As Exception
        End Try
    End Function
    Private Function CalculateMechanicalAtCompCapacity(ByVal Input1 As Double, ByVal Input2 As Double, ByVal Input3 As Double) As Integer
        Try
            ' Performs the same calculation as CalculateMechanicalAtEvapCapacity.
            Return Math.Abs(CInt(Format(Input1 - Input2 - Input3, "0")))
        Catch ex As Exception
        End Try
    End Function
End Class
