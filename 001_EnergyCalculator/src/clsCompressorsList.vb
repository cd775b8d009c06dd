Imports System.Threading

''' <summary>
''' One selected compressor with its rating inputs and calculated results. Unlike the shared
''' settings class, each instance holds its own values. The constructor still changes the culture of
''' the calling thread.
''' </summary>
Public Class clsCompressorsList
    ''' <summary>
    ''' This runs on each construction, so creating an entry switches the calling thread to en-US
    ''' formatting for all later work on that thread, not just for this object. For example,
    ''' Double.Parse("12.5") then yields 12.5 on that thread.
    ''' </summary>
    Public Sub New()
        Try
            ' Assigning CurrentCulture changes number and date formatting only. CurrentUICulture
            ' is left alone, so resource lookup on the thread stays as it was.
            Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            ' Any exception from the culture change is caught here and not rethrown. The object is
            ' still created, and the thread keeps the culture it had before.
            Dim str As String = ""
        End Try

    End Sub
    ''' <summary>
    ''' This starts as an empty string rather than Nothing, so members such as Length can be called
    ''' on ModelName before it is ever set.
    ''' </summary>
    Private strModelName As String = ""
    ''' <summary>
    ''' Like every property in this class, the setter stores the value exactly as given, with no
    ''' trimming, validation or change notification.
    ''' </summary>
    Public Property ModelName() As String
        Get
            Return strModelName
        End Get
        Set(value As String)
            strModelName = value
        End Set
    End Property


    ''' <summary>
    ''' Quantity defaults to 1, so an entry counts as one unit unless it is set. ModelName starts as
    ''' an empty string, while RatingRefNo, Refrigerant and ApplicationType start as Nothing.
    ''' </summary>
    Private intQuantity As Integer = 1
    ''' <summary>
    ''' No range check is applied, so 0 or a negative count is stored as given. The default of 1
    ''' holds only until the setter runs.
    ''' </summary>
    Public Property Quantity() As Integer
        Get
            Return intQuantity
        End Get
        Set(value As Integer)
            intQuantity = value
        End Set
    End Property

    ''' <summary>
    ''' IsVICompressor starts as False until a caller sets it.
    ''' </summary>
    Private bln_IsVICompressor As Boolean = False
    Public Property IsVICompressor() As Boolean
        Get
            Return bln_IsVICompressor
        End Get
        Set(value As Boolean)
            bln_IsVICompressor = value
        End Set
    End Property

    ''' <summary>
    ''' This stays Nothing until set. VB's = operator treats Nothing and "" as equal, but calling a
    ''' member such as Trim on the unset value throws NullReferenceException.
    ''' </summary>
    Private strRatingRefNo As String
    Public Property RatingRefNo() As String
        Get
            Return strRatingRefNo
        End Get
        Set(value As String)
            strRatingRefNo = value
        End Set
    End Property


    Private strRefrigerant As String
    ''' <summary>
    ''' Any text is accepted, and no list of allowed names is checked here.
    ''' </summary>
    Public Property Refrigerant() As String
        Get
            Return strRefrigerant
        End Get
        Set(value As String)
            strRefrigerant = value
        End Set
    End Property

    ''' <summary>
    ''' Frequency is an Integer and is 0 when never set.
    ''' </summary>
    Private intFrequency As Integer
    ''' <summary>
    ''' The Integer type means a fractional frequency cannot be kept. The setter accepts any
    ''' Integer, including 0 and negatives.
    ''' </summary>
    Public Property Frequency() As Integer
        Get
            Return intFrequency
        End Get
        Set(value As Integer)
            intFrequency = value
        End Set
    End Property

    Private strApplicationType As String
    ''' <summary>
    ''' This is free text with no check against fixed values, so spelling and case must match
    ''' whatever code later compares it.
    ''' </summary>
    Public Property ApplicationType() As String
        Get
            Return strApplicationType
        End Get
        Set(value As String)
            strApplicationType = value
        End Set
    End Property

    Private dblSaturationTemp As Double
    ''' <summary>
    ''' Each Double in this class starts at 0.0, so a value that was never set cannot be told apart
    ''' from a real 0.
    ''' </summary>
    Public Property SaturationTemp() As Double
        Get
            Return dblSaturationTemp
        End Get
        Set(value As Double)
            dblSaturationTemp = value
        End Set
    End Property

    Private dblDesiredSubcooling As Double
    Public Property DesiredSubcooling() As Double
        Get
            Return dblDesiredSubcooling
        End Get
        Set(value As Double)
            dblDesiredSubcooling = value
        End Set
    End Property

    Private dblCondensingTemp As Double
    ''' <summary>
    ''' TcTemp and TeTemp read and write the fields dblCondensingTemp and dblEvapTemp.
    ''' </summary>
    Public Property TcTemp() As Double
        Get
            Return dblCondensingTemp
        End Get
        Set(value As Double)
            dblCondensingTemp = value
        End Set
    End Property

    Private dblEvapTemp As Double
    ''' <summary>
    ''' The setter does not compare this value with TcTemp, so any pair of values is accepted in
    ''' either order.
    ''' </summary>
    Public Property TeTemp() As Double
        Get
            Return dblEvapTemp
        End Get
        Set(value As Double)
            dblEvapTemp = value
        End Set
    End Property

    Private dblIsentropicEfficiency As Double
    ''' <summary>
    ''' No range is enforced, so 0.75 and 75 are both stored exactly as given. Callers must agree on
    ''' the scale.
    ''' </summary>
    Public Property IsentropicEfficiency() As Double
        Get
            Return dblIsentropicEfficiency
        End Get
        Set(value As Double)
            dblIsentropicEfficiency = value
        End Set
    End Property

    Private dblTotalMassFlowRate As Double
    ''' <summary>
    ''' Nothing here derives this value from other properties. It stays 0.0 until some caller writes
    ''' a result into it.
    ''' </summary>
    Public Property TotalMassFlowRate() As Double
        Get
            Return dblTotalMassFlowRate
        End Get
        Set(value As Double)
            dblTotalMassFlowRate = value
        End Set
    End Property

    Private dblSELDALIXCapacity As Double
    ''' <summary>
    ''' Results are not recomputed when inputs such as TcTemp or TeTemp change. After an input is
    ''' edited, this keeps its earlier value until a caller writes a new one.
    ''' </summary>
    Public Property SELDALIXCapacity() As Double
        Get
            Return dblSELDALIXCapacity
        End Get
        Set(value As Double)
            dblSELDALIXCapacity = value
        End Set
    End Property

    Private dblEvaporatorCapacity As Double
    Public Property EvaporatorCapacity() As Double
        Get
            Return dblEvaporatorCapacity
        End Get
        Set(value As Double)
            dblEvaporatorCapacity = value
        End Set
    End Property

    ''' <summary>
    ''' This field and dblSatEconomizerTemp are declared Public, so other code can change them
    ''' directly without going through their properties.
    ''' </summary>
    Public dblEconomizerSubcooling As Double
    ''' <summary>
    ''' The property and the public field share dblEconomizerSubcooling, so a write through either
    ''' one is seen at once through the other.
    ''' </summary>
    Public Property EconomizerSubcooling() As Double
        Get
            Return dblEconomizerSubcooling
        End Get
        Set(value As Double)
            dblEconomizerSubcooling = value
        End Set
    End Property

    Public dblSatEconomizerTemp As Double
    Public Property SatEconomizerTemp() As Double
        Get
            Return dblSatEconomizerTemp
        End Get
        Set(value As Double)
            dblSatEconomizerTemp = value
        End Set
    End Property

    Private dblSELDALIXPower As Double
    Public Property SELDALIXPower() As Double
        Get
            Return dblSELDALIXPower
        End Get
        Set(value As Double)
            dblSELDALIXPower = value
        End Set
    End Property

    Private dblEconomizerLoad As Double
    Public Property EconomizerLoad() As Double
        Get
            Return dblEconomizerLoad
        End Get
        Set(value As Double)
            dblEconomizerLoad = value
        End Set
    End Property

    Private dblInjectionflowRate As Double
    ''' <summary>
    ''' InjectionflowRate and DownStreamInjectionflowRate use separate fields, so setting one leaves
    ''' the other unchanged.
    ''' </summary>
    Public Property InjectionflowRate() As Double
        Get
            Return dblInjectionflowRate
        End Get
        Set(value As Double)
            dblInjectionflowRate = value
        End Set
    End Property

    Private dblInjectionPressure As Double
    Public Property InjectionPressure() As Double
        Get
            Return dblInjectionPressure
        End Get
        Set(value As Double)
            dblInjectionPressure = value
        End Set
    End Property

    Private dblDownStreamInjectionflowRate As Double
    Public Property DownStreamInjectionflowRate() As Double
        Get
            Return dblDownStreamInjectionflowRate
        End Get
        Set(value As Double)
            dblDownStreamInjectionflowRate = value
        End Set
    End Property


    ''' <summary>
    ''' Each TempStorage property has its own field, separate from TotalMassFlowRate, SELDALIXCapacity,
    ''' SELDALIXPower and InjectionflowRate. Writing one does not change its counterpart.
    ''' </summary>
    Private dblTempStorageTotalMassFlowRate As Double
    ''' <summary>
    ''' Nothing in this class copies values into or out of the TempStorage fields. Any
    ''' save-and-restore against the main properties must be done by the caller.
    ''' </summary>
    Public Property TempStorageTotalMassFlowRate() As Double
        Get
            Return dblTempStorageTotalMassFlowRate
        End Get
        Set(value As Double)
            dblTempStorageTotalMassFlowRate = value
        End Set
    End Property

    Private dblTempStorageSELDALIXCapacity As Double
    Public Property TempStorageSELDALIXCapacity() As Double
        Get
            Return dblTempStorageSELDALIXCapacity
        End Get
        Set(value As Double)
            dblTempStorageSELDALIXCapacity = value
        End Set
    End Property

    Private dblTempStorageSELDALIXPower As Double
    Public Property TempStorageSELDALIXPower() As Double
        Get
            Return dblTempStorageSELDALIXPower
        End Get
        Set(value As Double)
            dblTempStorageSELDALIXPower = value
        End Set
    End Property

    Private dblTempStorageInjectionflowRate As Double
    Public Property TempStorageInjectionflowRate() As Double
        Get
            Return dblTempStorageInjectionflowRate
        End Get
        Set(value As Double)
            dblTempStorageInjectionflowRate = value
        End Set
    End Property

End Class
