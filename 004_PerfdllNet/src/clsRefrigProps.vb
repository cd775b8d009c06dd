''' <summary>
''' Wraps a native thermodynamic property engine for refrigerants in a COM-visible class that takes
''' and returns US customary units. A caller first loads fluid files with InitializeRefProp10 or
''' InitializeRefProp, then picks a refrigerant with SetRefrigerant10 or SetRefrigerant. That step
''' fills the shared composition array mf, sets the reference state and, in SetRefrigerant10, caches
''' critical temperature, pressure and molar mass. Each property function converts °F, psia and
''' Btu/lb inputs to K, kPa and molar units through Cnvrt, calls engine routines on mf(1), scales by
''' the molar mass wm, and converts back. All values pass through shared variables such as t, p, d,
''' h, q, ierr and herr, so a call's result can depend on earlier calls.
''' </summary>
<ComClass(clsRefrigProps.ClassId, clsRefrigProps.InterfaceId, clsRefrigProps.EventsId)> _
Public Class clsRefrigProps

    ''' <summary>
    ''' Fixed identifiers that the ComClass attribute gives to the COM class, its interface and its
    ''' event interface. Changing any of them changes the identity that COM clients see.
    ''' </summary>
    Public Const ClassId As String = "9fd70fff-3108-4f5c-ae7c-c85625f3c947"
    Public Const InterfaceId As String = "6d7c98dc-82af-496d-a49d-bc6922b0f6b7"
    Public Const EventsId As String = "c96dd0af-f9a3-4360-8ac0-3d980f074bf9"

    ''' <summary>
    ''' Set to the normalised name by both SetRefrigerant methods. SetRefrigerant10 then copies it
    ''' into Refrigerant_Prev, so after that call the two are equal.
    ''' </summary>
    Public Refrigerant_Curr As String
    Public Refrigerant_Prev As String
    ''' <summary>
    ''' Only read and written through BPT. No method in this class computes or uses it.
    ''' </summary>
    Private m_BubblePointTemp As Double
    ''' <summary>
    ''' Filled by CritTemp_Press_ in °F, psia and g/mol. They keep their old values if that routine
    ''' fails.
    ''' </summary>
    Private m_CritTemp As Double
    Private m_CritPress As Double
    Private m_MolarMass As Double
    ''' <summary>
    ''' File name built by SetRefrigerant10, for example "CO2.FLD" for R744 or "R404A.mix" for
    ''' R404A. Its length is stored in size and passed to the engine beside it.
    ''' </summary>
    Private hfldnme As String = String.Empty
    Private size As Long

    ''' <summary>
    ''' Returns the first composition entry, not a stored mass fraction. It is 0 right after
    ''' SetRefrigerant10 selects a pure fluid, until a call such as Enthalpy_L sets it to 1.
    ''' </summary>
    ReadOnly Property MassFraction1() As Double
        Get
            Return mf(1)
        End Get
    End Property
    ''' <summary>
    ''' Returns the shared quality q as the last flash, or ThermalQty, left it. It is only
    ''' meaningful right after such a call.
    ''' </summary>
    ReadOnly Property Quality() As Double
        Get
            Return q
        End Get
    End Property
    ''' <summary>
    ''' Holds a caller-supplied value. No method here reads or sets m_BubblePointTemp.
    ''' </summary>
    Property BPT() As Double
        Get
            Return Me.m_BubblePointTemp
        End Get
        Set(value As Double)
            Me.m_BubblePointTemp = value
        End Set
    End Property
    ReadOnly Property CriticalTemp() As Double
        Get
            Return m_CritTemp
        End Get
    End Property
    ReadOnly Property CriticalPress() As Double
        Get
            Return m_CritPress
        End Get
    End Property
    ReadOnly Property MolarMass() As Double
        Get
            Return m_MolarMass
        End Get
    End Property

    ''' <summary>
    ''' Saturation pressure on the dew line (phase flag 2) at a given °F temperature. The engine
    ''' returns kPa; multiplying by 1000 gives Pa for PAtoPSI. Example: a result of 689.4757 kPa
    ''' becomes 689475.7 Pa, which is 100 psia. The Refrigerant argument is not used; the fluid is
    ''' whatever mf currently describes.
    ''' </summary>
    Public Function P_Dew(ByVal Refrigerant As Object, ByVal Temperature As Object) As Double
        ' An exception jumps to the empty handler and the function returns 0, so callers see 0 for
        ' an exception and -999 for an engine error.
        On Error GoTo Error_Handler
        ' Example: 32 °F becomes (32 - 32) / 1.8 + 273.15 = 273.15 K.
        Temperature = Cnvrt(Temperature, "FtoK")
        SATTdll(Temperature, mf(1), 2, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        ' On failure the -999 marker is returned as it is, before any unit conversion.
        If ierr <> 0 Then Return -999
        Return Cnvrt(p * 1000, "PAtoPSI")

Error_Handler:

    End Function

    'Liquid

    Public Function V_Liq(ByVal Refrigerant As Object, ByVal Temperature As Object) As Double
        On Error GoTo Error_Handler
        Temperature = Cnvrt(Temperature, "FtoK")
        SATTdll(Temperature, mf(1), 1, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)

        WMOLdll(mf(1), wm)
        ' Dl is scaled before ierr is checked, so a failed call still changes the shared Dl that
        ' later calls may read.
        Dl = Dl * wm
        If ierr <> 0 Then
            Return -999
        End If
        Return Cnvrt(1 / Dl, "M3KGtoCUFTLB")

Error_Handler:

    End Function

    ''' <summary>
    ''' Same as P_Dew, but phase flag 1 asks the engine for the bubble (saturated-liquid) pressure
    ''' instead of the dew pressure.
    ''' </summary>
    Public Function P_Bubble(ByVal Refrigerant As Object, ByVal Temperature As Object) As Double
        On Error GoTo Error_Handler
        Temperature = Cnvrt(Temperature, "FtoK")
        SATTdll(Temperature, mf(1), 1, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        If ierr <> 0 Then Return -999
        Return Cnvrt(p * 1000, "PAtoPSI")

Error_Handler:


    End Function
    ''' <summary>
    ''' Saturated-liquid enthalpy at a °F temperature. SATTdll supplies the liquid density Dl, and
    ''' ENTHALdll evaluates molar enthalpy at that (T, Dl) state. The result is written straight
    ''' into the function's return variable.
    ''' </summary>
    Public Function Enthalpy_L(ByVal Refrigerant As String, ByVal Temperature As Double) As Double
        On Error GoTo Error_Handler
        ' After SetRefrigerant10 picks a pure fluid, every mf entry is 0. Setting mf(1) to 1
        ' passes a one-component composition to the engine.
        If mf(1) = 0 Then mf(1) = 1
        Temperature = Cnvrt(Temperature, "FtoK")
        SATTdll(Temperature, mf(1), 1, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        ENTHALdll(Temperature, Dl, mf(1), Enthalpy_L)
        WMOLdll(mf(1), wm)
        ' Molar enthalpy in J/mol divided by g/mol gives J/g, which equals kJ/kg. Example: 232.6
        ' kJ/kg divided by 2.326 is 100 Btu/lb.
        Enthalpy_L = Enthalpy_L / wm
        Return Cnvrt(Enthalpy_L, "KJKGtoBTULB")

Error_Handler:


    End Function
    ''' <summary>
    ''' Dew-line counterpart of Enthalpy_L. It uses vapor density Dv from phase flag 2, and it
    ''' replaces the value with -999 when ierr is set before the final unit conversion.
    ''' </summary>
    Public Function Enthalpy_V(ByVal Refrigerant As String, ByVal Temperature As Double) As Double
        On Error GoTo Error_Handler
        If mf(1) = 0 Then mf(1) = 1
        Temperature = Cnvrt(Temperature, "FtoK")
        SATTdll(Temperature, mf(1), 2, p, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        ENTHALdll(Temperature, Dv, mf(1), Enthalpy_V)
        WMOLdll(mf(1), wm)
        Enthalpy_V = Enthalpy_V / wm
        If ierr <> 0 Then Enthalpy_V = -999
        Return Cnvrt(Enthalpy_V, "KJKGtoBTULB")

Error_Handler:


    End Function
    ''' <summary>
    ''' Temperature from pressure and entropy through a pressure-entropy flash. Entropy goes from
    ''' Btu/lb-°R to kJ/kg-K (×4.1868), then to J/mol-K (×wm). Pressure goes from psia to kPa
    ''' (×6894.757 then /1000; 100 psia becomes 689.476 kPa).
    ''' </summary>
    Public Function T_ps(ByVal Refrigerant As String, ByVal Pressure As Double, ByVal Entropy As Double) As Double
        On Error GoTo Error_Handler
        Entropy = Cnvrt(Entropy, "BTULBRtoKJKGK")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        wm = 0
        WMOLdll(mf(1), wm)
        Entropy = Entropy * wm
        ' All flash outputs and the error state are cleared first, so no value left by an earlier
        ' call can pass for a result of this one.
        t = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        h = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = ""

        ' The flash is tried up to three times with the same inputs, stopping at the first
        ' success. Whatever ierr the last attempt leaves decides the -999 return.
        For i As Integer = 0 To 2
            PSFLSHdll(Pressure, Entropy, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next i
        If ierr <> 0 Then Return -999
        ' A failed flash reaches the caller as -999 itself; only a real temperature goes through
        ' KtoF.
        Return Cnvrt(t, "KtoF")

Error_Handler:


    End Function
    ''' <summary>
    ''' Enthalpy from pressure and entropy. It returns h from the flash, converted from J/mol to
    ''' kJ/kg and then to Btu/lb. The Refrigerant text is matched literally here; it is not passed
    ''' through Frig.
    ''' </summary>
    Public Function E_ps(ByVal Pressure As Double, ByVal Entropy As Double, ByVal Refrigerant As String) As Double
        On Error GoTo Error_Handler
        Entropy = Cnvrt(Entropy, "BTULBRtoKJKGK")
        ' Pressure in kPa and molar entropy are rounded to one decimal before the flash. Example:
        ' 100 psia becomes 689.47572932 kPa, which is used as 689.5.
        Pressure = Math.Round(Cnvrt(Pressure, "PSItoPA") / 1000, 1)
        wm = 0
        WMOLdll(mf(1), wm)
        Entropy = Math.Round(Entropy * wm, 1)
        t = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        h = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = CStr(0)

        ' Names equal to "744" or containing "448" or "450" get the retry path below. Every other
        ' name gets a single flash attempt.
        If Refrigerant = "744" Or Refrigerant.Contains("448") Or Refrigerant.Contains("450") Then

            For i As Integer = 0 To 2
                PSFLSHdll(Pressure, Entropy, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)

                If ierr = 0 Then Exit For

                t = 0
                d = 0
                Dl = 0
                Dv = 0
                q = 0
                e = 0
                h = 0
                cvcalc = 0
                cpcalc = 0
                w = 0
                ierr = 0
                herr = CStr(0)

                ' Fallback when the flash fails. The dew and then bubble saturation calls at this
                ' pressure leave t at the bubble temperature, because the second call overwrites
                ' t. TSFLSHdll then solves from that temperature and the entropy. The next pass,
                ' if any, tries PSFLSHdll again; on the last pass the fallback's ierr is the one
                ' checked below.
                SATPdll(Pressure, mf(1), 2, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
                SATPdll(Pressure, mf(1), 1, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
                TSFLSHdll(t, Entropy, mf(1), 1, e, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
            Next i
        Else
            PSFLSHdll(Pressure, Entropy, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, h, cvcalc, cpcalc, w, ierr, herr, 255)
        End If

        If ierr <> 0 Then Return -999
        h = h / wm
        Return Cnvrt(h, "KJKGtoBTULB")

Error_Handler:


    End Function

    ''' <summary>
    ''' Isobaric specific heat at a pressure and enthalpy, from a pressure-enthalpy flash that is
    ''' retried up to three times like T_ps. Enthalpy is converted Btu/lb → kJ/kg (×2.326) → J/mol
    ''' (×wm) before the flash.
    ''' </summary>
    Public Function SpecificHeat_pe(ByVal Pressure As Double, ByVal Enthalpy As Double, ByVal Refrigerant As String) As Double
        On Error GoTo Error_Handler
        Enthalpy = Cnvrt(Enthalpy, "BTULBtoKJKG")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        wm = 0
        WMOLdll(mf(1), wm)
        Enthalpy = Enthalpy * wm
        t = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        s = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = ""

        For i As Integer = 0 To 2
            PHFLSHdll(Pressure, Enthalpy, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next i
        If ierr <> 0 Then Return -999
        ' kj/kg-K     kcal/kg-c 
        Return cpcalc * (4.184 * wm) ^ -1

Error_Handler:


    End Function
    ''' <summary>
    ''' Temperature from pressure and enthalpy, with the same flash and retries as SpecificHeat_pe.
    ''' The specific heat from that flash is also written to the optional ByRef SpecificHeat
    ''' argument.
    ''' </summary>
    Public Function T_pe(ByVal Pressure As Double, ByVal Enthalpy As Double, ByVal Refrigerant As String, Optional ByRef SpecificHeat As Double = 0) As Double
        On Error GoTo Error_Handler
        h = Cnvrt(Enthalpy, "BTULBtoKJKG")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        wm = 0
        WMOLdll(mf(1), wm)
        h = h * wm
        t = 0
        d = 0
        Dl = 0
        Dv = 0
        q = 0
        e = 0
        s = 0
        cvcalc = 0
        cpcalc = 0
        w = 0
        ierr = 0
        herr = ""

        For i As Integer = 0 To 2
            PHFLSHdll(Pressure, h, mf(1), t, d, Dl, Dv, xliq(1), xvap(1), q, e, s, cvcalc, cpcalc, w, ierr, herr, 255)
            If ierr = 0 Then Exit For
        Next i
        ' Assigned before the ierr check, so SpecificHeat is filled even when the function goes on
        ' to return -999.
        SpecificHeat = cpcalc * (4.184 * wm) ^ -1
        If ierr <> 0 Then Return -999
        Return Cnvrt(t, "KtoF")

Error_Handler:


    End Function
    ''' <summary>
    ''' Saturated state at a psia pressure for Phase 1 (bubble) or 2 (dew). SATPdll gives the
    ''' temperature and both densities, and THERMdll evaluates molar properties at that temperature
    ''' and the chosen density. Results come back through the three ByRef arguments. It has no error
    ''' handler, so an exception reaches the caller.
    ''' </summary>
    Public Sub ThermalQty(ByVal Refrigerant As String, ByVal Pressure As Double, ByVal Phase As Integer, ByRef Enthalpy As Double, ByRef Entropy As Double, ByRef Density As Double)
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        SATPdll(Pressure, mf(1), Phase, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        If Phase = 2 Then
            d = Dv
            ' Quality is set to 1 only for the vapor side. For the liquid side, q keeps whatever
            ' an earlier call left.
            q = 1
        Else
            d = Dl ' mol/L
        End If
        THERMdll(t, d, mf(1), Pressure, e, h, s, cvcalc, cpcalc, w, hjt)  ' kJ/mol-K
        WMOLdll(mf(1), wm)
        Enthalpy = h / wm
        Entropy = s / wm
        ' d in mol/L times g/mol gives kg/m³. The conversion that follows multiplies by
        ' 0.06242795, so 1000 kg/m³ comes out as about 62.43, the value in lb/ft³.
        Density = d * wm    ' kg/m3
        Enthalpy = Cnvrt(Enthalpy, "KJKGtoBTULB")
        Entropy = Cnvrt(Entropy, "KJKGKtoBTULBR")
        Density = Cnvrt(Density, "CUFTLBtoM3KG")
    End Sub
    ''' <summary>
    ''' Enthalpy at a given °F and psia. TPRHOdll finds the density with phase flag 2 (vapor root)
    ''' and starting flag 0, and ENTHALdll evaluates enthalpy there. An exception is caught and the
    ''' function returns 0.
    ''' </summary>
    Public Function E_tp(ByVal Temperature As Double, ByVal Pressure As Double, ByVal Refrigerant As String) As Double
        Try

            Temperature = Cnvrt(Temperature, "FtoK")
            Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
            TPRHOdll(Temperature, Pressure, mf(1), 2, 0, d, ierr, herr, 255.0)
            ENTHALdll(Temperature, d, mf(1), h)
            WMOLdll(mf(1), wm)
            Dv = Dv * wm
            h = h / wm
            If ierr <> 0 Then h = -999
            Return Cnvrt(h, "KJKGtoBTULB")
        Catch ex As Exception
            ex.ToString()
        End Try


    End Function
    ''' <summary>
    ''' Entropy counterpart of E_tp. It uses the same vapor-root density and converts J/mol-K to
    ''' kJ/kg-K (÷wm), then to Btu/lb-°R (÷4.1868).
    ''' </summary>
    Public Function S_tp(ByVal Temperature As Double, ByVal Pressure As Double, ByVal Refrigerant As String) As Double
        Try

            Temperature = Cnvrt(Temperature, "FtoK")
            Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
            TPRHOdll(Temperature, Pressure, mf(1), 2, 0, d, ierr, herr, 255.0)
            ENTROdll(Temperature, d, mf(1), s)
            WMOLdll(mf(1), wm)
            Dv = Dv * wm
            s = s / wm
            If ierr <> 0 Then s = -999
            Return Cnvrt(s, "KJKGKtoBTULBR")
        Catch ex As Exception
            ex.ToString()
        End Try
    End Function

    ''' <summary>
    ''' Bubble temperature (phase flag 1) at a psia pressure, returned in °F. Example: 273.15 K
    ''' becomes 1.8 × 0 + 32 = 32 °F.
    ''' </summary>
    Public Function T_Bubble(ByVal Refrigerant As String, ByVal Pressure As Double) As Double
        On Error GoTo Error_Handler
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        SATPdll(Pressure, mf(1), 1, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        If ierr <> 0 Then Return -999
        Return Cnvrt(t, "KtoF")

Error_Handler:


    End Function
    ''' <summary>
    ''' Dew temperature (phase flag 2) at a psia pressure. Unlike T_Bubble, it converts t to °F
    ''' without checking ierr.
    ''' </summary>
    Public Function T_Dew(ByVal Refrigerant As String, ByVal Pressure As Double) As Double
        On Error GoTo Error_Handler
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        SATPdll(Pressure, mf(1), 2, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)
        Return Cnvrt(t, "KtoF")

Error_Handler:


    End Function
    ''' <summary>
    ''' Overload that runs a full temperature-pressure flash instead of a saturation call. The
    ''' returned enthalpy is for the equilibrium state at (T, P), whether that state is liquid,
    ''' vapor or two-phase.
    ''' </summary>
    Public Function Enthalpy_V(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        On Error GoTo Error_Handler
        Temperature = Cnvrt(Temperature, "FtoK")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        TPFLSHdll(Temperature, Pressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, Enthalpy_V, s, cv, cp, w, ierr, herr, 255)
        WMOLdll(mf(1), wm)
        Enthalpy_V = Enthalpy_V / wm
        If ierr <> 0 Then Enthalpy_V = -999
        Return Cnvrt(Enthalpy_V, "KJKGtoBTULB")

Error_Handler:


    End Function
    ''' <summary>
    ''' Same computation as the three-argument Enthalpy_V: flash at (T, P), divide by wm, set -999
    ''' on error, then convert to Btu/lb.
    ''' </summary>
    Public Function Enthalpy_SystemReport(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        On Error GoTo Error_Handler
        Temperature = Cnvrt(Temperature, "FtoK")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        TPFLSHdll(Temperature, Pressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, Enthalpy_SystemReport, s, cv, cp, w, ierr, herr, 255)
        WMOLdll(mf(1), wm)
        Enthalpy_SystemReport = Enthalpy_SystemReport / wm
        If ierr <> 0 Then Enthalpy_SystemReport = -999
        Return Cnvrt(Enthalpy_SystemReport, "KJKGtoBTULB")

Error_Handler:


    End Function
    ''' <summary>
    ''' Specific volume from the vapor density that the (T, P) flash returns. Dv × wm gives kg/m³,
    ''' its inverse gives m³/kg, and the conversion gives ft³/lb.
    ''' </summary>
    Public Function Vapor_Vol(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        On Error GoTo Error_Handler
        Temperature = Cnvrt(Temperature, "FtoK")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        TPFLSHdll(Temperature, Pressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
        WMOLdll(mf(1), wm)
        Dv = Dv * wm
        If ierr <> 0 Then Dv = -999
        Return Cnvrt(1 / Dv, "M3KGtoCUFTLB")
Error_Handler:

    End Function
    ''' <summary>
    ''' Vapor-root entropy at (T, P), found the same way as in S_tp. TempEntrLiq is fixed at 0, so
    ''' the sum equals the vapor entropy alone.
    ''' </summary>
    Public Function Entropy_V(ByVal Refrigerant As String, ByVal Temperature As Double, ByVal Pressure As Double) As Double
        On Error GoTo Error_Handler
        Dim TempEntrVap As Double
        Dim TempEntrLiq As Double
        Temperature = Cnvrt(Temperature, "FtoK")
        Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
        TPRHOdll(Temperature, Pressure, mf(1), 2, 0, d, ierr, herr, 255.0)
        ENTROdll(Temperature, d, mf(1), TempEntrVap)
        WMOLdll(mf(1), wm)
        TempEntrVap = TempEntrVap / wm
        If ierr <> 0 Then TempEntrVap = -999
        TempEntrLiq = 0
        Return Cnvrt(TempEntrVap + TempEntrLiq, "KJKGKtoBTULBR")

Error_Handler:

    End Function
    ''' <summary>
    ''' Shared unit converter selected by an exact, case-sensitive code such as "FtoK" or "PSItoPA".
    ''' It has no declared return type, so it returns Object, which callers convert implicitly to
    ''' Double. Any code not listed falls to Case Else and returns -1.
    ''' </summary>
    Public Function Cnvrt(ByVal Inpt As Double, ByVal conv As String)
        Select Case conv
            Case "CtoF"
                Return 1.8 * Inpt + 32
            Case "FtoC"
                Return (Inpt - 32) / 1.8
            Case "CtoK"
                Return Inpt + 273.15
            Case "KtoC"
                Return Inpt - 273.15
            Case "CtoR"
                Return (Inpt + 273.15) * 1.8
            Case "RtoC"
                Return Inpt / 1.8 - 273.15
            Case "KtoR"
                Return Inpt * 1.8
            Case "RtoK"
                Return Inpt / 1.8
            Case "M3KGtoCUFTLB"
                Return Inpt / 0.06242795
            Case "CUFTLBtoM3KG"
                Return Inpt * 0.06242795
            Case "KGM3toLBCUFT"
                Return Inpt / 16.01847
            Case "LBCUFTtoKGM3"
                Return Inpt * 16.01847
            Case "BARtoPSI"
                Return Inpt / 0.0689474
            Case "PSItoBAR"
                Return Inpt * 0.0689474
            Case "KJKGtoBTULB"
                Return Inpt / 2.326
            Case "BTULBtoKJKG"
                Return Inpt * 2.326
            Case "KJKGKtoBTULBR"
                Return Inpt / 4.1868
            Case "BTULBRtoKJKGK"
                Return Inpt * 4.1868
            Case "MStoFTSEC"
                Return Inpt / 0.3048
            Case "FTSECtoMS"
                Return Inpt * 0.3048
            Case "WtoKW"
                Return Inpt / 1000
            Case "KWtoW"
                Return Inpt * 1000
            Case "KWtoBTUH"
                Return Inpt / 0.00029307112
            Case "BTUHtoKW"
                Return Inpt * 0.00029307112
            Case "WtoBTUH"
                Return Inpt / 0.29307112
            Case "BTUHtoW"
                Return Inpt * 0.29307112
            Case "BTUHtokCalh"
                Return Inpt * 0.251995697896749
            Case "M3StoCFTH"
                Return Inpt / 0.00787
            Case "CFTHtoM3S"
                Return Inpt * 0.00787
            Case "EERtoCOP"
                Return Inpt * 0.29307112
            Case "COPtoEER"
                Return Inpt / 0.29307112
            Case "LBStoKGS"
                Return Inpt * 0.45359 / 60
            Case "LBStoKGH"
                Return Inpt * 0.45359
            Case "KGStoLBS"
                Return Inpt / 0.45359
            Case "LBHtoKGS"
                Return Inpt * 0.000125997
            Case "LBHtoGS"
                Return Inpt * 0.125997
            Case "KGStoLBH"
                Return Inpt / 0.000125997
            Case "KtoF"
                ' Example: 373.15 K gives 1.8 × 100 + 32 = 212 °F, and FtoK below reverses it
                ' exactly.
                Return 1.8 * (Inpt - 273.15) + 32
            Case "FtoK"
                Return (Inpt - 32) / 1.8 + 273.15
            Case "PSItoPA"
                Return Inpt * 6894.7572932
            Case "PSItoMPA"
                Return Inpt * 0.0068947572932
            Case "PAtoPSI"
                Return Inpt / 6894.7572932
            Case "GPMtoM3H"
                Return Inpt * 0.22712470704
            Case "KGHtoLBH"
                Return Inpt * 2.20462
            Case "GStoLBH"
                Return Inpt / 0.125997
            Case Else
                Return -1
        End Select
    End Function
    ''' <summary>
    ''' Normalises a refrigerant designation. It trims and uppercases the text, removes hyphens, and
    ''' prefixes "R" only for the numbers listed. Example: "134a" becomes "134A" and then "R134A";
    ''' "r-134a" becomes "R134A" by uppercasing alone and is returned unchanged. Any name not listed
    ''' is returned in its uppercased, hyphen-free form.
    ''' </summary>
    Public Function Frig(ByVal Refrigerant As String) As String
        Refrigerant = Trim(UCase(Refrigerant))
        If Refrigerant.Contains("-") Then
            Refrigerant = Refrigerant.Replace("-", "")
        End If


        If Refrigerant = "22" Or
            Refrigerant = "134A" Or
            Refrigerant = "245fa" Or
            Refrigerant = "245FA" Or
            Refrigerant = "404A" Or
            Refrigerant = "502" Or
            Refrigerant = "12" Or
            Refrigerant = "507" Or
            Refrigerant = "407C" Or
            Refrigerant = "410A" Or
            Refrigerant = "11" Or
            Refrigerant = "290" Or
            Refrigerant = "23" Or
            Refrigerant = "407A" Or
            Refrigerant = "407H" Or
            Refrigerant = "744" Or
            Refrigerant = "717" Or
            Refrigerant = "407F" Or
            Refrigerant = "448A" Or
            Refrigerant = "449A" Or
            Refrigerant = "452A" Or
            Refrigerant = "452B" Or
            Refrigerant = "454B" Or
            Refrigerant = "454A" Or
            Refrigerant = "454C" Or
            Refrigerant = "455A" Or
            Refrigerant = "450A" Or
            Refrigerant = "452A" Or
            Refrigerant = "32" Or
            Refrigerant = "513A" Then
            Frig = "R" & Refrigerant
        Else
            Frig = Refrigerant
        End If
    End Function
    ''' <summary>
    ''' Loads all 19 fluid files listed in Components with the mixing rules from HMX.BNC and
    ''' reference state "ASH", then selects R22. blnSuccess reports whether setup succeeded. An
    ''' exception also yields False, not an error for the caller.
    ''' </summary>
    Public Sub InitializeRefProp10(ByRef blnSuccess As Boolean)
        Try
            Dim nz As Long
            nz = RefpropDirectory.Length
            ' Sets the engine's search path from RefpropDirectory before any fluid file is loaded.
            ' SETUPdll below depends on that path.
            SETPATHdll(RefpropDirectory, 255 - nz.ToString.Length)
            Dim Components As String = ""
            Components = FluidsDirectory & "PROPANE.FLD|R32.FLD|R125.FLD|R134A.FLD|R143A.FLD|R12.FLD|R22.FLD|ISOBUTAN.FLD|CO2.FLD|AMMONIA.FLD|R123.FLD|BUTANE.FLD|R115.FLD|R152A.FLD|R124.FLD|R142B.FLD|R1233ZDE.FLD|R1234YF.FLD|R1234ZEE.FLD"

            ' Must equal the number of "|"-separated file names in Components, which is 19.
            nc = 19
            hfmix = FluidsDirectory & "HMX.BNC"
            hrf = "ASH"
            ierr = 0
            herr = ""

            ' The trailing integers are the string buffer lengths handed to the engine, for
            ' example 3 for the three-letter reference code in hrf.
            SETUPdll(nc, Components, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)

            ' Error code 117 is treated as success, the same as 0.
            If ierr = 0 Or ierr = 117 Then  'Must run R22 to get b normal flash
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
    ''' Selects the active refrigerant after InitializeRefProp10. Pure fluids are chosen by file
    ''' through SETFLUIDSdll, and mixtures by a ".mix" file through SETMIXTUREdll. It then applies
    ''' the reference state, builds saturation splines for mf and refreshes the cached critical
    ''' values. Names outside both lists skip fluid selection, so the previous fluid stays loaded
    ''' while mf is cleared. Exceptions are rethrown.
    ''' </summary>
    Public Sub SetRefrigerant10(ByVal RefrigerantName As String, Optional IsInitRefprop As Boolean = False)
        Try
            RefrigerantName = Frig(RefrigerantName)
            Refrigerant_Curr = RefrigerantName

            Dim blnOK As Boolean = False
            If Refrigerant_Prev <> Refrigerant_Curr Then
                Refrigerant_Prev = Refrigerant_Curr
            End If
            ' Clears the composition before each selection, so nothing from a previous mixture
            ' survives. For pure fluids mf stays all zero after this call.
            For i As Integer = 0 To 20
                mf(i) = 0
            Next i
            ierr = 0
            Select Case RefrigerantName
                Case "R12", "R22", "R32", "R134a", "R134A", "R123", "R290", "R600A", "R744", "R717", "R245fa", "R245FA"
                    Select Case RefrigerantName
                        Case "R290"
                            hfldnme = ("PROPANE.FLD")
                        Case "R600A"
                            hfldnme = ("ISOBUTAN.FLD")
                        Case "R744"
                            hfldnme = ("CO2.FLD")
                        Case "R717"
                            hfldnme = ("AMMONIA.FLD")
                        Case Else
                            hfldnme = RefrigerantName & ".FLD"
                    End Select
                    size = hfldnme.Length
                    SETFLUIDSdll(hfldnme, ierr, size)
                Case "R404A", "R407C", "R410A", "R422D", "R507A", "R507", "R422A", "R417A", "R427A", "R407A", "R407F", "R502", "R401A", "R401B", "R402A", "R402B", "R408A", "R409A", "R448A", "R449A", "R450A", "R452A", "R452B", "R454B", "R513A", "R407H", "R454A", "R454C", "R455A"
                    If RefrigerantName = "R507" Then
                        ' R507 is mapped to the name "R507A" without a ".mix" extension. Every
                        ' other mixture in this branch gets ".mix" added.
                        hfldnme = RefrigerantName & "A"
                    Else
                        hfldnme = RefrigerantName & ".mix"
                    End If
                    size = hfldnme.Length
                    ierr = 0
                    SETMIXTUREdll(hfldnme, mf(1), ierr, size)
            End Select

            ' Applies the "ASH" reference state from hrf and then builds saturation splines. Both
            ' depend on the fluid or mixture just selected, so their order after the Select
            ' matters.
            SETREFdll(hrf, 2, mf(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)

            SATSPLNdll(mf(1), ierr, herr, 255)
            ' Fills m_CritTemp, m_CritPress and m_MolarMass for the new refrigerant.
            CritTemp_Press_()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Older setup path. SetRefrigerant builds the file list, component count and composition, and
    ''' SETUPdll then loads only those files. The reference state is applied only when setup
    ''' succeeds. blnSuccess is set only on success and stays at its incoming value otherwise.
    ''' Exceptions are swallowed.
    ''' </summary>
    Public Sub InitializeRefProp(ByVal RefrigerantName As String, Optional ByRef blnSuccess As Boolean = False)
        Try
            SetRefrigerant(RefrigerantName, hfld, hmxnme)
            hfmix = FluidsDirectory & "HMX.BNC"
            hrf = "ASH"
            ' ierr starts at -1, so success is reported only when the engine writes 0 back.
            ierr = -1
            herr = ""
            SETUPdll(nc, hfld, hfmix, hrf, ierr, herr, 10000, 255, 3, 255)
            If ierr = 0 Then blnSuccess = True
            If ierr = 0 Then
                hRef = 0
                sRef = 0
                TRef = 0
                pRef = 0
                ierr = -1
                herr = ""
                SETREFdll(hrf, 2, mf(1), hRef, sRef, TRef, pRef, ierr, herr, 3, 255)
            End If
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the "|"-separated fluid file list in hfld, the component count nc and the composition
    ''' in mf(1..nc) for SetUp-based loading. Mixtures also return a mixture file path in hmxnme.
    ''' Matching is case-sensitive after an "R" prefix and hyphen removal. For example, "R600A"
    ''' matches no case and leaves hfld and nc as they were.
    ''' </summary>
    Public Sub SetRefrigerant(ByVal RefrigerantName As String, ByRef hfld As String, Optional ByRef hmxnme As String = "")
        Try
            Refrigerant_Curr = RefrigerantName
            Dim i As Integer
            For i = 0 To 20
                mf(i) = 0
            Next i
            If Not RefrigerantName.StartsWith("R") Then RefrigerantName = "R" & RefrigerantName
            If RefrigerantName.Contains("-") Then RefrigerantName = RefrigerantName.Replace("-", "")
            Select Case RefrigerantName
                Case "R12" : hfld = FluidsDirectory & "R12.FLD|" : nc = 1
                Case "R22" : hfld = FluidsDirectory & "R22.FLD|" : nc = 1
                Case "R32" : hfld = FluidsDirectory & "R32.FLD|" : nc = 1
                Case "R134a" : hfld = FluidsDirectory & "R134A.FLD|" : nc = 1
                Case "R134A" : hfld = FluidsDirectory & "R134A.FLD|" : nc = 1
                Case "R123" : hfld = FluidsDirectory & "R123.FLD|" : nc = 1
                Case "R245fa", "R245FA" : hfld = FluidsDirectory & "R245FA|" : nc = 1
                Case "R290" : hfld = FluidsDirectory & "PROPANE.FLD|" : nc = 1
                Case "R600a" : hfld = FluidsDirectory & "ISOBUTAN.FLD|" : nc = 1
                Case "R744" : hfld = FluidsDirectory & "CO2.FLD|" : nc = 1
                Case "R717" : hfld = FluidsDirectory & "AMMONIA.FLD|" : nc = 1
                Case "R404A"
                    hmxnme = MixturesDirectory & "R404A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R143A.FLD|"
                    ' Composition fractions in the same order as the files in hfld. For R410A
                    ' below, for example, 0.6976 + 0.3024 = 1.
                    mf(1) = 0.357816784026318 : mf(2) = 0.0382639950410712 : mf(3) = 0.603919220932611 : nc = 3
                Case "R407C"
                    hmxnme = MixturesDirectory & "R407C.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|"
                    mf(1) = 0.381109419953993 : mf(2) = 0.179558888662016 : mf(3) = 0.439331691383991 : nc = 3
                Case "R410A" : hmxnme = MixturesDirectory & "R410A.mix" : hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" : mf(1) = 0.697614699375863 : mf(2) = 0.302385300624138 : nc = 2
                Case "R422D"
                    hmxnme = MixturesDirectory & "R422D.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "ISOBUTAN.FLD|"
                    mf(1) = 0.596291711495645 : mf(2) = 0.339399053279791 : mf(3) = 0.064309235224564 : nc = 3
                Case "R507A" : hmxnme = MixturesDirectory & "R507A.mix" : hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|" : mf(1) = 0.411839711774438 : mf(2) = 0.588160288225562 : nc = 2
                Case "R507" : hmxnme = MixturesDirectory & "R507A.mix" : hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|" : mf(1) = 0.411839711774438 : mf(2) = 0.588160288225562 : nc = 2
                Case "R513A" : hmxnme = MixturesDirectory & "R513A.mix" : hfld = FluidsDirectory & "R1234YF.FLD|" & FluidsDirectory & "R134A.FLD|" : mf(1) = 0.532425755929735 : mf(2) = 0.467574244070265 : nc = 2
                Case "R422A"
                    hmxnme = MixturesDirectory & "R422A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "ISOBUTAN.FLD|"
                    mf(1) = 0.805501067600345 : mf(2) = 0.128043250123554 : mf(3) = 0.0664556822761011 : nc = 3
                Case "R417A"
                    hmxnme = MixturesDirectory & "R417A.mix"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "BUTANE.FLD|"
                    mf(1) = 0.414456113615123 : mf(2) = 0.523100248809492 : mf(3) = 0.0624436375753851 : nc = 3
                Case "R427A"
                    hmxnme = MixturesDirectory & "R427A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|" & FluidsDirectory & "R134A.FLD|"
                    mf(1) = 0.260775797534104 : mf(2) = 0.188391404795509 : mf(3) = 0.107618901019853 : mf(4) = 0.443213896650535 : nc = 4
                Case "R407A"
                    hmxnme = MixturesDirectory & "R407A.MIX"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|"
                    mf(1) = 0.346419854360797 : mf(2) = 0.300315552114308 : mf(3) = 0.353264593524896 : nc = 3
                Case "R502" : hmxnme = MixturesDirectory & "R502.MIX" : hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R115.FLD|" : mf(1) = 0.629994467193889 : mf(2) = 0.370005532806111 : nc = 2
                Case "R401A"
                    hmxnme = MixturesDirectory & "R401A.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R152A.FLD|" & FluidsDirectory & "R124.FLD|"
                    mf(1) = 0.578854210704231 : mf(2) = 0.185871453986601 : mf(3) = 0.235274335309169 : nc = 3
                Case "R401B"
                    hmxnme = MixturesDirectory & "R401B.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R152A.FLD|" & FluidsDirectory & "R124.FLD|"
                    mf(1) = 0.654924685341436 : mf(2) = 0.154607382276918 : mf(3) = 0.190467932381646 : nc = 3
                Case "R402A"
                    hmxnme = MixturesDirectory & "R402A.MIX"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "PROPANE.FLD|" & FluidsDirectory & "R22.FLD|"
                    mf(1) = 0.507659889396724 : mf(2) = 0.0460590346231213 : mf(3) = 0.446281075980154 : nc = 3
                Case "R402B"
                    hmxnme = MixturesDirectory & "R402B.MIX"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "PROPANE.FLD|" & FluidsDirectory & "R22.FLD|"
                    mf(1) = 0.299858744498276 : mf(2) = 0.0429562491180057 : mf(3) = 0.657185006383719 : nc = 3
                Case "R408A"
                    hmxnme = MixturesDirectory & "R408A.MIX"
                    hfld = FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R143A.FLD|" & FluidsDirectory & "R22.FLD|"
                    mf(1) = 0.0507496395780536 : mf(2) = 0.476277681499092 : mf(3) = 0.472972678922854 : nc = 3
                Case "R409A"
                    hmxnme = MixturesDirectory & "R409A.MIX"
                    hfld = FluidsDirectory & "R22.FLD|" & FluidsDirectory & "R124.FLD|" & FluidsDirectory & "R142B.FLD|"
                    mf(1) = 0.676088021274302 : mf(2) = 0.178481953421098 : mf(3) = 0.1454300253046 : nc = 3
                Case "R407F"
                    hmxnme = MixturesDirectory & "R407F.mix"
                    hfld = FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R32.FLD|"
                    mf(1) = 0.321696210133311 : mf(2) = 0.205109095413331 : mf(3) = 0.473194694453358 : nc = 3
                Case "R407H"
                    hmxnme = MixturesDirectory & "R407H.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|"
                    mf(1) = 0.494142500802254 : mf(2) = 0.098856483908074 : mf(3) = 0.407001015289672 : nc = 3
                Case "R448A"
                    hmxnme = MixturesDirectory & "R448A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R1234YF.FLD|" & FluidsDirectory & "R1234ZE.FLD|"
                    mf(1) = 0.431218200546681 : mf(2) = 0.186914130857002 : mf(3) = 0.177586673023415 : mf(4) = 0.151319255979928 : mf(5) = 0.0529617395929749 : nc = 5
                Case "R449A"
                    hmxnme = MixturesDirectory & "R448A.mix"
                    hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R1234YF.FLD|" & FluidsDirectory & "R134A.FLD|"
                    mf(1) = 0.407364566995509 : mf(2) = 0.179481207732065 : mf(3) = 0.193480840388364 : mf(4) = 0.219673384884062 : nc = 4
                Case "R450A" : hmxnme = MixturesDirectory & "R450A.mix" : hfld = FluidsDirectory & "R134A.FLD|" & FluidsDirectory & "R1234ZE.FLD|" : mf(1) = 0.447322067369848 : mf(2) = 0.552677932630152 : nc = 2
                Case "R452A" : hmxnme = MixturesDirectory & "R452A.mix" : hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R1234YF.FLD|" : mf(1) = 0.218864360337465 : mf(2) = 0.508837870465814 : mf(3) = 0.272297769196721 : nc = 3
                Case "R452B" : hmxnme = MixturesDirectory & "R452B.mix" : hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R125.FLD|" & FluidsDirectory & "R1234YF.FLD|" : mf(1) = 0.818120887848959 : mf(2) = 0.0370497917282089 : mf(3) = 0.144829320422832 : nc = 3
                Case "R454B" : hmxnme = MixturesDirectory & "R454B.mix" : hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|" : mf(1) = 0.829247912869081 : mf(2) = 0.170752087130919 : nc = 2
                Case "R454A" : hmxnme = MixturesDirectory & "R454A.mix" : hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|" : mf(1) = 0.54136 : mf(2) = 0.45864 : nc = 2
                Case "R454C" : hmxnme = MixturesDirectory & "R454C.mix" : hfld = FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|" : mf(1) = 0.37515 : mf(2) = 0.62485 : nc = 2
                Case "R455A" : hmxnme = MixturesDirectory & "R455A.mix" : hfld = FluidsDirectory & "CO2.FLD|" & FluidsDirectory & "R32.FLD|" & FluidsDirectory & "R1234YF.FLD|" : mf(1) = 0.059613 : mf(2) = 0.36142 : mf(3) = 0.57897 : nc = 3
            End Select
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub
    ''' <summary>
    ''' Saturated-liquid enthalpy at a psia pressure, using the current mf. The shared p holds kPa
    ''' afterwards. An exception is caught and the function returns 0.
    ''' </summary>
    Public Function E_P_Bubble_(ByVal Pressure As Double) As Double
        Try
            p = Cnvrt(Pressure, "PSItoPA") / 1000
            SATPdll(p, mf(1), 1, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)

            ENTHALdll(t, Dl, mf(1), h)
            WMOLdll(mf(1), wm)
            h = h / wm
            Return Cnvrt(h, "KJKGtoBTULB")
        Catch ex As Exception
        End Try

        Exit Function
    End Function
    ''' <summary>
    ''' Dew-side counterpart of E_P_Bubble_. It evaluates enthalpy at the vapor density Dv that
    ''' SATPdll gives for phase flag 2.
    ''' </summary>
    Public Function E_P_Dew_(ByVal Pressure As Double) As Double
        Try
            p = Cnvrt(Pressure, "PSItoPA") / 1000
            SATPdll(p, mf(1), 2, t, Dl, Dv, xliq(1), xvap(1), ierr, herr, 255)

            ENTHALdll(t, Dv, mf(1), h)
            WMOLdll(mf(1), wm)
            h = h / wm
            Return Cnvrt(h, "KJKGtoBTULB")
        Catch ex As Exception
        End Try

        Exit Function
    End Function
    ''' <summary>
    ''' Returns the bulk density from the (T, P) flash, d × wm in kg/m³, with no conversion to US
    ''' units. An exception yields 0.
    ''' </summary>
    Public Function SuperHeatVolume_(ByVal Temperature As Double, ByVal Pressure As Double) As Double
        Try
            Temperature = Cnvrt(Temperature, "FtoK")
            Pressure = Cnvrt(Pressure, "PSItoPA") / 1000
            TPFLSHdll(Temperature, Pressure, mf(1), d, Dl, Dv, xliq(1), xvap(1), q, e, h, s, cv, cp, w, ierr, herr, 255)
            WMOLdll(mf(1), wm)
            d = d * wm
            Return d
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Caches critical temperature (°F), critical pressure (psia) and molar mass (g/mol) for the
    ''' current mf. Example: a critical pressure of 6894.757 kPa becomes 6894757 Pa, which is 1000
    ''' psia. Exceptions are swallowed, leaving the previous cached values.
    ''' </summary>
    Public Sub CritTemp_Press_()
        Try
            ierr = 0
            wm = 0
            CRITPdll(mf(1), t, p, d, ierr, herr, 255)
            WMOLdll(mf(1), wm)
            m_CritTemp = Cnvrt(t, "KtoF")
            m_CritPress = Cnvrt(p * 1000, "PAtoPSI")
            m_MolarMass = wm

        Catch ex As Exception
        End Try
    End Sub


End Class
