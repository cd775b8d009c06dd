''' -----------------------------------------------------------------------------
''' Class	 : clsSinglePointSystemReport
''' 
''' -----------------------------------------------------------------------------
'''<summary>
'''This class represent the single point system report
'''</summary>
Public Class clsSinglePointSystemReport


    '''<summary>
    '''Line9 : Condensing Units
    '''        Model Name1 
    '''</summary>
    Private strModelName As String = ""
    '''<summary>
    '''Line9 : Condensing Units
    '''        Quantity1
    '''</summary>
    Private intQuantity As Integer = 1

    ''' <summary>
    ''' Starts False until set.
    ''' </summary>
    Private bln_IsVICompressor As Boolean = False

    '''<summary>
    '''Line5-4   : Rating section
    '''            Rating Reference Number
    '''</summary>
    Private strRatingRefNo As String

    '''<summary>
    '''Line5-1   : Rating section
    '''            Refrigerant Name
    '''</summary>
    Private strRefrigerant As String
    '''<summary>
    '''Line5-1   : Rating section
    '''            Frequency
    '''</summary>
    Private intFrequency As Integer

    '''<summary>
    '''Line5-3   : Rating section
    '''            Application Type
    '''</summary>
    Private strApplicationType As String

    '''<summary>
    '''Line7-2   : Other Variables
    '''          Saturation Temp
    '''</summary>
    Private dblSaturationTemp As Double
    '''<summary>
    '''Line7-4   : Other Variables
    '''          Desired Subcooling
    '''</summary>
    Private dblDesiredSubcooling As Double
    '''<summary>
    '''Line9 : Condensing Units
    '''        CondensingTemp1
    '''</summary>
    Private dblCondensingTemp As Double
    '''<summary>
    '''Line7-13   : Other Variables
    '''          EvapTemp
    '''</summary>
    Private dblEvapTemp As Double

    '''<summary>
    '''Line9 : Condensing Units
    '''        IsentropicEfficiency1
    '''</summary>
    Private dblIsentropicEfficiency As Double
    '''<summary>
    '''Line11 : line5 
    '''       Total Mass Flow Rate
    '''</summary>
    Private dblTotalMassFlowRate As Double
    '''<summary>
    '''Line11-2 : line5
    '''       SELDALIX Capacity
    '''</summary>
    Private dblSELDALIXCapacity As Double
    '''<summary>
    '''Line11-3 : line6
    '''       Injection Pressure
    '''</summary>
    Private dblInjectionPressure As Double
    '''<summary>
    '''Line11-4 : line5-1
    '''       SELDALIX Power
    '''</summary>
    Private dblSELDALIXPower As Double
    '''<summary>
    '''Line11-5 : line5-1
    '''       Economizer Load
    '''</summary>
    Private dblEconomizerLoad As Double
    '''<summary>
    '''Line11-6 : line6
    '''       Injection flow rate
    '''</summary>
    Private dblInjectionflowRate As Double

    '''<summary>
    '''       Temporary storage of the total mass flow rate
    '''</summary>
    Private dblTempStorageTotalMassFlowRate As Double
    '''<summary>
    '''       Temporary storage of the SELDALIX capacity
    '''</summary>
    Private dblTempStorageSELDALIXCapacity As Double
    '''<summary>
    '''       Temporary storage of the SELDALIX power
    '''</summary>
    Private dblTempStorageSELDALIXPower As Double
    '''<summary>
    '''       Temporary storage of the injection flow rate
    '''</summary>
    Private dblTempStorageInjectionflowRate As Double

    ''' <summary>
    ''' Sets the culture of the whole calling thread to en-US, not just this object, so later number
    ''' conversions on that thread use a period decimal point. A failure is ignored.
    ''' </summary>
    Public Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strError As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' ModelName starts as an empty string and Quantity as 1, so a report built without them still
    ''' has a usable name and a count of one. The other text fields start as Nothing.
    ''' </summary>
    Public Property ModelName() As String
        Get
            Return Me.strModelName
        End Get
        Set(ByVal Value As String)
            Me.strModelName = Value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is accepted here, including zero or a negative number.
    ''' </summary>
    Public Property Quantity() As Integer
        Get
            Return Me.intQuantity
        End Get
        Set(ByVal Value As Integer)
            Me.intQuantity = Value
        End Set
    End Property

    Public Property IsVICompressor() As Boolean
        Get
            Return Me.bln_IsVICompressor
        End Get
        Set(ByVal Value As Boolean)
            Me.bln_IsVICompressor = Value
        End Set
    End Property

    '''<Summary>
    '''     Propertty to set/get the rating reference number
    '''</Summary>
    Public Property RatingRefNo() As String
        Get
            Return Me.strRatingRefNo
        End Get
        Set(ByVal Value As String)
            Me.strRatingRefNo = Value
        End Set
    End Property

    Public Property Refrigerant() As String
        Get
            Return Me.strRefrigerant
        End Get
        Set(ByVal Value As String)
            Me.strRefrigerant = Value
        End Set
    End Property

    Public Property Frequency() As Integer
        Get
            Return Me.intFrequency
        End Get
        Set(ByVal Value As Integer)
            Me.intFrequency = Value
        End Set
    End Property

    '''<Summary>
    '''     Propertty to set/get the application type
    '''</Summary>
    Public Property ApplicationType() As String
        Get
            Return Me.strApplicationType
        End Get
        Set(ByVal Value As String)
            Me.strApplicationType = Value
        End Set
    End Property

    Public Property SaturationTemp() As Double
        Get
            Return Me.dblSaturationTemp
        End Get
        Set(ByVal Value As Double)
            Me.dblSaturationTemp = Value
        End Set
    End Property

    Public Property DesiredSubcooling() As Double
        Get
            Return Me.dblDesiredSubcooling
        End Get
        Set(ByVal Value As Double)
            Me.dblDesiredSubcooling = Value
        End Set
    End Property

    ''' <summary>
    ''' TcTemp reads and writes dblCondensingTemp, and TeTemp reads and writes dblEvapTemp, so the
    ''' property names differ from their fields.
    ''' </summary>
    Public Property TcTemp() As Double
        Get
            Return Me.dblCondensingTemp
        End Get
        Set(ByVal Value As Double)
            Me.dblCondensingTemp = Value
        End Set
    End Property

    Public Property TeTemp() As Double
        Get
            Return Me.dblEvapTemp
        End Get
        Set(ByVal Value As Double)
            Me.dblEvapTemp = Value
        End Set
    End Property

    Public Property IsentropicEfficiency() As Double
        Get
            Return Me.dblIsentropicEfficiency
        End Get
        Set(ByVal Value As Double)
            Me.dblIsentropicEfficiency = Value
        End Set
    End Property

    Public Property TotalMassFlowRate() As Double
        Get
            Return Me.dblTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            Me.dblTotalMassFlowRate = Value
        End Set
    End Property

    ''' <summary>
    ''' SELDALIXCapacity, SELDALIXPower and EconomizerLoad have no stated unit and are never derived here.
    ''' Each holds whatever the caller sets.
    ''' </summary>
    Public Property SELDALIXCapacity() As Double
        Get
            Return Me.dblSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            Me.dblSELDALIXCapacity = Value
        End Set
    End Property

    Public Property InjectionPressure() As Double
        Get
            Return Me.dblInjectionPressure
        End Get
        Set(ByVal Value As Double)
            Me.dblInjectionPressure = Value
        End Set
    End Property

    Public Property SELDALIXPower() As Double
        Get
            Return Me.dblSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            Me.dblSELDALIXPower = Value
        End Set
    End Property

    Public Property EconomizerLoad() As Double
        Get
            Return Me.dblEconomizerLoad
        End Get
        Set(ByVal Value As Double)
            Me.dblEconomizerLoad = Value
        End Set
    End Property

    Public Property InjectionflowRate() As Double
        Get
            Return Me.dblInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            Me.dblInjectionflowRate = Value
        End Set
    End Property

    ''' <summary>
    ''' The TempStorage properties are separate from TotalMassFlowRate, SELDALIXCapacity, SELDALIXPower and
    ''' InjectionflowRate. This class never copies between them, so any saving or restoring is up to
    ''' the caller.
    ''' </summary>
    Public Property TempStorageTotalMassFlowRate() As Double
        Get
            Return Me.dblTempStorageTotalMassFlowRate
        End Get
        Set(ByVal Value As Double)
            Me.dblTempStorageTotalMassFlowRate = Value
        End Set
    End Property

    Public Property TempStorageSELDALIXCapacity() As Double
        Get
            Return Me.dblTempStorageSELDALIXCapacity
        End Get
        Set(ByVal Value As Double)
            Me.dblTempStorageSELDALIXCapacity = Value
        End Set
    End Property


    Public Property TempStorageSELDALIXPower() As Double
        Get
            Return Me.dblTempStorageSELDALIXPower
        End Get
        Set(ByVal Value As Double)
            Me.dblTempStorageSELDALIXPower = Value
        End Set
    End Property

    Public Property TempStorageInjectionflowRate() As Double
        Get
            Return Me.dblTempStorageInjectionflowRate
        End Get
        Set(ByVal Value As Double)
            Me.dblTempStorageInjectionflowRate = Value
        End Set
    End Property

End Class
