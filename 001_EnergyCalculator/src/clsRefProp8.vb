' Wraps the REFPROP property library for refrigerant calculations: Declare statements expose its
' native routines, and each public method converts English ("E") or SI inputs to kelvin, kPa and
' molar units, calls a saturation or flash routine, scales molar results by the molar mass from
' WMOLdll and converts back. All methods share one mutable state: the composition x plus the last
' t, p, densities, quality and caloric values. A fluid must be loaded first, through
' InitializeRefProp or through InitializeRefProp10 followed by SetRefrigerant10. ThermalQuantity
' and the transport methods read the state that an earlier saturation or superheat call left, so
' call order matters.
Option Explicit On

Imports CommonUtility

Public Class clsRefProp8
    ''' <summary>
    ''' Refrigerant_Curr holds the normalized name last requested from SetRefrigerant10, and
    ''' Refrigerant_Prev holds the last name it went on to load. When the two match,
    ''' SetRefrigerant10 returns before touching the library, so repeating a name costs nothing.
    ''' </summary>
    Public Refrigerant_Curr As String
    Public Refrigerant_Prev As String

#Region " RefProp Global Variables "
    ''' <summary>
    ''' Backing fields for the public properties below. The library routines overwrite them, so
    ''' after a call they hold that call's outputs rather than any one method's inputs. dblierr is a
    ''' Double, while the declared routines take ierr as Integer. VB carries it through a temporary
    ''' Integer when it is passed ByRef and writes the result back.
    ''' </summary>
    Private strherr As String
    Private strhfmix As String
    Private strhrf As String
    Private strhtype As String
    Private strhmix As String
    Private strhcomp As String
    Private strhfld As String
    Private strhmxnme As String
    Private intnc As Integer
    Private intnc3 As Integer
    Private intphase As Integer
    Private dblt As Double
    Private dblp As Double
    Private dbld As Double
    Private dblDl As Double
    Private dblDv As Double
    Private dblq As Double
    Private dblwm As Double
    Private dble As Double
    Private dblh As Double
    Private dbls As Double
    Private dblcv As Double
    Private dblcp As Double
    Private dblierr As Double
    Private dblhjt As Double
    Private dblw As Double
    Private dblhRef As Double
    Private dblsRef As Double
    Private dblTref As Double
    Private dblpref As Double
    Private dblcpcalc As Double
    Private dblcvcalc As Double
    Private dbleta As Double
    Private dbltcx As Double
    Private dblsigma As Double
    Private dblde As Double
    Private dblierr2 As Double
    Private dblherr2 As Double
    Private dblBubblePointTemp As Double

#End Region

#Region "Refprop unit conversion constants"
    ''' <summary>
    ''' Conversion factors between English, metric and the library's SI units; the trailing comment
    ''' on each gives the direction of multiplication.
    ''' </summary>
    Public Const CtoK As Double = 273.15       'K = C + CtoK
    Public Const FtoR As Double = 459.67       'R = F + FtoR
    Public Const RtoK As Double = 5 / 9        'K = R*RtoK
    Public Const HtoS As Integer = 3600        ' s = h*HtoS
    Public Const ATMtoMPa As Double = 0.101325 'MPa = atm * ATMtoMPa
    Public Const BARtoMPA As Double = 1 / 10   'MPA = bar * BARtoMPA
    Public Const KGFtoN As Double = 9.806650000000001    'N = kgf * KFGtoN
    Public Const INtoM As Double = 0.0254      'M = inches * INtoM
    Public Const FTtoM As Double = 0.30479999999999996      'M = feet * FTTOM
    Public Const LBMtoKG As Double = 0.45359237      'KG = LBM * LBMtoKG
    Public Const CALtoJ As Double = 4.184      'J = CAL * CALtoJ
    ''' <summary>
    ''' MMHGtoMPA is one standard atmosphere in MPa divided by 760 mm of mercury: 0.101325 / 760 =
    ''' 0.000133322368.
    ''' </summary>
    Public Const MMHGtoMPA As Double = 0.00013332236842105263   'MMHG = MPA * MMHGtoMPA
    Public Const INH2OtoMPA As Double = 0.000249082
    Public Const BTUtoKJ As Double = 1.0543502644888891   'BTU = KJ * BTUtoKJ
    Public Const LBFtoN As Double = 4.4482216152605005     'Lbf = N * LBFtoN
    Public Const IN3toM3 As Double = 0.000016387064      'In3 = M3 * IN3toM3
    Public Const FT3toM3 As Double = 0.02831684659199999         'Ft3 = M3 * FT3toM3
    Public Const GALLONtoM3 As Double = 0.0037854117839999997          'GALLON = M3 * GALLONtoM3
    Public Const PSIAtoMPA As Double = 0.0068947572931683625           'PSIA = MPA * PSIAtoMPA
    Public Const FTLBFtoJ As Double = 1.3558179483314003             'JOULE = FTLBF * FTLBFtoJ
    Public Const HPtoW As Double = 745.6998715822701                'WATT = HP * HPtoW
    Public Const BTUtoW As Double = 1054.350264488889                'BTU/HR = WATT * BTUtoW
    Public Const LBFTtoNM As Double = 14.59390293720637             'N-M = LBF-FT * LBFTtoNM
    ''' <summary>
    ''' Gauge offsets: English gauge psi is absolute psi minus 14.7, and SI gauge MPa is absolute
    ''' MPa minus 0.101325. Methods that work in bar divide the SI offset by BARtoMPA, which gives
    ''' 1.01325 bar.
    ''' </summary>
    Public Const ABSPrtoGaugePrinEng As Double = 14.7               'GAUGE Pr = ABS PR - ABSPrtoGaugePrinEng
    Public Const ABSPrtoGaugePrinSI As Double = 0.101325            'GAUGE Pr = ABS Pr - ABSPrtoGaugePrinSI

#End Region

#Region "Refrigerant Public Property"
    ''' <summary>
    ''' Composition arrays indexed 0 to 20, matching maxcomps. Index 0 is cleared but each routine
    ''' is handed x(1), so component fractions start at index 1. x holds mole fractions, xmm holds
    ''' the mass fractions that XMASSdll produces, and xliq and xvap receive the liquid and vapour
    ''' compositions from saturation and flash routines.
    ''' </summary>
    Public x(20) As Double
    Public xmm(20) As Double
    Public xliq(20) As Double
    Public xvap(20) As Double
    Public xv(20) As Double
    Public rhov As Double
    Public hv As Double

    Public kq As Integer            'OUT: q-flag (return x, d, path if =1 otherwise unit)
    Public kr As Integer             'OUT: root indicator (=1 for Dv, 2 for DL, 3 for other)
    Public nroot As Integer         'OUT: number of roots
    Public ix As Integer
    ''' <summary>
    ''' hfldnme and size carry the fluid or mixture file name, and its character count, into
    ''' SETFLUIDSdll and SETMIXTUREdll in SetRefrigerant10.
    ''' </summary>
    Private hfldnme As String = String.Empty
    Private size As Long

#End Region

#Region "FLUIDS LIBRARY PATH IN INSTALLATION PATH"
    ''' <summary>
    ''' Fluid and mixture files are looked for in "fluids" and "mixtures" subfolders beside the
    ''' running executable. FluidsDirectory ends with a backslash so that file names can be appended
    ''' directly. RefpropDirectory has no trailing separator and is the folder handed to SETPATHdll.
    ''' </summary>
    Public FluidsDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location) & "\fluids\"
    Public MixturesDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location) & "\mixtures\"
    Public RefpropDirectory As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)

#End Region

#Region "Refprop DLL import calls"
    ''' <summary>
    ''' maxcomps is the upper bound of the loops that clear x, and it equals the upper index of the
    ''' composition arrays.
    ''' </summary>
    Public Const maxcomps As Integer = 20

#Region " VARIABLE DECLARATIONS FOR RefProp"
    <VBFixedString(10000)> Private hfld1 As Char   ' file name(s) of the fluid(s)
#End Region

#Region "Refprop DLL import calls"

#Region "SETUP"

    ''' <summary>
    ''' Native entry points of REFPROP.DLL. Every parameter is ByRef, so scalars travel by address.
    ''' Composition arrays are passed as their first used element, and the trailing ln arguments
    ''' carry string lengths. Declare statements without a charset marshal strings as ANSI.
    ''' </summary>
    Public Declare Sub SETUPdll Lib "REFPROP.DLL" (ByRef i As Integer, ByRef hfld As String, ByRef hfmix As String, ByRef hrf As String, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Double, ByRef ln2 As Double, ByRef ln3 As Double, ByRef ln4 As Double)

    ''' <summary>
    ''' Called with ixflag 2 after every fluid load. Whatever hRef holds after this call is what
    ''' SuperHeatEnthalpy later adds to its results.
    ''' </summary>
    Public Declare Sub SETREFdll Lib "REFPROP.DLL" (ByRef hrf As String, ByRef ixflag As Integer, ByRef x0 As Double, ByRef h0 As Double, ByRef s0 As Double, ByRef t0 As Double, ByRef p0 As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Double, ByRef ln2 As Double)

    ''' <summary>
    ''' SETMIXTUREdll and SETFLUIDSdll take a mixture or fluid file name plus its length.
    ''' SETMIXTUREdll also writes the mixture's mole fractions through its x argument.
    ''' </summary>
    Public Declare Sub SETMIXTUREdll Lib "REFPROP.DLL" (ByRef hmxnme As String, ByRef x As Double, ByRef ierr As Integer, ByRef hmxnmeLength As Integer)

    Public Declare Sub SETFLUIDSdll Lib "REFPROP.DLL" (ByRef hmxnme As String, ByRef ierr As Integer, ByRef hmxnmeLength As Integer)

    Public Declare Sub SETMIXdll Lib "REFPROP.DLL" (ByRef hmxnme As String, ByRef hfmix As String, ByRef hrf As String, ByRef ncc As Integer, ByRef hfile As String, ByRef x As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Double, ByRef ln2 As Double, ByRef ln3 As Double, ByRef ln4 As Double, ByRef ln5 As Double)

    Public Declare Sub SETMODdll Lib "REFPROP.DLL" (ByRef i As Integer, ByRef htype As String, ByRef hmix As String, ByRef hcomp As String, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Double, ByRef ln2 As Double, ByRef ln3 As Double, ByRef ln4 As Double)

    Public Declare Sub GERG04dll Lib "REFPROP.DLL" (ByRef nc As Integer, ByRef iflag As Integer, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Double)
#End Region

#Region " THERMODYNAMIC PROPERTY SUBROUTINES"

    ''' <summary>
    ''' Property routines take temperature in kelvin, density in mol/L and the composition starting
    ''' at x(1). They return energies in J/mol and entropy and heat capacities in J/(mol·K), which
    ''' the methods below divide by wm.
    ''' </summary>
    Public Declare Sub TPRHOdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef p As Double, ByRef x As Double, ByRef j As Integer, ByRef i As Integer, ByRef d As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Double)

    Public Declare Sub THERM2dll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef z As Double, ByRef hjt As Double, ByRef aH As Double, ByRef g As Double, ByRef kappa As Double, ByRef beta As Double, ByRef dPdD As Double, ByRef d2PdD2 As Double, ByRef dPdT As Double, ByRef dDdT As Double, ByRef dDdP As Double, ByRef spare1 As Double, ByRef spare2 As Double, ByRef spare3 As Double, ByRef spare4 As Double)

    Public Declare Sub THERM3dll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef kappa As Double, ByRef beta As Double, ByRef isenk As Double, ByRef kt As Double, ByRef betas As Double, ByRef bs As Double, ByRef kkt As Double, ByRef thrott As Double, ByRef pi As Double, ByRef spht As Double)

    Public Declare Sub THERMdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef hjt As Double)

    Public Declare Sub THERM0dll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef a As Double, ByRef g As Double)

    Public Declare Sub ENTROdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef s As Double)

    Public Declare Sub ENTHALdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef h As Double)

    Public Declare Sub CVCPdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef cv As Double, ByRef cp As Double)

    Public Declare Sub PRESSdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double)

#End Region

#Region "THERMODYNAMIC DERIVATIVE SUBROUTINES"

    Public Declare Sub AGdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef a As Double, ByRef g As Double)

    Public Declare Sub DPDDdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dPdD As Double)

    Public Declare Sub DPDD2dll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef d2PdD2 As Double)

    Public Declare Sub DPDTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dPdT As Double)

    Public Declare Sub DDDPdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dDdP As Double)

    Public Declare Sub DDDTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dDdT As Double)

    Public Declare Sub DHD1dll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dHdT_D As Double, ByRef dHdT_P As Double, ByRef dHdD_T As Double, ByRef dHdD_P As Double, ByRef dHdP_T As Double, ByRef dHdP_D As Double)
#End Region

#Region "SATURATION STATE ROUTINES"

    ''' <summary>
    ''' SATTdll and SATPdll take the phase flag as i. The methods below pass 1 and then read the
    ''' liquid density Dl, or pass 2 and read the vapour density Dv.
    ''' </summary>
    Public Declare Sub SATTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef x As Double, ByRef i As Integer, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SATPdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef x As Double, ByRef i As Integer, ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SATDdll Lib "REFPROP.DLL" (ByRef d As Double, ByRef x As Double, ByRef kph As Integer, ByRef kr As Integer, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SATHdll Lib "REFPROP.DLL" (ByRef h As Double, ByRef x As Double, ByRef kph As Integer, ByRef nroot As Integer, ByRef k1 As Integer, ByRef t1 As Double, ByRef p1 As Double, ByRef d1 As Double, ByRef k2 As Integer, ByRef t2 As Double, ByRef p2 As Double, ByRef d2 As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SATEdll Lib "REFPROP.DLL" (ByRef e As Double, ByRef x As Double, ByRef kph As Integer, ByRef nroot As Integer, ByRef k1 As Integer, ByRef t1 As Double, ByRef p1 As Double, ByRef d1 As Double, ByRef k2 As Integer, ByRef t2 As Double, ByRef p2 As Double, ByRef d2 As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SATSdll Lib "REFPROP.DLL" (ByRef s As Double, ByRef x As Double, ByRef kph As Integer, ByRef nroot As Integer, ByRef k1 As Integer, ByRef t1 As Double, ByRef p1 As Double, ByRef d1 As Double, ByRef k2 As Integer, ByRef t2 As Double, ByRef p2 As Double, ByRef d2 As Double, ByRef k3 As Integer, ByRef t3 As Double, ByRef p3 As Double, ByRef d3 As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "CRITERIA FOR CRITICAL FLOW ROUTINES"

    Public Declare Sub CV2PKdll Lib "REFPROP.DLL" (ByRef icomp As Integer, ByRef t As Double, ByRef rho As Double, ByRef cv2p As Double, ByRef csat As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub CSATKdll Lib "REFPROP.DLL" (ByRef icomp As Integer, ByRef t As Double, ByRef kph As Integer, ByRef p As Double, ByRef rho As Double, ByRef csat As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub DPTSATKdll Lib "REFPROP.DLL" (ByRef icomp As Integer, ByRef t As Double, ByRef kph As Integer, ByRef p As Double, ByRef rho As Double, ByRef csat As Double, ByRef dpdtsat As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "TWO PHASE FLASH ROUTINES"

    ''' <summary>
    ''' Flash routines take two state variables in kelvin, kPa, mol/L or J/mol and return the rest,
    ''' including the quality q. Methods in this class multiply per-mass inputs by wm before the
    ''' call and divide the outputs by wm afterwards.
    ''' </summary>
    Public Declare Sub TPFLSHdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef p As Double, ByRef x As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub TDFLSHdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub PDFLSHdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef d As Double, ByRef x As Double, ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub PHFLSHdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef h As Double, ByRef x As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub PSFLSHdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef s As Double, ByRef x As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub PEFLSHdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef e As Double, ByRef x As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub THFLSHdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef h As Double, ByRef x As Double, ByRef i As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub TSFLSHdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef s As Double, ByRef x As Double, ByRef i As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub TEFLSHdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef e As Double, ByRef x As Double, ByRef i As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub DHFLSHdll Lib "REFPROP.DLL" (ByRef d As Double, ByRef h As Double, ByRef x As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub DSFLSHdll Lib "REFPROP.DLL" (ByRef d As Double, ByRef s As Double, ByRef x As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub DEFLSHdll Lib "REFPROP.DLL" (ByRef d As Double, ByRef e As Double, ByRef x As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "GUIDED INPUT ROUTINES"

    Public Declare Sub HSFLSHdll Lib "REFPROP.DLL" (ByRef h As Double, ByRef s As Double, ByRef z As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub ESFLSHdll Lib "REFPROP.DLL" (ByRef e As Double, ByRef s As Double, ByRef z As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "SINGLE PHASE FLASH ROUTINES"

    Public Declare Sub CCRITdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef p As Double, ByRef v As Double, ByRef x As Double, ByRef cs As Double, ByRef ts As Double, ByRef Ds As Double, ByRef ps As Double, ByRef ws As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub FPVdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef p As Double, ByRef x As Double, ByRef f As Double)

    Public Declare Sub TQFLSHdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef q As Double, ByRef x As Double, ByRef kq As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub PQFLSHdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef q As Double, ByRef x As Double, ByRef kq As Integer, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "SATURATION SUPPORT ROUTINES"

    Public Declare Sub ABFL1dll Lib "REFPROP.DLL" (ByRef a As Double, ByRef b As Double, ByRef x As Double, ByRef i As Integer, ByRef ab As String, ByRef dmin As Double, ByRef dmax As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer)

    Public Declare Sub ABFL2dll Lib "REFPROP.DLL" (ByRef a As Double, ByRef b As Double, ByRef x As Double, ByRef kq As Integer, ByRef ksat As Integer, ByRef ab As String, ByRef tbub As Double, ByRef tdew As Double, ByRef pbub As Double, ByRef pdew As Double, ByRef Dlbub As Double, ByRef Dvdew As Double, ByRef ybub As Double, ByRef xdew As Double, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef p18 As Double, ByRef y As Double, ByRef q As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer, ByRef ln2 As Integer)

    Public Declare Sub DBFL2dll Lib "REFPROP.DLL" (ByRef d As Double, ByRef b As Double, ByRef x As Double, ByRef i As Integer, ByRef ab As String, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer, ByRef ln2 As Integer)

#End Region

#Region "PROPERTY RELATION SUPPORT ROUTINES"

    Public Declare Sub CRITPdll Lib "REFPROP.DLL" (ByRef x As Double, ByRef tc As Double, ByRef pc As Double, ByRef dc As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "MIXTURE RELATION SUPPORT ROUTINES"

    Public Declare Sub VIRBdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef x As Double, ByRef b As Double)

    Public Declare Sub DBDTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef x As Double, ByRef dbt As Double)

    Public Declare Sub VIRCdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef x As Double, ByRef c As Double)

#End Region

#Region "TRANSPORT PROPERTIES"

    ''' <summary>
    ''' TRNPRPdll returns viscosity eta and thermal conductivity tcx. The transport methods below
    ''' scale eta by 1e-6 and tcx by 1000, treating them as µPa·s and W/(m·K).
    ''' </summary>
    Public Declare Sub TRNPRPdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef eta As Double, ByRef tcx As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub FGCTYdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef f As Double)

    Public Declare Sub DIELECdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef de As Double)

    Public Declare Sub SURFTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef sigma As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SURTENdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef rhol As Double, ByRef rhov As Double, ByRef xl As Double, ByRef xv As Double, ByRef sigma As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "MELTING AND SUBLIMATION LINE ROUTINES"

    Public Declare Sub MELTTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef x As Double, ByRef p As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub MLTH2Odll Lib "REFPROP.DLL" (ByRef t As Double, ByRef p1 As Double, ByRef p2 As Double)

    Public Declare Sub MELTPdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef x As Double, ByRef t As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SUBLTdll Lib "REFPROP.DLL" (ByRef t As Double, ByRef x As Double, ByRef p As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub SUBLPdll Lib "REFPROP.DLL" (ByRef p As Double, ByRef x As Double, ByRef t As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "COMPOSITION CONVERSION ROUTINES"

    ''' <summary>
    ''' WMOLdll returns the molar mass wm of composition x in g/mol. Dividing a J/mol result by it
    ''' gives kJ/kg, and multiplying a mol/L density by it gives kg/m³.
    ''' </summary>
    Public Declare Sub WMOLdll Lib "REFPROP.DLL" (ByRef x As Double, ByRef wm As Double)

    ''' <summary>
    ''' XMASSdll turns mole fractions into mass fractions and also returns the molar mass.
    ''' CriticalRefrigerantProperties therefore writes wm twice in a row.
    ''' </summary>
    Public Declare Sub XMASSdll Lib "REFPROP.DLL" (ByRef xmol As Double, ByRef xkg As Double, ByRef wmix As Double)

    Public Declare Sub XMOLEdll Lib "REFPROP.DLL" (ByRef xkg As Double, ByRef xmol As Double, ByRef wmix As Double)

    Public Declare Sub QMASSdll Lib "REFPROP.DLL" (ByRef qmol As Double, ByRef xl As Double, ByRef xv As Double, ByRef qkg As Double, ByRef xlkg As Double, ByRef xvkg As Double, ByRef wliq As Double, ByRef wvap As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

    Public Declare Sub QMOLEdll Lib "REFPROP.DLL" (ByRef qkg As Double, ByRef xlkg As Double, ByRef xvkg As Double, ByRef qmol As Double, ByRef xl As Double, ByRef xv As Double, ByRef wliq As Double, ByRef wvap As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln As Integer)

#End Region

#Region "FLUID INFORMATION ROUTINES"

    ''' <summary>
    ''' INFOdll describes a single component, selected by icomp, not the loaded mixture as a whole.
    ''' </summary>
    Public Declare Sub INFOdll Lib "REFPROP.DLL" (ByRef icomp As Integer, ByRef wmm As Double, ByRef ttrp As Double, ByRef tnbpt As Double, ByRef tc As Double, ByRef pc As Double, ByRef dc As Double, ByRef Zc As Double, ByRef acf As Double, ByRef dip As Double, ByRef Rgas As Double)

#End Region

#Region "LIMIT ROUTINES"

    Public Declare Sub LIMITXdll Lib "REFPROP.DLL" (ByRef htyp As String, ByRef t As Double, ByRef d As Double, ByRef p As Double, ByRef x As Double, ByRef tmin As Double, ByRef tmax As Double, ByRef dmax As Double, ByRef pmax As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer)

    Public Declare Sub LIMITKdll Lib "REFPROP.DLL" (ByRef htyp As String, ByRef icomp As Integer, ByRef t As Double, ByRef d As Double, ByRef p As Double, ByRef tmin As Double, ByRef tmax As Double, ByRef dmax As Double, ByRef pmax As Double, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer)

#End Region

#Region "K-FACTOR SUPPORT ROUTINES"

    Public Declare Sub SETKTVdll Lib "REFPROP.DLL" (ByRef icomp As Integer, ByRef jcomp As Integer, ByRef hmodij As String, ByRef fij As Double, ByRef hfmix As String, ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer)

    Public Declare Sub GETKTVdll Lib "REFPROP.DLL" (ByRef icomp As Integer, ByRef jcomp As Integer, ByRef hmodij As String, ByRef fij As Double, ByRef hfmix As String, ByRef hfij As String, ByRef hbinp As String, ByRef hmxrul As String, ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer, ByRef ln4 As Integer, ByRef ln5 As Integer)

    Public Declare Sub GETFIJdll Lib "REFPROP.DLL" (ByRef hmodij As String, ByRef fij As Double, ByRef hfij As String, ByRef hmxrul As String, ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer)

#End Region

#Region "MISCELLANEOUS SUPPORT ROUTINES"

    Public Declare Sub PREOSdll Lib "REFPROP.DLL" (ByRef i As Integer)

    Public Declare Sub SETAGAdll Lib "REFPROP.DLL" (ByRef ierr As Integer, ByRef herr As String, ByRef ln1 As Integer)

    Public Declare Sub SETNCdll Lib "REFPROP.DLL" (ByRef i As Long)

    Public Declare Sub PUREFLDdll Lib "REFPROP.DLL" (ByRef i As Long)

    Public Declare Sub SETPATHdll Lib "REFPROP.DLL" (ByRef path As String, ByRef ln As Long)

#End Region

#End Region


#End Region

    ''' <summary>
    ''' Sets the constructing thread's culture to en-US, so Format, FormatNumber and CDbl in this
    ''' class use a dot decimal point and comma grouping. The rounding done below by formatting and
    ''' then reparsing depends on this. Only the calling thread is affected, and a failure to set
    ''' the culture is ignored.
    ''' </summary>
    Public Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strMsg As String = ""
        End Try
    End Sub

#Region "Properties"

    ''' <summary>
    ''' Plain pass-through properties over the backing fields. When one of them is passed ByRef to a
    ''' Declare routine, VB hands over a temporary and writes it back after the call, which is how
    ''' library outputs reach these fields.
    ''' </summary>
    Public Property herr() As String
        Get
            Return strherr
        End Get
        Set(ByVal value As String)
            strherr = value
        End Set
    End Property

    Public Property hfmix() As String
        Get
            Return strhfmix
        End Get
        Set(ByVal value As String)
            strhfmix = value
        End Set
    End Property

    Public Property hrf() As String
        Get
            Return strhrf
        End Get
        Set(ByVal value As String)
            strhrf = value
        End Set
    End Property

    Public Property htype() As String
        Get
            Return strhtype
        End Get
        Set(ByVal value As String)
            strhtype = value
        End Set
    End Property

    Public Property hmix() As String
        Get
            Return strhmix
        End Get
        Set(ByVal value As String)
            strhmix = value
        End Set
    End Property

    Public Property hcomp() As String
        Get
            Return strhcomp
        End Get
        Set(ByVal value As String)
            strhcomp = value
        End Set
    End Property

    Public Property hfld() As String
        Get
            Return strhfld
        End Get
        Set(ByVal value As String)
            strhfld = value
        End Set
    End Property

    Public Property hmxnme() As String
        Get
            Return strhmxnme
        End Get
        Set(ByVal value As String)
            strhmxnme = value
        End Set
    End Property

    Public Property nc() As Integer
        Get
            Return intnc
        End Get
        Set(ByVal value As Integer)
            intnc = value
        End Set
    End Property

    Public Property nc3() As Integer
        Get
            Return intnc3
        End Get
        Set(ByVal value As Integer)
            intnc3 = value
        End Set
    End Property

    Public Property t() As Double
        Get
            Return dblt
        End Get
        Set(ByVal value As Double)
            dblt = value
        End Set
    End Property

    Public Property p() As Double
        Get
            Return dblp
        End Get
        Set(ByVal value As Double)
            dblp = value
        End Set
    End Property

    Public Property d() As Double
        Get
            Return dbld
        End Get
        Set(ByVal value As Double)
            dbld = value
        End Set
    End Property

    Public Property Dl() As Double
        Get
            Return dblDl
        End Get
        Set(ByVal value As Double)
            dblDl = value
        End Set
    End Property

    Public Property Dv() As Double
        Get
            Return dblDv
        End Get
        Set(ByVal value As Double)
            dblDv = value
        End Set
    End Property

    Public Property q() As Double
        Get
            Return dblq
        End Get
        Set(ByVal value As Double)
            dblq = value
        End Set
    End Property

    Public Property wm() As Double
        Get
            Return dblwm
        End Get
        Set(ByVal value As Double)
            dblwm = value
        End Set
    End Property

    Public Property e() As Double
        Get
            Return dble
        End Get
        Set(ByVal value As Double)
            dble = value
        End Set
    End Property

    Public Property h() As Double
        Get
            Return dblh
        End Get
        Set(ByVal value As Double)
            dblh = value
        End Set
    End Property

    Public Property s() As Double
        Get
            Return dbls
        End Get
        Set(ByVal value As Double)
            dbls = value
        End Set
    End Property

    Public Property cv() As Double
        Get
            Return dblcv
        End Get
        Set(ByVal value As Double)
            dblcv = value
        End Set
    End Property

    Public Property cp() As Double
        Get
            Return dblcp
        End Get
        Set(ByVal value As Double)
            dblcp = value
        End Set
    End Property

    Public Property w() As Double
        Get
            Return dblw
        End Get
        Set(ByVal value As Double)
            dblw = value
        End Set
    End Property

    ''' <summary>
    ''' Error code from the most recent library call that received it. InitializeRefProp,
    ''' InitializeRefProp10 and T_pe branch on its value.
    ''' </summary>
    Public Property ierr() As Double
        Get
            Return dblierr
        End Get
        Set(ByVal value As Double)
            dblierr = value
        End Set
    End Property

    Public Property hjt() As Double
        Get
            Return dblhjt
        End Get
        Set(ByVal value As Double)
            dblhjt = value
        End Set
    End Property

    ''' <summary>
    ''' hRef, sRef, TRef and pRef are the reference-state arguments of SETREFdll. SuperHeatEnthalpy
    ''' adds hRef to its result.
    ''' </summary>
    Public Property hRef() As Double
        Get
            Return dblhRef
        End Get
        Set(ByVal value As Double)
            dblhRef = value
        End Set
    End Property

    Public Property sRef() As Double
        Get
            Return dblsRef
        End Get
        Set(ByVal value As Double)
            dblsRef = value
        End Set
    End Property

    Public Property TRef() As Double
        Get
            Return dblTref
        End Get
        Set(ByVal value As Double)
            dblTref = value
        End Set
    End Property

    Public Property pRef() As Double
        Get
            Return dblpref
        End Get
        Set(ByVal value As Double)
            dblpref = value
        End Set
    End Property

    Public Property phase() As Integer
        Get
            Return intphase
        End Get
        Set(ByVal value As Integer)
            intphase = value
        End Set
    End Property

    Public Property cpcalc() As Double
        Get
            Return dblcpcalc
        End Get
        Set(ByVal value As Double)
            dblcpcalc = value
        End Set
    End Property

    Public Property cvcalc() As Double
        Get
            Return dblcvcalc
        End Get
        Set(ByVal value As Double)
            dblcvcalc = value
        End Set
    End Property

    ''' <summary>
    ''' Set by CalculateLiquidTemp and CalculateSubcoolingTemp_Glide to the bubble temperature they
    ''' compute, in the caller's temperature unit.
    ''' </summary>
    Public Property BubblePointTemp() As Double
        Get
            Return dblBubblePointTemp
        End Get
        Set(ByVal value As Double)
            dblBubblePointTemp = value
        End Set
    End Property

#End Region

#Region "Initialization"

    ''' <summary>
    ''' Loads one fluid or predefined blend by name. Refrigerant fills hfld, hmxnme, nc and x;
    ''' SETUPdll loads the files together with the binary file hmx.bnc; SETREFdll then applies
    ''' reference state hrf. strStatus is "success" only when both calls return 0. Otherwise it
    ''' receives the ErrorMessage text, which is empty for codes that method does not list. The name
    ''' must already match a case in Refrigerant, such as "R404A", because Frig is not applied here.
    ''' </summary>
    Public Sub InitializeRefProp(ByVal RefrigerantName As String, ByRef strStatus As String)
        Dim strMessage As String
        Try
            strMessage = ""
            ' hfld and hmxnme are properties passed ByRef, so the values Refrigerant assigns are
            ' copied back into them. An unrecognized name leaves hfld and nc as the previous load
            ' left them, while x is cleared.
            Refrigerant(RefrigerantName, hfld, hmxnme)
            hfmix = FluidsDirectory & "hmx.bnc"
            ' Reset before the call. SETUPdll overwrites ierr, so a value of 0 afterwards means
            ' the load succeeded.
            ierr = -1
            herr = ""
            ' Loads nc components from the |-separated list in hfld; the four trailing numbers
            ' fill the ln arguments of the declaration.
            SETUPdll(nc, hfld, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            If ierr <> 0 Then
                ErrorMessage(ierr, strMessage)
                strStatus = strMessage
            Else
                ' The reference values are zeroed before SETREFdll so that the call starts from
                ' known inputs. x(1) passes the composition that Refrigerant set, which is all
                ' zero for a pure fluid.
                hRef = 0
                sRef = 0
                TRef = 0
                pRef = 0
                ierr = -1
                herr = ""
                SETREFdll(hrf, 2, x(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
                If ierr <> 0 Then
                    ErrorMessage(ierr, strMessage)
                    strStatus = strMessage
                Else
                    strStatus = "success"
                End If
            End If
        Catch ex As Exception
            ' The exception is discarded, and strStatus is not set to "success" on this path.
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the library for the SetRefrigerant10 path. It points the library at the executable
    ''' folder, loads a fixed list of 19 pure-fluid files in one SETUPdll call, and then selects
    ''' R22. blnSuccess is True when SETUP returns 0 or 117. Any other code, or an exception, gives
    ''' False.
    ''' </summary>
    Public Sub InitializeRefProp10(ByRef blnSuccess As Boolean)
        Dim strFluids As String
        Dim lngLength As Long
        Dim strMessage As String
        Try
            lngLength = RefpropDirectory.Length
            ' The length argument is 255 minus the number of digits in the path length, not minus
            ' the length itself. A 42-character path gives "42".Length = 2, so 253 is passed.
            SETPATHdll(RefpropDirectory, 255 - lngLength.ToString.Length)
            strMessage = ""
            ' Nineteen file names separated by |, matching nc = 19 on the next line; adding or
            ' removing a file means changing both.
            strFluids = FluidsDirectory & "PROPANE.FLD|R32.FLD|R125.FLD|R134A.FLD|R143A.FLD|R12.FLD|R22.FLD|ISOBUTAN.FLD|CO2.FLD|AMMONIA.FLD|R123.FLD|BUTANE.FLD|R115.FLD|R152A.FLD|R124.FLD|R142B.FLD|R1233ZDE.FLD|R1234YF.FLD|R1234ZEE.FLD"
            nc = 19
            hfmix = FluidsDirectory & "HMX.BNC"
            hrf = "ASH"
            ierr = 0
            herr = ""
            SETUPdll(nc, strFluids, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            If ierr = 0 Or ierr = 117 Then
                ' Starts with R22. Because Refrigerant_Prev becomes "R22", a later
                ' SetRefrigerant10("R22") returns at once.
                SetRefrigerant10("R22", True)
                blnSuccess = True
            Else
                blnSuccess = False
            End If
        Catch ex As Exception
            blnSuccess = False
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Switches the loaded fluid under the InitializeRefProp10 setup. The name is normalized by
    ''' Frig and compared with the last one loaded. It is then loaded either as a pure-fluid file
    ''' through SETFLUIDSdll or as a predefined blend through SETMIXTUREdll, after which SETREFdll
    ''' reapplies the reference state. Unlike most methods here, exceptions are rethrown to the
    ''' caller.
    ''' </summary>
    Public Sub SetRefrigerant10(ByVal RefrigerantName As String, Optional ByVal IsInitRefprop As Boolean = False)
        Dim blnFlag As Boolean
        Dim i As Integer
        Try
            RefrigerantName = Frig(RefrigerantName)
            Refrigerant_Curr = RefrigerantName
            blnFlag = False
            ' Refrigerant_Prev is updated before the library call. A name whose load fails is
            ' therefore still treated as current, and a repeat call with that name returns
            ' immediately.
            If Refrigerant_Prev <> Refrigerant_Curr Then
                Refrigerant_Prev = Refrigerant_Curr
            Else
                Exit Sub
            End If
            ' Clears all 21 composition slots so that no fraction from a previous blend survives
            ' into a pure-fluid load.
            For i = 0 To maxcomps
                x(i) = 0
            Next
            ierr = 0
            Select Case RefrigerantName
                Case "R12", "R22", "R32", "R134a", "R134A", "R123", "R290", "R600a", "R600A", "R744", "R717", "R245fa", "R245FA"
                    Select Case RefrigerantName
                        ' Pure fluids whose file name differs from the refrigerant number are
                        ' mapped explicitly. The rest use the name plus ".FLD", so "R134A" becomes
                        ' "R134A.FLD".
                        Case "R290"
                            hfldnme = "PROPANE.FLD"
                        Case "R600a", "R600A"
                            hfldnme = "ISOBUTAN.FLD"
                        Case "R744"
                            hfldnme = "CO2.FLD"
                        Case "R717"
                            hfldnme = "AMMONIA.FLD"
                        Case Else
                            hfldnme = RefrigerantName & ".FLD"
                    End Select
                    size = hfldnme.Length
                    SETFLUIDSdll(hfldnme, ierr, size)
                Case "R404A", "R407C", "R410A", "R422D", "R507A", "R507", "R422A", "R417A", "R427A", "R407A", "R407F", "R502", "R401A", "R401B", "R402A", "R402B", "R408A", "R409A", "R448A", "R449A", "R450A", "R452A", "R452B", "R454B", "R513A", "R407H", "R454A", "R454C", "R455A"
                    ' R507 is loaded by the name "R507A", without the ".mix" extension. Every
                    ' other listed blend uses its normalized name plus ".mix", for example
                    ' "R410A.mix".
                    If RefrigerantName = "R507" Then
                        hfldnme = RefrigerantName & "A"
                    Else
                        hfldnme = RefrigerantName & ".mix"
                    End If
                    size = hfldnme.Length
                    ierr = 0
                    SETMIXTUREdll(hfldnme, x(1), ierr, size)
            End Select
            SETREFdll(hrf, 2, x(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes a typed refrigerant name: it trims, upper-cases and removes every hyphen, then
    ''' prefixes "R" when the result is one of the listed bare numbers. For example, " r-22 "
    ''' becomes "R22" and "134a" becomes "R134A". "R-410A" becomes "R410A": after the hyphen is
    ''' removed it is not in the list, so it is returned unchanged. Names outside the list, such as
    ''' "CO2", pass through upper-cased.
    ''' </summary>
    Public Function Frig(ByVal Refrigerant As String) As String
        Refrigerant = Trim(UCase(Refrigerant))
        If Refrigerant.Contains("-") Then
            Refrigerant = Refrigerant.Replace("-", "")
        End If
        If Refrigerant = "22" Or Refrigerant = "134A" Or Refrigerant = "245fa" Or Refrigerant = "245FA" Or Refrigerant = "404A" Or
            Refrigerant = "502" Or Refrigerant = "12" Or Refrigerant = "507" Or Refrigerant = "507A" Or Refrigerant = "407C" Or
            Refrigerant = "410A" Or Refrigerant = "11" Or Refrigerant = "290" Or Refrigerant = "23" Or Refrigerant = "407A" Or
            Refrigerant = "744" Or Refrigerant = "717" Or Refrigerant = "407F" Or Refrigerant = "407H" Or Refrigerant = "452A" Or
            Refrigerant = "452B" Or Refrigerant = "454B" Or Refrigerant = "448A" Or Refrigerant = "449A" Or Refrigerant = "450A" Or
            Refrigerant = "32" Or Refrigerant = "123" Or Refrigerant = "401A" Or Refrigerant = "401B" Or Refrigerant = "402A" Or
            Refrigerant = "402B" Or Refrigerant = "408A" Or Refrigerant = "409A" Or Refrigerant = "417A" Or Refrigerant = "422A" Or
            Refrigerant = "454A" Or Refrigerant = "454C" Or Refrigerant = "455A" Or Refrigerant = "513A" Or Refrigerant = "422D" Or
            Refrigerant = "427A" Or Refrigerant = "600A" Then
            Return "R" & Refrigerant
        Else
            Return Refrigerant
        End If
    End Function

    ''' <summary>
    ''' Maps a refrigerant name to the setup inputs used by InitializeRefProp. hfld receives a
    ''' |-separated list of component file paths, nc the component count, and x(1) to x(nc) the mole
    ''' fractions; for blends, hmxnme also receives the mixture file path. Matching is exact and
    ''' case-sensitive, so names must already be normalized. An unmatched name leaves hfld, hmxnme
    ''' and nc unchanged and x all zero.
    ''' </summary>
    Public Sub Refrigerant(ByVal RefrigerantName As String, ByRef hfld As String, Optional ByRef hmxnme As String = "")
        Dim i As Integer
        Try
            For i = 0 To maxcomps
                x(i) = 0
            Next
            Select Case RefrigerantName
                Case "R12"
                    hfld = FluidsDirectory & "R12.FLD|"
                    nc = 1
                Case "R22"
                    hfld = FluidsDirectory & "R22.FLD|"
                    nc = 1
                Case "R32"
                    hfld = FluidsDirectory & "R32.FLD|"
                    nc = 1
                Case "R134a"
                    hfld = FluidsDirectory & "R134A.FLD|"
                    nc = 1
                Case "R134A"
                    hfld = FluidsDirectory & "R134A.FLD|"
                    nc = 1
                Case "R123"
                    hfld = FluidsDirectory & "R123.FLD|"
                    nc = 1
                Case "R245fa", "R245FA"
                    hfld = FluidsDirectory & "R245FA.FLD|"
                    nc = 1
                Case "R290"
                    hfld = FluidsDirectory & "PROPANE.FLD|"
                    nc = 1
                Case "R600a"
                    hfld = FluidsDirectory & "ISOBUTAN.FLD|"
                    nc = 1
                Case "R744"
                    hfld = FluidsDirectory & "CO2.FLD|"
                    nc = 1
                Case "R717"
                    hfld = FluidsDirectory & "AMMONIA.FLD|"
                    nc = 1
                Case "R404A"
                    hmxnme = MixturesDirectory & "R404A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R143A.FLD|"
                    ' Mole fractions follow the order of the files in hfld and sum to 1. Here
                    ' 0.357816784026318 + 0.0382639950410712 + 0.603919220932611 =
                    ' 1.0000000000000002.
                    x(1) = 0.357816784026318
                    x(2) = 0.0382639950410712
                    x(3) = 0.603919220932611
                    nc = 3
                Case "R407C"
                    hmxnme = MixturesDirectory & "R407C.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|"
                    x(1) = 0.381109419953993
                    x(2) = 0.179558888662016
                    x(3) = 0.439331691383991
                    nc = 3
                Case "R410A"
                    hmxnme = MixturesDirectory & "R410A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|"
                    ' The order of files in hfld (R32, then R125) fixes which fraction belongs to
                    ' which component: 0.697614699375863 + 0.302385300624138 = 1.000000000000001.
                    x(1) = 0.697614699375863
                    x(2) = 0.302385300624138
                    nc = 2
                Case "R422D"
                    hmxnme = MixturesDirectory & "R422D.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "ISOBUTAN.FLD|"
                    x(1) = 0.596291711495645
                    x(2) = 0.339399053279791
                    x(3) = 0.064309235224564
                    nc = 3
                Case "R507A"
                    hmxnme = MixturesDirectory & "R507A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|"
                    x(1) = 0.411839711774438
                    x(2) = 0.588160288225562
                    nc = 2
                ' R507 reuses the R507A mixture file and fractions, so both names give the same
                ' mixture.
                Case "R507"
                    hmxnme = MixturesDirectory & "R507A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|"
                    x(1) = 0.411839711774438
                    x(2) = 0.588160288225562
                    nc = 2
                Case "R422A"
                    hmxnme = MixturesDirectory & "R422A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "ISOBUTAN.FLD|"
                    x(1) = 0.805501067600345
                    x(2) = 0.128043250123554
                    x(3) = 0.0664556822761011
                    nc = 3
                Case "R417A"
                    hmxnme = MixturesDirectory & "R417A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "BUTANE.FLD|"
                    x(1) = 0.414456113615123
                    x(2) = 0.523100248809492
                    x(3) = 0.0624436375753851
                    nc = 3
                Case "R427A"
                    hmxnme = MixturesDirectory & "R427A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|" & FluidsDirectory & "R134A.FLD|"
                    x(1) = 0.260775797534104
                    x(2) = 0.188391404795509
                    x(3) = 0.107618901019853
                    x(4) = 0.443213896650535
                    nc = 4
                Case "R407A"
                    hmxnme = MixturesDirectory & "R407A.MIX"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|"
                    x(1) = 0.346419854360797
                    x(2) = 0.300315552114308
                    x(3) = 0.353264593524896
                    nc = 3
                Case "R407F"
                    hmxnme = MixturesDirectory & "R407F.MIX"
                    ' R407F lists its components as R134A, R125 and R32, unlike R407A and R407H.
                    ' The fractions follow that order, so x(1) here is the R134A fraction.
                    hfld = FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R32.FLD|"
                    x(1) = 0.321696210133311
                    x(2) = 0.205109095413331
                    x(3) = 0.473194694453358
                    nc = 3
                Case "R407H"
                    hmxnme = MixturesDirectory & "R407H.MIX"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|"
                    x(1) = 0.494142500802254
                    x(2) = 0.098856483908074
                    x(3) = 0.407001015289672
                    nc = 3
                Case "R502"
                    hmxnme = MixturesDirectory & "R502.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R115.FLD|"
                    x(1) = 0.629994467193889
                    x(2) = 0.370005532806111
                    nc = 2
                Case "R401A"
                    hmxnme = MixturesDirectory & "R401A.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R152A.FLD|" & FluidsDirectory & "R124.FLD|"
                    x(1) = 0.578854210704231
                    x(2) = 0.185871453986601
                    x(3) = 0.235274335309169
                    nc = 3
                Case "R401B"
                    hmxnme = MixturesDirectory & "R401B.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R152A.FLD|" & FluidsDirectory & "R124.FLD|"
                    x(1) = 0.654924685341436
                    x(2) = 0.154607382276918
                    x(3) = 0.190467932381646
                    nc = 3
                Case "R402A"
                    hmxnme = MixturesDirectory & "R402A.MIX"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "PROPANE.FLD|" & FluidsDirectory & "R22.FLD|"
                    x(1) = 0.507659889396724
                    x(2) = 0.0460590346231213
                    x(3) = 0.446281075980154
                    nc = 3
                Case "R402B"
                    hmxnme = MixturesDirectory & "R402B.MIX"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "PROPANE.FLD|" & FluidsDirectory & "R22.FLD|"
                    x(1) = 0.299858744498276
                    x(2) = 0.0429562491180057
                    x(3) = 0.657185006383719
                    nc = 3
                Case "R408A"
                    hmxnme = MixturesDirectory & "R408A.MIX"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|" & FluidsDirectory & "R22.FLD|"
                    x(1) = 0.0507496395780536
                    x(2) = 0.476277681499092
                    x(3) = 0.472972678922854
                    nc = 3
                Case "R409A"
                    hmxnme = MixturesDirectory & "R409A.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R124.FLD|" & FluidsDirectory & "R142B.FLD|"
                    x(1) = 0.676088021274302
                    x(2) = 0.178481953421098
                    x(3) = 0.1454300253046
                    nc = 3
                Case "R448A"
                    hmxnme = MixturesDirectory & "R448A.mix"
                    ' Five components. nc = 5 tells SETUPdll how many entries of hfld and x to
                    ' read, well within the 20 slots that maxcomps allows.
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R1234YF.FLD|" & FluidsDirectory & "R1234ZE.FLD|"
                    x(1) = 0.431218200546681
                    x(2) = 0.186914130857002
                    x(3) = 0.177586673023415
                    x(4) = 0.151319255979928
                    x(5) = 0.0529617395929749
                    nc = 5
                Case "R449A"
                    hmxnme = MixturesDirectory & "R449A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R1234YF.FLD|" & FluidsDirectory & "R134A.FLD|"
                    x(1) = 0.407364566995509
                    x(2) = 0.179481207732065
                    x(3) = 0.193480840388364
                    x(4) = 0.219673384884062
                    nc = 4
                Case "R450A"
                    hmxnme = MixturesDirectory & "R450A.mix"
                    hfld = FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R1234ZE.FLD|"
                    x(1) = 0.447322067369848
                    x(2) = 0.552677932630152
                    nc = 2
                Case "R452A"
                    hmxnme = MixturesDirectory & "R452A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R1234YF.FLD|"
                    x(1) = 0.218864360337465
                    x(2) = 0.508837870465814
                    x(3) = 0.272297769196721
                    nc = 3
                Case "R452B"
                    hmxnme = MixturesDirectory & "R452B.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R1234YF.FLD|"
                    x(1) = 0.818120887848959
                    x(2) = 0.0370497917282089
                    x(3) = 0.144829320422832
                    nc = 3
                Case "R454B"
                    hmxnme = MixturesDirectory & "R454B.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|"
                    x(1) = 0.829247912869081
                    x(2) = 0.170752087130919
                    nc = 2
                Case "R454A"
                    hmxnme = MixturesDirectory & "R454A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|"
                    ' These blends use shorter fractions, which still sum to 1: 0.54136 + 0.45864
                    ' = 1.
                    x(1) = 0.54136
                    x(2) = 0.45864
                    nc = 2
                Case "R454C"
                    hmxnme = MixturesDirectory & "R454C.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|"
                    x(1) = 0.37515
                    x(2) = 0.62485
                    nc = 2
                Case "R455A"
                    hmxnme = MixturesDirectory & "R455A.mix"
                    hfld = FluidsDirectory & "CO2.FLD|" & FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|"
                    x(1) = 0.059613
                    x(2) = 0.36142
                    x(3) = 0.57897
                    nc = 3
            End Select
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Turns a setup error code into text for strStatus. Only the listed codes from 101 to 114 are
    ''' mapped. Any other code leaves Message as the caller passed it, which in InitializeRefProp is
    ''' an empty string.
    ''' </summary>
    Public Sub ErrorMessage(ByVal ierr As Double, ByRef Message As String)
        Select Case ierr
            Case 101
                Message = "Error in opening File"
            Case 102
                Message = " error in file or premature end of file"
            Case 103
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

#End Region

#Region "Property Calculations"

    ''' <summary>
    ''' Saturation pressure at a given temperature. It converts °F (units "E") or °C to kelvin,
    ''' calls SATTdll with the phase flag, and converts the kPa result. English output is psi:
    ''' absolute for pressuretype "A", otherwise gauge (minus 14.7). SI output is bar, p / 1000 *
    ''' 10, for either pressure type; for example, 1000 kPa gives 10 bar. The call also leaves t,
    ''' Dl, Dv, xliq and xvap in the shared state for ThermalQuantity and the transport methods.
    ''' </summary>
    Public Function SaturationPressure(ByVal Temperature As Double, ByVal phase As Integer, ByVal units As String, ByVal pressuretype As String) As Double
        Dim dblPressure As Double
        Try
            ' Zeroed first. If SATTdll does not overwrite them, the result is 0 rather than a
            ' value left over from an earlier call.
            p = 0
            Dl = 0
            Dv = 0
            If units = "E" Then
                t = UnitConversion.UnitConvert(Temperature, UConversion.FahrenheitToKelvin, 9)
            Else
                t = UnitConversion.UnitConvert(Temperature, UConversion.CelsiusToKelvin, 9)
            End If
            SATTdll(t, x(1), phase, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            If units = "E" Then
                If pressuretype = "A" Then
                    ' p * 1000 turns kPa into Pa, the unit that the PascalToPsi conversion starts
                    ' from.
                    dblPressure = UnitConversion.UnitConvert(p * 1000, UConversion.PascalToPsi, 9)
                Else
                    dblPressure = UnitConversion.UnitConvert(p * 1000, UConversion.PascalToPsi, 9) - ABSPrtoGaugePrinEng
                End If
            Else
                If pressuretype = "A" Then
                    dblPressure = p / 1000 * 10
                Else
                    dblPressure = p / 1000 * 10
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        ' dblPressure is still 0 if an exception was caught before it was assigned.
        Return dblPressure
    End Function

    ''' <summary>
    ''' Enthalpy at a given pressure and entropy. Pressure goes to kPa (English psi, with 14.7 added
    ''' for gauge; SI bar times 100). Entropy per mass is multiplied by wm to make it molar, and
    ''' PSFLSHdll solves the state. The molar enthalpy is then divided by wm to give kJ/kg, and
    ''' converted to Btu/lb for English. The parameters p and s hide the properties of the same
    ''' name, so the shared p and s stay unchanged. d, Dl, Dv, e, cvcalc and cpcalc are overwritten.
    ''' On an exception the function returns 0.
    ''' </summary>
    Public Function CalcEnthalpy_Entropy(ByVal p As Double, ByVal s As Double, ByVal units As String, ByVal strPressureType As String) As Double
        Dim dblCp, dblCv, dblE, dblS, dblH, dblD, dblP, dblQ, dblT, dblOffset, dblW As Double
        Try
            dblQ = 0
            dblE = 0
            dblCv = 0
            dblCp = 0
            dblW = 0
            dblD = 0
            dblP = 0
            dblS = 0
            dblT = 0
            dblH = 0
            Dl = 0
            Dv = 0
            If units = "E" Then
                If strPressureType = "A" Then
                    dblP = UnitConversion.UnitConvert(p, UConversion.PsiToPascal, 9) / 1000
                Else
                    dblP = UnitConversion.UnitConvert(p + ABSPrtoGaugePrinEng, UConversion.PsiToPascal, 9) / 1000
                End If
            Else
                ' SI input is bar for either pressure type: p * 1000 / 10 = p * 100, so 3 bar
                ' becomes 300 kPa.
                dblP = p * 1000 / 10
            End If
            ' wm must match the current composition before entropy is scaled. With wm = 50 g/mol,
            ' s = 1.2 kJ/(kg·K) becomes 60 J/(mol·K).
            WMOLdll(x(1), wm)
            dblS = s * wm
            If units = "E" Then
                dblS = UnitConversion.UnitConvert(dblS, UConversion.BtuPerLbToKJPerKg, 9) / 0.555555555555556
            End If
            PSFLSHdll(dblP, dblS, x(1), dblT, d, Dl, Dv, xliq(1), xvap(1), dblQ, e, dblH, cvcalc, cpcalc, dblW, ierr, herr, 255)
            dblH = dblH / wm
            dblOffset = 0
            If units = "E" Then
                CalcEnthalpy_Entropy = UnitConversion.UnitConvert(dblH, UConversion.KJPerKgToBtuPerLb, 9)
            Else
                CalcEnthalpy_Entropy = dblH
            End If
            Return CalcEnthalpy_Entropy
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Saturated liquid (phase 1) or vapour enthalpy at a temperature. SATTdll finds the saturation
    ''' densities, ENTHALdll evaluates the molar enthalpy at Dl or Dv, and dividing by wm gives
    ''' kJ/kg. The shared h keeps that per-mass SI value even when the return value is converted to
    ''' Btu/lb. t, p, Dl and Dv stay set for ThermalQuantity or the transport methods.
    ''' </summary>
    Public Function SaturationEnthalpy(ByVal Temperature As Double, ByVal phase As Integer, ByVal units As String) As Double
        Dim dblEnthalpy As Double
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(Temperature, UConversion.FahrenheitToKelvin, 9)
            Else
                t = UnitConversion.UnitConvert(Temperature, UConversion.CelsiusToKelvin, 9)
            End If
            SATTdll(t, x(1), phase, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            If phase = 1 Then
                ' Phase 1 evaluates at the liquid density; any other value, including 0, uses the
                ' vapour density.
                ENTHALdll(t, Dl, x(1), h)
            Else
                ENTHALdll(t, Dv, x(1), h)
            End If
            WMOLdll(x(1), wm)
            h = h / wm
            If units = "E" Then
                dblEnthalpy = UnitConversion.UnitConvert(h, UConversion.KJPerKgToBtuPerLb, 9)
            Else
                dblEnthalpy = h
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblEnthalpy
    End Function

    ''' <summary>
    ''' Same path as SaturationEnthalpy, but it starts from pressure through SATPdll, which yields
    ''' the saturation temperature t. For SI gauge input, ABSPrtoGaugePrinSI / BARtoMPA = 1.01325
    ''' bar is added before converting bar to kPa. For example, 5 bar gauge becomes (5 + 1.01325) *
    ''' 100 = 601.325 kPa.
    ''' </summary>
    Public Function SaturationEnthalpy_Pressure(ByVal Pressure As Double, ByVal phase As Integer, ByVal units As String, ByVal strpressuretype As String) As Double
        Dim dblEnthalpy As Double
        Try
            If units = "E" Then
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PsiToPascal, 9) / 1000
                Else
                    p = UnitConversion.UnitConvert(Pressure + ABSPrtoGaugePrinEng, UConversion.PsiToPascal, 9) / 1000
                End If
            Else
                If strpressuretype = "A" Then
                    p = Pressure * 1000 / 10
                Else
                    p = (Pressure + ABSPrtoGaugePrinSI / BARtoMPA) * 1000 / 10
                End If
            End If
            SATPdll(p, x(1), phase, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            If phase = 1 Then
                ENTHALdll(t, Dl, x(1), h)
            Else
                ENTHALdll(t, Dv, x(1), h)
            End If
            WMOLdll(x(1), wm)
            h = h / wm
            If units = "E" Then
                dblEnthalpy = UnitConversion.UnitConvert(h, UConversion.KJPerKgToBtuPerLb, 9)
            Else
                dblEnthalpy = h
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblEnthalpy
    End Function

    ''' <summary>
    ''' Temperature from pressure and enthalpy, in English units only. Psi is taken as absolute, and
    ''' Btu/lb is converted to kJ/kg and multiplied by wm to give J/mol. PHFLSHdll is tried up to
    ''' three times until ierr is 0, and the kelvin result is returned in °F. If all three attempts
    ''' fail the result is -999. A runtime error jumps to ErrorHandler at the end of the function,
    ''' which returns 0.
    ''' </summary>
    Public Function T_pe(ByVal Pressure As Double, ByVal Enthalpy As Double) As Double
        On Error GoTo ErrorHandler
        Dim dblPressure As Double
        Dim i As Integer
        h = UnitConversion.UnitConvert(Enthalpy, UConversion.BtuPerLbToKJPerKg, 9)
        dblPressure = UnitConversion.UnitConvert(Pressure, UConversion.PsiToPascal, 9) / 1000
        wm = 0
        t = 0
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
        WMOLdll(x(1), wm)
        ' Example: 100 Btu/lb is about 232.6 kJ/kg, and with wm = 50 g/mol it becomes 11630 J/mol.
        ' The shared h keeps this molar value after the method returns.
        h = h * wm
        ' Each attempt passes the same pressure, enthalpy and composition, and the loop stops at
        ' the first attempt that reports ierr = 0.
        For i = 0 To 2
            PHFLSHdll(dblPressure, h, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then
                Exit For
            End If
        Next
        If ierr <> 0 Then
            T_pe = -999
            Exit Function
        End If
        Return UnitConversion.UnitConvert(t, UConversion.KelvinToFahrenheit, 9)
ErrorHandler:
    End Function

    ''' <summary>
    ''' Inverse of SaturationPressure: the pressure is converted as in SaturationEnthalpy_Pressure,
    ''' and SATPdll returns t in kelvin, which is given back in °F or °C. Phase 1 yields the bubble
    ''' temperature and phase 2 the dew temperature. CalculateLiquidTemp uses this difference to
    ''' account for glide.
    ''' </summary>
    Public Function SaturationTemperature(ByVal Pressure As Double, ByVal phase As Integer, ByVal units As String, ByVal strpressuretype As String) As Double
        Dim dblTemperature As Double
        Try
            If units = "E" Then
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PsiToPascal, 9) / 1000
                Else
                    p = UnitConversion.UnitConvert(Pressure + ABSPrtoGaugePrinEng, UConversion.PsiToPascal, 9) / 1000
                End If
            Else
                If strpressuretype = "A" Then
                    p = Pressure * 1000 / 10
                Else
                    p = (Pressure + ABSPrtoGaugePrinSI / BARtoMPA) * 1000 / 10
                End If
            End If
            SATPdll(p, x(1), phase, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            If units = "E" Then
                dblTemperature = UnitConversion.UnitConvert(t, UConversion.KelvinToFahrenheit, 9)
            Else
                dblTemperature = UnitConversion.UnitConvert(t, UConversion.KelvinToCelsius, 9)
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblTemperature
    End Function

    ''' <summary>
    ''' Specific heat cp at a pressure and per-mass enthalpy. Pressure is converted to kPa and
    ''' enthalpy to J/mol, then PHFLSHdll runs. The molar cp divided by wm gives kJ/(kg·K), which is
    ''' converted to Btu/(lb·°F) for English. The flash updates the shared t, d, Dl, Dv, xliq and
    ''' xvap, while cp, cv, quality and entropy stay in locals.
    ''' </summary>
    Public Function SpecificHeat(ByVal P As Double, ByVal E As Double, ByVal units As String, ByVal strPressureType As String) As Double
        Dim dblSpecificHeat, dblCp, dblCv, dblE, dblEnthalpy, dblLength, dblPressure, dblQ, dblS, dblW, dblFactor As Double
        Try
            dblQ = 0
            dblE = 0
            dblS = 0
            dblCv = 0
            dblCp = 0
            dblW = 0
            dblLength = 0
            dblPressure = 0
            dblEnthalpy = 0
            Dl = 0
            Dv = 0
            If units = "E" Then
                If strPressureType = "A" Then
                    dblPressure = UnitConversion.UnitConvert(P, UConversion.PsiToPascal, 9) / 1000
                Else
                    dblPressure = UnitConversion.UnitConvert(P + ABSPrtoGaugePrinEng, UConversion.PsiToPascal, 9) / 1000
                End If
            Else
                dblPressure = P * 1000 / 10
            End If
            WMOLdll(x(1), wm)
            dblEnthalpy = E * wm
            If units = "E" Then
                dblEnthalpy = UnitConversion.UnitConvert(dblEnthalpy, UConversion.BtuPerLbToKJPerKg, 9)
            End If
            PHFLSHdll(dblPressure, dblEnthalpy, x(1), t, d, Dl, Dv, xliq(1), xvap(1), dblQ, dblE, dblS, dblCv, dblCp, dblW, ierr, herr, dblLength)
            dblSpecificHeat = dblCp
            If units = "E" Then
                dblFactor = UnitConversion.UnitConvert(dblCp / wm, UConversion.KJPerKgKToBtuPerLbF, 9)
                dblSpecificHeat = dblFactor
            Else
                dblSpecificHeat = dblCp / wm
            End If
            Return dblSpecificHeat
        Catch ex As Exception
            ex.ToString()
            dblSpecificHeat = 0
        End Try
        ' Reached only after an exception, with dblSpecificHeat reset to 0.
        Return dblSpecificHeat
    End Function

    ''' <summary>
    ''' Same pressure-enthalpy flash as SpecificHeat, but it returns the resulting temperature in °F
    ''' or °C. Given a discharge pressure and the actual discharge enthalpy, that is the discharge
    ''' temperature. The shared t, d, Dl and Dv are overwritten, and an exception yields 0.
    ''' </summary>
    Public Function ActualCompressorDischargeTemp(ByVal P As Double, ByVal E As Double, ByVal units As String, ByVal strPressureType As String) As Double
        Dim dblTemperature, dblCp, dblCv, dblE, dblEnthalpy, dblLength, dblPressure, dblQ, dblS, dblW As Double
        Try
            dblQ = 0
            dblE = 0
            dblS = 0
            dblCv = 0
            dblCp = 0
            dblW = 0
            dblLength = 0
            dblPressure = 0
            dblEnthalpy = 0
            Dl = 0
            Dv = 0
            If units = "E" Then
                If strPressureType = "A" Then
                    dblPressure = UnitConversion.UnitConvert(P, UConversion.PsiToPascal, 9) / 1000
                Else
                    dblPressure = UnitConversion.UnitConvert(P + ABSPrtoGaugePrinEng, UConversion.PsiToPascal, 9) / 1000
                End If
            Else
                dblPressure = P * 1000 / 10
            End If
            WMOLdll(x(1), wm)
            dblEnthalpy = E * wm
            If units = "E" Then
                dblEnthalpy = UnitConversion.UnitConvert(dblEnthalpy, UConversion.BtuPerLbToKJPerKg, 9)
            End If
            PHFLSHdll(dblPressure, dblEnthalpy, x(1), t, d, Dl, Dv, xliq(1), xvap(1), dblQ, dblE, dblS, dblCv, dblCp, dblW, ierr, herr, dblLength)
            dblTemperature = t
            If units = "E" Then
                dblTemperature = UnitConversion.UnitConvert(t, UConversion.KelvinToFahrenheit, 9)
            Else
                dblTemperature = UnitConversion.UnitConvert(t, UConversion.KelvinToCelsius, 9)
            End If
            Return dblTemperature
        Catch ex As Exception
            ex.ToString()
            dblTemperature = 0
        End Try
        Return dblTemperature
    End Function

    ''' <summary>
    ''' Saturated enthalpy, entropy and density at the state a previous saturation call left. It
    ''' picks Dv for phase 2 (setting q = 1) or Dl otherwise, evaluates THERMdll at the shared t,
    ''' and converts the molar results to per-mass values. It must follow SaturationPressure,
    ''' SaturationTemperature or a similar call that set t, Dl and Dv for the current fluid. In SI,
    ''' h = 20000 J/mol with wm = 100 gives 200 kJ/kg.
    ''' </summary>
    Public Sub ThermalQuantity(ByVal phase As Integer, ByVal units As String, ByRef SaturationEnthalpy As Double, ByRef SaturationEntropy As Double, ByRef SaturatedDensity As Double)
        Dim dblDensity, dblEnthalpy, dblEntropy As Double
        Try
            ' Only phase 2 touches q. For phase 1, q keeps whatever the last flash left, and the
            ' transport methods test that value later.
            If phase = 2 Then
                d = Dv
                q = 1
            Else
                d = Dl
            End If
            ' THERMdll overwrites the shared p, e, h, s, cvcalc, cpcalc, w and hjt with molar
            ' values at (t, d).
            THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            WMOLdll(x(1), wm)
            dblEnthalpy = h / wm
            dblEntropy = s / wm
            ' d * wm turns mol/L into kg/m³ (12 mol/L at wm = 100 is 1200 kg/m³), while the shared
            ' d itself stays molar.
            dblDensity = d * wm
            If units = "E" Then
                SaturatedDensity = UnitConversion.UnitConvert(dblDensity, UConversion.KgPerCubicMeterToLbPerCubicFeet, 9)
                SaturationEnthalpy = UnitConversion.UnitConvert(dblEnthalpy, UConversion.KJPerKgToBtuPerLb, 9)
                SaturationEntropy = UnitConversion.UnitConvert(dblEntropy, UConversion.KJPerKgKToBtuPerLbF, 9)
            Else
                SaturatedDensity = dblDensity
                SaturationEnthalpy = dblEnthalpy
                SaturationEntropy = dblEntropy
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Flashes a pressure-enthalpy pair and leaves quality q, temperature t, densities and entropy
    ''' in the shared state instead of returning them. Here the SI pressure is multiplied by 1000
    ''' and the gauge offset is 0.101325, so SI input is treated as MPa, not bar. Enthalpy is scaled
    ''' by the current wm without calling WMOLdll, so wm must already be set, for example by
    ''' MolecularWeight; if wm is 0, the flash receives h = 0. Exceptions are ignored.
    ''' </summary>
    Public Sub Quality(ByVal Pressure As Double, ByVal enthalpy As Double, ByVal units As String, ByVal strpressuretype As String)
        Try
            If units = "E" Then
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PsiToPascal, 3) / 1000
                Else
                    p = UnitConversion.UnitConvert(Pressure + ABSPrtoGaugePrinEng, UConversion.PsiToPascal, 3) / 1000
                End If
            Else
                If strpressuretype = "A" Then
                    p = Pressure * 1000
                Else
                    p = (Pressure + 0.101325) * 1000
                End If
            End If
            If units = "E" Then
                h = enthalpy * wm * 2.32444
            Else
                h = enthalpy * wm
            End If
            ' The flash fills t, d, Dl, Dv, xliq, xvap, q, e, s, cvcalc, cpcalc and w, and herr
            ' receives any message text.
            PHFLSHdll(p, h, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes wm from the current composition. Call it before Quality or RefrigerantLimits,
    ''' which read wm without computing it.
    ''' </summary>
    Public Sub MolecularWeight(ByVal phase As Integer)
        Try
            WMOLdll(x(1), wm)
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Entropy at a temperature and pressure. English inputs are °F and absolute psi; SI inputs are
    ''' °C and bar. TPFLSHdll solves the state, and s / wm gives kJ/(kg·K), converted for English.
    ''' The flash writes the shared cv and cp, not cvcalc and cpcalc. dblOffset is 0, so SI output
    ''' is s whether or not Sat_or_Sup is "sh". A Nothing Sat_or_Sup makes ToLower throw, which is
    ''' caught, and the method returns 0.
    ''' </summary>
    Public Function SuperHeatEntropy(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        Dim dblEntropy, dblOffset As Double
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.FahrenheitToKelvin, 9)
                p = UnitConversion.UnitConvert(pressure, UConversion.PsiToPascal, 9) / 1000
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.CelsiusToKelvin, 9)
                ' SI pressure in bar times 100 gives kPa. English psi is used as absolute, since
                ' these superheat methods take no pressure-type argument.
                p = pressure * 100
            End If
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            WMOLdll(x(1), wm)
            ' The shared Dv is converted to kg/m³ in place, so a later method that expects the
            ' molar Dv sees a value scaled by wm.
            Dv = Dv * wm
            s = s / wm
            dblOffset = 0
            If units = "E" Then
                dblEntropy = UnitConversion.UnitConvert(s + dblOffset, UConversion.KJPerKgKToBtuPerLbF, 9)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    dblEntropy = s
                Else
                    dblEntropy = s + dblOffset
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblEntropy
    End Function

    ''' <summary>
    ''' Specific volume at a temperature and pressure. TPFLSHdll gives the molar density d; d * wm
    ''' turns it into kg/m³, which is stored back into the shared d. 1/d then gives m³/kg, converted
    ''' to ft³/lb for English. For SI with Sat_or_Sup = "sh", the density itself is returned
    ''' instead. For example, 0.5 mol/L at wm = 50 is 25 kg/m³, or 0.04 m³/kg. A zero d gives
    ''' Infinity from Double division rather than an exception.
    ''' </summary>
    Public Function SuperHeatVolume(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        Dim dblVolume As Double
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.FahrenheitToKelvin, 9)
                p = UnitConversion.UnitConvert(pressure, UConversion.PsiToPascal, 9) / 1000
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.CelsiusToKelvin, 9)
                p = pressure * 100
            End If
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            WMOLdll(x(1), wm)
            ' The shared d is left in kg/m³. A transport method called next with blIsSuperheat =
            ' True would use this scaled value instead of the molar density.
            d = d * wm
            If units = "E" Then
                dblVolume = UnitConversion.UnitConvert(1 / d, UConversion.CubicMeterPerKgToCubicFeetPerLb, 9)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    dblVolume = d
                Else
                    dblVolume = 1 / d
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblVolume
    End Function

    ''' <summary>
    ''' Enthalpy at a temperature and pressure through TPFLSHdll, divided by wm into kJ/kg. hRef is
    ''' added for English output, and for SI unless Sat_or_Sup is "sh". Its value is whatever
    ''' remained after the last SETREFdll call, and InitializeRefProp zeroes it before that call.
    ''' Like SuperHeatEntropy, the method rescales the shared Dv to kg/m³.
    ''' </summary>
    Public Function SuperHeatEnthalpy(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        Dim dblEnthalpy As Double
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.FahrenheitToKelvin, 9)
                p = UnitConversion.UnitConvert(pressure, UConversion.PsiToPascal, 9) / 1000
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.CelsiusToKelvin, 9)
                p = pressure * 100
            End If
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            WMOLdll(x(1), wm)
            Dv = Dv * wm
            h = h / wm
            If units = "E" Then
                dblEnthalpy = UnitConversion.UnitConvert(h + hRef, UConversion.KJPerKgToBtuPerLb, 9)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    dblEnthalpy = h
                Else
                    dblEnthalpy = h + hRef
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
        Return dblEnthalpy
    End Function

    ''' <summary>
    ''' Constants of one component from INFOdll, converted for display. Temperatures go to Rankine
    ''' (English) or °C (SI). Pressures go from kPa to psi or MPa, absolute or gauge. Critical
    ''' density goes from mol/L to lb/ft³ or kg/m³ using the returned molar mass. English values are
    ''' rounded to three decimals by formatting and reparsing, which relies on the en-US culture set
    ''' in the constructor. The molar mass also replaces the shared wm.
    ''' </summary>
    Public Sub RefrigerantInformation(ByVal icomp As Double, ByVal units As String, ByVal pressuretype As String, ByRef MolarMass As Double, ByRef TriplePointTemp As Double, ByRef NormalBoilingPointTemp As Double, ByRef CriticalTemp As Double, ByRef CriticalPressure As Double, ByRef CriticalDensity As Double, ByRef Compressibility As Double, ByRef ACF As Double, ByRef DIP As Double, ByRef RGAS As Double)
        Try
            ' icomp is a Double handed to an Integer ByRef parameter, so VB converts it through a
            ' temporary and rounds any fraction.
            INFOdll(icomp, MolarMass, TriplePointTemp, NormalBoilingPointTemp, CriticalTemp, CriticalPressure, CriticalDensity, Compressibility, ACF, DIP, RGAS)
            wm = MolarMass
            If units = "E" Then
                TriplePointTemp = CDbl(FormatNumber(UnitConversion.UnitConvert(TriplePointTemp, UConversion.KelvinToRankine, 3), 3))
                NormalBoilingPointTemp = CDbl(FormatNumber(UnitConversion.UnitConvert(NormalBoilingPointTemp, UConversion.KelvinToRankine, 3), 3))
                CriticalTemp = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalTemp, UConversion.KelvinToRankine, 3), 3))
                If pressuretype = "A" Then
                    ' CriticalPressure * 1000 gives Pa. For example, 4990 kPa becomes about 723.7
                    ' psi absolute, or 709.0 psi gauge after subtracting 14.7.
                    CriticalPressure = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalPressure * 1000, UConversion.PascalToPsi, 3), 3))
                Else
                    CriticalPressure = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalPressure * 1000, UConversion.PascalToPsi, 3) - ABSPrtoGaugePrinEng, 3))
                End If
                CriticalDensity = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalDensity * MolarMass, UConversion.KgPerCubicMeterToLbPerCubicFeet, 3), 3))
            Else
                TriplePointTemp = UnitConversion.UnitConvert(TriplePointTemp, UConversion.KelvinToCelsius, 3)
                NormalBoilingPointTemp = UnitConversion.UnitConvert(NormalBoilingPointTemp, UConversion.KelvinToCelsius, 3)
                CriticalTemp = UnitConversion.UnitConvert(CriticalTemp, UConversion.KelvinToCelsius, 3)
                If pressuretype = "A" Then
                    CriticalPressure = CriticalPressure / 1000
                Else
                    ' SI gauge subtracts 0.101325 after the kPa-to-MPa step: 4990 kPa becomes 4.99
                    ' MPa absolute or 4.888675 MPa gauge.
                    CriticalPressure = CriticalPressure / 1000 - 0.101325
                End If
                CriticalDensity = CriticalDensity * MolarMass
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Equation-of-state limits from LIMITKdll, converted as in RefrigerantInformation but with
    ''' temperatures in °F or °C and every value rounded to three decimals. The shared t, d and p
    ''' are passed as the trial state. Dmax is turned into a mass density with the current wm, so wm
    ''' must belong to the loaded fluid before the call.
    ''' </summary>
    Public Sub RefrigerantLimits(ByVal units As String, ByVal pressuretype As String, ByRef tmin As Double, ByRef tmax As Double, ByRef Dmax As Double, ByRef pmax As Double)
        Try
            ' Component 1 and the "EOS" model are fixed, so for a blend only the first component's
            ' limits are reported.
            LIMITKdll("EOS", 1, t, d, p, tmin, tmax, Dmax, pmax, ierr, herr, 255, 255)
            If units = "E" Then
                tmin = CDbl(FormatNumber(UnitConversion.UnitConvert(tmin, UConversion.KelvinToFahrenheit, 3), 3))
                tmax = CDbl(FormatNumber(UnitConversion.UnitConvert(tmax, UConversion.KelvinToFahrenheit, 3), 3))
                Dmax = CDbl(FormatNumber(UnitConversion.UnitConvert(Dmax * wm, UConversion.KgPerCubicMeterToLbPerCubicFeet, 3), 3))
                If pressuretype = "A" Then
                    pmax = CDbl(FormatNumber(UnitConversion.UnitConvert(pmax * 1000, UConversion.PascalToPsi, 3), 3))
                Else
                    pmax = CDbl(FormatNumber(UnitConversion.UnitConvert(pmax * 1000, UConversion.PascalToPsi, 3) - ABSPrtoGaugePrinEng, 3))
                End If
            Else
                tmin = CDbl(FormatNumber(UnitConversion.UnitConvert(tmin, UConversion.KelvinToCelsius, 3), 3))
                tmax = CDbl(FormatNumber(UnitConversion.UnitConvert(tmax, UConversion.KelvinToCelsius, 3), 3))
                Dmax = CDbl(FormatNumber(Dmax * wm, 3))
                If pressuretype = "A" Then
                    pmax = CDbl(FormatNumber(pmax / 1000, 3))
                Else
                    pmax = CDbl(FormatNumber(pmax / 1000 - 0.101325, 3))
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Critical point of the whole composition x from CRITPdll, together with the molar mass and
    ''' mass fractions. XMASSdll converts x into mass fractions in xmm, and the three MoleFraction
    ''' outputs receive xmm(1) to xmm(3), which are mass fractions. Outputs are converted to °F or
    ''' °C, psi or MPa (gauge subtracting 14.7 psi or 0.101325 MPa), and lb/ft³ or kg/m³, each
    ''' rounded to three decimals. There is no Try block, so exceptions reach the caller.
    ''' </summary>
    Public Sub CriticalRefrigerantProperties(ByVal units As String, ByVal pressuretype As String, ByRef CriticalTemp As Double, ByRef CriticalPressure As Double, ByRef CriticalDensity As Double, ByRef MolarMass As Double, Optional ByRef MoleFraction1 As Double = 0, Optional ByRef MoleFraction2 As Double = 0, Optional ByRef MoleFraction3 As Double = 0)
        CRITPdll(x(1), CriticalTemp, CriticalPressure, CriticalDensity, ierr, herr, 255)
        WMOLdll(x(1), wm)
        XMASSdll(x(1), xmm(1), wm)
        If units = "E" Then
            CriticalTemp = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalTemp, UConversion.KelvinToFahrenheit, 3), 3))
            If pressuretype = "A" Then
                CriticalPressure = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalPressure * 1000, UConversion.PascalToPsi, 3), 3))
            Else
                CriticalPressure = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalPressure * 1000, UConversion.PascalToPsi, 3) - ABSPrtoGaugePrinEng, 3))
            End If
            CriticalDensity = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalDensity * wm, UConversion.KgPerCubicMeterToLbPerCubicFeet, 3), 3))
        Else
            CriticalTemp = CDbl(FormatNumber(UnitConversion.UnitConvert(CriticalTemp, UConversion.KelvinToCelsius, 3), 3))
            CriticalDensity = CDbl(FormatNumber(CriticalDensity * wm, 3))
            If pressuretype = "A" Then
                CriticalPressure = CDbl(FormatNumber(CriticalPressure / 1000, 3))
            Else
                CriticalPressure = CDbl(FormatNumber(CriticalPressure / 1000 - ABSPrtoGaugePrinSI, 3))
            End If
        End If
        MolarMass = wm
        MoleFraction1 = xmm(1)
        MoleFraction2 = xmm(2)
        MoleFraction3 = xmm(3)
    End Sub

    ''' <summary>
    ''' Liquid-line temperature from a condensing temperature CT and a subcooling SC. The dew
    ''' pressure at CT (SaturationPressure, phase 2) goes through SaturationTemperature with phase 1
    ''' to find the bubble temperature at that pressure, and SC is subtracted. For a blend with
    ''' glide the bubble temperature lies below CT; for a pure fluid the two match. For example, a
    ''' bubble temperature of 94.3 with SC = 10 gives "84.3". The result is Nothing if loading fails
    ''' or an exception occurs.
    ''' </summary>
    Public Function CalculateLiquidTemp(ByVal CT As Double, ByVal ET As Double, ByVal SC As Double, ByVal Ref As String, ByVal Units As String, Optional ByVal blnSkipRefrigerantSplit As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblBubbleTemp, dblLiquidTemp As Double
        Dim strStatus, strRefrigerant As String
        Dim arrRefrigerant() As String
        Dim dblSatPressure As Double
        Try
            If Not blnSkipRefrigerantSplit Then
                strStatus = ""
                ' Only one hyphen is joined away: "R-404A" becomes "R404A", and a name with two
                ' hyphens loses everything after the second. A name without a hyphen is used as
                ' given, so it must already match a case in Refrigerant.
                If Ref.Contains("-") Then
                    arrRefrigerant = Split(Ref, "-")
                    strRefrigerant = arrRefrigerant(0) & arrRefrigerant(1)
                Else
                    strRefrigerant = Ref
                End If
                hrf = "ASH"
                ' Reloads the fluid through InitializeRefProp on every call, with hrf set to "ASH"
                ' just before; any fluid loaded earlier is replaced.
                InitializeRefProp(strRefrigerant, strStatus)
                If strStatus = "success" Then
                    ' Absolute pressure is used in both steps, so no gauge offset enters the round
                    ' trip; Units selects °F and psi or °C and bar.
                    dblSatPressure = SaturationPressure(CT, 2, Units, "A")
                    dblBubbleTemp = SaturationTemperature(dblSatPressure, 1, Units, "A")
                    BubblePointTemp = dblBubbleTemp
                    dblLiquidTemp = dblBubbleTemp - SC
                    ' Format with "0.0" rounds to one decimal and, under the en-US culture set in
                    ' the constructor, uses a dot as the separator.
                    strResult = Format(Convert.ToDouble(dblLiquidTemp), "0.0")
                End If
            Else
                ' Skip path: assumes the right fluid is already loaded and only repeats the two
                ' saturation steps.
                dblSatPressure = SaturationPressure(CT, 2, Units, "A")
                dblBubbleTemp = SaturationTemperature(dblSatPressure, 1, Units, "A")
                BubblePointTemp = dblBubbleTemp
                dblLiquidTemp = dblBubbleTemp - SC
                strResult = Format(Convert.ToDouble(dblLiquidTemp), "0.0")
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Inverse of CalculateLiquidTemp. Using the same dew-pressure and bubble-temperature steps, it
    ''' computes subcooling as the bubble temperature minus the measured liquid temperature LT. For
    ''' example, a bubble temperature of 94.3 with LT 84.3 gives "10.0". A liquid warmer than the
    ''' bubble point gives a negative result.
    ''' </summary>
    Public Function CalculateSubcoolingTemp_Glide(ByVal CT As Double, ByVal ET As Double, ByVal LT As Double, ByVal Ref As String, ByVal Units As String, Optional ByVal blnSkipRefrigerantSplit As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblBubbleTemp, dblSubcooling As Double
        Dim strStatus, strRefrigerant As String
        Dim arrRefrigerant() As String
        Dim dblSatPressure As Double
        Try
            If Not blnSkipRefrigerantSplit Then
                strStatus = ""
                If Ref.Contains("-") Then
                    arrRefrigerant = Split(Ref, "-")
                    strRefrigerant = arrRefrigerant(0) & arrRefrigerant(1)
                Else
                    strRefrigerant = Ref
                End If
                hrf = "ASH"
                InitializeRefProp(strRefrigerant, strStatus)
                If strStatus = "success" Then
                    dblSatPressure = SaturationPressure(CT, 2, Units, "A")
                    dblBubbleTemp = SaturationTemperature(dblSatPressure, 1, Units, "A")
                    BubblePointTemp = dblBubbleTemp
                    dblSubcooling = dblBubbleTemp - LT
                    strResult = Format(Convert.ToDouble(dblSubcooling), "0.0")
                End If
            Else
                dblSatPressure = SaturationPressure(CT, 2, Units, "A")
                dblBubbleTemp = SaturationTemperature(dblSatPressure, 1, Units, "A")
                BubblePointTemp = dblBubbleTemp
                dblSubcooling = dblBubbleTemp - LT
                strResult = Format(Convert.ToDouble(dblSubcooling), "0.0")
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

#End Region

#Region "Transport Properties"

    ''' <summary>
    ''' Thermal conductivity at the current state, returned as a string. For saturated use it
    ''' selects Dv (phase 2, setting q = 1) or Dl, and refreshes caloric values with THERMdll at the
    ''' shared t. With blIsSuperheat, the d left by InitiateSuperheatTrasnportProperties is used as
    ''' is. tcx is multiplied by 1000, turning W/(m·K) into mW/(m·K), and converted further for
    ''' English. In SI, 0.0125 becomes "12.500000000".
    ''' </summary>
    Public Function ThermalConductivity(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblConductivity As Double
        Try
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1
                Else
                    d = Dl
                End If
                THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            End If
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            ' A quality strictly between 1e-6 and 0.999999 marks a two-phase state, which has no
            ' single conductivity, so the value -9999999 is assigned to route it to "NA". q = 0, q
            ' = 1 and values outside that range pass through.
            If q > 0.000001 And q < 0.999999 Then
                dbltcx = -9999999
            End If
            If dbltcx = -9999999 Or dbltcx = 9999900 Then
                ' Returns before any unit conversion, so callers must expect the literal "NA"
                ' instead of a number.
                Return "NA"
            End If
            If units = "E" Then
                dblConductivity = dbltcx * 1000
                strResult = CStr(UnitConversion.UnitConvert(dblConductivity, UConversion.ThermalConductivitySIToEnglish, 9))
            Else
                dblConductivity = dbltcx * 1000
                strResult = FormatNumber(dblConductivity, 9)
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Dynamic viscosity, using the same state selection and two-phase rule as ThermalConductivity.
    ''' English converts eta / 1e6. The SI branch divides by 1e6 and multiplies back, so it returns
    ''' eta unchanged with nine decimals, which the scaling treats as µPa·s; 11.8 becomes
    ''' "11.800000000".
    ''' </summary>
    Public Function Viscosity(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblViscosity As Double
        Try
            dblViscosity = 0
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1
                Else
                    d = Dl
                End If
                THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            End If
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            If q > 0.000001 And q < 0.999999 Then
                dbleta = -9999999
            End If
            If dbleta = -9999999 Or dbleta = 9999900 Then
                Return "NA"
            End If
            If units = "E" Then
                dblViscosity = dbleta / 1000000
                strResult = CStr(UnitConversion.UnitConvert(dblViscosity, UConversion.ViscositySIToEnglish, 9))
            Else
                dblViscosity = dbleta / 1000000
                dblViscosity = dblViscosity / 0.000001
                strResult = FormatNumber(dblViscosity, 9)
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Kinematic viscosity: eta divided by the mass density (d * wm, in kg/m³) and then by 100,
    ''' which with eta in µPa·s gives cm²/s. For example, eta = 200 with d * wm = 1000 gives 200 /
    ''' 1000 / 100 = 0.002. English multiplies by 0.0001 m² (1 cm²) expressed in ft², giving ft²/s.
    ''' A zero d yields Infinity or NaN rather than an exception.
    ''' </summary>
    Public Function KinematicViscosity(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblFactor As Double
        Try
            dblFactor = 0
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1
                Else
                    d = Dl
                End If
                THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            End If
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            WMOLdll(x(1), wm)
            If q > 0.000001 And q < 0.999999 Then
                dbleta = -9999999
            Else
                ' Only single-phase or saturated states are scaled. The two-phase case keeps its
                ' assigned -9999999, so the check below still matches it.
                dbleta = dbleta / d / wm / 100
            End If
            If dbleta = -9999999 Or dbleta = 9999900 Then
                Return "NA"
            End If
            If units = "E" Then
                dblFactor = 0.0001
                dblFactor = UnitConversion.UnitConvert(dblFactor, UConversion.SquareMeterToSquareFeet, 17)
                strResult = FormatNumber(dbleta * dblFactor, 10)
            Else
                strResult = FormatNumber(dbleta, 10)
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Thermal diffusivity k / (rho·cp). tcx in W/(m·K) is divided by the molar density and the
    ''' molar cp, whose product in mol/L × J/(mol·K) equals 1000 J/(m³·K), so multiplying by 10
    ''' yields cm²/s. For example, tcx = 0.1, d = 10 and cpcalc = 100 give 0.001. For saturated use,
    ''' THERMdll refreshes cpcalc first. With blIsSuperheat, the cpcalc left by
    ''' InitiateSuperheatTrasnportProperties is used.
    ''' </summary>
    Public Function ThermalDiffusivity(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblFactor As Double
        Try
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1
                Else
                    d = Dl
                End If
            End If
            dblFactor = 0
            ' TRNPRPdll runs before THERMdll here because it only needs t, d and x, which are
            ' already set.
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            WMOLdll(x(1), wm)
            If q > 0.000001 And q < 0.999999 Then
                dbltcx = -9999999
            Else
                If Not blIsSuperheat Then
                    THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
                End If
                dbltcx = dbltcx / d / cpcalc * 10
            End If
            If dbltcx = -9999999 Or dbltcx = 9999900 Then
                Return "NA"
            End If
            If units = "E" Then
                dblFactor = 0.0001
                dblFactor = UnitConversion.UnitConvert(dblFactor, UConversion.SquareMeterToSquareFeet, 17)
                strResult = FormatNumber(dbltcx * dblFactor, 10)
            Else
                strResult = FormatNumber(dbltcx, 10)
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Prandtl number eta·cp/k, made dimensionless from library units. eta is in µPa·s, tcx in
    ''' W/(m·K), and cp/wm in J/(g·K) = 1000 J/(kg·K), so the 1e-6 and 1000 factors collapse into a
    ''' single /1000. For example, eta = 200, cpcalc = 120, tcx = 0.1 and wm = 100 give 2.4,
    ''' returned as "2.40000". THERMdll runs in both modes here, recomputing p, h, s and cpcalc from
    ''' t and d.
    ''' </summary>
    Public Function PrandtlNumber(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblValue As Double
        Try
            dblValue = 0
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1
                Else
                    d = Dl
                End If
            End If
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            If q > 0.000001 And q < 0.999999 Then
                Return "NA"
            End If
            THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            WMOLdll(x(1), wm)
            strResult = Format(dbleta * cpcalc / dbltcx / wm / 1000, "0.00000")
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Surface tension from SURFTdll at t and d. When q lies in 0..1, as it does after phase 2 sets
    ''' q = 1, the liquid composition xliq is passed; otherwise the overall x is passed. SI output
    ''' divides sigma by 0.001, turning N/m into mN/m, so 0.0085 becomes "8.50000000". English
    ''' converts sigma directly. Unlike the other transport methods, a two-phase quality does not
    ''' produce "NA".
    ''' </summary>
    Public Function SurfaceTension(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As String
        Dim strResult As String = Nothing
        Dim dblTension As Double
        Try
            dblTension = 0
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1
                Else
                    d = Dl
                End If
            End If
            If q >= 0 And q <= 1 Then
                ' d here is the density chosen above or left by an earlier flash; after phase 2 it
                ' is the vapour density.
                SURFTdll(t, d, xliq(1), dblsigma, dblierr2, "", 255)
            Else
                SURFTdll(t, d, x(1), dblsigma, dblierr2, "", 255)
            End If
            If units = "E" Then
                dblTension = dblsigma
                strResult = CStr(UnitConversion.UnitConvert(dblTension, UConversion.SurfaceTensionSIToEnglish, 9))
            Else
                dblTension = dblsigma / 0.001
                strResult = FormatNumber(dblTension, 8)
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    Public Function DielectricConstant(ByVal phase As Integer, ByVal units As String, Optional ByVal blIsSuperheat As Boolean = False) As Double
        Dim dblDielectric As Double
        Try
        Catch ex As Exception
        End Try
        Return dblDielectric
    End Function

    ''' <summary>
    ''' Prepares the shared state for transport calls made with blIsSuperheat = True. It converts °F
    ''' and psi, or °C and bar, to kelvin and kPa and runs TPFLSHdll, which leaves d, Dl, Dv, q, h,
    ''' s, cvcalc and cpcalc for that state. The unit conversion sits outside the Try, so an
    ''' exception there reaches the caller, while a failure inside the flash is ignored.
    ''' </summary>
    Public Sub InitiateSuperheatTrasnportProperties(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "")
        If units = "E" Then
            t = UnitConversion.UnitConvert(temp, UConversion.FahrenheitToKelvin, 9)
            p = UnitConversion.UnitConvert(pressure, UConversion.PsiToPascal, 9) / 1000
        Else
            t = UnitConversion.UnitConvert(temp, UConversion.CelsiusToKelvin, 9)
            p = pressure * 100
        End If
        Try
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cvcalc, cpcalc, w, ierr, herr, 255)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
