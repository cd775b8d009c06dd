Option Strict Off
Option Explicit On
Partial Public Class clsTemplates
    Public Function EM_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Return myErrorFunction()
    End Function
    Public Function XL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal Model As String) As String()
        Return myErrorFunction()
    End Function
    Public Function MC_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Return myErrorFunction()
    End Function
    Public Function LC_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Return myErrorFunction()
    End Function
    Public Function CY_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Return myErrorFunction()
    End Function
    Public Function OX_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Booster As String, ByVal DemCool As String, ByVal Model As String, ByVal TwoStgwSC As String, ByVal TwoStg As String) As String()
        Return myErrorFunction()
    End Function
    Public Function VX_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Return myErrorFunction()
    End Function
    Public Function HL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Return myErrorFunction()
    End Function
    Public Function myErrorFunction() As String()
        Return New String() {"", "", "", "", ""}
    End Function
    Public Function ModelBoxVoltageValues(ByVal AllVoltages As String, ByVal Phase As String, ByVal ProdType As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal Model As String, ByVal UseVoltCode As String) As String()
        Return New String() {"-1"}
    End Function
    Public Function outsideEnv_(ByVal Te As Double, ByVal Tc As Double, ByVal EnvRestrictFlag As Single, ByVal EnvString As String) As Single
        Return 0
    End Function
    Public Function CheckForSpecter(ByVal Model As String) As Boolean
        Return False
    End Function
End Class
