Option Strict Off
Option Explicit On
Partial Public Class clsCalculations
    Public Function PerfVals_Vapor1_VSD(ByVal Te As Double, ByVal Tc As Double, ByVal RPM As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "", Optional ByRef EnvelopeRestrictionNotes As String = "") As String
        Return "|0|"
    End Function
End Class
