''' -----------------------------------------------------------------------------
''' Class	 : clsSinglePointPerf
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This class represent the single point data 
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class clsSinglePointPerf
    '''<summary>
    '''Line5-1   : Rating section
    '''            Model name of  the Condensing unit
    '''</summary>
    Private strModelName As String
    '''<summary>
    '''Line5-1   : Rating section
    '''            Refrigerant name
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
    '''Line5-4   : Rating section
    '''            Rating Reference Number
    '''</summary>
    Private strRatingRefNo As String

    ''' <summary>
    ''' Sets the culture of the whole calling thread to en-US, not just this object. Later number
    ''' text on that thread then uses a period as the decimal point. A failure is ignored.
    ''' </summary>
    Public Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strError As String = ""
        End Try
    End Sub

    '''<Summary>
    '''     Propertty to set/get the model name of the condensing unit
    '''</Summary>
    Public Property ModelName() As String
        Get
            Return Me.strModelName
        End Get
        Set(ByVal Value As String)
            Me.strModelName = Value
        End Set
    End Property

    '''<Summary>
    '''     Propertty to set/get the refrigerant name
    '''</Summary>
    Public Property Refrigerant() As String
        Get
            Return Me.strRefrigerant
        End Get
        Set(ByVal Value As String)
            Me.strRefrigerant = Value
        End Set
    End Property

    '''<Summary>
    '''     Propertty to set/get the frequency
    '''</Summary>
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

    ''' <summary>
    ''' Phase and Frequency start at 0 and the text fields start as Nothing. No property here checks
    ''' the value it is given.
    ''' </summary>
    Private _Phase As Integer
    Property Phase() As Integer
        Get
            Return Me._Phase
        End Get
        Set(ByVal Value As Integer)
            Me._Phase = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as text, so any numeric use has to parse it first.
    ''' </summary>
    Private _Tc As String
    Property Tc() As String
        Get
            Return Me._Tc
        End Get
        Set(ByVal Value As String)
            Me._Tc = Value
        End Set
    End Property

    Private _Te As String
    Property Te() As String
        Get
            Return Me._Te
        End Get
        Set(ByVal Value As String)
            Me._Te = Value
        End Set
    End Property

    ''' <summary>
    ''' Held as text and returned exactly as set.
    ''' </summary>
    Private _TestedVolts As String
    Property TestedVolts() As String
        Get
            Return _TestedVolts
        End Get
        Set(ByVal Value As String)
            _TestedVolts = Value
        End Set
    End Property

End Class
