''' <summary>
''' Project-info object of the host screens; the calculation classes only construct it.
''' </summary>
Public Class clsProjectInfo
End Class
