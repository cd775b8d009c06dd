''' <summary>
''' Wraps the native REFPRP64.DLL property library for refrigerant calculations. It converts between
''' the library's units (kelvin, kilopascal, molar quantities) and the English (°F, psi, Btu/lb) or
''' SI (°C, in most methods bar, kJ/kg) values that callers use. InitializeRefProp runs first: it
''' points the DLL at the fluids folder, lets InitializeRefrigerant pick a pure-fluid file or a
''' blend mixture file, then calls SETMIXdll and SETUPdll. SetRefrigerant9 instead selects a
''' component index or writes a blend composition into x for the fluid set already loaded. The
''' property methods convert their inputs, call a saturation, flash or property routine with x, and
''' divide by the molar mass from WMOLdll to get per-mass results. Every call writes its DLL outputs
''' into shared instance properties such as t, p, d, Dl, Dv, h, s, q and ierr, so ThermalQuantity
''' and Quality depend on what an earlier call left there.
''' </summary>
Public Class clsRefProp8_64
    ''' <summary>
    ''' Upper bound of the component arrays below, which are declared with index 20 and so hold 21
    ''' slots, 0 to 20.
    ''' </summary>
    Public Const maxcomps As Long = 20
    ''' <summary>
    ''' Backing fields for the string properties. Strings handed to the DLL are padded with Space so
    ''' they are at least as long as the length argument passed next to them.
    ''' </summary>
    Dim strherr As String
    Dim strhfmix As String
    Dim strhrf As String
    Dim strhtype As String
    Dim strhmix As String
    Dim strhcomp As String
    Dim strhfld As String
    Dim strhmxnme As String
    ''' <summary>
    ''' Number of components passed to SETMIXdll and SETUPdll. InitializeRefProp resets it to 1 and
    ''' InitializeRefrigerant sets it to 1 for pure fluids.
    ''' </summary>
    Dim intnc As Long
    Dim intnc3 As Long
    Dim intphase As Long
    Dim dblt As Double
    Dim dblp As Double
    Dim dbld As Double
    Dim dblDl As Double
    Dim dblDv As Double
    Dim dblq As Double
    Dim dblwm As Double
    Dim dble As Double
    Dim dblh As Double
    Dim dbls As Double
    Dim dblcv As Double
    Dim dblcp As Double
    Dim dblhjt As Double
    Dim dblw As Double
    ''' <summary>
    ''' Despite its prefix this is a Long holding the DLL error code behind the ierr property;
    ''' InitializeRefProp treats 0 as success.
    ''' </summary>
    Dim dblierr As Long
    Dim dblhRef As Double
    Dim dblsRef As Double
    Dim dblTref As Double
    Dim dblpref As Double
    Dim dblcpcalc As Double
    Dim dblcvcalc As Double
    Dim dbleta As Double
    Dim dbltcx As Double
    Dim dblsigma As Double
    Dim dblde As Double
    Dim dblierr2 As Double
    Dim dblherr2 As Double
    ''' <summary>
    ''' Added to a Celsius value to get kelvin, for example 25 °C + 273.15 = 298.15 K.
    ''' </summary>
    Public Const CtoK As Double = 273.15
    ''' <summary>
    ''' Added to Fahrenheit to get Rankine. Multiplying by RtoK (5/9) then gives kelvin: 32 °F gives
    ''' 491.67 R, which gives 273.15 K.
    ''' </summary>
    Public Const FtoR As Double = 459.67
    Public Const RtoK As Double = 5 / 9
    ''' <summary>
    ''' Seconds per hour.
    ''' </summary>
    Public Const HtoS As Int32 = 3600
    Public Const ATMtoMPa As Double = 0.101325 '* Atmosphere to megapascal conversion
    ''' <summary>
    ''' Dividing the megapascal offset ABSPrtoGaugePrinSI by this gives the same offset in bar:
    ''' 0.101325 / 0.1 = 1.01325 bar. The SI gauge branches below use that value.
    ''' </summary>
    Public Const BARtoMPA As Double = 1 / 10 '* Bar to megapascal conversion
    Public Const KGFtoN As Double = 9.806650000000001 '* kilogram force to newton conversion
    Public Const INtoM As Double = 0.0254 '* Inch to meter conversion
    Public Const FTtoM As Double = 0.30479999999999996 '* Foot to meter conversion
    Public Const LBMtoKG As Double = 0.45359237 '* Pounds mass to kilogram conversion
    Public Const CALtoJ As Double = 4.184
    Public Const MMHGtoMPA As Double = 0.00013332236842105263 '* Millimeter of mercury to megapascal conversion
    Public Const INH2OtoMPA As Double = 0.000249082 '* Inch of water (39.2 F) to megapascal conversion
    Public Const BTUtoKJ As Double = 1.0543502644888891
    Public Const LBFtoN As Double = 4.4482216152605005
    Public Const IN3toM3 As Double = 0.000016387064
    Public Const FT3toM3 As Double = 0.02831684659199999
    Public Const GALLONtoM3 As Double = 0.0037854117839999997
    Public Const PSIAtoMPA As Double = 0.0068947572931683625
    Public Const FTLBFtoJ As Double = 1.3558179483314003
    Public Const HPtoW As Double = 745.6998715822701
    Public Const BTUtoW As Double = 1054.350264488889
    Public Const LBFTtoNM As Double = 14.59390293720637
    ''' <summary>
    ''' Offset in psi that is added to a gauge pressure before conversion, or subtracted from an
    ''' absolute result, when English gauge pressures are used.
    ''' </summary>
    Public Const ABSPrtoGaugePrinEng As Double = 14.7
    ''' <summary>
    ''' Atmospheric offset in megapascals. Quality adds it directly, while the other methods divide
    ''' it by BARtoMPA to work in bar.
    ''' </summary>
    Public Const ABSPrtoGaugePrinSI As Double = 0.101325

    ''' <summary>
    ''' Composition array handed to every DLL property call. SetRefrigerant9 and
    ''' InitializeRefrigerant clear all 21 slots before choosing a fluid, so no fraction from the
    ''' previous refrigerant carries over.
    ''' </summary>
    Public x(20) As Double
    Public xmm(20) As Double
    ''' <summary>
    ''' Liquid and vapour phase compositions written by the saturation and flash routines. The class
    ''' only passes them through.
    ''' </summary>
    Public xliq(20) As Double
    Public xvap(20) As Double
    Public xv(20) As Double
    Public rhov As Double
    Public hv As Double
    Public kq As Integer
    Public kr As Integer
    Public nroot As Integer
    ''' <summary>
    ''' Search path for fluid files, set by InitializeRefProp to the application base directory plus
    ''' "fluids\" padded with 255 spaces.
    ''' </summary>
    Public hpath As String = ""
    Dim dblBubblePointTemp As Double

    ''' <summary>
    ''' Each Declare binds a routine exported from REFPRP64.DLL under its underscore alias. Trailing
    ''' Long arguments named ln carry the lengths of the string arguments before them, and Long is a
    ''' 64-bit integer in VB.NET.
    ''' </summary>
    Public Declare Sub SETUPdll Lib "REFPRP64.DLL" Alias "_SETUPdll" (ByRef i As Long, ByRef hfld As String, ByRef hfmix As String, ByRef hrf As String, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long, ByRef ln3 As Long, ByRef ln4 As Long)
    Public Declare Sub SETMIXdll Lib "REFPRP64.DLL" Alias "_SETMIXdll" (ByRef hmxnme As String, ByRef hfmix As String, ByRef hrf As String, ByRef ncc As Long, ByRef hfile As String, ByVal x() As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long, ByRef ln3 As Long, ByRef ln4 As Long, ByRef ln5 As Long)
    Public Declare Sub SETPATHdll Lib "REFPRP64.DLL" Alias "_SETPATHdll" (ByRef htype As String, ByRef ln As Long)
    Public Declare Sub SETMODdll Lib "REFPRP64.DLL" Alias "_SETMODdll" (ByRef i As Long, ByRef htype As String, ByRef hmix As String, ByRef hcomp As String, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long, ByRef ln3 As Long, ByRef ln4 As Long)
    Public Declare Sub SETREFdll Lib "REFPRP64.DLL" Alias "_SETREFdll" (ByRef hrf As String, ByRef ixflag As Long, ByRef x0 As Double, ByRef h0 As Double, ByRef s0 As Double, ByRef t0 As Double, ByRef p0 As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long)
    Public Declare Sub GERG04dll Lib "REFPRP64.DLL" Alias "_GERG04dll" (ByRef nc As Long, ByRef iflag As Long, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long)
    ''' <summary>
    ''' Flash at known temperature and pressure; SuperHeatEntropy, SuperHeatVolume and
    ''' SuperHeatEnthalpy use it.
    ''' </summary>
    Public Declare Sub TPFLSHdll Lib "REFPRP64.DLL" Alias "_TPFLSHdll" (ByRef t As Double, ByRef p As Double, ByVal x() As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub TPRHOdll Lib "REFPRP64.DLL" Alias "_TPRHOdll" (ByRef t As Double, ByRef p As Double, ByVal x() As Double, ByRef j As Long, ByRef i As Long, ByRef d As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub THERMdll Lib "REFPRP64.DLL" Alias "_THERMdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef p As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef hjt As Double)
    Public Declare Sub THERM2dll Lib "REFPRP64.DLL" Alias "_THERM2dll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef p As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef z As Double, ByRef hjt As Double, ByRef aH As Double, ByRef g As Double, ByRef kappa As Double, ByRef beta As Double, ByRef dPdD As Double, ByRef d2PdD2 As Double, ByRef dPdT As Double, ByRef dDdT As Double, ByRef dDdP As Double, ByRef d2PT2 As Double, ByRef d2PdTD As Double, ByRef spare3 As Double, ByRef spare4 As Double)
    Public Declare Sub THERM3dll Lib "REFPRP64.DLL" Alias "_THERM3dll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef kappa As Double, ByRef beta As Double, ByRef isenk As Double, ByRef kt As Double, ByRef betas As Double, ByRef bs As Double, ByRef kkt As Double, ByRef thrott As Double, ByRef pi As Double, ByRef spht As Double)
    Public Declare Sub THERM0dll Lib "REFPRP64.DLL" Alias "_THERM0dll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef p As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef a As Double, ByRef g As Double)
    Public Declare Sub ENTROdll Lib "REFPRP64.DLL" Alias "_ENTROdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef s As Double)
    Public Declare Sub ENTHALdll Lib "REFPRP64.DLL" Alias "_ENTHALdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef h As Double)
    Public Declare Sub CVCPdll Lib "REFPRP64.DLL" Alias "_CVCPdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef Cv As Double, ByRef Cp As Double)
    Public Declare Sub PRESSdll Lib "REFPRP64.DLL" Alias "_PRESSdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef p As Double)
    Public Declare Sub AGdll Lib "REFPRP64.DLL" Alias "_AGdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef a As Double, ByRef g As Double)
    Public Declare Sub DPDDdll Lib "REFPRP64.DLL" Alias "_DPDDdll" (ByRef t As Double, ByRef rho As Double, ByVal x() As Double, ByRef dPdD As Double)
    Public Declare Sub DPDD2dll Lib "REFPRP64.DLL" Alias "_DPDD2dll" (ByRef t As Double, ByRef rho As Double, ByVal x() As Double, ByRef d2PdD2 As Double)
    Public Declare Sub DPDTdll Lib "REFPRP64.DLL" Alias "_DPDTdll" (ByRef t As Double, ByRef rho As Double, ByVal x() As Double, ByRef dPdT As Double)
    Public Declare Sub DDDPdll Lib "REFPRP64.DLL" Alias "_DDDPdll" (ByRef t As Double, ByRef rho As Double, ByVal x() As Double, ByRef dDdP As Double)
    Public Declare Sub DDDTdll Lib "REFPRP64.DLL" Alias "_DDDTdll" (ByRef t As Double, ByRef rho As Double, ByVal x() As Double, ByRef dDdT As Double)
    Public Declare Sub DHD1dll Lib "REFPRP64.DLL" Alias "_DHD1dll" (ByRef t As Double, ByRef rho As Double, ByVal x() As Double, ByRef dHdT_D As Double, ByRef dHdT_P As Double, ByRef dHdD_T As Double, ByRef dHdD_P As Double, ByRef dHdP_T As Double, ByRef dHdP_D As Double)
    ''' <summary>
    ''' Saturation state at a temperature. The callers pass 1 for the liquid (bubble) side and 2 for
    ''' the vapour (dew) side, and read back p, Dl and Dv.
    ''' </summary>
    Public Declare Sub SATTdll Lib "REFPRP64.DLL" Alias "_SATTdll" (ByRef t As Double, ByVal x() As Double, ByRef i As Long, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    ''' <summary>
    ''' Saturation state at a pressure, returning the temperature. SaturationTemperature and
    ''' SaturationEnthalpy_Pressure use it with the same phase numbering as SATTdll.
    ''' </summary>
    Public Declare Sub SATPdll Lib "REFPRP64.DLL" Alias "_SATPdll" (ByRef p As Double, ByVal x() As Double, ByRef i As Long, ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SATDdll Lib "REFPRP64.DLL" Alias "_SATDdll" (ByRef d As Double, ByVal x() As Double, ByRef kph As Long, ByRef kr As Long, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SATHdll Lib "REFPRP64.DLL" Alias "_SATHdll" (ByRef h As Double, ByVal x() As Double, ByRef kph As Long, ByRef nroot As Long, ByRef k1 As Long, ByRef t1 As Double, ByRef p1 As Double, ByRef D1 As Double, ByRef k2 As Long, ByRef t2 As Double, ByRef p2 As Double, ByRef d2 As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SATEdll Lib "REFPRP64.DLL" Alias "_SATEdll" (ByRef ee As Double, ByVal x() As Double, ByRef kph As Long, ByRef nroot As Long, ByRef k1 As Long, ByRef t1 As Double, ByRef p1 As Double, ByRef D1 As Double, ByRef k2 As Long, ByRef t2 As Double, ByRef p2 As Double, ByRef d2 As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SATSdll Lib "REFPRP64.DLL" Alias "_SATSdll" (ByRef s As Double, ByVal x() As Double, ByRef kph As Long, ByRef nroot As Long, ByRef k1 As Long, ByRef t1 As Double, ByRef p1 As Double, ByRef D1 As Double, ByRef k2 As Long, ByRef t2 As Double, ByRef p2 As Double, ByRef d2 As Double, ByRef k3 As Long, ByRef t3 As Double, ByRef p3 As Double, ByRef d3 As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub CV2PKdll Lib "REFPRP64.DLL" Alias "_CV2PKdll" (ByRef icomp As Long, ByRef t As Double, ByRef rho As Double, ByRef cv2p As Double, ByRef csat As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub CSATKdll Lib "REFPRP64.DLL" Alias "_CSATKdll" (ByRef icomp As Long, ByRef t As Double, ByRef kph As Long, ByRef p As Double, ByRef rho As Double, ByRef csat As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub DPTSATKdll Lib "REFPRP64.DLL" Alias "_DPTSATKdll" (ByRef icomp As Long, ByRef t As Double, ByRef kph As Long, ByRef p As Double, ByRef rho As Double, ByRef csat As Double, ByRef dpdtsat As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub TDFLSHdll Lib "REFPRP64.DLL" Alias "_TDFLSHdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub PDFLSHdll Lib "REFPRP64.DLL" Alias "_PDFLSHdll" (ByRef p As Double, ByRef d As Double, ByVal x() As Double, ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    ''' <summary>
    ''' Flash from pressure and molar enthalpy. T_pe, SpecificHeat and Quality use it.
    ''' </summary>
    Public Declare Sub PHFLSHdll Lib "REFPRP64.DLL" Alias "_PHFLSHdll" (ByRef p As Double, ByRef h As Double, ByVal x() As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    ''' <summary>
    ''' Flash from pressure and molar entropy. T_ps and CalcEnthalpy_Entropy use it.
    ''' </summary>
    Public Declare Sub PSFLSHdll Lib "REFPRP64.DLL" Alias "_PSFLSHdll" (ByRef p As Double, ByRef s As Double, ByVal x() As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef h As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub PEFLSHdll Lib "REFPRP64.DLL" Alias "_PEFLSHdll" (ByRef p As Double, ByRef ee As Double, ByVal x() As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub THFLSHdll Lib "REFPRP64.DLL" Alias "_THFLSHdll" (ByRef t As Double, ByRef h As Double, ByVal x() As Double, ByRef i As Long, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub TSFLSHdll Lib "REFPRP64.DLL" Alias "_TSFLSHdll" (ByRef t As Double, ByRef s As Double, ByVal x() As Double, ByRef i As Long, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef h As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub TEFLSHdll Lib "REFPRP64.DLL" Alias "_TEFLSHdll" (ByRef t As Double, ByRef ee As Double, ByVal x() As Double, ByRef i As Long, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub DHFLSHdll Lib "REFPRP64.DLL" Alias "_DHFLSHdll" (ByRef d As Double, ByRef h As Double, ByVal x() As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub DSFLSHdll Lib "REFPRP64.DLL" Alias "_DSFLSHdll" (ByRef d As Double, ByRef s As Double, ByVal x() As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef h As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub DEFLSHdll Lib "REFPRP64.DLL" Alias "_DEFLSHdll" (ByRef d As Double, ByRef ee As Double, ByVal x() As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub HSFLSHdll Lib "REFPRP64.DLL" Alias "_HSFLSHdll" (ByRef h As Double, ByRef s As Double, ByRef z As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ee As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub ESFLSHdll Lib "REFPRP64.DLL" Alias "_ESFLSHdll" (ByRef ee As Double, ByRef s As Double, ByRef z As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef h As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub FPVdll Lib "REFPRP64.DLL" Alias "_FPVdll" (ByRef t As Double, ByRef d As Double, ByRef p As Double, ByVal x() As Double, ByRef f As Double)
    Public Declare Sub TQFLSHdll Lib "REFPRP64.DLL" Alias "_TQFLSHdll" (ByRef t As Double, ByRef q As Double, ByVal x() As Double, ByRef kq As Long, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub PQFLSHdll Lib "REFPRP64.DLL" Alias "_PQFLSHdll" (ByRef p As Double, ByRef q As Double, ByVal x() As Double, ByRef kq As Long, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef ee As Double, ByRef h As Double, ByRef s As Double, ByRef Cv As Double, ByRef Cp As Double, ByRef w As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub ABFL1dll Lib "REFPRP64.DLL" Alias "_ABFL1dll" (ByRef a As Double, ByRef b As Double, ByVal x() As Double, ByRef i As Long, ByRef ab As String, ByRef dmin As Double, ByRef dmax As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long)
    Public Declare Sub ABFL2dll Lib "REFPRP64.DLL" Alias "_ABFL2dll" (ByRef a As Double, ByRef b As Double, ByVal x() As Double, ByRef kq As Long, ByRef ksat As Long, ByRef ab As String, ByRef tbub As Double, ByRef tdew As Double, ByRef pbub As Double, ByRef pdew As Double, ByRef Dlbub As Double, ByRef Dvdew As Double, ByRef ybub As Double, ByRef xdew As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal p18() As Double, ByRef y() As Double, ByRef q As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long, ByRef ln2 As Long)
    Public Declare Sub DBFL2dll Lib "REFPRP64.DLL" Alias "_DBFL2dll" (ByRef d As Double, ByRef b As Double, ByVal x() As Double, ByRef i As Long, ByRef ab As String, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByVal xliq() As Double, ByVal xvap() As Double, ByRef q As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long, ByRef ln2 As Long)
    Public Declare Sub CRITPdll Lib "REFPRP64.DLL" Alias "_CRITPdll" (ByVal x() As Double, ByRef tc As Double, ByRef pc As Double, ByRef dc As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub VIRBdll Lib "REFPRP64.DLL" Alias "_VIRBdll" (ByRef t As Double, ByVal x() As Double, ByRef b As Double)
    Public Declare Sub DBDTdll Lib "REFPRP64.DLL" Alias "_DBDTdll" (ByRef t As Double, ByVal x() As Double, ByRef dbt As Double)
    Public Declare Sub VIRCdll Lib "REFPRP64.DLL" Alias "_VIRCdll" (ByRef t As Double, ByVal x() As Double, ByRef c As Double)
    Public Declare Sub TRNPRPdll Lib "REFPRP64.DLL" Alias "_TRNPRPdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef eta As Double, ByRef tcx As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub FGCTYdll Lib "REFPRP64.DLL" Alias "_FGCTYdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef f As Double)
    Public Declare Sub DIELECdll Lib "REFPRP64.DLL" Alias "_DIELECdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef de As Double)
    Public Declare Sub SURFTdll Lib "REFPRP64.DLL" Alias "_SURFTdll" (ByRef t As Double, ByRef d As Double, ByVal x() As Double, ByRef sigma As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SURTENdll Lib "REFPRP64.DLL" Alias "_SURTENdll" (ByRef t As Double, ByRef rhol As Double, ByRef rhov As Double, ByRef xl As Double, ByRef xv As Double, ByRef sigma As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub MELTTdll Lib "REFPRP64.DLL" Alias "_MELTTdll" (ByRef t As Double, ByVal x() As Double, ByRef p As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub MLTH2Odll Lib "REFPRP64.DLL" Alias "_MLTH2Odll" (ByRef t As Double, ByRef p1 As Double, ByRef p2 As Double)
    Public Declare Sub MELTPdll Lib "REFPRP64.DLL" Alias "_MELTPdll" (ByRef p As Double, ByVal x() As Double, ByRef t As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SUBLTdll Lib "REFPRP64.DLL" Alias "_SUBLTdll" (ByRef t As Double, ByVal x() As Double, ByRef p As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub SUBLPdll Lib "REFPRP64.DLL" Alias "_SUBLPdll" (ByRef p As Double, ByVal x() As Double, ByRef t As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    ''' <summary>
    ''' Returns in wm the molar mass of composition x. Every method divides or multiplies by it to
    ''' move between molar and per-mass values.
    ''' </summary>
    Public Declare Sub WMOLdll Lib "REFPRP64.DLL" Alias "_WMOLdll" (ByVal x() As Double, ByRef wm As Double)
    Public Declare Sub XMASSdll Lib "REFPRP64.DLL" Alias "_XMASSdll" (ByRef xmol As Double, ByRef xkg As Double, ByRef wmix As Double)
    Public Declare Sub XMOLEdll Lib "REFPRP64.DLL" Alias "_XMOLEdll" (ByRef xkg As Double, ByRef xmol As Double, ByRef wmix As Double)
    Public Declare Sub QMASSdll Lib "REFPRP64.DLL" Alias "_QMASSdll" (ByRef qmol As Double, ByRef xl As Double, ByRef xv As Double, ByRef qkg As Double, ByRef xlkg As Double, ByRef xvkg As Double, ByRef wliq As Double, ByRef wvap As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub QMOLEdll Lib "REFPRP64.DLL" Alias "_QMOLEdll" (ByRef qkg As Double, ByRef xlkg As Double, ByRef xvkg As Double, ByRef qmol As Double, ByRef xl As Double, ByRef xv As Double, ByRef wliq As Double, ByRef wvap As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln As Long)
    Public Declare Sub INFOdll Lib "REFPRP64.DLL" Alias "_INFOdll" (ByRef icomp As Long, ByRef wmm As Double, ByRef ttrp As Double, ByRef tnbpt As Double, ByRef tc As Double, ByRef pc As Double, ByRef dc As Double, ByRef Zc As Double, ByRef acf As Double, ByRef dip As Double, ByRef Rgas As Double)
    Public Declare Sub LIMITXdll Lib "REFPRP64.DLL" Alias "_LIMITXdll" (ByRef htyp As String, ByRef t As Double, ByRef d As Double, ByRef p As Double, ByVal x() As Double, ByRef tmin As Double, ByRef tmax As Double, ByRef dmax As Double, ByRef pmax As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long)
    Public Declare Sub LIMITKdll Lib "REFPRP64.DLL" Alias "_LIMITKdll" (ByRef htyp As String, ByRef icomp As Long, ByRef t As Double, ByRef d As Double, ByRef p As Double, ByRef tmin As Double, ByRef tmax As Double, ByRef dmax As Double, ByRef pmax As Double, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long)
    Public Declare Sub SETKTVdll Lib "REFPRP64.DLL" Alias "_SETKTVdll" (ByRef icomp As Long, ByRef jcomp As Long, ByRef hmodij As String, ByRef fij As Double, ByRef hfmix As String, ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long, ByRef ln2 As Long, ByRef ln3 As Long)
    Public Declare Sub GETKTVdll Lib "REFPRP64.DLL" Alias "_GETKTVdll" (ByRef icomp As Long, ByRef jcomp As Long, ByRef hmodij As String, ByRef fij As Double, ByRef hfmix As String, ByRef hfij As String, ByRef hbinp As String, ByRef hmxrul As String, ByRef ln1 As Long, ByRef ln2 As Long, ByRef ln3 As Long, ByRef ln4 As Long, ByRef ln5 As Long)
    Public Declare Sub GETFIJdll Lib "REFPRP64.DLL" Alias "_GETFIJdll" (ByRef hmodij As String, ByRef fij As Double, ByRef hfij As String, ByRef hmxrul As String, ByRef ln1 As Long, ByRef ln2 As Long, ByRef ln3 As Long)
    Public Declare Sub PREOSdll Lib "REFPRP64.DLL" Alias "_PREOSdll" (ByRef i As Long)
    Public Declare Sub SETAGAdll Lib "REFPRP64.DLL" Alias "_SETAGAdll" (ByRef ierr As Long, ByRef herr As String, ByRef ln1 As Long)
    Public Declare Sub SETNCdll Lib "REFPRP64.DLL" Alias "_SETNCdll" (ByRef i As Long)
    ''' <summary>
    ''' SetRefrigerant9 passes a component index here to choose a single fluid, and 0 before writing
    ''' a blend composition into x.
    ''' </summary>
    Public Declare Sub PUREFLDdll Lib "REFPRP64.DLL" Alias "_PUREFLDdll" (ByRef i As Long)

    ''' <summary>
    ''' The properties from here to BubblePointTemp only read and write their backing fields.
    ''' Setters whose parameter has the same name as the field need Me. to reach the field rather
    ''' than the parameter.
    ''' </summary>
    Public Property herr() As String
        Get
            Return strherr
        End Get
        Set(ByVal strherr As String)
            Me.strherr = strherr
        End Set
    End Property

    Public Property hfmix() As String
        Get
            Return strhfmix
        End Get
        Set(ByVal strhfmix As String)
            Me.strhfmix = strhfmix
        End Set
    End Property

    Public Property hrf() As String
        Get
            Return strhrf
        End Get
        Set(ByVal strhrf As String)
            Me.strhrf = strhrf
        End Set
    End Property

    Public Property htype() As String
        Get
            Return strhtype
        End Get
        Set(ByVal strhtype As String)
            Me.strhtype = strhtype
        End Set
    End Property

    Public Property hmix() As String
        Get
            Return strhmix
        End Get
        Set(ByVal strhmix As String)
            Me.strhmix = strhmix
        End Set
    End Property

    Public Property hcomp() As String
        Get
            Return strhcomp
        End Get
        Set(ByVal strhcomp As String)
            Me.strhcomp = strhcomp
        End Set
    End Property

    Public Property hfld() As String
        Get
            Return strhfld
        End Get
        Set(ByVal strhfld As String)
            Me.strhfld = strhfld
        End Set
    End Property

    Public Property hmxnme() As String
        Get
            Return strhmxnme
        End Get
        Set(ByVal strhmxnme As String)
            Me.strhmxnme = strhmxnme
        End Set
    End Property

    Public Property nc() As Long
        Get
            Return intnc
        End Get
        Set(ByVal intnc As Long)
            Me.intnc = intnc
        End Set
    End Property

    Public Property nc3() As Long
        Get
            Return intnc3
        End Get
        Set(ByVal intnc3 As Long)
            Me.intnc3 = intnc3
        End Set
    End Property

    Public Property t() As Double
        Get
            Return dblt
        End Get
        Set(ByVal dblt As Double)
            Me.dblt = dblt
        End Set
    End Property

    Public Property p() As Double
        Get
            Return dblp
        End Get
        Set(ByVal dblp As Double)
            Me.dblp = dblp
        End Set
    End Property

    Public Property d() As Double
        Get
            Return dbld
        End Get
        Set(ByVal dbld As Double)
            Me.dbld = dbld
        End Set
    End Property

    ''' <summary>
    ''' This holds whatever the last DLL call wrote. SuperHeatEntropy and SuperHeatEnthalpy multiply
    ''' Dv by wm in place, while the other methods leave Dl and Dv as the library returned them.
    ''' </summary>
    Public Property Dl() As Double 'mass density of liquid  in kg/m3
        Get
            Return dblDl
        End Get
        Set(ByVal Value As Double)
            dblDl = Value
        End Set
    End Property

    Public Property Dv() As Double 'mass density of vapor  in kg/m3
        Get
            Return dblDv
        End Get
        Set(ByVal Value As Double)
            dblDv = Value
        End Set
    End Property

    Public Property q() As Double
        Get
            Return dblq
        End Get
        Set(ByVal dblq As Double)
            Me.dblq = dblq
        End Set
    End Property

    Public Property wm() As Double
        Get
            Return dblwm
        End Get
        Set(ByVal dblwm As Double)
            Me.dblwm = dblwm
        End Set
    End Property

    Public Property e() As Double
        Get
            Return dble
        End Get
        Set(ByVal dble As Double)
            Me.dble = dble
        End Set
    End Property

    Public Property h() As Double
        Get
            Return dblh
        End Get
        Set(ByVal dblh As Double)
            Me.dblh = dblh
        End Set
    End Property

    Public Property s() As Double
        Get
            Return dbls
        End Get
        Set(ByVal dbls As Double)
            Me.dbls = dbls
        End Set
    End Property

    Public Property cv() As Double
        Get
            Return dblcv
        End Get
        Set(ByVal dblcv As Double)
            Me.dblcv = dblcv
        End Set
    End Property

    Public Property cp() As Double
        Get
            Return dblcp
        End Get
        Set(ByVal dblcp As Double)
            Me.dblcp = dblcp
        End Set
    End Property

    Public Property w() As Double
        Get
            Return dblw
        End Get
        Set(ByVal dblw As Double)
            Me.dblw = dblw
        End Set
    End Property

    ''' <summary>
    ''' Wraps dblierr. Methods pass this property ByRef to the DLL, so VB copies the returned code
    ''' back into the field after each call.
    ''' </summary>
    Public Property ierr() As Long
        Get
            Return dblierr
        End Get
        Set(ByVal dblierr As Long)
            Me.dblierr = dblierr
        End Set
    End Property

    Public Property hjt() As Double
        Get
            Return dblhjt
        End Get
        Set(ByVal dblhjt As Double)
            Me.dblhjt = dblhjt
        End Set
    End Property

    Public Property hRef() As Double
        Get
            Return dblhRef
        End Get
        Set(ByVal dblhRef As Double)
            Me.dblhRef = dblhRef
        End Set
    End Property

    Public Property sRef() As Double
        Get
            Return dblsRef
        End Get
        Set(ByVal dblsRef As Double)
            Me.dblsRef = dblsRef
        End Set
    End Property

    Public Property TRef() As Double
        Get
            Return dblTref
        End Get
        Set(ByVal dblTref As Double)
            Me.dblTref = dblTref
        End Set
    End Property

    Public Property pRef() As Double
        Get
            Return dblpref
        End Get
        Set(ByVal dblpref As Double)
            Me.dblpref = dblpref
        End Set
    End Property

    ''' <summary>
    ''' Methods in this class that take a parameter named phase shadow this property, so they never
    ''' read or change it.
    ''' </summary>
    Public Property phase() As Long
        Get
            Return intphase
        End Get
        Set(ByVal intphase As Long)
            Me.intphase = intphase
        End Set
    End Property
    ''' <summary>
    ''' Receives Cp from the flash calls in T_ps, T_pe, CalcEnthalpy_Entropy and Quality. This is
    ''' separate from cp, which the SuperHeat methods fill through TPFLSHdll.
    ''' </summary>
    Public Property cpcalc() As Double
        Get
            Return dblcpcalc
        End Get
        Set(ByVal dblcpcalc As Double)
            Me.dblcpcalc = dblcpcalc
        End Set
    End Property

    Public Property cvcalc() As Double
        Get
            Return dblcvcalc
        End Get
        Set(ByVal dblcvcalc As Double)
            Me.dblcvcalc = dblcvcalc
        End Set
    End Property
    ''' <summary>
    ''' Set by CalculateLiquidTemp to the saturated liquid temperature at the condensing pressure,
    ''' in the caller's display units.
    ''' </summary>
    Public Property BubblePointTemp() As Double
        Get
            Return dblBubblePointTemp
        End Get
        Set(ByVal dblBubblePointTemp As Double)
            Me.dblBubblePointTemp = dblBubblePointTemp
        End Set
    End Property
    ''' <summary>
    ''' English selects °F, psi and Btu/lb; SI selects °C and kJ/kg.
    ''' </summary>
    Public Enum EnumUnit
        English = 1
        SI = 2
    End Enum
    ''' <summary>
    ''' Shared, so a value set through any instance applies to every instance of this class.
    ''' </summary>
    Public Shared Property Unit() As EnumUnit
        Get
            Return _enumUnit
        End Get
        Set(ByVal value As EnumUnit)
            _enumUnit = value
        End Set
    End Property
    ''' <summary>
    ''' Trims and upper-cases the name, then prefixes "R" for the bare numbers listed. For example,
    ''' " 410a " becomes "410A" and then "R410A", while "r22" becomes "R22" and is returned without
    ''' a second prefix. Numbers not in the list, such as "32", come back without the prefix.
    ''' </summary>
    Public Function Frig(ByVal Refrigerant As String) As String
        Refrigerant = Trim(UCase(Refrigerant))
        ' Only these exact upper-case strings get the "R" prefix; any other text is returned
        ' trimmed and upper-cased.
        If Refrigerant = "22" Or Refrigerant = "134A" Or Refrigerant = "404A" Or _
            Refrigerant = "502" Or Refrigerant = "12" Or Refrigerant = "507" Or _
            Refrigerant = "407C" Or Refrigerant = "410A" Or Refrigerant = "11" Or _
            Refrigerant = "290" Or Refrigerant = "23" Or Refrigerant = "407A" Or _
            Refrigerant = "744" Or Refrigerant = "717" Or Refrigerant = "407F" Then
            Return "R" & Refrigerant
        Else
            Return Refrigerant
        End If
    End Function
    ''' <summary>
    ''' An enum field defaults to 0, which is neither English nor SI until Unit is assigned.
    ''' </summary>
    Private Shared _enumUnit As EnumUnit
    ''' <summary>
    ''' Base directory of the current AppDomain, captured when the instance is built.
    ''' InitializeRefProp builds the fluids path from the same call.
    ''' </summary>
    Public test As String = System.AppDomain.CurrentDomain.BaseDirectory()

    '* This routine does not protect against illegal values being passed to it
    '* The subroutine is as such not intended to be called directly by the user
    <VBFixedString(10000)> Dim hfld1 As Char
    ''' <summary>
    ''' Chooses a refrigerant within the fluid set the DLL has already loaded. For a single fluid,
    ''' the component index k goes to PUREFLDdll and x(k) is set to 1. For a blend, PUREFLDdll(0) is
    ''' called and the listed fractions are written at their component positions. The indexes
    ''' therefore refer to the component order of that loaded set, and the name must match a case
    ''' after Frig normalises it.
    ''' </summary>
    Public Sub SetRefrigerant9(ByVal RefrigerantName As String)
        Dim k As Long
        Try
            RefrigerantName = Frig(RefrigerantName)
            ' Clears all 21 slots. If the name matches no case, x stays all zero, PUREFLDdll is
            ' not called, and SETREFdll still runs below.
            For i As Integer = 0 To 20
                x(i) = 0
            Next
            Select Case RefrigerantName
                Case "R12"
                    k = 6
                    PUREFLDdll(k)
                    x(6) = 1
                Case "R22"
                    k = 7
                    PUREFLDdll(k)
                    x(7) = 1
                Case "R32"
                    k = 2
                    PUREFLDdll(k)
                    x(2) = 1
                Case "R134a", "R134A"
                    k = 4
                    PUREFLDdll(k)
                    x(4) = 1
                Case "R123"
                    k = 11
                    PUREFLDdll(k)
                    x(11) = 1
                Case "R290"
                    k = 1
                    PUREFLDdll(k)
                    x(1) = 1
                Case "R600a", "R600A"
                    k = 8
                    PUREFLDdll(k)
                    x(8) = 1
                Case "R744"
                    k = 9
                    PUREFLDdll(k)
                    x(9) = 1
                Case "R717"
                    k = 10
                    PUREFLDdll(k)
                    x(10) = 1
                Case "R404A"
                    ' The three fractions sum to 1: 0.357816784026318 + 0.0382639950410712 +
                    ' 0.603919220932611 = 1.0 within rounding. The other blends below follow the
                    ' same rule.
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.357816784026318 '   ! R125
                    x(4) = 0.0382639950410712 '  ! R134a
                    x(5) = 0.603919220932611 '   ! R143a
                Case "R407C"
                    k = 0
                    PUREFLDdll(k)
                    x(2) = 0.381109419953993 '   ! R32
                    x(3) = 0.179558888662016 '   ! R125
                    x(4) = 0.439331691383991 '   ! R134a
                Case "R410A"
                    k = 0
                    PUREFLDdll(k)
                    ' 0.697614699375863 + 0.302385300624138 = 1.000000000000001, so the
                    ' two-component blend is complete.
                    x(2) = 0.697614699375863 '   ! R32
                    x(3) = 0.302385300624138 '   ! R125
                Case "R422D"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.596291711495645 '   ! R125
                    x(4) = 0.339399053279791 '   ! R134a
                    x(8) = 0.064309235224564 '   ! R600a
                Case "R507A", "R507"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.411839711774438 '   ! R125
                    x(5) = 0.588160288225562 '   ! R143a
                Case "R422A"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.805501067600345 '   ! R125
                    x(4) = 0.128043250123554 '   ! R134a
                    x(8) = 0.0664556822761011 '  ! R600a
                Case "R417A"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.414456113615123 '   ! R125
                    x(4) = 0.523100248809492 '   ! R134a
                    x(12) = 0.0624436375753851 ' ! R600
                Case "R427A"
                    k = 0
                    PUREFLDdll(k)
                    x(2) = 0.260775797534104 '   ! R32    
                    x(3) = 0.188391404795509 '   ! R125  
                    x(5) = 0.107618901019853 '   ! R143a (blend spec is R22)
                    x(4) = 0.443213896650535 '   ! R134a
                Case "R407A"
                    k = 0
                    PUREFLDdll(k)
                    x(2) = 0.346419854360797 '   ! R32
                    x(3) = 0.300315552114308 '   ! R125
                    x(4) = 0.353264593524896 '   ! R134a
                Case "R407F" 'added 20-Sep-06
                    k = 0
                    PUREFLDdll(k)
                    x(4) = 0.321696210133311 '   !  R134a
                    x(3) = 0.205109095413331 '   !  R125
                    x(2) = 0.473194694453358 '   !  R32
                Case "R502"
                    k = 0
                    PUREFLDdll(k)
                    x(7) = 0.629994467193889 '   ! R22
                    x(13) = 0.370005532806111 '  ! R115
                Case "R401A"
                    k = 0
                    PUREFLDdll(k)
                    x(7) = 0.578854210704231 '   ! R22    
                    x(14) = 0.185871453986601 '  ! R124   
                    x(15) = 0.235274335309169 '  ! R142B
                Case "R401B"
                    k = 0
                    PUREFLDdll(k)
                    x(7) = 0.654924685341436 '   ! R22
                    x(14) = 0.154607382276918 '  ! R124
                    x(15) = 0.190467932381646 '  ! R142B
                Case "R402A"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.507659889396724 '   ! R125    
                    x(1) = 0.0460590346231213 '  ! R290
                    x(7) = 0.446281075980154 '   ! R22
                Case "R402B"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.299858744498276 '   ! R125
                    x(1) = 0.0429562491180057 '  ! R290
                    x(7) = 0.657185006383719 '   ! R22
                Case "R408A"
                    k = 0
                    PUREFLDdll(k)
                    x(3) = 0.0507496395780536 '  ! R125
                    x(5) = 0.476277681499092 '   ! R143a
                    x(7) = 0.472972678922854 '   ! R22
                Case "R409A" 'added 05-Oct-06
                    k = 0
                    PUREFLDdll(k)
                    x(7) = 0.676088021274302 '   ! R22
                    x(15) = 0.178481953421098 '  ! R142B
                    x(16) = 0.1454300253046 '  ! R600
            End Select
            ' Sets the reference state named by hrf with flag 2 and writes the reference enthalpy,
            ' entropy, temperature and pressure into hRef, sRef, TRef and pRef. VB passes those
            ' properties through temporaries and writes them back after the call. The lengths 3
            ' and 255 match the three-letter hrf and the padded herr.
            SETREFdll(hrf, 2, x(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
        Catch ex As Exception
            ' The exception text is built and discarded, so callers get no signal of a failure. x
            ' and the reference values stay as they were when the exception occurred.
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Sets the fluid search path, the mixing file name, the reference name and padded string
    ''' buffers, then picks the fluid. Blends go through SETMIXdll and SETUPdll; pure fluids go
    ''' through SETUPdll only. strStatus becomes "success" when SETUPdll leaves ierr at 0, the
    ''' ErrorMessage text otherwise, or an empty string for a code ErrorMessage does not list. An
    ''' exception leaves strStatus unchanged.
    ''' </summary>
    Public Sub InitializeRefProp(ByVal RefrigerantName As String, ByRef strStatus As String)
        Try
            Dim strErr As String = ""
            ' Fluid and mixture files are looked up in a fluids folder under the application base
            ' directory. The padding lets the string cover the 255-character length given to
            ' SETPATHdll.
            hpath = System.AppDomain.CurrentDomain.BaseDirectory() & "fluids\" & Space(255)
            SETPATHdll(hpath, 255)
            hfmix = "hmx.bnc" & Space(255) 'changed 31-May-07
            hrf = "ASH"
            ' Padded to 10000 characters to match the 10000 length given to SETMIXdll and
            ' SETUPdll. InitializeRefrigerant replaces this value for the pure fluids it knows.
            hfld = "" & Space(10000)
            herr = "" & Space(255)
            ' Starts at a nonzero value, so the status only reads as success if SETUPdll sets the
            ' code to 0.
            ierr = 999
            nc = 1
            Dim blnMixtures As Boolean
            ' hfld and hmxnme are properties passed ByRef, so whatever InitializeRefrigerant
            ' assigns is copied back into their backing fields when it returns.
            InitializeRefrigerant(RefrigerantName, hfld, hmxnme, blnMixtures)
            If blnMixtures = True Then
                ' Blends load their .mix file here. nc is passed ByRef as the component-count
                ' argument, and the lengths 255, 255, 3, 10000 and 255 belong, in order, to
                ' hmxnme, hfmix, hrf, hfld and herr.
                SETMIXdll(hmxnme, hfmix, hrf, nc, hfld, x, ierr, herr, 255, 255, 3, 10000, 255)
            End If
            ' Runs for both pure fluids and blends, using nc and hfld as they stand after the
            ' optional mixture step. Its ierr alone decides the reported status.
            SETUPdll(nc, hfld, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            If ierr <> 0 Then
                ErrorMessage(ierr, strErr)
                strStatus = strErr
            Else
                strStatus = "success"
            End If
        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' English-only: takes psia and Btu/lb·R and returns °F. Entropy becomes kJ/kg·K and then molar
    ''' (times wm), and pressure becomes kPa, for example 100 psi → 689 475.7 Pa → 689.476 kPa. Any
    ''' DLL error code gives -999. A runtime error jumps to L0 and returns tmp1, which is 0 unless
    ''' the flash already wrote it. The flash also overwrites the shared d, Dl, Dv, q, e, h, cvcalc,
    ''' cpcalc and w.
    ''' </summary>
    Public Function T_ps(ByVal Pressure As Double, ByVal Entropy As Double) As Double
        Dim tmp1 As Double
        On Error GoTo L0
        ' Converts to kJ/kg·K before the wm multiplication two lines below turns it into a molar
        ' value.
        Entropy = UnitConversion.UnitConvert(Entropy, UConversion.BTULBR_To_KJKGK, 9)
        Pressure = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000
        WMOLdll(x, wm)
        Entropy = Entropy * wm
        PSFLSHdll(Pressure, Entropy, x, tmp1, d, Dl, Dv, xliq, xvap, q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
        If ierr <> 0 Then
            T_ps = -999
            Exit Function
        End If
        T_ps = UnitConversion.UnitConvert(tmp1, UConversion.K_To_F, 9)
        Exit Function
L0:
        Return tmp1
    End Function
    ''' <summary>
    ''' Returns the liquid temperature as a one-decimal string: the saturated liquid temperature at
    ''' the condensing pressure minus the subcooling SC. The condensing pressure is the dew pressure
    ''' at CT. For a single fluid the dew and bubble temperatures coincide, so CT 100 with SC 10
    ''' gives "90.0". If initialisation does not report "success", or an exception occurs, nothing
    ''' is assigned and the function returns Nothing.
    ''' </summary>
    Public Function CalculateLiquidTemp(ByVal CT As Double, ByVal ET As Double, ByVal SC As Double, ByVal Ref As String, ByVal Units As String, Optional ByVal blnSkipRefrigerantSplit As Boolean = False) As String

        Try
            Dim dblTemp As Double
            Dim dblSubCoolTemp As Double
            Dim dblCondensingPressure As Double
            Dim ReturnValue As String
            Dim RefrigerantName As String

            ' The Units argument is replaced by the shared Unit of clsRefProp8: "E" for English
            ' and "S" for anything else, including an unset value of 0.
            Units = IIf(clsRefProp8.Unit = clsRefProp8.EnumUnit.English, "E", "S")
            ' Passing True skips name handling and initialisation and uses whatever fluid the DLL
            ' and x already hold.
            If blnSkipRefrigerantSplit = False Then
                ReturnValue = "" 'Initializing 
                Dim Refrig1() As String
                ' A hyphenated name joins its first two pieces, so "R-404A" becomes "R404A".
                ' Pieces after the second are dropped.
                If Ref.Contains("-") Then
                    Refrig1 = Split(Ref, "-")
                    RefrigerantName = Refrig1(0) & Refrig1(1)
                Else
                    RefrigerantName = Ref
                End If
                hrf = "ASH"
                InitializeRefProp(RefrigerantName, ReturnValue)
                If ReturnValue = "success" Then
                    ' Dew-point (phase 2) absolute pressure at the condensing temperature CT.
                    dblCondensingPressure = SaturationPressure(CT, 2, Units, "A") 'Dry baulb temp.
                    ' Bubble-point (phase 1) temperature at that pressure. For a blend with glide
                    ' this is below CT, and the subcooling is measured from it.
                    dblTemp = SaturationTemperature(dblCondensingPressure, 1, Units, "A")
                    BubblePointTemp = dblTemp
                    dblSubCoolTemp = dblTemp - SC 'Converting the subcooling to liquid temp by substaracting the temp. from the bubblepoint temp..
                    CalculateLiquidTemp = Format(Convert.ToDouble(dblSubCoolTemp), "0.0")
                End If
            Else
                dblCondensingPressure = SaturationPressure(CT, 2, Units, "A") 'Dry baulb temp.
                dblTemp = SaturationTemperature(dblCondensingPressure, 1, Units, "A")
                BubblePointTemp = dblTemp
                dblSubCoolTemp = dblTemp - SC 'Converting the subcooling to liquid temp by substaracting the temp. from the bubblepoint temp..
                CalculateLiquidTemp = Format(Convert.ToDouble(dblSubCoolTemp), "0.0")
            End If

        Catch ex As Exception

        End Try


    End Function


    ''' <summary>
    ''' Maps a refrigerant name to a pure-fluid file, setting nc to 1, or to a padded .mix file name
    ''' with blnMixtures set to True. The name is not normalised here, so it must match a case
    ''' exactly; for example "R134a" and "R134A" are both accepted. For an unknown name, hfld,
    ''' hmxnme and blnMixtures keep the values passed in, but x is still cleared.
    ''' </summary>
    Public Sub InitializeRefrigerant(ByVal RefrigerantName As String, ByRef hfld As String, Optional ByRef hmxnme As String = "", Optional ByRef blnMixtures As Boolean = False)
        Try

            ' Clears every composition slot before a new fluid is chosen, as SetRefrigerant9 does.
            For i As Integer = 0 To 20
                x(i) = 0
            Next
            Select Case RefrigerantName
                Case "R12"
                    ' The file name ends with "|", the separator of the fluid-file list that
                    ' SETUPdll reads from hfld.
                    hfld = "R12.FLD|"
                    nc = 1

                Case "R22"
                    hfld = "R22.FLD|"
                    nc = 1

                Case "R32"
                    hfld = "R32.FLD|"
                    nc = 1

                Case "R134a"
                    hfld = "R134A.FLD|"
                    nc = 1

                Case "R134A"
                    hfld = "R134A.FLD|"
                    nc = 1

                Case "R123"
                    hfld = "R123.FLD|"
                    nc = 1

                Case "R290"
                    hfld = "PROPANE.FLD|"
                    nc = 1

                Case "R600a"
                    hfld = "ISOBUTAN.FLD|"
                    nc = 1

                Case "R744"
                    hfld = "CO2.FLD|"
                    nc = 1

                Case "R717"
                    hfld = "AMMONIA.FLD|"
                    nc = 1

                Case "R404A"
                    ' Padded with 255 spaces to cover the 255 length that InitializeRefProp passes
                    ' for hmxnme to SETMIXdll.
                    hmxnme = "R404A.mix" & Space(255)
                    blnMixtures = True

                Case "R407C"
                    hmxnme = "R407C.mix" & Space(255)
                    blnMixtures = True

                Case "R410A"
                    hmxnme = "R410A.mix" & Space(255)
                    blnMixtures = True

                Case "R422D"
                    hmxnme = "R422D.mix" & Space(255)
                    blnMixtures = True

                Case "R507A", "R507"
                    hmxnme = "R507A.mix" & Space(255)
                    blnMixtures = True

                Case "R422A"
                    hmxnme = "R422A.mix" & Space(255)
                    blnMixtures = True

                Case "R417A"
                    hmxnme = "R417A.mix" & Space(255)
                    blnMixtures = True

                Case "R427A"
                    hmxnme = "R427A.mix" & Space(255)
                    blnMixtures = True

                Case "R407A"
                    hmxnme = "R407A.mix" & Space(255)
                    blnMixtures = True

                Case "R502"
                    hmxnme = "R502.mix" & Space(255)
                    blnMixtures = True

                Case "R401A"
                    hmxnme = "R401A.mix" & Space(255)
                    blnMixtures = True

                Case "R401B"
                    hmxnme = "R401B.mix" & Space(255)
                    blnMixtures = True

                Case "R402A"
                    hmxnme = "R402A.mix" & Space(255)
                    blnMixtures = True

                Case "R402B"
                    hmxnme = "R402B.mix" & Space(255)
                    blnMixtures = True

                Case "R408A"
                    hmxnme = "R408A.mix" & Space(255)
                    blnMixtures = True

                Case "R409A"
                    hmxnme = "R409A.mix" & Space(255)
                    blnMixtures = True

            End Select
        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub
    ''' <summary>
    ''' Translates a setup error code into text. Codes not listed, including 0, leave Message as the
    ''' caller passed it. InitializeRefProp passes an empty string, so an unlisted code gives an
    ''' empty status. The Long code widens to Double on the way in.
    ''' </summary>
    Public Sub ErrorMessage(ByVal ierr As Double, ByRef Message As String)
        Select Case ierr
            Case 101
                Message = "Error in opening File"
            Case 102
                Message = " error in file or premature end of file"
            ' Matches the negative value -103, unlike the positive codes around it.
            Case -103
                Message = "unknown model encountered in file"
            Case 104
                Message = "error in setup of model"
            Case 105
                Message = "specified model not found"
            Case 106
                Message = "cp0 equation not found"
            Case 111
                Message = "error in opening mixture file"
            Case 112
                Message = "mixture file of wrong type"
            Case 113
                Message = "nc outside of bounds"
            Case 114
                Message = "nc<>nc from setmod"
        End Select

    End Sub
    ''' <summary>
    ''' Converts the temperature to kelvin, calls SATTdll for the given side, and returns the
    ''' pressure. English results are in psia, or psig after subtracting 14.7. SI results are in
    ''' bar: for example 1000 kPa / 1000 × 10 = 10 bar absolute, or 10 − 1.01325 = 8.98675 bar
    ''' gauge. Any units other than "E" count as SI, and any pressuretype other than "A" counts as
    ''' gauge. An exception returns 0.
    ''' </summary>
    Public Function SaturationPressure(ByVal Temperature As Double, ByVal phase As Integer, ByVal units As String, ByVal pressuretype As String) As Double
        Try
            Dim t1 As Double ' temperature

            ' p, Dl and Dv are cleared before every call, so no value from an earlier call is
            ' presented as this result.
            p = 0
            Dl = 0
            Dv = 0
            If units = "E" Then
                t = UnitConversion.UnitConvert(Temperature, UConversion.F_To_K, 9)
            Else
                t = UnitConversion.UnitConvert(Temperature, UConversion.Celcius_To_Kelvin, 9)
            End If
            ' The DLL receives the temperature through the local t1, and t is refreshed from it
            ' afterwards, so t keeps the kelvin value used for this saturation state.
            t1 = t
            SATTdll(t1, x, phase, p, Dl, Dv, xliq, xvap, ierr, herr, 255)
            t = t1
            If units = "E" Then
                If pressuretype = "A" Then
                    ' p from the DLL is in kPa, so multiplying by 1000 gives Pa before the psi
                    ' conversion.
                    SaturationPressure = UnitConversion.UnitConvert(p * 1000, UConversion.PA_To_PSI, 9)
                Else
                    SaturationPressure = UnitConversion.UnitConvert(p * 1000, UConversion.PA_To_PSI, 9) - ABSPrtoGaugePrinEng
                End If
            Else
                If pressuretype = "A" Then
                    SaturationPressure = (p / 1000) * 10
                Else
                    SaturationPressure = (p / 1000) * 10 - ABSPrtoGaugePrinSI / BARtoMPA
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function
    ''' <summary>
    ''' Returns the enthalpy at a given pressure and entropy. English pressure can be absolute or
    ''' gauge; SI pressure is always taken as absolute bar, for example 10 bar × 1000 / 10 = 1000
    ''' kPa. Entropy is made molar with wm, PSFLSHdll finds the state, and the molar enthalpy
    ''' divided by wm gives kJ/kg, converted to Btu/lb for English. An exception returns 0.
    ''' </summary>
    Public Function CalcEnthalpy_Entropy(ByVal p As Double, ByVal s As Double, ByVal units As String, ByVal strPressureType As String) As Double
        Try
            Dim t1, p1, h1, s1, w1, denv, denl, xl1, xv1, q1, r As Double
            q1 = 0
            denv = 0
            denl = 0
            xl1 = 0
            w1 = 0
            xv1 = 0
            p1 = 0
            s1 = 0
            t1 = 0
            h1 = 0
            Dl = 0
            Dv = 0

            If units = "E" Then
                If strPressureType = "A" Then
                    p1 = UnitConversion.UnitConvert(p, UConversion.PSI_To_PA, 9) / 1000
                Else
                    p1 = UnitConversion.UnitConvert(p + ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000
                End If
            Else
                p1 = p * 1000 / 10
            End If
            'convert specific v & s to molar

            WMOLdll(x, wm)
            ' Multiplying by wm turns the per-mass entropy into the molar value PSFLSHdll expects.
            ' In the English branch the unit conversion is applied to the already scaled value.
            s1 = s * wm
            If units = "E" Then
                s1 = UnitConversion.UnitConvert(s1, UConversion.BTULB_To_KJKG, 9) / 0.555555555555556
            Else
            End If
            ' Writes the shared d, Dl, Dv, e, cvcalc and cpcalc as side effects. Only the enthalpy
            ' h1 is used for the result.
            PSFLSHdll(p1, s1, x, t1, d, Dl, Dv, xliq, xvap, q1, e, h1, cvcalc, cpcalc, w1, ierr, herr, 255)

            ' Dividing the molar enthalpy by g/mol gives kJ/kg. For example, 20 000 J/mol with wm
            ' 100 gives 200 kJ/kg.
            h1 = h1 / wm
            r = 0
            If units = "E" Then
                CalcEnthalpy_Entropy = UnitConversion.UnitConvert(h1, UConversion.KJKG_To_BTULB, 9)
            Else
                CalcEnthalpy_Entropy = h1
            End If

            CalcEnthalpy_Entropy = CalcEnthalpy_Entropy

        Catch ex As Exception
            ex.ToString()

        End Try
    End Function

    ''' <summary>
    ''' Saturation enthalpy at a temperature. Enthalpy is evaluated at the vapour density Dv for
    ''' phase 2 and at the liquid density Dl otherwise, as returned by SATTdll. It returns 0 on an
    ''' exception.
    ''' </summary>
    Public Function SaturationEnthalpy(ByVal Temperature As Double, ByVal phase As Integer, ByVal units As String) As Double
        Try
            Dim t1 As Double ' temperature


            If units = "E" Then
                t = UnitConversion.UnitConvert(Temperature, UConversion.F_To_K, 9)
            Else
                t = UnitConversion.UnitConvert(Temperature, UConversion.Celcius_To_Kelvin, 9)
            End If
            ' Sets the error code to a nonzero value and gives herr a 255-space buffer before
            ' SATTdll, matching the 255 length passed with it.
            ierr = 999
            herr = Space(255)
            t1 = t
            SATTdll(t1, x, phase, p, Dl, Dv, xliq, xvap, ierr, herr, 255)
            t = t1

            Dim mytemp As Double = t
            ' Phase 2 uses the vapour density from SATTdll and every other value uses the liquid
            ' density, so phase 0 or 3 reads the liquid side.
            Dim myDensity As Double = If(phase = 2, Dv, Dl)
            Dim myEnthalpy As Double = h
            ' Local copies carry t, the density and h through the ByRef call and are written back
            ' afterwards. The enthalpy comes back molar.
            ENTHALdll(mytemp, myDensity, x, myEnthalpy)

            h = myEnthalpy
            If phase = 2 Then Dv = myDensity Else Dl = myDensity
            t = mytemp
            WMOLdll(x, wm)
            ' Per-mass enthalpy in kJ/kg, which is returned as is for SI or converted to Btu/lb
            ' for English.
            h = h / wm
            If units = "E" Then
                SaturationEnthalpy = UnitConversion.UnitConvert(h, UConversion.KJKG_To_BTULB, 9)
            Else
                SaturationEnthalpy = h
            End If

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function
    ''' <summary>
    ''' English-only: takes psia and Btu/lb and returns °F. The enthalpy is made molar with wm, and
    ''' PHFLSHdll is tried up to three times, stopping at the first call with ierr 0. A nonzero code
    ''' after all three attempts returns -999. A runtime error jumps to L0 and returns tmp1, which
    ''' starts at 0. The shared outputs are cleared first, so a failed flash does not leave a
    ''' previous state in them.
    ''' </summary>
    Public Function T_pe(ByVal Pressure As Double, ByVal Enthalpy As Double) As Double
        Dim tmp1 As Double
        Dim i As Integer

        On Error GoTo L0

        ' Stores the converted enthalpy in the shared h, which becomes molar two lines later and
        ' is left there after the call.
        h = UnitConversion.UnitConvert(Enthalpy, UConversion.BTULB_To_KJKG, 9)
        Pressure = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000
        wm = 0
        tmp1 = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        s = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        e = 0
        xvap(1) = 0
        xliq(1) = 0
        ierr = 0
        WMOLdll(x, wm)
        h = h * wm
        ' Each attempt uses the same inputs. With a failure followed by a success, the loop stops
        ' after two calls.
        For i = 0 To 2
            PHFLSHdll(Pressure, h, x, tmp1, d, Dl, Dv, xliq, xvap, q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next i
        If ierr <> 0 Then
            T_pe = -999
            Exit Function
        End If
        T_pe = UnitConversion.UnitConvert(tmp1, UConversion.K_To_F, 9)
        Exit Function
L0:
        Return tmp1
    End Function

    ''' <summary>
    ''' Returns saturated liquid (phase 1) or, for any other phase value, saturated vapour enthalpy
    ''' at a pressure. SI gauge input adds 1.01325 bar, for example (5 + 1.01325) × 1000 / 10 =
    ''' 601.325 kPa. SATPdll supplies t, Dl and Dv, and ENTHALdll evaluates the molar enthalpy at
    ''' the chosen density. Dividing by wm gives kJ/kg, converted to Btu/lb for English. Unlike
    ''' SaturationEnthalpy, the liquid side is chosen only by phase = 1.
    ''' </summary>
    Public Function SaturationEnthalpy_Pressure(ByVal Pressure As Double, ByVal phase As Integer, ByVal units As String, ByVal strpressuretype As String) As Double
        Try

            If units = "E" Then
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000
                Else
                    p = UnitConversion.UnitConvert(Pressure + ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000
                End If
            Else
                If strpressuretype = "A" Then
                    p = Pressure * 1000 / 10
                Else
                    p = (Pressure + ABSPrtoGaugePrinSI / BARtoMPA) * 1000 / 10
                End If
            End If
            ' Writes the saturation temperature into the shared t, which both branches below read.
            SATPdll(p, x, phase, t, Dl, Dv, xliq, xvap, ierr, herr, 255)

            If phase = 1 Then
                Dim mytemp As Double = t
                Dim myDensity As Double = Dl
                Dim myEnthalpy As Double = h
                ENTHALdll(mytemp, myDensity, x, myEnthalpy)

                h = myEnthalpy
                Dl = myDensity
                t = mytemp

            Else
                Dim mytemp As Double = t
                Dim myDensity As Double = Dv
                Dim myEnthalpy As Double = h

                ENTHALdll(mytemp, myDensity, x, myEnthalpy)
                h = myEnthalpy
                Dv = myDensity
                t = mytemp
            End If
            ' wm is refreshed here, so the division does not rely on a value left by another
            ' method.
            WMOLdll(x, wm)
            h = h / wm
            If units = "E" Then
                SaturationEnthalpy_Pressure = UnitConversion.UnitConvert(h, UConversion.KJKG_To_BTULB, 9)
            Else
                SaturationEnthalpy_Pressure = h
            End If

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function
    ''' <summary>
    ''' Converts the pressure to kPa, absolute or gauge, then asks SATPdll for the saturation
    ''' temperature on the requested side and returns it in °F or °C. For example, SI 10 bar
    ''' absolute gives 1000 kPa. The local p1 carries the pressure through the call and is copied
    ''' back into p. An exception returns 0.
    ''' </summary>
    Public Function SaturationTemperature(ByVal Pressure As Double, ByVal phase As Integer, ByVal units As String, ByVal strpressuretype As String) As Double
        Try
            Dim p1 As Double

            If units = "E" Then
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000
                Else
                    p = UnitConversion.UnitConvert(Pressure + ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000
                End If
            Else
                If strpressuretype = "A" Then
                    p = Pressure * 1000 / 10
                Else

                    p = (Pressure + ABSPrtoGaugePrinSI / BARtoMPA) * 1000 / 10
                End If
            End If
            p1 = p
            SATPdll(p1, x, phase, t, Dl, Dv, xliq, xvap, ierr, herr, 255)
            p = p1
            If units = "E" Then
                SaturationTemperature = UnitConversion.UnitConvert(t, UConversion.K_To_F, 9)
            Else
                SaturationTemperature = UnitConversion.UnitConvert(t, UConversion.Kelvin_To_Celcius, 9)
            End If

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Returns Cp at a given pressure and per-mass enthalpy. SI pressure is read as absolute bar
    ''' (×100 gives kPa), and English pressure can be gauge. The enthalpy is made molar with wm, and
    ''' PHFLSHdll writes t, d, Dl and Dv into the shared properties. An exception returns 0.
    ''' </summary>
    Public Function SpecificHeat(ByVal P As Double, ByVal E As Double, ByVal units As String, ByVal strPressureType As String) As Double
        Try

            Dim p1, e1, h1, s1, w1, q1, Cp, Cv, CpFactor As Double
            Dim i As Double

            q1 = 0
            e1 = 0
            s1 = 0
            Cv = 0
            Cp = 0
            w1 = 0
            i = 0
            p1 = 0
            h1 = 0
            Dl = 0
            Dv = 0
            If units = "E" Then
                If strPressureType = "A" Then
                    p1 = UnitConversion.UnitConvert(P, UConversion.PSI_To_PA, 9) / 1000
                Else

                    p1 = UnitConversion.UnitConvert(P + ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000
                End If
            Else
                p1 = P * 1000 / 10
            End If
            WMOLdll(x, wm)
            ' Scales by wm before the English unit conversion. Both steps are multiplications, so
            ' their order does not change the result.
            h1 = E * wm
            If units = "E" Then
                h1 = UnitConversion.UnitConvert(h1, UConversion.BTULB_To_KJKG, 9)
            Else
            End If

            PHFLSHdll(p1, h1, x, t, d, Dl, Dv, xliq, xvap, q1, e1, s1, Cv, Cp, w1, ierr, herr, i)
            SpecificHeat = Cp
            If units = "E" Then
                ' The English factor converts one kJ/kg·K to Btu/lb·R and divides by wm, so
                ' multiplying the molar Cp gives a per-mass value in English units.
                CpFactor = UnitConversion.UnitConvert(1, UConversion.KJKGK_To_BTULBR, 9) / wm
                CpFactor = CpFactor * Cp
                SpecificHeat = CpFactor
            Else
                SpecificHeat = Cp
            End If
            SpecificHeat = SpecificHeat

        Catch ex As Exception
            ex.ToString()
            SpecificHeat = 0
        End Try
    End Function

    ''' <summary>
    ''' Needs t, Dl or Dv and x from an earlier saturation call such as SaturationPressure or
    ''' SaturationTemperature. It takes the vapour density for phase 2 and the liquid density
    ''' otherwise, runs THERMdll at that temperature and density, and returns per-mass enthalpy and
    ''' entropy and mass density through the ByRef arguments. The local hv shadows the public field
    ''' hv, which is left untouched.
    ''' </summary>
    Public Sub ThermalQuantity(ByVal phase As Integer, ByVal units As String, ByRef SaturationEnthalpy As Double, ByRef SaturationEntropy As Double, ByRef SaturatedDensity As Double)
        Try
            Dim sv, hv, denv As Double
            If phase = 2 Then    'vapor
                ' Only the vapour branch sets the quality to 1; the liquid branch leaves q as the
                ' last call left it.
                d = Dv
                q = 1
            Else
                d = Dl
            End If
            THERMdll(t, d, x, p, e, h, s, cvcalc, cpcalc, w, hjt)

            WMOLdll(x, wm)
            hv = h / wm
            sv = s / wm
            ' Multiplying the molar density by g/mol gives a mass density.
            denv = d * wm

            If units = "E" Then
                SaturatedDensity = UnitConversion.UnitConvert(denv, UConversion.Ft3LB_To_M3Kg, 9)

                SaturationEnthalpy = UnitConversion.UnitConvert(hv, UConversion.KJKG_To_BTULB, 9) 'hv in  Btu/pd
                SaturationEntropy = UnitConversion.UnitConvert(sv, UConversion.KJKGK_To_BTULBR, 9) 'sv in  Btu/pdR
            Else
                SaturatedDensity = denv
                SaturationEnthalpy = hv
                SaturationEntropy = sv
            End If
        Catch ex As Exception
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Returns nothing: PHFLSHdll writes quality and the rest of the state into the shared q, t, d,
    ''' Dl, Dv, e, s, cvcalc, cpcalc and w for the caller to read. Here SI pressure is scaled as
    ''' megapascals, unlike the bar inputs elsewhere: 1.5 gives 1500 kPa absolute, or 1601.325 kPa
    ''' as gauge. It does not call WMOLdll, so wm must already hold the molar mass of x, for example
    ''' from MolecularWeight. Exceptions are ignored.
    ''' </summary>
    Public Sub Quality(ByVal Pressure As Double, ByVal enthalpy As Double, ByVal units As String, ByVal strpressuretype As String)
        Try

            If units = "E" Then
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 3) / 1000
                Else
                    p = UnitConversion.UnitConvert((Pressure + ABSPrtoGaugePrinEng), UConversion.PSI_To_PA, 3) / 1000
                End If
            Else
                If strpressuretype = "A" Then
                    p = Pressure * 1000
                Else

                    p = ((Pressure + ABSPrtoGaugePrinSI) * 1000)
                End If
            End If

            If units = "E" Then
                h = enthalpy * wm * 2.32444
            Else
                h = enthalpy * wm
            End If
            PHFLSHdll(p, h, x, t, d, Dl, Dv, xliq, xvap, q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Refreshes wm for the current x; Quality depends on this having been run. The phase argument
    ''' is not read.
    ''' </summary>
    Public Sub MolecularWeight(ByVal phase As Integer)
        Try
            WMOLdll(x, wm)
        Catch ex As Exception
            ex.ToString()


        End Try

    End Sub
    ''' <summary>
    ''' Returns entropy at a given temperature and pressure from TPFLSHdll. SI pressure is bar times
    ''' 100, giving kPa; English pressure is psia. Molar entropy divided by wm gives kJ/kg·K,
    ''' converted to Btu/lb·R for English. SuperHeat is always 0, so "sh" and any other Sat_or_Sup
    ''' value give the same SI result. The flash also writes the shared cv and cp, not cvcalc and
    ''' cpcalc.
    ''' </summary>
    Public Function SuperHeatEntropy(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        Try

            Dim SuperHeat As Double
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)
                p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
                p = pressure * 100
            End If
            TPFLSHdll(t, p, x, d, Dl, Dv, xliq, xvap, q, e, h, s, cv, cp, w, ierr, herr, 255)

            WMOLdll(x, wm)
            ' Rescales the shared Dv to a mass density in place, so Dv no longer holds the DLL's
            ' molar value.
            Dv = Dv * wm
            s = s / wm
            SuperHeat = 0
            If units = "E" Then

                SuperHeatEntropy = UnitConversion.UnitConvert(s + SuperHeat, UConversion.KJKGK_To_BTULBR, 9) '(T, P)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    SuperHeatEntropy = s
                Else
                    SuperHeatEntropy = s + SuperHeat
                End If
            End If

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Flashes at the given temperature and pressure, then turns the molar density into a mass
    ''' density with wm, stored back in the shared d. English returns the specific volume 1/d
    ''' converted to ft³/lb. SI returns the density itself for "sh" and the specific volume
    ''' otherwise, for example d = 25 kg/m³ gives 0.04 m³/kg. An exception returns 0.
    ''' </summary>
    Public Function SuperHeatVolume(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)  '(T, P)
                p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
                p = pressure * 100
            End If

            TPFLSHdll(t, p, x, d, Dl, Dv, xliq, xvap, q, e, h, s, cv, cp, w, ierr, herr, 255)
            WMOLdll(x, wm)
            d = d * wm
            If units = "E" Then

                SuperHeatVolume = UnitConversion.UnitConvert((1 / d), UConversion.M3Kg_To_Ft3lb, 9) '(T, P)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    SuperHeatVolume = d
                Else
                    SuperHeatVolume = (1 / d) '(T, P)
                End If

            End If
        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Flashes at the given temperature and pressure and divides the molar enthalpy by wm to get
    ''' kJ/kg. English adds hRef before converting to Btu/lb. SI returns the bare value for "sh" and
    ''' adds hRef otherwise. hRef is whatever SETREFdll or a caller last stored, so with hRef 0 an
    ''' enthalpy of 250 kJ/kg is returned unchanged. An exception returns 0.
    ''' </summary>
    Public Function SuperHeatEnthalpy(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)  '(T, P)
                p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
                p = pressure * 100
            End If

            TPFLSHdll(t, p, x, d, Dl, Dv, xliq, xvap, q, e, h, s, cv, cp, w, ierr, herr, 255)
            WMOLdll(x, wm)
            ' Rescales the shared Dv in place, as SuperHeatEntropy does. The return value does not
            ' use it.
            Dv = Dv * wm
            h = h / wm
            If units = "E" Then
                SuperHeatEnthalpy = UnitConversion.UnitConvert(h + hRef, UConversion.KJKG_To_BTULB, 9) '(T, P)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    SuperHeatEnthalpy = h
                Else
                    SuperHeatEnthalpy = h + hRef

                End If

            End If

        Catch ex As Exception
            ex.ToString()
        End Try

    End Function

End Class
