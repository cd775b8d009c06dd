' Three plain data holders each describe one compressor entry: its identity (model, quantity,
' rating reference, refrigerant, frequency, application type), its operating temperatures, and the
' calculated results such as mass flow, capacity, power, economizer load and injection flow. None
' of them calculates anything. Every property is a direct get/set over one field with no
' validation or conversion, so the code that uses an entry must fill the inputs, run its own
' calculation and write the results back. Each of four results also has a TempStorage counterpart,
' which is fully independent storage, so a second set of results can be kept beside the current
' one. Only the first class's constructor reaches outside the object, by switching the calling
' thread's culture to en-US through the CultureInfo type imported here.
Imports System.Globalization

''' <summary>
''' Holds one compressor entry for the mechanical subcooling case. It is the only one of the three
''' classes whose constructor sets the thread culture. Its outputs are a subset of those in the
''' other two classes.
''' </summary>
Public Class clsCompressorsList_MechanicalSubcooling

    ''' <summary>
    ''' Only ModelName, Quantity and IsVICompressor have initializers (empty text, 1 and False).
    ''' Every other field starts at the language default: Nothing for strings and 0 for numbers.
    ''' </summary>
    Private strModelName As String = ""
    Private intQuantity As Int32 = 1
    Private bln_IsVICompressor As Boolean = False
    ''' <summary>
    ''' These three strings stay Nothing until a caller assigns them, so calling a string method on
    ''' them before assignment throws a NullReferenceException.
    ''' </summary>
    Private strRatingRefNo As String
    Private strRefrigerant As String
    Private intFrequency As Int32
    Private strApplicationType As String

    ' Operating Conditions
    Private dblSaturationTemp As Double
    ''' <summary>
    ''' Inputs are plain Doubles kept exactly as assigned. No unit conversion or range check happens
    ''' here, so the caller must supply the units its calculation expects.
    ''' </summary>
    Private dblDesiredSubcooling As Double
    Private dblCondensingTemp As Double
    Private dblEvapTemp As Double
    Private dblIsentropicEfficiency As Double

    ' Output
    Private dblTotalMassFlowRate As Double
    ''' <summary>
    ''' Result fields start at 0, so an entry read before any calculation has run reports zero
    ''' capacity and power, not an error.
    ''' </summary>
    Private dblSELDALIXCapacity As Double
    Private dblEvaporatorCapacity As Double
    Private dblSELDALIXPower As Double
    Private dblEconomizerLoad As Double
    Private dblInjectionflowRate As Double

    ''' <summary>
    ''' Second copies of four results. No member of this class copies values between these and the
    ''' matching live fields, so each pair changes only when written directly.
    ''' </summary>
    Private dblTempStorageTotalMassFlowRate As Double
    Private dblTempStorageSELDALIXCapacity As Double
    Private dblTempStorageSELDALIXPower As Double
    Private dblTempStorageInjectionflowRate As Double



    ''' <summary>
    ''' Runs on every construction, so creating any instance of this class changes the culture of
    ''' the thread that creates it, not just state inside the object.
    ''' </summary>
    Public Sub New()
        Try
            ' CurrentCulture governs later number parsing and formatting on this thread. Under
            ' en-US the value 1.5 formats as "1.5" and "1.5" parses back to 1.5, while a
            ' comma-decimal culture would produce "1,5". The setting persists after this object is
            ' gone and also affects instances of the other two classes created or used on the same
            ' thread.
            System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")

        Catch exp As Exception

            ' The exception is caught and discarded, so construction never fails here. If setting
            ' the culture throws, the thread keeps its previous culture and the object is still
            ' returned.
            Dim strTemp As String = ""

        End Try
    End Sub

    Public Property ModelName() As String
        Get
            Return strModelName
        End Get
        Set(ByVal Value As String)
            strModelName = Value
        End Set
    End Property

    ''' <summary>
    ''' Any Int32 is accepted, including 0 or negative counts. Nothing here multiplies results by
    ''' the quantity, so the stored results are not scaled by it.
    ''' </summary>
    Public Property Quantity() As Int32
        Get
            Return intQuantity
        End Get
        Set(ByVal Value As Int32)
            intQuantity = Value
        End Set
    End Property

    ''' <summary>
    ''' The flag is only stored. No member of these classes branches on it, so any behaviour tied to
    ''' it happens in the code reading the entry.
    ''' </summary>
    Public Property IsVICompressor() As Boolean
        Get
            Return bln_IsVICompressor
        End Get
        Set(ByVal Value As Boolean)
            bln_IsVICompressor = Value
        End Set
    End Property

    Public Property RatingRefNo() As String
        Get
            Return strRatingRefNo
        End Get
        Set(ByVal Value As String)
            strRatingRefNo = Value
        End Set
    End Property

    Public Property Refrigerant() As String
        Get
            Return strRefrigerant
        End Get
        Set(ByVal Value As String)
            strRefrigerant = Value
        End Set
    End Property

    Public Property Frequency() As Int32
        Get
            Return intFrequency
        End Get
        Set(ByVal Value As Int32)
            intFrequency = Value
        End Set
    End Property

    Public Property ApplicationType() As String
        Get
            Return strApplicationType
        End Get
        Set(ByVal Value As String)
            strApplicationType = Value
        End Set
    End Property


    Public Property SaturationTemp() As Double
        Get
            Return dblSaturationTemp
        End Get
        Set(ByVal Value As Double)
            dblSaturationTemp = Value
        End Set
    End Property

    Public Property DesiredSubcooling() As Double
        Get
            Return dblDesiredSubcooling
        End Get
        Set(ByVal Value As Double)
            dblDesiredSubcooling = Value
        End Set
    End Property
    ''' <summary>
    ''' TcTemp reads and writes the field dblCondensingTemp. The property name and field name
    ''' differ, but there is only one stored value.
    ''' </summary>
    Public Property TcTemp() As Double
        Get
            Return dblCondensingTemp
        End Get
        Set(ByVal Value As Double)
            dblCondensingTemp = Value
        End Set
    End Property
    ''' <summary>
    ''' TeTemp reads and writes the field dblEvapTemp, the same one-to-one pairing as TcTemp.
    ''' </summary>
    Public Property TeTemp() As Double
        Get
            Return dblEvapTemp
        End Get
        Set(ByVal Value As Double)
            dblEvapTemp = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored without normalization, so a caller passing 75 gets 75 back, not 0.75. The scale must
    ''' match what the calculation using it expects.
    ''' </summary>
    Public Property IsentropicEfficiency() As Double
        Get
            Return dblIsentropicEfficiency
        End Get
        Set(ByVal Value As Double)
            dblIsentropicEfficiency = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by whatever computes the entry. The class never derives it from the operating
    ''' conditions above.
    ''' </summary>
    Public Property TotalMassFlowRate() As Double
        Get
            Return dblTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            dblTotalMassFlowRate = Value
        End Set
    End Property

    Public Property SELDALIXCapacity() As Double
        Get
            Return dblSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXCapacity = Value
        End Set
    End Property

    Public Property EvaporatorCapacity() As Double
        Get
            Return dblEvaporatorCapacity
        End Get
        Set(ByVal Value As Double)
            dblEvaporatorCapacity = Value
        End Set
    End Property

    Public Property SELDALIXPower() As Double
        Get
            Return dblSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXPower = Value
        End Set
    End Property

    Public Property EconomizerLoad() As Double
        Get
            Return dblEconomizerLoad
        End Get
        Set(ByVal Value As Double)
            dblEconomizerLoad = Value
        End Set
    End Property

    Public Property InjectionflowRate() As Double
        Get
            Return dblInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblInjectionflowRate = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting TempStorageTotalMassFlowRate leaves TotalMassFlowRate unchanged, and the reverse
    ''' holds too. A caller that wants a snapshot must copy the value explicitly.
    ''' </summary>
    Public Property TempStorageTotalMassFlowRate() As Double
        Get
            Return dblTempStorageTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            dblTempStorageTotalMassFlowRate = Value
        End Set
    End Property

    Public Property TempStorageSELDALIXCapacity() As Double
        Get
            Return dblTempStorageSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            dblTempStorageSELDALIXCapacity = Value
        End Set
    End Property

    ''' <summary>
    ''' Same independence rule as the other TempStorage properties: it pairs with SELDALIXPower by
    ''' name only.
    ''' </summary>
    Public Property TempStorageSELDALIXPower() As Double
        Get
            Return dblTempStorageSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            dblTempStorageSELDALIXPower = Value
        End Set
    End Property

    Public Property TempStorageInjectionflowRate() As Double
        Get
            Return dblTempStorageInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblTempStorageInjectionflowRate = Value
        End Set
    End Property

End Class

''' <summary>
''' Holds one compressor entry for the capacity step case. It has the same identity and
''' operating-condition members as the mechanical subcooling class, plus extra outputs: current,
''' SWEPCHR, three separate subcooling capacities, economizer subcooling and saturated economizer
''' temperature, and a downstream injection flow.
''' </summary>
Public Class clsCompressorsList_CapacityStep

    Private strModelName As String = ""
    Private intQuantity As Int32 = 1
    Private bln_IsVICompressor As Boolean = False
    Private strRatingRefNo As String
    Private strRefrigerant As String
    Private intFrequency As Int32
    Private strApplicationType As String

    ' Operating Conditions
    Private dblSaturationTemp As Double
    Private dblDesiredSubcooling As Double
    Private dblCondensingTemp As Double
    Private dblEvapTemp As Double
    Private dblIsentropicEfficiency As Double

    ' Output
    Private dblCurrent As Double
    Private dblTotalMassFlowRate As Double
    Private dblSELDALIXCapacity As Double
    Private dblSWEPCHR As Double
    Private dblSELDALIXMechSubcoolingCapacity As Double
    Private dblSELDALIXCondSubcoolingCapacity As Double
    Private dblSELDALIXNatSubcoolingCapacity As Double
    Private dblEvaporatorCapacity As Double
    ''' <summary>
    ''' These two fields are Public, and their properties below wrap the same storage. Writing
    ''' either the field or the property changes what the other returns.
    ''' </summary>
    Public dblEconomizerSubcooling As Double
    Public dblSatEconomizerTemp As Double
    Private dblSELDALIXPower As Double
    Private dblEconomizerLoad As Double
    Private dblInjectionflowRate As Double
    ''' <summary>
    ''' A separate value from dblInjectionflowRate. No member keeps the two related, so each must be
    ''' written on its own.
    ''' </summary>
    Private dblDownStreamInjectionflowRate As Double
    Private dblTempStorageTotalMassFlowRate As Double
    Private dblTempStorageSELDALIXCapacity As Double
    Private dblTempStorageSELDALIXPower As Double
    Private dblTempStorageInjectionflowRate As Double

    ''' <summary>
    ''' Unlike the mechanical subcooling class, this constructor does not touch the thread culture.
    ''' Number formatting for this object depends on whatever culture the thread already has.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property ModelName() As String
        Get
            Return strModelName
        End Get
        Set(ByVal Value As String)
            strModelName = Value
        End Set
    End Property

    Public Property Quantity() As Int32
        Get
            Return intQuantity
        End Get
        Set(ByVal Value As Int32)
            intQuantity = Value
        End Set
    End Property

    Public Property IsVICompressor() As Boolean
        Get
            Return bln_IsVICompressor
        End Get
        Set(ByVal Value As Boolean)
            bln_IsVICompressor = Value
        End Set
    End Property

    Public Property RatingRefNo() As String
        Get
            Return strRatingRefNo
        End Get
        Set(ByVal Value As String)
            strRatingRefNo = Value
        End Set
    End Property

    Public Property Refrigerant() As String
        Get
            Return strRefrigerant
        End Get
        Set(ByVal Value As String)
            strRefrigerant = Value
        End Set
    End Property

    Public Property Frequency() As Int32
        Get
            Return intFrequency
        End Get
        Set(ByVal Value As Int32)
            intFrequency = Value
        End Set
    End Property

    Public Property ApplicationType() As String
        Get
            Return strApplicationType
        End Get
        Set(ByVal Value As String)
            strApplicationType = Value
        End Set
    End Property


    Public Property SaturationTemp() As Double
        Get
            Return dblSaturationTemp
        End Get
        Set(ByVal Value As Double)
            dblSaturationTemp = Value
        End Set
    End Property

    Public Property DesiredSubcooling() As Double
        Get
            Return dblDesiredSubcooling
        End Get
        Set(ByVal Value As Double)
            dblDesiredSubcooling = Value
        End Set
    End Property
    Public Property TcTemp() As Double
        Get
            Return dblCondensingTemp
        End Get
        Set(ByVal Value As Double)
            dblCondensingTemp = Value
        End Set
    End Property
    Public Property TeTemp() As Double
        Get
            Return dblEvapTemp
        End Get
        Set(ByVal Value As Double)
            dblEvapTemp = Value
        End Set
    End Property

    Public Property IsentropicEfficiency() As Double
        Get
            Return dblIsentropicEfficiency
        End Get
        Set(ByVal Value As Double)
            dblIsentropicEfficiency = Value
        End Set
    End Property


    ''' <summary>
    ''' Stored as given. Nothing in the class derives it from power or frequency.
    ''' </summary>
    Public Property Current() As Double
        Get
            Return dblCurrent
        End Get
        Set(ByVal Value As Double)
            dblCurrent = Value
        End Set
    End Property

    Public Property TotalMassFlowRate() As Double
        Get
            Return dblTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            dblTotalMassFlowRate = Value
        End Set
    End Property

    Public Property SELDALIXCapacity() As Double
        Get
            Return dblSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXCapacity = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored and returned unchanged. The class places no relation between it and any other result.
    ''' </summary>
    Public Property SWEPCHR() As Double
        Get
            Return dblSWEPCHR
        End Get
        Set(ByVal Value As Double)
            dblSWEPCHR = Value
        End Set
    End Property

    ''' <summary>
    ''' The mechanical, condenser and natural subcooling capacities are kept as three separate
    ''' values. The class stores no total, so any sum must be formed by the code reading them.
    ''' </summary>
    Public Property SELDALIXMechSubcoolingCapacity() As Double
        Get
            Return dblSELDALIXMechSubcoolingCapacity
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXMechSubcoolingCapacity = Value
        End Set
    End Property

    Public Property SELDALIXCondSubcoolingCapacity() As Double
        Get
            Return dblSELDALIXCondSubcoolingCapacity
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXCondSubcoolingCapacity = Value
        End Set
    End Property
    Public Property SELDALIXNatSubcoolingCapacity() As Double
        Get
            Return dblSELDALIXNatSubcoolingCapacity
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXNatSubcoolingCapacity = Value
        End Set
    End Property

    Public Property EvaporatorCapacity() As Double
        Get
            Return dblEvaporatorCapacity
        End Get
        Set(ByVal Value As Double)
            dblEvaporatorCapacity = Value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the public field dblEconomizerSubcooling. For example, after
    ''' obj.dblEconomizerSubcooling = 5, EconomizerSubcooling returns 5 with no extra step.
    ''' </summary>
    Public Property EconomizerSubcooling() As Double
        Get
            Return dblEconomizerSubcooling
        End Get
        Set(ByVal Value As Double)
            dblEconomizerSubcooling = Value
        End Set
    End Property
    ''' <summary>
    ''' Same shared storage as EconomizerSubcooling: it wraps the public field dblSatEconomizerTemp
    ''' directly.
    ''' </summary>
    Public Property SatEconomizerTemp() As Double
        Get
            Return dblSatEconomizerTemp
        End Get
        Set(ByVal Value As Double)
            dblSatEconomizerTemp = Value
        End Set
    End Property

    Public Property SELDALIXPower() As Double
        Get
            Return dblSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXPower = Value
        End Set
    End Property

    Public Property EconomizerLoad() As Double
        Get
            Return dblEconomizerLoad
        End Get
        Set(ByVal Value As Double)
            dblEconomizerLoad = Value
        End Set
    End Property

    Public Property InjectionflowRate() As Double
        Get
            Return dblInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblInjectionflowRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Independent of InjectionflowRate. Setting one leaves the other at its previous value, which
    ''' is 0 if it was never written.
    ''' </summary>
    Public Property DownStreamInjectionflowRate() As Double
        Get
            Return dblDownStreamInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblDownStreamInjectionflowRate = Value
        End Set
    End Property
    ''' <summary>
    ''' These four properties follow the same pairing as in the first class: each keeps its own
    ''' value, apart from the live result with the matching name.
    ''' </summary>
    Public Property TempStorageTotalMassFlowRate() As Double
        Get
            Return dblTempStorageTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            dblTempStorageTotalMassFlowRate = Value
        End Set
    End Property

    Public Property TempStorageSELDALIXCapacity() As Double
        Get
            Return dblTempStorageSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            dblTempStorageSELDALIXCapacity = Value
        End Set
    End Property

    Public Property TempStorageSELDALIXPower() As Double
        Get
            Return dblTempStorageSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            dblTempStorageSELDALIXPower = Value
        End Set
    End Property

    ''' <summary>
    ''' The last TempStorage value. Like the others, it is changed only by direct assignment.
    ''' </summary>
    Public Property TempStorageInjectionflowRate() As Double
        Get
            Return dblTempStorageInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblTempStorageInjectionflowRate = Value
        End Set
    End Property

End Class

''' <summary>
''' Holds one compressor entry for the AEER context menu. Its member set matches the capacity step
''' class except for two differences: it lacks current, SWEPCHR and the three subcooling capacities,
''' and it adds an injection pressure.
''' </summary>
Public Class clsCompressorsList_AEER_ContextMenu

    Private strModelName As String = ""
    Private intQuantity As Int32 = 1
    Private bln_IsVICompressor As Boolean = False
    Private strRatingRefNo As String
    Private strRefrigerant As String
    Private intFrequency As Int32
    Private strApplicationType As String

    ' Operating Conditions
    Private dblSaturationTemp As Double
    ''' <summary>
    ''' Public fields again, shared with the EconomizerSubcooling and SatEconomizerTemp properties
    ''' below. Here they are grouped with the operating conditions rather than the outputs.
    ''' </summary>
    Public dblEconomizerSubcooling As Double
    Public dblSatEconomizerTemp As Double

    'Output
    Private dblDesiredSubcooling As Double
    Private dblCondensingTemp As Double
    Private dblEvapTemp As Double
    Private dblIsentropicEfficiency As Double
    Private dblTotalMassFlowRate As Double
    Private dblSELDALIXCapacity As Double
    Private dblEvaporatorCapacity As Double
    Private dblSELDALIXPower As Double
    Private dblEconomizerLoad As Double
    ''' <summary>
    ''' Injection pressure is stored only in this class. It starts at 0 until assigned.
    ''' </summary>
    Private dblInjectionPressure As Double
    Private dblInjectionflowRate As Double
    Private dblDownStreamInjectionflowRate As Double
    Private dblTempStorageTotalMassFlowRate As Double
    Private dblTempStorageSELDALIXCapacity As Double
    Private dblTempStorageSELDALIXPower As Double
    Private dblTempStorageInjectionflowRate As Double

    ''' <summary>
    ''' Does not set the thread culture, so it behaves like the capacity step class in that respect.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Property ModelName() As String
        Get
            Return strModelName
        End Get
        Set(ByVal Value As String)
            strModelName = Value
        End Set
    End Property

    ''' <summary>
    ''' As in the other classes, Quantity defaults to 1 and accepts any Int32 without checking.
    ''' </summary>
    Public Property Quantity() As Int32
        Get
            Return intQuantity
        End Get
        Set(ByVal Value As Int32)
            intQuantity = Value
        End Set
    End Property

    Public Property IsVICompressor() As Boolean
        Get
            Return bln_IsVICompressor
        End Get
        Set(ByVal Value As Boolean)
            bln_IsVICompressor = Value
        End Set
    End Property

    Public Property RatingRefNo() As String
        Get
            Return strRatingRefNo
        End Get
        Set(ByVal Value As String)
            strRatingRefNo = Value
        End Set
    End Property

    Public Property Refrigerant() As String
        Get
            Return strRefrigerant
        End Get
        Set(ByVal Value As String)
            strRefrigerant = Value
        End Set
    End Property

    Public Property Frequency() As Int32
        Get
            Return intFrequency
        End Get
        Set(ByVal Value As Int32)
            intFrequency = Value
        End Set
    End Property

    Public Property ApplicationType() As String
        Get
            Return strApplicationType
        End Get
        Set(ByVal Value As String)
            strApplicationType = Value
        End Set
    End Property

    Public Property SaturationTemp() As Double
        Get
            Return dblSaturationTemp
        End Get
        Set(ByVal Value As Double)
            dblSaturationTemp = Value
        End Set
    End Property
    ''' <summary>
    ''' Same storage as the public field dblEconomizerSubcooling, so a direct field write shows up
    ''' here immediately.
    ''' </summary>
    Public Property EconomizerSubcooling() As Double
        Get
            Return dblEconomizerSubcooling
        End Get
        Set(ByVal Value As Double)
            dblEconomizerSubcooling = Value
        End Set
    End Property
    Public Property SatEconomizerTemp() As Double
        Get
            Return dblSatEconomizerTemp
        End Get
        Set(ByVal Value As Double)
            dblSatEconomizerTemp = Value
        End Set
    End Property
    Public Property DesiredSubcooling() As Double
        Get
            Return dblDesiredSubcooling
        End Get
        Set(ByVal Value As Double)
            dblDesiredSubcooling = Value
        End Set
    End Property
    ''' <summary>
    ''' TcTemp maps to dblCondensingTemp here as well, so the three classes expose the same property
    ''' names over the same kind of field.
    ''' </summary>
    Public Property TcTemp() As Double
        Get
            Return dblCondensingTemp
        End Get
        Set(ByVal Value As Double)
            dblCondensingTemp = Value
        End Set
    End Property
    Public Property TeTemp() As Double
        Get
            Return dblEvapTemp
        End Get
        Set(ByVal Value As Double)
            dblEvapTemp = Value
        End Set
    End Property

    Public Property IsentropicEfficiency() As Double
        Get
            Return dblIsentropicEfficiency
        End Get
        Set(ByVal Value As Double)
            dblIsentropicEfficiency = Value
        End Set
    End Property

    Public Property TotalMassFlowRate() As Double
        Get
            Return dblTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            dblTotalMassFlowRate = Value
        End Set
    End Property

    Public Property SELDALIXCapacity() As Double
        Get
            Return dblSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXCapacity = Value
        End Set
    End Property

    Public Property EvaporatorCapacity() As Double
        Get
            Return dblEvaporatorCapacity
        End Get
        Set(ByVal Value As Double)
            dblEvaporatorCapacity = Value
        End Set
    End Property

    Public Property SELDALIXPower() As Double
        Get
            Return dblSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            dblSELDALIXPower = Value
        End Set
    End Property

    Public Property EconomizerLoad() As Double
        Get
            Return dblEconomizerLoad
        End Get
        Set(ByVal Value As Double)
            dblEconomizerLoad = Value
        End Set
    End Property
    ''' <summary>
    ''' Plain storage with no conversion. The value comes back exactly as assigned, in whatever unit
    ''' the caller used.
    ''' </summary>
    Public Property InjectionPressure() As Double
        Get
            Return dblInjectionPressure
        End Get
        Set(ByVal Value As Double)
            dblInjectionPressure = Value
        End Set
    End Property

    Public Property InjectionflowRate() As Double
        Get
            Return dblInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblInjectionflowRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from InjectionflowRate, with no link enforced between the two.
    ''' </summary>
    Public Property DownStreamInjectionflowRate() As Double
        Get
            Return dblDownStreamInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblDownStreamInjectionflowRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Independent snapshot slots, as in the other two classes. Nothing here fills them from the
    ''' live results.
    ''' </summary>
    Public Property TempStorageTotalMassFlowRate() As Double
        Get
            Return dblTempStorageTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            dblTempStorageTotalMassFlowRate = Value
        End Set
    End Property

    Public Property TempStorageSELDALIXCapacity() As Double
        Get
            Return dblTempStorageSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            dblTempStorageSELDALIXCapacity = Value
        End Set
    End Property

    Public Property TempStorageSELDALIXPower() As Double
        Get
            Return dblTempStorageSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            dblTempStorageSELDALIXPower = Value
        End Set
    End Property

    ''' <summary>
    ''' The final TempStorage value. It changes only through this property's setter.
    ''' </summary>
    Public Property TempStorageInjectionflowRate() As Double
        Get
            Return dblTempStorageInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            dblTempStorageInjectionflowRate = Value
        End Set
    End Property

End Class
