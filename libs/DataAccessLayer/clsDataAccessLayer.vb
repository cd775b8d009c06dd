Imports System.Data.OleDb

''' <summary>
''' Data-access helpers of the suite: each takes a connection string of one of the suite's databases
''' (CommonUtility.clsCommonUtility.ConnectionString*), a command type and the command text, and runs
''' it through OLE DB on a connection of its own.
''' </summary>
Public Class clsDataAccessLayer

#Region "Methods"
    ''' <summary>
    ''' Runs CommandText on the database of ConnectionString and returns its rows.
    ''' </summary>
    Public Shared Function GetDatatable(ByVal ConnectionString As String, ByVal CmdType As CommandType, ByVal CommandText As String) As DataTable
        Dim dtResult As New DataTable
        Dim objConnection As New OleDbConnection(ConnectionString)
        Try
            Dim objCommand As OleDbCommand = CreateCommand(objConnection, CmdType, CommandText)
            Dim objAdapter As New OleDbDataAdapter
            objAdapter.SelectCommand = objCommand
            objConnection.Open()
            objAdapter.Fill(dtResult)
        Finally
            objConnection.Close()
        End Try
        Return dtResult
    End Function

    ''' <summary>
    ''' Runs CommandText and returns the first column of the first row (Nothing when there is no row).
    ''' </summary>
    Public Shared Function ExecuteScalar(ByVal ConnectionString As String, ByVal CmdType As CommandType, ByVal CommandText As String) As Object
        Dim objConnection As New OleDbConnection(ConnectionString)
        Try
            Dim objCommand As OleDbCommand = CreateCommand(objConnection, CmdType, CommandText)
            objConnection.Open()
            Return objCommand.ExecuteScalar()
        Finally
            objConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Runs an INSERT, UPDATE or DELETE and returns the number of rows affected.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal ConnectionString As String, ByVal CmdType As CommandType, ByVal CommandText As String) As Integer
        Dim objConnection As New OleDbConnection(ConnectionString)
        Try
            Dim objCommand As OleDbCommand = CreateCommand(objConnection, CmdType, CommandText)
            objConnection.Open()
            Return objCommand.ExecuteNonQuery()
        Finally
            objConnection.Close()
        End Try
    End Function

    Private Shared Function CreateCommand(ByVal objConnection As OleDbConnection, ByVal CmdType As CommandType, ByVal CommandText As String) As OleDbCommand
        Dim objCommand As New OleDbCommand
        objCommand.CommandText = CommandText
        objCommand.CommandType = CmdType
        objCommand.Connection = objConnection
        Return objCommand
    End Function
#End Region

End Class
