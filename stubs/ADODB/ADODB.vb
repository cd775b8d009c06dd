' Stand-in for the ADODB COM library (ActiveX Data Objects 2.x), which Mono can't load: Connection, Recordset,
' Fields and Field with the members 001's clsMod_WeatherData.SetDB calls (open a table, AddNew, set Fields, Update),
' on SQLite (stubs/OleDb/SqliteStandIn.vb). The connection string is read as a Jet one: "Data Source=<path>" names
' the SQLite file, built from "<path>.sql" when missing or older.
Option Strict Off
Option Explicit On
Imports System.Collections.Generic
Imports System.Data
Imports System.Text
Imports Mono.Data.Sqlite
Imports SqliteStandIn

''' <summary>ADO cursor type (the value is not used; rows are appended with AddNew/Update).</summary>
Public Enum CursorTypeEnum
    adOpenDynamic = 2
End Enum

''' <summary>ADO lock type (the value is not used).</summary>
Public Enum LockTypeEnum
    adLockOptimistic = 3
End Enum

''' <summary>ADO connection: the SQLite file of the Data Source of its (Jet) connection string.</summary>
Public Class Connection
    Public Property ConnectionString As String = ""
    Friend cnSqlite As SqliteConnection

    Public Sub Open()
        If cnSqlite IsNot Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        Dim strPath As String = JetDatabasePath(Me.ConnectionString)
        cnSqlite = OpenDatabase(strPath, strPath & ".sql")
    End Sub
    Public Sub Close()
        If cnSqlite IsNot Nothing Then cnSqlite.Dispose()
        cnSqlite = Nothing
    End Sub
End Class

''' <summary>One column of the current row.</summary>
Public Class Field
    Friend ReadOnly strName As String
    Public Property Value As Object = DBNull.Value
    Friend Sub New(ByVal strColumn As String)
        strName = strColumn
    End Sub
End Class

''' <summary>The columns of the recordset's source, by name (any case).</summary>
Public Class Fields
    Friend ReadOnly lstFields As New List(Of Field)
    Default Public ReadOnly Property Item(ByVal Index As String) As Field
        Get
            Dim fldFound As Field = lstFields.Find(Function(f) String.Equals(f.strName, Index, StringComparison.OrdinalIgnoreCase))
            If fldFound Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & Index)
            Return fldFound
        End Get
    End Property
End Class

''' <summary>Recordset opened on "SELECT * FROM table": AddNew starts a row, Update inserts the fields set.</summary>
Public Class Recordset
    Private ReadOnly objFields As New Fields
    Private cnOwner As Connection
    Private strTable As String

    Public ReadOnly Property Fields As Fields
        Get
            Return objFields
        End Get
    End Property

    Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, ByVal CursorType As CursorTypeEnum, ByVal LockType As LockTypeEnum)
        cnOwner = ActiveConnection
        Dim intFrom As Integer = Source.IndexOf(" FROM ", StringComparison.OrdinalIgnoreCase)
        strTable = Source.Substring(intFrom + 6).Trim()
        objFields.lstFields.Clear()
        Using cmdSchema As New SqliteCommand(TranslateSql(Source), cnOwner.cnSqlite)
            Using drSchema As SqliteDataReader = cmdSchema.ExecuteReader(CommandBehavior.SchemaOnly)
                For intColumn As Integer = 0 To drSchema.FieldCount - 1
                    objFields.lstFields.Add(New Field(drSchema.GetName(intColumn)))
                Next
            End Using
        End Using
    End Sub

    Public Sub AddNew()
        For Each fldColumn As Field In objFields.lstFields
            fldColumn.Value = DBNull.Value
        Next
    End Sub

    Public Sub Update()
        Dim lstSet As List(Of Field) = objFields.lstFields.FindAll(Function(f) f.Value IsNot Nothing AndAlso Not IsDBNull(f.Value))
        Dim sbColumns As New StringBuilder, sbValues As New StringBuilder
        Using cmdInsert As New SqliteCommand("", cnOwner.cnSqlite)
            For intField As Integer = 0 To lstSet.Count - 1
                sbColumns.Append(If(intField = 0, "", ",")).Append("[").Append(lstSet(intField).strName).Append("]")
                sbValues.Append(If(intField = 0, "", ",")).Append("@p").Append(intField)
                cmdInsert.Parameters.AddWithValue("@p" & intField, lstSet(intField).Value)
            Next
            cmdInsert.CommandText = "INSERT INTO " & strTable & " (" & sbColumns.ToString() & ") VALUES (" & sbValues.ToString() & ")"
            cmdInsert.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Close()
        objFields.lstFields.Clear()
        cnOwner = Nothing
    End Sub
End Class
