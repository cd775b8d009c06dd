' Runs clsPerfdll end to end: property calls only work after InitializeRefProps succeeds and
' SetRefrigerant loads a fluid, so the order below matters. Saturation values come from the
' label-taking helpers, then PerfVals turns rating polynomials and an envelope into one delimited
' record, which is split for printing.
Option Strict Off
Option Explicit On

''' <summary>
''' Loads the property engine, picks R-404A, prints a few saturation properties and one
''' compressor performance point (PerfVals) inside a rectangular envelope.
''' </summary>
Module Program

    Sub Main()
        Dim objPerf As New clsPerfdll()
        If Not objPerf.InitializeRefProps() Then
            Console.WriteLine("REFPROP.DLL could not be initialised.")
            Environment.Exit(1)
        End If
        objPerf.SetRefrigerant("R-404A")
        Console.WriteLine("R-404A  Tc = {0:0.0} F  Pc = {1:0.0} psia  M = {2:0.00} g/mol", objPerf.CriticalTemp, objPerf.CriticalPress, objPerf.MolarMass)

        For Each dblT As Double In New Double() {-20, 20, 120}
            Console.WriteLine("T = {0,5} F  dew P = {1:0.00} psia  bubble P = {2:0.00} psia  h liq = {3:0.00}  h vap = {4:0.00} Btu/lb",
                              dblT, objPerf.P_Dew_("404A", dblT), objPerf.P_Bubble_("404A", dblT), objPerf.Enthalpy_L_("404A", dblT), objPerf.Enthalpy_V_("404A", dblT))
        Next

        ' Rating polynomials (Calc10 order: 1, Te, Tc, Te^2, TeTc, Tc^2, Te^3, Te^2Tc, TeTc^2, Tc^3).
        Dim strCap As String = "|36000|900|-150|0|0|0|0|0|0|0|"
        Dim strPower As String = "|2000|-10|40|0|0|0|0|0|0|0|"
        Dim strAmps As String = "|6|-0.02|0.08|0|0|0|0|0|0|0|"
        Dim strFlow As String = "|500|8|-1|0|0|0|0|0|0|0|"
        ' Read as outsideEnv_ reads it, the type-0 points form the lower edge and the type-1
        ' points, reversed, the upper edge, giving the rectangle Te -10 to 45, Tc 70 to 140; Te
        ' 20, Tc 120 lies inside.
        Dim strEnvelope As String = "|1;-10;70;0|2;45;70;0|3;-10;140;1|4;45;140;1|"
        ' At Te 20, Tc 120 the raw polynomials give capacity 36000 + 18000 - 18000 = 36000, power
        ' 2000 - 200 + 4800 = 6600, amps 15.2 and flow 540, before any corrections PerfVals
        ' applies.
        Dim strResult As String = objPerf.PerfVals(20, 120, "404A", 65, 0, "Y", False, "D", "TF5", 60, 0, 65, 20, "N",
                                                   strCap, strPower, strAmps, strFlow, 230, 3, "Z", 0, strEnvelope, "|", "", False, 0)
        Console.WriteLine("PerfVals at Te 20 F / Tc 120 F: " & strResult)
        ' Field 0 holds whatever comes before the first separator, so printing starts at field 1;
        ' the record needs at least seven fields or the indexing throws.
        Dim strFields() As String = strResult.Split("|"c)
        Console.WriteLine("status {0}, capacity {1} Btu/h, power {2} W, current {3} A, mass flow {4} lb/h, EER {5}", strFields(1), strFields(2), strFields(3), strFields(4), strFields(5), strFields(6))
    End Sub

End Module
