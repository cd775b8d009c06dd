' Evaluates polynomial performance curves from coefficient arrays, snaps numbers to unit-dependent
' rounding steps, and works out a factor for scaling amps from a tested voltage and a voltage
' code. The curve functions stand alone and read coefficients by fixed index. myRound is the entry
' point for rounding: it picks a step size from one of the private round* helpers, sets a decimal
' count, and then rounds to a multiple of that step. DetermineAmpFactor_ divides the tested
' voltage either by a voltage from a fixed code table or by one parsed from the code. Otherwise it
' collects voltages through objclsTemplates and CutFirstWord and passes them to
' clsCalc_Ratingvalues.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.DateAndTime
Partial Public Class clsCalculations
	''' <summary>
	''' Created with each instance. Among the methods here, only DetermineAmpFactor_ uses it, to
	''' look up the voltage text for a code.
	''' </summary>
	Dim objclsTemplates As New clsTemplates
	Dim objclsRefrigProps As New clsRefrigProps
	Public blnForceCalc As Boolean = False
	Public blnUseNewSITEquation As Boolean = False
	Public ProdType As String
	Public AppCode As String
    Public AmbientTemp As String
    Public Model As String
    Public blnIncDLT As Boolean = False
    Public blnIsMetricForDischargeTemp As Boolean = False
    Public MFUnitsForDischargeTemp As String = False
	Private blnFromRatingTable As Boolean = False
	
	''' <summary>
	''' Evaluates the ten-term cubic in mvarEvapTemp (E) and mvarCondTemp (C). The terms are 1, E,
	''' C, E², E·C, C², E³, C·E², E·C² and C³, and coeff(i) weights term i. coeff needs at least ten
	''' entries; any extra entries are ignored. With no As clause, the Double sum is returned as
	''' Object. Example: coeff = {1, 2, 0, …, 0} with E = 3 gives 1 + 2·3 = 7.
	''' </summary>
	Public Function Calc10(ByVal mvarEvapTemp As Double, ByVal mvarCondTemp As Double, ByRef coeff() As Double)
        Dim tempValue As Double
		'''  Values for the function are taken in as ARRAY: coeff(0...n)
		tempValue = coeff(0)
		tempValue = tempValue + coeff(1) * mvarEvapTemp
		tempValue = tempValue + coeff(2) * mvarCondTemp
		tempValue = tempValue + coeff(3) * (mvarEvapTemp ^ 2)
		tempValue = tempValue + coeff(4) * (mvarEvapTemp * mvarCondTemp)
		tempValue = tempValue + coeff(5) * (mvarCondTemp ^ 2)
		tempValue = tempValue + coeff(6) * (mvarEvapTemp ^ 3)
		tempValue = tempValue + coeff(7) * (mvarCondTemp * (mvarEvapTemp ^ 2))
		tempValue = tempValue + coeff(8) * (mvarEvapTemp * (mvarCondTemp ^ 2))
		tempValue = tempValue + coeff(9) * (mvarCondTemp ^ 3)
		Calc10 = tempValue
		
	End Function
    ''' <summary>
    ''' Evaluates a 20-term cubic in Te, Tc and RPM that holds every monomial of degree three or
    ''' less, with coeff(i) weighting the i-th term in the order listed. If coeff has fewer than 20
    ''' entries, the index error is caught and the function returns Nothing.
    ''' </summary>
    Private Function Calc20(ByVal Te As Double, ByVal Tc As Double, ByRef coeff() As Double, ByVal RPM As Double)
        Dim tempValue As Double
        Try
            'Values for the function are taken in as ARRAY: coeff(0...n)
            tempValue = coeff(0)
            tempValue = tempValue + coeff(1) * Te
            tempValue = tempValue + coeff(2) * Tc
            tempValue = tempValue + coeff(3) * RPM
            tempValue = tempValue + coeff(4) * Te * Tc
            tempValue = tempValue + coeff(5) * Te * RPM
            tempValue = tempValue + coeff(6) * Tc * RPM
            tempValue = tempValue + coeff(7) * (Te ^ 2)
            tempValue = tempValue + coeff(8) * (Tc ^ 2)
            tempValue = tempValue + coeff(9) * (RPM ^ 2)
            tempValue = tempValue + coeff(10) * Te * Tc * RPM
            tempValue = tempValue + coeff(11) * (Te ^ 2) * Tc
            tempValue = tempValue + coeff(12) * (Te ^ 2) * RPM
            tempValue = tempValue + coeff(13) * Te ^ 3
            tempValue = tempValue + coeff(14) * Te * (Tc ^ 2)
            tempValue = tempValue + coeff(15) * (Tc ^ 2) * RPM
            tempValue = tempValue + coeff(16) * (Tc ^ 3)
            tempValue = tempValue + coeff(17) * Te * (RPM ^ 2)
            tempValue = tempValue + coeff(18) * Tc * (RPM ^ 2)
            tempValue = tempValue + coeff(19) * (RPM ^ 3)

            Calc20 = tempValue
        Catch ex As Exception
        End Try

    End Function
	''' <summary>
	''' Uses the same ten terms and order as Calc10, but the weights come from a Long array. Each
	''' weight is therefore a whole number, which is widened to Double as it is multiplied in.
	''' </summary>
	Public Function ARICalc(ByVal mvarEvapTemp As Double, ByVal mvarCondTemp As Double, ByRef coeff() As Long)
        Dim tempValue As Double
		
		tempValue = coeff(0)
		tempValue = tempValue + coeff(1) * mvarEvapTemp
		tempValue = tempValue + coeff(2) * mvarCondTemp
		tempValue = tempValue + coeff(3) * (mvarEvapTemp ^ 2)
		tempValue = tempValue + coeff(4) * (mvarEvapTemp * mvarCondTemp)
		tempValue = tempValue + coeff(5) * (mvarCondTemp ^ 2)
		tempValue = tempValue + coeff(6) * (mvarEvapTemp ^ 3)
		tempValue = tempValue + coeff(7) * (mvarCondTemp * (mvarEvapTemp ^ 2))
		tempValue = tempValue + coeff(8) * (mvarEvapTemp * (mvarCondTemp ^ 2))
		tempValue = tempValue + coeff(9) * (mvarCondTemp ^ 3)
		ARICalc = tempValue
		
	End Function
	''' <summary>
	''' Rounds Value in two steps. First it snaps Value to the nearest multiple of a step chosen for
	''' UnitType, then it rounds to decplaces to strip floating-point noise from that multiply.
	''' RoundingMethod 1 selects the finer ladders and extra decimals. Any other value selects the
	''' default ladders.
	''' </summary>
	Public Function myRound(ByVal Value As Double, ByVal UnitType As Integer, Optional ByVal RoundingMethod As Integer = 0) As Double
		
		' Stays 0 unless a Case sets it. For example, the capacity, mass-flow-lbs and power cases
		' only set it when RoundingMethod is 1.
		Dim decplaces As Integer
		Dim ret As Double
		
		Select Case UnitType
			Case 1 ' nounit
				' With RoundingMethod 1, values up to 150 can land on half-steps of 0.5 or 0.1, so
				' one decimal is kept for them.
				If RoundingMethod = 1 Then
					If Value <= 150 Then
						decplaces = 1
					Else
						decplaces = 0
					End If
				End If
				ret = roundCapacityBTU(Value, RoundingMethod)
            Case 2 ' Kcal
                If RoundingMethod = 1 Then
                    If Value <= 150 Then
                        decplaces = 1
                    Else
                        decplaces = 0
                    End If
                End If
                ret = roundCapacityKcal(Value, RoundingMethod)
            Case 3 ' Watts
                If RoundingMethod = 1 Then
                    If Value <= 150 Then
                        decplaces = 1
                    Else
                        decplaces = 0
                    End If
                End If
                ret = roundCapacityWatts(Value, RoundingMethod)
            Case 4 ' COP
                decplaces = 2
                ret = roundCOP(Value)
            Case 5 ' EER
                If RoundingMethod = 1 Then
                    decplaces = 2
                Else
                    decplaces = 1
                End If
                ret = roundEfficiency(Value, RoundingMethod)
            Case 6 ' MF KG
                decplaces = 1
                ' UnitType 6 takes its step from roundMassFlowGrams, and UnitType 7 below takes
                ' its step from roundMassFlowKg.
                ret = roundMassFlowGrams(Value, RoundingMethod)
            Case 7 ' MF grams
                decplaces = 1
                ret = roundMassFlowKg(Value, RoundingMethod)
            Case 8 ' MF Lbs
                If RoundingMethod = 1 Then
                    If Value <= 150 Then
                        decplaces = 1
                    Else
                        decplaces = 0
                    End If
                End If

                ret = roundMassFlowLbs(Value, RoundingMethod)
            Case 9 '  WATTS
                If RoundingMethod = 1 Then
                    If Value <= 150 Then
                        decplaces = 1
                    Else
                        decplaces = 0
                    End If
                End If
                ret = roundPowerWatts(Value, RoundingMethod)
            Case 10
                decplaces = 1
                ret = roundTempCelsius(Value)
            Case 11
                decplaces = 0
                ret = roundTempFahrenheit(Value)
            Case 12
                If RoundingMethod = 1 Then
                    decplaces = 2
                Else
                    decplaces = 1
                End If
                ret = roundCurrent(Value, RoundingMethod)
        End Select

        ' ret is 0 only when UnitType matches no Case, for example 0 or 13. The value is then just
        ' rounded to decplaces, which is still 0 here, so the result is a whole number.
        If ret = 0 Then
            Return System.Math.Round(Value, decplaces)
        Else
            ' Math.Round uses banker's rounding by default, so exact halves go to the even
            ' multiple. Example: UnitType 1, method 0, Value 12350 gives step 100; 123.5 becomes
            ' 124, so the result is 12400, while 12250 gives 12200. Another example: method 1,
            ' Value 120.3 gives step 0.5; 240.6 becomes 241, so the result is 120.5.
            Return System.Math.Round(System.Math.Round(Value / ret, 0) * ret, decplaces)
        End If

    End Function
    ''' <summary>
    ''' Returns the rounding step for a capacity in these units. The bands are inclusive at their
    ''' upper limit. Example: Value 15000 gives 50 with method 1 and 100 otherwise. Value 1000 gives
    ''' 1 under both ladders.
    ''' </summary>
    Private Function roundCapacityBTU(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim ret As Double
		
		ret = 0#
		If RoundingMethod = 1 Then
			' < ARI group1
			If Value <= 75 Then
				ret = 0.1
			ElseIf Value <= 150 Then 
				ret = 0.5
			ElseIf Value <= 1000 Then 
				ret = 1#
			ElseIf Value <= 2000 Then 
				ret = 5#
			ElseIf Value <= 10000 Then 
				ret = 10#
			ElseIf Value <= 20000 Then 
				ret = 50#
			ElseIf Value <= 100000 Then 
				ret = 100#
			ElseIf Value <= 200000 Then 
				ret = 500#
			Else
				ret = 1000#
			End If
		Else
			' The default ladder is coarser than the method-1 ladder above 10000, and it has no
			' steps finer than 1.
			If Value <= 1000 Then 
				ret = 1#
			ElseIf Value <= 10000 Then 
				ret = 10#
			ElseIf Value <= 50000 Then 
				ret = 100#
			ElseIf Value <= 100000 Then 
				ret = 500#
			Else
				ret = 1000#
			End If
		End If
		
		roundCapacityBTU = ret
		
    End Function
    ''' <summary>
    ''' Uses the same method-1 ladder as roundCapacityBTU. The default ladder has its own limits.
    ''' Example: Value 12000 gives step 10, and 30000 gives 250.
    ''' </summary>
    Private Function roundCapacityKcal(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double

        Dim ret As Double

        ret = 0.0#
        If RoundingMethod = 1 Then
            ' < ARI group1
            If Value <= 75 Then
                ret = 0.1
            ElseIf Value <= 150 Then
                ret = 0.5
            ElseIf Value <= 1000 Then
                ret = 1.0#
            ElseIf Value <= 2000 Then
                ret = 5.0#
            ElseIf Value <= 10000 Then
                ret = 10.0#
            ElseIf Value <= 20000 Then
                ret = 50.0#
            ElseIf Value <= 100000 Then
                ret = 100.0#
            ElseIf Value <= 200000 Then
                ret = 500.0#
            Else
                ret = 1000.0#
            End If
        Else
            If Value <= 2500.0# Then
                ret = 1
            ElseIf Value <= 13000.0# Then
                ret = 10.0#
            ElseIf Value <= 25000.0# Then
                ret = 100.0#
            Else
                ret = 250.0#
            End If
        End If

        roundCapacityKcal = ret

    End Function
    ''' <summary>
    ''' Uses the same method-1 ladder as the other capacity helpers. The default ladder goes 1, 5,
    ''' 50, 100 and 500. Example: Value 2500 gives step 5, so myRound turns 2502 into 2500.
    ''' </summary>
    Private Function roundCapacityWatts(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim ret As Double

        ret = 0.0#
        If RoundingMethod = 1 Then
            ' < ARI group1
            If Value <= 75 Then
                ret = 0.1
            ElseIf Value <= 150 Then
                ret = 0.5
            ElseIf Value <= 1000 Then
                ret = 1.0#
            ElseIf Value <= 2000 Then
                ret = 5.0#
            ElseIf Value <= 10000 Then
                ret = 10.0#
            ElseIf Value <= 20000 Then
                ret = 50.0#
            ElseIf Value <= 100000 Then
                ret = 100.0#
            ElseIf Value <= 200000 Then
                ret = 500.0#
            Else
                ret = 1000.0#
            End If
        Else
            If Value <= 300.0# Then
                ret = 1
            ElseIf Value <= 2900.0# Then
                ret = 5.0#
            ElseIf Value <= 15000.0# Then
                ret = 50.0#
            ElseIf Value <= 30000.0# Then
                ret = 100.0#
            Else
                ret = 500.0#
            End If
        End If

        roundCapacityWatts = ret

    End Function
    ''' <summary>
    ''' Returns a fixed step of 0.01 whatever Value and RoundingMethod are. myRound pairs it with
    ''' two decimals.
    ''' </summary>
    Private Function roundCOP(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        roundCOP = 0.01
    End Function

    ''' <summary>
    ''' Example with method 1: 10.27 / 0.05 = 205.4, which rounds to 205, so the result is 10.25.
    ''' Under the default step of 0.1, it is 10.3.
    ''' </summary>
    Private Function roundEfficiency(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double

        If RoundingMethod = 1 Then
            roundEfficiency = 0.05
        Else
            roundEfficiency = 0.1
        End If

    End Function
    ''' <summary>
    ''' Uses the shared method-1 ladder. The default ladder starts at 0.1 up to 63 and stops at 10
    ''' above 1260.
    ''' </summary>
    Private Function roundMassFlowGrams(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim ret As Double
		
		ret = 0#
		If RoundingMethod = 1 Then 
			' < ARI group1
			If Value <= 75 Then
				ret = 0.1
			ElseIf Value <= 150 Then 
				ret = 0.5
			ElseIf Value <= 1000 Then 
				ret = 1#
			ElseIf Value <= 2000 Then 
				ret = 5#
			ElseIf Value <= 10000 Then 
				ret = 10#
			ElseIf Value <= 20000 Then 
				ret = 50#
			ElseIf Value <= 100000 Then 
				ret = 100#
			ElseIf Value <= 200000 Then 
				ret = 500#
			Else
				ret = 1000#
			End If
		Else
			If Value <= 63 Then
				ret = 0.1
			ElseIf Value <= 125 Then 
				ret = 0.5
			ElseIf Value <= 630 Then 
				ret = 1#
			ElseIf Value <= 1260 Then 
				ret = 5#
			Else
				ret = 10#
			End If
		End If
		
		roundMassFlowGrams = ret
		
    End Function
    ''' <summary>
    ''' The default ladder starts at 0.5 rather than 0.1 and reaches a step of 50 above 4530.
    ''' </summary>
    Private Function roundMassFlowKg(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim ret As Double
		
		ret = 0#
		If RoundingMethod = 1 Then 
			' < ARI group1
			If Value <= 75 Then
				ret = 0.1
			ElseIf Value <= 150 Then 
				ret = 0.5
			ElseIf Value <= 1000 Then 
				ret = 1#
			ElseIf Value <= 2000 Then 
				ret = 5#
			ElseIf Value <= 10000 Then 
				ret = 10#
			ElseIf Value <= 20000 Then 
				ret = 50#
			ElseIf Value <= 100000 Then 
				ret = 100#
			ElseIf Value <= 200000 Then 
				ret = 500#
			Else
				ret = 1000#
			End If
		Else
			If Value <= 230 Then
				ret = 0.5
			ElseIf Value <= 450 Then 
				ret = 1#
			ElseIf Value <= 2270 Then 
				ret = 5#
			ElseIf Value <= 4530 Then 
				ret = 10#
			Else
				ret = 50#
			End If
		End If
		
		roundMassFlowKg = ret
		
    End Function
    ''' <summary>
    ''' The default ladder runs 1, 5, 10, 50 and 100, with changes at 500, 1000, 5000 and 10000.
    ''' </summary>
    Private Function roundMassFlowLbs(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim ret As Double
		
		ret = 0#
		If RoundingMethod = 1 Then 
			' < ARI group1
			If Value <= 75 Then
				ret = 0.1
			ElseIf Value <= 150 Then 
				ret = 0.5
			ElseIf Value <= 1000 Then 
				ret = 1#
			ElseIf Value <= 2000 Then 
				ret = 5#
			ElseIf Value <= 10000 Then 
				ret = 10#
			ElseIf Value <= 20000 Then 
				ret = 50#
			ElseIf Value <= 100000 Then 
				ret = 100#
			ElseIf Value <= 200000 Then 
				ret = 500#
			Else
				ret = 1000#
			End If
		Else
			If Value <= 500 Then
				ret = 1#
			ElseIf Value <= 1000 Then 
				ret = 5#
			ElseIf Value <= 5000 Then 
				ret = 10#
			ElseIf Value <= 10000 Then 
				ret = 50#
			Else
				ret = 100#
			End If
		End If
		
		roundMassFlowLbs = ret
		
    End Function
    ''' <summary>
    ''' Example with the default ladder: Value 7234 falls in the band up to 10000, so the step is 50
    ''' and myRound returns 7250.
    ''' </summary>
    Private Function roundPowerWatts(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double
        Dim ret As Double
		
		ret = 0#
		If RoundingMethod = 1 Then 
			' < ARI group1
			If Value <= 75 Then
				ret = 0.1
			ElseIf Value <= 150 Then 
				ret = 0.5
			ElseIf Value <= 1000 Then 
				ret = 1#
			ElseIf Value <= 2000 Then 
				ret = 5#
			ElseIf Value <= 10000 Then 
				ret = 10#
			ElseIf Value <= 20000 Then 
				ret = 50#
			ElseIf Value <= 100000 Then 
				ret = 100#
			ElseIf Value <= 200000 Then 
				ret = 500#
			Else
				ret = 1000#
			End If
		Else
			If Value <= 1000 Then
				ret = 1#
			ElseIf Value <= 5000 Then 
				ret = 10#
			ElseIf Value <= 10000 Then 
				ret = 50#
			Else
				ret = 100#
			End If
		End If
		
		roundPowerWatts = ret
		
    End Function
    ''' <summary>
    ''' Fixed step of 0.1 whatever Value is. myRound keeps one decimal for it.
    ''' </summary>
    Private Function roundTempCelsius(ByVal Value As Double) As Double
        roundTempCelsius = 0.1
    End Function
    ''' <summary>
    ''' Fixed step of 1. myRound keeps no decimals, so temperatures come out as whole numbers.
    ''' </summary>
    Private Function roundTempFahrenheit(ByVal Value As Double) As Double
        roundTempFahrenheit = 1.0#
    End Function
    ''' <summary>
    ''' Uses the same 0.05 and 0.1 steps as roundEfficiency. myRound keeps two decimals for method 1
    ''' and one otherwise.
    ''' </summary>
    Private Function roundCurrent(ByVal Value As Double, Optional ByVal RoundingMethod As Integer = 0) As Double

        If RoundingMethod = 1 Then
            roundCurrent = 0.05
        Else
            roundCurrent = 0.1
        End If

    End Function
    ''' <summary>
    ''' Returns TestedVoltage divided by a reference voltage for the code. Example: 208 with "TWK
    ''' 208/230-3-60" gives 208/230 ≈ 0.904. Freq, Phase and ProdType matter only when the code
    ''' falls through to the lookup branch.
    ''' </summary>
    Public Function DetermineAmpFactor_(ByVal TestedVoltage As Long, ByVal Freq As Long, ByVal UseVoltCode As String, ByVal Phase As Integer, ByVal ProdType As String) As Double
        Dim TmpVolts As String
        Dim tmpVolt As String
        Dim PrimType As Long 'indicates the type of transformer the motor is run on
        Dim VoltageStr As String
        Dim Volt1 As Long
        Dim Volt2 As Long
        Dim Volt3 As Long
        Dim DesignLine As Long
        Dim CutVoltageType As String
        Dim fTemp As Single
        Dim clsCalc As PerfdllNet.clsCalc_Ratingvalues
        Dim tmpVLN As String

        ' Only the first three characters of the code are inspected. A third character of K, N, 8
        ' or L selects the fixed table below, where a code it does not list leaves the amps
        ' unscaled. Any other code goes through the voltage lookup.
        CutVoltageType = Microsoft.VisualBasic.Left(UseVoltCode, 3)
        If Microsoft.VisualBasic.Right(CutVoltageType, 1) = "K" Or Microsoft.VisualBasic.Right(CutVoltageType, 1) = "N" Or Microsoft.VisualBasic.Right(CutVoltageType, 1) = "8" Or Microsoft.VisualBasic.Right(CutVoltageType, 1) = "L" Then
                '208/230-3-60
                Select Case UseVoltCode
                    ' Matches the whole UseVoltCode exactly, including the run of internal spaces.
                    ' A code that differs only in spacing falls to Case Else and gets 1.
                    Case "TWK    208/230-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 230
                    Case "TWK    460-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 460
                    Case "TSK    208/230-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 230
                    Case "TSK    460-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 460
                        '230/400-3-50'405
                    Case "TWK    200-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 200
                    Case "TWK    400-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 400
                    Case "TSK    200-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 200
                    Case "TSK    400-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 400
                        'end of 230/400-3-50'
                    Case "TSK    380/400-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 400
                        'end of 208/230-3-60
                    Case "TSN    230-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 230
                    Case "TSN    460-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 460
                    Case "TSK    380/400-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 400
                        '200/230-3-50
                    Case "TSN    200-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 200
                    Case "TSN    400-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 400
                        'end of 200/230-3-50
                        'ES8    200/220-3-60
                    Case "ES8    200/220-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 200
                    Case "ES8    380-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 380
                        '200-3-50
                    Case "ES8    200-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 200
                        'end of 200-3-50
                        '346-3-50
                    Case "ES8    346-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 346
                        'end of 346-3-50
                        'end of ES8    200/220-3-60
                        'EW8    200/220-3-60
                    Case "EW8    200/220-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 200
                    Case "EW8    380-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 380
                        '200-3-50
                    Case "EW8    200-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 200
                        'end of 200-3-50
                        '346-3-50
                    Case "EW8    346-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 346
                        'end of 346-3-50
                        'end of EW8    200/220-3-60
                    Case "ESL    380/420-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 380
                        'ESL
                    Case "ESL    210/240-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 220
                        'VIL
                    Case "VIL    380/420-3-50"
                        ' Always returns 1 for this code, whatever TestedVoltage is.
                        DetermineAmpFactor_ = 1

                    ' This entry has three internal spaces, and the one further down has four.
                    ' Both spellings therefore divide by 220.
                    Case "EWL   220/240-3-50" 'Primary code used for both 50 Hz and 60 Hz 230 single phase
                        DetermineAmpFactor_ = TestedVoltage / 220

                    Case "EWL    380/420-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 380
                    Case "EWL    220/240-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 220
                    Case "EWL    380-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 380
                    Case "EWL    380-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 380
                    Case "EWL    460-3-60"
                        DetermineAmpFactor_ = TestedVoltage / 460
                    Case "EWL    460-1-60"
                        DetermineAmpFactor_ = TestedVoltage / 460
                    Case "EWL    460-3-50"
                        DetermineAmpFactor_ = TestedVoltage / 460
                    Case "EWL    460-1-50"
                        DetermineAmpFactor_ = TestedVoltage / 460
                    Case Else
                        DetermineAmpFactor_ = 1
                End Select
        Else
                ' Gets voltage text for the three-character code, frequency and phase. An empty
                ' result sends the code to the direct parse below.
                tmpVolt = objclsTemplates.DetermineVoltageValue_(CutVoltageType, CStr(Freq), CStr(Phase), ProdType)
                If Len(tmpVolt) = 0 Then
                    'get the first part of the voltage code
                    'get the volt code ready for the ActiveX object'
                    Try
                        ' Takes the text before the first "-" and then its last three characters.
                        ' Example: "XYZ    460-3-60" yields "460", so 440 gives 440/460 ≈ 0.957.
                        ' If those characters do not convert to a number, the catch returns 0.
                        tmpVLN = UseVoltCode.Split("-").GetValue(0)
                        tmpVLN = Microsoft.VisualBasic.Right(tmpVLN, 3)
                        DetermineAmpFactor_ = TestedVoltage / CDbl(tmpVLN)
                    Catch ex As Exception
                        DetermineAmpFactor_ = 0
                    End Try
                Else
                    ' checking temporary string
                    For fTemp = 1 To Len(tmpVolt)
                        If Mid(tmpVolt, fTemp, 1) = "-" Then
                            TmpVolts = TmpVolts & ","
                        Else
                            TmpVolts = TmpVolts & Trim(Mid(tmpVolt, fTemp, 1))
                        End If
                    Next fTemp
                    tmpVolt = TmpVolts

                    Volt1 = 0
                    Volt2 = 0
                    Volt3 = 0
                    DesignLine = 0
                    '
                    '  extract the three voltages for comparison
                    '
                    While Len(Trim(tmpVolt)) > 0
                        VoltageStr = CutFirstWord(tmpVolt, tmpVolt)
                        Select Case VoltageStr
                            Case "60", "50"
                                DesignLine = VoltageStr
                            Case "1", "3"
                                PrimType = VoltageStr
                            Case Else  'WE HOPE IT IS ONE OF THE VOLTAGES
                                ' Voltages are only collected until a frequency token is seen.
                                ' Each new voltage pushes the earlier ones down, so "208/230,3,60"
                                ' ends with Volt1 = 230, Volt2 = 208 and Volt3 = 0. A fourth
                                ' voltage would drop the first one. Val reads only the leading
                                ' digits of a token.
                                If Val(VoltageStr) > 0 And DesignLine = 0 Then
                                    If Volt1 = 0 Then
                                        Volt1 = Val(VoltageStr)
                                    ElseIf Volt2 = 0 Then
                                        Volt2 = Volt1
                                        Volt1 = Val(VoltageStr)
                                    Else
                                        Volt3 = Volt2
                                        Volt2 = Volt1
                                        Volt1 = Val(VoltageStr)
                                    End If
                                End If
                        End Select
                    End While

                    clsCalc = New clsCalc_Ratingvalues
                    ' With no voltage found, the factor is 1. Otherwise the voltages are passed in
                    ' the order they were read (Volt3, Volt2, Volt1), which gives 0, 208, 230 in
                    ' the example, together with the frequency and TestedVoltage.
                    If (Volt1 + Volt2 + Volt3) = 0 Then
                        DetermineAmpFactor_ = 1
                    Else
                        'Call the .dll
                        DetermineAmpFactor_ = clsCalc.DetermineAmpFactor(Volt3, Volt2, Volt1, DesignLine, TestedVoltage)

                    End If
                End If
        End If


    End Function
    ''' <summary>
    ''' Does linear interpolation, or extrapolation, along the line through (x1, y1) and (x2, y2).
    ''' Example: (0, 10) and (10, 20) at x = 5 give 15. Because the arithmetic is Single, equal x1
    ''' and x2 give an infinite or NaN result rather than an exception.
    ''' </summary>
    Public Shared Function yfromeq(ByVal x As Single, ByVal y1 As Single, ByVal y2 As Single, ByVal x1 As Single, ByVal x2 As Single) As Single
        yfromeq = (y2 - y1) / ((x2) - (x1)) * (x - x1) + y1
    End Function
    Private Function CutFirstWord(ByRef s As String, ByRef Remainder As String) As String
        '.................................................................
        '
        '  Procedure returns the first word from string s
        '  and returns the remainder in the string pointed by ByVal Remainder parameter
        '  If s contains only one word without spaces the remainder is an empty string
        '
        Dim s_Renamed As String
        Dim i As Integer
        ' cut all the spaces from the left'
        s_Renamed = Trim(s)
        ' get the first space from the left'
        ' while we compare strings only, use binary!!!'
        i = InStr(s_Renamed, "/")
        ' Separators are tried in priority order, not by position. A "/" anywhere wins over an
        ' earlier ",", space or tab. Example: "230,3/60" splits at "/" into "230,3" and "60".
        If i = 0 Then i = InStr(s_Renamed, "\")
        If i = 0 Then i = InStr(s_Renamed, ",")
        If i = 0 Then i = InStr(s_Renamed, " ")
        If i = 0 Then i = InStr(s_Renamed, Chr(9)) ' check for Tabs as well'

        ' With no separator left, the whole trimmed text is the last token. Setting Remainder to
        ' "" is what ends the loop in DetermineAmpFactor_.
        If i = 0 Then
            CutFirstWord = s_Renamed
            Remainder = ""
        Else
            CutFirstWord = Left(s_Renamed, i - 1)
            Remainder = Trim(Mid(s_Renamed, i + 1))
        End If

        ' A token starting with a double quote loses its first and last characters, so a quoted
        ' value comes back without its quotes.
        If Left(CutFirstWord, 1) = """" Then CutFirstWord = Mid(CutFirstWord, 2, Len(CutFirstWord) - 2)

    End Function

End Class
