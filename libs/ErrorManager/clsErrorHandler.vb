Imports System.IO

''' <summary>
''' Central error logger of the suite. Callers catch an exception, hand it to LogError and carry on.
''' </summary>
Public Class clsErrorHandler

#Region "Declarations"
    Private Shared ReadOnly objLock As New Object
#End Region

#Region "Methods"
    ''' <summary>
    ''' Records the exception: one entry (time, type, message, stack) appended to ErrorLog.txt in the
    ''' application folder, and the same text written to Trace.
    ''' </summary>
    Public Shared Sub LogError(ByVal ex As Exception)
        If ex Is Nothing Then Exit Sub
        Dim strEntry As String = String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}{3}{4}{3}", Now, ex.GetType().FullName, ex.Message, Environment.NewLine, ex.StackTrace)
        Trace.TraceError(strEntry)
        Try
            SyncLock objLock
                File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrorLog.txt"), strEntry)
            End SyncLock
        Catch exWrite As IOException
            Trace.TraceError("ErrorLog.txt could not be written: " & exWrite.Message)
        Catch exAccess As UnauthorizedAccessException
            Trace.TraceError("ErrorLog.txt could not be written: " & exAccess.Message)
        End Try
    End Sub
#End Region

End Class
