''' <summary>
''' Shared static holders for heat-reclaim results: a savings figure as text, an error message,
''' temperatures, heat and enthalpy values, water flows and a success flag. Because every field is
''' Shared, there is one copy per process, and each reader sees whatever was written last.
''' </summary>
Public Class clsHeatReclaimOutputFromBL

    Public Shared energySavingsFromHR As String = ""
    Public Shared errorMessage As String = ""
    Public Shared QgcDashHR As Double
    Public Shared TgciDashHR As Double
    Public Shared T_gc_in As Double
    Public Shared Tco2_o As Double
    Public Shared actualWaterOutletTemp As Double
    Public Shared waterFlowRateInLbHr As Double
    Public Shared CHRAfterHeatingWater As Double
    Public Shared MTDLTEnthalpy As Double
    Public Shared actualWaterFlowRate As Double
    Public Shared isHeatReaclaimSuccessful As Boolean
    Public Shared MtAndPCWtDLT As Double

End Class

''' <summary>
''' A second, separate set of the same result fields, without energySavingsFromHR and MtAndPCWtDLT.
''' Values stored here never overwrite those in clsHeatReclaimOutputFromBL, because each class has
''' its own Shared fields.
''' </summary>
Public Class clsHeatReclaimOutputForAEERFromBL

    Public Shared QgcDashHR As Double
    Public Shared TgciDashHR As Double
    Public Shared T_gc_in As Double
    Public Shared Tco2_o As Double
    Public Shared actualWaterOutletTemp As Double
    Public Shared waterFlowRateInLbHr As Double
    Public Shared CHRAfterHeatingWater As Double
    Public Shared MTDLTEnthalpy As Double
    Public Shared actualWaterFlowRate As Double
    Public Shared isHeatReaclaimSuccessful As Boolean
    Public Shared errorMessage As String = ""

End Class
