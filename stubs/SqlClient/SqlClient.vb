' Stand-in for System.Data.SqlClient (SQL Server), which can't be had here: the members the parts call, on SQLite
' (stubs/OleDb/SqliteStandIn.vb). Friend, so the type compiled into the project binds before System.Data.dll's.
' "Initial Catalog=<name>" names the SQLite file <AppDomain.CurrentDomain.BaseDirectory>/<name>.db, built from
' <name>.sql in that folder when missing or older; Data Source, User ID and Password are ignored and nothing goes
' to the network. A stored procedure is a row of StoredProcedures(Name, Body) in that SQL text: Body is one SQL
' statement that uses the @parameter names.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite
Imports SqliteStandIn

Namespace Global.System.Data.SqlClient

    ''' <summary>SQL Server connection: the SQLite file of its Initial Catalog beside the program.</summary>
    Friend Class SqlConnection
        Inherits StandInConnection
        Public Sub New()
        End Sub
        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub
        Protected Overrides Function DatabasePath() As String
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConnectionStringValue(ConnectionString, "Initial Catalog") & ".db")
        End Function
        Protected Overrides Function SqlTextPath() As String
            Return Path.ChangeExtension(DatabasePath(), ".sql")
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New SqlCommand(String.Empty, Me)
        End Function
    End Class

    ''' <summary>SQL Server command: text with @parameters, or (CommandType.StoredProcedure) the name of a stored procedure.</summary>
    Friend Class SqlCommand
        Inherits StandInCommand
        Public Sub New()
        End Sub
        Public Sub New(ByVal cmdText As String, Optional ByVal connection As SqlConnection = Nothing)
            CommandText = cmdText
            Me.Connection = connection
        End Sub
        Public Shadows Property Connection As SqlConnection
            Get
                Return DirectCast(DbConnection, SqlConnection)
            End Get
            Set(ByVal value As SqlConnection)
                DbConnection = value
            End Set
        End Property
        Public Shadows Function ExecuteReader(Optional ByVal behavior As CommandBehavior = CommandBehavior.Default) As SqlDataReader
            Return DirectCast(ExecuteDbDataReader(behavior), SqlDataReader)
        End Function
        Protected Overrides Function WrapReader(ByVal drSqlite As DbDataReader, ByVal cnCloseWith As DbConnection) As DbDataReader
            Return New SqlDataReader(drSqlite, cnCloseWith)
        End Function
        ''' <summary>A stored procedure runs the Body of its row in StoredProcedures.</summary>
        Protected Overrides Function SqliteText(ByVal cnDatabase As SqliteConnection) As String
            If CommandType <> CommandType.StoredProcedure Then Return MyBase.SqliteText(cnDatabase)
            Using cmdBody As New SqliteCommand("SELECT Body FROM StoredProcedures WHERE Name = @Name", cnDatabase)
                cmdBody.Parameters.AddWithValue("@Name", CommandText.Trim())
                Dim objBody As Object = cmdBody.ExecuteScalar()
                If objBody Is Nothing OrElse IsDBNull(objBody) Then Throw New InvalidOperationException("Could not find stored procedure '" & CommandText & "'.")
                Return TranslateSql(CStr(objBody))
            End Using
        End Function
    End Class

    ''' <summary>Reader returned by SqlCommand.ExecuteReader.</summary>
    Friend Class SqlDataReader
        Inherits StandInDataReader
        Friend Sub New(ByVal drSqlite As DbDataReader, ByVal cnCloseWith As DbConnection)
            MyBase.New(drSqlite, cnCloseWith)
        End Sub
    End Class

    ''' <summary>Fills DataTables through its SelectCommand (opens and closes a closed connection itself).</summary>
    Friend Class SqlDataAdapter
        Inherits DbDataAdapter
        Public Sub New(ByVal selectCommand As SqlCommand)
            Me.SelectCommand = selectCommand
        End Sub
        Public Shadows Property SelectCommand As SqlCommand
            Get
                Return DirectCast(MyBase.SelectCommand, SqlCommand)
            End Get
            Set(ByVal value As SqlCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
    End Class

End Namespace
