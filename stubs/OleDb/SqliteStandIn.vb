' Stand-in core for the Jet/OLE DB and SQL Server providers (and the ADODB stand-in): connection, command,
' data reader and Jet functions on SQLite through Mono.Data.Sqlite. stubs/OleDb/OleDb.vb and
' stubs/SqlClient/SqlClient.vb dress these as System.Data.OleDb and System.Data.SqlClient.
' A database is the SQLite file a connection string names; it is (re)built from the SQL text that ships beside
' it when that text is newer or the file is missing. No binary database is committed.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite

Namespace Global.SqliteStandIn

    ''' <summary>Connection strings, building of the SQLite files and Jet SQL as SQLite takes it.</summary>
    Friend Module modSqliteStandIn
        Private ReadOnly objBuildLock As New Object
        Private blnFunctionsRegistered As Boolean

        ''' <summary>Value of one key of a connection string ("" when absent), trimmed.</summary>
        Friend Function ConnectionStringValue(ByVal strConnection As String, ByVal strKey As String) As String
            For Each strPart As String In If(strConnection, "").Split(";"c)
                Dim intEq As Integer = strPart.IndexOf("="c)
                If intEq > 0 AndAlso String.Equals(strPart.Substring(0, intEq).Trim(), strKey, StringComparison.OrdinalIgnoreCase) Then Return strPart.Substring(intEq + 1).Trim()
            Next
            Return ""
        End Function

        ''' <summary>The SQLite file of a Jet connection string: its Data Source, backslashes as '/'.</summary>
        Friend Function JetDatabasePath(ByVal strConnection As String) As String
            Return ConnectionStringValue(strConnection, "Data Source").Replace("\"c, "/"c).Trim()
        End Function

        ''' <summary>Opens the SQLite file strPath; builds it first from the SQL text strSqlPath when that is newer or the file is missing.</summary>
        Friend Function OpenDatabase(ByVal strPath As String, ByVal strSqlPath As String) As SqliteConnection
            SyncLock objBuildLock
                If Not blnFunctionsRegistered Then
                    For Each typFunction As Type In {GetType(JetLeft), GetType(JetRight), GetType(JetMid)}
                        SqliteFunction.RegisterFunction(typFunction)
                    Next
                    blnFunctionsRegistered = True
                End If
                If Not File.Exists(strPath) OrElse (File.Exists(strSqlPath) AndAlso File.GetLastWriteTimeUtc(strSqlPath) > File.GetLastWriteTimeUtc(strPath)) Then
                    ' A missing database with no SQL text beside it raises FileNotFoundException
                    ' here, whereas the Jet provider's Open reports a missing file as an
                    ' OleDbException.
                    If Not File.Exists(strSqlPath) Then Throw New FileNotFoundException("Could not find file '" & strPath & "'.", strPath)
                    Dim strTemp As String = strPath & ".building"
                    If File.Exists(strTemp) Then File.Delete(strTemp)
                    Using cnBuild As New SqliteConnection("Data Source=" & strTemp)
                        cnBuild.Open()
                        Using objTransaction As SqliteTransaction = cnBuild.BeginTransaction()
                            Using cmdBuild As New SqliteCommand(File.ReadAllText(strSqlPath), cnBuild, objTransaction)
                                cmdBuild.ExecuteNonQuery()
                            End Using
                            objTransaction.Commit()
                        End Using
                    End Using
                    If File.Exists(strPath) Then File.Delete(strPath)
                    File.Move(strTemp, strPath)
                End If
            End SyncLock
            Dim cnDatabase As New SqliteConnection("Data Source=" & strPath & ";FailIfMissing=True")
            cnDatabase.Open()
            Return cnDatabase
        End Function

        ''' <summary>
        ''' Jet / T-SQL text as SQLite takes it. Left( and Right( are join keywords in SQLite, so they call the
        ''' registered Jet functions as [Left]( and [Right](. Text literals, parameters (? and @name) and the results
        ''' of Left/Right/Mid get COLLATE NOCASE, because Jet and SQL Server compare text without regard to case.
        ''' SQLite takes [names] as they are, and binds ? parameters in the order they were added.
        ''' </summary>
        Friend Function TranslateSql(ByVal strSql As String) As String
            If strSql Is Nothing Then Return Nothing
            Dim sbSql As New StringBuilder(strSql.Length + 64)
            Dim stkJetCall As New Stack(Of Boolean)
            Dim blnJetCallNext As Boolean
            Dim i As Integer = 0
            Do While i < strSql.Length
                Dim chr As Char = strSql(i)
                If chr = "'"c OrElse chr = "["c OrElse chr = """"c Then
                    Dim chrClose As Char = If(chr = "["c, "]"c, chr)
                    Dim j As Integer = i + 1
                    Do While j < strSql.Length
                        If strSql(j) = chrClose Then
                            If chrClose <> "]"c AndAlso j + 1 < strSql.Length AndAlso strSql(j + 1) = chrClose Then j += 1 Else Exit Do
                        End If
                        j += 1
                    Loop
                    j = Math.Min(j, strSql.Length - 1)
                    sbSql.Append(strSql, i, j - i + 1)
                    If chr = "'"c Then sbSql.Append(" COLLATE NOCASE ")
                    i = j + 1
                ElseIf Char.IsLetter(chr) OrElse chr = "_"c Then
                    Dim j As Integer = i
                    Do While j < strSql.Length AndAlso (Char.IsLetterOrDigit(strSql(j)) OrElse strSql(j) = "_"c)
                        j += 1
                    Loop
                    Dim strWord As String = strSql.Substring(i, j - i)
                    Dim k As Integer = j
                    Do While k < strSql.Length AndAlso Char.IsWhiteSpace(strSql(k))
                        k += 1
                    Loop
                    blnJetCallNext = k < strSql.Length AndAlso strSql(k) = "("c AndAlso (i = 0 OrElse strSql(i - 1) <> "."c) AndAlso
                        Array.Exists({"Left", "Right", "Mid"}, Function(strName) String.Equals(strWord, strName, StringComparison.OrdinalIgnoreCase))
                    If blnJetCallNext AndAlso Not String.Equals(strWord, "Mid", StringComparison.OrdinalIgnoreCase) Then
                        sbSql.Append("[").Append(strWord).Append("]")
                    Else
                        sbSql.Append(strWord)
                    End If
                    i = j
                ElseIf chr = "?"c OrElse (chr = "@"c AndAlso i + 1 < strSql.Length AndAlso (Char.IsLetter(strSql(i + 1)) OrElse strSql(i + 1) = "_"c)) Then
                    Dim j As Integer = i + 1
                    Do While chr = "@"c AndAlso j < strSql.Length AndAlso (Char.IsLetterOrDigit(strSql(j)) OrElse strSql(j) = "_"c)
                        j += 1
                    Loop
                    sbSql.Append(strSql, i, j - i).Append(" COLLATE NOCASE")
                    i = j
                Else
                    sbSql.Append(chr)
                    If chr = "("c Then
                        stkJetCall.Push(blnJetCallNext)
                        blnJetCallNext = False
                    ElseIf chr = ")"c AndAlso stkJetCall.Count > 0 AndAlso stkJetCall.Pop() Then
                        sbSql.Append(" COLLATE NOCASE")
                    End If
                    i += 1
                End If
            Loop
            Return sbSql.ToString()
        End Function

        ''' <summary>Jet's text argument: Nothing for NULL, else the value as text.</summary>
        Friend Function JetText(ByVal objValue As Object) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return Nothing
            Return CStr(objValue)
        End Function
    End Module

#Region "Jet functions that the given SQL uses and SQLite lacks"
    ''' <summary>Jet Left(text, n).</summary>
    <SqliteFunction(Name:="Left", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetLeft
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strText As String = JetText(args(0))
            If strText Is Nothing Then Return DBNull.Value
            Return Microsoft.VisualBasic.Left(strText, CInt(args(1)))
        End Function
    End Class

    ''' <summary>Jet Right(text, n).</summary>
    <SqliteFunction(Name:="Right", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class JetRight
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strText As String = JetText(args(0))
            If strText Is Nothing Then Return DBNull.Value
            Return Microsoft.VisualBasic.Right(strText, CInt(args(1)))
        End Function
    End Class

    ''' <summary>Jet Mid(text, start [, length]), start counted from 1.</summary>
    <SqliteFunction(Name:="Mid", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class JetMid
        Inherits SqliteFunction
        Public Overrides Function Invoke(ByVal args() As Object) As Object
            Dim strText As String = JetText(args(0))
            If strText Is Nothing Then Return DBNull.Value
            If args.Length > 2 Then Return Microsoft.VisualBasic.Mid(strText, CInt(args(1)), CInt(args(2)))
            Return Microsoft.VisualBasic.Mid(strText, CInt(args(1)))
        End Function
    End Class
#End Region

#Region "Provider classes"
    ''' <summary>Connection to the SQLite file that the connection string names (DatabasePath).</summary>
    Friend MustInherit Class StandInConnection
        Inherits DbConnection
        Private strConnection As String = ""
        Friend cnSqlite As SqliteConnection

        ''' <summary>SQLite file and the SQL text it is built from.</summary>
        Protected MustOverride Function DatabasePath() As String
        Protected MustOverride Function SqlTextPath() As String

        Public Overrides Property ConnectionString As String
            Get
                Return strConnection
            End Get
            Set(ByVal value As String)
                strConnection = If(value, "")
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String
            Get
                Return Path.GetFileNameWithoutExtension(DatabasePath())
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return DatabasePath()
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' This is a fixed text, returned even while the connection is closed.
                ' OleDbConnection.ServerVersion gives the provider's version and throws
                ' InvalidOperationException on a closed connection.
                Return "SQLite"
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(cnSqlite Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property
        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub
        Public Overrides Sub Open()
            If cnSqlite IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            cnSqlite = OpenDatabase(DatabasePath(), SqlTextPath())
        End Sub
        Public Overrides Sub Close()
            If cnSqlite IsNot Nothing Then cnSqlite.Dispose()
            cnSqlite = Nothing
        End Sub
        ''' <summary>
        ''' Transactions cannot be started through the connection in this stub, unlike
        ''' OleDbConnection.BeginTransaction, which starts one on an open Jet connection.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            Throw New NotSupportedException()
        End Function
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Command run on the SQLite connection of its StandInConnection; parameters bind by name, or by position for ?.</summary>
    Friend MustInherit Class StandInCommand
        Inherits DbCommand
        Private ReadOnly cmdSqlite As New SqliteCommand()
        Private cnStandIn As StandInConnection
        Private objTransaction As DbTransaction
        Private strText As String = ""
        Private intTimeout As Integer = 30
        Private enmType As CommandType = CommandType.Text

        Public Overrides Property CommandText As String
            Get
                Return strText
            End Get
            Set(ByVal value As String)
                strText = If(value, "")
            End Set
        End Property
        Public Overrides Property CommandTimeout As Integer
            Get
                Return intTimeout
            End Get
            Set(ByVal value As Integer)
                intTimeout = value
            End Set
        End Property
        Public Overrides Property CommandType As CommandType
            Get
                Return enmType
            End Get
            Set(ByVal value As CommandType)
                enmType = value
            End Set
        End Property
        Public Overrides Property DesignTimeVisible As Boolean
        ''' <summary>
        ''' Defaults to None in this stub, whereas OleDbCommand defaults to Both.
        ''' </summary>
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbConnection As DbConnection
            Get
                Return cnStandIn
            End Get
            Set(ByVal value As DbConnection)
                cnStandIn = DirectCast(value, StandInConnection)
            End Set
        End Property
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return objTransaction
            End Get
            Set(ByVal value As DbTransaction)
                objTransaction = value
            End Set
        End Property
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return cmdSqlite.Parameters
            End Get
        End Property
        ''' <summary>The parameters (AddWithValue, Add, Clear, Count, Item).</summary>
        Public Shadows ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return cmdSqlite.Parameters
            End Get
        End Property
        Public Overrides Sub Cancel()
            cmdSqlite.Cancel()
        End Sub
        ''' <summary>
        ''' Does nothing. OleDbCommand.Prepare builds a prepared command on the data source and
        ''' throws InvalidOperationException when the connection is not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New SqliteParameter()
        End Function

        ''' <summary>The SQLite text to run for this command (SqlClient: a stored procedure's body).</summary>
        Protected Overridable Function SqliteText(ByVal cnDatabase As SqliteConnection) As String
            Return TranslateSql(CommandText)
        End Function
        ''' <summary>Wraps a SQLite reader as the provider's reader type.</summary>
        Protected MustOverride Function WrapReader(ByVal drSqlite As DbDataReader, ByVal cnCloseWith As DbConnection) As DbDataReader

        Private Function SqliteCommandToRun() As SqliteCommand
            If cnStandIn Is Nothing OrElse cnStandIn.cnSqlite Is Nothing Then Throw New InvalidOperationException("The command requires an open and available Connection.")
            cmdSqlite.Connection = cnStandIn.cnSqlite
            cmdSqlite.CommandTimeout = intTimeout
            cmdSqlite.CommandText = SqliteText(cnStandIn.cnSqlite)
            Return cmdSqlite
        End Function
        Public Overrides Function ExecuteNonQuery() As Integer
            Return SqliteCommandToRun().ExecuteNonQuery()
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Return SqliteCommandToRun().ExecuteScalar()
        End Function
        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Dim drSqlite As DbDataReader = SqliteCommandToRun().ExecuteReader(behavior And Not CommandBehavior.CloseConnection)
            Return WrapReader(drSqlite, If((behavior And CommandBehavior.CloseConnection) <> 0, cnStandIn, Nothing))
        End Function
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then cmdSqlite.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>Forward-only reader over a SQLite reader; closes its connection with it when asked to (CommandBehavior.CloseConnection).</summary>
    Friend MustInherit Class StandInDataReader
        Inherits DbDataReader
        Private ReadOnly drSqlite As DbDataReader
        Private ReadOnly cnCloseWith As DbConnection

        Protected Sub New(ByVal drInner As DbDataReader, ByVal cnClose As DbConnection)
            drSqlite = drInner
            cnCloseWith = cnClose
        End Sub
        Public Overrides Sub Close()
            drSqlite.Close()
            If cnCloseWith IsNot Nothing Then cnCloseWith.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return drSqlite.GetSchemaTable()
        End Function
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return drSqlite.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return drSqlite.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return drSqlite.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return drSqlite.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return drSqlite.RecordsAffected
            End Get
        End Property
        Default Public Overloads Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return drSqlite(ordinal)
            End Get
        End Property
        Default Public Overloads Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return drSqlite(name)
            End Get
        End Property
        Public Overrides Function Read() As Boolean
            Return drSqlite.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return drSqlite.NextResult()
        End Function
        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return drSqlite.GetBoolean(ordinal)
        End Function
        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return drSqlite.GetByte(ordinal)
        End Function
        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return drSqlite.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return drSqlite.GetChar(ordinal)
        End Function
        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return drSqlite.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return drSqlite.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As Date
            Return drSqlite.GetDateTime(ordinal)
        End Function
        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return drSqlite.GetDecimal(ordinal)
        End Function
        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return drSqlite.GetDouble(ordinal)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return drSqlite.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return drSqlite.GetFloat(ordinal)
        End Function
        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return drSqlite.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return drSqlite.GetInt16(ordinal)
        End Function
        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return drSqlite.GetInt32(ordinal)
        End Function
        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return drSqlite.GetInt64(ordinal)
        End Function
        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return drSqlite.GetName(ordinal)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return drSqlite.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return drSqlite.GetString(ordinal)
        End Function
        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return drSqlite.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return drSqlite.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return drSqlite.IsDBNull(ordinal)
        End Function
    End Class
#End Region

End Namespace
