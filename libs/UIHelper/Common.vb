Imports System.Globalization

''' <summary>
''' Helper functions shared by the screens of the suite.
''' </summary>
Public Class Common

#Region "Methods"
    ''' <summary>
    ''' Month number 1-12 of a month name or abbreviation as the project file writes it in a date
    ''' d-MMM-yyyy ("Jan", "january", "SEP", "Sept"); 0 when the text names no month.
    ''' </summary>
    Public Shared Function GetIntMonthFromName(ByVal MonthName As String) As Integer
        Dim strName As String = If(MonthName, "").Trim()
        If strName.Length < 3 Then Return 0
        Dim dtfi As DateTimeFormatInfo = CultureInfo.InvariantCulture.DateTimeFormat
        For intMonth As Integer = 1 To 12
            If dtfi.GetMonthName(intMonth).StartsWith(strName, StringComparison.OrdinalIgnoreCase) Then
                Return intMonth
            End If
        Next
        Return 0
    End Function
#End Region

End Class
