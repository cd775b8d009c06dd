' Builds SQL filter text for the compressor search, classifies model names, and stores the chosen
' compressor's details where other forms can read them. GetModelFilter turns a typed model pattern
' into either a LIKE test or positional substring tests on FC_Model. ApplicationTempType turns the
' search's evaporator temperature into an IN list of FC_Application codes; both return text with a
' leading space, ready to be appended to a query. GetOilCoolerInfo and the two GetDiscusModel
' functions test the lowercased model prefix and its fourth character, the latter against the
' Modulated search setting. clsSelectedCompressor keeps every value in Shared fields, so a value
' one form sets is what every reader sees until it is set again.
Imports ProductSelector.clsStructDeclarations
Imports System.Data.SqlClient
Imports EnergyCalculator.clsCalculateEnergy
Imports DataAccessLayer.clsDataAccessLayer
Imports ProjectInfo
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports System.Xml.Serialization

Partial Public Class clsCompressorSelector

#Region " Fields "




#End Region

    ''' <summary>
    ''' Builds the model name filter for the search
    ''' </summary>
    ''' <param name="ModelNameLike"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetModelFilter(ByVal ModelNameLike As String) As String
        ' The result stays empty when the input is empty, and VB treats Nothing as equal to "", so
        ' a null pattern also returns an empty string. bModelPrefix records whether positional
        ' mid() tests replaced the plain pattern.
        Dim sModelFilter As String = String.Empty
        Dim bModelPrefix As Boolean = False

        'Search by Model
        If Not (ModelNameLike = "") Then

            'If multiple wildcard and * in modelname
            If ModelNameLike.EndsWith("*") Then
                ' Trim with the asterisk array strips every trailing asterisk before one "%" is
                ' added, so "ZR**" becomes "ZR%". An asterisk that is not at the end stays
                ' literal, so "Z*R" becomes "Z*R%".
                sModelFilter = ModelNameLike.Trim().Trim(New Char() {"*"c}) & "%"

            ElseIf ModelNameLike.EndsWith("%") Then
                sModelFilter = ModelNameLike
            Else
                sModelFilter = ModelNameLike & "%"
            End If

            ' A pattern that already ends in "%" skips the positional tests and goes straight to
            ' LIKE. A pattern ending in "*" still enters this block, but it has no "%" in it, so
            ' both tests below are skipped and the LIKE path is used.
            If Not (ModelNameLike.EndsWith("%")) Then
                'Filtering by prefix of Model name if % sign exists
                Dim iModelIndex As Integer = InStr(ModelNameLike, "%") - 1
                ' InStr is 1-based and returns 0 when "%" is absent, so iModelIndex is the length
                ' of the text before the first "%". It is not positive when there is no "%" or
                ' when the pattern starts with one. For example, "ZR%KCE" gives 3 - 1 = 2, which
                ' produces " mid(FC_Model,1,2)='ZR'".
                If (iModelIndex > 0) Then
                    Dim sModelPrefix As String = Mid(ModelNameLike, 1, iModelIndex)
                    ' Single quotes are doubled so the typed text stays inside the SQL string
                    ' literal.
                    sModelFilter = " mid(FC_Model,1," & iModelIndex & ")='" & sModelPrefix.Replace("'", "''") & "'"
                    bModelPrefix = True
                End If

                'Filter by rest of Model no
                Dim iModelEndIndex As Integer = InStrRev(ModelNameLike, "%") + 1
                ' InStrRev finds the last "%", and the text after it is compared at the same
                ' column position. For "ZR%KCE" the last "%" is at 3, so the start is 4, the
                ' length is 6 - 3 = 3 and the part is "KCE", giving "mid(FC_Model,4,3)='KCE'".
                ' With no "%" the start is 1, so no test is added.
                If (iModelEndIndex > 1) Then
                    Dim iModelEndLen As Integer = ModelNameLike.Length - (iModelEndIndex - 1)
                    Dim sModelEndPart As String = Mid(ModelNameLike, iModelEndIndex)
                    ' When a prefix test already exists, this one is joined to it with AND.
                    ' "ZR%KCE" ends as " mid(FC_Model,1,2)='ZR'  AND  mid(FC_Model,4,3)='KCE'".
                    ' "%KCE" has no prefix, so it gives only " mid(FC_Model,2,3)='KCE'".
                    sModelFilter = If(bModelPrefix, sModelFilter & "  AND  ", " ") & "mid(FC_Model," & iModelEndIndex & "," & iModelEndLen & ")='" & sModelEndPart.Replace("'", "''") & "'"
                    bModelPrefix = True
                End If

            End If

            ' When no positional test was built, the pattern above (a trailing "*" turned into "%",
            ' or "%" appended) is matched with LIKE.
            If Not (bModelPrefix) Then
                sModelFilter = " FC_Model LIKE '" & sModelFilter.Replace("'", "''") & "'"
            End If

        End If

        ' The returned text is either empty, a LIKE test or one or two mid() tests, so the caller
        ' must add its own AND or WHERE around it.
        Return sModelFilter

    End Function


    ''' <summary>
    ''' Returns oil coooler info based on the model name prefix
    ''' </summary>
    ''' <param name="ModelName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOilCoolerInfo(ByVal ModelName As String, ByVal strProductType As String, ByVal strApp As String) As String
        Dim sOilCooler As String = String.Empty
        Dim Appcode As String = String.Empty


        ' The Appcode list is searched as plain text with InStr, ignoring case. strApp matches if
        ' it appears anywhere in this comma-separated string.
        Appcode = "L0,L5,LC,LD,LL,LM,LT,LV,LA"

        ' Every product type other than "d" gets "--". For type "d", a model that matches none of
        ' the prefixes below leaves the result as String.Empty.
        If strProductType.ToLower() = "d" Then

            ' The first three branches all give an empty string for a listed prefix whose fourth
            ' character is "9", "x" or "n". Only a listed prefix with any other fourth character
            ' reaches the application-code test. Mid returns "" for names shorter than four
            ' characters, so such names fail these three tests.
            If (ModelName.ToLower().StartsWith("4da") Or ModelName.ToLower().StartsWith("4db") Or ModelName.ToLower().StartsWith("4dh") Or ModelName.ToLower().StartsWith("4dj") Or ModelName.ToLower().StartsWith("4de") Or ModelName.ToLower().StartsWith("4dc") Or ModelName.ToLower().StartsWith("4dk") Or ModelName.ToLower().StartsWith("4dr") Or ModelName.ToLower().StartsWith("6dh") Or ModelName.ToLower().StartsWith("6db") Or ModelName.ToLower().StartsWith("6dg") Or ModelName.ToLower().StartsWith("6dj") Or ModelName.ToLower().StartsWith("6dk") Or ModelName.ToLower().StartsWith("6dw") Or ModelName.ToLower().StartsWith("6dm") Or ModelName.ToLower().StartsWith("6dr") Or ModelName.ToLower().StartsWith("6dp") Or ModelName.ToLower().StartsWith("6dy") Or ModelName.ToLower().StartsWith("6dn") Or ModelName.ToLower().StartsWith("6ds")) And Mid(ModelName.ToLower(), 4, 1) = "9" Then

                sOilCooler = ""

            ElseIf (ModelName.ToLower().StartsWith("4da") Or ModelName.ToLower().StartsWith("4db") Or ModelName.ToLower().StartsWith("4dh") Or ModelName.ToLower().StartsWith("4dj") Or ModelName.ToLower().StartsWith("4de") Or ModelName.ToLower().StartsWith("4dc") Or ModelName.ToLower().StartsWith("4dk") Or ModelName.ToLower().StartsWith("4dr") Or ModelName.ToLower().StartsWith("6dh") Or ModelName.ToLower().StartsWith("6db") Or ModelName.ToLower().StartsWith("6dg") Or ModelName.ToLower().StartsWith("6dj") Or ModelName.ToLower().StartsWith("6dk") Or ModelName.ToLower().StartsWith("6dw") Or ModelName.ToLower().StartsWith("6dm") Or ModelName.ToLower().StartsWith("6dr") Or ModelName.ToLower().StartsWith("6dp") Or ModelName.ToLower().StartsWith("6dy") Or ModelName.ToLower().StartsWith("6dn") Or ModelName.ToLower().StartsWith("6ds")) And Mid(ModelName.ToLower(), 4, 1) = "x" Then

                sOilCooler = ""

            ElseIf (ModelName.ToLower().StartsWith("4da") Or ModelName.ToLower().StartsWith("4db") Or ModelName.ToLower().StartsWith("4dh") Or ModelName.ToLower().StartsWith("4dj") Or ModelName.ToLower().StartsWith("4de") Or ModelName.ToLower().StartsWith("4dc") Or ModelName.ToLower().StartsWith("4dk") Or ModelName.ToLower().StartsWith("4dr") Or ModelName.ToLower().StartsWith("6dh") Or ModelName.ToLower().StartsWith("6db") Or ModelName.ToLower().StartsWith("6dg") Or ModelName.ToLower().StartsWith("6dj") Or ModelName.ToLower().StartsWith("6dk") Or ModelName.ToLower().StartsWith("6dw") Or ModelName.ToLower().StartsWith("6dm") Or ModelName.ToLower().StartsWith("6dr") Or ModelName.ToLower().StartsWith("6dp") Or ModelName.ToLower().StartsWith("6dy") Or ModelName.ToLower().StartsWith("6dn") Or ModelName.ToLower().StartsWith("6ds")) And Mid(ModelName.ToLower(), 4, 1) = "n" Then

                sOilCooler = ""

            ElseIf ModelName.ToLower().StartsWith("4da") Or ModelName.ToLower().StartsWith("4db") Or ModelName.ToLower().StartsWith("4dh") Or ModelName.ToLower().StartsWith("4dj") Or ModelName.ToLower().StartsWith("4de") Or ModelName.ToLower().StartsWith("4dc") Or ModelName.ToLower().StartsWith("4dk") Or ModelName.ToLower().StartsWith("4dr") Or ModelName.ToLower().StartsWith("6dh") Or ModelName.ToLower().StartsWith("6db") Or ModelName.ToLower().StartsWith("6dg") Or ModelName.ToLower().StartsWith("6dj") Or ModelName.ToLower().StartsWith("6dk") Or ModelName.ToLower().StartsWith("6dw") Or ModelName.ToLower().StartsWith("6dm") Or ModelName.ToLower().StartsWith("6dr") Or ModelName.ToLower().StartsWith("6dp") Or ModelName.ToLower().StartsWith("6dy") Or ModelName.ToLower().StartsWith("6dn") Or ModelName.ToLower().StartsWith("6ds") Then

                ' A listed application code gives "Less Oil Cooler", for example strApp "LT". Any
                ' code not found in the list gives "--".
                If InStr(1, Appcode, strApp, CompareMethod.Text) <> 0 Then
                    sOilCooler = "Less Oil Cooler"
                Else
                    sOilCooler = "--"
                End If

            End If

        Else
            sOilCooler = "--"

        End If

        Return sOilCooler

    End Function


    'Check for Discus Model by Modulation
    Public Function GetDiscusModel_III(ByVal strModelName As String) As Boolean
        Try
            ' The function name is used as the result variable and is set to False first. A
            ' failure later, such as a null model name throwing on ToLower, is caught and returns
            ' False. Any Modulated value other than the three cases below also returns False.
            GetDiscusModel_III = False
            Select Case CompressorSearchCriteria.Modulated.ToLower()
                Case "all"

                    ' In "all" mode the prefix is not checked. Any name whose fourth character is
                    ' "n", "x" or "9" is accepted.
                    If Mid(strModelName.ToLower(), 4, 1) = "n" Or Mid(strModelName.ToLower(), 4, 1) = "x" Or Mid(strModelName.ToLower(), 4, 1) = "9" Then
                        GetDiscusModel_III = True
                    End If

                Case "modulated only"
                    ' In "modulated only" mode, a fourth character "x" is enough. A "9" counts
                    ' only with one of the prefixes in the two lists below. For example, a name
                    ' starting "6dp" with "9" in fourth place passes through the second list.
                    If Mid(strModelName.ToLower(), 4, 1) = "x" Then
                        GetDiscusModel_III = True
                    ElseIf (strModelName.ToLower().StartsWith("4de") Or strModelName.ToLower().StartsWith("4dc") Or strModelName.ToLower().StartsWith("4dk") Or strModelName.ToLower().StartsWith("4dr") Or strModelName.ToLower().StartsWith("6dk") Or strModelName.ToLower().StartsWith("6dw") Or strModelName.ToLower().StartsWith("6dm") Or strModelName.ToLower().StartsWith("6dr") Or strModelName.ToLower().StartsWith("6dc") Or strModelName.ToLower().StartsWith("6de") Or strModelName.ToLower().StartsWith("4dn") Or strModelName.ToLower().StartsWith("4dp") Or strModelName.ToLower().StartsWith("4ds") Or strModelName.ToLower().StartsWith("3de") Or strModelName.ToLower().StartsWith("3dp") Or strModelName.ToLower().StartsWith("3dk") Or strModelName.ToLower().StartsWith("3dt") Or strModelName.ToLower().StartsWith("3dh") Or strModelName.ToLower().StartsWith("3dj") Or strModelName.ToLower().StartsWith("3dg") Or strModelName.ToLower().StartsWith("3dr")) And Mid(strModelName.ToLower(), 4, 1) = "9" Then
                        GetDiscusModel_III = True
                    ElseIf (strModelName.ToLower().StartsWith("6dp") Or strModelName.ToLower().StartsWith("6dy") Or strModelName.ToLower().StartsWith("6dn") Or strModelName.ToLower().StartsWith("6ds") Or strModelName.ToLower().StartsWith("6dd") Or strModelName.ToLower().StartsWith("6df")) And Mid(strModelName.ToLower(), 4, 1) = "9" Then
                        GetDiscusModel_III = True
                    End If

                Case "non modulated"

                    ' In "non modulated" mode, a fourth character "n" is enough. A "9" counts only
                    ' when the prefix is in neither list, so those two lists split the "9" names
                    ' between the two modes with no overlap.
                    If Mid(strModelName.ToLower(), 4, 1) = "n" Then
                        GetDiscusModel_III = True
                    ElseIf Not (strModelName.ToLower().StartsWith("4de") Or strModelName.ToLower().StartsWith("4dc") Or strModelName.ToLower().StartsWith("4dk") Or strModelName.ToLower().StartsWith("4dr") Or strModelName.ToLower().StartsWith("6dk") Or strModelName.ToLower().StartsWith("6dw") Or strModelName.ToLower().StartsWith("6dm") Or strModelName.ToLower().StartsWith("6dr") Or strModelName.ToLower().StartsWith("6dc") Or strModelName.ToLower().StartsWith("6de") Or strModelName.ToLower().StartsWith("4dn") Or strModelName.ToLower().StartsWith("4dp") Or strModelName.ToLower().StartsWith("4ds") Or strModelName.ToLower().StartsWith("3de") Or strModelName.ToLower().StartsWith("3dp") Or strModelName.ToLower().StartsWith("3dk") Or strModelName.ToLower().StartsWith("3dt") Or strModelName.ToLower().StartsWith("3dh") Or strModelName.ToLower().StartsWith("3dj") Or strModelName.ToLower().StartsWith("3dg") Or strModelName.ToLower().StartsWith("3dr")) And Not (strModelName.ToLower().StartsWith("6dp") Or strModelName.ToLower().StartsWith("6dy") Or strModelName.ToLower().StartsWith("6dn") Or strModelName.ToLower().StartsWith("6ds") Or strModelName.ToLower().StartsWith("6dd") Or strModelName.ToLower().StartsWith("6df")) And Mid(strModelName.ToLower(), 4, 1) = "9" Then
                        GetDiscusModel_III = True
                    End If

            End Select

            Return GetDiscusModel_III

        Catch ex As Exception
            Return GetDiscusModel_III

        End Try
    End Function


    'Check for Discus Model by Modulation
    Public Function GetDiscusModel_II(ByVal strModelName As String) As Boolean
        Try
            ' This works like GetDiscusModel_III but ignores the fourth character entirely and
            ' decides on the prefix alone. Failures and unknown Modulated values return False.
            GetDiscusModel_II = False
            Select Case CompressorSearchCriteria.Modulated.ToLower()
                Case "all"

                    ' In "all" mode every name is accepted, including names that are not in either
                    ' prefix list.
                    GetDiscusModel_II = True

                Case "modulated only"
                    ' In "modulated only" mode, any prefix in the 21-entry list or the 6-entry
                    ' list passes. The two ElseIf branches give the same result and are kept as
                    ' separate lists.
                    If (strModelName.ToLower().StartsWith("4de") Or strModelName.ToLower().StartsWith("4dc") Or strModelName.ToLower().StartsWith("4dk") Or strModelName.ToLower().StartsWith("4dr") Or strModelName.ToLower().StartsWith("6dk") Or strModelName.ToLower().StartsWith("6dw") Or strModelName.ToLower().StartsWith("6dm") Or strModelName.ToLower().StartsWith("6dr") Or strModelName.ToLower().StartsWith("6dc") Or strModelName.ToLower().StartsWith("6de") Or strModelName.ToLower().StartsWith("4dn") Or strModelName.ToLower().StartsWith("4dp") Or strModelName.ToLower().StartsWith("4ds") Or strModelName.ToLower().StartsWith("3de") Or strModelName.ToLower().StartsWith("3dp") Or strModelName.ToLower().StartsWith("3dk") Or strModelName.ToLower().StartsWith("3dt") Or strModelName.ToLower().StartsWith("3dh") Or strModelName.ToLower().StartsWith("3dj") Or strModelName.ToLower().StartsWith("3dg") Or strModelName.ToLower().StartsWith("3dr")) Then
                        GetDiscusModel_II = True
                    ElseIf (strModelName.ToLower().StartsWith("6dp") Or strModelName.ToLower().StartsWith("6dy") Or strModelName.ToLower().StartsWith("6dn") Or strModelName.ToLower().StartsWith("6ds") Or strModelName.ToLower().StartsWith("6dd") Or strModelName.ToLower().StartsWith("6df")) Then
                        GetDiscusModel_II = True
                    End If

                Case "non modulated"
                    ' In "non modulated" mode, a name passes only when its prefix is in neither
                    ' list. So for any name, exactly one of the two filtered modes returns True.
                    If Not (strModelName.ToLower().StartsWith("4de") Or strModelName.ToLower().StartsWith("4dc") Or strModelName.ToLower().StartsWith("4dk") Or strModelName.ToLower().StartsWith("4dr") Or strModelName.ToLower().StartsWith("6dk") Or strModelName.ToLower().StartsWith("6dw") Or strModelName.ToLower().StartsWith("6dm") Or strModelName.ToLower().StartsWith("6dr") Or strModelName.ToLower().StartsWith("6dc") Or strModelName.ToLower().StartsWith("6de") Or strModelName.ToLower().StartsWith("4dn") Or strModelName.ToLower().StartsWith("4dp") Or strModelName.ToLower().StartsWith("4ds") Or strModelName.ToLower().StartsWith("3de") Or strModelName.ToLower().StartsWith("3dp") Or strModelName.ToLower().StartsWith("3dk") Or strModelName.ToLower().StartsWith("3dt") Or strModelName.ToLower().StartsWith("3dh") Or strModelName.ToLower().StartsWith("3dj") Or strModelName.ToLower().StartsWith("3dg") Or strModelName.ToLower().StartsWith("3dr")) And Not (strModelName.ToLower().StartsWith("6dp") Or strModelName.ToLower().StartsWith("6dy") Or strModelName.ToLower().StartsWith("6dn") Or strModelName.ToLower().StartsWith("6ds") Or strModelName.ToLower().StartsWith("6dd") Or strModelName.ToLower().StartsWith("6df")) Then
                        GetDiscusModel_II = True
                    End If

            End Select

            Return GetDiscusModel_II

        Catch ex As Exception
            Return GetDiscusModel_II

        End Try
    End Function


    Private Function ApplicationTempType() As String

        ' The result is an IN clause on FC_Application with a leading space, and it is chosen from
        ' the evaporator temperature in the current search criteria.
        ApplicationTempType = ""

        Dim dblEvapTemp As Double = 0

        dblEvapTemp = _structCompressorSearchCriteria.EvaporatorTemp

        If Unit = EnumUnit.BritishUnit Then
            ' In British units the temperature is converted before matching, so the ranges below
            ' apply to the converted value.
            dblEvapTemp = UnitConversion.UnitConvert(dblEvapTemp, UConversion.UC_TEMPERATURE, 1)
        End If

        ' The ranges are inclusive and are checked in order, and the first match wins. Exactly 25
        ' takes the 20 To 25 list, not the 25 To 32 one. The temperature is rounded to a whole
        ' degree first, so a value between two ranges, such as 19.4 or -10.6, takes the nearer
        ' one. Anything that rounds below -40 or above 60 takes Case Else.
        Select Case Math.Round(dblEvapTemp)
            'Low Temp s15153
            Case -40 To -26
                ' Math.Round uses banker's rounding, so halves go to the even whole number. For
                ' example, -10.5 becomes -10 and takes the -10 To 10 list, 24.5 becomes 24 and
                ' takes 20 To 25, and 25.5 becomes 26 and takes 25 To 32.
                ApplicationTempType = " FC_Application in ('LL','LT','LC','XL','BS','EA','L0','L5','LV','DC','EM','EF','X2','O4','O5','LM','LD','LA') "
            Case -25 To -11
                ApplicationTempType = " FC_Application in ('LL','LT','LC','XL','BS','EA','L0','L5','LV','LA','DC','EM','EF','X2','O4','O5','LM','LD','EM','EA') "
            Case -10 To 10
                ApplicationTempType = " FC_Application in ('LL','LT','LC','XL','BS','EA','L0','L5','LV','LA','DC','EM','EF','X2','O4','O5','LM','LD', 'ML','MT','MV','EM','EA','M0','M5','MV','MM','MD','TC') "
            Case 11 To 19
                ApplicationTempType = " FC_Application in('ML','MT','MV','EM','EA','EF','M0','M5','MV','MM','MD','TC') "
            Case 20 To 25
                ApplicationTempType = " FC_Application in('ML','MT','MV','EM','EA','EF','M0','M5','MV','MM','MD','HT','H5','HH','HL','HS','H3','H7','HD','TC') "
                'Originally 25-31 to 25-32
            Case 25 To 32
                ApplicationTempType = " FC_Application in('ML','MT','MV','M0','M5','MV','MM','MD','HT','H5','HH','HL','HS','H3','H7','HD','TC') "
                'High Temp s15153
            Case 33 To 60
                ApplicationTempType = " FC_Application in('HT','H5','HH','HL','HS','H3','H7','HD','TC') "

            ' Case Else is the widest list. It also includes 'HV' and 'HG', which no range above
            ' includes. Codes listed twice in one list do not change what IN matches.
            Case Else
                ApplicationTempType = " FC_Application in ('LL','LT','LC','XL','BS','EA','L0','L5','LV','LA','DC','EM','EF','X2','O4','O5','LM','LD','ML','MT','MV','EM','EA','M0','M5','MV','MM','MD','HT','H5','HH','HL','HS','H3','H7','HV','HG','HD','TC') "
        End Select

    End Function

End Class

''' <summary>
'''' This class is used for retrieving selected model parameters and to use them in other forms which is passing those parameters to
'''' compressor selector
''' </summary>
''' <remarks></remarks>
Public Class clsSelectedCompressor


#Region " Public Shared Properties "

#Region " Model Information Properties "

    'Shared properties ... can be get from other forms without initializing values
    Public Shared Property IsSelectedFromSearchByModel() As Boolean
        Get
            ' Every property here reads or writes a Shared field. Values live for the whole
            ' process, are shared by all instances, and the last write wins. A property that has
            ' never been set returns the type's default: Nothing for strings and 0 for numbers.
            Return _IsSelectedFromSearchByModel
        End Get
        Set(ByVal value As Boolean)
            _IsSelectedFromSearchByModel = value
        End Set
    End Property

    Public Shared Property ProdTypeDesc() As String
        Get
            Return _ProdTypeDesc
        End Get
        Set(ByVal Value As String)
            _ProdTypeDesc = Value
        End Set
    End Property

    Public Shared Property RatingRefNo() As String
        Get
            Return _RatingRefNo
        End Get
        Set(ByVal Value As String)
            _RatingRefNo = Value
        End Set
    End Property

    Public Shared Property CompressorModel() As String
        Get
            Return _Model
        End Get
        Set(ByVal Value As String)
            _Model = Value
        End Set
    End Property

    'Specifically for SH155/155H Models 
    Public Shared Property EvaporatorCapacity() As Integer
        Get
            Return _EvaporatorCapacity
        End Get
        Set(ByVal Value As Integer)
            _EvaporatorCapacity = Value
        End Set
    End Property

    Public Shared Property ModelType() As String
        Get
            Return _ModelType
        End Get
        Set(ByVal Value As String)
            _ModelType = Value
        End Set
    End Property

    Public Shared Property Refrigerant() As String
        Get
            Return _Refrigerant
        End Get
        Set(ByVal Value As String)
            _Refrigerant = Value
        End Set
    End Property

    Public Shared Property Frequency() As Integer
        Get
            Return _Frequency
        End Get
        Set(ByVal Value As Integer)
            _Frequency = Value
        End Set
    End Property

    Public Shared Property NominalVoltage() As String
        Get
            Return _NominalVoltage
        End Get
        Set(ByVal Value As String)
            _NominalVoltage = Value
        End Set
    End Property

    Public Shared Property ApplicationType() As String
        Get
            Return _ApplicationType
        End Get
        Set(ByVal Value As String)
            _ApplicationType = Value
        End Set
    End Property

    Public Shared Property Phase() As Integer
        Get
            Return _Phase
        End Get
        Set(ByVal Value As Integer)
            _Phase = Value
        End Set
    End Property

    Public Shared Property TestedVolts() As String
        Get
            Return _TestedVolts
        End Get
        Set(ByVal Value As String)
            _TestedVolts = Value
        End Set
    End Property

#End Region

#Region " Performance Data Properties "

    Public Shared Property Capacity() As Integer
        Get
            Return _Capacity
        End Get
        Set(ByVal Value As Integer)
            _Capacity = Value
        End Set
    End Property

    Public Shared Property MSSelectedCapacity() As Integer
        Get
            Return _MSSelectedCapacity
        End Get
        Set(ByVal Value As Integer)
            _MSSelectedCapacity = Value
        End Set
    End Property

    Public Shared Property EER() As Double
        Get
            Return _EER
        End Get
        Set(ByVal Value As Double)
            _EER = Value
        End Set
    End Property

    Public Shared Property ApplicationCodeDesc() As String
        Get
            Return _ApplicationCodeDesc
        End Get
        Set(ByVal Value As String)
            _ApplicationCodeDesc = Value
        End Set
    End Property

    Public Shared Property Tc() As String
        Get
            Return _Tc
        End Get
        Set(ByVal Value As String)
            _Tc = Value
        End Set
    End Property


    Public Shared Property Te() As String
        Get
            Return _Te
        End Get
        Set(ByVal Value As String)
            _Te = Value
        End Set
    End Property

    Public Shared Property ReturnGasSuperheatTemp() As Single
        Get
            ' The backing _RGSuperheat field is a String. The Single value is stored as text and
            ' converted back on each read by VB's string conversion, which follows the thread
            ' culture. A field that has never been set reads as 0.
            Return _RGSuperheat
        End Get
        Set(ByVal Value As Single)
            _RGSuperheat = Value
        End Set
    End Property

    Public Shared Property Subcooling() As Single
        Get
            ' _Subcooling is also a String, so this read converts text back to Single using the
            ' thread culture, just like ReturnGasSuperheatTemp.
            Dim dblSubcooling As Single

            dblSubcooling = _Subcooling

            Return dblSubcooling
        End Get
        Set(ByVal Value As Single)
            _Subcooling = Value
        End Set
    End Property

    Public Shared Property DiscPress() As Double
        Get
            Return _DiscPress
        End Get
        Set(ByVal Value As Double)
            _DiscPress = Value
        End Set
    End Property

#End Region


#End Region

#Region " Constructors "

    Public Sub New()
        ' Each new instance sets the calling thread's culture to en-US, which changes how numbers
        ' and dates are formatted and parsed on that thread from then on. The Try keeps
        ' construction from failing if the culture cannot be set.
        Try
            'use current culture as english(US)
            System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " Fields "

    ''' <summary>
    ''' Records whether the current selection came from the search-by-model path. It is shared like
    ''' every field below.
    ''' </summary>
    Private Shared _IsSelectedFromSearchByModel As Boolean

    'Model Info
    Private Shared _ProdTypeDesc As String 'Product type: Discus, Scroll, Screw, Reciprocating
    Private Shared _RatingRefNo As String
    Private Shared _Model As String
    Private Shared _EvaporatorCapacity As Integer
    Private Shared _ModelType As String
    Private Shared _Refrigerant As String
    Private Shared _Frequency As Integer
    Private Shared _NominalVoltage As String
    Private Shared _ApplicationType As String
    Private Shared _Phase As Integer
    Private Shared _TestedVolts As String

    'Performance data
    Private Shared _Capacity As Integer
    Private Shared _MSSelectedCapacity As Integer
    Private Shared _EER As Double
    Private Shared _ApplicationCodeDesc As String
    Private Shared _Tc As String
    Private Shared _Te As String
    ''' <summary>
    ''' These two fields hold text although their properties expose Single values. This keeps their
    ''' conversions dependent on the thread culture that the constructor sets.
    ''' </summary>
    Private Shared _RGSuperheat As String
    Private Shared _Subcooling As String
    Private Shared _DiscPress As Double

    ''' <summary>
    ''' Every member is a String, including Phase and Frequency, which are Integer in the shared
    ''' properties above. Anything copied between the two must convert them.
    ''' </summary>
    Public Structure RackParameters
        Dim Voltage As String
        Dim Refrigerant As String
        Dim Phase As String
        Dim Frequency As String
        Dim ApplicationCode As String
        Dim ApplicationType As String
        Dim ApplicationDescription As String
        Dim CompressorFamily As String
    End Structure

    ''' <summary>
    ''' This is a single public shared instance of the structure. Callers assign its members
    ''' directly, without going through properties, and every form reads the same copy.
    ''' </summary>
    Public Shared mRackParameters As RackParameters


#End Region

End Class
