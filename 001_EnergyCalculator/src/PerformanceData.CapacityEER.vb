' Computes one compressor performance result and returns it as the fields of a "|"-delimited
' string returned by the performance library. The function rebuilds the shared InputData from the
' given tables and picks evaporating and condensing temperatures from either the global or the
' caller's conditions. It then takes one of four library calls: PerfValsG for hot gas,
' PerfVals_Vapor1 for vapour injection, PerfVals_CO2 for the "tc" application, or the standard
' PerfVals. Before the vapour-injection call, the economizer subcooling and settings are worked
' out, and afterwards an isentropic efficiency is appended to the result. The refrigerant loaded
' into the shared library object is cached, so it is reloaded only when it changes.
Imports ProjectInfo
Imports CommonUtility
Imports DataAccessLayer
Imports UIHelper
Imports System.Windows.Forms
Imports ErrorManager
Imports CapacityCalc


Partial Public Class PerformanceData

    ''' <summary>
    ''' Returns the split library result, or Nothing when the voltage-code lookup reports an error
    ''' (other than "fsc    error voltage") or when any exception is raised. It reads and writes
    ''' shared state (InputData, TeString, TcString, clsCommonUtility values and the objPerfDll
    ''' settings), so callers should not run two calls at once. myEnvString is copied into
    ''' InputData.EnvString and passed to every library call.
    ''' </summary>
    Public Function GetCapacity_EER(ByVal dtInput As DataTable, ByVal _dtNormalEnvelope_Table As DataTable,
                                    ByVal _dtEnvelope As DataTable, ByVal _dtEnvelopeRestriction As DataTable,
                                    ByVal _dtEnvelopeRestrictionNotes As DataTable,
                                    ByVal PerfConditions As PerformanceConditions,
                                    ByVal FromSearchByModel As Boolean, Optional ByVal myEnvString As String = "",
                                    Optional ByVal DefaultCase As Boolean = False) As String()
        ' Every step below sits inside this Try. A failed conversion, an index past the end of a
        ' split array or a library exception is logged and turns into a Nothing result, just as an
        ' error voltage code does.
        Try
            Dim strCC As String = ""
            Dim strWithoutSIT_TL As String = ""
            Dim strSHSC As String = ""
            Dim strSubCoolingPower As String
            Dim strUnit As String
            Dim ComputedCapacity As String
            Dim strRefType As String
            Dim strExVapComp As String
            Dim strBPT As Double
            ' Holds the CalculateSITForLiquidTempVoilation value in the economizer branches, where
            ' it is either subtracted from BPT or used as a lower bound on the subcooling.
            Dim dblSITValueOnLiquidTempVoliation As Double
            ' Ends up as the pipe-split library output; in the vapour-injection path it gains two
            ' extra trailing slots.
            Dim myResult As String()
            Dim tempResult As String
            ' Filled by splitting the refrigerant on "-"; only element 1 is passed on to the
            ' library.
            Dim RefrigArray() As String

            'Performance calculation
            strUnit = IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.EnglishUnit, "E", "S")
            ' A fresh Inputs object is created on each call so that values from an earlier
            ' selection cannot carry over. It must exist before FillInputData and
            ' GetData/GetDataModel write into it.
            InputData = New Inputs
            FillInputData(dtInput, _dtEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes)

            ' GetDataModel runs only when the parent is SELDALIX and the product-info mode is
            ' ByModel. Every other combination loads through GetData. Both read the same dtInput.
            If CommonUtility.clsCommonUtility.SeldalixParent = EnumSeldalixParent.SELDALIX Then
                If CommonUtility.clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.ByModel Then
                    GetDataModel(dtInput)
                Else
                    GetData(dtInput)
                End If
            Else
                GetData(dtInput)
            End If

            ' strCC is derived from the constant return-gas value and the EVI flag and goes to
            ' every library call. Later branches also test its text: a leading "s" in the by-model
            ' vapour path, and the values "Y" or "RG" in the "tc" path.
            strCC = SetDefaultParameterValue(InputData.ConstRG, InputData.EVIFlag)

            InputData.EnvString = myEnvString
            ' The voltage code is kept in two places. InputData.UseVoltCode may be normalised
            ' next, but strRefType keeps the raw text, and strRefType is what is passed to the
            ' library calls.
            strRefType = GetUseVoltCode(dtInput)
            InputData.UseVoltCode = strRefType

            ' Any code containing "TA5" is replaced by the fixed text "TA5    230-3-60", but only
            ' in InputData. strRefType is left unchanged.
            If InputData.UseVoltCode.Contains("TA5") Then InputData.UseVoltCode = "TA5    230-3-60"

            ' The check is case-insensitive and its order matters. A code containing "fsc    error
            ' voltage" also contains "error", so it must be tested first to let it carry on. Any
            ' other code containing "error" ends the call with Nothing.
            If (strRefType.ToLower().Contains("fsc    error voltage")) Then

            ElseIf strRefType.ToLower().Contains("error") Then
                Return Nothing
            End If

            ' Get the envelope restriction notes
            GetEnvRestrictionNotes(UseTemplate, CommonUtility.clsCommonUtility.UseMetric, _dtEnvelopeRestrictionNotes)

            ' SetRefrigerant gets the name with hyphens removed, so "R-404A" becomes "R404A". It
            ' is called only when the hyphenated name differs from the one cached in
            ' strPrevRefrigerant, and the cache is updated on the next line so that a repeat call
            ' can skip the reload.
            If InputData.Refrigerant <> CommonUtility.clsCommonUtility.strPrevRefrigerant Then
                clsCommonUtility.objPerfDll.SetRefrigerant(InputData.Refrigerant.Replace("-", ""))
            End If
            CommonUtility.clsCommonUtility.strPrevRefrigerant = InputData.Refrigerant

            ' strExVapComp starts with "|" and gets each of CC(0) through CC(9) followed by "|".
            ' With ten entries that makes eleven pipes, so when all entries are empty the string
            ' is exactly "|||||||||||". That exact value is tested later in the vapour-injection
            ' path.
            strExVapComp = "|"

            Dim i As Integer
            For i = 0 To 9
                strExVapComp = strExVapComp & CC(i) & "|"
            Next

            ' FromSearchByModel decides whether Te and Tc come from GlobalPerfConditions or from
            ' the caller's PerfConditions. TeString and TcString are class-level fields that every
            ' later library call reads.
            If FromSearchByModel = True Then
                TeString = GlobalPerfConditions.Te
                TcString = GlobalPerfConditions.Tc
            Else
                TeString = PerfConditions.Te
                TcString = PerfConditions.Tc
            End If

            ' The vapour-injection or hot-gas path is taken for the nine listed application codes,
            ' with one exception. "HG" combined with a refrigerant containing "410A" drops to the
            ' Else path. For example, "HG" with "R-407C" enters here, while "HG" with "R-410A"
            ' uses the standard PerfVals call.
            If (InputData.Application = "LV" Or InputData.Application = "HE" Or InputData.Application = "MV" Or InputData.Application = "HV" _
            Or InputData.Application = "MM" Or InputData.Application = "LM" Or InputData.Application = "HI" Or InputData.Application = "AE" _
             Or InputData.Application = "HG") And (Not (InputData.Application = "HG" And InputData.Refrigerant.Contains("410A"))) Then

                Dim strCapCFH As String = "|"
                ' ConstSuperHeat is normalised here: anything that starts with "y" after trimming,
                ' in any case, becomes "Y", and anything else, including an empty value, becomes
                ' "N". The Else path does no such normalisation, so only an exact "Y" counts
                ' there.
                If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
                    InputData.ConstSuperHeat = "Y"
                Else
                    InputData.ConstSuperHeat = "N"
                End If
                ' In this path the economizer base rating number is always "NA". PerfVals_Vapor1
                ' receives it unchanged.
                InputData.EconBaseRRNo = "NA"
                ' Element 1 is the text after the first hyphen, so "R-404A" gives "404A". A
                ' refrigerant name with no hyphen has no element 1; indexing it throws, and the
                ' Catch returns Nothing.
                RefrigArray = Split(InputData.Refrigerant, "-", -1, CompareMethod.Text)

                ' The hot-gas route passes InputData.Subcool straight to PerfValsG and does no
                ' economizer or liquid-temperature work.
                If InputData.Application = "HG" Then

                    ' blnIs407C is True whenever the refrigerant text contains "407C", for example
                    ' "R-407C".
                    Dim blnIs407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
                    tempResult = clsCommonUtility.objPerfDll.PerfValsG(TeString, TcString, RefrigArray(1),
                                                                       InputData.ReturnGasTemp, InputData.Subcool, strCC,
                                                                       blnIs407C, InputData.MidDew, strRefType,
                                                                       InputData.Frequency, InputData.SC_File,
                                                                       InputData.RG_File, InputData.SH_File,
                                                                       InputData.ConstSuperHeat, InputData.CapacityCoeff,
                                                                       InputData.PowerCoeff, InputData.CurrentCoeff,
                                                                       InputData.MFCoeff, InputData.TestedVolts,
                                                                       InputData.Phase, InputData.ProdType, InputData.CFH,
                                                                       InputData.EnvString, InputData.RestrictEnvString,
                                                                       InputData.EnvRestrictNotes,
                                                                       CommonUtility.clsCommonUtility.UseMetric,
                                                                       InputData.EvapSuperHeat,
                                                                       CommonUtility.clsCommonUtility.UUnitCapacity,
                                                                       CommonUtility.clsCommonUtility.UUnitMassFlow,
                                                                       InputData.RoundingMethod)
                    ' This result is split as it is. Only the vapour-injection result below gets
                    ' the two extra trailing slots.
                    myResult = tempResult.Split("|")
                Else

                    ' Both the list and the number are wrapped in commas, so only a whole entry
                    ' matches. With a list "A1,B2," the text ",A1,B2," contains ",B2," but not
                    ' ",B,". An entry is matched only when a comma follows it in the list. The
                    ' flag on the shared library object is set either way, so the value from a
                    ' previous call never persists.
                    If ("," & clsCommonUtility.NewSITRatingRefNumbers).Contains("," & InputData.RatingRefNo & ",") Then
                        clsCommonUtility.objPerfDll.UseNewSITEquation = True
                    Else
                        clsCommonUtility.objPerfDll.UseNewSITEquation = False
                    End If

                    ' When every CC entry was empty, this built-in set of ten numeric coefficients
                    ' is passed to PerfVals_Vapor1 instead.
                    If strExVapComp = "|||||||||||" Then
                        strExVapComp =
                            "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"

                        ' For a VICompressor parent, project setting 1 gives "Const SC" and
                        ' setting 2 gives "Const Liq", and both copy the project subcooling into
                        ' EconCondenserSubcool. Any other value gives "Auto" and leaves
                        ' EconCondenserSubcool as loaded. Unlike the branch further down, this
                        ' route performs no liquid-temperature check.
                        If CommonUtility.clsCommonUtility.SeldalixParent = CommonUtility.EnumSeldalixParent.VICompressor Then
                            If CommonUtility.clsCommonUtility.ProjectVICompressorEconoSettings = 1 Then ' CONST SC
                                InputData.EconCondenserSubcool =
                                    CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                                InputData.EconomizerSettings = "Const SC"
                            ElseIf CommonUtility.clsCommonUtility.ProjectVICompressorEconoSettings = 2 Then ' CONST LIQ
                                InputData.EconCondenserSubcool =
                                    CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                                InputData.EconomizerSettings = "Const Liq"
                            Else 'AUTO
                                InputData.EconomizerSettings = "Auto"
                            End If
                        End If
                        ' InputData.Subcool is overwritten with the shared condenser subcooling.
                        ' The library receives it separately from the economizer subcooling
                        ' argument.
                        InputData.Subcool = CommonUtility.clsCommonUtility.SetCondSubool
                        Dim blnIs407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
                        tempResult = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString,
                                        RefrigArray(1), InputData.ReturnGasTemp, InputData.EconCondenserSubcool,
                                        strCC, blnIs407C, InputData.MidDew, strRefType, InputData.Frequency,
                                        InputData.SC_File, InputData.RG_File, InputData.SH_File,
                                        InputData.ConstSuperHeat, InputData.CapacityCoeff, InputData.PowerCoeff,
                                        InputData.CurrentCoeff, InputData.MFCoeff, strExVapComp,
                                        InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH,
                                        InputData.EnvString, InputData.RestrictEnvString, InputData.Subcool,
                                        InputData.EconomizerTD, InputData.EconomizerSuperheat,
                                        InputData.EconomizerSettings, True, InputData.EconBaseRRNo,
                                        CommonUtility.clsCommonUtility.UseMetric, InputData.EvapSuperHeat,
                                        CommonUtility.clsCommonUtility.UUnitCapacity,
                                        CommonUtility.clsCommonUtility.UUnitMassFlow,
                                        InputData.RoundingMethod, InputData.Model)
                    Else
                        ' The by-model route builds its economizer arguments in the local values
                        ' dblSt and strSubCoolingPower rather than in InputData.
                        If CommonUtility.clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.ByModel Then
                            ' dblSt must capture the loaded Subcool before the next line
                            ' overwrites it. That captured value is what the non-economized "Auto"
                            ' case passes on.
                            Dim dblSt As Double = InputData.Subcool
                            InputData.Subcool = CommonUtility.clsCommonUtility.SetCondSubool

                            ' A strCC starting with "s" (any case) takes the return gas from
                            ' SH_File; otherwise it comes from RG_File. In English units the file
                            ' value is used as it is; otherwise it is converted by UnitConvert as
                            ' a temperature.
                            If strCC.ToLower.StartsWith("s") Then
                                InputData.ReturnGasTemp =
                                    IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.EnglishUnit,
                                        InputData.SH_File,
                                        UnitConversion.UnitConvert(CType(InputData.SH_File, Double),
                                                                   UConversion.Temperature, 1))
                            Else
                                InputData.ReturnGasTemp =
                                    IIf(CommonUtility.clsCommonUtility.Unit = CommonUtility.EnumUnit.EnglishUnit,
                                        InputData.RG_File,
                                        UnitConversion.UnitConvert(CType(InputData.RG_File, Double),
                                                                   UConversion.Temperature, 1))
                            End If

                            ' Economizer settings map as follows: "0" gives "Auto", "1" gives
                            ' "Const SC", and any other value gives "Const Liq". A non-economized
                            ' selection also uses "Auto" and keeps the loaded subcooling in dblSt.
                            If CommonUtility.clsCommonUtility.IsEconomized = True Then
                                If EconConditions.EconSettings = "0" Then
                                    strSubCoolingPower = "Auto"
                                ElseIf EconConditions.EconSettings = "1" Then
                                    ' LiquidTemp receives Tc, Te and the total subcooling
                                    ' (economizer plus condenser). Its result is read back through
                                    ' objPerfDll.BPT, so this call has to come before the BPT
                                    ' reads that follow.
                                    CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(GlobalPerfConditions.Tc,
                                        GlobalPerfConditions.Te,
                                        EconConditions.EconSubcooling + CommonUtility.clsCommonUtility.SetCondSubool,
                                        InputData.Refrigerant.Replace("-", ""))
                                    strBPT = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                                    ' strWithoutSIT_TL is BPT minus the SIT value minus the
                                    ' condenser subcooling, and strSHSC is BPT minus both
                                    ' subcoolings. For example, with BPT 100, SIT 20, condenser 5
                                    ' and economizer 10, these are 75.0 and 85.0. Since 85 ≥ 20,
                                    ' dblSt becomes 10.
                                    dblSITValueOnLiquidTempVoliation =
                                        CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, GlobalPerfConditions.Te,
                                                                         GlobalPerfConditions.Tc, InputData.EconomizerTD)
                                    strWithoutSIT_TL =
                                        Format(
                                            CommonUtility.clsCommonUtility.objPerfDll.BPT - dblSITValueOnLiquidTempVoliation -
                                            CommonUtility.clsCommonUtility.SetCondSubool, "0.0")
                                    strSHSC =
                                        Format(
                                            CommonUtility.clsCommonUtility.objPerfDll.BPT -
                                            (EconConditions.EconSubcooling +
                                             CommonUtility.clsCommonUtility.SetCondSubool), "0.0")

                                    ' If the economizer subcooling were 90 instead, strSHSC would
                                    ' be 100 − 95 = 5.0, which is below 20, so dblSt would take
                                    ' strWithoutSIT_TL, 75.0.
                                    If Val(strSHSC) >= Val(dblSITValueOnLiquidTempVoliation) Then
                                        dblSt = EconConditions.EconSubcooling
                                    Else
                                        dblSt = strWithoutSIT_TL
                                    End If
                                    strSubCoolingPower = "Const SC"
                                Else
                                    CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(GlobalPerfConditions.Tc,
                                        GlobalPerfConditions.Te,
                                        EconConditions.EconSubcooling + CommonUtility.clsCommonUtility.SetCondSubool,
                                        InputData.Refrigerant.Replace("-", ""))
                                    strBPT = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                                    ' For "Const Liq", BPT is refreshed, but the choice uses only
                                    ' the economizer subcooling and the SIT value.
                                    dblSITValueOnLiquidTempVoliation =
                                        CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, GlobalPerfConditions.Te,
                                                                         GlobalPerfConditions.Tc, InputData.EconomizerTD)

                                    ' The larger of the two is kept. For example, economizer
                                    ' subcooling 8 with SIT 12 gives dblSt = 12, while 15 with SIT
                                    ' 12 gives 15.
                                    If EconConditions.EconSubcooling < dblSITValueOnLiquidTempVoliation Then
                                        dblSt = dblSITValueOnLiquidTempVoliation
                                    Else
                                        dblSt = EconConditions.EconSubcooling
                                    End If
                                    strSubCoolingPower = "Const Liq"
                                End If
                            Else
                                strSubCoolingPower = "Auto"
                            End If

                            Dim blnIs407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
                            ' dblSt goes in the economizer-subcooling slot and strSubCoolingPower
                            ' in the settings slot. InputData.Subcool, now the condenser
                            ' subcooling, is passed further along.
                            tempResult = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString,
                                            RefrigArray(1), InputData.ReturnGasTemp, dblSt,
                                            strCC, blnIs407C, InputData.MidDew, strRefType, InputData.Frequency,
                                            InputData.SC_File, InputData.RG_File, InputData.SH_File,
                                            InputData.ConstSuperHeat, InputData.CapacityCoeff, InputData.PowerCoeff,
                                            InputData.CurrentCoeff, InputData.MFCoeff, strExVapComp,
                                            InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH,
                                            InputData.EnvString, InputData.RestrictEnvString, InputData.Subcool,
                                            InputData.EconomizerTD, InputData.EconomizerSuperheat,
                                            strSubCoolingPower, True, InputData.EconBaseRRNo,
                                            CommonUtility.clsCommonUtility.UseMetric, InputData.EvapSuperHeat,
                                            CommonUtility.clsCommonUtility.UUnitCapacity,
                                            CommonUtility.clsCommonUtility.UUnitMassFlow,
                                            InputData.RoundingMethod, InputData.Model)
                        Else

                            ' Outside by-model mode, the same rules write straight into
                            ' InputData.EconCondenserSubcool and EconomizerSettings. For a
                            ' VICompressor parent, the project settings and project subcooling
                            ' replace EconConditions.
                            If CommonUtility.clsCommonUtility.SeldalixParent = EnumSeldalixParent.VICompressor Then
                                If CommonUtility.clsCommonUtility.ProjectVICompressorEconoSettings = 1 Then ' CONST SC
                                    CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(GlobalPerfConditions.Tc,
                                        GlobalPerfConditions.Te,
                                        CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling +
                                        CommonUtility.clsCommonUtility.SetCondSubool,
                                        InputData.Refrigerant.Replace("-", ""))
                                    strBPT = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                                    dblSITValueOnLiquidTempVoliation =
                                        CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, GlobalPerfConditions.Te,
                                                                         GlobalPerfConditions.Tc, InputData.EconomizerTD)
                                    strWithoutSIT_TL =
                                        Format(
                                            CommonUtility.clsCommonUtility.objPerfDll.BPT -
                                            dblSITValueOnLiquidTempVoliation - CommonUtility.clsCommonUtility.SetCondSubool,
                                            "0.0")
                                    strSHSC =
                                        Format(
                                            CommonUtility.clsCommonUtility.objPerfDll.BPT -
                                            (CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling +
                                             CommonUtility.clsCommonUtility.SetCondSubool), "0.0")

                                    ' The comparison works as in the by-model "Const SC" case. If
                                    ' strSHSC is at least the SIT value, the project subcooling is
                                    ' kept; otherwise the BPT-derived strWithoutSIT_TL is used.
                                    If Val(strSHSC) >= dblSITValueOnLiquidTempVoliation Then
                                        InputData.EconCondenserSubcool =
                                            CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                                    Else
                                        InputData.EconCondenserSubcool = strWithoutSIT_TL
                                    End If
                                    InputData.EconomizerSettings = "Const SC"

                                ElseIf CommonUtility.clsCommonUtility.ProjectVICompressorEconoSettings = 2 Then ' CONST LIQ
                                    CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(GlobalPerfConditions.Tc,
                                        GlobalPerfConditions.Te,
                                        CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling +
                                        CommonUtility.clsCommonUtility.SetCondSubool,
                                        InputData.Refrigerant.Replace("-", ""))
                                    strBPT = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                                    dblSITValueOnLiquidTempVoliation =
                                        CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, GlobalPerfConditions.Te,
                                                                         GlobalPerfConditions.Tc, InputData.EconomizerTD)
                                    ' The larger of the project subcooling and the SIT value is
                                    ' kept for "Const Liq".
                                    If CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling <
                                       dblSITValueOnLiquidTempVoliation Then
                                        InputData.EconCondenserSubcool = dblSITValueOnLiquidTempVoliation
                                    Else
                                        InputData.EconCondenserSubcool =
                                            CommonUtility.clsCommonUtility.ProjectVICompressorEconoSubcooling
                                    End If
                                    InputData.EconomizerSettings = "Const Liq"

                                Else ' AUTO
                                    InputData.EconomizerSettings = "Auto"
                                End If

                            Else

                                ' For other parents, setting "0" leaves EconCondenserSubcool as
                                ' loaded. In every case here EconomizerSettings keeps its loaded
                                ' value. Here LiquidTemp receives
                                ' GlobalPerfConditions.SubcoolingTemp rather than a sum of
                                ' subcoolings.
                                If CommonUtility.clsCommonUtility.IsEconomized = True Then
                                    If EconConditions.EconSettings = "0" Then
                                    ElseIf EconConditions.EconSettings = "1" Then
                                        CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(
                                            GlobalPerfConditions.Tc,
                                            GlobalPerfConditions.Te, GlobalPerfConditions.SubcoolingTemp,
                                            InputData.Refrigerant.Replace("-", ""))
                                        strBPT = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                                        dblSITValueOnLiquidTempVoliation =
                                            CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, GlobalPerfConditions.Te,
                                                                             GlobalPerfConditions.Tc, InputData.EconomizerTD)
                                        strWithoutSIT_TL =
                                            Format(
                                                CommonUtility.clsCommonUtility.objPerfDll.BPT -
                                                dblSITValueOnLiquidTempVoliation -
                                                CommonUtility.clsCommonUtility.SetCondSubool, "0.0")
                                        ' strSHSC still subtracts economizer plus condenser
                                        ' subcooling from the BPT read after the LiquidTemp call
                                        ' above.
                                        strSHSC =
                                            Format(
                                                CommonUtility.clsCommonUtility.objPerfDll.BPT -
                                                (EconConditions.EconSubcooling +
                                                 CommonUtility.clsCommonUtility.SetCondSubool), "0.0")

                                        If Val(strSHSC) >= dblSITValueOnLiquidTempVoliation Then
                                            InputData.EconCondenserSubcool = EconConditions.EconSubcooling
                                        Else
                                            InputData.EconCondenserSubcool = strWithoutSIT_TL
                                        End If
                                    Else
                                        CommonUtility.clsCommonUtility.objPerfDll.LiquidTemp(
                                            GlobalPerfConditions.Tc,
                                            GlobalPerfConditions.Te, GlobalPerfConditions.SubcoolingTemp,
                                            InputData.Refrigerant.Replace("-", ""))
                                        strBPT = Format(CommonUtility.clsCommonUtility.objPerfDll.BPT, "0.0")
                                        dblSITValueOnLiquidTempVoliation =
                                            CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, GlobalPerfConditions.Te,
                                                                             GlobalPerfConditions.Tc, InputData.EconomizerTD)

                                        ' The larger of the economizer subcooling and the SIT
                                        ' value becomes EconCondenserSubcool.
                                        If EconConditions.EconSubcooling < dblSITValueOnLiquidTempVoliation Then
                                            InputData.EconCondenserSubcool = dblSITValueOnLiquidTempVoliation
                                        Else
                                            InputData.EconCondenserSubcool = EconConditions.EconSubcooling
                                        End If
                                    End If
                                End If
                            End If

                            ' Subcool is set only after the economizer branch, so the condenser
                            ' value and EconCondenserSubcool reach the library as separate
                            ' arguments.
                            InputData.Subcool = CommonUtility.clsCommonUtility.SetCondSubool
                            Dim blnIs407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)
                            tempResult = CommonUtility.clsCommonUtility.objPerfDll.PerfVals_Vapor1(TeString, TcString,
                                            RefrigArray(1), InputData.ReturnGasTemp, InputData.EconCondenserSubcool,
                                            strCC, blnIs407C, InputData.MidDew, strRefType, InputData.Frequency,
                                            InputData.SC_File, InputData.RG_File, InputData.SH_File,
                                            InputData.ConstSuperHeat, InputData.CapacityCoeff, InputData.PowerCoeff,
                                            InputData.CurrentCoeff, InputData.MFCoeff, strExVapComp,
                                            InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH,
                                            InputData.EnvString, InputData.RestrictEnvString, InputData.Subcool,
                                            InputData.EconomizerTD, InputData.EconomizerSuperheat,
                                            InputData.EconomizerSettings, True, InputData.EconBaseRRNo,
                                            CommonUtility.clsCommonUtility.UseMetric, InputData.EvapSuperHeat,
                                            CommonUtility.clsCommonUtility.UUnitCapacity,
                                            CommonUtility.clsCommonUtility.UUnitMassFlow,
                                            InputData.RoundingMethod, InputData.Model)
                        End If
                    End If

                    ' The ReDim that follows sets the upper bound to Length + 1. An array of 20
                    ' elements therefore grows to 22, keeps its contents, and gains the new
                    ' indexes 20 and 21, which are filled at the end of this branch.
                    myResult = tempResult.Split("|")

                    ' Two extra elements: the vapour injection marker and the isentropic efficiency
                    ReDim Preserve myResult(myResult.Length + 1)

                    ' Fields are read by position (13, 5, 10 and 3), so the library result needs
                    ' at least 14 fields or the call ends in the Catch. SFM is rounded to one
                    ' decimal and MFL to none by FormatNumber, which may insert group separators.
                    Dim CFM = myResult(13)
                    Dim SFM = FormatNumber(myResult(5), 1)
                    Dim PRatio = myResult(10)
                    Dim MFL = FormatNumber(myResult(3), 0)
                    Dim IsEffDryCap As Double

                    ' The isentropic efficiency is computed from the refrigerant, Te, Tc, return
                    ' gas, the four fields above and the economizer superheat. The last two
                    ' arguments are always empty.
                    IsEffDryCap = objIsenEff.CalcIsentropicEfficiencyVI(InputData.Refrigerant, TeString, TcString, InputData.ReturnGasTemp, CFM, InputData.EconomizerSuperheat, SFM, PRatio, MFL, "", "")

                    ' The marker and the efficiency go into the two slots added by ReDim. The
                    ' Double efficiency is stored in the String array as text.
                    myResult(myResult.Length - 2) = "VapourInjected"
                    myResult(myResult.Length - 1) = IsEffDryCap
                End If

            Else

                ' Only a SELDALIX parent replaces Subcool with the declared subcooling here; other
                ' parents keep the loaded value.
                If CommonUtility.clsCommonUtility.SeldalixParent = CommonUtility.EnumSeldalixParent.SELDALIX Then
                    InputData.Subcool = CommonUtility.clsCommonUtility.DeclaredSubcool
                End If

                RefrigArray = Split(InputData.Refrigerant, "-", -1, CompareMethod.Text)

                ' A case-insensitive "tc" application goes to PerfVals_CO2, which does not use
                ' RefrigArray(1). PerfVals_CO2 takes the suction temperature, the theoretical
                ' value, the global subcooling, the transcritical flag and the absolute discharge
                ' pressure worked out below.
                If InputData.Application.ToLower() = "tc" Then

                    Dim dblTheoricalTevatpSuctionOrDischargePress As Double
                    Dim dblSuctionTemp As Double
                    Dim dblDischargePressAbs As Double

                    ' There are four cases, keyed on strCC and ConstSuperHeat. Take Te −10 and
                    ' return gas 20 as an example. Adding Te gives a theoretical value of 10 with
                    ' suction at 20. Subtracting Te gives a theoretical value of 20 with suction
                    ' at 30. TeString is text and is converted to a number in these sums.
                    If strCC = "Y" Then
                        'PM-3401 logic is implemented for E & S both the units
                        If InputData.ConstSuperHeat = "Y" Then
                            dblTheoricalTevatpSuctionOrDischargePress = InputData.ReturnGasTemp + TeString
                            dblSuctionTemp = InputData.ReturnGasTemp
                        Else
                            dblTheoricalTevatpSuctionOrDischargePress = InputData.ReturnGasTemp
                            dblSuctionTemp = InputData.ReturnGasTemp - TeString
                        End If
                    Else
                        'PM-3401 logic is implemented for E & S both the units
                        If strCC = "RG" Then
                            dblTheoricalTevatpSuctionOrDischargePress = InputData.ReturnGasTemp
                            dblSuctionTemp = InputData.ReturnGasTemp - TeString
                        Else
                            dblTheoricalTevatpSuctionOrDischargePress = InputData.ReturnGasTemp + TeString
                            dblSuctionTemp = InputData.ReturnGasTemp
                        End If
                    End If

                    'Unit conversion for the CO2 discharge pressure sent to the performance dll
                    If CommonUtility.clsCommonUtility.Unit = EnumUnit.EnglishUnit Then
                        'Convert discharge pressure from gauge to absolute
                        If CommonUtility.clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
                            ' In English units a gauge reading is made absolute by adding 14.696,
                            ' so 1200 psig becomes 1214.696. Any other English pressure unit is
                            ' passed on as it is.
                            dblDischargePressAbs = GlobalPerfConditions.DischPress + 14.696 'contains pressure in absolute form
                        Else
                            dblDischargePressAbs = GlobalPerfConditions.DischPress
                        End If
                    Else
                        ' In the other unit system the discharge pressure goes through UnitConvert
                        ' as a pressure instead.
                        dblDischargePressAbs = UnitConversion.UnitConvert(GlobalPerfConditions.DischPress, UConversion.Pressure, 2)
                    End If

                    'Calling Performance dll wrapper function for tested capacity.
                    'dblSuctionTemp is used for the transcritical calculation for CO2.
                    ComputedCapacity = clsCommonUtility.objPerfDll.PerfVals_CO2(InputData.TestedVolts,
                                                                               InputData.Frequency,
                                                                               strRefType, InputData.Phase,
                                                                               InputData.ProdType,
                                                                               InputData.RG_File,
                                                                               InputData.SH_File,
                                                                               InputData.ConstSuperHeat,
                                                                               TeString, TcString,
                                                                               dblSuctionTemp,
                                                                               dblTheoricalTevatpSuctionOrDischargePress,
                                                                               GlobalPerfConditions.SubcoolingTemp,
                                                                               InputData.PowerCoeff,
                                                                               InputData.CurrentCoeff,
                                                                               InputData.MFCoeff,
                                                                               InputData.EvapSuperHeat,
                                                                               InputData.EnvString,
                                                                               InputData.RestrictEnvString,
                                                                               GlobalPerfConditions.IsTranscritical,
                                                                               dblDischargePressAbs,
                                                                               CommonUtility.clsCommonUtility.UseMetric, CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, True)
                Else

                    Dim blnIs407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)

                    ' The loaded product type is saved first. The Discus correction applies only
                    ' when the flag is set, the application starts with "L" and the type is
                    ' exactly "D". InputData.ProdType then stays "D_Correction" for the rest of
                    ' this call.
                    Dim originalProdType As String = InputData.ProdType
                    If clsCommonUtility.IsDiscusCorrection = True And InputData.Application.StartsWith("L") = True And InputData.ProdType = "D" Then
                        InputData.ProdType = "D_Correction"
                    End If

                    ' The model is set on the shared library object before PerfVals runs, and
                    ' PerfVals itself receives "" as its last argument.
                    clsCommonUtility.objPerfDll.Model = InputData.Model
                    'Calling Performance dll wrapper function for tested capacity.
                    ComputedCapacity = clsCommonUtility.objPerfDll.PerfVals(TeString, TcString,
                                                                              RefrigArray(1),
                                                                              InputData.ReturnGasTemp,
                                                                              InputData.Subcool,
                                                                              strCC, blnIs407C, InputData.MidDew,
                                                                              strRefType,
                                                                              InputData.Frequency,
                                                                              InputData.SC_File,
                                                                              InputData.RG_File,
                                                                              InputData.SH_File,
                                                                              InputData.ConstSuperHeat,
                                                                              InputData.CapacityCoeff,
                                                                              InputData.PowerCoeff,
                                                                              InputData.CurrentCoeff,
                                                                              InputData.MFCoeff,
                                                                              InputData.TestedVolts, InputData.Phase, InputData.ProdType,
                                                                              InputData.CFH, InputData.EnvString,
                                                                              InputData.RestrictEnvString,
                                                                              InputData.EnvRestrictNotes,
                                                                              CommonUtility.clsCommonUtility.UseMetric, InputData.EvapSuperHeat,
                                                                              CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputData.RoundingMethod, "")

                    ' With mechanical subcooling required and not on the mechanical tab, PerfVals
                    ' runs a second time using SubcoolWOMechSC. Fields 2 and 3 of that result are
                    ' stored in the class-level dblCap_WOMechSC and dblPow_WOMechSC.
                    ' ComputedCapacity is not changed.
                    If clsCommonUtility.IsMechSCRequired = True And Not clsCommonUtility.ISMechanicalTab Then

                        Dim afterChanges_PerfValues As String = clsCommonUtility.objPerfDll.PerfVals(TeString, TcString,
                                                                              RefrigArray(1),
                                                                              InputData.ReturnGasTemp, clsCommonUtility.SubcoolWOMechSC,
                                                                              strCC, blnIs407C, InputData.MidDew,
                                                                              strRefType,
                                                                              InputData.Frequency,
                                                                              InputData.SC_File,
                                                                              InputData.RG_File,
                                                                              InputData.SH_File,
                                                                              InputData.ConstSuperHeat,
                                                                              InputData.CapacityCoeff,
                                                                              InputData.PowerCoeff,
                                                                              InputData.CurrentCoeff,
                                                                              InputData.MFCoeff,
                                                                              InputData.TestedVolts, InputData.Phase, InputData.ProdType,
                                                                              InputData.CFH, InputData.EnvString,
                                                                              InputData.RestrictEnvString,
                                                                              InputData.EnvRestrictNotes,
                                                                              CommonUtility.clsCommonUtility.UseMetric, InputData.EvapSuperHeat,
                                                                              CommonUtility.clsCommonUtility.UUnitCapacity, CommonUtility.clsCommonUtility.UUnitMassFlow, InputData.RoundingMethod, "")

                        ' The second result must have at least four numeric fields. A non-numeric
                        ' field makes CDbl throw, and the call then returns Nothing through the
                        ' Catch.
                        dblCap_WOMechSC = CDbl(afterChanges_PerfValues.Split("|")(2))
                        dblPow_WOMechSC = CDbl(afterChanges_PerfValues.Split("|")(3))

                    End If

                End If

                ' Both the "tc" and the standard results are split here without extra slots,
                ' unlike the vapour-injection path.
                myResult = ComputedCapacity.Split("|")
            End If

            ' Callers get the split fields in the library's order.
            Return myResult

        Catch ex As Exception
            ' The error is logged, and the returned Nothing looks the same to callers as the
            ' Nothing from the error-voltage check.
            ErrorManager.clsErrorHandler.LogError(ex)
            Return Nothing
        End Try
    End Function

End Class
