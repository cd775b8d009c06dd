''' <summary>
''' Shared static inputs for a heat-reclaim calculation: water inlet and desired outlet
''' temperatures, water flow rate, HxEfficiency, pump power, operating hours per day, utilization
''' factor, minimum approach, energy rate, and a flag that starts False.
''' </summary>
Public Class clsHeatReclaimInputsFromBL
    Public Shared waterInletTemp As Double
    Public Shared desiredWaterOutletTemp As Double
    Public Shared waterFlowRate As Double
    Public Shared HxEfficiency As Double
    Public Shared pumpPower As Double
    Public Shared systemOpHoursPerDay As Double
    Public Shared utilizationFactor As Double
    Public Shared minTempApproachHx As Double
    Public Shared energyRate As Double
    Public Shared isHeatReclaimLoadedBefore As Boolean = False
End Class
