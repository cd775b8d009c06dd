' Works out a unit's capacity at a design point set by an evaporating and a condensing
' temperature. GetCapacity_EERValues is called first; when its third entry is zero, capacity and
' power come from third-order polynomials in the two temperatures using CapacityCoefficient and
' PowerCoefficient, otherwise they are read from entries 2 and 3. Fan power from objProjectDetails
' is added when the matching include flag is set, EER is formed as capacity over power, and
' capacity is returned.
Option Strict Off
Option Explicit On
Imports System.Math

Imports VB = Microsoft.VisualBasic
Partial Public Class clsCalcAEER

    'Capacity Coefficients.
    'Power Coefficient

    ''Start : This Values are fetched only at AEER Page
    Public Function ViewCapacity_Power_AtDesginPoint(ByVal mdblEvaporatorTemp As Double, ByVal mdblCondensingTemp As Double) As Double

        ' Filled by GetCapacity_EERValues; index 2 is read as capacity, 3 as power and 5 as bypass
        ' factor, with Option Strict Off converting the strings implicitly.
        Dim Values() As String

        'Capacity.
        Dim Capacity_Design As Double

        'Power.
        Dim Power_Design As Double

        'Load Sensible Heat Capacity.
        Dim BypassFactor As Double


        'Capacity
        Dim mdblCapacity As Double

        'EER
        Dim mdblEER As Double

        'Power
        Dim mdblPower As Double


        'Start
        Try


            'Get the Default Values (Can be changed here or by use Capacity WorkBook.
            Values = GetCapacity_EERValues(mdblEvaporatorTemp, mdblCondensingTemp)

            'Capacity Related.
            If (Values(2) = 0) Then
                ' Ten terms: constant, E, C, E², E·C, C², E³, C·E², E·C², C³, where E is the
                ' evaporator and C the condensing temperature; Convert.ToSingle rounds the sum to
                ' single precision before it is stored as Double.
                Capacity_Design = Convert.ToSingle((CapacityCoefficient(0) + (CapacityCoefficient(1) * mdblEvaporatorTemp) + (CapacityCoefficient(2) * mdblCondensingTemp) + (CapacityCoefficient(3) * Math.Pow(mdblEvaporatorTemp, 2)) + _
                (CapacityCoefficient(4) * mdblEvaporatorTemp * mdblCondensingTemp) + (CapacityCoefficient(5) * Math.Pow(mdblCondensingTemp, 2)) + (CapacityCoefficient(6) * Math.Pow(mdblEvaporatorTemp, 3)) + _
                (CapacityCoefficient(7) * mdblCondensingTemp * Math.Pow(mdblEvaporatorTemp, 2)) + (CapacityCoefficient(8) * mdblEvaporatorTemp * Math.Pow(mdblCondensingTemp, 2)) + (CapacityCoefficient(9) * Math.Pow(mdblCondensingTemp, 3))))
                'Power Related.
                Power_Design = Convert.ToSingle((PowerCoefficient(0) + (PowerCoefficient(1) * mdblEvaporatorTemp) + (PowerCoefficient(2) * mdblCondensingTemp) + (PowerCoefficient(3) * Math.Pow(mdblEvaporatorTemp, 2)) + _
                (PowerCoefficient(4) * mdblEvaporatorTemp * mdblCondensingTemp) + (PowerCoefficient(5) * Math.Pow(mdblCondensingTemp, 2)) + (PowerCoefficient(6) * Math.Pow(mdblEvaporatorTemp, 3)) + _
                (PowerCoefficient(7) * mdblCondensingTemp * Math.Pow(mdblEvaporatorTemp, 2)) + (PowerCoefficient(8) * mdblEvaporatorTemp * Math.Pow(mdblCondensingTemp, 2)) + (PowerCoefficient(9) * Math.Pow(mdblCondensingTemp, 3))))
                '-------------------------Condensor induction,evaparator included fan power--------------------
                If objProjectDetails.Design.Fans.CondenserInclude = True Then
                    ' Fan power is added after the polynomial, so the coefficients do not scale
                    ' it.
                    Power_Design += objProjectDetails.Design.Fans.CondenserTemp
                End If

                If objProjectDetails.Design.Fans.EvapratorInclude = True Then
                    Power_Design += objProjectDetails.Design.Fans.Evaparator
                End If
                '------------------------------------------------------------------------------------------
            Else
                ' A nonzero fetched capacity takes precedence over the polynomial.
                Capacity_Design = CDbl(Values(2))
                If objProjectDetails.Design.Fans.CondenserInclude = True Then
                    Power_Design = CDbl(Values(3)) + objProjectDetails.Design.Fans.CondenserTemp
                Else
                    Power_Design = CDbl(Values(3))
                End If

                If objProjectDetails.Design.Fans.EvapratorInclude = True Then
                    Power_Design += objProjectDetails.Design.Fans.Evaparator
                End If
                'Sensible Capacity Related.
                BypassFactor = CDbl(Values(5))

            End If

            'Final Part.
            'Capacity and EER.
            If (Capacity_Design = 0) Then
                ' Zero capacity forces power and EER to zero, so no division by power happens in
                ' this case.
                mdblCapacity = 0
                mdblPower = 0
                mdblEER = 0

                'Format the EER value.
                mdblEER = CDbl(Format(mdblEER, "0.00"))
            Else
                mdblCapacity = Capacity_Design

                mdblPower = Power_Design

                'Format the EER value.
                mdblEER = mdblCapacity / mdblPower
                ' Rounds to two decimals through a formatted string, e.g. 10 / 3 = 3.333… gives
                ' "3.33" and then 3.33.
                mdblEER = CDbl(Format(mdblEER, "0.00"))
            End If

            Return mdblCapacity

        Catch ex As Exception
            ' Rethrows the original exception with its stack trace intact.
            Throw
        End Try

    End Function

End Class
