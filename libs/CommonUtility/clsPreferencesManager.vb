''' <summary>User preferences: report language and preferred unit system.</summary>
Public Class clsPreferences
    ''' <summary>Language name; its first letter (e/s/p) selects English, Spanish or Portuguese captions.</summary>
    Public Language As String
    ''' <summary>Unit system text ("English" or "Metric").</summary>
    Public Unit As String
End Class

''' <summary>
''' Access to the user's preferences: the saved language (Preferences.txt beside the application,
''' lines "Language=..."; English when absent) and the unit system currently in use.
''' </summary>
Public Class clsPreferencesManager

#Region "Methods"
    Public Shared Function GetPreferences() As clsPreferences
        Dim objPreferences As New clsPreferences
        objPreferences.Language = "English"
        Dim strFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preferences.txt")
        If IO.File.Exists(strFile) Then
            For Each strLine As String In IO.File.ReadAllLines(strFile)
                If strLine.StartsWith("Language=", StringComparison.OrdinalIgnoreCase) Then
                    objPreferences.Language = strLine.Substring("Language=".Length).Trim()
                End If
            Next
        End If
        objPreferences.Unit = If(clsCommonUtility.Unit = EnumUnit.English, "English", "Metric")
        Return objPreferences
    End Function
#End Region

End Class
