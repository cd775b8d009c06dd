' Defines three value-type records that carry compressor selection data between parts of the
' program. The first holds search filters and target conditions, the second holds one compressor's
' identification, ratings, electrical values, limits, layout fields and two sets of coefficients,
' and the third holds the point lists of an operating envelope with an optional restricted region.
' Every member is a private field behind a public property whose getter returns the field and
' whose setter stores the value unchanged, so no validation, conversion or cross-field consistency
' is done here. Because these are structures, assigning one to another variable or passing it
' ByVal copies every field, but the envelope record's array fields are references, so such copies
' still share the same arrays. Fields never assigned keep their language defaults: 0 for numbers,
' False for Booleans and Nothing for strings and arrays.
Imports EngineeringLibrary.CommonUtility
#Region "StructCompressorSearchCriteria"
''' <summary>
''' Holds the filter and target values for a compressor search and contains no logic. Each property
''' is independent, so a filter the caller leaves unset is passed on as 0, False or Nothing rather
''' than as an explicit "any" marker. Any meaning given to those defaults lies with the code that
''' reads the criteria.
''' </summary>
Public Structure StructCompressorSearchCriteria

    ''' <summary>
    ''' The refrigerant to search for, stored as given. The compressor data record keeps its own
    ''' separate CompressorRefrigerant, and nothing here links the two.
    ''' </summary>
    Private _structRefrigerant As StructRefrigerant
    Public Property Refrigerant() As StructRefrigerant
        Get
            Return _structRefrigerant
        End Get
        Set(ByVal value As StructRefrigerant)
            _structRefrigerant = value
        End Set
    End Property

    ''' <summary>
    ''' Frequency and Phase are plain Integers with no range check, so a 0 from an unset criteria
    ''' record is stored and returned like any other value.
    ''' </summary>
    Private intFrequency As Integer
    Public Property Frequency() As Integer
        Get
            Return intFrequency
        End Get
        Set(ByVal value As Integer)
            intFrequency = value
        End Set
    End Property

    Private intPhase As Integer
    Public Property Phase() As Integer
        Get
            Return intPhase
        End Get
        Set(ByVal value As Integer)
            intPhase = value
        End Set
    End Property

    ''' <summary>
    ''' Voltage is kept as text, not as a number, so it is compared as text unless a reader parses
    ''' it. When unset it is Nothing, not an empty string.
    ''' </summary>
    Private strVoltageRange As String
    Public Property VoltageRange() As String
        Get
            Return strVoltageRange
        End Get
        Set(ByVal value As String)
            strVoltageRange = value
        End Set
    End Property

    ''' <summary>
    ''' The three Boolean flags default to False, so a criteria record created with New and never
    ''' filled in reports every one of these options as not selected.
    ''' </summary>
    Private blnIsNewDiscusModelSelected As Boolean
    Public Property IsNewDiscusModelSelected() As Boolean
        Get
            Return blnIsNewDiscusModelSelected
        End Get
        Set(ByVal value As Boolean)
            blnIsNewDiscusModelSelected = value
        End Set
    End Property

    Private blnIsK5ScrollSelected As Boolean
    Public Property IsK5ScrollSelected() As Boolean
        Get
            Return blnIsK5ScrollSelected
        End Get
        Set(ByVal value As Boolean)
            blnIsK5ScrollSelected = value
        End Set
    End Property

    Private blnIsRackApproved As Boolean
    Public Property IsRackApproved() As Boolean
        Get
            Return blnIsRackApproved
        End Get
        Set(ByVal value As Boolean)
            blnIsRackApproved = value
        End Set
    End Property

    Private strProductType As String
    Public Property ProductType() As String
        Get
            Return strProductType
        End Get
        Set(ByVal value As String)
            strProductType = value
        End Set
    End Property

    ''' <summary>
    ''' Modulated is a String, not a Boolean, so its values are whatever text the caller chooses
    ''' rather than a true/false switch.
    ''' </summary>
    Private strModulated As String
    Public Property Modulated() As String
        Get
            Return strModulated
        End Get
        Set(ByVal value As String)
            strModulated = value
        End Set
    End Property

    ''' <summary>
    ''' Application, TemperatureRange and Availability are strings here, while the compressor data
    ''' record holds its temperature range as EnumCompressorTempRange. Nothing in these structures
    ''' converts between the two forms.
    ''' </summary>
    Private strApplication As String
    Public Property Application() As String
        Get
            Return strApplication
        End Get
        Set(ByVal value As String)
            strApplication = value
        End Set
    End Property

    Private strTemperatureRange As String
    Public Property TemperatureRange() As String
        Get
            Return strTemperatureRange
        End Get
        Set(ByVal value As String)
            strTemperatureRange = value
        End Set
    End Property

    Private strAvailability As String
    Public Property Availability() As String
        Get
            Return strAvailability
        End Get
        Set(ByVal value As String)
            strAvailability = value
        End Set
    End Property

    ''' <summary>
    ''' Partial model number text used for matching. It is stored exactly as passed, with no
    ''' trimming or wildcard handling in this structure.
    ''' </summary>
    Private strCompressorModelNoLike As String
    Public Property CompressorModelNoLike() As String
        Get
            Return strCompressorModelNoLike
        End Get
        Set(ByVal value As String)
            strCompressorModelNoLike = value
        End Set
    End Property

    Private strCompressorModelNoArray As String



    ''' <summary>
    ''' The target capacity. Like the other Doubles it accepts any value, including 0 or a negative
    ''' number, without complaint.
    ''' </summary>
    Private dblCapacityDesired As Double
    Public Property CapacityDesired() As Double
        Get
            Return dblCapacityDesired
        End Get
        Set(ByVal value As Double)
            dblCapacityDesired = value
        End Set
    End Property

    ''' <summary>
    ''' The plus and minus tolerances are separate Integers, so an asymmetric band can be expressed
    ''' but a fractional percentage such as 7.5 cannot. Nothing here relates them to CapacityDesired
    ''' or checks that they are non-negative.
    ''' </summary>
    Private intCapacityDesiredPercentPlus As Integer
    Public Property CapacityDesiredPercentPlus() As Integer
        Get
            Return intCapacityDesiredPercentPlus
        End Get
        Set(ByVal value As Integer)
            intCapacityDesiredPercentPlus = value
        End Set
    End Property

    Private intCapacityDesiredPercentMinus As Integer
    Public Property CapacityDesiredPercentMinus() As Integer
        Get
            Return intCapacityDesiredPercentMinus
        End Get
        Set(ByVal value As Integer)
            intCapacityDesiredPercentMinus = value
        End Set
    End Property

    ''' <summary>
    ''' These two temperatures, at which the desired capacity applies, are separate from
    ''' EvaporatorTemp below. That value is stored in its own field and is not kept in step with
    ''' them.
    ''' </summary>
    Private dblCondensingTempCapacityDesiredAt As Double
    Public Property CondensingTempCapacityDesiredAt() As Double
        Get
            Return dblCondensingTempCapacityDesiredAt
        End Get
        Set(ByVal value As Double)
            dblCondensingTempCapacityDesiredAt = value
        End Set
    End Property

    Private dblEvaporatorTempCapacityDesiredAt As Double
    Public Property EvaporatorTempCapacityDesiredAt() As Double
        Get
            Return dblEvaporatorTempCapacityDesiredAt
        End Get
        Set(ByVal value As Double)
            dblEvaporatorTempCapacityDesiredAt = value
        End Set
    End Property

    ''' <summary>
    ''' OilType is free text with no check against a list of allowed values.
    ''' </summary>
    Private strOilType As String
    Public Property OilType() As String
        Get
            Return strOilType
        End Get
        Set(ByVal value As String)
            strOilType = value
        End Set
    End Property

    Private dblEvaporatorTemp As Double
    Public Property EvaporatorTemp() As Double
        Get
            Return dblEvaporatorTemp
        End Get
        Set(ByVal value As Double)
            dblEvaporatorTemp = value
        End Set
    End Property
End Structure
#End Region

#Region "StructCompressorData"

''' <summary>
''' Holds one compressor's data. Being a structure, a copy read from a collection or returned by a
''' function is independent of the original, so changes made to the copy must be written back to
''' wherever the original is held.
''' </summary>
Public Structure StructCompressorData

    ''' <summary>
    ''' Unloader is an Integer while NoOfUnloaders further down is a String. They are separate
    ''' fields, and setting one does not update the other.
    ''' </summary>
    Private intUnloader As Integer
    Public Property Unloader() As Integer
        Get
            Return intUnloader
        End Get
        Set(ByVal value As Integer)
            intUnloader = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a Double, so fractional match values are kept. This structure only holds the value
    ''' and does not compute it.
    ''' </summary>
    Private _matchPercentage As Double
    Public Property MatchPercentage() As Double
        Get
            Return _matchPercentage
        End Get
        Set(ByVal value As Double)
            _matchPercentage = value
        End Set
    End Property
    Private dblSuperheat As Double
    Public Property Superheat() As Double
        Get
            Return dblSuperheat
        End Get
        Set(ByVal value As Double)
            dblSuperheat = value
        End Set
    End Property
    Private dblReturnGas As Double
    Public Property ReturnGas() As Double
        Get
            Return dblReturnGas
        End Get
        Set(ByVal value As Double)
            dblReturnGas = value
        End Set
    End Property

    ''' <summary>
    ''' ConstRG is text kept next to ReturnGas but independent of it, so changing ReturnGas leaves
    ''' ConstRG as it was.
    ''' </summary>
    Private strConstRG As String
    Public Property ConstRG() As String
        Get
            Return strConstRG
        End Get
        Set(ByVal value As String)
            strConstRG = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is declared Double, so fractional subcooling values survive, unlike in the
    ''' Integer capacity fields further down.
    ''' </summary>
    Private intSubcooling As Double
    Public Property Subcooling() As Double
        Get
            Return intSubcooling
        End Get
        Set(ByVal value As Double)
            intSubcooling = value
        End Set
    End Property

    ''' <summary>
    ''' Status is free text, and its default in a new record is Nothing.
    ''' </summary>
    Private strStatus As String
    Public Property Status() As String
        Get
            Return strStatus
        End Get
        Set(ByVal value As String)
            strStatus = value
        End Set
    End Property

    ''' <summary>
    ''' ProductType and CompressorProductType are two separate fields, so a record can hold
    ''' different values in each. Code that reads one does not see assignments made to the other.
    ''' </summary>
    Private strProductType As String
    Public Property ProductType() As String
        Get
            Return strProductType
        End Get
        Set(ByVal value As String)
            strProductType = value
        End Set
    End Property

    Private strModelType As String
    Public Property ModelType() As String
        Get
            Return strModelType
        End Get
        Set(ByVal value As String)
            strModelType = value
        End Set
    End Property

    Private strApplicationAbbreviation As String
    Public Property ApplicationAbbreviation() As String
        Get
            Return strApplicationAbbreviation
        End Get
        Set(ByVal value As String)
            strApplicationAbbreviation = value
        End Set
    End Property

    ''' <summary>
    ''' Rated capacity and EER sit alongside compressor and evaporator capacity and EER. All six are
    ''' independent Doubles, and nothing in the structure derives one from another.
    ''' </summary>
    Private dblRatedCapacity As Double
    Public Property RatedCapacity() As Double
        Get
            Return dblRatedCapacity
        End Get
        Set(ByVal value As Double)
            dblRatedCapacity = value
        End Set
    End Property

    Private dblRatedEER As Double
    Public Property RatedEER() As Double
        Get
            Return dblRatedEER
        End Get
        Set(ByVal value As Double)
            dblRatedEER = value
        End Set
    End Property

    Private dblCompressorCapacity As Double
    Public Property CompressorCapacity() As Double
        Get
            Return dblCompressorCapacity
        End Get
        Set(ByVal value As Double)
            dblCompressorCapacity = value
        End Set
    End Property

    Private dblCompressorEER As Double
    Public Property CompressorEER() As Double
        Get
            Return dblCompressorEER
        End Get
        Set(ByVal value As Double)
            dblCompressorEER = value
        End Set
    End Property

    Private dblEvaporatorCapacity As Double
    Public Property EvaporatorCapacity() As Double
        Get
            Return dblEvaporatorCapacity
        End Get
        Set(ByVal value As Double)
            dblEvaporatorCapacity = value
        End Set
    End Property

    Private dblEvaporatorEER As Double
    Public Property EvaporatorEER() As Double
        Get
            Return dblEvaporatorEER
        End Get
        Set(ByVal value As Double)
            dblEvaporatorEER = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a String, so a count read from here must be parsed before it is used in arithmetic.
    ''' </summary>
    Private strNoOfUnloaders As String
    Public Property NoOfUnloaders() As String
        Get
            Return strNoOfUnloaders
        End Get
        Set(ByVal value As String)
            strNoOfUnloaders = value
        End Set
    End Property

    ''' <summary>
    ''' Rated power, current and mass flow are Doubles with no unit conversion in this structure,
    ''' and each is returned exactly as stored.
    ''' </summary>
    Private dblRatedPower As Double
    Public Property RatedPower() As Double
        Get
            Return dblRatedPower
        End Get
        Set(ByVal value As Double)
            dblRatedPower = value
        End Set
    End Property

    Private dblRatedCurrent As Double
    Public Property RatedCurrent() As Double
        Get
            Return dblRatedCurrent
        End Get
        Set(ByVal value As Double)
            dblRatedCurrent = value
        End Set
    End Property

    Private dblRatedMFRate As Double
    Public Property RatedMFRate() As Double
        Get
            Return dblRatedMFRate
        End Get
        Set(ByVal value As Double)
            dblRatedMFRate = value
        End Set
    End Property

    Private dblIsentropicEfficiency As Double
    Public Property IsentropicEfficiency() As Double
        Get
            Return dblIsentropicEfficiency
        End Get
        Set(ByVal value As Double)
            dblIsentropicEfficiency = value
        End Set
    End Property

    ''' <summary>
    ''' LRA, RLA, MCC and RLA156 are four independent Doubles, and none is computed from another
    ''' here.
    ''' </summary>
    Private dblLRA As Double
    Public Property LRA() As Double
        Get
            Return dblLRA
        End Get
        Set(ByVal value As Double)
            dblLRA = value
        End Set
    End Property

    Private dblRLA As Double
    Public Property RLA() As Double
        Get
            Return dblRLA
        End Get
        Set(ByVal value As Double)
            dblRLA = value
        End Set
    End Property

    Private dblMCC As Double
    Public Property MCC() As Double
        Get
            Return dblMCC
        End Get
        Set(ByVal value As Double)
            dblMCC = value
        End Set
    End Property

    Private dblRLA156 As Double
    Public Property RLA156() As Double
        Get
            Return dblRLA156
        End Get
        Set(ByVal value As Double)
            dblRLA156 = value
        End Set
    End Property

    ''' <summary>
    ''' AppMaxEvap and AppMaxCond are Doubles, while MaxEvap and MaxCond further down are Integers.
    ''' The pairs are stored separately, and the Integer pair cannot keep a fractional part of a
    ''' value copied from the Double pair.
    ''' </summary>
    Private dblAppMaxEvap As Double
    Public Property AppMaxEvap() As Double
        Get
            Return dblAppMaxEvap
        End Get
        Set(ByVal value As Double)
            dblAppMaxEvap = value
        End Set
    End Property

    Private dblAppMaxCond As Double
    Public Property AppMaxCond() As Double
        Get
            Return dblAppMaxCond
        End Get
        Set(ByVal value As Double)
            dblAppMaxCond = value
        End Set
    End Property

    Private strCompressorModelNo As String
    Public Property CompressorModelNo() As String
        Get
            Return strCompressorModelNo
        End Get
        Set(ByVal value As String)
            strCompressorModelNo = value
        End Set
    End Property

    ''' <summary>
    ''' The FC text fields hold values as given, with no format enforced.
    ''' </summary>
    Private strFCTandems As String
    Public Property FCTandems() As String
        Get
            Return strFCTandems
        End Get
        Set(ByVal value As String)
            strFCTandems = value
        End Set
    End Property
    Private strFCUnloader1 As String
    Public Property FCUnloader1() As String
        Get
            Return strFCUnloader1
        End Get
        Set(ByVal value As String)
            strFCUnloader1 = value
        End Set
    End Property


    Private strFCUnloader2 As String
    Public Property FCUnloader2() As String
        Get
            Return strFCUnloader2
        End Get
        Set(ByVal value As String)
            strFCUnloader2 = value
        End Set
    End Property


    ''' <summary>
    ''' The refrigerant of this compressor, separate from the Refrigerant filter in the search
    ''' criteria.
    ''' </summary>
    Private structCompressorRefrigerant As StructRefrigerant
    Public Property CompressorRefrigerant() As StructRefrigerant
        Get
            Return structCompressorRefrigerant
        End Get
        Set(ByVal value As StructRefrigerant)
            structCompressorRefrigerant = value
        End Set
    End Property

    ''' <summary>
    ''' Frequency and phase are Integers, while the nameplate voltage after them is a String, so the
    ''' voltage is compared as text unless a reader parses it.
    ''' </summary>
    Private intCompressorFrequency As Integer
    Public Property CompressorFrequency() As Integer
        Get
            Return intCompressorFrequency
        End Get
        Set(ByVal value As Integer)
            intCompressorFrequency = value
        End Set
    End Property

    Private intCompressorPhase As Integer
    Public Property CompressorPhase() As Integer
        Get
            Return intCompressorPhase
        End Get
        Set(ByVal value As Integer)
            intCompressorPhase = value
        End Set
    End Property

    Private strCompressorNamePlateVoltage As String
    Public Property CompressorNamePlateVoltage() As String
        Get
            Return strCompressorNamePlateVoltage
        End Get
        Set(ByVal value As String)
            strCompressorNamePlateVoltage = value
        End Set
    End Property

    ''' <summary>
    ''' An unset record returns the enum's underlying value 0, whether or not
    ''' EnumCompressorTempRange defines a member with that value.
    ''' </summary>
    Private enumCompressorTemperatureRange As EnumCompressorTempRange
    Public Property CompressorTemperatureRange() As EnumCompressorTempRange
        Get
            Return enumCompressorTemperatureRange
        End Get
        Set(ByVal value As EnumCompressorTempRange)
            enumCompressorTemperatureRange = value
        End Set
    End Property

    Private _applicationDescription As String
    Public Property ApplicationDescription() As String
        Get
            Return _applicationDescription
        End Get
        Set(ByVal value As String)
            _applicationDescription = value
        End Set
    End Property

    Private strCompressorProductType As String
    Public Property CompressorProductType() As String
        Get
            Return strCompressorProductType
        End Get
        Set(ByVal value As String)
            strCompressorProductType = value
        End Set
    End Property

    ''' <summary>
    ''' The rating reference and publication code are text identifiers stored as given.
    ''' </summary>
    Private strCompressorRatingRefNo As String
    Public Property CompressorRatingRefNo() As String
        Get
            Return strCompressorRatingRefNo
        End Get
        Set(ByVal value As String)
            strCompressorRatingRefNo = value
        End Set
    End Property

    Private strCompressorPubCode As String
    Public Property CompressorPubCode() As String
        Get
            Return strCompressorPubCode
        End Get
        Set(ByVal value As String)
            strCompressorPubCode = value
        End Set
    End Property

    ''' <summary>
    ''' MaxEvap is an Integer, so only whole-number limits fit. AppMaxEvap is the Double held
    ''' alongside it.
    ''' </summary>
    Private intMaxEvap As Integer
    Public Property MaxEvap() As Integer
        Get
            Return intMaxEvap
        End Get
        Set(ByVal value As Integer)
            intMaxEvap = value
        End Set
    End Property

    ''' <summary>
    ''' CHR and the three subcooling capacity fields are Integers, so a fractional capacity must be
    ''' converted, and so rounded, before it is assigned.
    ''' </summary>
    Private intCHR As Integer
    Public Property CHR() As Integer
        Get
            Return intCHR
        End Get
        Set(ByVal value As Integer)
            intCHR = value
        End Set
    End Property

    Private intSubcoolingCapacity As Integer
    Public Property SubcoolingCapacity() As Integer
        Get
            Return intSubcoolingCapacity
        End Get
        Set(ByVal value As Integer)
            intSubcoolingCapacity = value
        End Set
    End Property

    Private intCondSCCap As Integer
    Public Property CondSCCap() As Integer
        Get
            Return intCondSCCap
        End Get
        Set(ByVal value As Integer)
            intCondSCCap = value
        End Set
    End Property

    Private intNaturalSCCap As Integer
    Public Property NaturalSCCap() As Integer
        Get
            Return intNaturalSCCap
        End Get
        Set(ByVal value As Integer)
            intNaturalSCCap = value
        End Set
    End Property

    ''' <summary>
    ''' The _Left_KW group stores every value as a String, including values whose names suggest
    ''' temperatures. A reader needs to parse them before doing arithmetic, and an unset field is
    ''' Nothing.
    ''' </summary>
    Private strCompNumber_Left_KW As String
    Public Property CompNumber_Left_KW() As String
        Get
            Return strCompNumber_Left_KW
        End Get
        Set(ByVal value As String)
            strCompNumber_Left_KW = value
        End Set
    End Property

    Private strSuctionGroup_Left_KW As String
    Public Property SuctionGroup_Left_KW() As String
        Get
            Return strSuctionGroup_Left_KW
        End Get
        Set(ByVal value As String)
            strSuctionGroup_Left_KW = value
        End Set
    End Property

    Private strPosition_Left_KW As String
    Public Property Position_Left_KW() As String
        Get
            Return strPosition_Left_KW
        End Get
        Set(ByVal value As String)
            strPosition_Left_KW = value
        End Set
    End Property

    Private strEvapSuperheat_Left_KW As String
    Public Property EvapSuperheat_Left_KW() As String
        Get
            Return strEvapSuperheat_Left_KW
        End Get
        Set(ByVal value As String)
            strEvapSuperheat_Left_KW = value
        End Set
    End Property

    Private strLiqTemp_Left_KW As String
    Public Property LiqTemp_Left_KW() As String
        Get
            Return strLiqTemp_Left_KW
        End Get
        Set(ByVal value As String)
            strLiqTemp_Left_KW = value
        End Set
    End Property

    Private strNaturalSubcooling_Left_KW As String
    Public Property NaturalSubcooling_Left_KW() As String
        Get
            Return strNaturalSubcooling_Left_KW
        End Get
        Set(ByVal value As String)
            strNaturalSubcooling_Left_KW = value
        End Set
    End Property

    Private strCurrentlyUnused_Left_KW As String
    Public Property CurrentlyUnused_Left_KW() As String
        Get
            Return strCurrentlyUnused_Left_KW
        End Get
        Set(ByVal value As String)
            strCurrentlyUnused_Left_KW = value
        End Set
    End Property

    ''' <summary>
    ''' AEER is a Double independent of the rated and compressor EER values above.
    ''' </summary>
    Private dblAEER As Double
    Public Property AEER() As Double
        Get
            Return dblAEER
        End Get
        Set(ByVal value As Double)
            dblAEER = value
        End Set
    End Property

    Private intMaxCond As Integer
    Public Property MaxCond() As Integer
        Get
            Return intMaxCond
        End Get
        Set(ByVal value As Integer)
            intMaxCond = value
        End Set
    End Property

    ''' <summary>
    ''' CompressorFamily and FC_Family are separate text fields, so setting one leaves the other
    ''' unchanged.
    ''' </summary>
    Private strCompressorFamily As String
    Public Property CompressorFamily() As String
        Get
            Return strCompressorFamily
        End Get
        Set(ByVal value As String)
            strCompressorFamily = value
        End Set
    End Property

    Private strFC_Family As String
    Public Property FC_Family() As String
        Get
            Return strFC_Family
        End Get
        Set(ByVal value As String)
            strFC_Family = value
        End Set
    End Property

    Private strOilCooler As String
    Public Property OilCooler() As String
        Get
            Return strOilCooler
        End Get
        Set(ByVal value As String)
            strOilCooler = value
        End Set
    End Property

    ''' <summary>
    ''' Display text for modulation, kept apart from the criteria record's Modulated filter string.
    ''' </summary>
    Private strModulatedDisplay As String
    Public Property ModulatedDisplay() As String
        Get
            Return strModulatedDisplay
        End Get
        Set(ByVal value As String)
            strModulatedDisplay = value
        End Set
    End Property

    Private strEconoSubcooling As String
    Public Property EconoSubcooling() As String
        Get
            Return strEconoSubcooling
        End Get
        Set(ByVal value As String)
            strEconoSubcooling = value
        End Set
    End Property

    ''' <summary>
    ''' HorsePower is kept as text, so it cannot be used in arithmetic without parsing.
    ''' </summary>
    Private strHorsePower As String
    Public Property HorsePower() As String
        Get
            Return strHorsePower
        End Get
        Set(ByVal value As String)
            strHorsePower = value
        End Set
    End Property

    ''' <summary>
    ''' The minimum condensing temperature, as a Double. It reads 0 when never assigned, which
    ''' cannot be told apart from an explicit 0.
    ''' </summary>
    Private dblMinCondTemp As Double
    Public Property MinCondTemp() As Double
        Get
            Return dblMinCondTemp
        End Get
        Set(ByVal value As Double)
            dblMinCondTemp = value
        End Set
    End Property

    ''' <summary>
    ''' RT_C0 through RT_C9 are ten separately named Double fields rather than an array, so code
    ''' that walks them must reference each property by name. Any that are unassigned read as 0.
    ''' </summary>
    Private dblRT_C0 As Double
    Public Property RT_C0() As Double
        Get
            Return dblRT_C0
        End Get
        Set(ByVal value As Double)
            dblRT_C0 = value
        End Set
    End Property

    Private dblRT_C1 As Double
    Public Property RT_C1() As Double
        Get
            Return dblRT_C1
        End Get
        Set(ByVal value As Double)
            dblRT_C1 = value
        End Set
    End Property

    Private dblRT_C2 As Double
    Public Property RT_C2() As Double
        Get
            Return dblRT_C2
        End Get
        Set(ByVal value As Double)
            dblRT_C2 = value
        End Set
    End Property

    Private dblRT_C3 As Double
    Public Property RT_C3() As Double
        Get
            Return dblRT_C3
        End Get
        Set(ByVal value As Double)
            dblRT_C3 = value
        End Set
    End Property

    Private dblRT_C4 As Double
    Public Property RT_C4() As Double
        Get
            Return dblRT_C4
        End Get
        Set(ByVal value As Double)
            dblRT_C4 = value
        End Set
    End Property

    Private dblRT_C5 As Double
    Public Property RT_C5() As Double
        Get
            Return dblRT_C5
        End Get
        Set(ByVal value As Double)
            dblRT_C5 = value
        End Set
    End Property

    Private dblRT_C6 As Double
    Public Property RT_C6() As Double
        Get
            Return dblRT_C6
        End Get
        Set(ByVal value As Double)
            dblRT_C6 = value
        End Set
    End Property

    Private dblRT_C7 As Double
    Public Property RT_C7() As Double
        Get
            Return dblRT_C7
        End Get
        Set(ByVal value As Double)
            dblRT_C7 = value
        End Set
    End Property

    Private dblRT_C8 As Double
    Public Property RT_C8() As Double
        Get
            Return dblRT_C8
        End Get
        Set(ByVal value As Double)
            dblRT_C8 = value
        End Set
    End Property

    Private dblRT_C9 As Double
    Public Property RT_C9() As Double
        Get
            Return dblRT_C9
        End Get
        Set(ByVal value As Double)
            dblRT_C9 = value
        End Set
    End Property

    ''' <summary>
    ''' RT_W0 through RT_W9 mirror the C set: ten independent Doubles, each defaulting to 0.
    ''' </summary>
    Private dblRT_W0 As Double
    Public Property RT_W0() As Double
        Get
            Return dblRT_W0
        End Get
        Set(ByVal value As Double)
            dblRT_W0 = value
        End Set
    End Property

    Private dblRT_W1 As Double
    Public Property RT_W1() As Double
        Get
            Return dblRT_W1
        End Get
        Set(ByVal value As Double)
            dblRT_W1 = value
        End Set
    End Property

    Private dblRT_W2 As Double
    Public Property RT_W2() As Double
        Get
            Return dblRT_W2
        End Get
        Set(ByVal value As Double)
            dblRT_W2 = value
        End Set
    End Property

    Private dblRT_W3 As Double
    Public Property RT_W3() As Double
        Get
            Return dblRT_W3
        End Get
        Set(ByVal value As Double)
            dblRT_W3 = value
        End Set
    End Property

    Private dblRT_W4 As Double
    Public Property RT_W4() As Double
        Get
            Return dblRT_W4
        End Get
        Set(ByVal value As Double)
            dblRT_W4 = value
        End Set
    End Property

    Private dblRT_W5 As Double
    Public Property RT_W5() As Double
        Get
            Return dblRT_W5
        End Get
        Set(ByVal value As Double)
            dblRT_W5 = value
        End Set
    End Property

    Private dblRT_W6 As Double
    Public Property RT_W6() As Double
        Get
            Return dblRT_W6
        End Get
        Set(ByVal value As Double)
            dblRT_W6 = value
        End Set
    End Property

    Private dblRT_W7 As Double
    Public Property RT_W7() As Double
        Get
            Return dblRT_W7
        End Get
        Set(ByVal value As Double)
            dblRT_W7 = value
        End Set
    End Property

    Private dblRT_W8 As Double
    Public Property RT_W8() As Double
        Get
            Return dblRT_W8
        End Get
        Set(ByVal value As Double)
            dblRT_W8 = value
        End Set
    End Property

    Private dblRT_W9 As Double
    Public Property RT_W9() As Double
        Get
            Return dblRT_W9
        End Get
        Set(ByVal value As Double)
            dblRT_W9 = value
        End Set
    End Property

    ''' <summary>
    ''' Text stored next to the RT coefficients. Nothing here ties its value to them, and it is
    ''' Nothing when unset.
    ''' </summary>
    Private strRT_Template As String
    Public Property RT_Template() As String
        Get
            Return strRT_Template
        End Get
        Set(ByVal value As String)
            strRT_Template = value
        End Set
    End Property

End Structure
#End Region

#Region "Structure to store information about Compressor Envelope Polygon"
''' <summary>
''' Holds the point lists for an operating envelope plus a second set for a restricted region. The
''' arrays are references, so each getter hands back the stored array itself. Changing an element
''' through EvaporatorPoint alters the data held in the record, and two copies of the record share
''' the same arrays until one of them is given a new array.
''' </summary>
Public Structure StructCompressorEnvelopePoint
    ''' <summary>
    ''' EvaporatorPoint, CondensingPoint and EnvelopeType are set independently, and nothing keeps
    ''' their lengths equal. Code that indexes them together must check the lengths first, and all
    ''' three are Nothing until set.
    ''' </summary>
    Private dblEvaporatorPoint As Double()
    Public Property EvaporatorPoint() As Double()
        Get
            Return dblEvaporatorPoint
        End Get
        Set(ByVal value As Double())
            dblEvaporatorPoint = value
        End Set
    End Property

    Private dblCondensingPoint As Double()
    Public Property CondensingPoint() As Double()
        Get
            Return dblCondensingPoint
        End Get
        Set(ByVal value As Double())
            dblCondensingPoint = value
        End Set
    End Property

    Private intEnvelopeType As Integer()
    Public Property EnvelopeType() As Integer()
        Get
            Return intEnvelopeType
        End Get
        Set(ByVal value As Integer())
            intEnvelopeType = value
        End Set
    End Property


    'restricted envelope for compressor
    Private dblEvaporatorPointRestricted As Double()
    ''' <summary>
    ''' The restricted arrays follow the same rules as the main ones and are independent of them. A
    ''' record can carry restricted points whether or not RestrictedArea is True.
    ''' </summary>
    Public Property EvaporatorPointRestricted() As Double()
        Get
            Return dblEvaporatorPointRestricted
        End Get
        Set(ByVal value As Double())
            dblEvaporatorPointRestricted = value
        End Set
    End Property

    Private dblCondensingPointRestricted As Double()
    Public Property CondensingPointRestricted() As Double()
        Get
            Return dblCondensingPointRestricted
        End Get
        Set(ByVal value As Double())
            dblCondensingPointRestricted = value
        End Set
    End Property

    Private intEnvelopeTypeRestricted As Integer()
    Public Property EnvelopeTypeRestricted() As Integer()
        Get
            Return intEnvelopeTypeRestricted
        End Get
        Set(ByVal value As Integer())
            intEnvelopeTypeRestricted = value
        End Set
    End Property

    ''' <summary>
    ''' False by default and not derived from the restricted arrays, so readers need to check both
    ''' this flag and that the restricted arrays are not Nothing.
    ''' </summary>
    Private blnRestrictedArea As Boolean
    Public Property RestrictedArea() As Boolean
        Get
            Return blnRestrictedArea
        End Get
        Set(ByVal value As Boolean)
            blnRestrictedArea = value
        End Set
    End Property

    ''' <summary>
    ''' A free-text note that is Nothing unless assigned, even when RestrictedArea is True.
    ''' </summary>
    Private strRestrictedAreaNote As String
    Public Property RestrictedAreaNote() As String
        Get
            Return strRestrictedAreaNote
        End Get
        Set(ByVal value As String)
            strRestrictedAreaNote = value
        End Set
    End Property

End Structure
#End Region
