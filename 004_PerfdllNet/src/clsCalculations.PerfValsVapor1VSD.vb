Option Strict Off
Option Explicit On

Partial Public Class clsCalculations

    ''' <summary>
    ''' The variable-speed twin of PerfVals_Vapor1_, as PerfVals_VSD is of PerfVals_: the same
    ''' record and steps, with every rating polynomial (cc, ww, aa, mm and SIT_c, up to 20
    ''' coefficients each in Calc20's term order) taken at Te, Tc and the compressor speed RPM.
    ''' At a fixed RPM Calc20 is a cubic in Te and Tc, so each set is folded into Calc10's ten
    ''' coefficients and PerfVals_Vapor1_ does the rest.
    ''' </summary>
    Public Function PerfVals_Vapor1_VSD(ByVal Te As Double, ByVal Tc As Double, ByVal RPM As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "", Optional ByRef EnvelopeRestrictionNotes As String = "") As String
        PerfVals_Vapor1_VSD = PerfVals_Vapor1_(Te, Tc, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, FoldRPM(cc, RPM), FoldRPM(ww, RPM), FoldRPM(aa, RPM), FoldRPM(mm, RPM), FoldRPM(SIT_c, RPM), TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, _
                  CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, UsefulSH, CapUnits, MFUnits, RoundingMethod, Model, EnvelopeRestrictionNotes)
    End Function

    ''' <summary>
    ''' "|c0|...|c19|" of Calc20 at a fixed RPM as "|k0|...|k9|" of Calc10 (1, Te, Tc, Te², TeTc,
    ''' Tc², Te³, Te²Tc, TeTc², Tc³). Missing coefficients count as 0.
    ''' </summary>
    Private Function FoldRPM(ByVal Coefficients As String, ByVal RPM As Double) As String
        Dim c(20) As Double
        Dim para() As String = Coefficients.Split(CChar("|"))
        Dim i As Integer
        For i = 1 To para.Length - 2
            c(i - 1) = CDbl(para(i))
        Next
        Dim k() As Double = {c(0) + c(3) * RPM + c(9) * RPM ^ 2 + c(19) * RPM ^ 3, c(1) + c(5) * RPM + c(17) * RPM ^ 2, c(2) + c(6) * RPM + c(18) * RPM ^ 2,
                             c(7) + c(12) * RPM, c(4) + c(10) * RPM, c(8) + c(15) * RPM, c(13), c(11), c(14), c(16)}
        FoldRPM = "|" & String.Join("|", k.Select(Function(v) v.ToString("G17"))) & "|"
    End Function

End Class
