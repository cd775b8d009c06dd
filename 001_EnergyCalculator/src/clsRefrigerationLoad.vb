''' <summary>
''' Holds the settings for one refrigeration load case: flags for cooler or freezer, run time and
''' safety factor, box and ambient temperatures, and for walls, roof and floor the material,
''' thickness, area and U and R values, plus a load figure. Every property is a plain get/set over a
''' private field, so nothing here is computed, validated or kept consistent; whoever fills the
''' object owns those rules. A new instance starts from a complete default case, so a caller only
''' needs to change the values that differ. The constructor also switches the current thread to
''' en-US culture, which affects all later formatting and parsing on that thread, not just this
''' object.
''' </summary>
Public Class clsRefrigerationLoad

    ''' <summary>
    ''' Cooler and Freezer are independent flags; nothing here keeps exactly one of them true, so a
    ''' caller that needs them to exclude each other must set both.
    ''' </summary>
    Private _Cooler As Boolean = True
    Private _Freezer As Boolean = False
    ''' <summary>
    ''' UnitRunTime and SafetyFactor are Integer fields, so they cannot hold fractional hours or
    ''' percentages.
    ''' </summary>
    Private _UnitRunTime As Integer = 16
    Private _SafetyFactor As Integer = 10
    ''' <summary>
    ''' ProductLoading is free text and is not checked against any fixed list of values.
    ''' </summary>
    Private _ProductLoading As String = "Average"
    Private _BoxTemp As Double = 35
    Private _BoxtoEvapTD As Double = 10
    ''' <summary>
    ''' DryBulb and WetBulb are stored independently, and no check keeps the wet bulb at or below
    ''' the dry bulb.
    ''' </summary>
    Private _DryBulb As Double = 90
    Private _WetBulb As Double = 75.1
    ''' <summary>
    ''' Materials and thicknesses are strings, so any numeric use of a thickness needs parsing by
    ''' the caller; a thickness such as 4 is stored as the text "4".
    ''' </summary>
    Private _ConstructionMaterial_Walls As String = "Polyurethane"
    Private _ConstructionMaterial_Roof As String = "Polyurethane"
    Private _ConstructionMaterial_Floor As String = "Concrete"
    Private _Thickness_Walls As String = "4"
    Private _Thickness_Roof As String = "4"
    Private _Thickness_Floor As String = "6"
    ''' <summary>
    ''' Roof and floor share the default area of 180 while walls default to 448; none of the three
    ''' areas is derived from the others, so a different box size means setting each one.
    ''' </summary>
    Private _SurfaceArea_Walls As Double = 448
    Private _SurfaceArea_Roof As Double = 180
    Private _SurfaceArea_Floor As Double = 180
    ''' <summary>
    ''' The default U values are close to the reciprocals of the matching R values (1/26.8 ≈ 0.0373
    ''' against 0.037 for walls and roof), but the class never recomputes one from the other, so
    ''' setting R leaves U unchanged and the two can disagree.
    ''' </summary>
    Private _U_Walls As Double = 0.037
    Private _U_Roof As Double = 0.037
    Private _U_Floor As Double = 0.198
    Private _R_Walls As Double = 26.8
    Private _R_Roof As Double = 26.8
    Private _R_Floor As Double = 5.1
    ''' <summary>
    ''' RefrigerationLoad is a stored number, not a computed result: it keeps this default until it
    ''' is set and does not change when any other property changes.
    ''' </summary>
    Private _RefrigerationLoad As Double = 11702

    ''' <summary>
    ''' Setting CurrentCulture here changes number and date formatting for the whole calling thread;
    ''' if creating the culture fails, the error is swallowed and construction still succeeds.
    ''' </summary>
    Public Sub New()
        Try
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strError As String = ""
        End Try
    End Sub

    Property Cooler() As Boolean
        Get
            Return Me._Cooler
        End Get
        Set(ByVal Value As Boolean)
            Me._Cooler = Value
        End Set
    End Property


    Property Freezer() As Boolean
        Get
            Return Me._Freezer
        End Get
        Set(ByVal Value As Boolean)
            Me._Freezer = Value
        End Set
    End Property


    Property UnitRunTime() As Integer
        Get
            Return Me._UnitRunTime
        End Get
        Set(ByVal Value As Integer)
            Me._UnitRunTime = Value
        End Set
    End Property


    Property SafetyFactor() As Integer
        Get
            Return Me._SafetyFactor
        End Get
        Set(ByVal Value As Integer)
            Me._SafetyFactor = Value
        End Set
    End Property


    Property ProductLoading() As String
        Get
            Return Me._ProductLoading
        End Get
        Set(ByVal Value As String)
            Me._ProductLoading = Value
        End Set
    End Property


    Property BoxTemp() As Double
        Get
            Return Me._BoxTemp
        End Get
        Set(ByVal Value As Double)
            Me._BoxTemp = Value
        End Set
    End Property


    Property BoxtoEvapTD() As Double
        Get
            Return Me._BoxtoEvapTD
        End Get
        Set(ByVal Value As Double)
            Me._BoxtoEvapTD = Value
        End Set
    End Property


    Property DryBulb() As Double
        Get
            Return Me._DryBulb
        End Get
        Set(ByVal Value As Double)
            Me._DryBulb = Value
        End Set
    End Property


    Property WetBulb() As Double
        Get
            Return Me._WetBulb
        End Get
        Set(ByVal Value As Double)
            Me._WetBulb = Value
        End Set
    End Property


    Property ConstructionMaterial_Walls() As String
        Get
            Return Me._ConstructionMaterial_Walls
        End Get
        Set(ByVal Value As String)
            Me._ConstructionMaterial_Walls = Value
        End Set
    End Property


    Property ConstructionMaterial_Roof() As String
        Get
            Return Me._ConstructionMaterial_Roof
        End Get
        Set(ByVal Value As String)
            Me._ConstructionMaterial_Roof = Value
        End Set
    End Property


    Property ConstructionMaterial_Floor() As String
        Get
            Return Me._ConstructionMaterial_Floor
        End Get
        Set(ByVal Value As String)
            Me._ConstructionMaterial_Floor = Value
        End Set
    End Property


    Property Thickness_Walls() As String
        Get
            Return Me._Thickness_Walls
        End Get
        Set(ByVal Value As String)
            Me._Thickness_Walls = Value
        End Set
    End Property


    Property Thickness_Roof() As String
        Get
            Return Me._Thickness_Roof
        End Get
        Set(ByVal Value As String)
            Me._Thickness_Roof = Value
        End Set
    End Property


    Property Thickness_Floor() As String
        Get
            Return Me._Thickness_Floor
        End Get
        Set(ByVal Value As String)
            Me._Thickness_Floor = Value
        End Set
    End Property


    Property SurfaceArea_Walls() As Double
        Get
            Return Me._SurfaceArea_Walls
        End Get
        Set(ByVal Value As Double)
            Me._SurfaceArea_Walls = Value
        End Set
    End Property


    Property SurfaceArea_Roof() As Double
        Get
            Return Me._SurfaceArea_Roof
        End Get
        Set(ByVal Value As Double)
            Me._SurfaceArea_Roof = Value
        End Set
    End Property


    Property SurfaceArea_Floor() As Double
        Get
            Return Me._SurfaceArea_Floor
        End Get
        Set(ByVal Value As Double)
            Me._SurfaceArea_Floor = Value
        End Set
    End Property


    Property U_Walls() As Double
        Get
            Return Me._U_Walls
        End Get
        Set(ByVal Value As Double)
            Me._U_Walls = Value
        End Set
    End Property


    Property U_Roof() As Double
        Get
            Return Me._U_Roof
        End Get
        Set(ByVal Value As Double)
            Me._U_Roof = Value
        End Set
    End Property


    Property U_Floor() As Double
        Get
            Return Me._U_Floor
        End Get
        Set(ByVal Value As Double)
            Me._U_Floor = Value
        End Set
    End Property


    Property R_Walls() As Double
        Get
            Return Me._R_Walls
        End Get
        Set(ByVal Value As Double)
            Me._R_Walls = Value
        End Set
    End Property


    Property R_Roof() As Double
        Get
            Return Me._R_Roof
        End Get
        Set(ByVal Value As Double)
            Me._R_Roof = Value
        End Set
    End Property

    Property R_Floor() As Double
        Get
            Return Me._R_Floor
        End Get
        Set(ByVal Value As Double)
            Me._R_Floor = Value
        End Set
    End Property


    Property RefrigerationLoad() As Double
        Get
            Return Me._RefrigerationLoad
        End Get
        Set(ByVal Value As Double)
            Me._RefrigerationLoad = Value
        End Set
    End Property

End Class
