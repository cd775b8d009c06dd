' Computes a CO2 (R744) compressor rating from polynomial coefficient lists and returns it as a
' pipe-delimited string whose first field is a status code. PerfVals_CO2_ first tests the point
' against the envelope. It derives the discharge pressure, converts metric inputs to °F and
' evaluates power, current and mass flow at evaporating temperature and discharge pressure. It
' then applies refrigerant properties to get capacity, EER, isentropic efficiency and heat
' rejection. flowcf is a separate volumetric-flow correction, solved iteratively between
' return-gas and ambient temperatures about a 25 °C reference.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Math

Partial Public Class clsCalculations
	
#Region "PerfVals_CO2_"
    '=====================================================================
    '  Routine : PerfVals_CO2_
    '  Purpose : calc perf values for CO2
    '
    ' ======================================================================
    Function PerfVals_CO2_(ByVal TestedVolts As String, ByVal Freq As Integer, ByVal UseVoltCode As String, ByVal phase As Integer, ByVal ProdType As String, ByVal dblRG_File As Double, ByVal dblSH_File As Double, ByVal ConstSH As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblSHTemp As Double, ByVal dblRGTemp As Double, ByVal dblSubcooling As Double, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal dblEvapSH As Double, ByVal strEnvString As String, ByVal RestrictEnvString As String, ByVal IsTranscritical As Boolean, ByVal dblDischargePress As Double, ByVal IsMetric As Boolean, ByVal strCapUnit As String, ByVal strMFUnit As String, Optional ByVal IsAuto As Boolean = False, Optional ByVal IsFromFullMatrix As Boolean = False)

		Dim EvapPressure As Double
		Dim SuctionTemp As Double
		Dim Enthalpy_Suction As Double
		Dim EnthalpySL_Cond As Double
		Dim ampfactor As Double

		Dim volflow As Double
		Dim PDew As Double
		Dim PsuctZ As Double
		Dim SatEntropy_RG As Double
		Dim Enthalpy_Disch As Double
		Dim Wc As Double
		Dim EERact As Double
		Dim Cap As Double
		Dim CapES As Double
		Dim CapESR As Double
		Dim TotalHeatRej As Double
		Dim WhES As Double
		Dim evap_ENTHALPY_V As Double
		Dim Vapor_Vol_L_RG As Double
		Dim Vapor_Vol_L_SH As Double
		Dim temp_arr() As String
        Dim y As Integer
        Dim x As Integer
        Dim z As Integer
		
		Try
			Dim dblPerfEnvelopeLimit As Double

            ' The envelope test runs on the caller's temperatures before any metric conversion.
            ' The limit is the dew pressure at the evaporating temperature, reported in psi or,
            ' for metric, in bar to one decimal.
            If objclsTemplates.outsideEnv_(dblEvapTemp, dblCondTemp, 0, strEnvString) = 1 Then
                dblPerfEnvelopeLimit = objclsRefrigProps.P_Dew("744", dblEvapTemp)
                If IsMetric = True Then
                    dblEvapTemp = objclsRefrigProps.Cnvrt(dblEvapTemp, "CtoF")
                    dblPerfEnvelopeLimit = objclsRefrigProps.P_Dew("744", dblEvapTemp)
                    dblPerfEnvelopeLimit = Format(Math.Round(objclsRefrigProps.Cnvrt(dblPerfEnvelopeLimit, "PSItoBAR"), 1), "###.0")
                End If
                PerfVals_CO2_ = "|2|0|0|0|0|0|0| " & Math.Round(dblPerfEnvelopeLimit, 1) & "|0|0|"
            Else
                Dim EnvLength As Integer
                ' A restricting envelope of "" or "|" is treated as absent, so the status stays 1.
                If RestrictEnvString = "|" Or RestrictEnvString = "" Then
                    EnvLength = 0
				Else
					EnvLength = 1
				End If
				
				Dim ExceedLimitTest As Boolean
				Dim ChkTranscritical As Boolean
				ExceedLimitTest = False
				Dim Temp_Str As String
				
				If EnvLength = 1 Then
					If objclsTemplates.outsideEnv_(dblEvapTemp, dblCondTemp, EnvLength, RestrictEnvString) = 0 Then
						ExceedLimitTest = True
                        Temp_Str = "|3|"
                    Else
						Temp_Str = "|1|"
					End If
				Else
					Temp_Str = "|1|"
				End If

                ChkTranscritical = CBool(IsFromFullMatrix)
                ' For full-matrix calls, the discharge pressure comes from condensing-temperature
                ' bands. A temperature between bands leaves the passed value unchanged.
                If ChkTranscritical = True Then
                    If IsMetric = True Then
                        ' Select Case takes the first matching case. So any metric temperature
                        ' from 3 to 30 takes the computed dew pressure, and the fixed values apply
                        ' above that.
                        Select Case dblCondTemp
                            Case 3 To 30
                                dblDischargePress = objclsRefrigProps.P_Dew("744", objclsRefrigProps.Cnvrt(dblCondTemp, "CtoF"))
                            Case 3 To 7
                                dblDischargePress = 592
                            Case 9 To 11
                                dblDischargePress = 653
                            Case 13 To 16
                                dblDischargePress = 738
                            Case 18.8 To 21.1
                                dblDischargePress = 831
                            Case 23.8 To 26.1
                                dblDischargePress = 933
                            Case 28.8 To 31.1
                                dblDischargePress = 1088
                            Case 33 To 36.1
                                dblDischargePress = 1305
                            Case 38
                                dblDischargePress = 1305
                            Case 38.8 To 41.1
                                dblDischargePress = 1450
                            Case 43.3 To 46.1
                                dblDischargePress = 1668
                            Case 48.8 To 51.6
                                dblDischargePress = 1741
                        End Select
                    Else
                        Select Case dblCondTemp
                            Case 38 To 44
                                dblDischargePress = 592
                            Case 48 To 52
                                dblDischargePress = 653
                            Case 56 To 62
                                dblDischargePress = 738
                            Case 66 To 70
                                dblDischargePress = 831
                            Case 75 To 79
                                dblDischargePress = 933
                            Case 84 To 88
                                dblDischargePress = 1088
                            Case 93 To 97
                                dblDischargePress = 1305
                            Case 98 To 101
                                dblDischargePress = 1378
                            Case 102 To 106
                                dblDischargePress = 1450
                            Case 110 To 115
                                dblDischargePress = 1668
                            Case 120 To 125
                                dblDischargePress = 1741
                        End Select
                    End If
                End If

                ' Absolute temperatures are converted with Cnvrt, but superheat, subcooling and
                ' evaporator superheat are differences, so they are only scaled by 9/5. For
                ' example, 10 K becomes 18 °F.
                If IsMetric = True Then
                    'This does not cause a problem with outsideenvelopimperial, as this is converted only after that check.
                    dblEvapTemp = objclsRefrigProps.Cnvrt(dblEvapTemp, "CtoF")
                    dblCondTemp = objclsRefrigProps.Cnvrt(dblCondTemp, "CtoF")
                    dblSHTemp = dblSHTemp * 9 / 5
                    dblRGTemp = objclsRefrigProps.Cnvrt(dblRGTemp, "CtoF")
                    dblSubcooling = dblSubcooling * 9 / 5
                    dblEvapSH = dblEvapSH * 9 / 5
                End If

                ' Runs after the conversion, so the 85 °F threshold also applies to metric input
                ' (about 29.4 °C).
                If IsFromFullMatrix = True Then
                    If dblCondTemp >= 85 Then
                        IsTranscritical = True
                    End If
                End If

                Dim Amperage As Double
                Dim wwList(9) As Double
                Dim aaList(9) As Double
                Dim mmList(9) As Double
                ' Each coefficient string is expected as "|c0|c1|...|". Splitting gives empty
                ' first and last elements, which the loops skip. For example, "|1|2|3|" yields
                ' five parts and fills list slots 0 to 2.
                temp_arr = ww.Split("|"c)
                temp_arr = ww.Split("|"c)
                For x = 1 To temp_arr.Length - 2
                    wwList(x - 1) = temp_arr(x)
                Next

                temp_arr = aa.Split("|"c)
                For y = 1 To temp_arr.Length - 2
                    aaList(y - 1) = temp_arr(y)
                Next

                temp_arr = mm.Split("|"c)
                For z = 1 To temp_arr.Length - 2
                    mmList(z - 1) = temp_arr(z)
                Next

                ' The polynomials are evaluated at the evaporating temperature in °F, passed in
                ' the EvapPressure variable, together with the discharge pressure.
                EvapPressure = dblEvapTemp
                If IsTranscritical = False Then
                    dblDischargePress = objclsRefrigProps.P_Dew("744", dblCondTemp)
                Else
                    dblDischargePress = dblDischargePress 'This was done in auto or manual prior to call to PerfVals_CO_. 
                End If

                ' SuctionTemp is the rating-condition suction temperature. It is either
                ' evaporating temperature plus the file superheat or the file return-gas
                ' temperature, and it is used only for the density correction below.
                If (UCase(ConstSH) = "Y") Or (UCase(ConstSH) = "YES") Then
                    SuctionTemp = dblEvapTemp + dblSH_File
                Else
                    SuctionTemp = dblRG_File
                End If

                Wc = Calc10(EvapPressure, dblDischargePress, wwList)  'Input Watts (Compressor)
                Amperage = Calc10(EvapPressure, dblDischargePress, aaList)
                ' The polynomial current is scaled by a factor for the tested voltage, frequency
                ' and phase. TestedVolts must convert to a number, or the Catch swallows the
                ' error.
                ampfactor = DetermineAmpFactor_(CType(TestedVolts, Long), Freq, UseVoltCode, phase, ProdType)
                Amperage = Amperage * ampfactor
                volflow = Calc10(EvapPressure, dblDischargePress, mmList)
                PDew = objclsRefrigProps.P_Dew("744", dblEvapTemp)

                ' Transcritical points take the gas-cooler outlet vapour enthalpy at the discharge
                ' pressure. Subcritical points take the liquid enthalpy at condensing temperature
                ' minus subcooling.
                If IsTranscritical = True Then
                    Enthalpy_Disch = objclsRefrigProps.Enthalpy_V("744", dblCondTemp, dblDischargePress)
                Else
                    Enthalpy_Disch = objclsRefrigProps.Enthalpy_L("744", dblCondTemp - dblSubcooling)
                End If
                Enthalpy_Suction = objclsRefrigProps.Enthalpy_V("744", dblRGTemp, PDew)

                Vapor_Vol_L_SH = objclsRefrigProps.Vapor_Vol("R744", SuctionTemp, PDew)
                Vapor_Vol_L_RG = objclsRefrigProps.Vapor_Vol("R744", dblRGTemp, PDew)
                ' Rescales the mass flow from the rating suction temperature to the actual
                ' return-gas temperature by the ratio of specific volumes.
                volflow = volflow * Vapor_Vol_L_SH / Vapor_Vol_L_RG

                ' Capacity in BTU/h is mass flow times the enthalpy rise from the condenser or
                ' gas-cooler outlet to the suction, and EER is that divided by compressor watts.
                Cap = volflow * (Enthalpy_Suction - Enthalpy_Disch)
                EERact = Cap / Wc
                SatEntropy_RG = objclsRefrigProps.Entropy_V("744", dblRGTemp, PDew)
                ' PsuctZ is the enthalpy after isentropic compression to discharge pressure from
                ' the suction entropy. Dividing by 3.413 converts BTU/h to W. For example, 3413
                ' BTU/h of ideal work against 1250 W input gives CapES = 80 (percent).
                PsuctZ = objclsRefrigProps.E_ps(dblDischargePress, SatEntropy_RG, "744")
                WhES = volflow * (PsuctZ - Enthalpy_Suction) / 3.413
                CapES = WhES / Wc * 100
                TotalHeatRej = Cap + Wc * 3.413
                ' When the evaporator superheat equals the rating superheat, the rated capacity is
                ' reused. Otherwise capacity is recomputed with the evaporator-outlet enthalpy
                ' and, for subcritical points, saturated liquid without subcooling.
                If dblEvapSH = dblSHTemp Then
                    CapESR = Cap
                Else
                    If IsTranscritical = True Then
                        EnthalpySL_Cond = Enthalpy_Disch
                    Else
                        EnthalpySL_Cond = objclsRefrigProps.Enthalpy_L("744", dblCondTemp)
                    End If
                    evap_ENTHALPY_V = objclsRefrigProps.Enthalpy_V("744", dblEvapTemp + dblEvapSH, PDew)
                    CapESR = volflow * (evap_ENTHALPY_V - EnthalpySL_Cond)
                End If 'dblEvapSH = dblSHTemp Then

                If IsMetric = True Then
                    ' Capacity units other than watts or kcal/hr leave Cap and CapESR in BTU/h.
                    ' Likewise, other mass-flow units below leave volflow unconverted.
                    Select Case strCapUnit.ToLower
                        Case "watts"
                            Cap = myRound(objclsRefrigProps.Cnvrt(Cap, "BTUHtoW"), 3, 1) 'changed round's numdigit to 3, was 1
                            CapESR = myRound(objclsRefrigProps.Cnvrt(CapESR, "BTUHtoW"), 3, 1)  'changed round's numdigit to 3, was 1
                        Case "kcal/hr"
                            Cap = myRound(objclsRefrigProps.Cnvrt(Cap, "BTUHtokCalh"), 2, 1) 'changed round's numdigit to 2, was 1
                            CapESR = myRound(objclsRefrigProps.Cnvrt(CapESR, "BTUHtokCalh"), 2, 1)  'changed round's numdigit to 2, was 1
                    End Select
                    Wc = myRound(Wc, 9, 1)  'changed round's numdigit to 9, was 1
                    Amperage = myRound(Amperage, 12, 1)  'changed round's numdigit to 12, was 1

                    Select Case strMFUnit.ToLower
                        Case "g/s"
                            volflow = myRound(objclsRefrigProps.Cnvrt(volflow, "LBHtoGS"), 6, 1)
                        Case "kg/hr"
                            volflow = myRound(objclsRefrigProps.Cnvrt(volflow, "LBStoKGH"), 7, 1)
                    End Select

                    EERact = myRound(objclsRefrigProps.Cnvrt(EERact, "EERtoCOP"), 4, 1)
                    CapES = Math.Round(CapES, 1)
                    ' PDew is rounded to one decimal in bar and the discharge pressure to whole
                    ' bar before they are placed in the string. TotalHeatRej is added as computed.
                    PDew = Format(Math.Round(objclsRefrigProps.Cnvrt(PDew, "PSItoBAR"), 1), "###.0")
                    dblDischargePress = Math.Round(objclsRefrigProps.Cnvrt(dblDischargePress, "PSItoBAR"), 0)
                    PerfVals_CO2_ = Temp_Str & Math.Round(Cap, 0) & "|" & Math.Round(Wc, 0) & "|" & Math.Round(Amperage, 1) & "|" & Math.Round(volflow, 0) & "|" & Math.Round(EERact, 2) & "|" & Math.Round(CapES, 2) & "|" & Math.Round(PDew, 1) & "|" & Math.Round(dblDischargePress, 1) & "|" & Math.Round(CapESR, 0) & "|" & Math.Round(TotalHeatRej, 0) & "|"
                Else
                    Cap = myRound(Cap, 1, 1)
                    Wc = myRound(Wc, 1, 1)
                    Amperage = myRound(Amperage, 1, 1)
                    volflow = myRound(volflow, 1, 1)
                    EERact = myRound(EERact, 1, 1)
                    CapESR = myRound(CapESR, 1, 1)
                    PerfVals_CO2_ = Temp_Str & Math.Round(Cap, 0) & "|" & Math.Round(Wc, 0) & "|" & Math.Round(Amperage, 1) & "|" & Math.Round(volflow, 0) & "|" & Math.Round(EERact, 2) & "|" & Math.Round(CapES, 2) & "|" & Math.Round(PDew, 1) & "|" & Math.Round(dblDischargePress, 1) & "|" & Math.Round(CapESR, 0) & "|" & Math.Round(TotalHeatRej, 0) & "|"
                End If
            End If

        Catch ex As Exception
        End Try
	End Function
	''' <summary>
	''' Returns a flow ratio for the given return-gas and ambient temperatures, both in °F and
	''' converted to °C. For example, rgtemp 77 °F (25 °C), agtemp 95 °F (35 °C) and vol 1 skip the
	''' iteration and give DENO 1.00238, which lies within [1, 1.15], so the result is 1.00238.
	''' </summary>
	Public Function flowcf(ByVal ProdType As String, ByVal refr As String, ByVal rgtemp As Double, ByVal agtemp As Double, ByVal vol As Double) As Double
		
		rgtemp = objclsRefrigProps.Cnvrt(rgtemp, "FtoC")
		agtemp = objclsRefrigProps.Cnvrt(agtemp, "FtoC")
		
		Dim BETAD As Double
		Dim BETAS0 As Double
		Dim BETAS1 As Double
		Dim DENO As Double
		Dim DELD As Double
		Dim VOLRS As Double
		Dim VOLNEW As Double
		Dim SCALES As Double
		Dim SCALE1 As Double
		Dim SCALE2 As Double
		Dim TDVAR As Double
		Dim vo1, vo2 As Double
		
		Dim fl_sl As Double
		' The 1.2 factor scales BETAD linearly and DELD quadratically, and only for product types
		' D or S with 404A.
		If ProdType = "D" Or ProdType = "S" Then
			If refr = "404A" Then
				fl_sl = 1.2
			Else
				fl_sl = 1
			End If
		Else
			fl_sl = 1
		End If
		BETAS1 = 0.015
		' Inputs above 1 are capped at 1, which also serves as the divisor in the final ratio.
		If vol > 1 Then vol = 1
		BETAS0 = 0.0186
		BETAD = -0.03673 * fl_sl
		DELD = 0.018368 * fl_sl * fl_sl
		VOLNEW = vol
		' At exactly 25 °C, TDVAR is 0 and the cubic reduces to VOLRS = vol, so the solve is
		' skipped.
		If rgtemp <> 25 Then
			TDVAR = rgtemp - 25
			VOLRS = 0
			' Newton's method solves VOLRS·(1+T·BETAS0) + VOLRS²·T·BETAD + VOLRS³·T·DELD = vol for
			' VOLRS, where T = rgtemp − 25. It stops when successive estimates differ by 0.0001 or
			' less.
			Do While Abs(VOLNEW - VOLRS) > 0.0001
				VOLRS = VOLNEW
				vo1 = VOLRS * VOLRS
				vo2 = VOLRS * vo1
				VOLNEW = VOLRS - (VOLRS * (1 + TDVAR * BETAS0) + vo1 * TDVAR * BETAD + vo2 * TDVAR * DELD - vol) / (1 + TDVAR * BETAS0 + 2 * VOLRS * TDVAR * BETAD + 3 * vo1 * TDVAR * DELD)
			Loop
			
			' The solution is clamped between vol and vol/(1+T·BETAS1), whichever order those two
			' bounds fall in.
			SCALES = vol / (1 + TDVAR * BETAS1)
			SCALE1 = vol
			SCALE2 = vol
			If SCALES >= SCALE1 Then
				SCALE1 = SCALES
			Else
				SCALE2 = SCALES
			End If
			If VOLNEW >= SCALE1 Then
				VOLNEW = SCALE1
			ElseIf VOLNEW <= SCALE2 Then  
				VOLNEW = SCALE2
			End If
		End If
		VOLRS = VOLNEW
		vo1 = VOLRS * VOLRS
		TDVAR = agtemp - 25
		' DENO evaluates the same polynomial at the ambient temperature with the solved volume,
		' divided through by VOLRS. It is clamped between 1 and 1+T·BETAS1.
		DENO = 1 + TDVAR * BETAS0 + VOLRS * TDVAR * BETAD + vo1 * TDVAR * DELD
		SCALES = 1 + TDVAR * BETAS1
		SCALE1 = 1
		SCALE2 = 1
		If SCALES >= SCALE1 Then
			SCALE1 = SCALES
		Else
			SCALE2 = SCALES
		End If		
		If DENO >= SCALE1 Then
			DENO = SCALE1
		ElseIf DENO <= SCALE2 Then  
			DENO = SCALE2
		End If		
		flowcf = DENO * VOLRS / vol
	End Function
#End Region
End Class
