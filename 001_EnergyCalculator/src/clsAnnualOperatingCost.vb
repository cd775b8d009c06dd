' Stores the descriptive settings of one unit (model, refrigerant, frequency, application type,
' rating reference, phase and tested voltage) as plain get/set properties with no validation or
' derived values. Callers fill the properties and read them back, and nothing here computes from
' them.
Option Strict Off
Option Explicit On

Imports ProjectInfo.INFO
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports DataAccessLayer
Imports clsCommonUtility
Public Class clsAnnualOperatingCost


    Private strModelName As String
    Private strRefrigerant As String
    Private intFrequency As Integer
    Private strApplicationType As String
    Private strRatingRefNo As String
    Private _Phase As Integer

    Dim _TestedVolts As String

    ''' <summary>
    ''' Sets the current thread's culture to en-US so numbers and dates on that thread format and
    ''' parse with "." decimals. This lasts beyond the object and affects the whole thread, and any
    ''' failure is caught and dropped, so construction does not fail here.
    ''' </summary>
    Public Sub New()
        Try
            Threading.Thread.CurrentThread.CurrentCulture() = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strErrorMessage As String = ""
        End Try
    End Sub
    Public Property ModelName() As String
        Get
            ModelName = strModelName
        End Get
        Set(ByVal Value As String)
            strModelName = Value
        End Set
    End Property


    Public Property Refrigerant() As String
        Get
            Refrigerant = strRefrigerant
        End Get
        Set(ByVal Value As String)
            strRefrigerant = Value
        End Set
    End Property

    Public Property Frequency() As Integer
        Get
            Frequency = intFrequency
        End Get
        Set(ByVal Value As Integer)
            intFrequency = Value
        End Set
    End Property

    Public Property ApplicationType() As String
        Get
            ApplicationType = strApplicationType
        End Get
        Set(ByVal Value As String)
            strApplicationType = Value
        End Set
    End Property


    Public Property RatingRefNo() As String
        Get
            RatingRefNo = strRatingRefNo
        End Get
        Set(ByVal Value As String)
            strRatingRefNo = Value
        End Set
    End Property


    ''' <summary>
    ''' Phase is numeric while TestedVolts below is kept as text, so callers must convert the
    ''' voltage themselves before any arithmetic with it.
    ''' </summary>
    Public Property Phase() As Integer
        Get
            Phase = _Phase

        End Get
        Set(ByVal Value As Integer)
            _Phase = Value

        End Set
    End Property
    Public Property TestedVolts() As String
        Get
            TestedVolts = _TestedVolts

        End Get
        Set(ByVal Value As String)
            _TestedVolts = Value

        End Set
    End Property

End Class
