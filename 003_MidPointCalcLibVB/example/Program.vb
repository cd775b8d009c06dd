Option Strict Off
Option Explicit On

''' <summary>
''' Plays the web application that hosts MidPointCalcLibVB: runs the annual energy comparison (clsTACLogic.
''' PerformTACCalculations) of a base system and two alternatives for one city and prints the results.
''' tacDataConnStr comes from this program's App.config. Arguments: [country] [city] (default USA Atlanta).
''' </summary>
Module Program

    ''' <summary>A system record: LT fields 0-10, 13 and 29, MT fields 12-20 (see clsTACLogic.GetBaseAnnualPowerLT/MT).</summary>
    Private Function SysData(ByVal strSystem As String, ByVal strRef As String) As String
        Dim arrFields(29) As String
        For intIndex As Integer = 0 To 29 : arrFields(intIndex) = "0" : Next
        Array.Copy({strSystem, strRef, "-20", "10", "70", "40", "50", "10", "1000", "15"}, arrFields, 10)
        Array.Copy({strRef, "20", "10", "70", "65", "5", "10", "15", "1500"}, 0, arrFields, 12, 9)
        Return String.Join("|", arrFields)
    End Function

    Function Main(ByVal args As String()) As Integer
        Dim strCountry As String = If(args.Length > 0, args(0), "USA")
        Dim strCity As String = If(args.Length > 1, args(1), "Atlanta")
        Dim arrSystems = {"Base     dx R404A", "Case 1   dx R407A", "Case 2   secondary R404A"}
        Dim objTAC As New MidPointCalcLibVB.clsTACLogic
        Dim arrResult As String() = objTAC.PerformTACCalculations(strCountry, "", strCity, "40000", "90000",
                                                                 SysData("dx", "R404A"), SysData("dx", "R407A"), SysData("secondary", "R404A"), "e")
        If arrResult Is Nothing Then
            Console.WriteLine("No result for " & strCountry & " / " & strCity & ".")
            Return 1
        End If
        Console.WriteLine("Annual energy, " & strCity & " (" & strCountry & "), LT load 40000 Btu/h, MT load 90000 Btu/h")
        Console.WriteLine("system                    rack  annual kWh  leak CO2  energy CO2  peak kW")
        For intIndex As Integer = 0 To 5
            Dim arrValues As String() = If(arrResult(intIndex), "-~:~-~:~-~:~-").Split({"~:~"}, StringSplitOptions.None)
            Console.WriteLine(String.Format("{0,-25} {1,-4} {2,11} {3,9} {4,11} {5,8}", arrSystems(intIndex \ 2), If(intIndex Mod 2 = 0, "LT", "MT"),
                                            arrValues(0), arrValues(1), arrValues(2), arrValues(3)))
        Next
        Return 0
    End Function

End Module
