''' <summary>
''' The whole saved project: project and customer header, design conditions, weather, and the
''' selected compressors. Filled section by section from the project file by the energy
''' calculator's project loader (clsCalcAEER.InitializeProjectDetails).
''' </summary>
Public Class clsProjectDetails
    ''' <summary>
    ''' Every section field is created together with the project object, so a loader can write
    ''' straight into nested members such as Project.ProjectInformation.Name; only the strings and
    ''' arrays inside the sections start as Nothing.
    ''' </summary>
    Public Project As New ProjectSection
    Public Design As New DesignSection
    Public Weather As New WeatherSection
    Public CompressorData As New CompressorDataSection
    Public CompressorData_Mech As New CompressorDataMechSection
End Class

#Region "Project"
''' <summary>Section "Project Information" and "Customer Information".</summary>
Public Class ProjectSection
    Public ProjectInformation As New ProjectInformationInfo
    Public CustomerInformation As New CustomerInformationInfo
End Class

Public Class ProjectInformationInfo
    Public Name As String
    Public Application As String
    Public Description As String
    ''' <summary>
    ''' ProjectDate is a Date value, so an unset date reads as Date.MinValue rather than Nothing.
    ''' </summary>
    Public ProjectDate As Date
    Public QuoteNo As String
    Public OrderNo As String
    Public Revision As String
End Class

Public Class CustomerInformationInfo
    Public Company As String
    Public AddressLine1 As String
    Public AddressLine2 As String
    Public City As String
    Public State As String
    Public Country As String
    Public PostalCode As String
    Public Phone As String
    Public Mobile As String
    Public Fax As String
    Public Email As String
    Public Contact As String
End Class
#End Region

#Region "Design"
''' <summary>Design conditions, subcooling, energy rate, heat sink, fans and VI settings.</summary>
Public Class DesignSection
    ''' <summary>
    ''' Like the top-level sections, each design group exists as soon as a DesignSection is made, so
    ''' Design.Conditions.DesignSystem is never Nothing on a new project.
    ''' </summary>
    Public Conditions As New DesignConditions
    Public Subcooling As New SubcoolingInfo
    Public EnergyRate As New EnergyRateInfo
    Public HeatSink As New HeatSinkInfo
    Public Fans As New FansInfo
    Public VICompressors As New VICompressorsInfo
End Class

Public Class DesignConditions
    Public DesignSystem As New DesignSystemInfo
    Public RefrigerantDesign As String
    Public MidPointBasis As String
    Public EvapTempMid As Double
    Public CondTempMid As Double
    Public EvapTemp As Double
    Public CondTemp As Double
    Public EvapSuperheatDesign As Double
    Public SubcoolingDesign As Double
    Public ReturnGasTempDesign As Double
    Public IsRatedDesign As Boolean
    Public IsUserSpecifiedDesign As Boolean
    Public IsCompressor As Boolean
    Public IsEvaporator As Boolean
    ''' <summary>
    ''' clsCommonUtility.GetMinCondTempSpecified takes this value as its fallback: with a
    ''' user-defined temperature of 0 it returns MinCondTemp (70 stays 70), while any non-zero user
    ''' value, say 65, is returned instead.
    ''' </summary>
    Public MinCondTemp As Double
    Public MinCondTempMid As Double
    Public CondSubcoolingDesign As Double
    ''' <summary>
    ''' Separate from the shared clsCommonUtility.IsTranscritical flag; assigning one leaves the
    ''' other unchanged.
    ''' </summary>
    Public IsTranscritical As Boolean
    Public DischargePressure As Double
    Public ProjectTempRange As String
    Public CompressorManufacture As String
End Class

Public Class DesignSystemInfo
    ''' <summary>
    ''' The Fixed/Variable and Simple/Advanced pairs are independent Booleans that both start False;
    ''' nothing here keeps exactly one of a pair True, so a reader has to decide what two True or
    ''' two False values mean.
    ''' </summary>
    Public IsFixed As Boolean
    Public IsVariable As Boolean
    Public IsSimple As Boolean
    Public IsAdvanced As Boolean
    Public Advanced_LT_MT As String
    Public DesignLoad As Double
    Public DesignLoadEvap As Double
    Public IsMidPoint As Boolean
End Class

Public Class SubcoolingInfo
    Public IsRequired As Boolean
    Public MechanicalTemp As Double
    Public NaturalTemp As Double
End Class

Public Class EnergyRateInfo
    Public EnergyRate As Double
End Class

Public Class HeatSinkInfo
    ''' <summary>
    ''' The two heat-sink flags are stored independently, as are the other paired choices in this
    ''' file (YesVI/NoVI, IsFullYear/PartialYear, Is24HrDay/IsUserDefined, the fan Include/Exclude
    ''' flags).
    ''' </summary>
    Public VariableHeatSink As Boolean
    Public ConstantHeatSink As Boolean
    Public CirculatingFluidTemp As Double
    Public CondenserAmbientTemp As Double
End Class

''' <summary>Fan powers added to the compressor power (CondenserTemp and Evaparator hold powers).</summary>
Public Class FansInfo
    ''' <summary>
    ''' The fan powers are Integer fields, so they hold whole numbers only.
    ''' </summary>
    Public Evaparator As Integer
    Public EvapratorInclude As Boolean
    Public EvaparatorExclude As Boolean
    Public CondenserTemp As Integer
    Public CondenserInclude As Boolean
    Public CondenserExclude As Boolean
End Class

Public Class VICompressorsInfo
    Public YesVI As Boolean
    Public NoVI As Boolean
    Public Settings As String
    Public LiquidTemp As String
End Class
#End Region

#Region "Weather"
''' <summary>Weather city, analysis period and daily time frame.</summary>
Public Class WeatherSection
    Public WeatherCity As New WeatherCityInfo
    Public AnalysisPeriod As New AnalysisPeriodInfo
    Public TimeFrame As New TimeFrameInfo
End Class

Public Class WeatherCityInfo
    Public Country As String
    Public State As String
    Public City As String
    ''' <summary>
    ''' Coordinates, like the start and end times in TimeFrameInfo, are kept as text rather than
    ''' numbers or times, so whoever uses them has to parse them.
    ''' </summary>
    Public Longitude As String
    Public Latitude As String
    Public MinTemperature As Double
    Public MaxTemperature As Double
End Class

Public Class AnalysisPeriodInfo
    Public IsFullYear As Boolean
    Public PartialYear As Boolean
    ''' <summary>
    ''' As with ProjectDate, an unset date reads as Date.MinValue.
    ''' </summary>
    Public StartDate As Date
    Public EndDate As Date
End Class

Public Class TimeFrameInfo
    Public Is24HrDay As Boolean
    Public IsUserDefined As Boolean
    Public StartTime As String
    Public EndTime As String
End Class
#End Region

#Region "Compressor data"
''' <summary>Selected compressors: one comma-separated list entry per compressor.</summary>
Public Class CompressorDataSection
    ''' <summary>
    ''' These scalar fields hold one value for the whole section, unlike the arrays below.
    ''' </summary>
    Public EngineeringUnit As String
    Public ApplicationDesc As String
    Public ApplicationCode As String
    ''' <summary>
    ''' The per-compressor fields are arrays that stay Nothing until assigned; this class does not
    ''' tie their lengths together, so code reading ModelName(i) with Qty(i) or RatingRefNo(i)
    ''' should check each array's bounds. Numbers such as Qty and CompressorCapacity are stored as
    ''' strings and need parsing before arithmetic.
    ''' </summary>
    Public Family As String()
    Public ProductType As String()
    Public Avialability As String
    Public Voltage As String
    Public Phase As String
    Public Frequency As String
    Public Modulation As String
    Public ModelName As String()
    Public Qty As String()
    Public CompressorCapacity As String()
    Public CompressorEER As String()
    Public EvaporatorCapacity As String()
    Public EvaporatorEER As String()
    Public NoOfUnloaders As String()
    Public RatingRefNo As String()
    Public Current As String()
    Public MassFlowRate As String()
    Public LRA As String()
    Public RLA As String()
    Public AEER As String()
    Public TotalDesignLoad As String()
    Public SatInjectionTemp As String()
    Public InjectionPressure As String()
    Public CompressorPower As String()
    Public LiquidTemp As String()
    Public InjectionFlowRate As String()
    Public EconomizerLoad As String()
    Public IsentropicEfficiency As String()
    Public HorsePower As String()
    Public Modulated As String()
    Public CondHeatRejection As String()
    Public SubcoolingCapacity As String()
    Public Oilcooler As String()
End Class

''' <summary>The mechanical-subcooling compressor: single values.</summary>
Public Class CompressorDataMechSection
    ''' <summary>
    ''' Each name in these multi-name declarations is a plain String, one value rather than an
    ''' array, and every one starts as Nothing; TempRange, Refrigerant, RGOrSH and TEvap appear only
    ''' in this mechanical section.
    ''' </summary>
    Public ApplicationDesc, ApplicationCode, TempRange, ProductType, Avialability, Voltage, Phase, Frequency, Modulation As String
    Public ModelName, Qty, CompressorCapacity, CompressorEER, EvaporatorCapacity, EvaporatorEER, NoOfUnloaders, RatingRefNo As String
    Public Current, MassFlowRate, LRA, RLA, AEER, TotalDesignLoad, SatInjectionTemp, InjectionPressure, CompressorPower As String
    Public LiquidTemp, InjectionFlowRate, EconomizerLoad, IsentropicEfficiency, HorsePower, Modulated, CondHeatRejection As String
    Public Refrigerant, RGOrSH, Subcooling, MinCondTemp, ApplicationDescGrid, ModelType, CompressorFamily, TEvap, SubcoolingCapacity, OilCooler As String
End Class
#End Region
