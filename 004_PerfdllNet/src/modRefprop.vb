' Holds the single copy of REFPROP's paths, composition vectors, error strings and scalar results,
' and declares the DLL entry points that read and write them. A fluid must be loaded through
' SETUP, SETFLUIDS or SETMIXTURE before any saturation, flash or property call, and SATSPLN and
' SETREF act on whatever fluid is loaded at the time. Because the fields are shared module state,
' two callers using different fluids or results at once would overwrite each other's values.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' The shared REFPROP state and the native entry points that clsRefrigProps and clsPerfdll use
''' unqualified. State is process-wide: the last fluid loaded through SETUP/SETFLUIDS/SETMIXTURE
''' serves every clsRefrigProps instance. Marshalling follows 003's clsRefProp8 (DllImport with
''' VBByRefStr strings), which Mono can marshal; every argument reaches the DLL by reference.
''' Units at the DLL: T in K, p in kPa, D in mol/L, h in J/mol, s and cp in J/(mol K), wm in g/mol.
''' </summary>
Public Module modRefprop

#Region "Paths"
    ''' <summary>
    ''' Paths are built by plain concatenation, so each ends with a separator. The fluid and mixture
    ''' folders sit beside the assemblies, as 003 keeps them; clsPerfdll.SetPath may move them.
    ''' </summary>
    Public RefpropDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The literal backslash makes these Windows-style folder paths; RefpropDirectory is the base
    ''' directory as returned.
    ''' </summary>
    Public FluidsDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory & "fluids\"
    Public MixturesDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory & "mixtures\"
#End Region

#Region "Shared state"
    ' Composition arrays; SetRefrigerant/SetRefrigerant10 clear indexes 0..20, the DLL gets element 1.
    Public mf(20) As Double
    ''' <summary>
    ''' xliq and xvap are outputs: after a saturation or flash call they hold the liquid and vapor
    ''' phase compositions.
    ''' </summary>
    Public xliq(20) As Double
    Public xvap(20) As Double

    ''' <summary>
    ''' With VBByRefStr the DLL writes into the string passed in, so the ln arguments must give the
    ''' actual lengths of these strings.
    ''' </summary>
    Public herr As String = ""
    Public hfld As String = ""
    Public hfmix As String = ""
    Public hrf As String = ""
    Public hmxnme As String = ""

    ''' <summary>
    ''' nc is the component count for SETUPdll, and its i argument takes this value.
    ''' </summary>
    Public nc As Integer
    ''' <summary>
    ''' ierr follows REFPROP's convention: 0 means success, positive values mean errors and negative
    ''' values mean warnings, with the text in herr.
    ''' </summary>
    Public ierr As Integer

    ''' <summary>
    ''' These scalars receive the flash and THERM outputs in DLL units, so callers convert them to
    ''' °F, psia and Btu/lb themselves.
    ''' </summary>
    Public t As Double, p As Double, d As Double, Dl As Double, Dv As Double, q As Double
    Public e As Double, h As Double, s As Double, w As Double, cv As Double, cp As Double
    Public cvcalc As Double, cpcalc As Double, hjt As Double, wm As Double
    ''' <summary>
    ''' These are the reference-state inputs h0, s0, t0 and p0 used by SETREFdll when hrf asks for a
    ''' user-defined reference.
    ''' </summary>
    Public hRef As Double, sRef As Double, TRef As Double, pRef As Double
#End Region

#Region "REFPROP API Calls"
    ''' <summary>
    ''' SETPATHdll tells the DLL where to look for fluid and mixture files, so it has to run before
    ''' any fluid is loaded.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SETPATHdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SETPATHdll(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef hpath As String, ByRef ln As Integer)
    End Sub

    ''' <summary>
    ''' SETUPdll loads the fluid files listed in hfld along with the mixing rules from hfmix and the
    ''' reference state named by hrf.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SETUPdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SETUPdll(ByRef i As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfld As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfmix As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hrf As String, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer, ByRef ln4 As Integer)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="SETFLUIDSdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SETFLUIDSdll(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfld As String, ByRef ierr As Integer, ByRef ln As Integer)
    End Sub

    ''' <summary>
    ''' SETMIXTUREdll loads a predefined mixture file and writes its mole fractions into x, which
    ''' later calls then pass back in.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SETMIXTUREdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SETMIXTUREdll(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmxnme As String, ByRef x As Double, ByRef ierr As Integer, ByRef ln As Integer)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="SETREFdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SETREFdll(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef hrf As String, ByRef ixflag As Integer, ByRef x0 As Double, ByRef h0 As Double, ByRef s0 As Double, ByRef t0 As Double, ByRef p0 As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer)
    End Sub

    ''' <summary>
    ''' SATSPLNdll builds saturation splines for composition x; they are only valid for the
    ''' composition they were built for.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SATSPLNdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SATSPLNdll(ByRef x As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    ''' <summary>
    ''' CRITPdll returns the critical temperature, pressure and density for composition x.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="CRITPdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub CRITPdll(ByRef x As Double, ByRef tc As Double, ByRef pc As Double, ByRef dc As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="WMOLdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub WMOLdll(ByRef x As Double, ByRef wm As Double)
    End Sub

    ''' <summary>
    ''' In SATTdll and SATPdll, kph 1 selects the bubble point and kph 2 the dew point; for
    ''' zeotropic blends these give different pressures at the same temperature.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SATTdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SATTdll(ByRef t As Double, ByRef x As Double, ByRef kph As Integer, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="SATPdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub SATPdll(ByRef p As Double, ByRef x As Double, ByRef kph As Integer, ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    ''' <summary>
    ''' ENTHALdll and ENTROdll take T and molar density, so a density from a saturation or TPRHO
    ''' call has to come first.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="ENTHALdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub ENTHALdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef h As Double)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="ENTROdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub ENTROdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef s As Double)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="THERMdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub THERMdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef hjt As Double)
    End Sub

    ''' <summary>
    ''' TPRHOdll finds the density at a given T and p; kph picks the liquid or vapor root, and
    ''' kguess tells it whether d already holds a starting guess.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TPRHOdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub TPRHOdll(ByRef t As Double, ByRef p As Double, ByRef x As Double, ByRef kph As Integer, ByRef kguess As Integer, ByRef d As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    ''' <summary>
    ''' Each flash routine fixes two properties and returns the rest, including the vapor quality q.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TPFLSHdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub TPFLSHdll(ByRef t As Double, ByRef p As Double, ByRef x As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="PHFLSHdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub PHFLSHdll(ByRef p As Double, ByRef h As Double, ByRef x As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    <DllImport("REFPROP.DLL", EntryPoint:="PSFLSHdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub PSFLSHdll(ByRef p As Double, ByRef s As Double, ByRef x As Double, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub

    ''' <summary>
    ''' In TSFLSHdll, kr chooses between the two roots that a fixed temperature and entropy can
    ''' allow.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TSFLSHdll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Sub TSFLSHdll(ByRef t As Double, ByRef s As Double, ByRef x As Double, ByRef kr As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
#End Region

End Module
