' Computes refrigeration-cycle performance from refrigerant property lookups on objclsRefrigProps.
' Capacity and mass flow measured at file superheat and subcooling are re-based to requested
' conditions, either holding volumetric flow constant or through the flowcf factor when a CFH
' value is given. For 407C, temperatures or pressures can first be shifted to glide mid-points.
' The remaining routines find a liquid-enthalpy temperature by bisection, least-squares fit a
' ten-term cubic in evaporating and condensing temperature, and form an isentropic efficiency
' ratio.
Option Strict Off
Option Explicit On
Partial Public Class clsCalculations
	
	''' <summary>
	''' Returns "Capacity|mass flow|TRE" as one pipe-delimited string. Mass flow is derived from the
	''' supplied capacity and the file-condition enthalpy difference, then multiplied by the
	''' requested-condition enthalpy difference.
	''' </summary>
	Public Function CalcPerf_NonRated_NonEVI(ByVal Te As Double, ByVal Tc As Double, ByVal Capacity As Double, ByVal refr As String, ByVal SH As Double, ByVal SC As Double, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal UsefulSH As Double) As String
		' This function calcs perf for a product which could not be tested.
		Dim iSCFM, Hout, mydens_wo, mydens, icap2, fAdj, FlowCFH, CFH_SCFM As Double
		Dim Pbubble_at_Tc, Pdew_at_Tc, Tbubble_at_Tc, Tmid_at_Tc, Pmid_at_Tc, Tbubble_at_Te As Double
		Dim Tdew_at_Te, Tmid_at_Te, Pmid_at_Te, MidH, LiquidLineT, myT_Dew_at_Te, HL, myHL, myHV As Double
		Dim myP_Dew_at_Tc, myP_Dew_at_Te, myT_Bubble_at_Tc As Double
		Dim Old_Te, Old_Tc As Double
		Dim TwithoutSH, TwithSH2, H3, NewH1, NewH2, VolwoSH, VolwSH As Double
		Dim TRE_per_K5_kwInput As Integer
		Try
			TwithSH2 = Te + SH
			' Only when ConstSH is "Y" or "YES" (any case) does the file superheat set the
			' reference suction temperature; otherwise TwithoutSH keeps its default of 0 for the
			' property calls below.
			If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then TwithoutSH = Te + SH_File
			myP_Dew_at_Tc = objclsRefrigProps.P_Dew(refr, Tc)
			myP_Dew_at_Te = objclsRefrigProps.P_Dew(refr, Te)
			If ConvMid_Dew = True Then
				Pdew_at_Tc = objclsRefrigProps.P_Dew(refr, Tc)
				Pbubble_at_Tc = objclsRefrigProps.P_Bubble(refr, Tc)
				Pmid_at_Tc = (Pdew_at_Tc + Pbubble_at_Tc) / 2
				Pmid_at_Te = objclsRefrigProps.P_Dew(refr, Te)
				Tbubble_at_Tc = objclsRefrigProps.T_Bubble(refr, Pdew_at_Tc)
				Tmid_at_Tc = (Tbubble_at_Tc + Tc) / 2
				LiquidLineT = Tbubble_at_Tc - SC
				HL = objclsRefrigProps.Enthalpy_L(refr, LiquidLineT)
				Tbubble_at_Te = objclsRefrigProps.T_Bubble(refr, Pmid_at_Te)
				Tdew_at_Te = objclsRefrigProps.T_Dew(refr, Pmid_at_Te)
				myHL = objclsRefrigProps.Enthalpy_L(refr, Tbubble_at_Te)
				myHV = objclsRefrigProps.Enthalpy_V(refr, Tdew_at_Te, Pmid_at_Te)
				' Interpolates a temperature inside the glide using the liquid enthalpy's fraction
				' of the way from saturated liquid to saturated vapour. Example: HL=100, myHL=90,
				' myHV=190 gives 0.1; with bubble -5 and dew 0 the result is -4.5, and MidH
				' averages it with the dew point to give -2.25.
				Tmid_at_Te = ((HL - myHL) / (myHV - myHL)) * (Tdew_at_Te - Tbubble_at_Te) + Tbubble_at_Te
				MidH = (Tmid_at_Te + Tdew_at_Te) / 2
				Old_Te = Te
				Old_Tc = Tc
				' Te and Tc are replaced by mid-point values only for 407C when MidDewFlag is not
				' "D"; every other case keeps the caller's values.
				If refr = "407C" Then
					If MidDewFlag = "D" Then
						'Do nothing as 407C re-defined
					Else
						Te = MidH
						Tc = Tmid_at_Tc
					End If
				End If
			End If
			' For 407C, suction temperatures are measured from the dew temperature at Te's dew
			' pressure rather than from Te itself.
			If refr = "407C" Then
				'The temperatures at which 407C enthalpies are defined for SH and SC (liquid)
				'depend on the dew line.
				myT_Dew_at_Te = objclsRefrigProps.T_Dew(refr, myP_Dew_at_Te)
				TwithSH2 = myT_Dew_at_Te + SH
				If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then TwithoutSH = myT_Dew_at_Te + SH_File
				Tc = objclsRefrigProps.T_Bubble(refr, myP_Dew_at_Tc)
			End If
			myT_Bubble_at_Tc = objclsRefrigProps.T_Bubble(refr, myP_Dew_at_Tc)
			' LiquidLineT must take the file subcooling before myT_Bubble_at_Tc is reused for the
			' requested subcooling on the next line.
			LiquidLineT = myT_Bubble_at_Tc - SC_File
			myT_Bubble_at_Tc = myT_Bubble_at_Tc - SC
			NewH1 = objclsRefrigProps.Enthalpy_V(refr, TwithSH2, myP_Dew_at_Te)  'enthalpy OUT of refrig
			NewH2 = objclsRefrigProps.Enthalpy_V(refr, TwithoutSH, myP_Dew_at_Te)  'enthalpy OUT based on rated suction gas
			Hout = objclsRefrigProps.Enthalpy_L(refr, LiquidLineT)
			H3 = objclsRefrigProps.Enthalpy_L(refr, myT_Bubble_at_Tc)   'Actual Hin 
			' Enthalpy rise per unit mass at the requested conditions (mydens) and at the file
			' conditions (mydens_wo).
			mydens = NewH1 - H3
			mydens_wo = NewH2 - Hout
			VolwoSH = objclsRefrigProps.Vapor_Vol(refr, TwithoutSH, myP_Dew_at_Te)
			VolwSH = objclsRefrigProps.Vapor_Vol(refr, TwithSH2, myP_Dew_at_Te)
			' With no CFH, volumetric flow is held constant. Example: Capacity 10000 over
			' mydens_wo 100 gives 100; VolwoSH 1.0 / VolwSH 1.05 gives 95.24; times mydens 105
			' gives 10000.
			If CFH = 0 Then
				iSCFM = Capacity / mydens_wo
				iSCFM = iSCFM * VolwoSH / VolwSH
				icap2 = iSCFM * mydens
				Capacity = icap2
			Else
				' Volumetric suction flow at file conditions, then divided by CFH to get CFH_SCFM.
				FlowCFH = Capacity / mydens_wo * VolwoSH
				CFH_SCFM = FlowCFH / CFH 'In SCFM, aka CFH
				If CFH_SCFM <= 0 Then
					iSCFM = Capacity / mydens_wo
					iSCFM = iSCFM * VolwoSH / VolwSH
					icap2 = iSCFM * mydens
					Capacity = icap2
				End If
				' flowcf receives only the first character of ProdType here.
				fAdj = flowcf(Left(ProdType, 1), refr, TwithoutSH, TwithSH2, CFH_SCFM)
				'add heat gain to indoor flow here
				Capacity = CFH_SCFM * fAdj * mydens * CFH / VolwSH
				iSCFM = Capacity / mydens
			End If
			' Mass flow times the enthalpy rise from the actual liquid inlet to vapour at
			' Te+UsefulSH. Te may already be a 407C mid-point, and CInt rounds to an Integer, so
			' values outside Int32 range throw and fall into the Catch.
			TRE_per_K5_kwInput = CInt(iSCFM * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, myP_Dew_at_Te) - H3))
			CalcPerf_NonRated_NonEVI = CStr(Capacity) & "|" & CStr(iSCFM) & "|" & CStr(TRE_per_K5_kwInput)
		Catch ex As Exception
			GoTo lblErr
		End Try
		GoTo TheEnd
lblErr:
TheEnd:
	End Function
	
	''' <summary>
	''' Bisects over -100 to 160 for the temperature whose liquid enthalpy equals x. There is no As
	''' clause, so the result is returned as Object.
	''' </summary>
	Public Function FindSoln(ByVal refr As String, ByVal x As Double)
		' This function solves for a given temperature T given a value for enthalpy h
		Dim err As Double
		Dim xlow, xupp, prec, xmid, resultmid As Double

		Dim maxit As Integer

		Dim iter As Integer

		' set initial value
		xlow = -100
		' Without a sign change in this bracket, the product below stays positive, xlow keeps
		' rising, and the result tends toward 160.
		xupp = 160
		prec = 0.01
		maxit = 1000

		' initialize iteration count
		iter = 0

		' set iteration error to some value greater than the prec
		err = 1.1 * prec

		' begin iteration
		Do While err > prec And iter < maxit
			xmid = (xlow + xupp) / 2
			iter = iter + 1

			' calculate new err
			If xlow + xupp Then err = Math.Abs((xupp - xlow) / (xlow + xupp)) * 100

			' A negative product means Enthalpy_L - x changes sign between xlow and xmid, so the
			' root lies in the lower half.
			resultmid = (objclsRefrigProps.Enthalpy_L(refr, xlow) - x) * (objclsRefrigProps.Enthalpy_L(refr, xmid) - x)
			If resultmid = 0 Then         'If the trial point is a root,
				err = 0                 ' we respond by setting err to zero and terminating
			ElseIf resultmid < 0 Then
				xupp = xmid
			Else
				xlow = xmid
			End If
		Loop

		' The returned xmid comes from the last bracket tested, computed before that bracket was
		' narrowed.
		FindSoln = xmid

	End Function
	
	Public Sub Wait(ByRef Seconds As Single)
	End Sub
	
	
	'Note-This is called from the GUI (myproc...), not the DLL
	Public Function CalcCustCap_E(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByRef cc() As Double, ByRef ww() As Double, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As Double()
		'
		'this was extracted from calc summary, and tweaked to only calc
		'capacity and mass flow !
		'this DOES NOT include the mass flow and capacities obtained by
		'   altitude corrections !!!!!!!
		'---these are the table cap and mass flow
		'this does NOT convert temperatures to metric !!!!!!
		'
		Dim myCapacity, myCapacityCFLOW, myMassFlow, mP_Dew_at_Tc, mP_Dew_at_Te As Double
		Dim mdewP_Tc, mmidP_Tc, mbubP_Tc, myMidH, mdewP_Te, mbubP_Te, mmidP_Te As Double
		Dim mmidT_Te, mmidT_Tc, mbubT_at_Te, mdewT_at_Te, mTliq_at_Te, myHliq, myHL, myHV, mmidT As Double
		Dim myHout, myVCF, CFH_CFM, FlowCFH, SCFM As Double
		Dim Subfactor, TempDelta As Double
		Dim myHV_RG, mschanged, NewHin, Dens_wo_CFH, MassFlow_wCFH, mykwhr, mydens As Double
		Dim Tliq_at_Tc, myTliq_at_Tc As Single
		' Slots 1 to 3 hold rounded values and slots 4 to 6 unrounded ones: capacity (BTUH
		' conversions), ratio (EERtoCOP) and mass flow (mass-flow conversions). Slot 0 is never
		' set.
		Dim tmpArray(6) As Double
		Dim tmpTe, tmpTc As Double

		'REFRIGERANT PROPERTIES-------------------------------------
		If myrefr <> "704A" Then
			mP_Dew_at_Tc = objclsRefrigProps.P_Dew(myrefr, myTc)
			mP_Dew_at_Te = objclsRefrigProps.P_Dew(myrefr, myTe)
		End If
		' For 407C without mid conversion, condensing pressure becomes the dew/bubble average.
		' Despite their names, mdewT_at_Te holds a bubble temperature and mmidT_Te a dew
		' temperature.
		If myrefr = "407C" And Not (myConvMid_Dew = 1) Then
			mdewP_Tc = objclsRefrigProps.P_Dew(myrefr, myTc)
			mbubP_Tc = objclsRefrigProps.P_Bubble(myrefr, myTc)
			mmidP_Tc = (mdewP_Tc + mbubP_Tc) / 2
			mP_Dew_at_Tc = mmidP_Tc
			mdewP_Te = objclsRefrigProps.P_Dew(myrefr, myTe)
			mbubP_Te = objclsRefrigProps.P_Bubble(myrefr, myTe)
			mmidP_Te = (mdewP_Te + mbubP_Te) / 2
			mP_Dew_at_Te = mmidP_Te
			mbubT_at_Te = objclsRefrigProps.T_Bubble(myrefr, mdewP_Tc)
			mTliq_at_Te = mbubT_at_Te - mySC
			myHliq = objclsRefrigProps.Enthalpy_L(myrefr, mTliq_at_Te)
			mdewT_at_Te = objclsRefrigProps.T_Bubble(myrefr, mdewP_Te)
			mmidT_Te = objclsRefrigProps.T_Dew(myrefr, mdewP_Te)
			myHL = objclsRefrigProps.Enthalpy_L(myrefr, mdewT_at_Te)
			myHV = objclsRefrigProps.Enthalpy_V(myrefr, mmidT_Te, mdewP_Te)
			mmidT = ((myHliq - myHL) / (myHV - myHL)) * (mmidT_Te - mdewT_at_Te) + mdewT_at_Te
			myMidH = (mmidT + mmidT_Te) / 2
			' Final evaporating pressure averages the bubble pressure at the mid temperature with
			' the dew pressure at Te.
			mP_Dew_at_Te = (objclsRefrigProps.P_Bubble(myrefr, myMidH) + mdewP_Te) / 2
		End If
		' myTe and myTc are ByVal, so switching them to mid-points here affects only the Calc10
		' evaluations below, not the caller.
		If myConvMid_Dew = 1 Then
			mdewP_Tc = objclsRefrigProps.P_Dew(myrefr, myTc)
			mbubP_Tc = objclsRefrigProps.P_Bubble(myrefr, myTc)
			mmidP_Tc = (mdewP_Tc + mbubP_Tc) / 2
			mdewP_Te = objclsRefrigProps.P_Dew(myrefr, myTe)
			mbubT_at_Te = objclsRefrigProps.T_Bubble(myrefr, mdewP_Tc)
			mmidT_Tc = (mbubT_at_Te + myTc) / 2
			mTliq_at_Te = mbubT_at_Te - mySC
			myHliq = objclsRefrigProps.Enthalpy_L(myrefr, mTliq_at_Te)
			mdewT_at_Te = objclsRefrigProps.T_Bubble(myrefr, mdewP_Te)
			mmidT_Te = objclsRefrigProps.T_Dew(myrefr, mdewP_Te)
			myHL = objclsRefrigProps.Enthalpy_L(myrefr, mdewT_at_Te)
			myHV = objclsRefrigProps.Enthalpy_V(myrefr, mmidT_Te, mdewP_Te)
			mmidT = ((myHliq - myHL) / (myHV - myHL)) * (mmidT_Te - mdewT_at_Te) + mdewT_at_Te
			myMidH = (mmidT + mmidT_Te) / 2
			tmpTe = myTe
			tmpTc = myTc
			'Set to mids
			myTe = myMidH
			myTc = mmidT_Tc
		End If
		myCapacity = Calc10(myTe, myTc, cc)
		' Format returns a string that Option Strict Off converts back to Double, so capacity ends
		' up rounded to one decimal.
		If myrefr = "704A" Then myCapacity = Format(Math.Round(myCapacity, 1), "###.00")
		myMassFlow = Calc10(myTe, myTc, ww)
		' "####" drops the decimal from the rounded value, e.g. 57.26 becomes 57.3 and then 57.
		If myrefr = "704A" Then myMassFlow = Format(Math.Round(myMassFlow, 1), "####")
		'CUSTOM SPECIFIED---------------------------------------
		If mychkUseDefaults = 0 Then
			' Liquid temperatures subtract subcooling directly from myTc, without any bubble-point
			' conversion.
			Tliq_at_Tc = myTc - mySC_File
			myTliq_at_Tc = myTc - mySC
			'Suct DeltaH
			myHV_RG = objclsRefrigProps.Enthalpy_V(myrefr, myRG, mP_Dew_at_Te)
			mschanged = objclsRefrigProps.Enthalpy_V(myrefr, myRG_File, mP_Dew_at_Te)
			NewHin = objclsRefrigProps.Enthalpy_L(myrefr, Tliq_at_Tc)
			myHout = objclsRefrigProps.Enthalpy_L(myrefr, myTliq_at_Tc)
			' Dens_wo_CFH is the enthalpy rise at requested conditions; despite its name,
			' MassFlow_wCFH is the rise at file conditions.
			Dens_wo_CFH = myHV_RG - myHout
			TempDelta = mschanged - myHV_RG
			MassFlow_wCFH = mschanged - NewHin
			'for ahri 210 capacities and with correction:
			'prep corrections
			myVCF = objclsRefrigProps.Vapor_Vol(myrefr, myRG_File, mP_Dew_at_Te)
			CFH_CFM = objclsRefrigProps.Vapor_Vol(myrefr, myRG, mP_Dew_at_Te)
			' Holds volumetric flow constant. Example: 24000 over file rise 80 gives 300; times
			' 2.0/2.1 gives 285.71; times requested rise 84 gives 24000 after rounding.
			If CFH = 0 Then
				myCapacityCFLOW = myCapacity / MassFlow_wCFH
				myCapacityCFLOW = myCapacityCFLOW * myVCF / CFH_CFM
				mykwhr = Math.Round(myCapacityCFLOW * Dens_wo_CFH, 0)
				mydens = Math.Round(mykwhr / myMassFlow, 2)
			Else
				FlowCFH = (myCapacity / MassFlow_wCFH) * myVCF
				SCFM = FlowCFH / CFH
				If SCFM <= 0 Then
					' Leaving through this label skips the result assignment, so the caller
					' receives Nothing.
					GoTo altboxstart
				End If
				'In SCFM, aka CFH
				Subfactor = flowcf(ProdType, myrefr, myRG_File, myRG, SCFM)
				' SCFM*CFH recovers FlowCFH, so capacity is volumetric flow times Subfactor
				' divided by the requested specific volume times the requested enthalpy rise,
				' rounded to a whole number.
				mykwhr = Math.Round(SCFM * Subfactor * Dens_wo_CFH * CFH / CFH_CFM, 0)
				mydens = Math.Round(mykwhr / myMassFlow, 2)
			End If
		End If
		If UseMetric = True Then
			' Units other than the listed cases leave their slots at 0.
			Select Case LCase(CapUnits)
				Case "watts"
					tmpArray(4) = objclsRefrigProps.Cnvrt(mykwhr, "BTUHtoW")
					tmpArray(1) = myRound(tmpArray(4), 3, RoundingMethod)
				Case "kcal/hr"
					tmpArray(4) = objclsRefrigProps.Cnvrt(mykwhr, "BTUHtokCalh")
					tmpArray(1) = myRound(tmpArray(4), 2, RoundingMethod)
			End Select
			Select Case LCase(MFUnits)
				Case "g/s"
					tmpArray(6) = objclsRefrigProps.Cnvrt(myCapacityCFLOW, "LBHtoGS")
					tmpArray(3) = myRound(tmpArray(6), 6, RoundingMethod)
				Case "kg/hr"
					tmpArray(6) = objclsRefrigProps.Cnvrt(myCapacityCFLOW, "LBStoKGH")
					tmpArray(3) = myRound(tmpArray(6), 7, RoundingMethod)
			End Select
			tmpArray(5) = objclsRefrigProps.Cnvrt(mydens, "EERtoCOP")
			tmpArray(2) = myRound(tmpArray(5), 4, RoundingMethod)
		Else
			' Imperial output keeps the native values, rounded in slots 1 to 3 and raw in 4 to 6.
			tmpArray(1) = myRound(mykwhr, 1, RoundingMethod)
			tmpArray(2) = myRound(mydens, 5, RoundingMethod)
			tmpArray(3) = myRound(myCapacityCFLOW, 8, RoundingMethod)
			tmpArray(4) = mykwhr
			tmpArray(5) = mydens
			tmpArray(6) = myCapacityCFLOW
		End If
		CalcCustCap_E = tmpArray
altboxstart:
	End Function
	
	''' <summary>
	''' Least-squares fits Value to 1, Te, Tc, Te², Te·Tc, Tc², Te³, Te²·Tc, Te·Tc², Tc³ over points
	''' 1..Number (index 0 is ignored). It builds the 10×10 normal equations, solves them by
	''' Gaussian elimination and returns bCoef(1..10) in that term order.
	''' </summary>
	Public Function CalcCoeff_(ByRef EvapTemp() As Double, ByRef CondTemp() As Double, ByRef Value() As Double, ByVal Number As Long) As Double()
		Dim a(,) As Double
		Dim B() As Double
		Dim i As Long
		Dim j As Long
		Dim N As Long
		Dim f As Long
		Dim c As Long
		Dim c1 As Long
		Dim c2 As Long
		Dim k As Long
		Dim NP As Long
		Dim mm As Double
		Dim mult As Double
		Dim Sume As Double
		Dim k1 As Double
		Dim n_Renamed As Double
		Dim sA1 As Double
		Dim ta3 As Double
		Dim sO1 As Double
		Dim kOK As Double
		Dim sA2 As Double
		Dim ta4 As Double
		Dim sO2 As Double
		Dim kOA As Double
		Dim sA3 As Double
		Dim ta5 As Double
		Dim kLwA As Double
		Dim sA4 As Double
		Dim ta6 As Double
		Dim kLwO As Double
		Dim s1 As Double
		Dim kSt1 As Double
		Dim s2 As Double
		Dim kSt2 As Double
		Dim s3 As Double
		Dim kSt3 As Double
		Dim kSt4 As Double
		Dim sO5 As Double
		Dim sO6 As Double
		Dim kOO As Double
		Dim sA5 As Double
		Dim sA6 As Double
		Dim kAO As Double
		Dim kAA1 As Double
		Dim kAA2 As Double
		Dim kAA3 As Double
		Dim kAA4 As Double
		Dim kAA5 As Double
		Dim kAA6 As Double
		Dim kAA7 As Double
		Dim kAA8 As Double
		Dim kAA9 As Double
		Dim kAA10 As Double
		' cc is the working copy of the normal matrix, so elimination leaves a untouched.
		Dim cc(10, 10) As Double
		Dim Var As Double
		Dim bFlag As Boolean
		Dim bCoef(10) As Double
		Dim bb() As Double
		Dim RR(,) As Double
		ReDim RR(10, 10)
		ReDim bb(10)
		Dim m As Long
		Dim mRow As Long
		Dim C3 As Long
		'
		ReDim a(25, 25)
		ReDim B(100)
		c1 = 0
		n_Renamed = 0
		sA1 = 0
		sO1 = 0
		kOK = 0
		kLwA = 0
		sA2 = 0
		sO2 = 0
		kOA = 0
		ta4 = 0
		ta5 = 0
		ta6 = 0
		sA4 = 0
		kLwO = 0
		s1 = 0
		s2 = 0
		s3 = 0
		kSt1 = 0
		kSt2 = 0
		kSt3 = 0
		kSt4 = 0
		sA3 = 0
		ta3 = 0
		sO5 = 0
		sO6 = 0
		kOO = 0
		sA5 = 0
		sA6 = 0
		kAO = 0
		kAA1 = 0
		kAA2 = 0
		kAA3 = 0
		kAA5 = 0
		kAA6 = 0
		kAA7 = 0
		kAA8 = 0
		kAA10 = 0
		kAA4 = 0
		kAA9 = 0
		' START ACCUMULATION LOOP
		Dim t1 As Double
		Dim uu As Double
		Dim v As Double
		Dim w As Double
		Dim a1 As Double
		Dim Q As Double
		Dim v1 As Double
		Dim y1 As Double
		Dim y2 As Double
		Dim y3 As Double
		Dim D1 As Double
		Dim D4 As Double
		For k = 1 To Number
			' Powers of evaporating temperature: t1 to uu hold T¹ to T⁶. Powers of condensing
			' temperature: Q, D4, y1, y3, y2, D1 hold C¹ to C⁶.
			t1 = EvapTemp(k)
			a1 = EvapTemp(k) * t1
			v1 = EvapTemp(k) * a1
			w = EvapTemp(k) * v1
			v = EvapTemp(k) * w
			uu = EvapTemp(k) * v
			Q = CondTemp(k)
			D4 = CondTemp(k) * Q
			y1 = CondTemp(k) * D4
			y3 = CondTemp(k) * y1
			y2 = CondTemp(k) * y3
			D1 = CondTemp(k) * y2
			Var = Value(k)
			n_Renamed = n_Renamed + 1
			sA1 = sA1 + t1
			sO1 = sO1 + a1
			kOK = kOK + v1
			kLwA = kLwA + w
			sA2 = sA2 + v
			sO2 = sO2 + uu
			kOA = kOA + t1 * Q
			ta4 = ta4 + a1 * Q
			ta5 = ta5 + v1 * Q
			ta6 = ta6 + w * Q
			sA4 = sA4 + v * Q
			kLwO = kLwO + t1 * D4
			s1 = s1 + a1 * D4
			s2 = s2 + v1 * D4
			s3 = s3 + w * D4
			kSt1 = kSt1 + t1 * y1
			kSt2 = kSt2 + a1 * y1
			kSt3 = kSt3 + v1 * y1
			kSt4 = kSt4 + t1 * y3
			sA3 = sA3 + a1 * y3
			ta3 = ta3 + t1 * y2
			sO5 = sO5 + Q
			sO6 = sO6 + D4
			kOO = kOO + y1
			sA5 = sA5 + y3
			sA6 = sA6 + y2
			kAO = kAO + D1
			kAA1 = kAA1 + Var
			kAA2 = kAA2 + t1 * Var
			kAA3 = kAA3 + a1 * Var
			kAA4 = kAA4 + v1 * Var
			kAA5 = kAA5 + Q * Var
			kAA6 = kAA6 + t1 * Q * Var
			kAA7 = kAA7 + a1 * Q * Var
			kAA8 = kAA8 + D4 * Var
			kAA9 = kAA9 + y1 * Var
			kAA10 = kAA10 + t1 * D4 * Var
		Next k
		' Right-hand side Σ(term·Value), ordered to match the term list.
		B(1) = kAA1
		B(2) = kAA2
		B(3) = kAA5
		B(4) = kAA3
		B(5) = kAA6
		B(6) = kAA8
		B(7) = kAA4
		B(8) = kAA7
		B(9) = kAA10
		B(10) = kAA9
		' a(i,j) is Σ term_i·term_j, so the matrix is symmetric. With fewer distinct points than
		' ten coefficients its rank is below ten and it cannot be solved.
		a(1, 1) = n_Renamed
		a(1, 2) = sA1
		a(1, 3) = sO5
		a(1, 4) = sO1
		a(1, 5) = kOA
		a(1, 6) = sO6
		a(1, 7) = kOK
		a(1, 8) = ta4
		a(1, 9) = kLwO
		a(1, 10) = kOO
		a(2, 1) = sA1
		a(2, 2) = sO1
		a(2, 3) = kOA
		a(2, 4) = kOK
		a(2, 5) = ta4
		a(2, 6) = kLwO
		a(2, 7) = kLwA
		a(2, 8) = ta5
		a(2, 9) = s1
		a(2, 10) = kSt1
		a(3, 1) = sO5
		a(3, 2) = kOA
		a(3, 3) = sO6
		a(3, 4) = ta4
		a(3, 5) = kLwO
		a(3, 6) = kOO
		a(3, 7) = ta5
		a(3, 8) = s1
		a(3, 9) = kSt1
		a(3, 10) = sA5
		a(4, 1) = sO1
		a(4, 2) = kOK
		a(4, 3) = ta4
		a(4, 4) = kLwA
		a(4, 5) = ta5
		a(4, 6) = s1
		a(4, 7) = sA2
		a(4, 8) = ta6
		a(4, 9) = s2
		a(4, 10) = kSt2
		a(5, 1) = kOA
		a(5, 2) = ta4
		a(5, 3) = kLwO
		a(5, 4) = ta5
		a(5, 5) = s1
		a(5, 6) = kSt1
		a(5, 7) = ta6
		a(5, 8) = s2
		a(5, 9) = kSt2
		a(5, 10) = kSt4
		a(6, 1) = sO6
		a(6, 2) = kLwO
		a(6, 3) = kOO
		a(6, 4) = s1
		a(6, 5) = kSt1
		a(6, 6) = sA5
		a(6, 7) = s2
		a(6, 8) = kSt2
		a(6, 9) = kSt4
		a(6, 10) = sA6
		a(7, 1) = kOK
		a(7, 2) = kLwA
		a(7, 3) = ta5
		a(7, 4) = sA2
		a(7, 5) = ta6
		a(7, 6) = s2
		a(7, 7) = sO2
		a(7, 8) = sA4
		a(7, 9) = s3
		a(7, 10) = kSt3
		a(8, 1) = ta4
		a(8, 2) = ta5
		a(8, 3) = s1
		a(8, 4) = ta6
		a(8, 5) = s2
		a(8, 6) = kSt2
		a(8, 7) = sA4
		a(8, 8) = s3
		a(8, 9) = kSt3
		a(8, 10) = sA3
		a(9, 1) = kLwO
		a(9, 2) = s1
		a(9, 3) = kSt1
		a(9, 4) = s2
		a(9, 5) = kSt2
		a(9, 6) = kSt4
		a(9, 7) = s3
		a(9, 8) = kSt3
		a(9, 9) = sA3
		a(9, 10) = ta3
		a(10, 1) = kOO
		a(10, 2) = kSt1
		a(10, 3) = sA5
		a(10, 4) = kSt2
		a(10, 5) = kSt4
		a(10, 6) = sA6
		a(10, 7) = kSt3
		a(10, 8) = sA3
		a(10, 9) = ta3
		a(10, 10) = kAO
		N = 10
		NP = N
		For f = 1 To 10
			For c2 = 1 To 10
				cc(f, c2) = a(f, c2)
			Next c2
		Next f
		For i = 1 To NP
			m = i
			mm = 1000
BOX10:
			If Math.Abs(cc(i, i)) < mm Then mm = Math.Abs(cc(i, i))
			If Math.Abs(cc(i, i)) <= 0.001 And bFlag Then
				m = m + k
				If m > NP Then bFlag = False
			End If
			' A near-zero pivot triggers a search down the column for a row to swap. If none
			' exists the function exits through SUit without a result and returns Nothing.
			If Math.Abs(cc(i, i)) <= 0.000000000001 Then
				m = m + 1
				If m > NP Then
					bFlag = False
					GoTo SUit
				End If
				If Math.Abs(cc(m, i)) <= 0.000000000001 Then GoTo BOX10
				bb(i) = B(i)
				B(i) = B(m)
				B(m) = bb(i)
				' Only columns i..NP are swapped, because earlier columns are already zero below
				' the diagonal.
				For c1 = i To NP
					RR(i, c1) = cc(i, c1)
					cc(i, c1) = cc(m, c1)
					cc(m, c1) = RR(i, c1)
				Next c1
			End If
			j = i + 1
			If i < NP Then
				' Eliminates column i from every lower row, applying the same multiplier to B.
				For C3 = j To NP
					mult = cc(C3, i) / cc(i, i)
					B(C3) = B(C3) - B(i) * mult
					For c = i To NP
						cc(C3, c) = cc(C3, c) - cc(i, c) * mult
					Next c
				Next C3
			End If
		Next i
		' Back-substitution from the last row upward; each coefficient uses those already solved
		' to its right.
		mRow = NP
		While mRow > 0
			Sume = 0
			If mRow < NP Then
				k1 = mRow + 1
				For c = k1 To NP
					Sume = Sume + cc(mRow, c) * bCoef(c)
				Next c
			End If
			bCoef(mRow) = (B(mRow) - Sume) / cc(mRow, mRow)
			mRow = mRow - 1
		End While
		CalcCoeff_ = bCoef
SUit:
	End Function
	
	
	''' <summary>
	''' Divides the refrigerating effect (h1 - h3, converted from W to BTUH) by the isentropic
	''' compression rise (h2s - h1), rounded to two decimals. Example: 150 over 30 gives 5 before
	''' unit conversion. There is no As clause, so the result is Object.
	''' </summary>
	Public Function TEER_(ByVal Te As Double, ByVal Tc As Double, ByVal RG As Double, ByVal SC As Double, ByVal myrefr As String)
		'procedure for low-temperature rating.

		Dim myH1, myH2s, myH3, myT_Liq_at_Tc As Double
		Dim myP_Dew_at_Tc, myP_Dew_at_Te, myS3_at_Tc, myT_at_P2S3 As Double

		myP_Dew_at_Tc = objclsRefrigProps.P_Dew(myrefr, Tc)
		myP_Dew_at_Te = objclsRefrigProps.P_Dew(myrefr, Te)
		myT_Liq_at_Tc = Tc - SC
		myH3 = objclsRefrigProps.Enthalpy_L(myrefr, myT_Liq_at_Tc)
		' The suction entropy at return-gas temperature RG fixes the isentropic discharge state at
		' condensing pressure.
		myS3_at_Tc = objclsRefrigProps.Entropy_V(myrefr, RG, myP_Dew_at_Te)
		myT_at_P2S3 = objclsRefrigProps.T_ps(myrefr, myP_Dew_at_Tc, myS3_at_Tc)
		myH2s = objclsRefrigProps.Enthalpy_V(myrefr, myT_at_P2S3, myP_Dew_at_Tc)
		myH1 = objclsRefrigProps.Enthalpy_V(myrefr, RG, myP_Dew_at_Te)
		TEER_ = Math.Round(objclsRefrigProps.Cnvrt(myH1 - myH3, "WtoBTUH") / (myH2s - myH1), 2)

	End Function
End Class
