' Loads bulletin, manual and keyword data from the database into DataTable fields that callers
' read through matching properties. Each loader builds SQL text, runs it through GetDatatable on
' ConnectionStringCPSEC and stores the result in one field, replacing that field's previous table;
' the two functions also return that table. No loader reads another's table, so they can run in
' any order, but a property stays Nothing until its loader or a caller sets it.
Imports System.Data
Imports CommonUtility.clsCommonUtility
Imports DataAccessLayer.clsDataAccessLayer
Imports System.Text

Public Class clsAEBulletin

    Private _dtAEBulletinSection As DataTable
    Private _dtAEBulletinSubSection As DataTable
    Private _dtAEBulletinTitle As DataTable
    Private _dtAEBulletinTitle_Esponal As DataTable
    Private _dtAEBulletinTitle_Portuguese As DataTable
    ''' <summary>
    ''' Both manual loaders write this field, so its contents come from whichever of them ran last.
    ''' </summary>
    Private _dtAEManualsTitle As System.Data.DataTable
    Private _dtKeyWords As DataTable
    Private _dtTopicsByKeyWords As DataTable

    Public Property AEManualsTitle() As DataTable
        Get
            Return _dtAEManualsTitle
        End Get
        Set(ByVal value As DataTable)
            _dtAEManualsTitle = value
        End Set
    End Property

    Public Property AEBulletinSection() As DataTable
        Get
            Return _dtAEBulletinSection
        End Get
        Set(ByVal value As DataTable)
            _dtAEBulletinSection = value
        End Set
    End Property

    Public Property AEBulletinSubSection() As DataTable
        Get
            Return _dtAEBulletinSubSection
        End Get
        Set(ByVal value As DataTable)
            _dtAEBulletinSubSection = value
        End Set
    End Property

    Public Property AEBulletinTitle() As DataTable
        Get
            Return _dtAEBulletinTitle
        End Get
        Set(ByVal value As DataTable)
            _dtAEBulletinTitle = value
        End Set
    End Property

    Public Property AEBulletinTitle_Esponal() As DataTable
        Get
            Return _dtAEBulletinTitle_Esponal
        End Get
        Set(ByVal value As DataTable)
            _dtAEBulletinTitle_Esponal = value
        End Set
    End Property

    Public Property AEBulletinTitle_Portuguese() As DataTable
        Get
            Return _dtAEBulletinTitle_Portuguese
        End Get
        Set(ByVal value As DataTable)
            _dtAEBulletinTitle_Portuguese = value
        End Set
    End Property

    Public Property KeyWords() As DataTable
        Get
            Return _dtKeyWords
        End Get
        Set(ByVal value As DataTable)
            _dtKeyWords = value
        End Set

    End Property

    Public Property TopicsByKeyWords() As DataTable
        Get
            Return _dtTopicsByKeyWords
        End Get
        Set(ByVal value As DataTable)
            _dtTopicsByKeyWords = value
        End Set
    End Property


    ''' <summary>
    ''' Gets all Application Engineering Bulletins.
    ''' </summary>
    Public Sub GetTreeContents()
        Dim strSQL As String
        ' DISTINCT drops fully identical rows, and the ORDER BY returns rows grouped by SectionNo,
        ' then SubSectionNo within each section.
        strSQL = "SELECT DISTINCT *  FROM qryAEBulletin ORDER BY  SectionNo, SubSectionNo"
        Me._dtAEBulletinTitle = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)
    End Sub

    ''' <summary>
    ''' Gets all Application Engineering Bulletins (Spanish).
    ''' </summary>
    Public Sub GetTreeContents_Esponal()
        Dim strSQL As String = ""
        strSQL = "SELECT DISTINCT *  FROM qryAEBulletin_Esponal ORDER BY  SectionNo, SubSectionNo"
        Me._dtAEBulletinTitle_Esponal = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)
    End Sub

    ''' <summary>
    ''' Gets all Application Engineering Bulletins (Portuguese).
    ''' </summary>
    Public Sub GetTreeContents_Portuguese()
        Dim strSQL As String = ""
        strSQL = "SELECT DISTINCT *  FROM qryAEBulletin_Portugues ORDER BY  SectionNo, SubSectionNo"
        Me._dtAEBulletinTitle_Portuguese = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)
    End Sub

    ''' <summary>
    ''' Gets the Application Engineering Manuals.
    ''' </summary>
    Public Sub GetTreeContentsofAEManuals_Prod(ByVal IsfromEHB As Boolean)
        Dim strSQL As String
        ' True selects only rows whose filecode is 'AE-6400', with no ORDER BY. False selects
        ' every other filecode, sorted by FileCode.
        If IsfromEHB = True Then
            strSQL = "SELECT DISTINCT *  FROM AEManuals where filecode='AE-6400'"
        Else
            strSQL = "SELECT DISTINCT *  FROM AEManuals where filecode<>'AE-6400' ORDER BY  FileCode"
        End If
        Me._dtAEManualsTitle = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)
    End Sub


    ''' <summary>
    ''' Gets the Application Engineering Manuals by type.
    ''' </summary>
    Public Sub GetTreeContentsofAEManuals(ByVal IsfromEHB As Boolean, ByVal IsFromAEB As Boolean)
        Dim strSQL As String = Nothing
        ' The three branches cover all four flag combinations, so strSQL is never left Nothing.
        ' When IsFromAEB is False, IsfromEHB is ignored and only 'AEMP' rows are loaded.
        ' Otherwise, only 'AEM' rows are loaded, split on 'AE-6400' as in the loader above.
        If ((IsfromEHB = True) And (IsFromAEB = True)) Then
            strSQL = "SELECT DISTINCT *  FROM AEManuals where filecode='AE-6400' and Type = 'AEM'"
        ElseIf ((IsfromEHB = False) And (IsFromAEB = True)) Then
            strSQL = "SELECT DISTINCT *  FROM AEManuals where filecode<>'AE-6400' and Type = 'AEM' ORDER BY  FileCode"
        ElseIf IsFromAEB = False Then
            strSQL = "SELECT DISTINCT *  FROM AEManuals where Type = 'AEMP' ORDER BY  FileCode"
        End If
        Me._dtAEManualsTitle = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)
    End Sub


    Public Function LoadKeyWords() As DataTable
        Dim strSQL As String
        ' DISTINCT lists each index text once. With no ORDER BY, the row order is left to the
        ' database.
        strSQL = "SELECT DISTINCT IndexText FROM AEBulletinIndex "
        Me._dtKeyWords = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)

        Return (Me._dtKeyWords)
    End Function

    Public Function SearchTopicsByKeyWords(ByVal strKeyWords As String) As DataTable
        Dim strSQL As String
        Dim sbSearch As New StringBuilder
        Dim intSearchCounter As Integer
        ' The string is re-split on commas at each use, and empty pieces are skipped. Pieces are
        ' not trimmed, so "pump, valve" searches for "pump" and " valve" with its leading space. A
        ' Nothing argument fails at Split before any query runs.
        For intSearchCounter = 0 To strKeyWords.Split(Convert.ToChar(",")).Length - 1
            If strKeyWords.Split(Convert.ToChar(","))(intSearchCounter) <> "" Then

                If sbSearch.Length = 0 Then
                    ' Doubling single quotes keeps a keyword inside its SQL string literal. For
                    ' "pump,valve" the builder ends as "(ABI.IndexText LIKE '%pump%') AND (
                    ' ABI.IndexText LIKE '%valve%')".
                    sbSearch.Append("(ABI.IndexText LIKE '%" & strKeyWords.Split(Convert.ToChar(","))(intSearchCounter).Replace("'", "''") & "%')")
                Else
                    sbSearch.Append(" AND ( ABI.IndexText LIKE '%" & strKeyWords.Split(Convert.ToChar(","))(intSearchCounter).Replace("'", "''") & "%')")
                End If
            End If
        Next

        ' All LIKE conditions test the same joined index row, so every keyword must appear within
        ' one IndexText for its bulletin title to be returned. With no keyword at all the
        ' condition is false, so no title is returned.
        If sbSearch.Length = 0 Then sbSearch.Append("1 = 0")
        ' Titles are joined to index rows on BulletinNo, and DISTINCT lists a title once even when
        ' several of its index rows match.
        strSQL = "SELECT DISTINCT ABT.BulletinTitle FROM AEBulletinTitle AS ABT,AEBulletinIndex AS ABI WHERE (" & sbSearch.ToString & ") AND ABT.BulletinNo = ABI.BulletinNo"
        ' The stored field and the returned value are the same DataTable, so the TopicsByKeyWords
        ' property reflects the latest search.
        Me._dtTopicsByKeyWords = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strSQL)

        Return (Me._dtTopicsByKeyWords)
    End Function

End Class
