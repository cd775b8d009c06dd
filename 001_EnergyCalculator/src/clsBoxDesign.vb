' Keeps the dimensions of a rectangular or L-shaped box as whole feet plus inches, along with
' combined totals, separate inch fields and a set of shared display defaults for imperial and SI
' entry. Two helper functions turn one length entry into a single number: GetBoxDesign_In_cm
' scales the small unit (inches or centimetres) to the large one, and GetBoxDesign_L_W_H adds that
' to the whole part. Callers run the first before the second and store the sum in a combined
' property such as Width_Rectangular, because nothing in the class fills those itself. Instance
' fields belong to one object, while the display fields are Shared and seen by every caller.
Option Strict Off
Option Explicit On
Imports ProjectInfo.INFO
Imports System.Data.OleDb
Imports DataAccessLayer
Imports clsCommonUtility
Public Class clsBoxDesign
    ''' <summary>
    ''' Per-instance entry values start as a rectangular box of 18 ft by 10 ft by 8 ft high with
    ''' zero extra inches. A new object always begins here, whatever the shared display values have
    ''' since been changed to.
    ''' </summary>
    Private _Width_ft_Rectangular As Double = 18.0#
    Private _Width_In_Rectangular As Double = 0
    Private _Length_ft_Rectangular As Double = 10.0#
    Private _Length_In_Rectangular As Double = 0
    Private _Height_ft_Rectangular As Double = 8.0#
    Private _Height_In_Rectangular As Double = 0
    ''' <summary>
    ''' Default L-shaped entries are two width/length pairs (20 by 10 ft, and 14 ft by 6 ft 8 in)
    ''' and an 8 ft height. Nothing checks that the second pair fits inside the first or that any
    ''' value is positive, so zero or negative entries pass straight through.
    ''' </summary>
    Private _Width1_ft_Lshaped As Double = 20.0#
    Private _Width1_In_Lshaped As Double = 0
    Private _Length1_ft_Lshaped As Double = 10.0#
    Private _Length1_In_Lshaped As Double = 0
    Private _Width2_ft_Lshaped As Double = 14.0#
    Private _Width2_In_Lshaped As Double = 0
    Private _Length2_ft_Lshaped As Double = 6.0#
    ''' <summary>
    ''' This is the only non-zero inch default. Run through the helpers it gives 8 / 12 = 0.6667 ft,
    ''' and then 6 + 0.6667 = 6.6667 ft for Length2.
    ''' </summary>
    Private _Length2_In_Lshaped As Double = 8.0#
    Private _Height_ft_Lshaped As Double = 8.0#
    Private _Height_in_Lshaped As Double = 0
    ''' <summary>
    ''' Combined totals start at 0 and stay 0 until a caller assigns them, typically from
    ''' GetBoxDesign_L_W_H. Reading one before that returns 0, and any product built on it, such as
    ''' an area or volume, is then 0 as well.
    ''' </summary>
    Private _Height_Lshaped As Double = 0
    Private _Width1_Lshaped As Double = 0
    Private _Width2_Lshaped As Double = 0
    Private _Length1_Lshaped As Double = 0
    Private _Length2_Lshaped As Double = 0
    Private _Length_Rectangular As Double = 0
    Private _Width_Rectangular As Double = 0
    Private _Height_Rectangular As Double = 0
    ''' <summary>
    ''' Separate inch fields all start at 0 and have no link in this class to the feet/inch entry
    ''' fields above, so setting one changes no other value.
    ''' </summary>
    Private _Inches_H_Lshaped As Double = 0
    Private _Inches_W1_Lshaped As Double = 0
    Private _Inches_W2_Lshaped As Double = 0
    Private _Inches_L1_Lshaped As Double = 0
    Private _Inches_L2_Lshaped As Double = 0
    Private _Inches_L_Rectangular As Double = 0
    Private _Inches_W_Rectangular As Double = 0
    Private _Inches_H_Rectangular As Double = 0

    ''' <summary>
    ''' The shared display defaults mirror the instance defaults but exist once per application
    ''' domain. A value set through any caller is what every later reader sees, and it lasts until
    ''' set again; access to these fields is not synchronised.
    ''' </summary>
    Private Shared _display_Width_ft_Rectangular As Double = 18.0#
    Private Shared _display_Width_In_Rectangular As Double = 0
    Private Shared _display_Length_ft_Rectangular As Double = 10.0#
    Private Shared _display_Length_In_Rectangular As Double = 0
    Private Shared _display_Height_ft_Rectangular As Double = 8.0#
    Private Shared _display_Height_In_Rectangular As Double = 0
    Private Shared _display_Width1_ft_Lshaped As Double = 20.0#
    Private Shared _display_Width1_In_Lshaped As Double = 0
    Private Shared _display_Length1_ft_Lshaped As Double = 10.0#
    Private Shared _display_Length1_In_Lshaped As Double = 0
    Private Shared _display_Width2_ft_Lshaped As Double = 14.0#
    Private Shared _display_Width2_In_Lshaped As Double = 0
    Private Shared _display_Length2_ft_Lshaped As Double = 6.0#
    Private Shared _display_Length2_In_Lshaped As Double = 8.0#
    Private Shared _display_Height_ft_Lshaped As Double = 8.0#
    Private Shared _display_Height_in_Lshaped As Double = 0

    ''' <summary>
    ''' The SI display defaults reuse the feet/inch slot names. Traced through the helpers with
    ''' units other than "True", the rectangular width pair gives 5 + 49 / 100 = 5.49, and the
    ''' L-shaped Width2 pair gives 4 + 46 / 100 = 4.46.
    ''' </summary>
    Private Shared _display_Width_ft_Rectangular_SI As Double = 5
    Private Shared _display_Width_In_Rectangular_SI As Double = 49
    Private Shared _display_Length_ft_Rectangular_SI As Double = 3
    Private Shared _display_Length_In_Rectangular_SI As Double = 4
    Private Shared _display_Height_ft_Rectangular_SI As Double = 2
    Private Shared _display_Height_In_Rectangular_SI As Double = 44
    Private Shared _display_Width1_ft_Lshaped_SI As Double = 6
    Private Shared _display_Width1_In_Lshaped_SI As Double = 9
    Private Shared _display_Length1_ft_Lshaped_SI As Double = 3
    Private Shared _display_Length1_In_Lshaped_SI As Double = 4
    Private Shared _display_Width2_ft_Lshaped_SI As Double = 4
    Private Shared _display_Width2_In_Lshaped_SI As Double = 46
    Private Shared _display_Length2_ft_Lshaped_SI As Double = 2
    Private Shared _display_Length2_In_Lshaped_SI As Double = 7
    Private Shared _display_Height_ft_Lshaped_SI As Double = 2
    Private Shared _display_Height_in_Lshaped_SI As Double = 43

   


    ''' <summary>
    ''' Switches the current thread's culture to en-US so numbers on that thread format and parse
    ''' with "." as the decimal separator, which matters when these Double values pass through text.
    ''' The change outlives the object and affects all later code on the thread. Any failure is
    ''' caught and dropped, so the constructor does not throw from here.
    ''' </summary>
    Public Sub New()
        Try
            Threading.Thread.CurrentThread.CurrentCulture() = Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strErrorMessage As String = ""
        End Try
    End Sub

    ''' <summary>
    ''' Each entry property below is a plain pass-through to its field, with no range check,
    ''' rounding or unit conversion and no effect on the combined totals.
    ''' </summary>
    Public Property Width_Feets_Rectangular() As Double
        Get
            Width_Feets_Rectangular = _Width_ft_Rectangular

        End Get
        Set(ByVal Value As Double)
            _Width_ft_Rectangular = Value
        End Set
    End Property
    Public Property Width_Inches_Rectangular() As Double
        Get
            Width_Inches_Rectangular = _Width_In_Rectangular

        End Get
        Set(ByVal Value As Double)
            _Width_In_Rectangular = Value
        End Set
    End Property
    Public Property Length_Feets_Rectangular() As Double
        Get
            Length_Feets_Rectangular = _Length_ft_Rectangular

        End Get
        Set(ByVal Value As Double)
            _Length_ft_Rectangular = Value
        End Set
    End Property
    Public Property Length_Inches_Rectangular() As Double
        Get
            Length_Inches_Rectangular = _Length_In_Rectangular

        End Get
        Set(ByVal Value As Double)
            _Length_In_Rectangular = Value
        End Set
    End Property

    Public Property Height_Feets_Rectangular() As Double
        Get
            Height_Feets_Rectangular = _Height_ft_Rectangular

        End Get
        Set(ByVal Value As Double)
            _Height_ft_Rectangular = Value
        End Set
    End Property
    Public Property Height_Inches_Rectangular() As Double
        Get
            Height_Inches_Rectangular = _Height_In_Rectangular

        End Get
        Set(ByVal Value As Double)
            _Height_In_Rectangular = Value
        End Set
    End Property
    ''' <summary>
    ''' L-shaped entries follow the same pattern. Their height has its own feet and inch pair,
    ''' separate from the rectangular height, so switching shape keeps both sets of values intact.
    ''' </summary>
    Public Property Width1_Feets_Lshaped() As Double
        Get
            Width1_Feets_Lshaped = _Width1_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Width1_ft_Lshaped = Value
        End Set
    End Property
    Public Property Width1_Inches_Lshaped() As Double
        Get
            Width1_Inches_Lshaped = _Width1_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Width1_In_Lshaped = Value
        End Set
    End Property
    Public Property Length1_Feets_Lshaped() As Double
        Get
            Length1_Feets_Lshaped = _Length1_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Length1_ft_Lshaped = Value
        End Set
    End Property
    Public Property Length1_Inches_Lshaped() As Double
        Get
            Length1_Inches_Lshaped = _Length1_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Length1_In_Lshaped = Value
        End Set
    End Property
    Public Property Width2_Feets_Lshaped() As Double
        Get
            Width2_Feets_Lshaped = _Width2_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Width2_ft_Lshaped = Value
        End Set
    End Property
    Public Property Width2_Inches_Lshaped() As Double
        Get
            Width2_Inches_Lshaped = _Width2_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Width2_In_Lshaped = Value
        End Set
    End Property
    Public Property Length2_Feets_Lshaped() As Double
        Get
            Length2_Feets_Lshaped = _Length2_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Length2_ft_Lshaped = Value
        End Set
    End Property
    Public Property Length2_Inches_Lshaped() As Double
        Get
            Length2_Inches_Lshaped = _Length2_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Length2_In_Lshaped = Value
        End Set
    End Property
    Public Property Height_Feets_Lshaped() As Double
        Get
            Height_Feets_Lshaped = _Height_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Height_ft_Lshaped = Value
        End Set
    End Property
    Public Property Height_Inches_Lshaped() As Double
        Get
            Height_Inches_Lshaped = _Height_in_Lshaped

        End Get
        Set(ByVal Value As Double)
            _Height_in_Lshaped = Value
        End Set
    End Property
    ''' <summary>
    ''' Combined L-shaped totals are not recomputed when the matching feet or inch entries change,
    ''' so callers must reassign them after editing an entry or the two will disagree.
    ''' </summary>
    Public Property Height_Lshaped() As Double
        Get
            Height_Lshaped = _Height_Lshaped

        End Get
        Set(ByVal value As Double)
            _Height_Lshaped = value
        End Set
    End Property
    Public Property Width1_Lshaped() As Double
        Get
            Width1_Lshaped = _Width1_Lshaped

        End Get
        Set(ByVal value As Double)
            _Width1_Lshaped = value
        End Set
    End Property
    Public Property Width2_Lshaped() As Double
        Get
            Width2_Lshaped = _Width2_Lshaped

        End Get
        Set(ByVal value As Double)
            _Width2_Lshaped = value
        End Set
    End Property
    Public Property Length1_Lshaped() As Double
        Get
            Length1_Lshaped = _Length1_Lshaped

        End Get
        Set(ByVal value As Double)
            _Length1_Lshaped = value
        End Set
    End Property
    Public Property Length2_Lshaped() As Double
        Get
            Length2_Lshaped = _Length2_Lshaped

        End Get
        Set(ByVal value As Double)
            _Length2_Lshaped = value
        End Set
    End Property

    ''' <summary>
    ''' Combined rectangular totals are assigned by callers in the same way and are likewise
    ''' independent of the rectangular entry properties.
    ''' </summary>
    Public Property Length_Rectangular() As Double
        Get
            Length_Rectangular = _Length_Rectangular

        End Get
        Set(ByVal value As Double)
            _Length_Rectangular = value
        End Set
    End Property

    Public Property Width_Rectangular() As Double
        Get
            Width_Rectangular = _Width_Rectangular

        End Get
        Set(ByVal value As Double)
            _Width_Rectangular = value
        End Set
    End Property

    Public Property Height_Rectangular() As Double
        Get
            Height_Rectangular = _Height_Rectangular

        End Get
        Set(ByVal value As Double)
            _Height_Rectangular = value
        End Set
    End Property

    ''' <summary>
    ''' The inch properties only store and return their fields; no conversion to feet or centimetres
    ''' happens on the way in or out.
    ''' </summary>
    Public Property Inches_H_Lshaped() As Double
        Get
            Inches_H_Lshaped = _Inches_H_Lshaped
        End Get
        Set(ByVal value As Double)
            _Inches_H_Lshaped = value
        End Set
    End Property
    Public Property Inches_W1_Lshaped() As Double
        Get
            Inches_W1_Lshaped = _Inches_W1_Lshaped
        End Get
        Set(ByVal value As Double)
            _Inches_W1_Lshaped = value
        End Set
    End Property
    Public Property Inches_W2_Lshaped() As Double
        Get
            Inches_W2_Lshaped = _Inches_W2_Lshaped
        End Get
        Set(ByVal value As Double)
            _Inches_W2_Lshaped = value
        End Set
    End Property
    Public Property Inches_L1_Lshaped() As Double
        Get
            Inches_L1_Lshaped = _Inches_L1_Lshaped
        End Get
        Set(ByVal value As Double)
            _Inches_L1_Lshaped = value
        End Set
    End Property
    Public Property Inches_L2_Lshaped() As Double
        Get
            Inches_L2_Lshaped = _Inches_L2_Lshaped
        End Get
        Set(ByVal value As Double)
            _Inches_L2_Lshaped = value
        End Set
    End Property
    Public Property Inches_L_Rectangular() As Double
        Get
            Inches_L_Rectangular = _Inches_L_Rectangular
        End Get
        Set(ByVal value As Double)
            _Inches_L_Rectangular = value
        End Set
    End Property
    Public Property Inches_W_Rectangular() As Double
        Get
            Inches_W_Rectangular = _Inches_W_Rectangular
        End Get
        Set(ByVal value As Double)
            _Inches_W_Rectangular = value
        End Set
    End Property
    Public Property Inches_H_Rectangular() As Double
        Get
            Inches_H_Rectangular = _Inches_H_Rectangular
        End Get
        Set(ByVal value As Double)
            _Inches_H_Rectangular = value
        End Set
    End Property

    ''' <summary>
    ''' Shared accessors read and write the single shared copy, so they are called on the class
    ''' itself and a change is visible to every caller at once. They never read or write any
    ''' instance field.
    ''' </summary>
    Public Shared Property display_Width_Feets_Rectangular() As Double
        Get
            display_Width_Feets_Rectangular = _display_Width_ft_Rectangular

        End Get
        Set(ByVal Value As Double)
            _display_Width_ft_Rectangular = Value
        End Set
    End Property
    Public Shared Property display_Width_Inches_Rectangular() As Double
        Get
            display_Width_Inches_Rectangular = _display_Width_In_Rectangular

        End Get
        Set(ByVal Value As Double)
            _display_Width_In_Rectangular = Value
        End Set
    End Property
    Public Shared Property display_Length_Feets_Rectangular() As Double
        Get
            display_Length_Feets_Rectangular = _display_Length_ft_Rectangular

        End Get
        Set(ByVal Value As Double)
            _display_Length_ft_Rectangular = Value
        End Set
    End Property
    Public Shared Property display_Length_Inches_Rectangular() As Double
        Get
            display_Length_Inches_Rectangular = _display_Length_In_Rectangular

        End Get
        Set(ByVal Value As Double)
            _display_Length_In_Rectangular = Value
        End Set
    End Property

    Public Shared Property display_Height_Feets_Rectangular() As Double
        Get
            display_Height_Feets_Rectangular = _display_Height_ft_Rectangular

        End Get
        Set(ByVal Value As Double)
            _display_Height_ft_Rectangular = Value
        End Set
    End Property
    Public Shared Property display_Height_Inches_Rectangular() As Double
        Get
            display_Height_Inches_Rectangular = _display_Height_In_Rectangular

        End Get
        Set(ByVal Value As Double)
            _display_Height_In_Rectangular = Value
        End Set
    End Property
    Public Shared Property display_Width1_Feets_Lshaped() As Double
        Get
            display_Width1_Feets_Lshaped = _display_Width1_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Width1_ft_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Width1_Inches_Lshaped() As Double
        Get
            display_Width1_Inches_Lshaped = _display_Width1_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Width1_In_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Length1_Feets_Lshaped() As Double
        Get
            display_Length1_Feets_Lshaped = _display_Length1_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Length1_ft_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Length1_Inches_Lshaped() As Double
        Get
            display_Length1_Inches_Lshaped = _display_Length1_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Length1_In_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Width2_Feets_Lshaped() As Double
        Get
            display_Width2_Feets_Lshaped = _display_Width2_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Width2_ft_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Width2_Inches_Lshaped() As Double
        Get
            display_Width2_Inches_Lshaped = _display_Width2_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Width2_In_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Length2_Feets_Lshaped() As Double
        Get
            display_Length2_Feets_Lshaped = _display_Length2_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Length2_ft_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Length2_Inches_Lshaped() As Double
        Get
            display_Length2_Inches_Lshaped = _display_Length2_In_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Length2_In_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Height_Feets_Lshaped() As Double
        Get
            display_Height_Feets_Lshaped = _display_Height_ft_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Height_ft_Lshaped = Value
        End Set
    End Property
    Public Shared Property display_Height_Inches_Lshaped() As Double
        Get
            display_Height_Inches_Lshaped = _display_Height_in_Lshaped

        End Get
        Set(ByVal Value As Double)
            _display_Height_in_Lshaped = Value
        End Set
    End Property

    ''' <summary>
    ''' SI counterparts of the shared display accessors are kept apart from the imperial ones, so
    ''' editing one unit system's defaults leaves the other system's values untouched.
    ''' </summary>
    Public Shared Property display_Width_Feets_Rectangular_SI() As Double
        Get
            display_Width_Feets_Rectangular_SI = _display_Width_ft_Rectangular_SI

        End Get
        Set(ByVal Value As Double)
            _display_Width_ft_Rectangular_SI = Value
        End Set
    End Property
    Public Shared Property display_Width_Inches_Rectangular_SI() As Double
        Get
            display_Width_Inches_Rectangular_SI = _display_Width_In_Rectangular_SI

        End Get
        Set(ByVal Value As Double)
            _display_Width_In_Rectangular_SI = Value
        End Set
    End Property
    Public Shared Property display_Length_Feets_Rectangular_SI() As Double
        Get
            display_Length_Feets_Rectangular_SI = _display_Length_ft_Rectangular_SI

        End Get
        Set(ByVal Value As Double)
            _display_Length_ft_Rectangular_SI = Value
        End Set
    End Property
    Public Shared Property display_Length_Inches_Rectangular_SI() As Double
        Get
            display_Length_Inches_Rectangular_SI = _display_Length_In_Rectangular_SI

        End Get
        Set(ByVal Value As Double)
            _display_Length_In_Rectangular_SI = Value
        End Set
    End Property

    Public Shared Property display_Height_Feets_Rectangular_SI() As Double
        Get
            display_Height_Feets_Rectangular_SI = _display_Height_ft_Rectangular_SI

        End Get
        Set(ByVal Value As Double)
            _display_Height_ft_Rectangular_SI = Value
        End Set
    End Property
    Public Shared Property display_Height_Inches_Rectangular_SI() As Double
        Get
            display_Height_Inches_Rectangular_SI = _display_Height_In_Rectangular_SI

        End Get
        Set(ByVal Value As Double)
            _display_Height_In_Rectangular_SI = Value
        End Set
    End Property
    Public Shared Property display_Width1_Feets_Lshaped_SI() As Double
        Get
            display_Width1_Feets_Lshaped_SI = _display_Width1_ft_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Width1_ft_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Width1_Inches_Lshaped_SI() As Double
        Get
            display_Width1_Inches_Lshaped_SI = _display_Width1_In_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Width1_In_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Length1_Feets_Lshaped_SI() As Double
        Get
            display_Length1_Feets_Lshaped_SI = _display_Length1_ft_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Length1_ft_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Length1_Inches_Lshaped_SI() As Double
        Get
            display_Length1_Inches_Lshaped_SI = _display_Length1_In_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Length1_In_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Width2_Feets_Lshaped_SI() As Double
        Get
            display_Width2_Feets_Lshaped_SI = _display_Width2_ft_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Width2_ft_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Width2_Inches_Lshaped_SI() As Double
        Get
            display_Width2_Inches_Lshaped_SI = _display_Width2_In_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Width2_In_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Length2_Feets_Lshaped_SI() As Double
        Get
            display_Length2_Feets_Lshaped_SI = _display_Length2_ft_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Length2_ft_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Length2_Inches_Lshaped_SI() As Double
        Get
            display_Length2_Inches_Lshaped_SI = _display_Length2_In_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Length2_In_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Height_Feets_Lshaped_SI() As Double
        Get
            display_Height_Feets_Lshaped_SI = _display_Height_ft_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Height_ft_Lshaped_SI = Value
        End Set
    End Property
    Public Shared Property display_Height_Inches_Lshaped_SI() As Double
        Get
            display_Height_Inches_Lshaped_SI = _display_Height_in_Lshaped_SI

        End Get
        Set(ByVal Value As Double)
            _display_Height_in_Lshaped_SI = Value
        End Set
    End Property
    ''' <summary>
    ''' Converts the small-unit part of a length to the large unit, dividing by 12 when units is
    ''' exactly the text "True" and by 100 otherwise. No return type is declared, so the result is
    ''' an Object holding a Double, and Option Strict Off lets callers assign it to a Double without
    ''' a cast. Example: (8, "True") gives 0.6667, and (50, "False") gives 0.5.
    ''' </summary>
    Public Function GetBoxDesign_In_cm(ByVal in_cm As Double, ByVal units As String)
        Try
            ' units is compared as text, not as a Boolean. Any value other than "True", including
            ' "False" or a differently cased spelling under binary comparison, takes the
            ' divide-by-100 branch.
            If units = "True" Then
                Return in_cm / 12
            Else
                ' Centimetres are scaled by 100, so 25 gives 0.25. A negative input gives a
                ' negative result because nothing checks the sign.
                Return in_cm / 100
            End If


        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Adds the whole part and the already converted small part without doing any conversion
    ''' itself, so the second argument must first go through GetBoxDesign_In_cm. Example: 10 ft 4 in
    ''' gives GetBoxDesign_In_cm(4, "True") = 0.3333, then 10 + 0.3333 = 10.3333.
    ''' </summary>
    Public Function GetBoxDesign_L_W_H(ByVal dblft_mm As Double, ByVal dblin_cm As Double) As Double
        Try
            ' If raw inches are passed here instead of the converted value, the example above
            ' gives 10 + 4 = 14, and nothing catches the mistake.
            Dim dblReturnValue As Double = dblft_mm + dblin_cm
            Return dblReturnValue
        Catch ex As Exception
            MsgBox(ex.Message)
            Return 0
        End Try
    End Function


End Class
