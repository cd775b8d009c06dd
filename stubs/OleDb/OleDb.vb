' Stand-in for System.Data.OleDb with the Jet (Microsoft Access) provider, which Mono lacks: the members the
' parts call, on SQLite (stubs/OleDb/SqliteStandIn.vb). Friend, so the type compiled into the project binds before
' System.Data.dll's. "Data Source=<path>" names the SQLite file (backslashes as '/', trimmed; Provider, passwords,
' System Database and the other keys are ignored); it is built from "<path>.sql" when missing or older.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.Common
Imports SqliteStandIn

Namespace Global.System.Data.OleDb

    ''' <summary>Jet connection: the SQLite file of its Data Source.</summary>
    Friend Class OleDbConnection
        Inherits StandInConnection
        Public Sub New()
        End Sub
        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub
        Protected Overrides Function DatabasePath() As String
            Return JetDatabasePath(ConnectionString)
        End Function
        Protected Overrides Function SqlTextPath() As String
            Return DatabasePath() & ".sql"
        End Function
        Public Shadows Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(String.Empty, Me)
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return CreateCommand()
        End Function
    End Class

    ''' <summary>Jet command: ? parameters bind in the order they were added, as in OLE DB.</summary>
    Friend Class OleDbCommand
        Inherits StandInCommand
        Public Sub New()
        End Sub
        Public Sub New(ByVal cmdText As String, Optional ByVal connection As OleDbConnection = Nothing)
            CommandText = cmdText
            Me.Connection = connection
        End Sub
        Public Shadows Property Connection As OleDbConnection
            Get
                Return DirectCast(DbConnection, OleDbConnection)
            End Get
            Set(ByVal value As OleDbConnection)
                DbConnection = value
            End Set
        End Property
        Protected Overrides Function WrapReader(ByVal drSqlite As DbDataReader, ByVal cnCloseWith As DbConnection) As DbDataReader
            Return New OleDbDataReader(drSqlite, cnCloseWith)
        End Function
    End Class

    ''' <summary>Reader of an OleDbCommand (what OleDbDataAdapter.Fill reads).</summary>
    Friend Class OleDbDataReader
        Inherits StandInDataReader
        Friend Sub New(ByVal drSqlite As DbDataReader, ByVal cnCloseWith As DbConnection)
            MyBase.New(drSqlite, cnCloseWith)
        End Sub
    End Class

    ''' <summary>Fills DataTables through its SelectCommand (opens and closes a closed connection itself).</summary>
    Friend Class OleDbDataAdapter
        Inherits DbDataAdapter
        Public Sub New()
        End Sub
        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub
        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(ByVal value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
    End Class

End Namespace
