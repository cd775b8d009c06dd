' Wraps the REFPROP native library for refrigerant property work. It declares the library entry
' points, loads a named refrigerant or blend, and converts between the library's molar units
' (kelvin, kPa, mol/L, J/mol) and the English or SI units a caller picks with "E" or "S".
' InitializeRefProp must run first: Refrigerant fills the fluid file list, component count and
' mole fractions in x, then SETUPdll and SETREFdll load them into the library. Property methods
' convert their inputs, call REFPROP with x(1) as the start of the composition, divide molar
' results by the molar mass from WMOLdll, and convert back. The instance fields t, p, d, Dl, Dv,
' q, h, s and cpcalc are shared state: saturation and flash calls leave them set, and
' ThermalQuantity and the transport functions read them, so those must follow a call that fixed
' the state. Most methods swallow exceptions, so a failure shows up as a default or zero return
' rather than an error.
Imports System
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO
''' <summary>
''' SETUPdll loads the fluid into the library's common blocks, which are not per instance. Two
''' instances set up with different refrigerants therefore replace each other's setup inside the
''' DLL, while their .NET fields such as x, wm and t stay separate. The Unit property is the only
''' shared member on the .NET side.
''' </summary>
Public Class clsRefProp8

#Region "REFPROP API Calls"
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   API calls to dynamic link library with entry points
    '
    '   Setup subroutine to load fluid info & mixing parameters
    '   into common blocks.
    '
    '   ierr = -1  (message returned if everything is ok)
    '   ierr = 0   (is initial value)
    '   ierr = 101             error in opening fluid file
    '   ierr = 102             error in fluid file
    '   ierr = -103            unknown model encountered in fluid file
    '   ierr = 104             setup of model
    '   ierr = 105             specified model not found
    '   ierr = 106             cp0 equation not found
    '   ierr = 111             error in opening mixture file
    '   ierr = 112             mixture file of wrong type
    '   ierr = 113             nc outside of bounds
    '   ierr = 114             nc<>nc from setmod
    '''''''''''''''''''''''''''''''''''''''''''''''''''''

    <DllImport("REFPROP.DLL", EntryPoint:="SETUPdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SETUPdll(ByRef i As Integer, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfld As String, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfmix As String, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hrf As String, _
        ByRef ierr As Integer, _
        <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
        ByRef ln1 As Double, ByRef ln2 As Double, ByRef ln3 As Double, ByRef ln4 As Double)
    End Sub

    '   Subroutine to set the values of h0 & s0 which will generate a 
    '   new reference state.
    <DllImport("REFPROP.DLL", EntryPoint:="SETREFdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SETREFdll( _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hrf As String, _
    ByRef ixflag As Integer, _
    ByRef x0 As Double, _
    ByRef h0 As Double, _
    ByRef s0 As Double, _
    ByRef t0 As Double, _
    ByRef p0 As Double, _
    ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln1 As Double, ByRef ln2 As Double)
    End Sub

    '   Subroutine to read REFPROP mixing parameters for given
    '   mixture.
    <DllImport("REFPROP.DLL", EntryPoint:="SETMIXdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SETMIXdll( _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmxnme As String, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfmix As String, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hrf As String, _
     ByRef ncc As Integer, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfile As String, _
     ByRef x As Double, _
     ByRef ierr As Integer, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
     ByRef ln1 As Double, ByRef ln2 As Double, ByRef ln3 As Double, ByRef ln4 As Double, ByRef ln5 As Double)
    End Sub
    '
    '   Subroutine used to choose model for property calculations.
    <DllImport("REFPROP.DLL", EntryPoint:="SETMODdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SETMODdll(ByRef i As Integer, _
   <MarshalAs(UnmanagedType.VBByRefStr)> ByRef htype As String, _
   <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmix As String, _
   <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hcomp As String, _
   ByRef ierr As Integer, _
   <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
   ByRef ln1 As Double, ByRef ln2 As Double, ByRef ln3 As Double, ByRef ln4 As Double)
    End Sub
    ''' <summary>
    ''' String arguments marked VBByRefStr are passed so the native routine can write text back into
    ''' the VB string, as it does for herr. Each trailing ln argument gives the length of one string
    ''' argument, in order. InitializeRefProp passes 10000, 255, 3 and 255 to SETUPdll for hfld,
    ''' hfmix, hrf and herr; the 3 matches the three letters of "ASH". Here the single ln1 is the
    ''' length of herr, and nc and iflag go in by reference.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="GERG04dll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub GERG04dll(ByRef nc As Integer, _
   ByRef iflag As Integer, _
   ByRef ierr As Integer, _
   <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln1 As Double)
    End Sub

    ''' <summary>
    ''' Solves for molar density d in mol/L from temperature t in kelvin and pressure p in kPa for
    ''' composition x. The integers j and i are option flags for the solve. ierr and herr report
    ''' failure, and ln is the herr length.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TPRHOdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TPRHOdll(ByRef t As Double, ByRef p As Double, ByRef x As Double, _
    ByRef j As Integer, ByRef i As Integer, ByRef d As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Double)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Subroutine to calculate (d,e,h,s,cv,cp,and w) for 
    '   given values of (t,p,&x).
    '   general form - suffixes added for various constant values
    '   of others. To find value of props for given t & p , use:
    '   value=props(i,val1,val2,val3)    i=1,2,...,11
    '   t=value(1),p=value(2),d=value(3),e=value(4),h=value(5)
    '   s=value(6),cv=value(7),cp=value(8),w=value(9),hjt=value(10)
    <DllImport("REFPROP.DLL", EntryPoint:="THERM2dll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub THERM2dll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, ByRef z As Double, ByRef hjt As Double, ByRef aH As Double, ByRef g As Double, ByRef kappa As Double, ByRef beta As Double, ByRef dPdD As Double, ByRef d2PdD2 As Double, ByRef dPdT As Double, ByRef dDdT As Double, ByRef dDdP As Double, ByRef spare1 As Double, ByRef spare2 As Double, ByRef spare3 As Double, ByRef spare4 As Double)
    End Sub

    ''' <summary>
    ''' Returns the derived quantities named in its argument list at (t, d, x). There is no ierr or
    ''' herr, so a bad input state shows up only as unusual output values.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="THERM3dll", SetLastError:=True, _
         CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub THERM3dll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef kappa As Double, ByRef beta As Double, ByRef isenk As Double, ByRef kt As Double, ByRef betas As Double, ByRef bs As Double, ByRef kkt As Double, ByRef thrott As Double, ByRef pi As Double, ByRef spht As Double)
    End Sub


    ''' <summary>
    ''' The single-phase property call used by ThermalQuantity and the transport functions. Given
    ''' kelvin, molar density and composition, it returns pressure in kPa, molar e, h, s, cv and cp,
    ''' the speed of sound w and hjt. It reports no error, so callers must pass a t and d that an
    ''' earlier saturation or flash call has already fixed.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="THERMdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub THERMdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
    ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, _
    ByRef cp As Double, ByRef w As Double, ByRef hjt As Double)

    End Sub
    ''' <summary>
    ''' Same inputs and first outputs as THERMdll, with Helmholtz energy a and Gibbs energy g in
    ''' place of hjt.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="THERM0dll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub THERM0dll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
        ByRef p As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double _
        , ByRef w As Double, ByRef a As Double, ByRef g As Double)
    End Sub
    ''' <summary>
    ''' Molar entropy s at (t, d, x). There is no error output, so the density must already belong
    ''' to a valid state.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="ENTROdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub ENTROdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef s As Double)
    End Sub
    ''' <summary>
    ''' Molar enthalpy in J/mol at (t, d, x). SaturationEnthalpy and SaturationEnthalpy_Pressure
    ''' call it with the saturated liquid or vapor density from SATTdll or SATPdll, then divide by
    ''' the molar mass to get kJ/kg.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="ENTHALdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub ENTHALdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef h As Double)
    End Sub
    ''' <summary>
    ''' Molar cv and cp at (t, d, x), both per mole, with no error output.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="CVCPdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub CVCPdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
       ByRef cv As Double, ByRef cp As Double)
    End Sub
    ''' <summary>
    ''' Pressure in kPa from temperature, molar density and composition.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="PRESSdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PRESSdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef p As Double)
    End Sub
    ''' <summary>
    ''' Helmholtz energy a and Gibbs energy g on a molar basis at (t, d, x).
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="AGdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub AGdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
      ByRef a As Double, ByRef g As Double)
    End Sub
    '
    '   Subroutines to give derivatives of properties used for 
    '   speed of sound and linearized property derivatives
    '
    <DllImport("REFPROP.DLL", EntryPoint:="DPDDdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DPDDdll(ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dPdD As Double)
    End Sub
    ''' <summary>
    ''' Second derivative of pressure with respect to density at constant temperature, at (t, rho,
    ''' x).
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DPDD2dll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DPDD2dll(ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef d2PdD2 As Double)
    End Sub
    ''' <summary>
    ''' Derivative of pressure with respect to temperature at constant density.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DPDTdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DPDTdll(ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dPdT As Double)
    End Sub
    ''' <summary>
    ''' Derivative of density with respect to pressure at constant temperature.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DDDPdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DDDPdll(ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dDdP As Double)
    End Sub
    ''' <summary>
    ''' Derivative of density with respect to temperature at constant pressure.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DDDTdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DDDTdll(ByRef t As Double, ByRef rho As Double, ByRef x As Double, ByRef dDdT As Double)
    End Sub
    ''' <summary>
    ''' Six enthalpy partial derivatives at (t, rho, x). The letter after the underscore names the
    ''' property held constant: dHdT_P is dH/dT at constant pressure, and dHdP_D is dH/dP at
    ''' constant density.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DHD1dll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DHD1dll(ByRef t As Double, ByRef rho As Double, ByRef x As Double, _
     ByRef dHdT_D As Double, ByRef dHdT_P As Double, ByRef dHdD_T As Double, ByRef dHdD_P As Double, ByRef dHdP_T As Double, _
     ByRef dHdP_D As Double)
    End Sub

    '   Subroutine to calculate saturation properties when the
    '   temperature is input.
    <DllImport("REFPROP.DLL", EntryPoint:="SATTdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SATTdll(ByRef t As Double, ByRef x As Double, ByRef i As Integer, _
    ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to calculate saturation properties when the
    '   (p) is input.  Copy of SATT but with p input instead of t.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="SATPdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SATPdll(ByRef p As Double, ByRef x As Double, ByRef i As Integer, _
    ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to calculate the saturation values when the 
    '   vapor density is specified.  Step is taken in the temperature
    '   as an inner step so this may be somewhat slower than those
    '   programs calculating based on (t) or (p).
    '
    <DllImport("REFPROP.DLL", EntryPoint:="SATDdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SATDdll(ByRef d As Double, ByRef x As Double, ByRef kph As Integer, _
    ByRef kr As Integer, ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to calculate the saturation temperature when the 
    '   enthalpy and composition are specified.  the saturation temp
    '   & pressure are output, assuming (hkg) is a hybrid enthalpy 
    '   of both coexisting phases.
    '
    '   Because there may be multiple solns, nroot. If nroot=1 then
    '   found only one soln, if nroot=2 then 2 solns found.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="SATHdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SATHdll(ByRef h As Double, ByRef x As Double, ByRef kph As Integer, _
    ByRef nroot As Integer, ByRef k1 As Integer, ByRef t1 As Double, ByRef p1 As Double, _
    ByRef d1 As Double, ByRef k2 As Integer, ByRef t2 As Double, ByRef p2 As Double, _
    ByRef d2 As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to calculate the saturation temperature when the
    '   internal energy and composition are specified.
    '
    '   Because there may be multiple solns, nroot. If nroot=1 then
    '   found only one soln, if nroot=2 then 2 solns found.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="SATEdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SATEdll(ByRef e As Double, ByRef x As Double, ByRef kph As Integer, _
    ByRef nroot As Integer, ByRef k1 As Integer, ByRef t1 As Double, ByRef p1 As Double, _
    ByRef d1 As Double, ByRef k2 As Integer, ByRef t2 As Double, ByRef p2 As Double, _
    ByRef d2 As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to calculate the saturation temperature when the 
    '   entropy and composition are specified.
    '
    '   Because there may be multiple solns, nroot is output. 
    '   nroot=1 indicates one root, 2=two roots, 3=three roots.
    '   (k1,t1,p1,d1) are the first root, (k2,t2,p2,d2) the second
    '   and (k3,t3,p3,d3) the third.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="SATSdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SATSdll(ByRef s As Double, ByRef x As Double, ByRef kph As Integer, _
    ByRef nroot As Integer, ByRef k1 As Integer, ByRef t1 As Double, ByRef p1 As Double, _
    ByRef d1 As Double, ByRef k2 As Integer, ByRef t2 As Double, ByRef p2 As Double, _
    ByRef d2 As Double, ByRef k3 As Integer, ByRef t3 As Double, ByRef p3 As Double, _
    ByRef d3 As Double, _
    ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to return the Cv along the saturation curve.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="CV2PKdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub CV2PKdll(ByRef icomp As Integer, ByRef t As Double, ByRef rho As Double, _
 ByRef cv2p As Double, ByRef csat As Double, ByRef ierr As Integer, _
 <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Subroutine to return the speed of sound and dp/dt
    '   at saturation.
    '   kpH - 1 for temp input as saturation point
    '       - 2 for press input as saturation point
    <DllImport("REFPROP.DLL", EntryPoint:="CSATKdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub CSATKdll(ByRef icomp As Integer, ByRef t As Double, _
  ByRef kph As Integer, ByRef p As Double, ByRef rho As Double, _
  ByRef csat As Double, ByRef ierr As Integer, _
  <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Like CSATKdll for the single component icomp, with the extra output dpdtsat, the slope of
    ''' pressure against temperature along saturation. kph chooses whether t or p is the saturation
    ''' input.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DPTSATKdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DPTSATKdll(ByRef icomp As Integer, ByRef t As Double, _
  ByRef kph As Integer, ByRef p As Double, ByRef rho As Double, _
  ByRef csat As Double, ByRef dpdtsat As Double, ByRef ierr As Integer, _
  <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    ' Subroutines to do flashes at specified (t,p), (d,p), (h,p), etc.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="TPFLSHdll", SetLastError:=True, _
       CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TPFLSHdll(ByRef t As Double, ByRef p As Double, ByRef x As Double, _
    ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, _
    ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, _
    ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Temperature–density flash. It fills pressure, the coexisting densities Dl and Dv, the phase
    ''' compositions xliq and xvap, the quality q and the caloric properties. ierr is nonzero on
    ''' failure.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TDFLSHdll", SetLastError:=True, _
       CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TDFLSHdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
    ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, _
    ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, _
    ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Pressure–density flash with the same outputs as TDFLSHdll, solving for temperature instead
    ''' of pressure.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="PDFLSHdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PDFLSHdll(ByRef p As Double, ByRef d As Double, ByRef x As Double, _
    ByRef t As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, _
    ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, _
    ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Pressure–enthalpy flash used by T_pe, SpecificHeat, ActualCompressorDischargeTemp and
    ''' Quality. Pressure in kPa and enthalpy in J/mol go in; temperature in kelvin, density, the
    ''' phase split, quality q and the remaining properties come out. ierr is 0 on success.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="PHFLSHdll", SetLastError:=True, _
       CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PHFLSHdll(ByRef p As Double, ByRef h As Double, ByRef x As Double, _
    ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, _
    ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Pressure–entropy flash used by T_ps. Entropy must be molar, in J/mol-K, so callers multiply
    ''' a per-mass value by the molar mass first.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="PSFLSHdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PSFLSHdll(ByRef p As Double, ByRef s As Double, ByRef x As Double, _
    ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double _
    , ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Pressure–internal-energy flash, returning the same set of state outputs as PHFLSHdll.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="PEFLSHdll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PEFLSHdll(ByRef p As Double, ByRef e As Double, ByRef x As Double, _
   ByRef t As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
   ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, _
   ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
   ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Temperature–enthalpy flash. The integer i selects which root to return, because a given
    ''' temperature and enthalpy can match more than one state.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="THFLSHdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub THFLSHdll(ByRef t As Double, ByRef h As Double, ByRef x As Double, _
    ByRef i As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, _
    ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Temperature–entropy flash used by CalcEnthalpy_Entropy, which passes 1 as the root selector
    ''' i. It returns pressure, density, the phase split, quality and h, e, cv, cp and w.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TSFLSHdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TSFLSHdll(ByRef t As Double, ByRef s As Double, ByRef x As Double, _
    ByRef i As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, ByRef h As Double, _
    ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Temperature–internal-energy flash, with a root selector i like THFLSHdll.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="TEFLSHdll", SetLastError:=True, _
        CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TEFLSHdll(ByRef t As Double, ByRef e As Double, ByRef x As Double, _
        ByRef i As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, _
        ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, _
        ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, _
        ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Density–enthalpy flash, solving for temperature and pressure with the usual phase outputs.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DHFLSHdll", SetLastError:=True, _
        CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DHFLSHdll(ByRef d As Double, ByRef h As Double, ByRef x As Double, _
        ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
        ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, _
        ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
        ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Density–entropy flash, solving for temperature and pressure.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DSFLSHdll", SetLastError:=True, _
               CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DSFLSHdll(ByRef d As Double, ByRef s As Double, ByRef x As Double, _
            ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
            ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, _
            ByRef h As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
            ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Density–internal-energy flash, solving for temperature and pressure.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DEFLSHdll", SetLastError:=True, _
            CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DEFLSHdll(ByRef d As Double, ByRef e As Double, ByRef x As Double, _
         ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
         ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, _
         ByRef s As Double, ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
         ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '   Subroutine to solve for an isentrope (hs-flash)
    <DllImport("REFPROP.DLL", EntryPoint:="HSFLSHdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub HSFLSHdll(ByRef h As Double, ByRef s As Double, ByRef z As Double, _
    ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef e As Double, _
    ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Internal-energy–entropy flash. Like HSFLSHdll, it takes the composition as z and solves for
    ''' temperature, pressure and density.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="ESFLSHdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub ESFLSHdll(ByRef e As Double, ByRef s As Double, ByRef z As Double, _
    ByRef t As Double, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef h As Double, _
    ByRef cv As Double, ByRef cp As Double, ByRef w As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    <DllImport("REFPROP.DLL", EntryPoint:="CCRITdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub CCRITdll(ByRef t As Double, ByRef p As Double, _
ByRef v As Double, ByRef x As Double, ByRef cs As Double, ByRef ts As Double, ByRef Ds As Double, _
ByRef ps As Double, ByRef ws As Double, ByRef ierr As Integer, _
 <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Returns f from temperature, density, pressure and composition. There are no error arguments.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="FPVdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub FPVdll(ByRef t As Double, ByRef d As Double, ByRef p As Double, ByRef x As Double, ByRef f As Double)
    End Sub
    '
    '   Subroutine to do a tq-flash for given temperature & q.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="TQFLSHdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TQFLSHdll(ByRef t As Double, ByRef q As Double, ByRef x As Double, _
 ByRef kq As Integer, ByRef p As Double, ByRef d As Double, ByRef Dl As Double, ByRef Dv As Double, ByRef xliq As Double, _
    ByRef xvap As Double, ByRef e As Double, ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, _
    ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
     ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Pressure–quality flash. It gives the saturation temperature and phase data at a chosen
    ''' quality q, and kq states how q is expressed.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="PQFLSHdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PQFLSHdll(ByRef p As Double, ByRef q As Double, ByRef x As Double, _
     ByRef kq As Integer, ByRef t As Double, ByRef d As Double, ByRef Dl As Double, _
     ByRef Dv As Double, ByRef xliq As Double, ByRef xvap As Double, ByRef e As Double, _
     ByRef h As Double, ByRef s As Double, ByRef cv As Double, ByRef cp As Double, _
     ByRef w As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to calculate density or temperature for a given
    '   value of pressure and enthalpy, entropy, internal energy, of
    '   specific volume.
    '
    '   infinite number of roots, therefore, input 
    '   a value for t (ab='t') or d (ab='d') and solve for
    '   other value. (indicates which value is input)
    '
    <DllImport("REFPROP.DLL", EntryPoint:="ABFL1dll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub ABFL1dll(ByRef a As Double, ByRef b As Double, ByRef x As Double, _
        ByRef i As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef ab As String, ByRef dmin As Double, _
        ByRef dmax As Double, ByRef t As Double, ByRef p As Double, ByRef d As Double, _
        ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer)
    End Sub
    '
    '
    '   Subroutine to solve for temperature,density,vapor composition,
    '   and liquid composition for given pressure&enthalpy or entropy.
    '   (given along with overall composition)
    '
    <DllImport("REFPROP.DLL", EntryPoint:="ABFL2dll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub ABFL2dll(ByRef a As Double, ByRef b As Double, ByRef x As Double, _
        ByRef kq As Integer, ByRef ksat As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef ab As String, _
        ByRef tbub As Double, ByRef tdew As Double, ByRef pbub As Double, ByRef pdew As Double, _
        ByRef Dlbub As Double, ByRef Dvdew As Double, ByRef ybub As Double, ByRef xdew As Double, _
         ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
         ByRef p18 As Double, ByRef y As Double, ByRef q As Double, ByRef ierr As Integer, _
         <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer, ByRef ln2 As Integer)

    End Sub
    '
    '   Subroutine to calculate temperature and pressure for given d and b.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="DBFL2dll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DBFL2dll(ByRef d As Double, ByRef b As Double, ByRef x As Double, _
    ByRef i As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef ab As String, _
    ByRef t As Double, ByRef p As Double, ByRef Dl As Double, ByRef Dv As Double, _
    ByRef xliq As Double, ByRef xvap As Double, ByRef q As Double, ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer, ByRef ln2 As Integer)
    End Sub
    '
    '   Subroutine to locate the conditions for the critical point.
    '   This is used for mixtures.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="CRITPdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub CRITPdll(ByRef x As Double, ByRef tc As Double, ByRef pc As Double, ByRef dc As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '
    '   Subroutine to return second and third virial coefficients.
    '   temperature in kelvin, composition (x), b & c same units as r*T.   
    '
    <DllImport("REFPROP.DLL", EntryPoint:="VIRBdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub VIRBdll(ByRef t As Double, ByRef x As Double, ByRef b As Double)
    End Sub
    ' Subroutine to calculate dB/dt.  Could just be numerical, but 
    ' in real world there may be analytical contributions modeled. 
    <DllImport("REFPROP.DLL", EntryPoint:="DBDTdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DBDTdll(ByRef t As Double, ByRef x As Double, ByRef dbt As Double)
    End Sub
    ''' <summary>
    ''' Third virial coefficient c at temperature t for composition x, in the same style as VIRBdll.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="VIRCdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub VIRCdll(ByRef t As Double, ByRef x As Double, ByRef c As Double)
    End Sub
    '   Subroutine to calculate the transport properties given t&d.
    <DllImport("REFPROP.DLL", EntryPoint:="TRNPRPdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub TRNPRPdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
    ByRef eta As Double, ByRef tcx As Double, ByRef ierr As Integer, _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Fugacity at (t, d, x). f is the first element of a caller-supplied array with one entry per
    ''' component.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="FGCTYdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub FGCTYdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef f As Double)
    End Sub
    ''' <summary>
    ''' Dielectric constant de at (t, d, x), with no error output.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="DIELECdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub DIELECdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, ByRef de As Double)
    End Sub

    ''' <summary>
    ''' Surface tension from temperature, liquid density and composition. SurfaceTension passes
    ''' xliq(1) when q lies in 0..1 and x(1) otherwise, and reads sigma in N/m.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SURFTdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SURFTdll(ByRef t As Double, ByRef d As Double, ByRef x As Double, _
                               ByRef sigma As Double, ByRef ierr As Integer, _
                               <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
                               ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Surface tension from both coexisting densities and both phase compositions, for when the
    ''' liquid and vapor states are already known.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SURTENdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SURTENdll(ByRef t As Double, ByRef rhol As Double, ByRef rhov As Double, ByRef xl As Double, ByRef xv As Double, _
    ByRef sigma As Double, ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln As Integer)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Subroutines to return the melting and sublimation lines
    '   for given t & return p=0 if outside of the range.
    '   routine works for nc=1 or for nc>1.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="MELTTdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub MELTTdll(ByRef t As Double, ByRef x As Double, ByRef p As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Melting pressure of water at temperature t. It returns two pressures, p1 and p2, and has no
    ''' error arguments.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="MLTH2Odll", SetLastError:=True, _
       CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub MLTH2Odll(ByRef t As Double, ByRef p1 As Double, ByRef p2 As Double)
    End Sub
    ''' <summary>
    ''' Melting temperature for a given pressure and composition, with ierr and herr on failure.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="MELTPdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub MELTPdll(ByRef p As Double, ByRef x As Double, ByRef t As Double, _
 ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
 ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Sublimation pressure at temperature t. The comment above notes the p=0 result outside the
    ''' range.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SUBLTdll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SUBLTdll(ByRef t As Double, ByRef x As Double, ByRef p As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Sublimation temperature for a given pressure, the inverse of SUBLTdll.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="SUBLPdll", SetLastError:=True, _
 CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SUBLPdll(ByRef p As Double, ByRef x As Double, ByRef t As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln As Integer)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Subroutine to calculate the molar mass of a mixture.
    <DllImport("REFPROP.DLL", EntryPoint:="WMOLdll", SetLastError:=True, _
  CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Shared Sub WMOLdll(ByRef x As Double, ByRef wm As Double)
    End Sub
    ''' <summary> Subroutine to convert mole fractions to weight fractions.
    ''' x(i) = input composition in mole fractions
    ''' xkg(i) = output composition in mass fractions
    ''' wmix = molar mass of mixture (g/mol)
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="XMASSdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)>
    Public Shared Sub XMASSdll(ByRef xmol As Double, ByRef xkg As Double, ByRef wmix As Double)
    End Sub
    '   Subroutine to convert weight fractions to mole fractions.
    <DllImport("REFPROP.DLL", EntryPoint:="XMOLEdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub XMOLEdll(ByRef xkg As Double, ByRef xmol As Double, ByRef wmix As Double)
    End Sub
    '   Subroutine to convert between mass to mole fractions for qualities
    <DllImport("REFPROP.DLL", EntryPoint:="QMASSdll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub QMASSdll(ByRef qmol As Double, _
    ByRef xl As Double, ByRef xv As Double, _
    ByRef qkg As Double, _
    ByRef xlkg As Double, ByRef xvkg As Double, _
    ByRef wliq As Double, ByRef wvap As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln As Integer)
    End Sub
    ''' <summary>
    ''' Inverse of QMASSdll. It turns a mass-based quality and mass-based phase compositions into
    ''' molar ones and also returns the molar masses of both phases.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="QMOLEdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub QMOLEdll(ByRef qkg As Double, _
    ByRef xlkg As Double, ByRef xvkg As Double, _
    ByRef qmol As Double, _
    ByRef xl As Double, ByRef xv As Double, _
    ByRef wliq As Double, ByRef wvap As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln As Integer)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Subroutine returning general information about all components
    '   in REFPROP.
    <DllImport("REFPROP.DLL", EntryPoint:="INFOdll", SetLastError:=True, _
     CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub INFOdll(ByRef icomp As Integer, _
     ByRef wmm As Double, ByRef ttrp As Double, ByRef tnbpt As Double, ByRef tc As Double, _
     ByRef pc As Double, ByRef dc As Double, ByRef Zc As Double, _
     ByRef acf As Double, ByRef dip As Double, ByRef Rgas As Double)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Subroutine to generate a flag as to whether the state 
    '   point is in the single phase region or not.
    '
    <DllImport("REFPROP.DLL", EntryPoint:="LIMITXdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub LIMITXdll( _
     <MarshalAs(UnmanagedType.VBByRefStr)> ByRef htyp As String, _
       ByRef t As Double, ByRef d As Double, ByRef p As Double, _
       ByRef x As Double, ByRef tmin As Double, ByRef tmax As Double, _
       ByRef dmax As Double, ByRef pmax As Double, ByRef ierr As Integer, _
       <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
       ByRef ln1 As Integer, ByRef ln2 As Integer)
    End Sub
    '
    '   Subroutine to generate a flag as to whether the state 
    '   point is in the single phase region or not.
    '
    '   LIMITX is not recommended for general user applications. Use LIMITK instead.
    <DllImport("REFPROP.DLL", EntryPoint:="LIMITKdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub LIMITKdll( _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef htyp As String, _
    ByRef icomp As Integer, ByRef t As Double, ByRef d As Double, ByRef p As Double, _
    ByRef tmin As Double, ByRef tmax As Double, ByRef dmax As Double, ByRef pmax As Double, _
    ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer)
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    <DllImport("REFPROP.DLL", EntryPoint:="SETKTVdll", SetLastError:=True, _
      CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SETKTVdll(ByRef icomp As Integer, ByRef jcomp As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmodij As String, ByRef fij As Double, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfmix As String, ByRef ierr As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer)
    End Sub
    ''' <summary>
    ''' Reads back the mixing model hmodij and the interaction parameters fij for the component pair
    ''' (icomp, jcomp). The five ln values are the lengths of the five string arguments, in the
    ''' order they appear.
    ''' </summary>
    <DllImport("REFPROP.DLL", EntryPoint:="GETKTVdll", SetLastError:=True, _
       CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub GETKTVdll(ByRef icomp As Integer, ByRef jcomp As Integer, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmodij As String, ByRef fij As Double, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfmix As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfij As String, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hbinp As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmxrul As String, _
    ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer, ByRef ln4 As Integer, ByRef ln5 As Integer)
    End Sub
    ''' <summary>SUBROUTINE = GETFIJdll (hmodij, fij, hfij, hmxrul)
    ''' Returns THE mixing rule and unlike interactive parameter for
    ''' A pair OF components previously set Using SETKTVdll
    ''' </summary>
    ''' <param name="hmodij"> Mixing Rule</param>
    ''' <param name="fij">Unlike Interation parameter</param>
    ''' <param name="hfij"> Not Used</param>
    ''' <param name="hmxrul">Not Used</param>
    ''' <remarks></remarks>

    <DllImport("REFPROP.DLL", EntryPoint:="GETFIJdll", SetLastError:=True, _
   CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub GETFIJdll(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmodij As String, ByRef fij As Double, _
    <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hfij As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef hmxrul As String, _
   ByRef ln1 As Integer, ByRef ln2 As Integer, ByRef ln3 As Integer)
    End Sub
    ''' <summary> Sets an alternative default equation of state.</summary>
    ''' <param name="i">set default_eos=i</param>
    ''' <remarks>works for pure, binary and multi-component systems</remarks>
    <DllImport("REFPROP.DLL", EntryPoint:="PREOSdll", SetLastError:=True, _
    CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub PREOSdll(ByRef i As Integer)
    End Sub

    ''' <summary> Specifies use of AGA 8 equation of state. Variable corresponding to
    ''' Zcpmix (compressibility at critical point of the mixture) and omega_mix(acentric factor for the mixture)
    ''' In AGA 8 are internally computed and stored.
    ''' </summary>
    ''' <remarks>Must be called by the user when using the AGA 8 equation of state.
    ''' </remarks>
    <DllImport("REFPROP.DLL", EntryPoint:="SETAGAdll", SetLastError:=True, _
  CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Sub SETAGAdll(ByRef ierr As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef herr As String, _
    ByRef ln1 As Integer)
    End Sub

#End Region ' REFPROP API Calls

#Region "REFPROP Module"
    ''' <summary>
    ''' Application base folder. The two paths below append subfolder names directly, so file names
    ''' can be concatenated straight onto them.
    ''' </summary>
    Public test As String = System.AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' InitializeRefProp and Refrigerant build every fluid file path and the hmx.bnc path from this
    ''' value. The fluid files must therefore sit in a "fluids" folder beside the application.
    ''' </summary>
    Public FluidsDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory & "fluids\"
    ''' <summary>
    ''' Refrigerant stores a .mix path under this folder in hmxnme for blends. InitializeRefProp
    ''' loads blends from the component list in hfld instead.
    ''' </summary>
    Public MixturesDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory & "mixtures\"


    ''' <summary>
    ''' Selects the unit system for CalculateLiquidTemp, which maps English to "E" and any other
    ''' value to "S".
    ''' </summary>
    Public Enum EnumUnit
        English = 1 ' Enumeration for English unit categories
        SI = 2
    End Enum

    ''' <summary>
    ''' Shared, so setting Unit through one instance changes it for every instance in the
    ''' application domain. Its default value is 0, which is neither English nor SI.
    ''' </summary>
    Private Shared _enumUnit As EnumUnit

    ''' <summary>
    ''' Celsius-to-kelvin offset: 25 C + 273.15 = 298.15 K.
    ''' </summary>
    Public Const CtoK As Double = 273.15
    ''' <summary>
    ''' Fahrenheit-to-Rankine offset: 32 F + 459.67 = 491.67 R.
    ''' </summary>
    Public Const FtoR As Double = 459.67
    ''' <summary>
    ''' Size of one Rankine degree in kelvin, 5/9. CalcEnthalpy_Entropy divides by a literal of the
    ''' same size to move an entropy from per-Rankine to per-kelvin.
    ''' </summary>
    Public Const RtoK As Double = 0.5555555555555556
    ''' <summary>
    ''' Seconds per hour.
    ''' </summary>
    Public Const HtoS As Integer = 3600
    ''' <summary>
    ''' One standard atmosphere in MPa.
    ''' </summary>
    Public Const ATMtoMPa As Double = 0.101325
    ''' <summary>
    ''' One bar in MPa. Dividing ABSPrtoGaugePrinSI by this gives the atmospheric offset in bar:
    ''' 0.101325 / 0.1 = 1.01325 bar.
    ''' </summary>
    Public Const BARtoMPA As Double = 0.1
    ''' <summary>
    ''' Standard gravity, so one kilogram-force is 9.80665 N.
    ''' </summary>
    Public Const KGFtoN As Double = 9.806650000000001
    Public Const INtoM As Double = 0.0254
    ''' <summary>
    ''' Twelve times INtoM: 12 × 0.0254 = 0.3048 m, stored with floating-point rounding in the last
    ''' digits.
    ''' </summary>
    Public Const FTtoM As Double = 0.30479999999999996
    ''' <summary>
    ''' Kilograms per pound mass. LBFtoN below is this value times KGFtoN: 0.45359237 × 9.80665 =
    ''' 4.44822 N.
    ''' </summary>
    Public Const LBMtoKG As Double = 0.45359237
    ''' <summary>
    ''' Joules per calorie.
    ''' </summary>
    Public Const CALtoJ As Double = 4.184
    ''' <summary>
    ''' One mmHg in MPa, the atmosphere in ATMtoMPa divided by 760: 0.101325 / 760 = 0.000133322
    ''' MPa.
    ''' </summary>
    Public Const MMHGtoMPA As Double = 0.00013332236842105263
    Public Const INH2OtoMPA As Double = 0.000249082
    Public Const BTUtoKJ As Double = 1.0543502644888891
    ''' <summary>
    ''' Newtons per pound force, LBMtoKG times KGFtoN.
    ''' </summary>
    Public Const LBFtoN As Double = 4.4482216152605005
    ''' <summary>
    ''' Cubic metres per cubic inch, 0.0254³ = 1.6387064e-5.
    ''' </summary>
    Public Const IN3toM3 As Double = 0.000016387064
    ''' <summary>
    ''' Cubic metres per cubic foot, 0.3048³ = 0.0283168.
    ''' </summary>
    Public Const FT3toM3 As Double = 0.02831684659199999
    ''' <summary>
    ''' Cubic metres per gallon: 231 cubic inches × 1.6387064e-5 = 0.003785412.
    ''' </summary>
    Public Const GALLONtoM3 As Double = 0.0037854117839999997
    ''' <summary>
    ''' One psi in MPa, LBFtoN over INtoM squared: 4.44822 N / 0.00064516 m² = 6894.76 Pa =
    ''' 0.00689476 MPa.
    ''' </summary>
    Public Const PSIAtoMPA As Double = 0.0068947572931683625
    ''' <summary>
    ''' Joules per foot-pound force: 4.44822 × 0.3048 = 1.35582.
    ''' </summary>
    Public Const FTLBFtoJ As Double = 1.3558179483314003
    ''' <summary>
    ''' Watts per horsepower, 550 ft-lbf/s: 550 × 1.35582 = 745.70.
    ''' </summary>
    Public Const HPtoW As Double = 745.6998715822701
    ''' <summary>
    ''' BTUtoKJ times 1000, expressed per second as watts.
    ''' </summary>
    Public Const BTUtoW As Double = 1054.350264488889
    ''' <summary>
    ''' LBFtoN divided by FTtoM: 4.44822 / 0.3048 = 14.5939.
    ''' </summary>
    Public Const LBFTtoNM As Double = 14.59390293720637

    ' Offsets between absolute and gauge pressure
    Public Const ABSPrtoGaugePrinEng As Double = 14.7
    ''' <summary>
    ''' SI atmospheric offset in MPa. Bar-based methods divide it by BARtoMPA to get 1.01325 bar,
    ''' while Quality adds it to an MPa input and RefrigerantLimits subtracts it from an MPa result.
    ''' </summary>
    Public Const ABSPrtoGaugePrinSI As Double = 0.101325
#End Region ' REFPROP Module
    ''' <summary>
    ''' Maximum number of components in a mixture.
    ''' </summary>
    Public Const maxcomps As Integer = 20

    ' Composition arrays.
    Public x(maxcomps) As Double
    ''' <summary>
    ''' Mass fractions written by XMASSdll in CriticalRefrigerantProperties, which reports the first
    ''' three.
    ''' </summary>
    Public xmm(maxcomps) As Double
    ''' <summary>
    ''' Liquid-phase composition written by saturation and flash calls. SurfaceTension hands it to
    ''' SURFTdll when q lies in 0..1.
    ''' </summary>
    Public xliq(maxcomps) As Double
    ''' <summary>
    ''' Vapor-phase composition written by the same saturation and flash calls as xliq.
    ''' </summary>
    Public xvap(maxcomps) As Double
    Public xv(maxcomps) As Double
    Public rhov As Double
    Public hv As Double

    ' Flags used in REFPROP subroutines
    Public kq As Integer
    Public kr As Integer
    Public nroot As Integer
    Public ix As Integer ' reference state flag (ixflag)

    ''' <summary>
    ''' Backing store for herr, the message text the DLL routines write back.
    ''' </summary>
    Private strherr As String
    Private strhfmix As String
    Private strhrf As String
    Private strhtype As String
    Private strhmix As String
    Private strhcomp As String
    Private strhfld As String
    Private strhmxnme As String
    ''' <summary>
    ''' Component count. Refrigerant sets it to 1 for a pure fluid and to 2, 3 or 4 for the blends
    ''' it knows, and SETUPdll reads it.
    ''' </summary>
    Private intnc As Integer
    Private intnc3 As Integer
    Private intphase As Integer

    ' Variables used in REFPROP subroutines
    Private dblt As Double
    ''' <summary>
    ''' Pressure in kPa, the unit REFPROP works in, whatever unit the caller used.
    ''' </summary>
    Private dblp As Double
    ''' <summary>
    ''' Molar density in mol/L, except after SuperHeatVolume, which multiplies it by wm and leaves
    ''' kg/m3 here.
    ''' </summary>
    Private dbld As Double
    ''' <summary>
    ''' Saturated liquid molar density in mol/L, set by SATTdll, SATPdll and the flash calls.
    ''' </summary>
    Private dblDl As Double
    ''' <summary>
    ''' Saturated vapor molar density in mol/L. SuperHeatEntropy and SuperHeatEnthalpy multiply it
    ''' by wm, leaving kg/m3 in this field.
    ''' </summary>
    Private dblDv As Double
    ''' <summary>
    ''' Vapor quality. The transport functions treat a value strictly between 0.000001 and 0.999999
    ''' as two-phase and return "NA".
    ''' </summary>
    Private dblq As Double
    ''' <summary>
    ''' Molar mass in g/mol. Dividing J/mol by it gives kJ/kg. RefrigerantInformation overwrites it
    ''' with one component's molar mass.
    ''' </summary>
    Private dblwm As Double
    Private dble As Double
    Private dblh As Double
    Private dbls As Double
    Private dblcv As Double
    Private dblcp As Double
    ''' <summary>
    ''' Error code held as Double. It reaches the Integer ierr parameters of the DLL through the
    ''' ierr property, with conversion on the way in and out.
    ''' </summary>
    Private dblierr As Double
    Private dblhjt As Double
    Private dblw As Double ' w is the speed of sound.
    ''' <summary>
    ''' Reference enthalpy in kJ/kg that SuperHeatEnthalpy adds. InitializeRefProp zeroes it before
    ''' SETREFdll.
    ''' </summary>
    Private dblhRef As Double
    Private dblsRef As Double
    Private dblTref As Double
    Private dblpref As Double
    ''' <summary>
    ''' Molar cp in J/mol-K from THERMdll or a flash. ThermalDiffusivity and PrandtlNumber use it.
    ''' </summary>
    Private dblcpcalc As Double
    ''' <summary>
    ''' Molar cv in J/mol-K from the same calls that set cpcalc.
    ''' </summary>
    Private dblcvcalc As Double
    ''' <summary>
    ''' Viscosity from TRNPRPdll in micropascal-seconds. Viscosity, KinematicViscosity and
    ''' PrandtlNumber use it.
    ''' </summary>
    Private dbleta As Double
    ''' <summary>
    ''' Thermal conductivity from TRNPRPdll in W/m-K. ThermalConductivity, ThermalDiffusivity and
    ''' PrandtlNumber use it.
    ''' </summary>
    Private dbltcx As Double
    ''' <summary>
    ''' Surface tension from SURFTdll in N/m.
    ''' </summary>
    Private dblsigma As Double
    Private dblde As Double
    ''' <summary>
    ''' Error slot for TRNPRPdll and SURFTdll, kept apart from ierr so those calls do not change it.
    ''' </summary>
    Private dblierr2 As Double
    Private dblherr2 As Double
    <VBFixedString(10000)> Private hfld1 As Char

    ''' <summary>
    ''' Backing store for BubblePointTemp, in the caller's F or C.
    ''' </summary>
    Private dblBubblePointTemp As Double

#Region "Public Properties"
    ''' <summary>
    ''' Passing this property, or any other here, ByRef to a DLL declaration makes VB copy the value
    ''' into a temporary, make the call, and then write the result back through Set. That is how DLL
    ''' outputs reach the backing fields.
    ''' </summary>
    Public Property herr() As String
        Get
            Return strherr
        End Get
        Set(ByVal Value As String)
            strherr = Value
        End Set
    End Property
    Public Property hfmix() As String
        Get
            Return strhfmix
        End Get
        Set(ByVal Value As String)
            strhfmix = Value
        End Set
    End Property
    Public Property hrf() As String
        Get
            Return strhrf
        End Get
        Set(ByVal Value As String)
            strhrf = Value
        End Set
    End Property
    Public Property htype() As String
        Get
            Return strhtype
        End Get
        Set(ByVal Value As String)
            strhtype = Value
        End Set
    End Property
    Public Property hmix() As String
        Get
            Return strhmix
        End Get
        Set(ByVal Value As String)
            strhmix = Value
        End Set
    End Property
    Public Property hcomp() As String
        Get
            Return strhcomp
        End Get
        Set(ByVal Value As String)
            strhcomp = Value
        End Set
    End Property
    Public Property hfld() As String
        Get
            Return strhfld
        End Get
        Set(ByVal Value As String)
            strhfld = Value
        End Set
    End Property
    Public Property hmxnme() As String
        Get
            Return strhmxnme
        End Get
        Set(ByVal Value As String)
            strhmxnme = Value
        End Set
    End Property
    ''' <summary>
    ''' Refrigerant sets this before InitializeRefProp passes it to SETUPdll, which reads it as the
    ''' number of components named in hfld.
    ''' </summary>
    Public Property nc() As Integer
        Get
            Return intnc
        End Get
        Set(ByVal Value As Integer)
            intnc = Value
        End Set
    End Property
    Public Property nc3() As Integer
        Get
            Return intnc3
        End Get
        Set(ByVal Value As Integer)
            intnc3 = Value
        End Set
    End Property
    ''' <summary>
    ''' Kelvin inside this class. A caller reading it gets kelvin, not the F or C it passed in.
    ''' </summary>
    Public Property t() As Double
        Get
            Return dblt
        End Get
        Set(ByVal Value As Double)
            dblt = Value
        End Set
    End Property
    ''' <summary>
    ''' kPa, even when the caller supplied psi, bar or MPa.
    ''' </summary>
    Public Property p() As Double
        Get
            Return dblp
        End Get
        Set(ByVal Value As Double)
            dblp = Value
        End Set
    End Property
    ''' <summary>
    ''' Molar density in mol/L as the DLL routines write it, unless SuperHeatVolume has rescaled it.
    ''' </summary>
    Public Property d() As Double
        Get
            Return dbld
        End Get
        Set(ByVal Value As Double)
            dbld = Value
        End Set
    End Property
    Public Property Dl() As Double
        Get
            Return dblDl
        End Get
        Set(ByVal Value As Double)
            dblDl = Value
        End Set
    End Property
    Public Property Dv() As Double
        Get
            Return dblDv
        End Get
        Set(ByVal Value As Double)
            dblDv = Value
        End Set
    End Property
    ''' <summary>
    ''' Quality written by flash calls. The saturated-phase paths of the transport functions also
    ''' set it to 1.0 for vapor.
    ''' </summary>
    Public Property q() As Double
        Get
            Return dblq
        End Get
        Set(ByVal Value As Double)
            dblq = Value
        End Set
    End Property
    ''' <summary>
    ''' Most methods refresh this with WMOLdll. Quality and RefrigerantLimits read it without
    ''' refreshing, so their results depend on whichever method set it last.
    ''' </summary>
    Public Property wm() As Double
        Get
            Return dblwm
        End Get
        Set(ByVal Value As Double)
            dblwm = Value
        End Set
    End Property
    Public Property e() As Double
        Get
            Return dble
        End Get
        Set(ByVal Value As Double)
            dble = Value
        End Set
    End Property
    Public Property h() As Double
        Get
            Return dblh
        End Get
        Set(ByVal Value As Double)
            dblh = Value
        End Set
    End Property
    Public Property s() As Double
        Get
            Return dbls
        End Get
        Set(ByVal Value As Double)
            dbls = Value
        End Set
    End Property
    Public Property cv() As Double
        Get
            Return dblcv
        End Get
        Set(ByVal Value As Double)
            dblcv = Value
        End Set
    End Property
    Public Property cp() As Double
        Get
            Return dblcp
        End Get
        Set(ByVal Value As Double)
            dblcp = Value
        End Set
    End Property
    Public Property w() As Double
        Get
            Return dblw
        End Get
        Set(ByVal Value As Double)
            dblw = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Double. Tests such as ierr &lt;&gt; 0 see the value written back after each DLL
    ''' call.
    ''' </summary>
    Public Property ierr() As Double
        Get
            Return dblierr
        End Get
        Set(ByVal Value As Double)
            dblierr = Value
        End Set
    End Property
    Public Property hjt() As Double
        Get
            Return dblhjt
        End Get
        Set(ByVal Value As Double)
            dblhjt = Value
        End Set
    End Property
    ''' <summary>
    ''' Added to enthalpy by SuperHeatEnthalpy. It is zero unless a caller or SETREFdll writes
    ''' something else here.
    ''' </summary>
    Public Property hRef() As Double
        Get
            Return dblhRef
        End Get
        Set(ByVal Value As Double)
            dblhRef = Value
        End Set
    End Property
    Public Property sRef() As Double
        Get
            Return dblsRef
        End Get
        Set(ByVal Value As Double)
            dblsRef = Value
        End Set
    End Property
    Public Property TRef() As Double
        Get
            Return dblTref
        End Get
        Set(ByVal Value As Double)
            dblTref = Value
        End Set
    End Property
    Public Property pRef() As Double
        Get
            Return dblpref
        End Get
        Set(ByVal Value As Double)
            dblpref = Value
        End Set
    End Property
    Public Property phase() As Integer
        Get
            Return intphase
        End Get
        Set(ByVal Value As Integer)
            intphase = Value
        End Set
    End Property
    Public Property cpcalc() As Double
        Get
            Return dblcpcalc
        End Get
        Set(ByVal Value As Double)
            dblcpcalc = Value
        End Set
    End Property
    Public Property cvcalc() As Double
        Get
            Return dblcvcalc
        End Get
        Set(ByVal Value As Double)
            dblcvcalc = Value
        End Set
    End Property
    ''' <summary>
    ''' Set by CalculateLiquidTemp and CalculateSubcoolingTemp_Glide to the unrounded bubble
    ''' temperature in F or C.
    ''' </summary>
    Public Property BubblePointTemp() As Double
        Get

            Return dblBubblePointTemp
        End Get
        Set(ByVal Value As Double)
            dblBubblePointTemp = Value
        End Set
    End Property
    ''' <summary>
    ''' Shared, so all instances read and write the same unit system.
    ''' </summary>
    Public Shared Property Unit() As EnumUnit
        Get
            Return _enumUnit
        End Get
        Set(ByVal Value As EnumUnit)
            _enumUnit = Value
        End Set
    End Property


#End Region

#Region "InitializeRefProp(string RefrigerantName)"

    ''' <summary>
    ''' Loads a named refrigerant into REFPROP and sets strStatus to "success" only when both
    ''' SETUPdll and SETREFdll return ierr 0. After a failure, strStatus holds the ErrorMessage
    ''' text, which is an empty string for codes ErrorMessage does not list. After an exception,
    ''' strStatus keeps its value from entry.
    ''' </summary>
    Public Sub InitializeRefProp(ByVal RefrigerantName As String, ByRef strStatus As String)
        Try
            ' Starts empty, so a code ErrorMessage does not list produces an empty status rather
            ' than stale text.
            Dim message As String = ""
            ' Fills hfld, hmxnme, nc and x. It must run before SETUPdll, which reads hfld and nc,
            ' and before SETREFdll, which reads x.
            Refrigerant(RefrigerantName, hfld, hmxnme)
            ' Path to the mixing-parameter file that SETUPdll reads for blends, expected in the
            ' fluids folder.
            hfmix = FluidsDirectory & "hmx.bnc"
            ' Reference-state code passed to both SETUPdll and SETREFdll. Its three characters
            ' match the length 3 passed for it.
            hrf = "ASH"
            '
            ierr = -1
            ' Cleared so the message text reflects only this call.
            herr = ""
            ' The literal lengths 10000, 255, 3 and 255 describe hfld, hfmix, hrf and herr, in
            ' that order.
            SETUPdll(nc, hfld, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            ' Only 0 counts as success; every other value, negative or positive, ends
            ' initialization and is reported.
            If ierr <> 0 Then
                ErrorMessage(ierr, message)
                strStatus = message
                Exit Sub
            End If
            ' Zeroed before SETREFdll. SuperHeatEnthalpy later adds hRef, so it adds nothing
            ' unless the DLL or a caller writes a value here.
            hRef = 0
            sRef = 0
            TRef = 0
            pRef = 0
            ' Reset before the second call, so the check below sees only what SETREFdll reports.
            ierr = -1
            herr = ""
            ' Flag 2 and the start of x hand SETREFdll the current composition, which is why
            ' Refrigerant must have filled x first. The final 3 and 255 are the lengths of hrf and
            ' herr.
            SETREFdll(hrf, 2, x(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
            If ierr <> 0 Then
                ErrorMessage(ierr, message)
                strStatus = message
                Exit Sub
            End If
            strStatus = "success"

        Catch ex As Exception
            ' The exception is dropped, leaving strStatus as it was on entry.
            ex.ToString()
        End Try

    End Sub

#End Region


#Region " General Properties"

    '***********************************************************************
    ' Measurement Note:
    '   All passed values have to be in the correct format when passed to Function
    '***********************************************************************
    Sub Refrigerant(ByVal RefrigerantName As String, ByRef hfld As String, Optional ByRef hmxnme As String = "")

        ' Maps a refrigerant code to a pipe-separated list of REFPROP fluid files, a component
        ' count and mole fractions. Matching is case-sensitive apart from the two R134a spellings.
        ' A name with no case changes nothing except clearing x, so hfld and nc keep their
        ' previous values.
        Try

            ' Clears all 21 slots, 0 through maxcomps, so fractions from an earlier, larger blend
            ' do not survive. For example, after R427A sets x(4), switching to R410A would
            ' otherwise leave x(3) and x(4) nonzero.
            For i As Integer = 0 To maxcomps
                x(i) = 0.0
            Next i

            Select Case RefrigerantName

                Case "R12"
                    ' Pure fluids get a single file path ending in the pipe separator, and nc is
                    ' set to 1.
                    hfld = FluidsDirectory & "R12.FLD|"
                    nc = 1

                Case "R22"
                    hfld = FluidsDirectory & "R22.FLD|"
                    nc = 1

                Case "R32"
                    hfld = FluidsDirectory & "R32.FLD|"
                    nc = 1

                Case "R134a", "R134A"
                    hfld = FluidsDirectory & "R134A.FLD|"
                    nc = 1

                Case "R123"
                    hfld = FluidsDirectory & "R123.FLD|"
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

                ' Blend entries list their component files in the same order as x: here x(1) pairs
                ' with R125, x(2) with R134A and x(3) with R143A. The fractions in every blend
                ' case add up to 1 to within rounding.
                Case "R404A"
                    hmxnme = MixturesDirectory & "R404A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R143A.FLD|"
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

                ' An alias that loads the same files, mixture name and fractions as R507A.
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
                    ' The only four-component case. x(4) is set nowhere else, which is why
                    ' clearing x at the start matters.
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
            End Select

        Catch ex As Exception
            ' Exceptions are dropped, so a failure leaves hfld and nc as they were.
            ex.ToString()
        End Try

    End Sub

    ''' <summary>
    ''' Turns the SETUPdll codes listed here into text. Any other value, including 0, leaves Message
    ''' as it came in. ierr arrives as a Double, and Select Case compares it with the integer cases.
    ''' </summary>
    Sub ErrorMessage(ByVal ierr As Double, ByRef Message As String)
        Select Case ierr
            Case 101
                Message = "Error in opening File"
            Case 102
                Message = " error in file or premature end of file"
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

    'Uses: p, Dl, Dv, x(1), t, ierr, herr

    ''' <summary>
    '''  Returns saturation pressure in 'units' for a given temp in 'units'. 
    '''  Output is in Psig for english units.
    ''' </summary>
    ''' <param name="Temperature">Temperature in F or C</param>
    ''' <param name="phase">solve for liquid 1 or vapor 2 </param>
    ''' <param name="units">units, "E" or "S"</param>
    ''' <param name="pressuretype">"A" or "G"</param>
    ''' <returns>Saturation Pressure (Defaults to Psig for 'E'units)</returns>
    Public Function SaturationPressure(ByVal Temperature As Double, _
                                       ByVal phase As Integer, _
                                       ByVal units As String, _
                                       ByVal pressuretype As String) As Double
        ' Converts F or C to kelvin, runs SATTdll on the bubble or dew side chosen by phase, and
        ' converts the resulting kPa to psi or bar. As a side effect, t, p, Dl, Dv, xliq and xvap
        ' hold this saturation point for later ThermalQuantity or transport calls.
        Try  ' uses p, Dl, Dv, x(1), t, ierr, herr
            ' Cleared so that outputs left by an earlier state are not returned as this one.
            p = 0.0
            Dl = 0.0
            Dv = 0.0
            If units = "E" Then
                t = UnitConversion.UnitConvert(Temperature, UConversion.F_To_K, 9)
            Else
                t = UnitConversion.UnitConvert(Temperature, UConversion.Celcius_To_Kelvin, 9)
            End If
            ' ierr is not checked, so a failed saturation call returns whatever p holds afterward.
            SATTdll(t, x(1), phase, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            If units = "E" Then
                ' REFPROP = kPa, utility uses PSI - kPa * 1000 = PA so convert with pa_to_psi    
                If pressuretype = "A" Then
                    ' kPa × 1000 gives Pa before the psi conversion: 500 kPa → 500000 Pa → about
                    ' 72.52 psia.
                    Return UnitConversion.UnitConvert(p * 1000.0, UConversion.PA_To_PSI, 9)
                Else ' Then pressure in gauge
                    ' Gauge subtracts 14.7 psi: 72.52 psia → 57.82 psig.
                    Return UnitConversion.UnitConvert(p * 1000.0, UConversion.PA_To_PSI, 9) - Me.ABSPrtoGaugePrinEng
                End If
            Else
                '
                If pressuretype = "A" Then
                    ' kPa / 1000 × 10 gives bar: 500 kPa → 5 bar absolute.
                    Return p / 1000.0 * 10.0
                Else ' Then pressure in gauge
                    ' Gauge subtracts 0.101325 / 0.1 = 1.01325 bar, so 500 kPa gives 3.98675 bar
                    ' gauge.
                    Return p / 1000.0 * 10.0 - Me.ABSPrtoGaugePrinSI / BARtoMPA
                End If
            End If
        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Enthalpy from pressure and entropy.
    ''' </summary>
    ''' <param name="p">Pressure</param>
    ''' <param name="s">Entropy</param>
    ''' <param name="units">Unit System ("E" for English or "S" for SI)</param>
    ''' <param name="strPressureType">"A" or "G"</param>
    ''' <returns>Enthalpy</returns>
    Public Function CalcEnthalpy_Entropy( _
          ByVal p As Double, _
          ByVal s As Double, _
          ByVal units As String, _
          ByVal strPressureType As String) As Double
        ' SATPdll with phase 2 supplies the saturated-vapor temperature t1 at the given pressure.
        ' TSFLSHdll, with root selector 1, then solves at t1 and the given entropy, so the
        ' pressure only serves to fix t1. The molar enthalpy it yields is divided by wm to give
        ' kJ/kg.
        Try
            Dim q1 As Double = 0.0
            Dim w1 As Double = 0.0
            Dim pkpa As Double = 0.0
            Dim hkg As Double = 0.0
            Dim t1 As Double = 0.0
            Dim h1 As Double = 0.0
            ' Cleared because SATPdll and TSFLSHdll write into them.
            Me.Dl = 0.0
            Me.Dv = 0.0
            '
            ' convert to kPa and to mol/kg
            '
            If units = "E" Then
                ' English gauge input first adds 14.7 psi: 50 psig → 64.7 psia → about 446.1 kPa.
                If strPressureType = "A" Then
                    ' then pressure in psia
                    pkpa = UnitConversion.UnitConvert(p, UConversion.PSI_To_PA, 9) / 1000.0
                Else
                    ' Then pressure in gauge
                    pkpa = UnitConversion.UnitConvert(p + Me.ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000.0
                End If
            Else
                ' SI input is taken as bar: 5 bar × 1000 / 10 = 500 kPa. No gauge offset is
                ' applied on this branch.
                pkpa = p * 1000.0 / 10.0
            End If
            '
            WMOLdll(x(1), wm)  ' molecular weight
            ' Entropy in kJ/kg-K times g/mol gives J/mol-K, the molar basis TSFLSHdll expects. hkg
            ' here holds molar entropy.
            hkg = s * wm
            If units = "E" Then
                ' The English branch applies the enthalpy factor and divides by the size of a
                ' Rankine degree in kelvin, taking Btu/lb-R to the per-kelvin basis. Both factors
                ' are linear, so applying them after multiplying by wm gives the same result.
                hkg = UnitConversion.UnitConvert(hkg, UConversion.BTULB_To_KJKG, 9) / 0.555555555555556
            Else
                'J/mol/K
            End If

            '
            ' phases 1 = liquid 2 = vapor
            SATPdll(pkpa, x(1), 2, t1, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            ' TSFLSHdll writes into the ByVal parameter p rather than the shared pressure, and
            ' overwrites the shared d, Dl, Dv, xliq, xvap, e, cvcalc and cpcalc.
            TSFLSHdll(t1, hkg, x(1), 1, p, d, Dl, Dv, xliq(1), xvap(1), q1, e, h1, cvcalc, cpcalc, w1, ierr, herr, 255)
            ' J/mol divided by g/mol gives kJ/kg: 25000 / 100 = 250.
            h1 /= wm
            '
            If units = "E" Then
                Return UnitConversion.UnitConvert(h1, UConversion.KJKG_To_BTULB, 9)
            Else
                'REFPROP = KJ/KG
                Return h1
            End If
        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try
    End Function

    'Given the Temp in F or C, phase of state(liq or vap), and a unit string
    'Return the saturation enthalpy value in English or SI units.
    ''' <summary>
    ''' Returns the saturation enthalpy at a given temperature.
    ''' </summary>
    ''' <param name="Temperature">temperature in F or C</param>
    ''' <param name="phase">phase of state: 1 liquid or 2 vapor</param>
    ''' <param name="units">units, "E" or "S"</param>
    ''' <returns>Saturation Enthalpy at temperature in kJ/kg or Btu/lb</returns> 
    Public Function SaturationEnthalpy(ByVal Temperature As Double, _
                                       ByVal phase As Integer, _
                                       ByVal units As String) As Double
        ' SATTdll sets p, Dl and Dv. ENTHALdll then evaluates molar enthalpy at the same
        ' temperature using the density of the requested phase.
        Try
            '
            If units = "E" Then
                t = UnitConversion.UnitConvert(Temperature, UConversion.F_To_K, 9)
            Else
                t = UnitConversion.UnitConvert(Temperature, UConversion.Celcius_To_Kelvin, 9)
            End If
            SATTdll(t, x(1), phase, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            'Calculate Enthalpy
            If phase = 2 Then
                ' phase 2 uses the vapor density; any other value, not only 1, uses the liquid
                ' density.
                ENTHALdll(t, Dv, x(1), h)
            Else
                ENTHALdll(t, Dl, x(1), h)
            End If
            ' molecular weight
            WMOLdll(x(1), wm)
            ' convert to kJ/kg
            h /= wm
            ' h has already been divided by wm, so 25000 J/mol with wm 100 g/mol is 250 kJ/kg
            ' before any English conversion.
            If units = "E" Then
                Return UnitConversion.UnitConvert(h, UConversion.KJKG_To_BTULB, 9)
            Else
                Return h
            End If

        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    '''     Solve for the temperature of the refrigerant as a function of state pressure and enthalpy.
    ''' </summary>
    ''' <param name="Pressure">Pressure (psi)</param>
    ''' <param name="Enthalpy">Enthalpy (Btu/lb)</param>
    ''' <returns>Temperature in F (Degrees F)</returns>
    ''' <remarks></remarks>
    Public Function T_pe(ByVal Pressure As Double, ByVal Enthalpy As Double) As Double
        ' Any runtime error jumps to Err_Router, so callers get a number back rather than an
        ' exception.
        On Error GoTo Err_Router
        '
        h = UnitConversion.UnitConvert(Enthalpy, UConversion.BTULB_To_KJKG, 9)
        ' Pressure is taken as psia with no gauge offset: 100 psi → 689476 Pa → about 689.5 kPa.
        Dim prefapa As Double = (UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000.0)
        ' Clears the shared state that PHFLSHdll overwrites, so nothing from an earlier state
        ' leaks into the result.
        wm = 0.0
        Me.t = 0.0
        d = 0.0
        Dl = 0.0
        Dv = 0.0
        q = 0.0
        s = 0.0
        cvcalc = 0.0
        cpcalc = 0.0
        w = 0.0
        e = 0.0
        xvap(1) = 0.0
        xliq(1) = 0.0
        ' Reset so the test after the loop reflects only the flash attempts.
        Me.ierr = 0.0
        '
        WMOLdll(x(1), wm)

        '
        ' convert to J/mol
        h *= wm
        '
        For i As Integer = 0 To 2
            ' Up to three attempts with the same arguments, stopping at the first ierr of 0.
            PHFLSHdll(prefapa, h, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next
        ' -999.0 marks a failed flash, and callers must test for it before treating the result as
        ' a temperature. On success the kelvin value is converted to F.
        If ierr <> 0 Then Return (-999.0)
        'Convert T from K to F
        Return (UnitConversion.UnitConvert(t, UConversion.K_To_F, 9))
        ' Error Handling
Err_Router:
        ' Reached only through On Error. If ierr is 0 at that point, the function falls out and
        ' returns 0.0.
        If ierr <> 0 Then Return (-999.0)

    End Function

    ''' <summary>
    ''' Returns the saturation enthalpy at a given pressure.
    ''' </summary>
    ''' <param name="Pressure">Gauge or Absolute Pressure</param>
    ''' <param name="phase">1 liquid or 2 vapor</param>
    '''<param name="units"> "E" or "S"</param>
    ''' <param name="strpressuretype">"A" or "G"</param>
    ''' <returns>    Return the saturation enthalpy at a given pressure.
    '''  Output is in KJ/kg for metric units, BTU/lb for english units.</returns>
    Public Function SaturationEnthalpy_Pressure(ByVal Pressure As Double, _
                                                ByVal phase As Integer, _
                                                ByVal units As String, _
                                                ByVal strpressuretype As String) As Double

        ' Converts the pressure to kPa, finds the saturation temperature and phase densities with
        ' SATPdll, then evaluates molar enthalpy there and converts it per unit mass.
        Try
            ' Convert pressure to kPa
            If units = "E" Then
                ' English absolute input converts psi directly; the gauge branch adds 14.7 psi
                ' first.
                If strpressuretype = "A" Then
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000.0
                Else
                    ' Then pressure in gauge
                    p = UnitConversion.UnitConvert(Pressure + Me.ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000.0
                End If
            Else
                '
                If strpressuretype = "A" Then
                    ' Absolute bar × 100 gives kPa. The gauge branch first adds 1.01325 bar, so 4
                    ' bar gauge → 501.325 kPa.
                    p = Pressure * 1000.0 / 10.0
                Else
                    ' Then pressure in gauge
                    p = (Pressure + Me.ABSPrtoGaugePrinSI / BARtoMPA) * 1000.0 / 10.0
                End If

            End If

            ' ierr is not checked; t, Dl, Dv, xliq and xvap are left at this saturation point.
            SATPdll(p, x(1), phase, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            ' Only phase 1 uses the liquid density; any other value uses vapor. SaturationEnthalpy
            ' instead treats only 2 as vapor.
            If phase = 1 Then
                ENTHALdll(t, Dl, x(1), h)
            Else
                ENTHALdll(t, Dv, x(1), h)
            End If
            ' molecular weight
            WMOLdll(x(1), wm)
            ' convert to kJ/kg
            h /= wm
            ' h was divided by wm just above, so the SI result is kJ/kg.
            If units = "E" Then
                Return UnitConversion.UnitConvert(h, UConversion.KJKG_To_BTULB, 9)
            Else
                Return h
            End If

        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Returns Saturation Temperature for a given Pressure in psig (english) or kPa (metric)
    ''' </summary>
    ''' <param name="Pressure">Gauge or Absolute Pressure</param>
    ''' <param name="phase">1 liquid or 2 vapor</param>
    '''<param name="units"> "E" or "S"</param>
    ''' <param name="strpressuretype">"A" or "G"</param>
    ''' <returns>   Returns Saturation Temperature for a given Pressure in psig (english) or kPa (metric)
    ''' Output is in F for english units, C for metric units</returns>
    Public Function SaturationTemperature(ByVal Pressure As Double, _
                                           ByVal phase As Integer, _
                                           ByVal units As String, _
                                           ByVal strpressuretype As String) As Double
        ' Converts the pressure to kPa, and SATPdll returns the bubble (phase 1) or dew (phase 2)
        ' temperature in kelvin. For a blend such as R407C the two differ at the same pressure,
        ' which CalculateLiquidTemp relies on.
        Try
            If units = "E" Then
                If strpressuretype = "A" Then
                    ' then pressure in psia
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000.0
                Else
                    ' Then pressure in gauge
                    p = UnitConversion.UnitConvert(Pressure + Me.ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000.0
                End If
            Else
                '
                If strpressuretype = "A" Then
                    ' Absolute bar × 100 gives kPa: 5 bar → 500 kPa. The gauge branch adds 1.01325
                    ' bar first.
                    p = Pressure * 1000.0 / 10.0
                Else
                    ' Then pressure in gauge
                    p = (Pressure + Me.ABSPrtoGaugePrinSI / BARtoMPA) * 1000.0 / 10.0
                End If

            End If

            ' ierr is not checked. The shared t, Dl, Dv, xliq and xvap stay at this saturation
            ' point for later ThermalQuantity or transport calls.
            SATPdll(p, x(1), phase, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
            '
            If units = "E" Then
                ' The kelvin result goes to F for English and C for SI.
                Return UnitConversion.UnitConvert(t, UConversion.K_To_F, 9)
            Else
                Return UnitConversion.UnitConvert(t, UConversion.Kelvin_To_Celcius, 9)
            End If

        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    '''  Returns the specific heat (cp) for a given pressure and enthalpy.
    ''' </summary>
    ''' <param name="P">pressure psig (E) or kpa (s)</param>
    ''' <param name="E">enthalpy btu/lb (E) or kj/kg (s)</param>
    ''' <param name="units">units, "E" or "s"</param>
    ''' <returns>specific heat,cpmix, in btu/lb-R</returns>
    ''' 
    Public Function SpecificHeat(ByVal P As Double, ByVal E As Double, ByVal units As String, _
                   ByVal strPressureType As String) As Double
        ' The locals q, w, energy and entropy receive the flash outputs, so the shared q and w
        ' keep their earlier values. The shared t, d, Dl, Dv, xliq, xvap and ierr are still
        ' overwritten.
        Try
            Dim q As Double = 0.0
            Dim energy As Double = 0.0
            Dim entropy As Double = 0.0
            Dim cvm As Double = 0.0
            Dim cpm As Double = 0.0
            Dim w As Double = 0.0
            Dim ln As Double = 0.0
            Dim pkpa As Double = 0.0
            Dim hkg As Double = 0.0
            Dim conv As Double
            Dl = 0.0
            Dv = 0.0
            If units = "E" Then
                If strPressureType = "A" Then
                    pkpa = UnitConversion.UnitConvert(P, UConversion.PSI_To_PA, 9) / 1000.0
                Else
                    ' Then pressure in gauge
                    pkpa = UnitConversion.UnitConvert(P + Me.ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000.0
                End If
            Else
                ' SI input is taken as absolute bar: 5 bar → 500 kPa. strPressureType is not
                ' consulted on this branch.
                pkpa = P * 1000.0 / 10.0
            End If
            WMOLdll(x(1), wm)
            ' Enthalpy per mass times g/mol gives the molar enthalpy PHFLSHdll needs: 250 kJ/kg ×
            ' 100 = 25000 J/mol.
            hkg = E * wm
            If units = "E" Then
                ' English Btu/lb is multiplied by wm before conversion, which gives the same
                ' result because the conversion is a linear factor.
                hkg = UnitConversion.UnitConvert(hkg, UConversion.BTULB_To_KJKG, 9)
            Else
            End If
            ' PHFLSHdll solves for temperature and the phase split at (p, h) and returns molar cp
            ' in cpm.
            PHFLSHdll(pkpa, hkg, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, energy, entropy, cvm, cpm, w, ierr, herr, ln)
            If units = "E" Then
                ' Converts 1 kJ/kg-K to Btu/lb-R, divides by wm and scales by cpm, which gives
                ' cpm/wm in Btu/lb-R. For example, cpm 100 J/mol-K with wm 100 g/mol is 1 kJ/kg-K,
                ' about 0.2388 Btu/lb-R.
                conv = UnitConversion.UnitConvert(1, UConversion.KJKGK_To_BTULBR, 9) / wm
                conv *= cpm
                Return conv
            Else
                ' The SI branch returns cpm unchanged, per mole.
                Return cpm
            End If
        Catch ex As Exception
            ex.ToString()
            ' On an exception the function returns 0.0 explicitly.
            Return 0.0
        End Try

    End Function

    Public Function ActualCompressorDischargeTemp(ByVal P As Double, _
                                                ByVal E As Double, _
                                                ByVal units As String, _
                                                ByVal strPressureType As String) As Double
        '  Returns  discharge temperature for a given discharge pressure and state enthalpy.
        '  Output is in F for english units, C for metric units. Does not use saturation curve
        Try
            ' Uses the same pressure and enthalpy conversion as SpecificHeat but keeps only the
            ' temperature from the flash. The state may be two-phase or superheated, whichever the
            ' given enthalpy implies.
            Dim q As Double = 0.0
            Dim energy As Double = 0.0
            Dim entropy As Double = 0.0
            Dim cvm As Double = 0.0
            Dim cpm As Double = 0.0
            Dim w As Double = 0.0
            Dim ln As Double = 0.0
            Dim pkpa As Double = 0.0
            Dim hkg As Double = 0.0
            Dl = 0.0
            Dv = 0.0
            If units = "E" Then
                If strPressureType = "A" Then
                    pkpa = UnitConversion.UnitConvert(P, UConversion.PSI_To_PA, 9) / 1000.0
                Else
                    ' Then pressure in gauge
                    pkpa = UnitConversion.UnitConvert(P + Me.ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 9) / 1000.0
                End If
            Else
                pkpa = P * 1000.0 / 10.0
            End If
            'mol weight
            WMOLdll(x(1), wm)
            hkg = E * wm
            If units = "E" Then
                hkg = UnitConversion.UnitConvert(hkg, UConversion.BTULB_To_KJKG, 9)
            Else
                ' J/mol & J/mol-k
            End If
            ' t is the shared field, so this discharge temperature in kelvin remains available to
            ' later calls.
            PHFLSHdll(pkpa, hkg, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, energy, entropy, cvm, cpm, w, ierr, herr, ln)
            If units = "E" Then
                ' Kelvin goes to F for English; the SI branch returns C.
                Return (UnitConversion.UnitConvert(t, UConversion.K_To_F, 9))
            Else
                Return (UnitConversion.UnitConvert(t, UConversion.Kelvin_To_Celcius, 9))
            End If

        Catch ex As Exception
            ex.ToString()
            ' On an exception the function returns 0.0.
            Return 0.0
        End Try


    End Function
#End Region

    ''' <summary>
    ''' Reads t, Dl and Dv from an earlier saturation call and evaluates THERMdll at the chosen
    ''' phase's density. It returns enthalpy, entropy and a mass density through the ByRef
    ''' arguments.
    ''' </summary>
    Public Sub ThermalQuantity(ByVal phase As Integer, ByVal units As String, ByRef SaturationEnthalpy As Double, ByRef SaturationEntropy As Double, ByRef SaturatedDensity As Double)
        Dim Volume As Double
        Dim HInBTULB As Double
        Dim SInBTULB As Double
        Try
            ' Vapor sets q to 1, so the transport functions then treat the state as single-phase.
            ' The liquid branch leaves q as it was.
            If phase = 2 Then
                d = Dv
                q = 1.0
            Else
                d = Dl
            End If
            'Compute Enthalpy, Entropy, Density at saturation
            THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            ' wm is refreshed here, so the divisions below use the current composition.
            WMOLdll(x(1), wm)
            'Convert to English or SI
            HInBTULB = h / wm
            ' J/mol-K divided by g/mol gives kJ/kg-K; the line above turns J/mol into kJ/kg the
            ' same way.
            SInBTULB = s / wm
            ' mol/L × g/mol = kg/m3: 12 mol/L × 100 g/mol = 1200 kg/m3.
            Volume = d * wm
            If units = "E" Then
                ' The English branch passes that mass density through Ft3LB_To_M3Kg, and h and s
                ' through the Btu conversions.
                SaturatedDensity = UnitConversion.UnitConvert(Volume, UConversion.Ft3LB_To_M3Kg, 9)
                SaturationEnthalpy = UnitConversion.UnitConvert(HInBTULB, UConversion.KJKG_To_BTULB, 9)
                SaturationEntropy = UnitConversion.UnitConvert(SInBTULB, UConversion.KJKGK_To_BTULBR, 9)
            Else
                SaturatedDensity = Volume
                SaturationEnthalpy = HInBTULB
                SaturationEntropy = SInBTULB
            End If

        Catch ex As Exception
            ' On an exception the ByRef outputs keep whatever they held.
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Quality for a two phase mixture from pressure and enthalpy.
    ''' </summary>
    ''' <param name="Pressure">Pressure (Psig)</param>
    ''' <param name="enthalpy"> Enthalpy (Btu/lb)</param>
    ''' <param name="units">units, "E" or "s"</param>
    ''' <param name="strpressuretype">'A' or 'G'</param>
    ''' <remarks></remarks>
    Public Sub Quality(ByVal Pressure As Double, ByVal enthalpy As Double, ByVal units As String, ByVal strpressuretype As String)
        ' Runs a pressure–enthalpy flash whose results land in the shared q, t, d and phase data.
        ' Nothing is returned, and an exception is dropped silently.
        Try

            ' Convert pressure to kPa
            If units = "E" Then
                ' English pressure is converted to kPa; the gauge branch adds 14.7 psi first.
                If strpressuretype = "A" Then
                    ' then pressure in psia
                    p = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 3) / 1000.0
                Else
                    ' Then pressure in gauge
                    p = UnitConversion.UnitConvert(Pressure + Me.ABSPrtoGaugePrinEng, UConversion.PSI_To_PA, 3) / 1000.0
                End If
            Else
                ' SI input is multiplied by 1000, so it is treated as MPa: 0.5 MPa → 500 kPa. The
                ' gauge branch adds 0.101325 MPa first.
                If strpressuretype = "A" Then
                    p = Pressure * 1000.0
                Else
                    ' Then pressure in gauge
                    p = (Pressure + Me.ABSPrtoGaugePrinSI) * 1000.0
                End If
            End If

            ' wm is not refreshed here; it comes from whichever call set it last, for example
            ' MolecularWeight.
            If units = "E" Then
                h = enthalpy * wm * 2.32444
            Else
                ' SI kJ/kg × g/mol = J/mol, the molar enthalpy PHFLSHdll takes.
                h = enthalpy * wm
            End If
            '

            PHFLSHdll(p, h, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)

        Catch ex As Exception
        End Try

    End Sub

    Public Sub MolecularWeight(ByVal phase As Integer)
        ' Refreshes the shared wm from the current composition. Quality depends on wm being set
        ' this way beforehand.
        Try  ' uses wm
            'Calculate Molecular Weight
            WMOLdll(x(1), wm)
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

#Region "Superheated Gas"
    ''' <summary>
    ''' Superheat Entropy
    ''' </summary>
    ''' <param name="temp">Suction Superheat   : Temperature (F or C)</param>
    ''' <param name="pressure">pressure (psi[g/a] or kPa[g/a])</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <param name="Sat_or_Sup"></param>
    ''' <returns>entropy at superheat's point</returns>
    ''' <remarks></remarks>
    Public Function SuperHeatEntropy(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        ' A temperature–pressure flash fixes the superheated state, and its molar entropy is
        ' divided by wm to give kJ/kg-K, converted to Btu/lb-R for English.
        Try
            Dim ts As Double = 0.0
            Dim dt As Double = 0.0
            '
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)
                ' English pressure is taken as absolute psi; no gauge offset is applied.
                p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000.0
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
                ' SI bar × 100 gives kPa: 3 bar → 300 kPa.
                p = pressure * 100.0
            End If

            ' TPFLSHdll writes cv and cp rather than cvcalc and cpcalc, and overwrites the shared
            ' d, Dl, Dv, q, e, h and s.
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            '
            WMOLdll(x(1), wm)
            ' Dv becomes kg/m3 in the shared field, so a later call that reads Dv as mol/L sees a
            ' value wm times larger.
            Dv *= wm
            '
            s = s / wm
            '
            dt = 0.0
            ' dt stays 0.0, so both SI branches return s in kJ/kg-K whatever Sat_or_Sup holds, and
            ' the English branch converts s alone.
            If units = "E" Then
                ts = UnitConversion.UnitConvert((s + dt), UConversion.KJKGK_To_BTULBR, 9)
            Else
                If Sat_or_Sup.ToLower = "sh" Then
                    ts = s
                Else
                    ts = s + dt
                End If
            End If
            '
            Return ts
        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Superheat Volume
    ''' </summary>
    ''' <param name="temp">Suction Superheat Temperature (F or C)</param>
    ''' <param name="pressure">pressure (psi[g/a] or kPa[g/a])</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <param name="Sat_or_Sup"></param>
    ''' <returns>Super Volume in ft3/lb or m3/kg at superheat temperature</returns>
    ''' <remarks></remarks>
    Public Function SuperHeatVolume(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        ' A temperature–pressure flash gives the molar density, which the method turns into a mass
        ' density and then, in most branches, into a specific volume.
        Try
            'Suction Superheat Temperature (F or C)
            'pressure (psi[g/a] or kPa[g/a])
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)
                p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000.0
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
                p = pressure * 100.0
            End If
            ' This flash leaves the shared state at the superheated point: d, q, h, s, cv and cp.
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            'Calculate Molecular Weight
            WMOLdll(x(1), wm)
            ' Molar density × molar mass gives kg/m3 and replaces the shared d. A later transport
            ' call with blIsSuperheat True reads this mass density.
            d = d * Me.wm
            If units = "E" Then
                ' English returns 1/d in m3/kg converted to ft3/lb: 50 kg/m3 → 0.02 m3/kg → about
                ' 0.3204 ft3/lb.
                Return UnitConversion.UnitConvert(1.0 / d, UConversion.M3Kg_To_Ft3lb, 9)
            Else
                ' With "sh" the SI branch returns the density itself; otherwise it returns the
                ' specific volume 1/d.
                If Sat_or_Sup.ToLower = "sh" Then
                    Return d
                Else
                    Return 1.0 / d
                End If
            End If

        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try

    End Function

    ''' <summary>
    ''' Superheat Enthalpy
    ''' </summary>
    ''' <param name="temp">'Suction Superheat Temperature (F or C)</param>
    ''' <param name="pressure">'pressure (psi[g/a] or kPa[g/a])</param>
    ''' <returns>Super Enthalpy in KJ/kg or Btu/lb at superheat temperature</returns>
    ''' <remarks></remarks>
    Public Function SuperHeatEnthalpy(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "") As Double
        ' A temperature–pressure flash gives molar enthalpy, which is divided by wm to give kJ/kg
        ' and offset by hRef except on the SI "sh" branch.
        Try
            If units = "E" Then
                t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)
                p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000.0
            Else
                t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
                p = pressure * 100.0
            End If
            ' Leaves the shared state at the superheated point, as in SuperHeatEntropy.
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            'Calculate Molecular Weight
            WMOLdll(x(1), wm)
            'multiply by the molar density
            Dv *= wm
            'Convert to kJ/kg
            h /= wm
            ' hRef is zero after InitializeRefProp, so the offset only matters if something else
            ' has set it. The English result is converted to Btu/lb after adding it.
            If units = "E" Then
                Return UnitConversion.UnitConvert((h) + hRef, UConversion.KJKG_To_BTULB, 9)
            Else
                ' "sh" returns the bare kJ/kg value without hRef.
                If Sat_or_Sup.ToLower = "sh" Then
                    Return h
                Else
                    Return (h) + hRef
                End If
            End If

        Catch ex As Exception
            ' On an exception the function returns 0.0.
            ex.ToString()
        End Try

    End Function

#End Region

#Region "Pressure vs. Entrophy"
    ''' <summary> Temperature Calculation based on Pressure by Entropy Method
    ''' </summary>
    ''' <param name="Pressure">pressure (PSI)</param>
    ''' <param name="Entropy">entropy (Btu / lbm-R)</param>
    ''' <returns> in F</returns>
    Public Function T_ps(ByVal Pressure As Double, ByVal Entropy As Double) As Double
        ' On Error sends failures to Err_Router, which has no statements, so the function then
        ' returns 0.0.
        On Error GoTo Err_Router
        ' Btu/lb-R to kJ/kg-K; the multiplication by wm below makes it J/mol-K for PSFLSHdll.
        Entropy = UnitConversion.UnitConvert(Entropy, UConversion.BTULBR_To_KJKGK, 9)
        ' Pressure is taken as psia with no gauge offset, and the parameter is reused to hold kPa.
        Pressure = UnitConversion.UnitConvert(Pressure, UConversion.PSI_To_PA, 9) / 1000.0
        '
        WMOLdll(x(1), wm)
        '
        Entropy *= wm
        '
        PSFLSHdll(Pressure, Entropy, x(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
        '
        If ierr <> 0 Then Return (-999.0)
        ' Reached only when ierr is 0. PSFLSHdll has also left the shared t, d, q, h and phase
        ' data at this state.
        Return UnitConversion.UnitConvert(t, UConversion.K_To_F, 9)
Err_Router:
    End Function

#End Region


    Public Sub RefrigerantInformation(ByVal icomp As Double, ByVal units As String, ByVal pressuretype As String, ByRef MolarMass As Double, ByRef TriplePointTemp As Double, ByRef NormalBoilingPointTemp As Double, ByRef CriticalTemp As Double, ByRef CriticalPressure As Double, ByRef CriticalDensity As Double, ByRef Compressibility As Double, ByRef ACF As Double, ByRef DIP As Double, ByRef RGAS As Double)
        ' INFOdll returns constants for component icomp, counting from 1, in REFPROP units. The
        ' method converts them and sets the shared wm to that component's molar mass, which later
        ' Quality or RefrigerantLimits calls will use as is.
        Try
            INFOdll(icomp, MolarMass, TriplePointTemp, NormalBoilingPointTemp, CriticalTemp, CriticalPressure, CriticalDensity, Compressibility, ACF, DIP, RGAS)
            wm = MolarMass
            If units = "E" Then
                'Convert temp to Fahrenheit
                TriplePointTemp = FormatNumber(UnitConversion.UnitConvert(TriplePointTemp, UConversion.Kelvin_To_Fahrenheit, 3), 3)
                NormalBoilingPointTemp = FormatNumber(UnitConversion.UnitConvert(NormalBoilingPointTemp, UConversion.Kelvin_To_Fahrenheit, 3), 3)
                CriticalTemp = FormatNumber(UnitConversion.UnitConvert(CriticalTemp, UConversion.Kelvin_To_Fahrenheit, 3), 3)
                If pressuretype = "A" Then
                    ' kPa × 1000 gives Pa, then psi: 4000 kPa → about 580.15 psia.
                    CriticalPressure = FormatNumber(UnitConversion.UnitConvert(CriticalPressure * 1000.0, UConversion.PA_To_PSI, 3), 3)
                Else
                    ' Gauge subtracts 14.7 psi: about 565.45 psig for the same 4000 kPa.
                    CriticalPressure = FormatNumber((UnitConversion.UnitConvert(CriticalPressure * 1000.0, UConversion.PA_To_PSI, 3)) - Me.ABSPrtoGaugePrinEng, 3)
                End If
                ' Critical molar density × molar mass gives kg/m3 before the English conversion.
                CriticalDensity = FormatNumber(UnitConversion.UnitConvert(CriticalDensity * MolarMass, UConversion.Ft3LB_To_M3Kg, 3), 3)
            Else
                ' SI temperatures go from kelvin to C without rounding.
                TriplePointTemp = UnitConversion.UnitConvert(TriplePointTemp, UConversion.Kelvin_To_Celcius, 3)
                NormalBoilingPointTemp = UnitConversion.UnitConvert(NormalBoilingPointTemp, UConversion.Kelvin_To_Celcius, 3)
                CriticalTemp = UnitConversion.UnitConvert(CriticalTemp, UConversion.Kelvin_To_Celcius, 3)
                If pressuretype = "A" Then
                    ' SI critical pressure is reported in MPa, not bar: 4000 kPa → 4 MPa. The
                    ' gauge branch subtracts 0.101325 MPa.
                    CriticalPressure = CriticalPressure / 1000.0
                Else
                    CriticalPressure = (CriticalPressure / 1000.0) - 0.101325
                End If
                ' mol/L × g/mol gives kg/m3 for SI.
                CriticalDensity = (CriticalDensity * MolarMass)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Sub RefrigerantLimits(ByVal units As String, ByVal pressuretype As String, ByRef tmin As Double, ByRef tmax As Double, ByRef Dmax As Double, ByRef pmax As Double)
        Try
            ' LIMITKdll for component 1 with the "EOS" model string returns the equation-of-state
            ' bounds tmin, tmax, Dmax and pmax. The shared t, d and p go in as the point being
            ' checked.
            LIMITKdll("EOS", 1, t, d, p, tmin, tmax, Dmax, pmax, ierr, herr, 255, 255)
            If units = "E" Then
                'Convert temp to Fahrenheit
                tmin = FormatNumber(UnitConversion.UnitConvert(tmin, UConversion.K_To_F, 3), 3)
                tmax = FormatNumber(UnitConversion.UnitConvert(tmax, UConversion.K_To_F, 3), 3)
                ' Dmax in mol/L × wm gives kg/m3. wm is not refreshed here.
                Dmax = FormatNumber(UnitConversion.UnitConvert(Dmax * wm, UConversion.Ft3LB_To_M3Kg, 3), 3)
                If pressuretype = "A" Then
                    ' kPa × 1000 gives Pa, then psi; the gauge branch subtracts 14.7.
                    pmax = FormatNumber(UnitConversion.UnitConvert(pmax * 1000.0, UConversion.PA_To_PSI, 3), 3)
                Else
                    pmax = FormatNumber((UnitConversion.UnitConvert(pmax * 1000.0, UConversion.PA_To_PSI, 3)) - Me.ABSPrtoGaugePrinEng, 3)
                End If
            Else
                tmin = FormatNumber(UnitConversion.UnitConvert(tmin, UConversion.Kelvin_To_Celcius, 3), 3)
                tmax = FormatNumber(UnitConversion.UnitConvert(tmax, UConversion.Kelvin_To_Celcius, 3), 3)
                ' The SI maximum density is kg/m3, rounded to three decimals.
                Dmax = FormatNumber(Dmax * wm, 3)
                If pressuretype = "A" Then
                    ' SI maximum pressure is reported in MPa; the gauge branch subtracts 0.101325
                    ' MPa.
                    pmax = FormatNumber(pmax / 1000.0, 3)
                Else
                    pmax = FormatNumber((pmax / 1000.0) - Me.ABSPrtoGaugePrinSI, 3)
                End If
            End If
        Catch ex As Exception
            ex.ToString()
        End Try


    End Sub

    Public Sub CriticalRefrigerantProperties(ByVal units As String, ByVal pressuretype As String, ByRef CriticalTemp As Double, ByRef CriticalPressure As Double, ByRef CriticalDensity As Double, ByRef MolarMass As Double, Optional ByRef MoleFraction1 As Double = 0.0, Optional ByRef MoleFraction2 As Double = 0.0, Optional ByRef MoleFraction3 As Double = 0.0)
        ' CRITPdll finds the critical point for the full composition in x. There is no Try block
        ' here, so an exception reaches the caller.
        CRITPdll(x(1), CriticalTemp, CriticalPressure, CriticalDensity, ierr, herr, 255)
        WMOLdll(x(1), wm)
        ' XMASSdll converts x into mass fractions in xmm and writes the mixture molar mass into wm
        ' again.
        XMASSdll(x(1), xmm(1), wm)
        If units = "E" Then
            'Convert temp to Fahrenheit
            CriticalTemp = FormatNumber(UnitConversion.UnitConvert(CriticalTemp, UConversion.K_To_F, 3), 3)
            If pressuretype = "A" Then
                CriticalPressure = FormatNumber(UnitConversion.UnitConvert(CriticalPressure * 1000.0, UConversion.PA_To_PSI, 3), 3)
            Else
                CriticalPressure = FormatNumber((UnitConversion.UnitConvert(CriticalPressure * 1000.0, UConversion.PA_To_PSI, 3)) - Me.ABSPrtoGaugePrinEng, 3)
            End If
            ' Critical molar density × wm gives kg/m3 before the conversion to English units.
            CriticalDensity = FormatNumber(UnitConversion.UnitConvert((CriticalDensity * wm), UConversion.Ft3LB_To_M3Kg, 3), 3)
        Else
            CriticalTemp = FormatNumber(UnitConversion.UnitConvert(CriticalTemp, UConversion.Kelvin_To_Celcius, 3), 3)
            ' SI critical density in kg/m3, rounded to three decimals.
            CriticalDensity = FormatNumber((CriticalDensity * wm), 3)

            If pressuretype = "A" Then
                ' SI critical pressure in MPa; the gauge branch subtracts 0.101325 MPa.
                CriticalPressure = FormatNumber((CriticalPressure / 1000.0), 3)
            Else
                CriticalPressure = FormatNumber((CriticalPressure / 1000.0) - ABSPrtoGaugePrinSI, 3)
            End If

        End If
        ' wm here is the mixture molar mass from XMASSdll.
        MolarMass = wm
        ' These receive the first three mass fractions held in xmm.
        MoleFraction1 = xmm(1)
        MoleFraction2 = xmm(2)
        MoleFraction3 = xmm(3)

    End Sub
#Region " Physical Properties of Liquids"

    Public Function CalculateLiquidTemp(ByVal CT As Double, _
                                    ByVal ET As Double, _
                                    ByVal SC As Double, _
                                    ByVal Ref As String, _
                                    ByVal Units As String, _
                                    Optional ByVal blnSkipRefrigerantSplit As Boolean = False _
                                    ) As String

        ' Calculate saturation temp at liquid pressure, which is the bubble point temp,
        ' minus subcooling temp.

        Try
            ' Liquid temperature is the bubble temperature at the condensing dew pressure, minus
            ' subcooling. If the dew pressure at CT has a bubble temperature of 95 and SC is 10,
            ' the result is "85.0". For a pure fluid the dew and bubble temperatures coincide, so
            ' this reduces to CT − SC.
            Dim Pressure As Double
            Dim LiquidTemp As Double
            Dim SubcoolTemp As Double
            Dim RefrigerantSplit() As String
            Dim Refrigerant As String
            Dim message As String
            ' Units is replaced from the shared Unit, so the passed argument has no effect.
            ' English maps to "E"; anything else, including an unset Unit of 0, maps to "S".
            If Unit = EnumUnit.English Then
                Units = "E"
            Else
                Units = "S"
            End If
            If Not blnSkipRefrigerantSplit Then
                message = ""
                ' A hyphenated name keeps only its first two parts: "R-410A" becomes "R410A".
                If Ref.Contains("-") Then
                    RefrigerantSplit = Split(Ref, "-")
                    Refrigerant = RefrigerantSplit(0) & RefrigerantSplit(1)
                Else
                    Refrigerant = Ref
                End If
                ' InitializeRefProp sets the same value again, so this line only matters if that
                ' call fails early.
                hrf = "ASH"
                InitializeRefProp(Refrigerant, message)
                ' If initialization fails, the function returns Nothing.
                If message = "success" Then
                    'Find saturation pressure at condensing temp
                    Pressure = SaturationPressure(CT, 2, Units, "A")
                    'Find saturation temp at liquid pressure
                    LiquidTemp = SaturationTemperature(Pressure, 1, Units, "A")  ' Liquid
                    ' BubblePointTemp keeps the unrounded bubble temperature in F or C.
                    BubblePointTemp = LiquidTemp
                    SubcoolTemp = LiquidTemp - SC
                    ' Format rounds to one decimal and returns text: 84.96 → "85.0".
                    Return Format(Convert.ToDouble(SubcoolTemp), "0.0")
                End If
            Else
                'Find saturation pressure at condensing temp
                Pressure = SaturationPressure(CT, 2, Units, "A")
                'Find saturation temp at liquid pressure
                LiquidTemp = SaturationTemperature(Pressure, 1, Units, "A")  ' Liquid
                ' This branch skips initialization and relies on a refrigerant already loaded by
                ' an earlier call.
                BubblePointTemp = LiquidTemp
                SubcoolTemp = LiquidTemp - SC
                Return Format(Convert.ToDouble(SubcoolTemp), "0.0")
            End If
        Catch ex As Exception
        End Try
    End Function

    ' The amount that the liquid temperature is set below the appropriate bubble point.

    Public Function CalculateSubcoolingTemp_Glide(ByVal CT As Double, _
                                                ByVal ET As Double, _
                                                ByVal LT As Double, _
                                                ByVal Ref As String, _
                                                ByVal Units As String, _
                                                Optional ByVal blnSkipRefrigerantSplit As Boolean = False _
                                                ) As String

        'Calculate Bubble point based on the condensing saturation pressure.

        Try

            ' Subcooling is the bubble temperature at the condensing dew pressure minus the
            ' measured liquid temperature LT: a bubble temperature of 95 and LT 85 give "10.0".
            ' Unlike CalculateLiquidTemp, this method uses the Units argument as passed.
            Dim Pressure As Double
            Dim LiquidTemp As Double
            Dim SubcoolTemp As Double

            Dim RefrigerantSplit() As String
            Dim Refrigerant As String
            Dim message As String

            If Not blnSkipRefrigerantSplit Then
                message = ""
                ' A hyphenated name keeps only its first two parts, as in CalculateLiquidTemp.
                If Ref.Contains("-") Then
                    RefrigerantSplit = Split(Ref, "-")
                    Refrigerant = RefrigerantSplit(0) & RefrigerantSplit(1)
                Else
                    Refrigerant = Ref
                End If
                hrf = "ASH"
                InitializeRefProp(Refrigerant, message)
                ' If initialization fails, the function returns Nothing.
                If message = "success" Then

                    'Find saturation pressure at condensing temp
                    Pressure = SaturationPressure(CT, 2, Units, "A")
                    'Find saturation temp at liquid pressure
                    LiquidTemp = SaturationTemperature(Pressure, 1, Units, "A")  ' Liquid
                    BubblePointTemp = LiquidTemp
                    ' A negative result means LT is above the bubble temperature.
                    SubcoolTemp = LiquidTemp - LT
                    Return Format(Convert.ToDouble(SubcoolTemp), "0.0")
                End If
            Else
                'Find saturation pressure at condensing temp
                Pressure = SaturationPressure(CT, 2, Units, "A")
                'Find saturation temp at liquid pressure
                LiquidTemp = SaturationTemperature(Pressure, 1, Units, "A")  ' Liquid
                BubblePointTemp = LiquidTemp
                ' Same subtraction on the branch that reuses the refrigerant already loaded.
                SubcoolTemp = LiquidTemp - LT
                Return Format(Convert.ToDouble(SubcoolTemp), "0.0")
            End If
        Catch ex As Exception

        End Try

    End Function

#End Region

#Region "Transport Properties"

    ''' <summary>
    ''' Thermal Conductivity of the given phase as a function of state conditions
    ''' </summary>
    ''' <param name="phase">"1" for Liquid "2" for Vapor</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <returns> conductivity in BtuHft2F or mW/m-K</returns>
    ''' 
    Public Function ThermalConductivity(ByVal phase As Integer, _
                                         ByVal units As String, _
                                         Optional ByVal blIsSuperheat As Boolean = False _
                                             ) As String
        ' Holds the converted conductivity before it is returned as text.
        Dim tcx1 As Double

        Try
            ' When blIsSuperheat is False, the state is saturated: d comes from the Dl or Dv left
            ' by a saturation call, and THERMdll refreshes p, h, s and cpcalc at (t, d). When it
            ' is True, t and d must come from InitiateSuperheatTrasnportProperties.
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1.0
                Else
                    d = Dl
                End If
                'Determine enthalpy, entropy, specific heat, isenthalpic expansion at saturation density and temp
                THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            End If
            ' TRNPRPdll fills both viscosity and conductivity, with its error code going to
            ' dblierr2 rather than ierr.
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            ' Two-phase states, with 0.000001 < q < 0.999999, get the marker -9999999 so they map
            ' to "NA". A q of exactly 0 or 1, or one outside 0..1, passes through.
            If q > 0.000001 And q < 0.999999 Then dbltcx = -9999999.0
            ' The marker and the second value tested here both produce "NA".
            If dbltcx = -9999999.0 Or dbltcx = 9999900.0 Then
                Return ("NA")
            Else
                If units = "E" Then
                    tcx1 = dbltcx
                    ' W/m-K converted to Btu/h-ft-F; the Double is returned as text.
                    Return UnitConversion.UnitConvert(tcx1, UConversion.WMK_To_BTUHFtF, 9)
                Else
                    ' × 1000 gives mW/m-K: 0.0125 W/m-K → 12.5.
                    tcx1 = dbltcx * 1000.0
                    Return FormatNumber(tcx1, 9)
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Viscosity of the given phase as a function of state conditions
    ''' </summary>
    ''' <param name="phase">"1" for Liquid "2" for Vapor</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <returns> Viscosity in lbm/ft-s or uPa.s (Micro Pascal times Second)</returns>
    ''' <remarks></remarks>
    Public Function Viscosity(ByVal phase As Integer, _
                               ByVal units As String, _
                                Optional ByVal blIsSuperheat As Boolean = False _
                                 ) As String
        Dim eta1 As Double = 0.0
        Try
            ' Same saturated-versus-superheat choice of t and d as ThermalConductivity.
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1.0
                Else
                    d = Dl
                End If
                'Determine enthalpy, entropy, specific heat, isenthalpic expansion at saturation density and temp
                THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            End If
            'Compute viscosity and thermal conductivity
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            ' Two-phase states get the marker and return "NA".
            If q > 0.000001 And q < 0.999999 Then dbleta = -9999999.0
            If dbleta = -9999999.0 Or dbleta = 9999900.0 Then
                Return ("NA")
            Else
                If units = "E" Then
                    ' µPa·s / 1e6 gives Pa·s before the English conversion: 150 → 0.00015 Pa·s.
                    eta1 = dbleta / 1000000.0
                    Return UnitConversion.UnitConvert(eta1, UConversion.UPAS_To_LBMFTS, 9)
                Else
                    eta1 = dbleta / 1000000.0
                    ' SI units convert to uPA.s (micro Pascal times Second)
                    eta1 = eta1 / 0.000001
                    ' The SI path divides by 1e6 and then by 0.000001, returning the µPa·s value
                    ' TRNPRPdll gave: 150 stays 150.
                    Return FormatNumber(eta1, 9)
                End If
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Kinematic Viscosity of the given phase as a function of state conditions
    ''' </summary>
    ''' <param name="phase">"1" for Liquid "2" for Vapor</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <returns> Kinematic Viscosity</returns>
    ''' <remarks></remarks>
    Public Function KinematicViscosity(ByVal phase As Integer, _
                                         ByVal units As String, _
                                          Optional ByVal blIsSuperheat As Boolean = False _
                                           ) As String
        Dim eta1 As Double = 0.0

        Try
            ' Same saturated-versus-superheat choice of t and d as ThermalConductivity.
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1.0
                Else
                    d = Dl
                End If
                'Determine enthalpy, entropy, specific heat, isenthalpic expansion at saturation density and temp
                THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            End If
            'Compute viscosity and thermal conductivity
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            ' wm turns the molar density into a mass density for the division below.
            WMOLdll(x(1), wm)
            ' Outside the two-phase band, µPa·s / (mol/L × g/mol) / 100 gives cm²/s. For 150 µPa·s
            ' at 10 mol/L and 100 g/mol: 150 / 10 / 100 / 100 = 0.0015 cm²/s, the same as 150e-6
            ' Pa·s / 1000 kg/m3 = 1.5e-7 m²/s. The Else belongs to this single-line If.
            If q > 0.000001 And q < 0.999999 Then dbleta = -9999999.0 Else dbleta = dbleta / d / wm / 100.0
            If dbleta = -9999999.0 Or dbleta = 9999900.0 Then
                Return ("NA")
            Else
                If units = "E" Then
                    ' English scales the cm²/s value by the factor obtained from converting 0.0001
                    ' with CM2_to_FT2.
                    eta1 = 0.0001
                    eta1 = UnitConversion.UnitConvert(eta1, UConversion.CM2_to_FT2, 17)
                    Return FormatNumber(dbleta * eta1, 10)
                Else
                    ' SI returns cm²/s as text with ten decimals.
                    Return FormatNumber(dbleta, 10)
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Thermal Diffusivity of the given phase as a function of state conditions
    ''' </summary>
    ''' <param name="phase">"1" for Liquid "2" for Vapor</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <returns>Thermal Diffusivity</returns>
    ''' <remarks></remarks>
    Public Function ThermalDiffusivity(ByVal phase As Integer, _
                                         ByVal units As String, _
                                         Optional ByVal blIsSuperheat As Boolean = False _
                                             ) As String

        ' Picks d the same way as the other transport functions, but calls THERMdll only after
        ' TRNPRPdll and only outside the two-phase band.
        Try
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1.0
                Else
                    d = Dl
                End If
            End If
            Dim eta As Double = 0.0
            'Determine transport properties
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            WMOLdll(x(1), wm)
            ' Inside the two-phase band the marker is set and the function returns "NA".
            If q > 0.000001 And q < 0.999999 Then
                dbltcx = -9999999.0
            Else
                ' For superheat, cpcalc comes from the flash in
                ' InitiateSuperheatTrasnportProperties rather than from THERMdll.
                If Not blIsSuperheat Then
                    'Determine enthalpy, entropy, specific heat, isenthalpic expansion at saturation density and temp
                    THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
                End If
                ' W/m-K / (mol/L × J/mol-K) × 10 gives cm²/s. d in mol/L is 1000·d mol/m³, and m²
                ' to cm² is × 10000: 0.1 / 10 / 100 × 10 = 0.001 cm²/s.
                dbltcx = dbltcx / d / cpcalc * 10.0
            End If
            If dbltcx = -9999999.0 Or dbltcx = 9999900.0 Then
                Return ("NA")
            Else
                If units = "E" Then
                    ' English scales by the factor obtained from converting 0.0001 with
                    ' CM2_to_FT2, as KinematicViscosity does.
                    eta = 0.0001
                    eta = UnitConversion.UnitConvert(eta, UConversion.CM2_to_FT2, 17)
                    Return FormatNumber(dbltcx * eta, 10)
                Else
                    Return FormatNumber(dbltcx, 10)
                End If
            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Prandtl Number of the given phase as a function of state conditions
    ''' </summary>
    ''' <param name="phase">"1" for Liquid "2" for Vapor</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <returns>Prandtl Number (dimensionless)</returns>
    ''' <remarks></remarks>
    Public Function PrandtlNumber(ByVal phase As Integer, _
                                     ByVal units As String, _
                                     Optional ByVal blIsSuperheat As Boolean = False _
                                     ) As String
        ' Pr = eta·cp/k, with eta in µPa·s, cp in J/mol-K, k in W/m-K and wm in g/mol. The 1e-6
        ' from µPa·s and the 1e3 from g to kg combine into the division by 1000: 150 × 100 / 0.1 /
        ' 100 / 1000 = 1.5.
        Dim pr1 As Double = 0.0

        Try
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1.0
                Else
                    d = Dl
                End If
            End If
            ' Returns Prandtl number
            TRNPRPdll(t, d, x(1), dbleta, dbltcx, dblierr2, "", 255)
            ' Two-phase states return "NA" before THERMdll runs. THERMdll then runs even when
            ' blIsSuperheat is True, refreshing cpcalc at the shared (t, d).
            If q > 0.000001 And q < 0.999999 Then Return ("NA")
            'Determine state conditions
            THERMdll(t, d, x(1), p, e, h, s, cvcalc, cpcalc, w, hjt)
            'Determine molecular weight
            WMOLdll(x(1), wm)
            'Calculates Prandtl number
            Return Format(dbleta * cpcalc / dbltcx / wm / 1000.0, "0.00000")
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Surface Tension of the given phase as a function of state conditions
    ''' </summary>
    ''' <param name="phase">"1" for Liquid "2" for Vapor</param>
    ''' <param name="units">'E' or 'S'</param>
    ''' <returns>Surface Tension in lbf/ft or mN/m (milliNewton per Meter)</returns>
    ''' <remarks></remarks>
    Public Function SurfaceTension(ByVal phase As Integer, _
                                      ByVal units As String, _
                                      Optional ByVal blIsSuperheat As Boolean = False _
                                      ) As String
        ' Holds the converted surface tension before it is returned.
        Dim sigma As Double = 0.0
        Try
            If Not blIsSuperheat Then
                If phase = 2 Then
                    d = Dv
                    q = 1.0
                Else
                    d = Dl
                End If
            End If
            ' For q in 0..1, including the vapor case where q was just set to 1, the liquid-phase
            ' composition xliq is used; outside that range the overall composition x is used.
            If q >= 0.0 And q <= 1.0 Then
                SURFTdll(t, d, xliq(1), dblsigma, dblierr2, "", 255)
            Else
                SURFTdll(t, d, x(1), dblsigma, dblierr2, "", 255)
            End If
            If units = "E" Then
                sigma = dblsigma
                ' N/m converted to lbf/ft and returned as text.
                Return UnitConversion.UnitConvert(sigma, UConversion.N_To_LBFFT, 9)
            Else
                'Convert from N/m to milliNewtons per meter
                sigma = dblsigma / 0.001
                ' N/m / 0.001 = mN/m: 0.008 → 8.
                Return FormatNumber(sigma, 8)
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Function DielectricConstant(ByVal phase As Integer, _
                                  ByVal units As String, _
                                   Optional ByVal blIsSuperheat As Boolean = False _
                                 ) As Double

        Try

        Catch ex As Exception

        End Try

    End Function

    'Used in suction lines to initiate superheat properties
    Public Sub InitiateSuperheatTrasnportProperties(ByVal temp As Double, ByVal pressure As Double, ByVal units As String, Optional ByVal Sat_or_Sup As String = "")
        'temp = suction temp
        'pressure = suction pressure

        If units = "E" Then
            ' These conversions run before the Try, so an exception from UnitConversion reaches
            ' the caller.
            t = UnitConversion.UnitConvert(temp, UConversion.F_To_K, 9)
            p = UnitConversion.UnitConvert(pressure, UConversion.PSI_To_PA, 9) / 1000.0
        Else
            t = UnitConversion.UnitConvert(temp, UConversion.Celcius_To_Kelvin, 9)
            ' SI bar × 100 gives kPa: 3 bar → 300 kPa.
            p = pressure * 100.0
        End If

        Try
            ' TPFLSHdll sets the shared d, q, cvcalc and cpcalc, which the transport functions
            ' read when blIsSuperheat is True. A q that lands inside the two-phase band still
            ' makes them return "NA".
            TPFLSHdll(t, p, x(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cvcalc, cpcalc, w, ierr, herr, 255)
        Catch ex As Exception

        End Try
    End Sub


#End Region

End Class
