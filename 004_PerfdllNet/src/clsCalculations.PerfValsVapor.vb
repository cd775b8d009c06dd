' Computes one compressor rating point with vapor injection and returns it as a "|"-delimited
' string. It first checks (Te, Tc) against the operating envelope. A point outside the envelope
' returns only status 2 and the two saturation pressures. A point inside is converted to °F, its
' coefficient strings are parsed, and capacity, mass flow, power, amps and injection-stream values
' are derived from refrigerant properties, then rounded and converted per UseMetric, CapUnits and
' MFUnits. A failed pressure lookup or an unrecognised Defaults value gives "|0|" instead; Option
' Strict Off permits the string-to-Double assignments in the parsing loops.
Option Strict Off
Option Explicit On
Partial Public Class clsCalculations
	Public Function PerfVals_Vapor_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByRef EnvelopeRestrictionNotes As String = "") As String

		' Slot 0 holds the status (1 computed, 2 outside the envelope, 3 inside the restricted
		' zone); slots 1 to 18 are the joined values, and any slot a branch leaves unset is
		' written as 0.
		Dim outputs(18) As Double
		Dim Inputs(10) As Double
		Dim PowerUnbalance(10) As Double
		Dim VoltageUnbalance(10) As Double
		Dim AmpUnbalance(10) As Double
		Dim minEnv(10) As Double
		Dim envstring_Renamed As String = "Envelope Restrictions will be shown here."

		Dim JustOutside As Single
		Dim Pcond As Double
		Dim Pevap As Double
		Dim TsBubble As Double
		Dim i As Integer
		Dim B As Integer
		Dim rNum_Renamed As String
		Dim bolRGChkBoxCheck As Boolean
		Dim lRatedRG As Double
		Dim lCompP As Double
		Dim lAmps As Double
		Dim mfr As Double
		Dim AmpFactor As Double
		Dim hvRated As Double
		Dim hvb As Double
		Dim Rtemp As Object
		Dim lhxliq As Double
		Dim tsEcon As Double
		Dim lCondEnterT As Double
		Dim lLiqT As Double
		Dim lInjT As Double
		Dim hLiq As Double
		Dim lVapVolRG As Double
		Dim lVapVolRated As Double
		Dim mfrCorr As Double
		Dim QdevCapBtuhr As Double
		Dim lInjCap As Double
		Dim hxInjLiq As Double
		Dim PInjExit As Double
		Dim tInjVap As Double
		Dim PInj As Double
		Dim hInjVap As Double
		Dim mInj As Double
		Dim TsubLiq As Double
		Dim hSubLiq As Double
		Dim TEconLiq As Double
		Dim hEconLiq As Double
		Dim QEcon As Double
		Dim QEconInj As Double
		Dim hxEconLiq As Double
		Dim TEconVap As Double
		Dim PEcon As Double
		Dim hEconVap As Double
		Dim mEcon As Double
		Dim sdis As Double
		Dim Tdis As Double
		Dim hdis As Double
		Dim wInj As Double
		Dim wEcon As Double
		Dim wMain As Double
		Dim wBase As Double
		Dim lCompPOrig As Double
		Dim PowerRatio As Double
		Dim EER As Double
		Dim lUsefulCap As Double
		Dim ServiceHeat As Double
		Dim lWaterFlow As Double
		Dim lHeatRecovery As Double
		Dim lPowerLimit As Double
		Dim CapUnitsL As String
		Dim MFUnitsL As String
		Const OutSideEnvelope = 2.0#

		' first thing to do is set up some stuff for the envelope checks.
		If RestrictEnvString = "|" Or RestrictEnvString = "" Then
			' A blank or lone "|" restriction string means there is no restricted zone, so
			' JustOutside stays 0 and the second envelope check below is skipped.
			JustOutside = 0
		Else
			JustOutside = 1
		End If

		' Te and Tc are still in the caller's units here; in metric mode they are converted only
		' for the pressure lookups, not in place.
		If objclsTemplates.outsideEnv_(Te, Tc, JustOutside, EnvString) = 1 Then
			outputs(0) = OutSideEnvelope
			envstring_Renamed = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."
			If UseMetric Then
				Pcond = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Tc, "CtoF"))
				Pevap = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Te, "CtoF"))
			Else
				Pcond = objclsRefrigProps.P_Dew(refr, CObj(Tc))
				Pevap = objclsRefrigProps.P_Dew(refr, CObj(Te))
			End If
			' A P_Dew result of -999 is treated as a failed lookup and ends in the "|0|" result.
			If Pcond = -999 Or Pevap = -999 Then GoTo NoResult
			If UseMetric Then
				outputs(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(Pevap, "PSItoBAR"), 1), "###.0")
				outputs(8) = Math.Round(objclsRefrigProps.Cnvrt(Pcond, "PSItoBAR"), 0)
			Else
				' Gauge pressure is absolute psi minus 14.7; below 10 psig one decimal is kept, so
				' 20.3 psia gives 5.6 while 40.3 psia gives 26.
				If Pevap - 14.7 < 10 Then
					outputs(7) = System.Math.Round(Pevap - 14.7, 1)
				Else
					outputs(7) = System.Math.Round(Pevap - 14.7, 0)
				End If
				outputs(8) = System.Math.Round(Pcond - 14.7, 0)
			End If
		Else
			If UseMetric Then
				' Absolute temperatures go through CtoF, but superheats and subcoolings are
				' differences and only scale by 9/5, so a 5 K superheat becomes 9 °F.
				Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
				Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
				' Convert the Superheats
				UsefulSH = UsefulSH * 9 / 5
				' SCs must be converted.
				If cmbAutoSC = "Const Liq" Then
					' In "Const Liq" mode SC holds a liquid temperature rather than a subcooling,
					' hence the absolute conversion.
					SC = objclsRefrigProps.Cnvrt(SC, "CtoF")
				Else
					SC = SC * 9 / 5
				End If
				' RGSH must be conveted.
				If Defaults = "RG" Then
					' With "RG", RGSH is a return-gas temperature; with "SH" it is a superheat
					' that is added to Te below.
					RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
				ElseIf Defaults = "SH" Then
					RGSH = RGSH * 9 / 5
				End If
				CondSC = CondSC * 9 / 5
				TD = TD * 9 / 5
				ESH = ESH * 9 / 5
			End If
			' Defaults picks the rated return-gas temperature: "Y" takes the file rating and the
			' file SC, "RG" the given temperature, "SH" Te plus the given superheat. With ConstSH,
			' RG_File follows Te by SH_File; the mass-flow correction treats RG_File as the return
			' gas of the raw mass flow.
			If Defaults = "Y" Then
				bolRGChkBoxCheck = True
				SC = SC_File
				If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
					RG_File = Te + SH_File
					lRatedRG = RG_File
				Else
					lRatedRG = RG_File
				End If
			ElseIf Defaults = "RG" Then
				bolRGChkBoxCheck = False
				lRatedRG = RGSH
				If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then RG_File = Te + SH_File
			ElseIf Defaults = "SH" Then
				bolRGChkBoxCheck = False
				lRatedRG = Te + RGSH
				If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then RG_File = Te + SH_File
			Else
				' Any other Defaults value yields "|0|".
				GoTo NoResult
			End If
			'Convert Compressor Constants.
			i = -1
			' Each list must start and end with "|". A value is stored when the next "|" arrives,
			' and Right drops its leading "|". For "|1.5|2|", the first "|" finds an empty buffer
			' and is skipped, "1.5" is stored at the second and "2" at the third, so i ends at 1.
			' Each array holds indices 0 to 10.
			rNum_Renamed = ""
			For B = 1 To Len(cc)
				If Mid(cc, B, 1) = "|" Then
					If Len(rNum_Renamed) <> 0 Then
						i = i + 1
						Inputs(i) = Right(rNum_Renamed, Len(rNum_Renamed) - 1)
						rNum_Renamed = ""
					End If
				End If
				rNum_Renamed = rNum_Renamed & Mid(cc, B, 1)
			Next
			'Convert Power Unbalance Constants.
			i = -1
			' The values from ww become the coefficients for compressor power.
			rNum_Renamed = ""
			For B = 1 To Len(ww)
				If Mid(ww, B, 1) = "|" Then
					If Len(rNum_Renamed) <> 0 Then
						i = i + 1
						PowerUnbalance(i) = Right(rNum_Renamed, Len(rNum_Renamed) - 1)
						rNum_Renamed = ""
					End If
				End If
				rNum_Renamed = rNum_Renamed & Mid(ww, B, 1)
			Next
			' Convert Voltage Unbalance Constants.
			i = -1
			' The values from aa become the coefficients for amps.
			rNum_Renamed = ""
			For B = 1 To Len(aa)
				If Mid(aa, B, 1) = "|" Then
					If Len(rNum_Renamed) <> 0 Then
						i = i + 1
						VoltageUnbalance(i) = Right(rNum_Renamed, Len(rNum_Renamed) - 1)
						rNum_Renamed = ""
					End If
				End If
				rNum_Renamed = rNum_Renamed & Mid(aa, B, 1)
			Next
			' Convert Ampere Unbalance Constants.
			i = -1
			' The values from mm become the coefficients for mass flow.
			rNum_Renamed = ""
			For B = 1 To Len(mm)
				If Mid(mm, B, 1) = "|" Then
					If Len(rNum_Renamed) <> 0 Then
						i = i + 1
						AmpUnbalance(i) = Right(rNum_Renamed, Len(rNum_Renamed) - 1)
						rNum_Renamed = ""
					End If
				End If
				rNum_Renamed = rNum_Renamed & Mid(mm, B, 1)
			Next
			' Convert (T) Constants.
			i = -1
			' The values from SIT_c give tsEcon and the base of the condenser-entering
			' temperature.
			rNum_Renamed = ""
			For B = 1 To Len(SIT_c)
				If Mid(SIT_c, B, 1) = "|" Then
					If Len(rNum_Renamed) <> 0 Then
						i = i + 1
						minEnv(i) = Right(rNum_Renamed, Len(rNum_Renamed) - 1)
						rNum_Renamed = ""
					End If
				End If
				rNum_Renamed = rNum_Renamed & Mid(SIT_c, B, 1)
			Next
			' Check if the point falls inside the restricted part of the envelope.
			If JustOutside = 1 Then
				' A result of 0 means the point lies in the restricted region, so it gets status 3
				' and the caller's notes; the status lines later set 1 only when the status is not
				' already 3.
				If objclsTemplates.outsideEnv_(Te, Tc, JustOutside, RestrictEnvString) = 0 Then
					envstring_Renamed = EnvelopeRestrictionNotes
					outputs(0) = 3
				Else
					envstring_Renamed = "Envelope Restrictions will be shown here."
				End If
			End If
			'Standard Calculations
			Pcond = objclsRefrigProps.P_Dew(refr, CObj(Tc))
			Pevap = objclsRefrigProps.P_Dew(refr, CObj(Te))
			TsBubble = objclsRefrigProps.T_Bubble(refr, Pcond)
			' Calc10 turns Te, Tc and one parsed array into a rated value: power from ww, amps
			' from aa, mass flow from mm.
			lCompP = Calc10(Te, Tc, PowerUnbalance)
			lAmps = Calc10(Te, Tc, VoltageUnbalance)
			mfr = Calc10(Te, Tc, AmpUnbalance)
			AmpFactor = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, ProdType)
			lAmps = lAmps * AmpFactor
			'Calculate Enthalpies
			hvRated = objclsRefrigProps.Enthalpy_V(refr, lRatedRG, Pevap)
			hvb = objclsRefrigProps.Enthalpy_V(refr, RG_File, Pevap)
			' lhxliq is the enthalpy of liquid leaving the condenser, CondSC below bubble
			' temperature.
			Rtemp = TsBubble - CondSC
			lhxliq = objclsRefrigProps.Enthalpy_L(refr, Rtemp)
			tsEcon = Calc10(Te, Tc, minEnv)
			' Example for "Auto" with TsBubble 110, Calc10 75, CondSC 5 and TD 10: lCondEnterT is
			' 80, lLiqT is 90 and SC is 15. For "Const SC" with SC 10 and the same values, lLiqT
			' is 95 and lInjT is 85. Any other mode leaves all three temperatures at 0.
			If cmbAutoSC = "Auto" Then
				lCondEnterT = Calc10(Te, Tc, minEnv) + (10 - CondSC)
				lLiqT = lCondEnterT + TD
				SC = TsBubble - lLiqT - CondSC
				lInjT = lCondEnterT
			ElseIf cmbAutoSC = "Const Liq" Then
				lCondEnterT = Calc10(Te, Tc, minEnv) + (10 - CondSC)
				lInjT = SC - TD
				lLiqT = SC
			ElseIf cmbAutoSC = "Const SC" Then
				lLiqT = TsBubble - SC - CondSC
				lCondEnterT = Calc10(Te, Tc, minEnv) + (10 - CondSC)
				lInjT = lLiqT - TD
			End If
			hLiq = objclsRefrigProps.Enthalpy_L(refr, lLiqT)
			lVapVolRG = objclsRefrigProps.Vapor_Vol(refr, RG_File, Pevap)
			lVapVolRated = objclsRefrigProps.Vapor_Vol(refr, lRatedRG, Pevap)
			' Mass flow is scaled by the ratio of suction specific volumes to move it from RG_File
			' to the rated return gas; volumes of 1.0 and 1.1 give a factor of about 0.91.
			mfrCorr = mfr * lVapVolRG / lVapVolRated
			mfr = mfrCorr
			' Capacity in Btu/h is mass flow times the enthalpy rise from liquid at lLiqT to rated
			' suction vapor.
			QdevCapBtuhr = mfr * (hvRated - hLiq)
			' lInjCap is the heat taken from the main liquid as it cools from lhxliq to lLiqT.
			' mInj is the injected mass that absorbs this heat going from lhxliq to vapor at lInjT
			' plus ESH, at the dew pressure of lInjT.
			lInjCap = mfr * (lhxliq - hLiq)
			hxInjLiq = lhxliq
			PInjExit = objclsRefrigProps.P_Dew(refr, CObj(lCondEnterT))
			tInjVap = lInjT + ESH
			PInj = objclsRefrigProps.P_Dew(refr, CObj(lInjT))
			hInjVap = objclsRefrigProps.Enthalpy_V(refr, tInjVap, PInj)
			mInj = lInjCap / (hInjVap - hxInjLiq)
			' The economizer stream uses fixed 10-degree offsets: liquid cools from TsBubble-10 to
			' tsEcon+10, and the absorbing stream leaves as vapor at tsEcon+10 at the dew pressure
			' of tsEcon. mEcon comes from the same energy balance as mInj.
			TsubLiq = TsBubble - 10
			hSubLiq = objclsRefrigProps.Enthalpy_L(refr, TsubLiq)
			TEconLiq = tsEcon + 10
			hEconLiq = objclsRefrigProps.Enthalpy_L(refr, TEconLiq)
			QEcon = mfr * (hvRated - hEconLiq)
			QEconInj = mfr * (hSubLiq - hEconLiq)
			hxEconLiq = hSubLiq
			TEconVap = tsEcon + 10
			PEcon = objclsRefrigProps.P_Dew(refr, CObj(tsEcon))
			hEconVap = objclsRefrigProps.Enthalpy_V(refr, TEconVap, PEcon)
			mEcon = QEconInj / (hEconVap - hxEconLiq)
			'Compression power of each stream
			sdis = objclsRefrigProps.Entropy_V(refr, tInjVap, PInj)
			Tdis = objclsRefrigProps.T_ps(refr, Pcond, sdis)
			hdis = objclsRefrigProps.Enthalpy_V(refr, Tdis, Pcond)
			wInj = 0.29307112 * mInj * (hdis - hInjVap)
			sdis = objclsRefrigProps.Entropy_V(refr, TEconVap, PEcon)
			Tdis = objclsRefrigProps.T_ps(refr, Pcond, sdis)
			hdis = objclsRefrigProps.Enthalpy_V(refr, Tdis, Pcond)
			wEcon = 0.29307112 * mEcon * (hdis - hEconVap)
			sdis = objclsRefrigProps.Entropy_V(refr, lRatedRG, Pevap)
			Tdis = objclsRefrigProps.T_ps(refr, Pcond, sdis)
			hdis = objclsRefrigProps.Enthalpy_V(refr, Tdis, Pcond)
			wMain = 0.29307112 * mfr * (hdis - hvRated)
			'Compressor Power Input
			wBase = lCompP - wEcon - wMain
			lCompPOrig = lCompP
			lCompP = wBase + wInj + wMain
			PowerRatio = lCompP / lCompPOrig
			lCompP = wBase * PowerRatio + wInj + wMain
			' EER is Btu/h per watt; metric output converts it to COP.
			EER = QdevCapBtuhr / lCompP
			' Useful capacity uses vapor at Te plus UsefulSH instead of the rated return gas.
			lUsefulCap = mfr * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, Pevap) - hLiq)
			ServiceHeat = lLiqT
			' Power and amps are written the same way in both unit modes; the middle argument of
			' myRound differs per output slot.
			outputs(2) = myRound(lCompP, 9, RoundingMethod)
			outputs(3) = myRound(lAmps, 12, RoundingMethod)
			If UseMetric Then
				If Not outputs(0) = 3 Then outputs(0) = 1
				' Metric pressures are absolute bar with no 14.7 offset, while the imperial branch
				' reports psig.
				outputs(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(Pevap, "PSItoBAR"), 1), "###.0")
				outputs(8) = Math.Round(objclsRefrigProps.Cnvrt(Pcond, "PSItoBAR"), 0)
				outputs(12) = Math.Round(objclsRefrigProps.Cnvrt(lCondEnterT, "FtoC"), 1)
				CapUnitsL = LCase(CapUnits)
				' A CapUnits value other than "watts" or "kcal/hr" (in any case) leaves slots 1,
				' 10, 14 and 16 at 0; likewise an MFUnits value other than "g/s" or "kg/hr" leaves
				' slots 4 and 9 at 0.
				If CapUnitsL = "watts" Then
					outputs(1) = myRound(objclsRefrigProps.Cnvrt(QdevCapBtuhr, "BTUHtoW"), 3, RoundingMethod)
					outputs(10) = Math.Round(objclsRefrigProps.Cnvrt(lInjCap, "BTUHtoW"), 0)
					outputs(16) = myRound(objclsRefrigProps.Cnvrt(lUsefulCap, "BTUHtoW"), 3, RoundingMethod)
					outputs(14) = Math.Round(objclsRefrigProps.Cnvrt(lHeatRecovery, "BTUHtoW"), 0)
				ElseIf CapUnitsL = "kcal/hr" Then
					outputs(1) = myRound(objclsRefrigProps.Cnvrt(QdevCapBtuhr, "BTUHtokCalh"), 2, RoundingMethod)
					outputs(10) = Math.Round(objclsRefrigProps.Cnvrt(lInjCap, "BTUHtokCalh"), 0)
					outputs(16) = myRound(objclsRefrigProps.Cnvrt(lUsefulCap, "BTUHtokCalh"), 2, RoundingMethod)
					outputs(14) = Math.Round(objclsRefrigProps.Cnvrt(lHeatRecovery, "BTUHtokCalh"), 0)
				End If
				MFUnitsL = LCase(MFUnits)
				If MFUnitsL = "g/s" Then
					outputs(4) = myRound(objclsRefrigProps.Cnvrt(mfr, "LBHtoGS"), 6, RoundingMethod)
					outputs(9) = Math.Round(objclsRefrigProps.Cnvrt(mInj, "LBHtoGS"), 1)
				ElseIf MFUnitsL = "kg/hr" Then
					outputs(4) = myRound(objclsRefrigProps.Cnvrt(mfr, "LBStoKGH"), 7, RoundingMethod)
					outputs(9) = Math.Round(objclsRefrigProps.Cnvrt(mInj, "LBStoKGH"), 1)
				End If
				outputs(5) = myRound(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"), 4, RoundingMethod)
				outputs(6) = Math.Round(objclsRefrigProps.Cnvrt(ServiceHeat, "FtoC"), 1)
				' In metric the two injection pressures are filled only when chkEconomizer is set;
				' the imperial branch always fills them.
				If chkEconomizer Then
					outputs(11) = Math.Round(objclsRefrigProps.Cnvrt(PInjExit, "PSItoBAR"), 1)
					outputs(18) = Math.Round(objclsRefrigProps.Cnvrt(PInj, "PSItoBAR"), 1)
				End If
				outputs(13) = Math.Round(objclsRefrigProps.Cnvrt(lWaterFlow, "GPMtoM3H"), 2)
				' SC is converted back the same way it came in: as an absolute temperature in
				' "Const Liq" mode and as a difference otherwise.
				If cmbAutoSC = "Const Liq" Then
					outputs(15) = Math.Round(objclsRefrigProps.Cnvrt(SC, "FtoC"), 1)
				Else
					outputs(15) = System.Math.Round(SC * 5 / 9, 1)
				End If
				outputs(17) = Math.Round(objclsRefrigProps.Cnvrt(lInjT, "FtoC"), 1)
			Else
				If Not outputs(0) = 3 Then outputs(0) = 1
				outputs(1) = myRound(QdevCapBtuhr, 1, RoundingMethod)
				outputs(4) = myRound(mfr, 8, RoundingMethod)
				outputs(5) = myRound(EER, 5, RoundingMethod)
				outputs(6) = System.Math.Round(ServiceHeat, 1)
				' Product type "B" reports the injected mass flow as a whole number.
				If ProdType = "B" Then
					outputs(9) = System.Math.Round(mInj, 0)
				Else
					outputs(9) = System.Math.Round(mInj, 1)
				End If
				If Pevap - 14.7 < 10 Then
					outputs(7) = System.Math.Round(Pevap - 14.7, 1)
				Else
					outputs(7) = System.Math.Round(Pevap - 14.7, 0)
				End If
				outputs(8) = System.Math.Round(Pcond - 14.7, 0)
				outputs(10) = System.Math.Round(lInjCap, 0)
				outputs(11) = System.Math.Round(PInjExit - 14.7, 1)
				outputs(12) = System.Math.Round(lCondEnterT, 1)
				outputs(13) = System.Math.Round(lWaterFlow, 2)
				outputs(14) = System.Math.Round(lHeatRecovery, 0)
				outputs(15) = System.Math.Round(SC, 1)
				outputs(16) = myRound(lUsefulCap, 1, RoundingMethod)
				outputs(18) = System.Math.Round(PInj - 14.7, 1)
				outputs(17) = System.Math.Round(lInjT, 1)
			End If
			If lPowerLimit = -61 Then envstring_Renamed = "Allowed Power Input Exceeded"
		End If
		' The result starts and ends with "|" and carries slots 0 to 15, then the envelope text,
		' then slots 16, 17 and 18, so a caller splitting on "|" finds the text right after the
		' sixteen numeric values. Outside-envelope points use the same layout, with only the
		' status and the pressures set.
		PerfVals_Vapor_ = "|" & outputs(0) & "|" & outputs(1) & "|" & outputs(2) & "|" & outputs(3) & "|" & outputs(4) & "|" & outputs(5) & "|" & outputs(6) & "|" & outputs(7) & "|" & outputs(8) & "|" & outputs(9) & "|" & outputs(10) & "|" & outputs(11) & "|" & outputs(12) & "|" & outputs(13) & "|" & outputs(14) & "|" & outputs(15) & "|" & envstring_Renamed & "|" & outputs(16) & "|"
		PerfVals_Vapor_ = PerfVals_Vapor_ & outputs(17) & "|" & outputs(18) & "|"
		Exit Function

NoResult:
		' A failure returns only a zero status field and none of the others.
		PerfVals_Vapor_ = "|0|"
	End Function

End Class
