Imports CommonUtility

Public Class MechanicalSubcoolingTests

    ''' <summary>
    ''' An R-404A system at Te 20 F / Tc 110 F with 5 F condenser, 10 F natural and 15 F mechanical
    ''' subcooling. Each stage's load is the refrigerant flow times the liquid enthalpy drop across it,
    ''' so the mechanical stage (15 F) carries more than the natural one (10 F), and the condenser (5 F) least.
    ''' </summary>
    <Fact>
    Public Sub ComputeSystemBreakDown_LoadsSplitsTheLoadByStage()
        clsCommonUtility.objPerfDll.InitializeRefProps()
        clsCommonUtility.objPerfDll.SetRefrigerant("R404A")
        clsCommonUtility.Unit = EnumUnit.English
        Dim intPrimary As Integer = New clsMechanicalSubcooling().ComputeSystemBreakDown_Loads("R404A", 110, 20, 10, 80, 5, 45, 60000, 60000, 15, 10, 150)

        Assert.Equal(CInt(clsCommonUtility.PrimaryLoad), intPrimary)
        Assert.InRange(clsCommonUtility.PrimaryLoad, 60000, 80000)
        Assert.True(clsCommonUtility.CondenserLoad > 0)
        Assert.True(clsCommonUtility.NaturalLoad > clsCommonUtility.CondenserLoad)
        Assert.True(clsCommonUtility.MechanicalLoad > clsCommonUtility.NaturalLoad)
        Assert.InRange(clsCommonUtility.MechanicalLoad / clsCommonUtility.NaturalLoad, 1.3, 1.7)
    End Sub

End Class
