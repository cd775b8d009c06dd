' Keeps one application-wide copy of location, mode flags, load-profile and time-window settings
' in Shared fields behind Shared properties, so any code can read or change them without an
' instance. Every property is a plain pass-through: none validates its value or updates another,
' so keeping related flags consistent is up to the callers. Creating an instance does nothing to
' these values; it only sets the current thread's culture.
Imports System.Threading
Public Class clsChangeSettingsMod_AEER
    ''' <summary>
    ''' Changes the culture of the whole current thread to en-US, which affects number and date
    ''' formatting for all later code on that thread. Any failure is swallowed. The Shared
    ''' properties work whether or not this constructor ever runs.
    ''' </summary>
    Public Sub New()
        Try
            Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim str As String = ""
        End Try
    End Sub
    ''' <summary>
    ''' Country, State and City are free text and stay Nothing until something sets them.
    ''' </summary>
    Private Shared _Country As String


    Private Shared _State As String

    Private Shared _City As String


    ''' <summary>
    ''' Backs IsFixed despite the shorter name. Nothing stops IsFixed and IsVariable from both being
    ''' True, and both start as False.
    ''' </summary>
    Private Shared _Fixed As Boolean


    Private Shared _IsVariable As Boolean

    ''' <summary>
    ''' IsSimple and IsAdvanced are independent flags as well, both False until set, with no check
    ''' that only one is on.
    ''' </summary>
    Private Shared _IsSimple As Boolean

    Private Shared _IsAdvanced As Boolean

    ''' <summary>
    ''' Plain string with no allowed-value check; it holds whatever the last caller assigned.
    ''' </summary>
    Private Shared _Advanced_LT_MT As String

    Public Shared Property Country() As String
        Get
            Return _Country
        End Get
        Set(value As String)
            _Country = value
        End Set
    End Property


    Public Shared Property State() As String
        Get
            Return _State
        End Get
        Set(value As String)
            _State = value
        End Set
    End Property

    Public Shared Property City() As String
        Get
            Return _City
        End Get
        Set(value As String)
            _City = value
        End Set
    End Property


    Public Shared Property IsFixed() As Boolean
        Get
            Return _Fixed
        End Get
        Set(value As Boolean)
            _Fixed = value
        End Set
    End Property


    Public Shared Property IsVariable() As Boolean
        Get
            Return _IsVariable
        End Get
        Set(value As Boolean)
            _IsVariable = value
        End Set
    End Property


    Public Shared Property IsSimple() As Boolean
        Get
            Return _IsSimple
        End Get
        Set(value As Boolean)
            _IsSimple = value
        End Set
    End Property


    Public Shared Property IsAdvanced() As Boolean
        Get
            Return _IsAdvanced
        End Get
        Set(value As Boolean)
            _IsAdvanced = value
        End Set
    End Property


    Public Shared Property Advanced_LT_MT() As String
        Get
            Return _Advanced_LT_MT
        End Get
        Set(value As String)
            _Advanced_LT_MT = value
        End Set
    End Property

    ''' <summary>
    ''' The only field with an initializer, so IsByEER reads True before any code sets it, while
    ''' IsByCapacity starts False.
    ''' </summary>
    Private Shared _IsByEER As Boolean = True

    Public Shared Property IsByEER() As Boolean
        Get
            Return _IsByEER
        End Get
        Set(value As Boolean)
            _IsByEER = value
        End Set
    End Property

    Private Shared _IsByCapacity As Boolean

    Public Shared Property IsByCapacity() As Boolean
        Get
            Return _IsByCapacity
        End Get
        Set(value As Boolean)
            _IsByCapacity = value
        End Set
    End Property

    ''' <summary>
    ''' IsMidPoint and IsEven start False and are not linked to each other or to any other flag.
    ''' </summary>
    Private Shared _IsMidPoint As Boolean

    Public Shared Property IsMidPoint() As Boolean
        Get
            Return _IsMidPoint
        End Get
        Set(value As Boolean)
            _IsMidPoint = value
        End Set
    End Property

    Private Shared _IsEven As Boolean

    Public Shared Property IsEven() As Boolean
        Get
            Return _IsEven
        End Get
        Set(value As Boolean)
            _IsEven = value
        End Set
    End Property

    ''' <summary>
    ''' The property shares the class's name, but it is just another Shared Boolean with a default
    ''' of False.
    ''' </summary>
    Private Shared _ChangeSettingsMod_AEER As Boolean

    Public Shared Property ChangeSettingsMod_AEER() As Boolean
        Get
            Return _ChangeSettingsMod_AEER
        End Get
        Set(value As Boolean)
            _ChangeSettingsMod_AEER = value
        End Set
    End Property

    Private Shared _IsMod_Weather_International As Boolean

    Public Shared Property IsMod_Weather_International() As Boolean
        Get
            Return _IsMod_Weather_International
        End Get
        Set(value As Boolean)
            _IsMod_Weather_International = value
        End Set
    End Property

    Private Shared _LoadProfileType As String

    Public Shared Property LoadProfileType() As String
        Get
            Return _LoadProfileType
        End Get
        Set(value As String)
            _LoadProfileType = value
        End Set
    End Property


    ''' <summary>
    ''' StartAM_PM and EndAM_PM are stored as text with no check of their content or of their order
    ''' relative to each other.
    ''' </summary>
    Private Shared _strStartAM_PM As String
    Public Shared Property StartAM_PM() As String
        Get
            Return _strStartAM_PM
        End Get
        Set(value As String)
            _strStartAM_PM = value
        End Set
    End Property

    Private Shared _strEndAM_PM As String
    Public Shared Property EndAM_PM() As String
        Get
            Return _strEndAM_PM
        End Get
        Set(value As String)
            _strEndAM_PM = value
        End Set
    End Property

    ''' <summary>
    ''' A temperature kept as a String, so callers must convert it themselves and handle Nothing,
    ''' which is its value until it is set.
    ''' </summary>
    Private Shared _MinCondTemp As String
    Public Shared Property MinCondTemp() As String
        Get
            Return _MinCondTemp
        End Get
        Set(value As String)
            _MinCondTemp = value
        End Set
    End Property
End Class
