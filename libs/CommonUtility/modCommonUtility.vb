''' <summary>
''' Namespace-level access to the shared engine: callers that import only the CommonUtility namespace
''' write CommonUtility.objPerfDll or a bare objPerfDll.
''' </summary>
Public Module modCommonUtility
    Public ReadOnly Property objPerfDll As PerfdllNet.clsPerfdll
        Get
            Return clsCommonUtility.objPerfDll
        End Get
    End Property
End Module
