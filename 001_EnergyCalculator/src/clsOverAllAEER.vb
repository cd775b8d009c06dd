' Stores and computes the figures of a bin-by-bin energy analysis for a primary compressor with
' mechanical subcooling. Ambient-temperature inputs and per-bin results live in parallel arrays
' that are exposed through properties. A separate set of Compute functions turns scalar inputs
' into single results, and some outputs feed later steps: capacity gain feeds power gain, power
' gain feeds total power, total power feeds EER, and EER feeds the bin efficiency term. The
' Compute functions never touch the arrays, so a caller must run them bin by bin and store each
' result itself. Most results are rounded by formatting to text and parsing back, which depends on
' the culture set in the constructor.
Imports System.Math
Imports ADODB
Imports PerfdllNet
Imports clsCommonUtility
Public Class clsOverAllAEER
    ''' <summary>
    ''' Upper bound, not a count, so each per-bin array below starts with 37 zeroed elements
    ''' (indices 0 to 36). It is read only while the fields are initialised, so changing it later
    ''' resizes nothing.
    ''' </summary>
    Private intconst As Integer = 36
    Private dblAmbientTemp(intconst) As Double
    Private dblTimeSpentAtTemp(intconst) As Double
    ''' <summary>
    ''' Bin hours are whole numbers, which matches the Integer BinHrs parameter of
    ''' ComputeAnnualEnergyUsed. The fractional TimeSpentAtTemp array is what ComputeBinEffys takes
    ''' instead.
    ''' </summary>
    Private intBinHours(intconst) As Integer
    Private dblCondTemp(intconst) As Double
    Private dblPrimaryCompressorDesignCapacity(intconst) As Double
    Private dblEconoORTotalSubcooling(intconst) As Double
    Private dblEnthalpyAtCondTemp(intconst) As Double
    Private dblLiquidTemp(intconst) As Double
    Private dblEnthalpyAtLiquidTemp(intconst) As Double
    Private dblMechSubcoolingTemp(intconst) As Double
    Private dblMassFlowRate(intconst) As Double
    Private dblPrimaryCompressorCapacityNoSC(intconst) As Double
    Private dblPrimaryCompressorCapacityWithSC(intconst) As Double

    Private dblCapacityGainFromMsc(intconst) As Double
    Private dblPrimaryCompressorPower(intconst) As Double
    Private dblPrimaryCompressorRuntime(intconst) As Double
    Private dblSubcoolingCapacity(intconst) As Double
    Private dblSubcoolingPower(intconst) As Double
    Private dblMechscCompressorActualPower_Runtime(intconst) As Double
    Private dblPowerGainFromMsc(intconst) As Double
    Private dblTotalPower(intconst) As Double
    Private dblTotalPower_ForEER(intconst) As Double
    Private dblEER(intconst) As Double
    Private dblBinEffys(intconst) As Double
    ''' <summary>
    ''' The only scalar result. No code in this class computes it, so it holds whatever a caller
    ''' assigns through TotalOverallAEER.
    ''' </summary>
    Private dblTotalOverallAEER As Double
    ''' <summary>
    ''' Integer arrays match the Integer results of ComputeAnnualEnergyUsed and
    ''' ComputeTotalAnnualEnergyUsed, so stored energy values are already rounded to whole units.
    ''' </summary>
    Private intTotalAnnualEnergyUsed(intconst) As Integer
    Private intTotalAnnualEnergyUsed_MechnicalSubcooling(intconst) As Integer
    Private intTotalAnnualEnergyUsed_Primary(intconst) As Integer
    Private dblPrimaryCompressorActualPower_Runtime(intconst) As Double
    Private dblMechSubcoolingRuntime(intconst) As Double

    Public Sub New()
        Try
            ' Every Compute function rounds through Format and CDbl, both of which follow the
            ' current culture. Fixing en-US makes the decimal point a period, so a string such as
            ' "10.46" parses back to the same number. The change applies to the whole calling
            ' thread, not only to this object.
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")

        Catch exp As Exception
            ' If the culture cannot be created, the failure is ignored and the thread keeps its
            ' previous culture.
            Dim ss As String = ""
        End Try
    End Sub
    ''' <summary>
    ''' Each property returns and replaces the array reference itself. Writing into the returned
    ''' array changes this object's data directly, and the setter accepts an array of any length,
    ''' including Nothing.
    ''' </summary>
    Public Property AmbientTemp() As Double()
        Get
            Return dblAmbientTemp
        End Get
        Set(ByVal value As Double())
            dblAmbientTemp = value
        End Set
    End Property

    Public Property TimeSpentAtTemp() As Double()
        Get
            Return dblTimeSpentAtTemp
        End Get
        Set(ByVal value As Double())
            dblTimeSpentAtTemp = value
        End Set
    End Property

    Public Property BinHours() As Integer()
        Get
            Return intBinHours
        End Get
        Set(ByVal value As Integer())
            intBinHours = value
        End Set
    End Property

    Public Property CondTemp() As Double()
        Get
            Return dblCondTemp
        End Get
        Set(ByVal value As Double())
            dblCondTemp = value
        End Set
    End Property

    Public Property PrimaryCompressorDesignCapacity() As Double()
        Get
            Return dblPrimaryCompressorDesignCapacity
        End Get
        Set(ByVal value As Double())
            dblPrimaryCompressorDesignCapacity = value
        End Set
    End Property

    Public Property EconoORTotalSubcooling() As Double()
        Get
            Return dblEconoORTotalSubcooling
        End Get
        Set(ByVal value As Double())
            dblEconoORTotalSubcooling = value
        End Set
    End Property

    Public Property EnthalpyAtCondTemp() As Double()
        Get
            Return dblEnthalpyAtCondTemp
        End Get
        Set(ByVal value As Double())
            dblEnthalpyAtCondTemp = value
        End Set
    End Property

    Public Property LiquidTemp() As Double()
        Get
            Return dblLiquidTemp
        End Get
        Set(ByVal value As Double())
            dblLiquidTemp = value
        End Set
    End Property

    Public Property EnthalpyAtLiquidTemp() As Double()
        Get
            Return dblEnthalpyAtLiquidTemp
        End Get
        Set(ByVal value As Double())
            dblEnthalpyAtLiquidTemp = value
        End Set
    End Property

    Public Property MechSubcoolingTemp() As Double()
        Get
            Return dblMechSubcoolingTemp
        End Get
        Set(ByVal value As Double())
            dblMechSubcoolingTemp = value
        End Set
    End Property

    Public Property MassFlowRate() As Double()
        Get
            Return dblMassFlowRate
        End Get
        Set(ByVal value As Double())
            dblMassFlowRate = value
        End Set
    End Property

    Public Property PrimaryCompressorCapacityNoSC() As Double()
        Get
            Return dblPrimaryCompressorCapacityNoSC
        End Get
        Set(ByVal value As Double())
            dblPrimaryCompressorCapacityNoSC = value
        End Set
    End Property

    Public Property PrimaryCompressorCapacityWithSC() As Double()
        Get
            Return dblPrimaryCompressorCapacityWithSC
        End Get
        Set(ByVal value As Double())
            dblPrimaryCompressorCapacityWithSC = value
        End Set
    End Property


    Public Property CapacityGainFromMsc() As Double()
        Get
            Return dblCapacityGainFromMsc
        End Get
        Set(ByVal value As Double())
            dblCapacityGainFromMsc = value
        End Set
    End Property

    Public Property PrimaryCompressorPower() As Double()
        Get
            Return dblPrimaryCompressorPower
        End Get
        Set(ByVal value As Double())
            dblPrimaryCompressorPower = value
        End Set
    End Property

    Public Property PrimaryCompressorRuntime() As Double()
        Get
            Return dblPrimaryCompressorRuntime
        End Get
        Set(ByVal value As Double())
            dblPrimaryCompressorRuntime = value
        End Set
    End Property

    Public Property SubcoolingCapacity() As Double()
        Get
            Return dblSubcoolingCapacity
        End Get
        Set(ByVal value As Double())
            dblSubcoolingCapacity = value
        End Set
    End Property

    Public Property SubcoolingPower() As Double()
        Get
            Return dblSubcoolingPower
        End Get
        Set(ByVal value As Double())
            dblSubcoolingPower = value
        End Set
    End Property

    Public Property MechscCompressorActualPower_Runtime() As Double()
        Get
            Return dblMechscCompressorActualPower_Runtime
        End Get
        Set(ByVal value As Double())
            dblMechscCompressorActualPower_Runtime = value
        End Set
    End Property
    Public Property PowerGainFromMsc() As Double()
        Get
            Return dblPowerGainFromMsc
        End Get
        Set(ByVal value As Double())
            dblPowerGainFromMsc = value
        End Set
    End Property
    Public Property TotalPower() As Double()
        Get
            Return dblTotalPower
        End Get
        Set(ByVal value As Double())
            dblTotalPower = value
        End Set
    End Property

    Public Property TotalPower_ForEER() As Double()
        Get
            Return dblTotalPower_ForEER
        End Get
        Set(ByVal value As Double())
            dblTotalPower_ForEER = value
        End Set
    End Property
    Public Property EER() As Double()
        Get
            Return dblEER
        End Get
        Set(ByVal value As Double())
            dblEER = value
        End Set
    End Property
    Public Property BinEffys() As Double()
        Get
            Return dblBinEffys
        End Get
        Set(ByVal value As Double())
            dblBinEffys = value
        End Set
    End Property
    Public Property TotalOverallAEER() As Double
        Get
            Return dblTotalOverallAEER
        End Get
        Set(ByVal value As Double)
            dblTotalOverallAEER = value
        End Set
    End Property

    Public Property TotalAnnualEnergyUsed() As Integer()
        Get
            Return intTotalAnnualEnergyUsed
        End Get
        Set(ByVal value As Integer())
            intTotalAnnualEnergyUsed = value
        End Set
    End Property

    Public Property TotalAnnualEnergyUsed_MechnicalSubcooling() As Integer()
        Get
            Return intTotalAnnualEnergyUsed_MechnicalSubcooling
        End Get
        Set(ByVal value As Integer())
            intTotalAnnualEnergyUsed_MechnicalSubcooling = value
        End Set
    End Property

    Public Property TotalAnnualEnergyUsed_Primary() As Integer()
        Get
            Return intTotalAnnualEnergyUsed_Primary
        End Get
        Set(ByVal value As Integer())
            intTotalAnnualEnergyUsed_Primary = value
        End Set
    End Property

    Public Property PrimaryCompressorActualPower_Runtime() As Double()
        Get
            Return dblPrimaryCompressorActualPower_Runtime
        End Get
        Set(ByVal value As Double())
            dblPrimaryCompressorActualPower_Runtime = value
        End Set
    End Property

    Public Property MechSubcoolingRuntime() As Double()
        Get
            Return dblMechSubcoolingRuntime
        End Get
        Set(ByVal value As Double())
            dblMechSubcoolingRuntime = value
        End Set
    End Property

    ''' <summary>
    ''' Multiplies the mass flow by the temperature drop between the condensing and liquid
    ''' temperatures, with the drop rounded to two decimals. For example, MFR 500, ECondTemp 105.456
    ''' and ELiquidTemp 95 give a drop of 10.46, so the result is 5230.
    ''' </summary>
    Public Function ComputeCapacityGainFromMsc(ByVal MFR As Double, ByVal ECondTemp As Double, ByVal ELiquidTemp As Double) As Integer
        Dim CapacityGain As Integer

        Try
            ' A liquid temperature above the condensing temperature would give a negative drop, so
            ' that case yields a gain of 0 instead.
            If ELiquidTemp > ECondTemp Then
                CapacityGain = CInt(Format(MFR * 0, "0"))
            Else
                CapacityGain = CInt(Format(MFR * CDbl(Format(ECondTemp - ELiquidTemp, "0.00")), "0"))
            End If
            Return CapacityGain
        Catch ex As Exception
            CapacityGain = 0
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Scales the subcooling power by the fraction of subcooling capacity actually used. For
    ''' example, CapGain 5230, SubCap 20000 and SubPower 4000 give 0.2615 × 4000 = 1046.
    ''' </summary>
    Public Function ComputePowerGainFromMsc(ByVal CapGain As Double, ByVal SubCap As Double, ByVal SubPower As Double) As Integer
        Dim PowerGain As Integer
        Try
            ' A zero SubCap produces an infinite or NaN quotient. That quotient fails the Integer
            ' conversion, so the catch returns 0.
            PowerGain = CInt(Format(((CapGain / SubCap) * SubPower), "0"))
            Return PowerGain
        Catch ex As Exception
            PowerGain = 0
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Adds the two powers and rounds the sum to a whole number. The result is passed on as the
    ''' TotalPower argument of ComputeEachTempEER or ComputeAnnualEnergyUsed.
    ''' </summary>
    Public Function ComputeTotalPower(ByVal SubPower As Double, ByVal PowerGain As Double) As Integer
        Dim TotalPower As Integer
        Try
            TotalPower = CInt(Format(SubPower + PowerGain, "0"))
            Return TotalPower
        Catch ex As Exception
            TotalPower = 0
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Performs exactly the same computation as ComputeTotalPower. It exists as a separate entry
    ''' point for the power total used in the EER step.
    ''' </summary>
    Public Function ComputeTotalPower_ForEER(ByVal SubPower As Double, ByVal PowerGain As Double) As Integer
        Dim TotalPower As Integer
        Try
            TotalPower = CInt(Format(SubPower + PowerGain, "0"))
            Return TotalPower
        Catch ex As Exception
            TotalPower = 0
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Divides capacity with subcooling by total power and keeps two decimals. For example, 60000 /
    ''' 4700 = 12.7659…, which becomes 12.77.
    ''' </summary>
    Public Function ComputeEachTempEER(ByVal PriCapwithSC As Double, ByVal TotalPower As Double) As Double
        Dim EachEER As Double
        Try
            EachEER = CDbl(Format(PriCapwithSC / TotalPower, "0.00"))
            Return EachEER
        Catch ex As Exception
            EachEER = 0.0
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Time fraction divided by EER, kept to nine decimals so that the many small per-bin terms
    ''' keep their precision. For example, 0.05 / 12.77 gives 0.003915427.
    ''' </summary>
    Public Function ComputeBinEffys(ByVal TimeSpent As Double, ByVal EachEER As Double) As Double
        Dim BinEffys As Double
        Try
            BinEffys = CDbl(Format(TimeSpent / EachEER, "0.000000000"))
            Return BinEffys
        Catch ex As Exception
            BinEffys = 0.0
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Adds the primary and mechanical-subcooling energies. Because the Integer and Double add as
    ''' Double, a fractional subcooling value is rounded only once, here.
    ''' </summary>
    Public Function ComputeTotalAnnualEnergyUsed(ByVal AnnualEnergy_Primary As Integer, ByVal AnnualEnergy_MechSc As Double) As Integer
        Dim AnnualEnergy As Integer
        Try
            AnnualEnergy = CInt(Format(AnnualEnergy_Primary + AnnualEnergy_MechSc, "0"))
            Return AnnualEnergy
        Catch ex As Exception
            AnnualEnergy = 0
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Multiplies power by bin hours and divides by 1000 before rounding. For example, TPower 5000
    ''' and BinHrs 120 give 600. Any product beyond the Integer range fails conversion and returns
    ''' 0.
    ''' </summary>
    Public Function ComputeAnnualEnergyUsed(ByVal BinHrs As Integer, ByVal TPower As Double) As Integer
        Dim AnnualEnergy As Integer
        Try
            AnnualEnergy = CInt(Format(TPower * BinHrs / 1000, "0"))
            Return AnnualEnergy
        Catch ex As Exception
            AnnualEnergy = 0
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Weights full power by a runtime fraction such as the one from ComputePartialLoadRunTime. For
    ''' example, 5000 × 0.8 gives 4000.
    ''' </summary>
    Public Function ComputeActualPower(ByVal TPower As Double, ByVal Runtime As Double) As Integer
        Dim ActualPower As Integer
        Try
            ActualPower = CInt(Format(TPower * Runtime, "0"))
            Return ActualPower
        Catch ex As Exception
            ActualPower = 0
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Design load divided by the compressor's capacity at the condensing temperature, left
    ''' unrounded. For example, 48000 / 60000 gives 0.8, and a capacity below the design load gives
    ''' a value above 1.
    ''' </summary>
    Public Function ComputePartialLoadRunTime(ByVal DesignCapacity As Double, ByVal CompCapacityatCond As Double) As Double
        Dim PartialLoadRunTime As Double
        Try
            ' Double division does not throw, so a zero capacity returns Infinity or NaN rather
            ' than reaching the catch.
            PartialLoadRunTime = DesignCapacity / CompCapacityatCond
            Return PartialLoadRunTime
        Catch ex As Exception
            PartialLoadRunTime = 0.0
            Return 0.0
        End Try
    End Function


End Class
