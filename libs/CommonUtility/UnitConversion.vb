''' <summary>
''' Unit conversion between the US-customary (inch-pound) units the rating data are written in and SI.
''' Inherits clsCommonUtility so that UnitConversion.Unit is the same member as clsCommonUtility.Unit
''' (files import both types and write a bare Unit).
''' </summary>
Public Class UnitConversion
    Inherits clsCommonUtility

#Region "Declarations"
    ''' <summary>
    ''' Direction of a conversion, used as UnitConvert's 3rd argument. 001's rating tables
    ''' (PerformanceData.RatingRefNoTables.vb, PerformanceData.CPIDRateTables.vb) pass SI_To_IP to put the file's US-customary values into the SI
    ''' user's units, so it takes the direction of EnumUnit.English: US-customary to SI.
    ''' </summary>
    Public Enum EnumUnitConversion
        SI_To_IP = EnumUnit.English
    End Enum

    Private Const BTUH_PER_W As Double = 3.412142
    Private Const PSI_PER_BAR As Double = 14.5037738
    Private Const PA_PER_PSI As Double = 6894.757
    Private Const LB_PER_KG As Double = 2.20462262
    Private Const KCAL_PER_BTU As Double = 0.2519958
    Private Const KW_PER_TON As Double = 3.516853
#End Region

#Region "Methods"
    ''' <summary>
    ''' Converts Value by the kind named in Conversion. Kinds whose name gives a direction
    ''' (FahrenheitToCelsius, TemperatureToSI, FromBTUToW, PsiToPascal, ...) convert that way whatever
    ''' the 3rd argument. The other kinds take the direction from UnitType: 1 (EnumUnit.English and its
    ''' aliases, UnitSystem.English, EnumUnitConversion.SI_To_IP) means Value is in US-customary units and is converted to SI; any
    ''' other value (0, 2 = EnumUnit.SI/Metric) converts SI to US-customary.
    ''' SI units: degC, K, bar, W, kg/h (MassFlow, Kg_Hr), g/s (Massflow_gsec, Lb_Hr), kW.
    ''' </summary>
    Public Shared Function UnitConvert(ByVal Value As Double, ByVal Conversion As UConversion, ByVal UnitType As Integer) As Double
        Dim blnToSI As Boolean = (UnitType = EnumUnit.English)
        Select Case Conversion
            ' --- absolute temperature, direction from UnitType ---
            Case UConversion.Temperature, UConversion.Temperature_dTF, UConversion.UC_TEMPERATURE
                Return If(blnToSI, FToC(Value), CToF(Value))
            ' --- absolute temperature, fixed direction ---
            Case UConversion.TemperatureToSI, UConversion.TemperatureReverse, UConversion.Temp, UConversion.TEMP_F_C, UConversion.FtoC, UConversion.FahrenheitToCelsius, UConversion.DegreeFahrenheit
                Return FToC(Value)
            Case UConversion.TemperatureCtoF, UConversion.C2F, UConversion.CelsiusToFahrenheit, UConversion.TEMP_C_F
                Return CToF(Value)
            Case UConversion.CelsiusToKelvin
                Return Value + 273.15
            Case UConversion.KelvinToCelsius
                Return Value - 273.15
            Case UConversion.KelvinToFahrenheit
                Return CToF(Value - 273.15)
            Case UConversion.FahrenheitToKelvin
                Return FToC(Value) + 273.15
            Case UConversion.KelvinToRankine
                Return Value * 1.8
            ' --- temperature difference ---
            Case UConversion.TempDiff, UConversion.TwoDeltaT, UConversion.TD_Absolute, UConversion.TemperatureDifference, UConversion.TemperatureDifferential,
                 UConversion.DeltaTemperature, UConversion.delT, UConversion.DiffTemp, UConversion.Temperature_dTR
                Return If(blnToSI, Value / 1.8, Value * 1.8)
            Case UConversion.TEMPDIFF_F_C
                Return Value / 1.8
            Case UConversion.DT_C_F
                Return Value * 1.8
            ' --- pressure ---
            Case UConversion.Pressure
                Return If(blnToSI, Value / PSI_PER_BAR, Value * PSI_PER_BAR)
            Case UConversion.PsiToPascal
                Return Value * PA_PER_PSI
            Case UConversion.PascalToPsi
                Return Value / PA_PER_PSI
            ' --- capacity and efficiency ---
            Case UConversion.Capacity, UConversion.EER
                Return If(blnToSI, Value / BTUH_PER_W, Value * BTUH_PER_W)
            Case UConversion.FromBTUToW
                Return Value / BTUH_PER_W
            Case UConversion.FromBTUToKcal, UConversion.ConvBtuhroverkcal
                Return Value * KCAL_PER_BTU
            Case UConversion.ConvKcalhrtoBtuhr
                Return Value / KCAL_PER_BTU
            Case UConversion.KBTUHr_W
                Return Value * 1000 / BTUH_PER_W
            Case UConversion.KBTUHr_KW
                Return Value / BTUH_PER_W
            Case UConversion.USKW2KW
                Return If(blnToSI, Value / BTUH_PER_W, Value * BTUH_PER_W)
            Case UConversion.USTR2KW
                Return If(blnToSI, Value * KW_PER_TON, Value / KW_PER_TON)
            ' --- mass flow: lb/h against kg/h or g/s ---
            Case UConversion.MassFlow, UConversion.Kg_Hr
                Return If(blnToSI, Value / LB_PER_KG, Value * LB_PER_KG)
            Case UConversion.Massflow_gsec, UConversion.Lb_Hr
                Return If(blnToSI, Value / LB_PER_KG * 1000 / 3600, Value * 3.6 * LB_PER_KG)
            ' --- property units, SI to English ---
            Case UConversion.KgPerCubicMeterToLbPerCubicFeet
                Return Value * 0.06242796
            Case UConversion.CubicMeterPerKgToCubicFeetPerLb
                Return Value * 16.01846
            Case UConversion.KJPerKgToBtuPerLb
                Return Value * 0.4299226
            Case UConversion.BtuPerLbToKJPerKg
                Return Value / 0.4299226
            Case UConversion.KJPerKgKToBtuPerLbF
                Return Value * 0.2388459
            Case UConversion.BtuPerLbFToKJPerKgK
                Return Value / 0.2388459
            Case UConversion.SquareMeterToSquareFeet
                Return Value * 10.76391
            Case UConversion.ViscositySIToEnglish
                Return Value * 2419.088
            Case UConversion.ThermalConductivitySIToEnglish
                Return Value * 0.5777893
            Case UConversion.SurfaceTensionSIToEnglish
                Return Value * 0.06852177
        End Select
        Throw New ArgumentOutOfRangeException("Conversion", Conversion, "No unit conversion of this kind.")
    End Function

    Private Shared Function FToC(ByVal dblF As Double) As Double
        Return (dblF - 32) / 1.8
    End Function

    Private Shared Function CToF(ByVal dblC As Double) As Double
        Return dblC * 1.8 + 32
    End Function
#End Region

End Class
