Option Strict Off
Option Explicit On

''' <summary>
''' Unit conversions keyed by the UConversion enum, called by clsRefProp8, clsRefProp8_64 and
''' clsTACLogic.flowcf as UnitConversion.UnitConvert(value, UConversion.X, decimals).
''' The factors are those of the sibling engine's clsRefrigProps.Cnvrt. The kinds Cnvrt lacks serve the
''' transport and surface properties of clsRefProp8, whose callers pass SI base units: viscosity in Pa·s
''' (they divide µPa·s by 1e6 first) and, for CM2_to_FT2, the area of 1 cm² as 0.0001 m².
''' </summary>
Public Class UnitConversion

#Region "Conversion"

    ''' <summary>
    ''' Converts a value and rounds it to the requested number of decimals (0 to 15, the range
    ''' Math.Round accepts; outside it the value is returned unrounded).
    ''' </summary>
    ''' <param name="value">value in the source unit</param>
    ''' <param name="conv">the conversion</param>
    ''' <param name="decimals">decimal places of the result</param>
    ''' <returns>value in the target unit; -1 for a kind that has no factor, as Cnvrt does</returns>
    Public Shared Function UnitConvert(ByVal value As Double, ByVal conv As UConversion, ByVal decimals As Integer) As Double
        Dim dblResult As Double

        Select Case conv
            Case UConversion.F_To_K
                dblResult = (value - 32) / 1.8 + 273.15
            Case UConversion.K_To_F, UConversion.Kelvin_To_Fahrenheit
                dblResult = 1.8 * (value - 273.15) + 32
            Case UConversion.Celcius_To_Kelvin
                dblResult = value + 273.15
            Case UConversion.Kelvin_To_Celcius
                dblResult = value - 273.15
            Case UConversion.Fahrenheit_To_Celcius
                dblResult = (value - 32) / 1.8
            Case UConversion.PSI_To_PA
                dblResult = value * 6894.7572932
            Case UConversion.PA_To_PSI
                dblResult = value / 6894.7572932
            Case UConversion.KJKG_To_BTULB
                dblResult = value / 2.326
            Case UConversion.BTULB_To_KJKG
                dblResult = value * 2.326
            Case UConversion.KJKGK_To_BTULBR
                dblResult = value / 4.1868
            Case UConversion.BTULBR_To_KJKGK
                dblResult = value * 4.1868
            Case UConversion.M3Kg_To_Ft3lb
                dblResult = value / 0.06242795
            Case UConversion.Ft3LB_To_M3Kg
                dblResult = value * 0.06242795
            Case UConversion.WMK_To_BTUHFtF
                ' 1 W/(m·K) is 0.5777893 Btu/(h·ft·°F).
                dblResult = value * 0.5777893
            Case UConversion.UPAS_To_LBMFTS
                ' 1 Pa·s is 0.6719689 lbm/(ft·s).
                dblResult = value * 0.6719689
            Case UConversion.N_To_LBFFT
                ' 1 N/m is 0.06852177 lbf/ft.
                dblResult = value * 0.06852177
            Case UConversion.CM2_to_FT2
                ' 0.0001 m² (1 cm²) is 0.001076391 ft².
                dblResult = value * 10.76391
            Case Else
                Return -1
        End Select

        If decimals >= 0 AndAlso decimals <= 15 Then dblResult = Math.Round(dblResult, decimals)
        Return dblResult
    End Function

#End Region

End Class
