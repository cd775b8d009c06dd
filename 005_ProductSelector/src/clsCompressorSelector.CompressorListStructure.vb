' Fills one entry of the class's shared _structCompressorList array from a catalog DataRow and
' from performance figures that the caller has already calculated. The caller must size the array
' and choose the index before calling. The method then sets four groups of fields in order:
' catalog identity and limits, suction and subcooling conditions, electrical and capacity figures,
' and rack-only subcooling data. Temperatures are converted from Celsius to Fahrenheit whenever
' clsCommonUtility.Unit is not SI. The branches read global state from clsCommonUtility,
' PerformanceData and PerfConditions, so that state must be set before the call.
Option Explicit On

Imports EnergyCalculator
Imports System.Linq
Imports CommonUtility

Partial Public Class clsCompressorSelector

#Region " Public Properties (Friend Functions included) "

	''' <summary>
	''' Writes the entry at index mintRecordCounter and leaves the other entries untouched. The dbl
	''' parameters are stored as given, and Perf supplies only the model's own evaporating and
	''' condensing pair. Every field is assigned inside one Try whose Catch does nothing. A missing
	''' column or a failed conversion therefore stops the fill at that point. Fields not yet reached
	''' keep whatever the entry held before.
	''' </summary>
	Private Sub FillCompressorListStructure(ByVal mdrRow As DataRow, ByVal mintRecordCounter As Integer, ByVal dblCalculatedCapacity As Double, ByVal dblCalculatedEER As Double, ByVal dblCalculatedEvapEER As Double, ByVal dblCalculatedPower As Double, ByVal dblCalculatedCurrent As Double, ByVal dblCalculatedRefrigerantFlowRate As Double, ByVal dblCalculatedEvapCapacity As Double, ByVal dblCalculatedCompressorCapacity As Double, ByVal Perf As PerformanceData, ByVal dblCalculatedIsenEfficiency As Double)
		Dim dblCalcTemp(1) As Double
		Try
			' Element 0 of the returned array is the evaporating temperature for this model,
			' application and refrigerant. The chiller by-condition branch subtracts it from, or
			' adds it to, the superheat, in place of the global Te.
			dblCalcTemp = Perf.GetModel_Te_Tc_Conditions(mdrRow("FC_Application").ToString(), CStr(mdrRow("FC_Model")), CStr(mdrRow("FC_Refrigerant")), Nothing)

			_structCompressorList(mintRecordCounter).CompressorModelNo = Convert.ToString(mdrRow("FC_Model"))
			' Joins the trimmed abbreviation with the raw application code, so abbreviation "X"
			' and code "3" give "X (3)".
			_structCompressorList(mintRecordCounter).ApplicationDescription = Trim(Convert.ToString(mdrRow("ApplicationAbbreviation"))) + " (" + mdrRow("FC_Application").ToString() + ")"
			_structCompressorList(mintRecordCounter).CompressorFrequency = Convert.ToInt16(mdrRow("FC_Frequency"))
			_structCompressorList(mintRecordCounter).CompressorPhase = Convert.ToByte(mdrRow("RT_Phase"))
			_structCompressorList(mintRecordCounter).CompressorProductType = Convert.ToString(mdrRow("RT_ProdType"))
			_structCompressorList(mintRecordCounter).CompressorPubCode = Convert.ToString(mdrRow("FC_PubCode"))
			_structCompressorList(mintRecordCounter).CompressorRefrigerant = clsCommonUtility.GetRefrigerant(Convert.ToString(mdrRow("FC_Refrigerant")))
			_structCompressorList(mintRecordCounter).CompressorRatingRefNo = Convert.ToString(mdrRow("FC_RatingRefNo"))
			' IIf evaluates both arguments, so the Fahrenheit conversion runs even in SI mode. The
			' column must therefore convert cleanly in either mode. The same holds for each IIf
			' below.
			_structCompressorList(mintRecordCounter).MaxEvap = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, Convert.ToInt32(mdrRow("RT_MaxEvap")), UnitConversion.UnitConvert(Convert.ToInt32(mdrRow("RT_MaxEvap")), UConversion.TEMP_C_F, 1))
			_structCompressorList(mintRecordCounter).MaxCond = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, Convert.ToInt32(mdrRow("RT_MaxCond")), UnitConversion.UnitConvert(Convert.ToInt32(mdrRow("RT_MaxCond")), UConversion.TEMP_C_F, 1))
			_structCompressorList(mintRecordCounter).AppMaxEvap = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, Convert.ToInt32(mdrRow("EvapTemp")), UnitConversion.UnitConvert(Convert.ToInt32(mdrRow("EvapTemp")), UConversion.TEMP_C_F, 1))
			_structCompressorList(mintRecordCounter).AppMaxCond = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, Convert.ToInt32(mdrRow("CondTemp")), UnitConversion.UnitConvert(Convert.ToInt32(mdrRow("CondTemp")), UConversion.TEMP_C_F, 1))
			_structCompressorList(mintRecordCounter).ConstRG = Convert.ToString(mdrRow("RT_ConstRG"))
			' Chillers that are rated by condition use the model's own evaporating temperature.
			' Every other path uses Te from PerformanceData.GlobalPerfConditions or
			' PerfConditions. Otherwise the superheat and return gas rules match in each branch.
			If (clsCommonUtility.SeldalixParent = EnumSeldalixParent.Chiller) Then
				If (clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.Condition) Then
					' A ConstRG value containing "y" in any case means the catalog return gas
					' temperature is held constant and superheat is derived from it. Otherwise the
					' catalog superheat is fixed and return gas is derived. For example, a return
					' gas of 20 with an evaporating temperature of -10 gives a superheat of 30.
					If _structCompressorList(mintRecordCounter).ConstRG.ToLower().Contains("y") Then
						_structCompressorList(mintRecordCounter).ReturnGas = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_ReturnGasTemp").ToString(), UnitConversion.UnitConvert(mdrRow("RT_ReturnGasTemp").ToString(), UConversion.TEMP_C_F, 1))
						_structCompressorList(mintRecordCounter).Superheat = _structCompressorList(mintRecordCounter).ReturnGas - dblCalcTemp(0)
					Else
						' Superheat and subcooling use the DT_C_F conversion, not the TEMP_C_F
						' conversion used for absolute temperatures.
						_structCompressorList(mintRecordCounter).Superheat = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_Superheat").ToString(), UnitConversion.UnitConvert(mdrRow("RT_Superheat").ToString(), UConversion.DT_C_F, 1))
						_structCompressorList(mintRecordCounter).ReturnGas = Val(dblCalcTemp(0)) + _structCompressorList(mintRecordCounter).Superheat
					End If
					' With the EVI flag set, the catalog subcooling is ignored and the automatic
					' subcooling value from clsCommonUtility is used.
					If Not PerformanceData.InputData.EVIFlag Then
						_structCompressorList(mintRecordCounter).Subcooling = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_Subcool").ToString(), UnitConversion.UnitConvert(mdrRow("RT_Subcool").ToString(), UConversion.DT_C_F, 1))
					Else
						_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
					End If
				Else
					' The global suction condition chooses the source. RtrnGasTmp takes catalog
					' values per model, while S0 and S20 take the user's PerfConditions.
					If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.RtrnGasTmp Then
						'Check Constant RG is Y/N.
						If _structCompressorList(mintRecordCounter).ConstRG.ToLower().Contains("y") Then
							_structCompressorList(mintRecordCounter).ReturnGas = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_ReturnGasTemp").ToString(), UnitConversion.UnitConvert(mdrRow("RT_ReturnGasTemp").ToString(), UConversion.TEMP_C_F, 1))
							_structCompressorList(mintRecordCounter).Superheat = _structCompressorList(mintRecordCounter).ReturnGas - PerformanceData.GlobalPerfConditions.Te
						Else
							_structCompressorList(mintRecordCounter).Superheat = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_Superheat").ToString(), UnitConversion.UnitConvert(mdrRow("RT_Superheat").ToString(), UConversion.DT_C_F, 1))
							_structCompressorList(mintRecordCounter).ReturnGas = PerformanceData.GlobalPerfConditions.Te + _structCompressorList(mintRecordCounter).Superheat
						End If
						If Not PerformanceData.InputData.EVIFlag Then
							_structCompressorList(mintRecordCounter).Subcooling = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_Subcool").ToString(), UnitConversion.UnitConvert(mdrRow("RT_Subcool").ToString(), UConversion.DT_C_F, 1))
						Else
							_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
						End If
					ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.S0 Then
						' Under S0, PerfConditions.ReturnGasTemp is an absolute return gas
						' temperature, so superheat is that value minus Te.
						_structCompressorList(mintRecordCounter).ReturnGas = PerfConditions.ReturnGasTemp
						_structCompressorList(mintRecordCounter).Superheat = PerfConditions.ReturnGasTemp - PerfConditions.Te
						If Not PerformanceData.InputData.EVIFlag Then
							' Without EVI, the automatic subcooling is used whenever it is not the
							' literal "NA". Otherwise the subcooling comes from
							' PerfConditions.SubcoolingTemp.
							If clsCommonUtility.AutomaticSubcooling <> "NA" Then
								_structCompressorList(mintRecordCounter).Subcooling = CType(clsCommonUtility.AutomaticSubcooling, Double)
							Else
								_structCompressorList(mintRecordCounter).Subcooling = PerfConditions.SubcoolingTemp
							End If
						Else
							_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
						End If
					ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.S20 Then
						' Under S20, the same PerfConditions.ReturnGasTemp property is read as a
						' superheat, and return gas is Te plus that value. For example, Te -10
						' with a value of 10 gives a return gas of 0.
						_structCompressorList(mintRecordCounter).Superheat = PerfConditions.ReturnGasTemp
						_structCompressorList(mintRecordCounter).ReturnGas = PerfConditions.Te + PerfConditions.ReturnGasTemp
						If Not PerformanceData.InputData.EVIFlag Then
							If clsCommonUtility.AutomaticSubcooling <> "NA" Then
								_structCompressorList(mintRecordCounter).Subcooling = CType(clsCommonUtility.AutomaticSubcooling, Double)
							Else
								_structCompressorList(mintRecordCounter).Subcooling = PerfConditions.SubcoolingTemp
							End If
						Else
							_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
						End If
					End If
				End If
			Else
				' The non-chiller path repeats the chiller by-model rules unchanged, using the
				' global Te for the RtrnGasTmp case.
				If PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.RtrnGasTmp Then
					'Check Constant RG is Y/N.
					If _structCompressorList(mintRecordCounter).ConstRG.ToLower().Contains("y") Then
						_structCompressorList(mintRecordCounter).ReturnGas = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_ReturnGasTemp").ToString(), UnitConversion.UnitConvert(mdrRow("RT_ReturnGasTemp").ToString(), UConversion.TEMP_C_F, 1))
						_structCompressorList(mintRecordCounter).Superheat = _structCompressorList(mintRecordCounter).ReturnGas - PerformanceData.GlobalPerfConditions.Te
					Else
						_structCompressorList(mintRecordCounter).Superheat = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_Superheat").ToString(), UnitConversion.UnitConvert(mdrRow("RT_Superheat").ToString(), UConversion.DT_C_F, 1))
						_structCompressorList(mintRecordCounter).ReturnGas = PerformanceData.GlobalPerfConditions.Te + _structCompressorList(mintRecordCounter).Superheat
					End If
					If Not PerformanceData.InputData.EVIFlag Then
						_structCompressorList(mintRecordCounter).Subcooling = IIf(clsCommonUtility.Unit = CommonUtility.EnumUnit.SI, mdrRow("RT_Subcool").ToString(), UnitConversion.UnitConvert(mdrRow("RT_Subcool").ToString(), UConversion.DT_C_F, 1))
					Else
						_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
					End If
				ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.S0 Then
					_structCompressorList(mintRecordCounter).ReturnGas = PerfConditions.ReturnGasTemp
					_structCompressorList(mintRecordCounter).Superheat = PerfConditions.ReturnGasTemp - PerfConditions.Te
					If Not PerformanceData.InputData.EVIFlag Then
						If clsCommonUtility.AutomaticSubcooling <> "NA" Then
							_structCompressorList(mintRecordCounter).Subcooling = CType(clsCommonUtility.AutomaticSubcooling, Double)
						Else
							_structCompressorList(mintRecordCounter).Subcooling = PerfConditions.SubcoolingTemp
						End If
					Else
						_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
					End If
				ElseIf PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.S20 Then
					_structCompressorList(mintRecordCounter).Superheat = PerfConditions.ReturnGasTemp
					_structCompressorList(mintRecordCounter).ReturnGas = PerfConditions.Te + PerfConditions.ReturnGasTemp

					If Not PerformanceData.InputData.EVIFlag Then
						If clsCommonUtility.AutomaticSubcooling <> "NA" Then
							_structCompressorList(mintRecordCounter).Subcooling = CType(clsCommonUtility.AutomaticSubcooling, Double)
						Else
							_structCompressorList(mintRecordCounter).Subcooling = PerfConditions.SubcoolingTemp
						End If
					Else
						_structCompressorList(mintRecordCounter).Subcooling = clsCommonUtility.AutomaticSubcooling
					End If
				End If
			End If
			_structCompressorList(mintRecordCounter).Status = mdrRow("Pub_Code_Description").ToString()
			_structCompressorList(mintRecordCounter).ProductType = mdrRow("Product_Type_Description").ToString()
			_structCompressorList(mintRecordCounter).ModelType = mdrRow("Type").ToString()

            _structCompressorList(mintRecordCounter).ApplicationAbbreviation = mdrRow("FC_Application").ToString()
			' RatedCapacity and CompressorCapacity both receive the compressor capacity. The
			' evaporator figures are kept separately in EvaporatorCapacity and EvaporatorEER.
			_structCompressorList(mintRecordCounter).RatedCapacity = dblCalculatedCapacity
			_structCompressorList(mintRecordCounter).CompressorCapacity = dblCalculatedCapacity
			_structCompressorList(mintRecordCounter).CompressorEER = dblCalculatedEER
			_structCompressorList(mintRecordCounter).EvaporatorCapacity = dblCalculatedEvapCapacity
			_structCompressorList(mintRecordCounter).EvaporatorEER = dblCalculatedEvapEER
			_structCompressorList(mintRecordCounter).NoOfUnloaders = mdrRow("NoOfUnloaders").ToString()
			_structCompressorList(mintRecordCounter).RatedPower = dblCalculatedPower
			' Format returns text with two decimals, so the current is stored already rounded; for
			' example, 12.345 becomes "12.35" (12.34 or 12.35, depending on the double).
			_structCompressorList(mintRecordCounter).RatedCurrent = Format(dblCalculatedCurrent, "0.00")
			_structCompressorList(mintRecordCounter).RatedMFRate = dblCalculatedRefrigerantFlowRate
			_structCompressorList(mintRecordCounter).IsentropicEfficiency = dblCalculatedIsenEfficiency
            ' A null locked-rotor column becomes 0. Otherwise Val parses the leading numeric part
            ' of the value.
            If IsDBNull(mdrRow("LRA")) Then
                _structCompressorList(mintRecordCounter).LRA = 0.0
            Else
                _structCompressorList(mintRecordCounter).LRA = Val(mdrRow("LRA"))

            End If

			' An empty FC_MCC zeroes all three derived values. Otherwise RLA is MCC divided by 1.4
			' and rounded to one decimal, RLA156 is MCC divided by 1.56 without rounding, and MCC
			' is the parsed value. For example, 28 gives an RLA of 20.0 and an RLA156 of about
			' 17.95.
			If (mdrRow("FC_MCC").ToString() = "") Then
				_structCompressorList(mintRecordCounter).RLA = 0
				_structCompressorList(mintRecordCounter).RLA156 = 0
				_structCompressorList(mintRecordCounter).MCC = 0
			Else
				_structCompressorList(mintRecordCounter).RLA = IIf((IsNumeric(Val(mdrRow("FC_MCC").ToString().Trim()))), Format(Val((mdrRow("FC_MCC").ToString().Trim())) / 1.4, "0.0"), 0)
				_structCompressorList(mintRecordCounter).RLA156 = IIf(IsNumeric(Val(mdrRow("FC_MCC").ToString().Trim())), Val(mdrRow("FC_MCC").ToString().Trim()) / 1.56, 0)
				_structCompressorList(mintRecordCounter).MCC = IIf(IsNumeric(Val(mdrRow("FC_MCC").ToString().Trim())), Val(mdrRow("FC_MCC").ToString().Trim()), 0)

			End If
			' An empty Unloader column gives 0. Any other text goes through CInt, which throws on
			' non-numeric input and so ends the fill in the silent Catch.
			_structCompressorList(mintRecordCounter).Unloader = If(mdrRow("Unloader").ToString() = "", 0, CInt(mdrRow("Unloader").ToString()))

			' A desired capacity of zero counts every model as a 100 percent match and avoids
			' dividing by zero.
			If _structCompressorSearchCriteria.CapacityDesired = 0 Then
				_structCompressorList(mintRecordCounter).MatchPercentage = 100
			Else
				' Evaporator capacity is compared when the design conditions are evaporator-based
				' or the performance conditions are not for a compressor. Otherwise compressor
				' capacity is compared. For example, 9500 against a desired 10000 gives "95.00".
				If mdlCommon.objProjectDetails.Design.Conditions.IsEvaporator Or Not PerfConditions.IsCompressor Then
					_structCompressorList(mintRecordCounter).MatchPercentage = Format(CType((CType(dblCalculatedEvapCapacity, Double) * 100) / _structCompressorSearchCriteria.CapacityDesired, Double), "0.00")
				Else
					_structCompressorList(mintRecordCounter).MatchPercentage = Format(CType((CType(dblCalculatedCapacity, Double) * 100) / _structCompressorSearchCriteria.CapacityDesired, Double), "0.00")
				End If
			End If

			' RatedEER is read from class-level fields, not from the EER parameters passed into
			' this method.
			If (PerfConditions.IsCompressor) Then
				_structCompressorList(mintRecordCounter).RatedEER = mdblCalculatedEER
			Else

				_structCompressorList(mintRecordCounter).RatedEER = mdblCalculatedEvapEER
			End If

			' These are the raw coefficient columns and template from the rating table, copied
			' unchanged so that later calculations can reuse them for this model.
			_structCompressorList(mintRecordCounter).RT_C0 = mdrRow("RT_C0")
			_structCompressorList(mintRecordCounter).RT_C1 = mdrRow("RT_C1")
			_structCompressorList(mintRecordCounter).RT_C2 = mdrRow("RT_C2")
			_structCompressorList(mintRecordCounter).RT_C3 = mdrRow("RT_C3")
			_structCompressorList(mintRecordCounter).RT_C4 = mdrRow("RT_C4")
			_structCompressorList(mintRecordCounter).RT_C5 = mdrRow("RT_C5")
			_structCompressorList(mintRecordCounter).RT_C6 = mdrRow("RT_C6")
			_structCompressorList(mintRecordCounter).RT_C7 = mdrRow("RT_C7")
			_structCompressorList(mintRecordCounter).RT_C8 = mdrRow("RT_C8")
			_structCompressorList(mintRecordCounter).RT_C9 = mdrRow("RT_C9")
			_structCompressorList(mintRecordCounter).RT_W0 = mdrRow("RT_W0")
			_structCompressorList(mintRecordCounter).RT_W1 = mdrRow("RT_W1")
			_structCompressorList(mintRecordCounter).RT_W2 = mdrRow("RT_W2")
			_structCompressorList(mintRecordCounter).RT_W3 = mdrRow("RT_W3")
			_structCompressorList(mintRecordCounter).RT_W4 = mdrRow("RT_W4")
			_structCompressorList(mintRecordCounter).RT_W5 = mdrRow("RT_W5")
			_structCompressorList(mintRecordCounter).RT_W6 = mdrRow("RT_W6")
			_structCompressorList(mintRecordCounter).RT_W7 = mdrRow("RT_W7")
			_structCompressorList(mintRecordCounter).RT_W8 = mdrRow("RT_W8")
			_structCompressorList(mintRecordCounter).RT_W9 = mdrRow("RT_W9")
			_structCompressorList(mintRecordCounter).RT_Template = mdrRow("RT_Template")
			' A null family column is stored as the text "No Family". FC_Family below follows the
			' same rule.
			_structCompressorList(mintRecordCounter).CompressorFamily = IIf(IsDBNull(mdrRow("CompressorFamily")), "No Family", mdrRow("CompressorFamily"))
			_structCompressorList(mintRecordCounter).MinCondTemp = dblCondensingPointMin
			_structCompressorList(mintRecordCounter).ModulatedDisplay = ISModulatedDisplay(_structCompressorList(mintRecordCounter).CompressorModelNo)
			_structCompressorList(mintRecordCounter).EconoSubcooling = clsCommonUtility.AutomaticSubcooling
			_structCompressorList(mintRecordCounter).HorsePower = IIf(IsDBNull(mdrRow("HorsePower")), 0, mdrRow("HorsePower"))
			_structCompressorList(mintRecordCounter).FCUnloader1 = mdrRow("FCUnloader1")
			_structCompressorList(mintRecordCounter).FCUnloader2 = mdrRow("FCUnloader2")
			' Concatenating with an empty string turns a DBNull tandem value into an empty string.
			_structCompressorList(mintRecordCounter).FCTandems = mdrRow("FCTandem") & ""
			_structCompressorList(mintRecordCounter).FC_Family = IIf(IsDBNull(mdrRow("FCFamily")), "No Family", mdrRow("FCFamily"))
			_structCompressorList(mintRecordCounter).OilCooler = GetOilCoolerInfo(Convert.ToString(mdrRow("FC_Model")), _structCompressorList(mintRecordCounter).CompressorProductType, mdrRow("FC_Application").ToString())

            ' Models whose number starts with "zw", in any case, take the compressor capacity
            ' directly as CHR. All other models compute CHR from the row through CalcCHR.
            If mdrRow("FC_Model").ToString().ToLower().StartsWith("zw") Then
                _structCompressorList(mintRecordCounter).CHR = dblCalculatedCapacity
            Else
                _structCompressorList(mintRecordCounter).CHR = CalcCHR(mdrRow)

            End If

			' Only rack selections fill the left-side display columns and the subcooling and AEER
			' figures. For other parents these fields keep their previous values.
			If (clsCommonUtility.SeldalixParent = EnumSeldalixParent.Rack) Then
				_structCompressorList(mintRecordCounter).CompNumber_Left_KW = ""
				_structCompressorList(mintRecordCounter).SuctionGroup_Left_KW = CStr("")
				_structCompressorList(mintRecordCounter).Position_Left_KW = ""
				_structCompressorList(mintRecordCounter).EvapSuperheat_Left_KW = CStr(PerformanceData.GlobalPerfConditions.EvapSuperheat)
				_structCompressorList(mintRecordCounter).LiqTemp_Left_KW = mdblLiquidTemp.ToString()
				_structCompressorList(mintRecordCounter).NaturalSubcooling_Left_KW = CStr(clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp)
				_structCompressorList(mintRecordCounter).CurrentlyUnused_Left_KW = CStr("")
				' Subcooling capacities are computed only outside the mechanical tab. When
				' subcooling is required, capacity comes from the mass flow and the subcooling set
				' earlier in this method. The condenser and natural parts are taken from
				' intCondSCCap and intNaturalSCCap only when their settings are above zero.
				If clsCommonUtility.ISMechanicalTab = False Then
					If mdlCommon.objProjectDetails.Design.Subcooling.IsRequired Then
						_structCompressorList(mintRecordCounter).SubcoolingCapacity = CalculateSubcoolingCapacity(_structCompressorList(mintRecordCounter).RatedMFRate, _structCompressorList(mintRecordCounter).Subcooling)
						If clsCommonUtility.SetCondSubool > 0 Then
							_structCompressorList(mintRecordCounter).CondSCCap = intCondSCCap
						Else
							_structCompressorList(mintRecordCounter).CondSCCap = 0
						End If


						If mdlCommon.objProjectDetails.Design.Subcooling.NaturalTemp > 0 Then
							_structCompressorList(mintRecordCounter).NaturalSCCap = intNaturalSCCap
						Else
							_structCompressorList(mintRecordCounter).NaturalSCCap = 0
						End If
					Else
						If mdlCommon.objProjectDetails.Design.VICompressors.YesVI Then
							' For VI compressors with neither natural nor condenser subcooling
							' set, the subcooling capacity is the economizer load. Otherwise the
							' same mass-flow calculation and zero checks apply as in the
							' required-subcooling case.
							If clsCommonUtility.ObjProjectInfo.Design.Subcooling.NaturalTemp = 0 And clsCommonUtility.SetCondSubool = 0 Then
								_structCompressorList(mintRecordCounter).SubcoolingCapacity = mdblEconomizerLoad
							Else
								_structCompressorList(mintRecordCounter).SubcoolingCapacity = CalculateSubcoolingCapacity(_structCompressorList(mintRecordCounter).RatedMFRate, _structCompressorList(mintRecordCounter).Subcooling)
								If clsCommonUtility.SetCondSubool > 0 Then
									_structCompressorList(mintRecordCounter).CondSCCap = intCondSCCap
								Else
									_structCompressorList(mintRecordCounter).CondSCCap = 0
								End If

								If mdlCommon.objProjectDetails.Design.Subcooling.NaturalTemp > 0 Then
									_structCompressorList(mintRecordCounter).NaturalSCCap = intNaturalSCCap
								Else
									_structCompressorList(mintRecordCounter).NaturalSCCap = 0
								End If
							End If
						End If
					End If
				End If

				' AEER is calculated from the row only when the AEER column option is on and the
				' CO2 medium flag is off.
				If (clsCommonUtility.colCust_CompAEER And Not clsCommonUtility.IsCo2Med) Then
					_structCompressorList(mintRecordCounter).AEER = Me.CalcAEER(mdrRow)
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub

#End Region

End Class
