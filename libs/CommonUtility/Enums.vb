''' <summary>
''' Unit system of the application. Every spelling the callers use is a member; the aliases share
''' a value: 1 for the US-customary (inch-pound) system, 2 for SI.
''' </summary>
Public Enum EnumUnit
    English = 1
    EnglishUnit = 1
    Ip = 1
    Imperial = 1
    US = 1
    BigE = 1
    Standard = 1
    Eng = 1
    USUnit = 1
    BritishUnit = 1
    SI = 2
    Metric = 2
End Enum

''' <summary>Second unit-system enum; only English is used (as UnitConvert's 3rd argument).</summary>
Public Enum UnitSystem
    English = 1
End Enum

''' <summary>The screen or feature that started the calculation.</summary>
Public Enum EnumSeldalixParent
    Parent
    SELDALIX
    Seldalix_Selection
    VICompressor
    Valrerix
    G123
    MUC
    SEC
    Chiller
    Rack
    LiquidChill
    VaporInjection
    CoefficientFiles
    CompressorExcel
    ChillSelector
    ElleTec
    API
End Enum

''' <summary>Vapor-injected (VI) compressor or not.</summary>
Public Enum EnumVI_NONVI
    VI
    NONVI
End Enum

''' <summary>Product information looked up by condition or by model.</summary>
Public Enum EnumProductInfoByCond_ByModel
    ByCond
    ByModel
    OLMByModel
    Condition = ByCond
    Model = ByModel
    Reciprocating
End Enum

''' <summary>
''' Conversion kinds of UnitConversion.UnitConvert. A kind whose name states a direction converts that
''' way; the others (Temperature, TempDiff, Pressure, Capacity, ...) convert in the direction given by
''' UnitConvert's 3rd argument.
''' </summary>
Public Enum UConversion
    Temperature = 1
    TempDiff = 3
    TemperatureToSI
    TemperatureReverse
    TemperatureCtoF
    Temp
    TEMP_F_C
    C2F
    FtoC
    CelsiusToFahrenheit
    FahrenheitToCelsius
    CelsiusToKelvin
    KelvinToCelsius
    KelvinToFahrenheit
    FahrenheitToKelvin
    KelvinToRankine
    DegreeFahrenheit
    TwoDeltaT
    TEMPDIFF_F_C
    TD_Absolute
    TemperatureDifference
    TemperatureDifferential
    DeltaTemperature
    delT
    DiffTemp
    Pressure
    PsiToPascal
    PascalToPsi
    Capacity
    USTR2KW
    USKW2KW
    FromBTUToW
    FromBTUToKcal
    MassFlow
    Massflow_gsec
    Lb_Hr
    Kg_Hr
    KgPerCubicMeterToLbPerCubicFeet
    CubicMeterPerKgToCubicFeetPerLb
    KJPerKgToBtuPerLb
    BtuPerLbToKJPerKg
    KJPerKgKToBtuPerLbF
    BtuPerLbFToKJPerKgK
    SquareMeterToSquareFeet
    ViscositySIToEnglish
    ThermalConductivitySIToEnglish
    SurfaceTensionSIToEnglish
    TEMP_C_F
    DT_C_F
    KBTUHr_W
    KBTUHr_KW
    Temperature_dTR
    Temperature_dTF
    UC_TEMPERATURE
    EER
    ConvKcalhrtoBtuhr
    ConvBtuhroverkcal
End Enum
