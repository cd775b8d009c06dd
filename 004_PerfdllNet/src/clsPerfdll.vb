' Exposes refrigeration performance and refrigerant-property calculations to COM clients through
' one class. The class owns a template helper, a property helper and a calculation helper. Most
' public members pass their arguments unchanged to one of these helpers, so settings written
' through the properties stay in the shared calculation object and affect later calls. The
' property wrappers convert metric inputs to US units, call the property helper, and convert the
' results back when MetricUnits is True. SelectTemplate, SelectTemplateFromDB and TableHeaders
' build pipe-delimited descriptor strings. The dew-point and mid-point routines iterate on the
' bubble-point temperature that LiquidTemp leaves in BPT.
Imports System.Runtime.InteropServices

''' <summary>
''' ComClass publishes the class to COM under the three identifiers below, used as the class,
''' interface and events IDs. Registered COM clients bind to these exact values, so changing any of
''' them breaks existing bindings.
''' </summary>
<ComClass(clsPerfdll.ClassId, clsPerfdll.InterfaceId, clsPerfdll.EventsId), ComVisible(True)> Public Class clsPerfdll
    Public Const ClassId As String = "6bd5275a-989d-46b7-9bbd-c651f3de327f"
    Public Const InterfaceId As String = "3ac3ae32-57ea-4fe8-8f91-4b49e2ad26bc"
    Public Const EventsId As String = "3cb53956-4acc-4d8f-990c-620e5ba750ee"

    ''' <summary>
    ''' Each instance owns its own three helpers, and every wrapper below uses these same objects.
    ''' State set through one member, such as a refrigerant, a flag or BPT, is therefore seen by the
    ''' others on the same instance.
    ''' </summary>
    Private objclsTemplates As New clsTemplates()
    Private objclsRefrigProps As New clsRefrigProps()
    Private objclsCalculations As New clsCalculations()
    ''' <summary>
    ''' Unit switch read by every wrapper in the Public Common region and by E_P_Bubble, E_P_Dew and
    ''' SuperHeatVolume. When True, inputs are taken as metric and converted before the property
    ''' call, and results are converted back afterwards. It is False until MetricUnits is set.
    ''' </summary>
    Private blnMetricUnits As Boolean
#Region " Properties "
    ''' <summary>
    ''' Returns the bubble-point value last stored in the property helper. LiquidTemp and SubCooling
    ''' overwrite it on every call (in °C when metric), and the dew-point and mid-point routines
    ''' read it right after calling LiquidTemp.
    ''' </summary>
    Public ReadOnly Property BPT() As Double
        Get
            BPT = objclsRefrigProps.BPT
        End Get
    End Property

    Public Property MetricUnits() As Boolean
        Get
            MetricUnits = blnMetricUnits
        End Get
        Set(ByVal Value As Boolean)
            blnMetricUnits = Value
        End Set
    End Property
    ''' <summary>
    ''' These properties read and write fields of the shared calculation object directly. A value
    ''' set here stays in force for every later calculation call on this instance until it is
    ''' changed again.
    ''' </summary>
    Public Property IncludeDLT() As Boolean
        Get
            IncludeDLT = objclsCalculations.blnIncDLT
        End Get
        Set(ByVal Value As Boolean)
            objclsCalculations.blnIncDLT = Value
        End Set
    End Property
    Public Property ProdType() As String
        Get
            ProdType = objclsCalculations.ProdType
        End Get
        Set(ByVal Value As String)
            objclsCalculations.ProdType = Value
        End Set
    End Property
    Public Property AmbientTemp() As String
        Get
            AmbientTemp = objclsCalculations.AmbientTemp
        End Get
        Set(ByVal Value As String)
            objclsCalculations.AmbientTemp = Value
        End Set
    End Property
    Public Property AppCode() As String
        Get
            AppCode = objclsCalculations.AppCode
        End Get
        Set(ByVal Value As String)
            objclsCalculations.AppCode = Value
        End Set
    End Property
    Public Property Model() As String
        Get
            Model = objclsCalculations.Model
        End Get
        Set(ByVal Value As String)
            objclsCalculations.Model = Value
        End Set
    End Property

    ''' <summary>
    ''' Refrigerant constants are read straight from the property helper, with no conversion
    ''' whatever MetricUnits says.
    ''' </summary>
    Public ReadOnly Property CriticalTemp() As Double
        Get
            CriticalTemp = objclsRefrigProps.CriticalTemp
        End Get
    End Property
    Public ReadOnly Property CriticalPress() As Double
        Get
            CriticalPress = objclsRefrigProps.CriticalPress
        End Get
    End Property
    Public ReadOnly Property MolarMass() As Double
        Get
            MolarMass = objclsRefrigProps.MolarMass
        End Get
    End Property
    ''' <summary>
    ''' Like the properties above, ForceCalculate and UseNewSITEquation write straight into flags of
    ''' the calculation object. Nothing here resets them between calls.
    ''' </summary>
    Public Property ForceCalculate() As Boolean
        Get
            Return objclsCalculations.blnForceCalc
        End Get
        Set(ByVal value As Boolean)
            objclsCalculations.blnForceCalc = value
        End Set
    End Property

    Public Property UseNewSITEquation() As Boolean
        Get
            Return objclsCalculations.blnUseNewSITEquation
        End Get
        Set(ByVal value As Boolean)
            objclsCalculations.blnUseNewSITEquation = value
        End Set
    End Property
#End Region

#Region " Public Calculations"
    ''' <summary>
    ''' Has no As clause, so it returns an Object holding whatever TEER_ returns.
    ''' </summary>
    Function TEER(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double, ByVal myrefr As String)
        TEER = objclsCalculations.TEER_(Te, Tc, RG, SC, myrefr)
    End Function

    ''' <summary>
    ''' Passes a fixed 0 as the third argument of myRound; UnitType goes through unchanged.
    ''' </summary>
    Function COPRound(ByVal Value As Double, ByVal UnitType As Integer) As Double
        COPRound = objclsCalculations.myRound(Value, UnitType, 0)
    End Function

    ''' <summary>
    ''' The arrays are ByRef, so the calculation helper receives the caller's own array variables;
    ''' Number is passed unchanged.
    ''' </summary>
    Public Function CalcCoeff(ByRef EvapTemp() As Double, ByRef CondTemp() As Double, ByRef Value() As Double, ByVal Number As Long) As Double()
        CalcCoeff = objclsCalculations.CalcCoeff_(EvapTemp, CondTemp, Value, Number)
    End Function
    ''' <summary>
    ''' Forwards every parameter unchanged and in declaration order. Inside this method, ProdType is
    ''' the parameter, not the class property, so the ProdType setting in the calculation object is
    ''' not touched here.
    ''' </summary>
    Public Function RatingTable(ByVal Te As String, ByVal Tc As String, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal FirstHalf As String, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal cc0 As String, ByVal EconBaseRRNo As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal UseTemplate As String, Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "", Optional ByVal IsTranscritical As Boolean = False, Optional ByVal dblDischargePress As Double = 1305) As String
        RatingTable = objclsCalculations.RatingTable_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, FirstHalf, UseMetric, CapUnits, MFUnits, cc0, EconBaseRRNo, CondSC, TD, ESH, cmbAutoSC, chkEconomizer, UseTemplate, RoundingMethod, Model, IsTranscritical, dblDischargePress)
    End Function
    ''' <summary>
    ''' The PerfVals family are thin pass-throughs: each hands its arguments to the matching method
    ''' of the calculation object and returns that string. They differ only in their parameter
    ''' lists, for example RPM in the VSD forms and no UseTemplate in PerfValsG.
    ''' </summary>
    Public Function PerfVals(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String
        PerfVals = objclsCalculations.PerfVals_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, UseTemplate)
    End Function
    Public Function PerfVals_VSD(ByVal Te As Double, ByVal Tc As Double, ByVal RPM As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, _
                                 ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String
        PerfVals_VSD = objclsCalculations.PerfVals_VSD(Te, Tc, RPM, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, _
                            SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, UseTemplate)
    End Function
    Public Function PerfVals_NoEnvelope(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String
        PerfVals_NoEnvelope = objclsCalculations.PerfVals_NoEnvelope(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, UseTemplate)
    End Function
    Public Function PerfValsG(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0) As String
        PerfValsG = objclsCalculations.PerfValsG_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod)
    End Function

    ''' <summary>
    ''' Has no As clause, so it returns Object. EnvelopeRestrictionNotes is ByRef, so the caller's
    ''' variable itself is passed on to PerfVals_Vapor_.
    ''' </summary>
    Public Function PerfVals_Vapor(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByRef EnvelopeRestrictionNotes As String = "")
        PerfVals_Vapor = objclsCalculations.PerfVals_Vapor_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, SIT_c, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, _
                                        CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, EnvelopeRestrictionNotes)
    End Function
    ''' <summary>
    ''' Passes an empty string as the final argument after Model; PerfVals_Vapor1_VSD below does the
    ''' same.
    ''' </summary>
    Public Function PerfVals_Vapor1(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "")
        PerfVals_Vapor1 = objclsCalculations.PerfVals_Vapor1_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, SIT_c, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, _
                  CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, Model, "")
    End Function
    Public Function PerfVals_Vapor1_VSD(ByVal Te As Double, ByVal Tc As Double, ByVal RPM As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "")
        PerfVals_Vapor1_VSD = objclsCalculations.PerfVals_Vapor1_VSD(Te, Tc, RPM, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, SIT_c, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, _
                  CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, Model, "")
    End Function


    ''' <summary>
    ''' TestedVolts is a String here, unlike the other PerfVals forms. A fixed False is appended
    ''' after IsAuto, and with no As clause the result is returned as Object.
    ''' </summary>
    Public Function PerfVals_CO2(ByVal TestedVolts As String, ByVal Freq As Integer, ByVal UseVoltCode As String, ByVal phase As Integer, ByVal ProdType As String, ByVal dblRG_File As Double, ByVal dblSH_File As Double, ByVal ConstSH As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblSHTemp As Double, ByVal dblRGTemp As Double, ByVal dblSubcooling As Double, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal dblEvapSH As Double, ByVal strEnvString As String, ByVal RestrictEnvString As String, ByVal IsTranscritical As Boolean, ByVal dblDischargePress As Double, ByVal IsMetric As Boolean, ByVal strCapUnit As String, ByVal strMFUnit As String, Optional ByVal IsAuto As Boolean = False)
        PerfVals_CO2 = objclsCalculations.PerfVals_CO2_(TestedVolts, Freq, UseVoltCode, phase, ProdType, dblRG_File, dblSH_File, ConstSH, dblEvapTemp, dblCondTemp, dblSHTemp, dblRGTemp, dblSubcooling, ww, aa, mm, dblEvapSH, strEnvString, RestrictEnvString, IsTranscritical, dblDischargePress, IsMetric, strCapUnit, strMFUnit, IsAuto, False)
    End Function

    ''' <summary>
    ''' Builds a descriptor of the form "|field0|field1|field2|field3|" from the template array for
    ''' the application code, then appends the voltage entries as "value|" pieces. If the voltage
    ''' lookup reports -1, it returns "|0|0|0|0|" instead. ReportAttributeVoltCode gets the same
    ''' voltage entries appended to whatever it held on entry.
    ''' </summary>
    Public Function SelectTemplate(ByVal Application As String, ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Booster As String, ByVal DemCool As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal AllVoltages As String, ByVal Phase As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal UseVoltCode As String, Optional ByRef ReportAttributeVoltCode As String = "") As String
        Dim skipVoltages As Boolean
        Dim errorFound As Boolean
        Dim strPubRatingDefault As String
        Dim incorrectLength As Boolean
        Dim i As Integer
        Dim sTemplateCode As String = ""
        Dim ArrayTemplate() As String = Nothing
        Dim aryVoltageValues() As String = Nothing
        Dim strRefrigerant As String
        Dim strVoltageText As String = ""
        strVoltageText = "Null"

        'Unless the model is ZB**K5, ZF**KVE (MV or LT), RFT, RRT, AF or AR, use 407A refrigerant templates instead of 448A, 449A, 450A
        incorrectLength = False
        ' Keeps the caller's refrigerant, because Refrigerant may be replaced below. The saved
        ' value is needed to restore the template name, or the lookup refrigerant for RST models.
        strRefrigerant = Refrigerant
        ' For 448A, 449A and 450A, templates are looked up as 407A unless the model is one of the
        ' listed exceptions: ZB…K5, ZF…KVE with MV or LT, or names starting RFT, RRT, AF or AR.
        ' incorrectLength records the swap so that 407A in the template name can be replaced
        ' later. VB's And binds tighter than Or, which is what pairs each ZF…KVE test with its own
        ' application code.
        If Not (((Model.ToUpper.StartsWith("ZB") And InStr(1, Model, "K5") > 1) Or (Model.ToUpper.StartsWith("ZF") And InStr(3, Model, "KVE") > 1) And Application = "MV") Or (Model.ToUpper.StartsWith("ZF") And InStr(3, Model, "KVE") > 1) And Application = "LT" Or Model.ToUpper.StartsWith("RFT") Or Model.ToUpper.StartsWith("RRT") Or Model.ToUpper.StartsWith("AF") Or Model.ToUpper.StartsWith("AR")) And (Refrigerant.ToUpper = "448A" Or Refrigerant.ToUpper = "449A" Or Refrigerant.ToUpper = "450A") Then
            Refrigerant = "407A"
            incorrectLength = True
        End If

        'Added on 18 April 2019 for "RST" models
        If Model.ToUpper.StartsWith("RST") And (Application = "MD" Or Application = "MT") And (strRefrigerant.ToUpper = "448A" Or strRefrigerant.ToUpper = "449A") Then
            Refrigerant = strRefrigerant
            incorrectLength = False
        End If

        With objclsTemplates
            ' The comparison is lower-cased, so "TC", "Tc" or "tc" all take this branch. It uses a
            ' fixed descriptor and never calls a template sorter.
            If Application.ToLower = "tc" Then
                strPubRatingDefault = "|TC_744_Discus|R-744|Semi-Hermetic |Null|"

                If Not skipVoltages Then
                    aryVoltageValues = .ModelBoxVoltageValues(AllVoltages, Phase, ProdType, TestedVolts, Frequency, Model, UseVoltCode)
                End If

                ' Element 0 holds the count n of voltage entries, or -1 when no voltage matches. A
                ' -1 sends control to RefrigerantReturn, which produces the all-zero descriptor.
                If CDbl(aryVoltageValues(0)) = -1 Then
                    GoTo RefrigerantReturn
                Else
                    ' Appends indices 0 to 2n+1, that is, the count itself followed by 2n+1
                    ' further entries. For example, n = 2 appends six values. The string element
                    ' is converted implicitly for this arithmetic.
                    For i = 0 To 2 * aryVoltageValues(0) + 1
                        strPubRatingDefault &= aryVoltageValues(i) & "|"
                        ReportAttributeVoltCode &= aryVoltageValues(i) & "|"
                    Next
                    GoTo strRetVal
                End If
            End If

            ' Trim is applied here but not in the TC test above. Matching is exact and
            ' case-sensitive, so any lower-case code other than tc falls to Case Else.
            Select Case Trim(Application)
                Case "AC", "AB", "AH", "AL", "AS", "A6", "A3", "A5", "A2", "A7", "AO", "AP", "AE", "AV", "A4", "WC", "W4"
                    ArrayTemplate = .AC_Sort(ProdType, Refrigerant, Model, Application)
                Case "AI"
                    ArrayTemplate = .AI_Sort(ProdType, Refrigerant)
                Case "HT", "H5", "H3", "H7", "HV", "HG", "HD", "HW"
                    ArrayTemplate = .HT_Sort(ProdType, Refrigerant, Model, Application)
                Case "LL"
                    ArrayTemplate = .LL_Sort(ProdType, Refrigerant, Model)
                Case "LT", "BS", "LD", "LA", "LS"
                    ArrayTemplate = .LT_Sort(ProdType, Refrigerant, Booster, DemCool, Model, TwoStgwSC, TwoStg, Application)
                Case "ML"
                    ArrayTemplate = .ML_Sort(ProdType, Refrigerant, Model)
                Case "MT", "MV", "MM", "MD"
                    ArrayTemplate = .MT_Sort(ProdType, Refrigerant, Model, Application)
                Case "M5"
                    ArrayTemplate = .M5_Sort(ProdType, Refrigerant, Model)
                Case "EM", "EA"
                    ArrayTemplate = .EM_Sort(ProdType, Refrigerant, Model)
                Case "XL"
                    ArrayTemplate = .XL_Sort(ProdType, Refrigerant, TwoStgwSC, TwoStg, Model)
                Case "MC"
                    ArrayTemplate = .MC_Sort(ProdType, Refrigerant)
                Case "LC"
                    ArrayTemplate = .LC_Sort(ProdType, Refrigerant)
                Case "CY"
                    ArrayTemplate = .CY_Sort(ProdType, Refrigerant)
                Case "LV", "LM"
                    ArrayTemplate = .LV_Sort(ProdType, Refrigerant, Application, Model)
                Case "HP", "HI", "HE", "HA", "HB", "HC", "HH"
                    ArrayTemplate = .HP_Sort(ProdType, Refrigerant, Model, Application)
                Case "X2", "X3"
                    ArrayTemplate = .X2_Sort(ProdType, Refrigerant, Application)
                Case "O4", "O5"
                    ArrayTemplate = .OX_Sort(ProdType, Refrigerant, Booster, DemCool, Model, TwoStgwSC, TwoStg)
                Case "CA"
                    ArrayTemplate = (.CA_Sort(ProdType, Refrigerant, Model, TwoStgwSC))
                Case "CL"
                    ArrayTemplate = (.CL_Sort(ProdType, Refrigerant, Model, TwoStgwSC))
                Case "CM"
                    ArrayTemplate = (.CM_Sort(ProdType, Refrigerant, Model, TwoStgwSC))
                Case "V1", "V2", "V3", "V4", "V5"
                    ArrayTemplate = .VX_Sort(ProdType, Refrigerant, Model, Application)
                ' Reached only when Application is TC padded with spaces, because an unpadded tc
                ' in any case has already left through the branch above.
                Case "TC"
                    GoTo AfterTemplate
                Case "HL"
                    ArrayTemplate = .HL_Sort(ProdType, Refrigerant, Model, Application)
                Case "HR"
                    ArrayTemplate = .HR_Sort(ProdType, Refrigerant, Model, Application)
                ' With errorFound still at its default False, any unlisted code takes the array
                ' returned by myErrorFunction. The descriptor is then built from it like any
                ' other.
                Case Else
                    If errorFound Then
                        GoTo strReturn
                    Else
                        ArrayTemplate = .myErrorFunction
                    End If
            End Select
AfterTemplate:
            ' For every code except tc, the voltage entries are fetched here, after the template
            ' array is chosen.
            If Not skipVoltages Then
                aryVoltageValues = .ModelBoxVoltageValues(AllVoltages, Phase, ProdType, TestedVolts, Frequency, Model, UseVoltCode)
            End If

            'we only want to set the Template name if the refrigerant has a reason to set this, otherwise we keep on thinking it is a 407A.
            If incorrectLength And Not ArrayTemplate(1) Is Nothing Then
                ArrayTemplate(1) = ArrayTemplate(1).Replace("407A", strRefrigerant)
            End If

            ' An empty fourth element is written as the literal Null, so that field of the
            ' descriptor is never blank.
            If ArrayTemplate(3) = "" Then
                strPubRatingDefault = "|" & ArrayTemplate(0) & "|" & ArrayTemplate(1) & "|" & ArrayTemplate(2) & "|Null|"
            Else
                strPubRatingDefault = "|" & ArrayTemplate(0) & "|" & ArrayTemplate(1) & "|" & ArrayTemplate(2) & "|" & ArrayTemplate(3) & "|"
            End If


            ' Unlike the tc branch, a -1 here throws away the template already found. Control
            ' falls through to RefrigerantReturn and the result becomes the all-zero descriptor.
            If CDbl(aryVoltageValues(0)) = -1 Then
            Else
                For i = 0 To 2 * aryVoltageValues(0) + 1
                    strPubRatingDefault &= aryVoltageValues(i) & "|"
                    ReportAttributeVoltCode &= aryVoltageValues(i) & "|"
                Next
                With objclsTemplates
                End With
                GoTo strRetVal
            End If
        End With

' Shared failure exit. It clears ReportAttributeVoltCode, including anything the caller passed in,
' and sets "|0|0|0|0|". The strRetVal and strReturn labels skip these two lines.
RefrigerantReturn:
        ReportAttributeVoltCode = ""
        strPubRatingDefault = "|0|0|0|0|"
strRetVal:
strReturn:
        SelectTemplate = strPubRatingDefault
    End Function

    ''' <summary>
    ''' Maps a bare refrigerant number to its class label by exact, case-sensitive match. Anything
    ''' unlisted, including forms such as "134a" or "R-404A", gets HFC. The Catch returns an empty
    ''' string, which SelectTemplateFromDB treats as a cue to use HFC.
    ''' </summary>
    Public Function SelectRefType(ByVal Refrigerant As String) As String
        Try
            Select Case Refrigerant
                Case "12", "502"
                    SelectRefType = "CFC"
                Case "134A", "32", "404A", "407A", "407C", "407F", "407H", "410A", "417A", "507"
                    SelectRefType = "HFC"
                Case "22"
                    SelectRefType = "HCFC"
                Case "290"
                    SelectRefType = "HC"
                Case "448A", "449A", "450A", "513A"
                    SelectRefType = "HFO"
                Case "704"
                    SelectRefType = "He"
                Case "717"
                    SelectRefType = "NH3"
                Case "744"
                    SelectRefType = "R"
                Case Else
                    SelectRefType = "HFC"
            End Select
        Catch ex As Exception
            SelectRefType = ""
        End Try
    End Function

    ''' <summary>
    ''' Uses SelectTemplate only for its voltage data. The template name comes from the Template
    ''' argument, the refrigerant label from SelectRefType, and the product label from ProdType.
    ''' Returns "|0|0|0|0|" when Template is Nothing, empty or "0", or when anything throws.
    ''' </summary>
    Public Function SelectTemplateFromDB(ByVal Application As String, ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Booster As String, ByVal DemCool As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal AllVoltages As String, ByVal Phase As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal UseVoltCode As String, ByVal Template As String) As String
        Dim sTemplateName As String = String.Empty
        Dim sRefType As String = String.Empty
        Dim sRefTypeName As String = String.Empty
        Dim sVolts As String = String.Empty
        Dim sFind As String = ""
        Dim sTemplate As String
        Dim sTemplateList() As String

        Try
            ' The last three characters of Model are used as the voltage code, and sFind collects
            ' the voltage entries through SelectTemplate's ByRef parameter. A Model shorter than
            ' three characters makes Substring throw, and the Catch turns that into the all-zero
            ' result.
            sTemplate = SelectTemplate(Application, ProdType, Refrigerant, Model, Booster, DemCool, TwoStgwSC, TwoStg, AllVoltages, Phase, TestedVolts, Frequency, Model.Substring(Model.Length - 3), sFind)
            ' The descriptor starts with a separator, so element 0 of the split is empty. Element
            ' 4 is therefore SelectTemplate's fourth field: the template's fourth value, Null, or
            ' the 0 of the all-zero result.
            sTemplateList = sTemplate.Split("|"c)
            If Template IsNot Nothing Then
                If Not Template = "" And Not Template = "0" Then
                    sTemplateName = Template
                    sVolts = sTemplateList(4)
                    ' Each product-type letter selects a fixed display name. Unlisted letters
                    ' share the name used for C and Z.
                    Select Case ProdType 'Assign Refrigerant Type Value
                        Case "A"
                            sRefTypeName = "DORVINO®"
                        Case "B"
                            sRefTypeName = "SCREW COMPRESSOR"
                        Case "C"
                            sRefTypeName = "VALRERIX SCROLL®"
                        Case "D"
                            sRefTypeName = "DISCUS® COMPRESSOR"
                        Case "H"
                            sRefTypeName = "DORVINO®"
                        Case "S"
                            sRefTypeName = "RENVEDEX®"
                        Case "V"
                            sRefTypeName = "VALTEMEX®"
                        Case "Z"
                            sRefTypeName = "VALRERIX SCROLL®"
                        Case Else
                            sRefTypeName = "VALRERIX SCROLL®"
                    End Select

                    ' For product type S, a model containing 4mtl or 4msl in any case overrides
                    ' the name chosen above.
                    If ProdType = "S" And (Model.ToLower.Contains("4mtl") Or Model.ToLower.Contains("4msl")) Then sRefTypeName = "VALRERIX™"
                    ' SelectRefType is called twice with the same argument. For example, "404A"
                    ' gives "HFC-404A" and "744" gives "R-744", and an empty label falls back to
                    ' the HFC prefix.
                    If Not SelectRefType(Refrigerant) = "" Then
                        sRefType = SelectRefType(Refrigerant) & "-" & Refrigerant
                    Else
                        sRefType = "HFC" & "-" & Refrigerant
                    End If

                    If sVolts = "" Then
                        SelectTemplateFromDB = "|" & sTemplateName & "|" & sRefType & "|" & sRefTypeName & "|Null|"
                    Else ' sVolts <> Null
                        SelectTemplateFromDB = "|" & sTemplateName & "|" & sRefType & "|" & sRefTypeName & "|" & sVolts & "|"
                    End If
                    ' sFind is appended after the closing separator, so the voltage entries follow
                    ' directly in the same "value|" form that SelectTemplate produced.
                    SelectTemplateFromDB &= sFind
                Else
                    SelectTemplateFromDB = "|0|0|0|0|"
                End If
            Else
                SelectTemplateFromDB = "|0|0|0|0|"
            End If
        Catch ex As Exception
            sFind = ""
            SelectTemplateFromDB = "|0|0|0|0|"
        End Try
    End Function

    Function DetermineVoltageValue(ByVal Volts As String, ByVal Hertz As String, ByVal Phase As String, ByVal ProdType As String) As String
        DetermineVoltageValue = objclsTemplates.DetermineVoltageValue_(Volts, Hertz, Phase, ProdType)
    End Function

    ''' <summary>
    ''' A zero amp factor from the calculation object is replaced by 1, so callers that divide by
    ''' this wrapper's result never divide by zero. The ByRef Long arguments are handed on as they
    ''' are.
    ''' </summary>
    Function DetermineAmpFactor(ByRef TestedVoltage As Long, ByRef Freq As Long, ByRef VoltageCode As String, ByVal Phase As Integer, ByVal ProdType As String) As Double
        DetermineAmpFactor = objclsCalculations.DetermineAmpFactor_(TestedVoltage, Freq, VoltageCode, Phase, ProdType)
        If DetermineAmpFactor = 0 Then DetermineAmpFactor = 1
    End Function
    ''' <summary>
    ''' Forwards the evaporating and condensing temperatures, restriction flag and envelope text to
    ''' the template helper and returns its flag value unchanged.
    ''' </summary>
    Public Function outsideEnv(ByVal Te As Double, ByVal Tc As Double, ByVal EnvRestrictFlag As Single, ByVal EnvString As String) As Single
        outsideEnv = objclsTemplates.outsideEnv_(Te, Tc, EnvRestrictFlag, EnvString)
    End Function
#End Region

#Region " Public Common "
    ''' <summary>
    ''' Shows the pattern every wrapper in this region follows. In metric mode the pressure goes
    ''' through PAtoPSI and is then scaled by 100,000, the same factor P_Bubble_ and P_Dew_ divide
    ''' their metric results by. The property call itself always works in US units, and the
    ''' temperature result is converted from °F to °C.
    ''' </summary>
    Public Function T_Dew_(ByVal refr As String, ByVal P As Double) As Double
        If blnMetricUnits Then
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        T_Dew_ = objclsRefrigProps.T_Dew(refr, P)
        If blnMetricUnits Then
            T_Dew_ = objclsRefrigProps.Cnvrt(T_Dew_, "FtoC")
        End If
    End Function
    ''' <summary>
    ''' Only the temperature input needs conversion. The pressure result goes through PSItoPA and is
    ''' then divided by 100,000, mirroring the scaling applied to pressure inputs elsewhere.
    ''' </summary>
    Public Function P_Bubble_(ByVal refr As String, ByVal T As Double) As Double

        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
        End If
        P_Bubble_ = objclsRefrigProps.P_Bubble(refr, T)
        If blnMetricUnits Then
            P_Bubble_ = objclsRefrigProps.Cnvrt(P_Bubble_, "PSItoPA")
            P_Bubble_ = P_Bubble_ / 100000
        End If
    End Function
    ''' <summary>
    ''' Both state inputs are converted before the call, and the entropy result is converted from
    ''' BTULBR to KJKGK.
    ''' </summary>
    Public Function Entropy_V_(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        Entropy_V_ = objclsRefrigProps.Entropy_V(refr, T, P)
        If blnMetricUnits Then
            Entropy_V_ = objclsRefrigProps.Cnvrt(Entropy_V_, "BTULBRtoKJKGK")
        End If
    End Function
    ''' <summary>
    ''' Entropy is an input here, so it is converted to US units along with the pressure before the
    ''' call.
    ''' </summary>
    Public Function T_ps_(ByVal refr As String, ByVal P As Double, ByVal S As Double) As Double
        If blnMetricUnits Then
            S = objclsRefrigProps.Cnvrt(S, "KJKGKtoBTULBR")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        T_ps_ = objclsRefrigProps.T_ps(refr, P, S)
        If blnMetricUnits Then
            T_ps_ = objclsRefrigProps.Cnvrt(T_ps_, "FtoC")
        End If
    End Function
    ''' <summary>
    ''' Only the temperature is converted on the way in; the liquid volume result goes from CUFTLB
    ''' to M3KG.
    ''' </summary>
    Public Function V_Liq_(ByVal refr As String, ByVal T As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
        End If
        V_Liq_ = objclsRefrigProps.V_Liq(refr, T)
        If blnMetricUnits Then
            V_Liq_ = objclsRefrigProps.Cnvrt(V_Liq_, "CUFTLBtoM3KG")
        End If
    End Function
    ''' <summary>
    ''' Follows the same pattern as T_Dew_, but returns the bubble-point temperature instead.
    ''' </summary>
    Public Function T_Bubble_(ByVal refr As String, ByVal P As Double) As Double
        If blnMetricUnits Then
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        T_Bubble_ = objclsRefrigProps.T_Bubble(refr, P)
        If blnMetricUnits Then
            T_Bubble_ = objclsRefrigProps.Cnvrt(T_Bubble_, "FtoC")
        End If
    End Function
    Public Function Enthalpy_L_(ByVal refr As String, ByVal T As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
        End If
        Enthalpy_L_ = objclsRefrigProps.Enthalpy_L(refr, T)
        If blnMetricUnits Then
            Enthalpy_L_ = objclsRefrigProps.Cnvrt(Enthalpy_L_, "BTULBtoKJKG")
        End If
    End Function
    ''' <summary>
    ''' Only T is converted in metric mode; P is passed unchanged in both unit modes. The enthalpy
    ''' result is converted back like the other enthalpy wrappers.
    ''' </summary>
    Public Function Enthalpy_SystemReport(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
        End If
        Enthalpy_SystemReport = objclsRefrigProps.Enthalpy_SystemReport(refr, T, P)
        If blnMetricUnits Then
            Enthalpy_SystemReport = objclsRefrigProps.Cnvrt(Enthalpy_SystemReport, "BTULBtoKJKG")
        End If
    End Function
    ''' <summary>
    ''' This overload takes a pressure and converts both inputs. The overload below takes
    ''' temperature only.
    ''' </summary>
    Public Function Enthalpy_V_(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        Enthalpy_V_ = objclsRefrigProps.Enthalpy_V(refr, T, P)
        If blnMetricUnits Then
            Enthalpy_V_ = objclsRefrigProps.Cnvrt(Enthalpy_V_, "BTULBtoKJKG")
        End If
    End Function
    Public Function Enthalpy_V_(ByVal refr As String, ByVal T As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
        End If
        Enthalpy_V_ = objclsRefrigProps.Enthalpy_V(refr, T)
        If blnMetricUnits Then
            Enthalpy_V_ = objclsRefrigProps.Cnvrt(Enthalpy_V_, "BTULBtoKJKG")
        End If
    End Function
    ''' <summary>
    ''' Both inputs are converted; the vapor volume result goes from CUFTLB to M3KG, as in V_Liq_.
    ''' </summary>
    Public Function Vapor_Vol_(ByVal refr As String, ByVal T As Double, ByVal P As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        Vapor_Vol_ = objclsRefrigProps.Vapor_Vol(refr, T, P)
        If blnMetricUnits Then
            Vapor_Vol_ = objclsRefrigProps.Cnvrt(Vapor_Vol_, "CUFTLBtoM3KG")
        End If
    End Function
    ''' <summary>
    ''' The inverse of T_Dew_: temperature goes in, and a pressure comes out scaled the same way as
    ''' in P_Bubble_.
    ''' </summary>
    Public Function P_Dew_(ByVal refr As String, ByVal T As Double) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
        End If
        P_Dew_ = objclsRefrigProps.P_Dew(refr, T)
        If blnMetricUnits Then
            P_Dew_ = objclsRefrigProps.Cnvrt(P_Dew_, "PSItoPA")
            P_Dew_ = P_Dew_ / 100000
        End If
    End Function
    ''' <summary>
    ''' SpecificHeat_pe is called only for its side effect of setting the helper's Quality value,
    ''' which is read next. Its return value is discarded, and the quality is returned without unit
    ''' conversion.
    ''' </summary>
    Public Function Quality(ByVal P As Double, ByVal E As Double, ByVal refr As String) As Double
        If blnMetricUnits Then
            E = objclsRefrigProps.Cnvrt(E, "KJKGtoBTULB")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        objclsRefrigProps.SpecificHeat_pe(P, E, refr)
        Quality = objclsRefrigProps.Quality
    End Function
    ''' <summary>
    ''' E_tp and S_tp take their arguments in the order temperature, pressure, refrigerant, unlike
    ''' the refrigerant-first wrappers above.
    ''' </summary>
    Public Function E_tp(ByVal T As Double, ByVal P As Double, ByVal refr As String) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        E_tp = objclsRefrigProps.E_tp(T, P, refr)
        If blnMetricUnits Then
            E_tp = objclsRefrigProps.Cnvrt(E_tp, "BTULBtoKJKG")
        End If
    End Function
    Public Function S_tp(ByVal T As Double, ByVal P As Double, ByVal refr As String) As Double
        If blnMetricUnits Then
            T = objclsRefrigProps.Cnvrt(T, "CtoF")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        S_tp = objclsRefrigProps.S_tp(T, P, refr)
        If blnMetricUnits Then
            S_tp = objclsRefrigProps.Cnvrt(S_tp, "BTULBRtoKJKGK")
        End If
    End Function
    ''' <summary>
    ''' SpecificHeat is ByRef and is filled by the helper. In metric mode it is scaled by the same
    ''' 408.374 factor SpecificHeat_pe uses, after the temperature is converted to °C.
    ''' </summary>
    Public Function T_pe(ByVal P As Double, ByVal E As Double, ByVal refr As String, Optional ByRef SpecificHeat As Double = 0) As Double
        If blnMetricUnits Then
            E = objclsRefrigProps.Cnvrt(E, "KJKGtoBTULB")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        T_pe = objclsRefrigProps.T_pe(P, E, refr, SpecificHeat)
        If blnMetricUnits Then
            T_pe = objclsRefrigProps.Cnvrt(T_pe, "FtoC")
            SpecificHeat = SpecificHeat * 408.374
        End If
    End Function
    ''' <summary>
    ''' The specific heat result gets the 408.374 scaling in metric mode rather than a named Cnvrt
    ''' conversion.
    ''' </summary>
    Public Function SpecificHeat_pe(ByVal P As Double, ByVal E As Double, ByVal refr As String) As Double
        If blnMetricUnits Then
            E = objclsRefrigProps.Cnvrt(E, "KJKGtoBTULB")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        SpecificHeat_pe = objclsRefrigProps.SpecificHeat_pe(P, E, refr)
        If blnMetricUnits Then
            SpecificHeat_pe = SpecificHeat_pe * 408.374
        End If
    End Function
    ''' <summary>
    ''' E, S and D are outputs filled by the helper and converted afterwards in metric mode.
    ''' Whatever they hold on entry is passed to the helper without conversion.
    ''' </summary>
    Public Sub ThermalQty(ByVal refr As String, ByVal P As Double, ByVal PHASE As Integer, ByRef E As Double, ByRef S As Double, ByRef D As Double)
        If blnMetricUnits Then
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        objclsRefrigProps.ThermalQty(refr, P, PHASE, E, S, D)
        If blnMetricUnits Then
            E = objclsRefrigProps.Cnvrt(E, "BTULBtoKJKG")
            S = objclsRefrigProps.Cnvrt(S, "BTULBRtoKJKGK")
            D = objclsRefrigProps.Cnvrt(D, "M3KGtoCUFTLB")
        End If
    End Sub
    ''' <summary>
    ''' Entropy and pressure inputs are converted to US units; the enthalpy result is converted back
    ''' to KJKG.
    ''' </summary>
    Public Function E_ps(ByVal P As Double, ByVal S As Double, ByVal refr As String) As Double
        If blnMetricUnits Then
            S = objclsRefrigProps.Cnvrt(S, "KJKGKtoBTULBR")
            P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
            P = P * 100 * 1000
        End If
        E_ps = objclsRefrigProps.E_ps(P, S, refr)
        If blnMetricUnits Then
            E_ps = objclsRefrigProps.Cnvrt(E_ps, "BTULBtoKJKG")
        End If
    End Function
    ''' <summary>
    ''' Returns the liquid temperature as text with one decimal: the bubble-point temperature at
    ''' condensing dew temperature CT, minus subcooling SC. For example, a 95.0 bubble point with SC
    ''' 10 gives "85.0". As a side effect it stores the bubble point in BPT, in caller units, and
    ''' the dew-point and mid-point routines rely on that value.
    ''' </summary>
    Public Function LiquidTemp(ByVal CT As Double, ByVal ET As Double, ByVal SC As Double, ByVal Ref As String) As String
        ' SC is subtracted in caller units and ET is not read. Any exception is swallowed, and the
        ' function then returns Nothing because no value has been assigned.
        Try
            If blnMetricUnits Then
                ' For refrigerants containing 744, BPT is first set to CT, and "0.0" is returned
                ' once CT reaches the threshold; BPT then equals CT and no property call is made.
                ' The metric and US thresholds are the same temperature, since 30.98 × 1.8 + 32 ≈
                ' 87.76.
                If Ref.Contains("744") Then
                    objclsRefrigProps.BPT = CT
                    If CT >= 30.98 Then

                        LiquidTemp = "0.0"
                        Exit Function
                    Else
                        CT = objclsRefrigProps.Cnvrt(CT, "CtoF")
                    End If
                Else
                    CT = objclsRefrigProps.Cnvrt(CT, "CtoF")
                End If
            Else
                If Ref.Contains("744") Then
                    objclsRefrigProps.BPT = CT
                    If CT >= 87.76 Then
                        LiquidTemp = "0.0"
                        Exit Function
                    End If
                End If
            End If

            Dim TcBubble, TLiquid, TcDew As Double
            ' TcDew holds a pressure despite its name: the dew pressure at CT. T_Bubble then gives
            ' the bubble temperature at that same pressure. These calls go to the helper directly
            ' and always work in °F, which is why CT was converted above.
            TcDew = objclsRefrigProps.P_Dew(Ref, CT)
            TcBubble = objclsRefrigProps.T_Bubble(Ref, TcDew)
            ' In metric mode the bubble point is converted to °C and stored in BPT before SC is
            ' subtracted, so SC must be given in K.
            If blnMetricUnits Then
                objclsRefrigProps.BPT = objclsRefrigProps.Cnvrt(TcBubble, "FtoC")
                TcBubble = objclsRefrigProps.BPT
            Else
                objclsRefrigProps.BPT = TcBubble
            End If
            TLiquid = TcBubble - SC

            'REQ 6011 CO2 - Liquid Temp calculation is not displaying in the report
            LiquidTemp = Format$(Convert.ToDouble(TLiquid), "0.0")
        Catch ex As Exception

        End Try
    End Function


    ''' <summary>
    ''' The inverse of LiquidTemp: the bubble-point temperature at CT minus the liquid temperature
    ''' LT. For example, a 95.0 bubble point with LT 85 gives "10.0". Only CT is converted in metric
    ''' mode, and the bubble point is converted back before the subtraction, so LT stays in caller
    ''' units. BPT is updated as in LiquidTemp, there is no 744 threshold check, and ET is not read.
    ''' </summary>
    Public Function SubCooling(ByVal CT As Double, ByVal ET As Double, ByVal LT As Double, ByVal Ref As String) As String
        ' An exception is swallowed here too, and the function returns Nothing.
        Try
            If blnMetricUnits Then
                CT = objclsRefrigProps.Cnvrt(CT, "CtoF")
            End If
            Dim TcBubble, dblSubcooling, TcDew As Double
            TcDew = objclsRefrigProps.P_Dew(Ref, CT)
            TcBubble = objclsRefrigProps.T_Bubble(Ref, TcDew)
            If blnMetricUnits Then
                objclsRefrigProps.BPT = objclsRefrigProps.Cnvrt(TcBubble, "FtoC")
                TcBubble = objclsRefrigProps.BPT
            Else
                objclsRefrigProps.BPT = TcBubble
            End If

            dblSubcooling = TcBubble - LT

            'REQ 6011 CO2 - SC value is not displaying in the report
            SubCooling = Format$(Convert.ToDouble(dblSubcooling), "0.0")
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region " Not Called Externally "
    ''' <summary>
    ''' Passes only the pressure to the helper, with no refrigerant argument. In metric mode the
    ''' enthalpy result is converted to KJKG, and an exception leaves the Double default of 0.
    ''' </summary>
    Public Function E_P_Bubble(ByVal P As Double) As Double
        Try

            If blnMetricUnits Then
                P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
                P = P * 100 * 1000
            End If
            E_P_Bubble = objclsRefrigProps.E_P_Bubble_(P)

            If blnMetricUnits Then
                E_P_Bubble = objclsRefrigProps.Cnvrt(E_P_Bubble, "BTULBtoKJKG")
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same shape as E_P_Bubble, but reads the dew-side enthalpy; on exception it also returns 0.
    ''' </summary>
    Public Function E_P_Dew(ByVal P As Double) As Double
        Try

            If blnMetricUnits Then
                P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
                P = P * 100 * 1000
            End If

            E_P_Dew = objclsRefrigProps.E_P_Dew_(P)

            If blnMetricUnits Then
                E_P_Dew = objclsRefrigProps.Cnvrt(E_P_Dew, "BTULBtoKJKG")
            End If
        Catch ex As Exception

        End Try
    End Function
#End Region

#Region " Unused "
    ''' <summary>
    ''' Inputs are converted in metric mode and an empty refrigerant name is passed on. The volume
    ''' comes back exactly as the helper returns it, and an exception yields 0.
    ''' </summary>
    Public Function SuperHeatVolume(ByVal T As Double, ByVal P As Double) As Double
        Try
            If blnMetricUnits Then
                T = objclsRefrigProps.Cnvrt(T, "CtoF")
                P = objclsRefrigProps.Cnvrt(P, "PAtoPSI")
                P = P * 100 * 1000
            End If

            SuperHeatVolume = objclsRefrigProps.Vapor_Vol("", T, P)
            If blnMetricUnits Then
            End If
        Catch ex As Exception

        End Try
    End Function
#End Region

#Region " Functions that don't call GREFPROP "
    ''' <summary>
    ''' blnDefault starts False and is handed to InitializeRefProp10. The function returns whatever
    ''' value blnDefault holds afterwards.
    ''' </summary>
    Function InitializeRefProps() As Boolean
        Dim blnDefault As Boolean = False
        objclsRefrigProps.InitializeRefProp10(blnDefault)
        InitializeRefProps = blnDefault
    End Function
    ''' <summary>
    ''' Blank or whitespace-only names are ignored. Hyphens are stripped before the name is passed
    ''' on, so "R-404A" arrives as "R404A".
    ''' </summary>
    Public Sub SetRefrigerant(ByVal RefrigerantName As String)
        If RefrigerantName.Trim.Length = 0 Then Exit Sub
        If (RefrigerantName.Contains("-")) Then RefrigerantName = (RefrigerantName.Replace("-", ""))
        objclsRefrigProps.SetRefrigerant10(RefrigerantName, False)
    End Sub
    ''' <summary>
    ''' Forwards every argument, including the optional CFH, ProdType and RoundingMethod. cc and ww
    ''' are the caller's own arrays because they are passed ByRef.
    ''' </summary>
    Public Function CalcCustCapE(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, Optional CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()
        CalcCustCapE = objclsCalculations.CalcCustCap_E(myrefr, myTe, myTc, myRG, mySC, mychkUseDefaults, myConvMid_Dew, myUseVoltCode, myFreq, mySC_File, myRG_File, cc, ww, UseMetric, CapUnits, MFUnits, CFH, ProdType, RoundingMethod)
    End Function
    ''' <summary>
    ''' Passes fixed values 0, "" and 0 in place of CFH, ProdType and RoundingMethod, so whatever is
    ''' supplied for those optionals has no effect on the call.
    ''' </summary>
    Public Function CalcCustCap(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByVal cc As String, ByVal ww As String, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal myUsefulSH As Double, ByVal Pc As Double, ByVal Ps As Double, ByVal hNewRG As Double, ByVal hNewSC As Double, ByVal vNewRG As Double, Optional CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As String
        CalcCustCap = objclsCalculations.CalcCustCap_(myrefr, myTe, myTc, myRG, mySC, mychkUseDefaults, myConvMid_Dew, myUseVoltCode, myFreq, mySC_File, myRG_File, cc, ww, UseMetric, CapUnits, MFUnits, myUsefulSH, Pc, Ps, hNewRG, hNewSC, vNewRG, 0, "", 0)
    End Function
    ''' <summary>
    ''' Builds a 13-field pipe-delimited report header from the rating settings. The first field is
    ''' the model number, followed by conditions, units, captions and notes. Metric and US units get
    ''' separate label sets, and several application codes switch to a liquid-temperature layout.
    ''' </summary>
    Public Function TableHeaders(ByVal ModelNo As String, ByVal refr As String, ByVal Defaults As String, ByVal myApplication As String, ByVal MidDewFlag As String, ByVal ConstSH As String, ByVal UseVoltCode As String, ByVal VoltageText As String, ByVal PubPerfNo As String, ByVal SC As Double, ByVal SC_File As Double, ByVal RGSH As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConvMid_Dew As Boolean, ByVal AmbTemp As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal EnvelopeRestrictionNotes As String, ByVal TwoStgwSC As String, ByVal chkEconomizer As Single, ByVal Booster As String, ByVal GetRatingTableHeader4 As String, ByVal Line1 As String, ByVal Accuracy As Single, ByVal Freq As Integer, ByVal Phase As Integer, ByVal ProdType As String, Optional ByVal TestedVolts As Double = 0) As String
        Dim out, out2, OutEnv, OutEnv2, OutEnv3, amps, TestedAmps, RatingValues, VoltsLine, ModelNumber, PubPerfNumber As String
        Dim EnvFlag As Single
        Dim Amp_Value As Double

        ' EnvFlag is 1 exactly when restriction notes were supplied; it later decides whether
        ' those notes or the word Null fill the notes field.
        If IsNothing(EnvelopeRestrictionNotes) Or (EnvelopeRestrictionNotes = "") Then
            EnvFlag = 0
        Else
            EnvFlag = 1
        End If

        ' RG_File is an absolute temperature and goes through FtoC. SH_File and SC_File are
        ' differences, so they are only scaled by 5/9; for example, SC_File 10 becomes 5.6. All
        ' three are rounded to one decimal for display.
        If UseMetric = True Then
            RG_File = System.Math.Round(objclsRefrigProps.Cnvrt(RG_File, "FtoC"), 1)
            SH_File = System.Math.Round(SH_File * 5 / 9, 1)
            SC_File = System.Math.Round(SC_File * 5 / 9, 1)
        End If

        ' With Defaults Y, the file subcooling replaces SC, so every later SC label shows the file
        ' value.
        If Defaults = "Y" Then
            SC = SC_File
            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
            Else
                Amp_Value = RG_File
            End If
        ElseIf Defaults = "RG" Then
            Amp_Value = RGSH
            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
            End If
        ElseIf Defaults = "SH" Then
            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
            End If
        End If

        ' US branch: every label below is written in °F and psig.
        If UseMetric = False Then
            If Defaults = "Y" Then
                OutEnv = SC_File & " °F Subcooling"
            Else
                OutEnv = SC & " °F Subcooling"
            End If
            ' Booster systems show the same number as a liquid temperature instead of a subcooling
            ' value.
            If Booster = "Yes" Or Booster = "Y" Then
                If Defaults = "Y" Then
                    OutEnv = SC_File & " °F Liquid"
                Else
                    OutEnv = SC & " °F Liquid"
                End If
            End If
            ' Not binds looser than =, so this reads (Defaults <> "Y") Or (chkEconomizer = 0). The
            ' passed RGSH value is shown unless defaults are on and the economizer flag is
            ' non-zero. If Defaults is neither RG nor SH in this branch, out stays Nothing and its
            ' field comes out empty.
            If Not Defaults = "Y" Or chkEconomizer = 0 Then
                If Defaults = "RG" Then
                    out = RGSH & " °F Return Gas"
                ElseIf Defaults = "SH" Then
                    out = RGSH & " °F Superheat"
                End If
            Else
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    out = SH_File & " °F Superheat"
                Else
                    out = RG_File & " °F Return Gas"
                End If
            End If
            out2 = AmbTemp & " °F Ambient Air Over"

            ' Refrigerant 704A replaces the rating legend, clears the return-gas text and uses a
            ' fixed cooling-water line.
            If refr = "704A" Then
                RatingValues = "C:Mass Flow(lbs/hr), P:Power(Watts), A:Current(Amps), M:Oil Flow(GPM), E:N/A, %:N/A"
                out = " "
                OutEnv = "77 °F   Cooling Water"
            ElseIf ProdType = "V" Then
                RatingValues = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
            Else
                RatingValues = "C:Capacity(Btu/hr), P:Power(Watts), A:Current(Amps), M:Mass Flow(lbs/hr), E:EER(Btu/Watt-hr), %:Isentropic Efficiency(%)"
            End If

            ' These application codes get a liquid-temperature column in place of isentropic
            ' efficiency. An economizer flag of 1 shows Actual Subcooling instead of a number.
            If (myApplication = "LV" Or myApplication = "MV" Or myApplication = "HV" Or myApplication = "MM" Or myApplication = "LM" Or myApplication = "HG" Or myApplication = "HI" Or myApplication = "AE" Or myApplication = "HE") Then
                If (ProdType = "V") Then
                    RatingValues = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
                Else
                    RatingValues = "C:Capacity(Btu/hr), P:Power(Watts), A:Current(Amps), M:Mass Flow(lbs/hr), E:EER(Btu/Watt-hr), L:Liquid Temp (°F)"
                End If

                If chkEconomizer = 1 Then
                    OutEnv = "Actual Subcooling"
                Else
                    OutEnv = SC & " °F Subcooling"
                End If
            End If
            ' amps and TestedAmps carry the evaporating and condensing axis captions. For 407C
            ' without dew conversion, MidDewFlag picks mid-point or dew-point wording. Any other
            ' flag leaves both Nothing, which produces empty fields.
            If refr = "407C" And ConvMid_Dew = 0 Then
                If MidDewFlag = "M" Then
                    amps = "Evaporating Temperature  °F (Mid Pt Pressure, psig)"
                    TestedAmps = " Condensing Temperature °F (Mid Pt Pressure, psig)"
                ElseIf MidDewFlag = "D" Then
                    amps = "Evaporating Temperature  °F (Sat Dew Pt Pressure, psig)"
                    TestedAmps = " Condensing Temperature °F (Sat Dew Pt Pressure, psig)"
                End If
            Else
                amps = "Evaporating Temperature  °F (Sat Dew Pt Pressure, psig)"
                TestedAmps = " Condensing Temperature °F (Sat Dew Pt Pressure, psig)"
            End If
            ' Refrigerant 704A overrides both captions with suction and discharge pressure
            ' wording.
            If refr = "704A" Then
                amps = "                            Suction Pressure, psig"
                TestedAmps = " Discharge Pressure, psig"
            End If
        Else ' UseMetric = True 
            '' Set Subcooled um
            OutEnv = SC & " K Subcooling"
            '' Set RG, um
            If Not Defaults = "Y" Or chkEconomizer = 0 Then
                If Defaults = "RG" Then
                    out = RGSH & " C Return Gas"
                ElseIf Defaults = "SH" Then
                    out = RGSH & " K Superheat"
                End If
            Else
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    out = SH_File & " K Superheat"
                Else
                    out = RG_File & " C Return Gas"
                End If
            End If
            ' AmbTemp arrives in °F even in metric mode, so it is converted and rounded here.
            out2 = System.Math.Round(objclsRefrigProps.Cnvrt(AmbTemp, "FtoC"), 1) & " C Ambient Air Over"

            '' Rating Values, um
            If LCase(CapUnits) = "watts" Then
                ' Only two capacity-unit spellings get their capitals normalized; other values are
                ' used as given, and mass-flow units are lower-cased.
                CapUnits = "Watts"
            End If
            If LCase(CapUnits) = "kcal/hr" Then
                CapUnits = "kCal/hr"
            End If
            MFUnits = LCase(MFUnits)

            If (ProdType = "V") Then
                RatingValues = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
            Else
                ' The metric legend inserts the caller's capacity and mass-flow unit strings as
                ' they stand after the normalizing above.
                RatingValues = "C:Capacity(" & CapUnits & "), P:Power(W), A:Current(Amps), M:Mass Flow(" & MFUnits & "), E:COP(W/W), %:Isentropic Efficiency(%)"
            End If


            If (myApplication = "LV" Or myApplication = "MV" Or myApplication = "HV" Or myApplication = "MM" Or myApplication = "LM" Or myApplication = "HG" Or myApplication = "HI" Or myApplication = "HE" Or myApplication = "AE") Then
                If (ProdType = "V") Then
                    RatingValues = "C:Capacity(Tons), HP:Horsepower, M:Mass Flow(lbs/hr), %:Isentropic Efficiency(%)"
                Else
                    RatingValues = "C:Capacity(" & CapUnits & "), P:Power(W), A:Current(Amps), M:Mass Flow(" & MFUnits & "), E:COP(W/W), L:Liquid Temp (C)"
                End If

                If chkEconomizer = 1 Then
                    OutEnv = "Actual Subcooling"
                Else
                    OutEnv = SC & " K Subcooling"
                End If
            End If
            '' Header Values, um
            If refr = "407C" And ConvMid_Dew = False Then
                If MidDewFlag = "M" Then
                    amps = "Evaporating Temperature  C (Mid Pt Pressure, bar)"
                    TestedAmps = " Condensing Temperature C (Mid Pt Pressure, bar)"
                ElseIf MidDewFlag = "D" Then
                    amps = "Evaporating Temperature  C (Sat Dew Pt Pressure, bar)"
                    TestedAmps = " Condensing Temperature C (Sat Dew Pt Pressure, bar)"
                End If
            Else
                amps = "Evaporating Temperature  C (Sat Dew Pt Pressure, bar)"
                TestedAmps = " Condensing Temperature C (Sat Dew Pt Pressure, bar)"
            End If
        End If

        ' The X2 and XL overrides apply in both unit systems, after the branches above.
        If myApplication = "X2" Then
            OutEnv = "Actual Subcooling"
        End If
        If myApplication = "XL" Then
            If TwoStgwSC = "Y" Or UCase(TwoStgwSC) = "YES" Then OutEnv = "Maximum Subcooling"
        End If
        ' Uses the same condition as the return-gas choice. Standard conditions show the caller's
        ' Accuracy, and anything else gets the fixed ±10% non-standard text.
        If Not Defaults = "Y" Or chkEconomizer = 0 Then
            OutEnv2 = "NON-STANDARD CONDITIONS: Nominal Performance Values (±10%) based on 72 hours run-in.  Subject to change without notice."
        Else
            OutEnv2 = "Nominal Performance Values (±" & Accuracy & "%) based on 72 hours run-in.  Subject to change without notice."
        End If

        ' The current note is added only when TestedVolts is non-zero and the voltage code does
        ' not start with 42C. Its figure is TestedVolts divided by DetermineAmpFactor_, rounded to
        ' a whole number; for example, 460 with a factor of 2 gives 230.
        If Not TestedVolts = 0 Then
            If Not Left(UseVoltCode, 3) = "42C" Then
                Dim TestedCurrent As Double

                TestedCurrent = System.Math.Round(TestedVolts / objclsCalculations.DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, ProdType), 0)
                OutEnv2 = OutEnv2 & "  Current @ " & TestedCurrent & " V"
            End If
        End If

        ' OutEnv3 becomes the notes field, holding the literal Null when there are no restriction
        ' notes.
        If EnvFlag = 1 Then
            OutEnv3 = EnvelopeRestrictionNotes
        Else
            OutEnv3 = "Null"
        End If
        ' For these application codes with no economizer, header 4 is forced to Null; otherwise
        ' the caller's text is kept.
        If (myApplication = "LV" And chkEconomizer = 0) Or (myApplication = "MV" And chkEconomizer = 0) Or (myApplication = "HV" And chkEconomizer = 0) Or (myApplication = "MM" And chkEconomizer = 0) Or (myApplication = "LM" And chkEconomizer = 0) Or (myApplication = "HG" And chkEconomizer = 0) Or (myApplication = "HI" And chkEconomizer = 0) Or (myApplication = "HE" And chkEconomizer = 0) Or (myApplication = "AE" And chkEconomizer = 0) Then
            GetRatingTableHeader4 = "Null"
        End If

        ' Unless the code is XEX, the last three characters of ModelNo are replaced by the first
        ' three of UseVoltCode. For example, "ABCDEF" with a code starting "TF5" gives "ABCTF5".
        If UseVoltCode = "XEX" Then
            ModelNumber = ModelNo
        Else
            ModelNumber = Mid(ModelNo, 1, Len(ModelNo) - 3) & Left(UseVoltCode, 3)
        End If

        ' For 407C, Line1 gets a mid-point or dew-point suffix, and ConvMid_Dew True then replaces
        ' the whole line with the dew-point title.
        If refr = "407C" Then
            If MidDewFlag = "M" Then
                Line1 = Line1 & " - Mid Pt"
            ElseIf MidDewFlag = "D" Then
                Line1 = Line1 & " - Dew Pt"
            End If
        End If
        If refr = "407C" And ConvMid_Dew = True Then
            Line1 = "HFC-407C - Dew Pt"
        End If
        ' Mid(UseVoltCode, 3, …) compares from the third character on, so a code whose tail
        ' already matches a listed voltage text is kept. Otherwise the code is rebuilt from its
        ' first three characters, four spaces and at most 13 characters of DetermineVoltageValue_,
        ' then trimmed. PubPerfNumber gets a hyphen and the same three characters.
        If Not UseVoltCode = "XEX" Then
            If Mid(UseVoltCode, 3, 13) = "K    460-3-60" Or Mid(UseVoltCode, 3, 13) = "K    400-3-50" Or Mid(UseVoltCode, 3, 17) = "K    208/230-3-60" Or Mid(UseVoltCode, 3, 13) = "K    200-3-50" Or Mid(UseVoltCode, 3, 13) = "N    230-3-60" Or Mid(UseVoltCode, 3, 13) = "N    460-3-60" Or Mid(UseVoltCode, 3, 13) = "N    200-3-50" Or Mid(UseVoltCode, 3, 13) = "N    400-3-50" Or Mid(UseVoltCode, 3, 13) = "8    380-3-60" Or Mid(UseVoltCode, 3, 17) = "8    200/220-3-60" Or Mid(UseVoltCode, 3, 13) = "8    200-3-50" Or Mid(UseVoltCode, 3, 13) = "8    346-3-50" Or Mid(UseVoltCode, 3, 17) = "L    380/420-3-50" Or Mid(UseVoltCode, 3, 17) = "L    210/240-3-50" Then
            Else
                UseVoltCode = Trim(Left(UseVoltCode, 3) & "    " & Left(objclsTemplates.DetermineVoltageValue_(Left(UseVoltCode, 3), Freq, Phase, ProdType), 13))
            End If
            VoltsLine = UseVoltCode
            PubPerfNumber = PubPerfNo & "-" & Left(UseVoltCode, 3)
        Else
            VoltsLine = ""
            PubPerfNumber = PubPerfNo
        End If

        ' The field order is fixed: model, return gas, subcooling, ambient, publication number,
        ' legend, notes, evaporating caption, condensing caption, header 4, Line1, voltage line
        ' and accuracy note. Readers that split on the separator depend on this order.
        TableHeaders = "|" & ModelNumber & "|" & out & "|" & OutEnv & "|" & out2 & "|" & PubPerfNumber & "|" & RatingValues & "|" & OutEnv3 & "|" & amps & "|" & TestedAmps & "|" & GetRatingTableHeader4 & "|" & Line1 & "|" & VoltsLine & "|" & OutEnv2 & "|"

    End Function
    ''' <summary>
    ''' Appends the subfolder names directly, so strpath must not end with a backslash or the paths
    ''' will contain a doubled one.
    ''' </summary>
    Public Sub SetPath(ByVal strpath As String)
        FluidsDirectory = strpath & "\fluids\"
        MixturesDirectory = strpath & "\mixtures\"
    End Sub
    ''' <summary>
    ''' Same pattern as InitializeRefProps, but passes the refrigerant name to the helper as well.
    ''' </summary>
    Function InitializeRefProps_Standard(ByVal Refrigerant As String) As Boolean
        Dim blnDefault As Boolean = False
        objclsRefrigProps.InitializeRefProp(Refrigerant, blnDefault)
        InitializeRefProps_Standard = blnDefault
    End Function
    ''' <summary>
    ''' Like CalcCustCap, it passes fixed values 0, "" and 0 instead of the optional CFH, ProdType
    ''' and RoundingMethod.
    ''' </summary>
    Public Function CalcCustCap_FE(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal myUsefulSH As Double, ByVal Pc As Double, ByVal Ps As Double, ByVal hNewRG As Double, ByVal hNewSC As Double, ByVal vNewRG As Double, ByVal hNewUSH As Double, Optional CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()
        CalcCustCap_FE = objclsCalculations.CalcCustCap_FE_(myrefr, myTe, myTc, myRG, mySC, mychkUseDefaults, myConvMid_Dew, myUseVoltCode, myFreq, mySC_File, myRG_File, cc, ww, UseMetric, CapUnits, MFUnits, myUsefulSH, Pc, Ps, hNewRG, hNewSC, vNewRG, hNewUSH, 0, "", 0)
    End Function
    ''' <summary>
    ''' Forwards the product type, refrigerant, two temperatures and volume to flowcf and returns
    ''' its result unchanged.
    ''' </summary>
    Public Function flowcf_(ByVal ProdType As String, ByVal refr As String, ByVal rgtemp As Double, ByVal agtemp As Double, ByVal vol As Double) As Double
        flowcf_ = objclsCalculations.flowcf(ProdType, refr, rgtemp, agtemp, vol)
    End Function
    ''' <summary>
    ''' Converts mid-point condensing and evaporating temperatures to dew-point values and returns
    ''' them as "evapDew|condDew", each rounded to one decimal. It searches for the dew condensing
    ''' temperature first, then uses the liquid enthalpy to find the dew evaporating temperature.
    ''' </summary>
    Public Function CalcDewPtCondEvapTemp(ByVal midPtCondTemp As Double, ByVal midPtEvapTemp As Double, ByVal subcoolingTemp As Double, ByVal blnIsLiq As Boolean) As String
        Dim temp_subcoolingTemp As Double
        Dim dblTrialValue As Double
        Dim dblEnthalpy_L As Double
        Dim temp_TeDew As Double
        Dim dblDiff As Double
        Dim dblDelta As Double
        Dim blnMetric As Boolean
        Dim temp_LiqTemp As Double
        ' MetricUnits is switched off so that LiquidTemp, Enthalpy_L_, P_Dew_ and T_pe work in °F
        ' and US units inside the iteration. The saved value is restored before the result is
        ' converted back, or by the Catch after an error.
        blnMetric = MetricUnits
        If MetricUnits = True Then
            MetricUnits = False
            midPtEvapTemp = (1.8 * midPtEvapTemp) + 32
            midPtCondTemp = (1.8 * midPtCondTemp) + 32

            ' A liquid temperature is absolute, so it gets the full °C to °F conversion. A
            ' subcooling value is a difference, so it is only multiplied by 1.8.
            If blnIsLiq = True Then
                subcoolingTemp = (1.8 * subcoolingTemp) + 32
            Else
                subcoolingTemp = 1.8 * subcoolingTemp
            End If
        End If
        ' The search starts 5 degrees above the mid-point condensing temperature and walks
        ' downward.
        dblDelta = (midPtCondTemp + 5)
        Try
            dblTrialValue = 1
            ' Each pass gets the bubble point for the trial dew temperature and averages the two
            ' to get a mid-point, then moves the trial by half the error. If the glide stayed at 8
            ' °F, a target of 100 starts at 105, giving a mid-point of 101, an error of 1 and a
            ' new trial of 104.5. The error halves on every pass.
            Do Until dblTrialValue <= 0.005
                ' Called only for its side effect of setting BPT; the empty refrigerant name and
                ' zero subcooling make the returned text irrelevant.
                LiquidTemp(dblDelta, midPtEvapTemp, 0, "")
                temp_LiqTemp = (dblDelta + BPT) / 2
                dblTrialValue = temp_LiqTemp - midPtCondTemp
                ' The loop ends on any error of 0.005 or less, negative ones included, so an
                ' overshoot also stops it.
                If dblTrialValue <= 0.005 Then Exit Do
                dblDiff = dblTrialValue / 2
                dblDelta = dblDelta - dblDiff
            Loop
            ' A liquid temperature is used as given; otherwise the subcooling is subtracted from
            ' the last bubble point found by the search.
            If blnIsLiq = True Then
                temp_subcoolingTemp = subcoolingTemp
            Else
                temp_subcoolingTemp = BPT - subcoolingTemp
            End If
            dblEnthalpy_L = Enthalpy_L_("", temp_subcoolingTemp)
            ' The enthalpy and the mid-point evaporating temperature are both in US units here,
            ' because MetricUnits is still off.
            temp_TeDew = CalculateEvapDewPtTemp(midPtEvapTemp, dblEnthalpy_L)
            ' MetricUnits is restored before converting, so later calls on this instance see the
            ' caller's setting again.
            If blnMetric = True Then

                MetricUnits = True
                temp_TeDew = (temp_TeDew - 32) / 1.8
                dblDelta = (dblDelta - 32) / 1.8
            End If
            CalcDewPtCondEvapTemp = Math.Round(temp_TeDew, 1) & "|" & Math.Round(dblDelta, 1)
        Catch ex As Exception
            ' After an error only MetricUnits is restored, and the function returns Nothing.
            If blnMetric = True Then MetricUnits = True
        End Try
    End Function

    ''' <summary>
    ''' Finds the evaporating dew temperature whose mid-point equals midPtEvapTemp. The mid-point is
    ''' the average of the trial dew temperature and the temperature at evaporator pressure for the
    ''' given liquid enthalpy. The search starts 5 degrees above and halves the error each pass; on
    ''' exception it returns 0.
    ''' </summary>
    Private Function CalculateEvapDewPtTemp(ByVal midPtEvapTemp As Double, ByVal enthalpy As Double) As Double
        Dim temp_TeDew As Double
        Dim TrialTemp As Double
        Dim dblTrialValue As Double
        Dim dblDelta As Double
        Dim dblDiff As Double
        Dim dblEnthalpy_Vap As Double
        TrialTemp = midPtEvapTemp + 5
        Try
            dblTrialValue = 1
            Do Until dblTrialValue <= 0.005
                ' dblEnthalpy_Vap receives the dew pressure from P_Dew_, not an enthalpy. T_pe at
                ' that pressure and the liquid enthalpy gives the inlet temperature. Both calls
                ' follow the current MetricUnits setting.
                dblEnthalpy_Vap = P_Dew_("", TrialTemp)
                temp_TeDew = T_pe(dblEnthalpy_Vap, enthalpy, "")

                ' As in CalcDewPtCondEvapTemp, a negative error also ends the loop; the trial dew
                ' temperature, not the mid-point, is what gets returned.
                dblDelta = (temp_TeDew + TrialTemp) / 2
                dblTrialValue = dblDelta - midPtEvapTemp
                If dblTrialValue <= 0.005 Then Exit Do
                dblDiff = dblTrialValue / 2
                TrialTemp = TrialTemp - dblDiff

            Loop
            CalculateEvapDewPtTemp = TrialTemp
        Catch ex As Exception
            CalculateEvapDewPtTemp = 0
        End Try
    End Function
    ''' <summary>
    ''' Converts dew-point condensing and evaporating temperatures to mid-points, returning
    ''' "midEvap|midCond". The condensing mid-point averages the dew temperature with BPT from
    ''' LiquidTemp. The evaporating mid-point averages the dew temperature with the inlet
    ''' temperature found from the liquid enthalpy.
    ''' </summary>
    Public Function CalcMidPtCondEvapTemp(ByVal DewPtCondTemp As Double, ByVal DewPtEvapTemp As Double, ByVal subcoolingTemp As Double, ByVal strRef As String, ByVal blnIsLiq As Boolean) As String
        Dim blnMetric As Boolean = False
        Dim dblBPT As Double
        Dim dblTcMeanBubble As Double
        Dim dblEnthalpy_L As Double
        Dim temp_subcoolingTemp As Double
        Dim dblEnthalpy_Vap As Double
        Dim dblMidPtEvapTemp As Double
        Try
            ' MetricUnits is switched off for the same reason as in CalcDewPtCondEvapTemp, so
            ' every property wrapper below works in °F and US units.
            If MetricUnits = True Then
                blnMetric = True
                MetricUnits = False
                DewPtEvapTemp = (1.8 * DewPtEvapTemp) + 32
                DewPtCondTemp = (1.8 * DewPtCondTemp) + 32
                If blnIsLiq = True Then
                    subcoolingTemp = (1.8 * subcoolingTemp) + 32
                Else
                    subcoolingTemp = 1.8 * subcoolingTemp
                End If
            End If
            ' Called for BPT only; it receives strRef, unlike the empty name used in
            ' CalcDewPtCondEvapTemp.
            LiquidTemp(DewPtCondTemp, DewPtEvapTemp, 0, strRef)
            dblBPT = BPT
            ' The condensing mid-point is rounded in °F before any metric conversion.
            dblTcMeanBubble = System.Math.Round(((DewPtCondTemp + BPT) / 2), 1)
            dblEnthalpy_Vap = P_Dew_("", DewPtEvapTemp)

            If blnIsLiq = True Then
                temp_subcoolingTemp = subcoolingTemp
            Else
                temp_subcoolingTemp = BPT - subcoolingTemp
            End If
            dblEnthalpy_L = Enthalpy_L_("", temp_subcoolingTemp)
            ' The value T_pe returns, evaluated at the dew evaporating pressure, is averaged with
            ' the dew evaporating temperature and rounded in °F.
            dblMidPtEvapTemp = System.Math.Round(((T_pe(dblEnthalpy_Vap, dblEnthalpy_L, strRef) + DewPtEvapTemp) / 2), 1)
            ' Conversion happens after rounding, so metric results are not rounded to one decimal;
            ' for example, 40.0 °F becomes 4.444… °C.
            If blnMetric = True Then
                MetricUnits = True
                dblMidPtEvapTemp = (dblMidPtEvapTemp - 32) / 1.8
                dblTcMeanBubble = (dblTcMeanBubble - 32) / 1.8

            End If
            ' On exception the function returns Nothing, with MetricUnits restored by the Catch.
            CalcMidPtCondEvapTemp = dblMidPtEvapTemp & "|" & dblTcMeanBubble
        Catch ex As Exception
            If blnMetric = True Then MetricUnits = True
        End Try
    End Function
    ''' <summary>
    ''' Forwards every argument to CalcDischargeTemp_ and returns its string. Any exception turns
    ''' into the text NA.
    ''' </summary>
    Public Function CalcDischargeTemp(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblSubcooling As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intCapacity As Integer, ByVal intPower As Integer, ByVal strProductType As String, ByVal dblAmbientTemp As String, ByVal strAppCode As String, ByVal Model As String, Optional ByVal IsEVI As Boolean = False, Optional ByVal dblSET As Double = 0, Optional ByVal dblCondenserExitSubcooling As Double = 0, Optional ByVal dblInjectionFlowRate As Double = 0, Optional ByVal dblInjectionPressure As Double = 0) As String
        Try
            CalcDischargeTemp = objclsCalculations.CalcDischargeTemp_(strRefrigerant, dblEvapTemp, dblCondTemp, dblRG, dblSubcooling, dblRefrigerantMassFlowRate, intCapacity, _
                                     intPower, strProductType, dblAmbientTemp, strAppCode, Model, IsEVI, dblSET, dblCondenserExitSubcooling, dblInjectionFlowRate, dblInjectionPressure)
        Catch ex As Exception
            CalcDischargeTemp = "NA"
        End Try
    End Function
    ''' <summary>
    ''' Has no As clause, so it returns Object: the Double from CalculateEvapDewPtTemp, or an empty
    ''' string when an exception occurs. It subtracts SC_In from the bubble temperature at the TcDew
    ''' dew pressure and takes the liquid enthalpy there. The evaporating dew temperature is then
    ''' searched for from TeMid.
    ''' </summary>
    Public Function CalcEvapDewTemp(ByVal Ref As String, ByVal TcDew As Double, ByVal SC_In As Double, ByVal TeMid As Double)
        Dim dblEnthalpy_L As Double
        Dim dblTcBubble As Double
        Dim dblP_Dew As Double
        Dim dblTLiquid As Double
        Try
            ' These two calls go to the helper directly without metric conversion, while
            ' Enthalpy_L_ below follows the MetricUnits setting.
            dblP_Dew = objclsRefrigProps.P_Dew(Ref, TcDew)
            dblTcBubble = objclsRefrigProps.T_Bubble(Ref, dblP_Dew)
            dblTLiquid = dblTcBubble - SC_In
            dblEnthalpy_L = Enthalpy_L_("", dblTLiquid)
            CalcEvapDewTemp = CalculateEvapDewPtTemp(TeMid, dblEnthalpy_L)
        Catch ex As Exception
            CalcEvapDewTemp = ""
        End Try
    End Function
#End Region
End Class
