' Builds one refrigerant rating table for a single rating configuration and stores it in the
' reports database. CreateTablesWithRatingRefNo fills a fresh InputData through GetRatings and
' works out the suction mode, subcooling, voltage code and evaporating/condensing strings. It
' loads the envelope for UseTemplate and asks clsCommonUtility.objPerfDll for the grid
' (RatingTable) and the header text (TableHeaders). It reads labels from RatingTableHeader,
' empties SampleRate1_Notes and SampleRate1, inserts one notes row, then hands the grid to
' InitData and TransferDataToAccess. State is shared through InputData, TeString/TcString,
' UseTemplate, DefaultUnitsTextVal, LoadedText and clsCommonUtility, so the order of steps
' matters. Option Strict Off lets the Object results of IIf be assigned straight to Double and
' String variables.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient
Imports CommonUtility

Partial Public Class PerformanceData

	''' <summary>
	''' Builds one rating table: it sets superheat or return gas, subcooling and voltage, calls the
	''' engine, then rewrites SampleRate1 and SampleRate1_Notes. Any exception is passed on to the
	''' caller by the outer Catch.
	''' </summary>
	Public Sub CreateTablesWithRatingRefNo(ByVal PerfConditions As PerformanceConditions, Optional ByVal intEvapStep As Integer = 0, Optional ByVal intCondStep As Integer = 0, Optional ByVal strTempTeString As String = "", Optional ByVal strTempTcString As String = "", Optional ByVal IsEvapcondStepsCommitted As Boolean = False, Optional ByVal NewModel As Boolean = False)

		'***********************************************************************
		' This function calls the Perfdll to create an array of data for a
		'  specific configuration.  The array data is then saved into the data
		'  strings which are needed to transfer the data to Excel-based tables.
		'
		' CALLED BY: sub GetPerf,ModifyRating, RefreshAllFiles
		'
		' CALLS: subs TransferDataToAccess,GetRatings,GetEnvTableData-->
		'        GetEnvTable, InitData,Perfdll
		'***********************************************************************

		Dim strVsubc As String = ""
		Dim strUseVoltCode As String = ""
		Dim intSubcoolStatic As Double
		Dim sngRG_SH As Double = 0
		Dim bMetric As Boolean
		Dim sngMaxAmbient As Double
		Dim sngMinAmbient As Double
		Dim strMidDew As String = ""
		Dim strEnv As String = ""
		Try
			' InputData is replaced with a fresh Inputs before GetRatings runs, so no InputData
			' field set by an earlier call survives into this one.
			InputData = New Inputs
			GetRatings(PerfConditions, NewModel)

			strVsubc = SetDefaultParameterValue(InputData.ConstRG, Me.InputData.EVIFlag)

			'13791
			If clsCommonUtility.SeldalixParent = EnumSeldalixParent.Parent Then
				' strVsubc is the suction mode code passed to the engine. On the Parent path it is
				' "RG" when ConstRG contains a "y" anywhere, in any case, else "SH". On the other
				' path EVI models get the same choice, and non-EVI models always get "Y".
				If InputData.ConstRG.ToLower.Contains("y") Then
					strVsubc = "RG"
				Else
					strVsubc = "SH"
				End If

			Else
				If InputData.EVIFlag = True Then
					If InputData.ConstRG.ToLower.Contains("y") Then
						strVsubc = "RG"
					Else
						strVsubc = "SH"
					End If

				Else
					strVsubc = "Y"
				End If
			End If

			'15688
			If PerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
				' IIf evaluates both arms, so RG_File, SH_File and SC_File must convert to Double
				' even when the unit is IP; a non-numeric value throws and is passed on. Return
				' gas uses the DegreeFahrenheit conversion, while superheat and subcooling use
				' TwoDeltaT.
				sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
				InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
			Else
				sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SH_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SH_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
				InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))

			End If

			' Every branch below assigns both sngRG_SH and InputData.Subcool, so the values from
			' here on are the ones used. A ConstSuperHeat flag starting with "y" after trimming
			' picks SH_File. Any other flag, including ConstRG "y", picks RG_File.
			If clsCommonUtility.SeldalixParent = EnumSeldalixParent.SELDALIX Then
				If PerfConditions.SuctionCondition = enumSuctionCondition.DefaultSettings Then
					If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
						sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SH_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SH_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
						InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
						sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
						InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					Else
						sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
						InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					End If
				Else
					If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
						sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SH_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SH_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
						InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
						sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
						InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					Else
						sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
						InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					End If
				End If

			Else
				If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
					sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SH_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SH_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
				ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
					sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
					InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
				Else
					sngRG_SH = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.RG_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.RG_File), UConversion.DegreeFahrenheit, UnitConversion.EnumUnitConversion.SI_To_IP))
					InputData.Subcool = IIf(clsCommonUtility.Unit = EnumUnit.Ip, InputData.SC_File, UnitConversion.UnitConvert(Convert.ToDouble(InputData.SC_File), UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
				End If
			End If


			' A Nothing or blank NominalVoltage both ask GetUseVoltCode for the code of an empty
			' string.
			If Not InputData.NominalVoltage Is Nothing Then
				If InputData.NominalVoltage.Trim <> "" Then
					strUseVoltCode = GetUseVoltCode(InputData.NominalVoltage)
					InputData.UseVoltCode = strUseVoltCode
				Else
					strUseVoltCode = GetUseVoltCode("")
					InputData.UseVoltCode = strUseVoltCode
				End If
			Else
				strUseVoltCode = GetUseVoltCode("")
				InputData.UseVoltCode = strUseVoltCode
			End If
			' Only InputData.UseVoltCode is rewritten to the fixed TA5 text. The local
			' strUseVoltCode keeps the code from GetUseVoltCode, and that local is what
			' RatingTable, TableHeaders and DetermineAmpFactor receive.
			If InputData.UseVoltCode.Contains("TA5") Then
				InputData.UseVoltCode = "TA5    230-3-60"
			End If
			' Load table.  Note: This procedure is in PerfData.vb
			If UseTemplate Is Nothing Then Exit Sub

			GetEnvTableData(UseTemplate, clsCommonUtility.UseMetric)


			Dim TeTc As String = ""

			Dim strColumns As String = "|"
			Dim strTempTe() As String
			Dim index As Integer

			' Create strColumns variable.  This string (= "|...|...|...|...|\t")
			'  is formatted so that the Fortran code in Perfdll can parse it.
			For index = 0 To 9
				' The loop joins the ten entries of CC between pipes, for example "|a|b|...|j|".
				' When all ten are empty the result is eleven pipes, "|||||||||||", which the EVI
				' check further down looks for.
				strColumns = (strColumns & CC(index) & "|")
			Next index

			' strTCValue is built from the evaporating string the table will use: strTempTeString
			' when both steps are positive, else TeString. Empty pieces from leading or trailing pipes are skipped, and
			' any other non-numeric piece makes CDbl throw. Example: "|20|-10|0|" gives
			' "|-10|0|20|".
			strTempTe = If(intEvapStep > 0 And intCondStep > 0, strTempTeString, TeString).Split("|")

			Dim sorted As New System.Collections.ArrayList
			Dim i As Integer

			For i = 0 To strTempTe.Length - 1
				If strTempTe(i) <> "" Then
					sorted.Add(CDbl(strTempTe(i)))
				End If
			Next

			sorted.Sort()
			Dim strTCValue As String = "|"
			For i = 0 To sorted.Count - 1
				strTCValue = strTCValue & sorted(i) & "|"
			Next

			' For EVI models intSubcoolStatic keeps the subcooling chosen above, or
			' PerfConditions.SubcoolingTemp on the SELDALIX ByModel path. InputData.Subcool is
			' then replaced by clsCommonUtility.SetCondSubool. Both ambient limits become 10,
			' converted with TwoDeltaT in SI, with bMetric True and strEnv "Auto". Non-EVI models
			' leave the limits at 0, strEnv empty and bMetric False.
			If InputData.EVIFlag = True Then
				If clsCommonUtility.SeldalixParent = EnumSeldalixParent.SELDALIX Then
					If clsCommonUtility.ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.ByCond Then

						bMetric = True
						intSubcoolStatic = InputData.Subcool

						InputData.Subcool = clsCommonUtility.SetCondSubool       'Added for TFS 14660

						sngMaxAmbient = IIf(clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))

						sngMinAmbient = IIf(clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))


						strEnv = "Auto"

					Else

						bMetric = True
						intSubcoolStatic = PerfConditions.SubcoolingTemp

						InputData.Subcool = clsCommonUtility.SetCondSubool       'Added for TFS 14660

						sngMaxAmbient = IIf(clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))

						sngMinAmbient = IIf(clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))


						strEnv = "Auto"

					End If
				Else


					bMetric = True
					intSubcoolStatic = InputData.Subcool
					InputData.Subcool = clsCommonUtility.SetCondSubool         'Added for TFS 14660
					sngMaxAmbient = IIf(clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					sngMinAmbient = IIf(clsCommonUtility.Unit = EnumUnit.Ip, 10, UnitConversion.UnitConvert(10, UConversion.TwoDeltaT, UnitConversion.EnumUnitConversion.SI_To_IP))
					strEnv = "Auto"

				End If
			Else
				intSubcoolStatic = InputData.Subcool
			End If
			' Example: "R-404A" becomes "404A", which differs from "410A", so an HG rating with it
			' sends zero subcooling. It also gets "SH" or "RG" from ConstSuperHeat, overriding the
			' strVsubc chosen at the top. "R-410A" keeps its values.
			If InputData.Application = "HG" And InputData.Refrigerant.Replace("R-", "") <> "410A" Then
				intSubcoolStatic = 0
				InputData.Subcool = Nothing
				If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
					strVsubc = "SH"
				Else
					strVsubc = "RG"
				End If
			End If

			' Example traces: steps (5,10) take the last branch, which uses the passed strings and
			' also publishes them to TcString_List/TeString_List. Steps (3,10) use the passed
			' strings without publishing them. Steps (0,0) keep the current TeString/TcString and
			' publish those. In every case the choice agrees with the string used for strTCValue
			' above, since (5,10) are both positive.
			If intEvapStep <> 5 Or intCondStep <> 10 Then
				If intEvapStep > 0 And intCondStep > 0 Then
					TcString = strTempTcString
					TeString = strTempTeString
				Else
					TcString = TcString
					TeString = TeString
					'  'Tfs 7730  set properties here and getting valies from this properties
					clsCommonUtility.TcString_List = TcString
					clsCommonUtility.TeString_List = TeString

				End If
			Else
				TcString = strTempTcString
				TeString = strTempTeString
				'Tfs 7730
				clsCommonUtility.TcString_List = strTempTcString
				clsCommonUtility.TeString_List = strTempTeString
			End If

			' RG_SH and SC are stored on InputData before the engine call, while the same values
			' are also passed to RatingTable as arguments.
			InputData.RG_SH = sngRG_SH
			InputData.SC = intSubcoolStatic
			Dim b407C As Boolean = IIf(InputData.Refrigerant.Contains("407C"), True, False)


			' For EVI models whose ten CC entries are all empty, a fixed set of ten values
			' replaces the column string sent to RatingTable.
			If InputData.EVIFlag = True Then
				If strColumns = "|||||||||||" Then
					strColumns = "|129.4159195|1.617544326|-3.216978152|0.011476326|-0.012565001|0.031184344|-1.08035E-05|-0.000135449|3.84099E-05|-8.67616E-05|"
				End If
			End If

			' AppCode must be set on the engine object before RatingTable runs.
			clsCommonUtility.objPerfDll.AppCode = InputData.Application
			' do the rating table creation below - before was still in the else clause, but when
			' rating outside of MF program the model may or may not contain an eci flag...
			If InputData.Application.ToLower = "tc" Then
				If clsCommonUtility.IsTranscritical Then
					' Refrigerant must contain a hyphen, as in "R-404A", which gives "404A". A
					' name without one makes GetValue(1) throw, and the outer Catch passes that
					' on. The same split is used for TableHeaders.
					TeTc = clsCommonUtility.objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant.Split("-").GetValue(1).ToString, _
					 sngRG_SH, intSubcoolStatic, strVsubc, b407C, InputData.MidDew, strUseVoltCode, _
					 InputData.Frequency, InputData.SC_File, InputData.RG_File, InputData.SH_File, InputData.ConstSuperHeat, InputData.CapacityCoeff, _
					 InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH, InputData.EnvString, _
					InputData.RestrictEnvString, InputData.EnvRestrictNotes, "A", clsCommonUtility.UseMetric, clsCommonUtility.UUnitCapacity, _
					clsCommonUtility.UUnitMassFlow, strColumns, InputData.EconBaseRRNo, _
					InputData.Subcool, sngMaxAmbient, sngMinAmbient, strEnv, bMetric, UseTemplate, InputData.RoundingMethod, InputData.Model, False, 1305)

				Else

					TeTc = clsCommonUtility.objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant.Split("-").GetValue(1).ToString, _
					 sngRG_SH, intSubcoolStatic, strVsubc, b407C, InputData.MidDew, strUseVoltCode, _
					 InputData.Frequency, InputData.SC_File, InputData.RG_File, InputData.SH_File, InputData.ConstSuperHeat, InputData.CapacityCoeff, _
					 InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH, InputData.EnvString, _
					InputData.RestrictEnvString, InputData.EnvRestrictNotes, "A", clsCommonUtility.UseMetric, clsCommonUtility.UUnitCapacity, _
					clsCommonUtility.UUnitMassFlow, strColumns, InputData.EconBaseRRNo, _
					InputData.Subcool, sngMaxAmbient, sngMinAmbient, strEnv, bMetric, UseTemplate, InputData.RoundingMethod, InputData.Model, False, 1305)

				End If
			Else
				' The rating reference number matches only as a whole comma-separated entry, so the list
				' needs a comma after every entry, including the last. UseNewSITEquation is set
				' only on this non-TC path, so the TC path runs with whatever value was left from
				' before.
				If ("," + clsCommonUtility.NewSITRatingRefNumbers).Contains("," + Me.InputData.RatingRefNo + ",") Then
					clsCommonUtility.objPerfDll.UseNewSITEquation = True
				Else
					clsCommonUtility.objPerfDll.UseNewSITEquation = False
				End If
				TeTc = clsCommonUtility.objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant.Split("-").GetValue(1).ToString, _
				   sngRG_SH, intSubcoolStatic, strVsubc, b407C, InputData.MidDew, strUseVoltCode, _
				   InputData.Frequency, InputData.SC_File, InputData.RG_File, InputData.SH_File, InputData.ConstSuperHeat, InputData.CapacityCoeff, _
				   InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, InputData.TestedVolts, InputData.Phase, InputData.ProdType, InputData.CFH, InputData.EnvString, _
				   InputData.RestrictEnvString, InputData.EnvRestrictNotes, "A", clsCommonUtility.UseMetric, clsCommonUtility.UUnitCapacity, _
				clsCommonUtility.UUnitMassFlow, strColumns, InputData.EconBaseRRNo, _
			   InputData.Subcool, sngMaxAmbient, sngMinAmbient, strEnv, bMetric, UseTemplate, InputData.RoundingMethod, InputData.Model, False, 1305)

			End If

			Dim strAppCode As String = String.Empty
			strAppCode = clsCommonUtility.objPerfDll.TableHeaders(InputData.Model, InputData.Refrigerant.Split("-").GetValue(1).ToString, strVsubc, InputData.Application, InputData.MidDew, InputData.ConstSuperHeat, strUseVoltCode, InputData.TestedVolts, InputData.PubPerfNo,
			InputData.Subcool, InputData.SC_File, sngRG_SH, InputData.RG_File, InputData.SH_File, False, InputData.Ambient, clsCommonUtility.UseMetric, clsCommonUtility.UUnitCapacity, clsCommonUtility.UUnitMassFlow, InputData.EnvRestrictNotes, InputData.TwoStgwSC, 1.0F, InputData.Booster, "", "", InputData.Accuracy, InputData.Frequency, InputData.Phase, InputData.ProdType, InputData.TestedVolts)

			' TableHeaders returns a pipe-separated string, and pieces 2 to 6 and 14 are read by
			' position. It must yield at least fifteen pieces, or the index throws. The leading
			' pipe in the engine's format makes piece 0 empty.
			Dim strHeaderList() As String = strAppCode.Split("|")
			InputData.ReportHeaderReturnGas = strHeaderList(2)
			InputData.ReportHeaderSubcooling = strHeaderList(3)
			InputData.ReportHeaderAmbient = strHeaderList(4)
			InputData.ReportFooterCode = strHeaderList(5)
			InputData.ReportFooterNoteLine2 = strHeaderList(6)
			InputData.ReportFooterNoteLine1 = strHeaderList(14)

			'Original Values
			Dim RatingTabCol1 As String = ""
			Dim RatingTabCol2 As String = ""
			Dim combinedString As String = String.Empty
			Dim HeaderArray() As String
			Dim C2 As String = String.Empty
			Dim C3 As String = String.Empty

			' The template is quoted through EscapeSqlText, and only the first returned row is
			' read. If no row is returned, the header values below keep their defaults.
			Dim dtCurrentHeaders As DataTable = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, _
				CommandType.Text, " Select * from RatingTableHeader where Template='" & EscapeSqlText(UseTemplate.Trim) & "'")
			If dtCurrentHeaders.Rows.Count > 0 Then
				combinedString = dtCurrentHeaders.Rows(0)("HeaderLabel1").ToString() & " " & dtCurrentHeaders.Rows(0)("HeaderLabel2").ToString()
				C2 = IIf(IsDBNull(dtCurrentHeaders.Rows(0)("MiscHeaderLabelBox")), "NULL", dtCurrentHeaders.Rows(0)("MiscHeaderLabelBox").ToString())
				C3 = IIf(IsDBNull(dtCurrentHeaders.Rows(0)("MiscHeaderLabel2")), "NULL", dtCurrentHeaders.Rows(0)("MiscHeaderLabel2").ToString())
				HeaderArray = combinedString.Split(" ")
			End If

			' value in case no records are returned (Excel report)
			Dim C4 As String = "NA"
			Dim C5 As String = "NA"
			Dim C6 As String = "NA"
			Dim C7 As String = "NA"

			' C4 to C7 hold the text sent to the notes row. They are "NA" when the template has no
			' header row, and the literal text "NULL" when a column is DBNull.
			If dtCurrentHeaders.Rows.Count > 0 Then
				C4 = IIf(IsDBNull(dtCurrentHeaders.Rows(0)("HeaderLabel1")), "NULL", dtCurrentHeaders.Rows(0)("HeaderLabel1").ToString())
				C5 = IIf(IsDBNull(dtCurrentHeaders.Rows(0)("HeaderLabel2")), "NULL", dtCurrentHeaders.Rows(0)("HeaderLabel2").ToString())
				C6 = IIf(IsDBNull(dtCurrentHeaders.Rows(0)("MiscHeaderLabelBox")), "NULL", dtCurrentHeaders.Rows(0)("MiscHeaderLabelBox").ToString())
				C7 = IIf(IsDBNull(dtCurrentHeaders.Rows(0)("MiscHeaderLabel2")), "NULL", dtCurrentHeaders.Rows(0)("MiscHeaderLabel2").ToString())
			End If


			' The order of the replacements matters, because later patterns see the output of
			' earlier ones. Example: "Mass Flow:lbs/hr" becomes "Mass Flow:lb/hr" and then "Mass
			' Flow: lb/hr". Text made by "(" into " (" no longer matches "Current (", so that
			' later replacement only sees text that the earlier step left unchanged.
			InputData.ReportFooterNoteLine2 = InputData.ReportFooterNoteLine2.Replace("Btu/Watt-hr", "Btu/Wh").Replace("Watts", "W").Replace("lbs", "lb").Replace(":", ": ").Replace("(", " (").Replace(": Isen", ":  Isen").Replace("g/s", "gm/s").Replace("Current (", "Current  (").Replace("Liquid Temp", "Liquid Temp.")
			dtCurrentHeaders.Dispose()
			Dim strFooterNomecl As String = ""
			Dim strFooterNomecl1 As String
			Dim strFooterNoment As String

			strFooterNomecl1 = "NON-STANDARD CONDITIONS: Nominal Performance Values (±10%) based on 72 hours run-in.  Subject to change without notice."
			strFooterNoment = "Nominal Performance Values (±5%) based on 72 hours run-in.  Subject to change without notice."

			If InputData.Accuracy = 10 Then
				' The base footer contains only one "5", so the Replace changes "±5%" into "±10%"
				' and leaves the rest as it is.
				strFooterNomecl = strFooterNoment.Replace("5", "10")
			Else
				strFooterNomecl = strFooterNoment
			End If

			' Voltage codes starting with "42C" get no current note. Every other code gets "
			' Current @ N V", where N is TestedVolts divided by the engine's amp factor and
			' rounded to a whole number. For example, 230 with a factor of 1 gives "Current @ 230
			' V".
			If Left(strUseVoltCode, 3) = "42C" Then  ' Added for TFS Bug #1526
			Else
				Dim Str1 As String = ""
				Dim ActualTestedVolts As Double = InputData.TestedVolts

				Dim Amp As Double = clsCommonUtility.objPerfDll.DetermineAmpFactor(InputData.TestedVolts, InputData.Frequency, strUseVoltCode, InputData.Phase, InputData.ProdType)
				Str1 = Math.Round(ActualTestedVolts / Amp, 0)
				strFooterNomecl &= "  Current @ " & Str1 & " V"

			End If

			' Axis labels depend on the unit system and, for IP, on whether the pressure unit text
			' is exactly "Gage Pressure (psig)". For 407C, MidDew "M" and "D" give the same labels
			' as other refrigerants, but any other MidDew leaves both labels empty. 704A always
			' switches to suction and discharge pressure labels.
			If clsCommonUtility.Unit = EnumUnit.Ip Then
				If clsCommonUtility.UPressureUnit = "Gage Pressure (psig)" Then
					If InputData.Refrigerant.Contains("407C") Then
						If InputData.MidDew = "M" Then
							RatingTabCol1 = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
							RatingTabCol2 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
						ElseIf InputData.MidDew = "D" Then
							RatingTabCol1 = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
							RatingTabCol2 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
						End If
					Else
						RatingTabCol1 = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psig)"
						RatingTabCol2 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psig)"
					End If
					If InputData.Refrigerant.Contains("704A") Then
						RatingTabCol1 = "                            Suction Pressure, psig"
						RatingTabCol2 = " Discharge Pressure, psig"
					End If
				Else
					If InputData.Refrigerant.Contains("407C") Then
						If InputData.MidDew = "M" Then
							RatingTabCol1 = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
							RatingTabCol2 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
						ElseIf InputData.MidDew = "D" Then
							RatingTabCol1 = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
							RatingTabCol2 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
						End If
					Else
						RatingTabCol1 = "Evaporating Temperature  °F (Sat. Dew Pt. Pressure, psia)"
						RatingTabCol2 = " Condensing Temperature °F (Sat. Dew Pt. Pressure, psia)"
					End If
					If InputData.Refrigerant.Contains("704A") Then
						RatingTabCol1 = "                            Suction Pressure, psia"
						RatingTabCol2 = " Discharge Pressure, psia"
					End If

				End If
			Else
				If InputData.Refrigerant.Contains("407C") Then
					If InputData.MidDew = "M" Then
						RatingTabCol1 = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
						RatingTabCol2 = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
					ElseIf InputData.MidDew = "D" Then
						RatingTabCol1 = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
						RatingTabCol2 = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
					End If
				Else
					RatingTabCol1 = "Evaporating Temperature  °C (Sat. Dew Pt. Pressure, bar)"
					RatingTabCol2 = " Condensing Temperature °C (Sat. Dew Pt. Pressure, bar)"
				End If
				If InputData.Refrigerant.Contains("704A") Then
					RatingTabCol1 = "                            Suction Pressure, bar"
					RatingTabCol2 = " Discharge Pressure, bar"
				End If
			End If

			Call SetFooterUnitsNote(InputData.Refrigerant, InputData.ReportFooterNoteLine2)

			' The reports connection is used only for clearing. The insert further down goes
			' through clsDataAccessLayer with the same connection string.
			Dim cnAccess As New OleDb.OleDbConnection(clsCommonUtility.ConnectionStringReports)
			Dim cmdAccess As OleDb.OleDbCommand

			' Both report tables are emptied on every run, so they only ever hold one rating
			' table. Errors while clearing are passed on and the insert does not run.
			Try ' Clear out data

				If cnAccess.State = ConnectionState.Closed Then cnAccess.Open()
				cmdAccess = cnAccess.CreateCommand
				cmdAccess.CommandText = " Delete from SampleRate1_Notes "
				cmdAccess.ExecuteNonQuery()

				cmdAccess.CommandText = " Delete from SampleRate1 "
				cmdAccess.ExecuteNonQuery()
				cnAccess.Close()
			Catch ex As Exception
				Throw
			Finally
				cnAccess.Close()
			End Try

			Try

				Dim strSH As String
				Dim sngAmbient As String
				Dim strSC As String
				Dim strLine As String = ""

				' In SI, superheat is labelled in K and return gas in °C. Any superheat flag not
				' starting with "y" is labelled Return Gas, whether ConstRG is set or not.
				If InputData.ConstSuperHeat.Trim.ToLower.StartsWith("y") Then
					If clsCommonUtility.Unit = EnumUnit.Ip Then
						strSH = sngRG_SH.ToString & " °F Superheat"
					Else
						strSH = sngRG_SH.ToString & " K Superheat"
					End If
				ElseIf InputData.ConstRG.Trim.ToLower.StartsWith("y") Then
					If clsCommonUtility.Unit = EnumUnit.Ip Then
						strSH = sngRG_SH.ToString & " °F Return Gas"
					Else
						strSH = sngRG_SH.ToString & " °C Return Gas"
					End If
				Else
					If clsCommonUtility.Unit = EnumUnit.Ip Then
						strSH = sngRG_SH.ToString & " °F Return Gas"
					Else
						strSH = sngRG_SH.ToString & " °C Return Gas"
					End If
				End If
				If clsCommonUtility.Unit = EnumUnit.Ip Then
					sngAmbient = InputData.Ambient.ToString & " °F Ambient Air Over"
				Else
					sngAmbient = InputData.Ambient.ToString & " °C Ambient Air Over"
				End If
				' The subcooling shown is InputData.Subcool as it stands now. That may be
				' SetCondSubool for EVI models or Nothing for HG ratings, not the file value. VI
				' models always show "Actual Subcooling".
				If clsCommonUtility.VI_NONVI = EnumVI_NONVI.NONVI Then
					If clsCommonUtility.Unit = EnumUnit.Ip Then
						strSC = InputData.Subcool.ToString & " F Subcooling"
					Else
						strSC = InputData.Subcool.ToString & " K Subcooling"
					End If
				Else
					If clsCommonUtility.Unit = EnumUnit.Ip Then
						strSC = "Actual Subcooling"
					Else
						strSC = "Actual Subcooling"
					End If
				End If

				' Only the first matching word, checked in the order border, boxed, bold, is
				' changed to "Blue". For example, "Boxed and Bold values" becomes "Blue and Bold
				' values". Missing notes give "Null", and ratings without envelope restriction
				' give "NULL".
				If InputData.EnvRestrictFlag = True Then
					If InputData.EnvRestrictNotes Is Nothing Then
						strLine = "Null"
					ElseIf InputData.EnvRestrictNotes.ToLower.Contains("border") Then
						' Both the test and the Replace ignore case.
						strLine = Replace(InputData.EnvRestrictNotes, "Border", "Blue", 1, -1, CompareMethod.Text)
					ElseIf InputData.EnvRestrictNotes.ToLower.Contains("boxed") Then
						strLine = Replace(InputData.EnvRestrictNotes, "Boxed", "Blue", 1, -1, CompareMethod.Text)
					ElseIf InputData.EnvRestrictNotes.ToLower.Contains("bold") Then
						strLine = Replace(InputData.EnvRestrictNotes, "Bold", "Blue", 1, -1, CompareMethod.Text)
					Else
						strLine = InputData.EnvRestrictNotes
					End If
				Else
					strLine = "NULL"
				End If

				' DefaultUnitsTextVal is filled only while it is empty. Once set, later runs on
				' this instance keep the first footer text unless something else clears it.
				If DefaultUnitsTextVal = "" Then
					DefaultUnitsTextVal = InputData.ReportFooterNoteLine2.ToString()
				End If
				Dim strVal As String = ""
				' Only the exact spellings "PRE" and "Pre" become "P". Any other casing, such as
				' "pre", is stored as given in the Status column.
				If InputData.PubCode = "PRE" Or InputData.PubCode = "Pre" Then
					strVal = "P"

				Else

					strVal = InputData.PubCode
				End If
				If InputData.Refrigerant.Contains("407C") Then
					If InputData.MidDew = "M" Then
						InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant & " - Dew Pt."


					ElseIf InputData.MidDew = "D" Then
						InputData.ReportAttributeRefirgerant = InputData.ReportAttributeRefirgerant & " - Dew Pt."
					End If
				End If
				' Any casing of "null" in LoadedText is normalised to "NULL" before it is stored.
				If LoadedText.ToLower = "null" Then LoadedText = "NULL"
				' TC ratings store a blank Y axis label, overriding the condensing label chosen
				' above.
				If InputData.Application.ToLower = "tc" Then
					RatingTabCol2 = "   "

				End If

				' A missing or blank PubPerfNo is stored as the text "Null", and InputData itself
				' is changed, not just the inserted value.
				If InputData.PubPerfNo Is Nothing Then
					InputData.PubPerfNo = "Null"
				ElseIf InputData.PubPerfNo.Trim() = "" Then
					InputData.PubPerfNo = "Null"
				End If
				' Every text value goes through EscapeSqlText, so single quotes are doubled.
				' Frequency is inserted through ToString without it. ReportAtrributeScroll is
				' trimmed, so it must not be Nothing.
				Dim sqlString As String = "INSERT INTO SampleRate1_Notes(ModelNo,SuperHeatOrRG,Subcooling,AmbTemp,Freq,RRNo,PubPerfNo,DefaultUnitsText,EnvRestNotesText,RatingTableHeaderText1,RatingTableHeaderText2,MiscHeaderLabelBox,MiscHeaderLabel2,XaxisNote,YaxisNote,Line1,Line2,LoadedText,VoltageText,NomPerfText,Status) VALUES('" & EscapeSqlText(InputData.Model) & "','" & EscapeSqlText(strSH) & "','" & EscapeSqlText(strSC) & "','" & EscapeSqlText(sngAmbient) & "','" & InputData.Frequency.ToString & "','" & EscapeSqlText(InputData.RatingRefNo.ToString) & "','" & EscapeSqlText(InputData.PubPerfNo.ToString) & "','" & EscapeSqlText(DefaultUnitsTextVal) & "','" & EscapeSqlText(strLine) & "','" & EscapeSqlText(C4) & "','" & EscapeSqlText(C5) & "','" & EscapeSqlText(C6) & "','" & EscapeSqlText(C7) & "','" & EscapeSqlText(RatingTabCol1) & "','" & EscapeSqlText(RatingTabCol2) & "','" & EscapeSqlText(InputData.ReportAttributeRefirgerant) & "','" & EscapeSqlText(InputData.ReportAtrributeScroll.Trim) & "','" & EscapeSqlText(LoadedText) & "','" & EscapeSqlText(InputData.ReportAttributeVoltCode) & "','" & EscapeSqlText(strFooterNomecl) & "','" & EscapeSqlText(strVal) & "')"
				Dim RowsAffected As Integer = DataAccessLayer.clsDataAccessLayer.ExecuteNonQuery(clsCommonUtility.ConnectionStringReports, CommandType.Text, sqlString)

			Catch ex As Exception
				' Throw ex rethrows the same exception object but restarts its stack trace here,
				' unlike the bare Throw used elsewhere in this method.
				Throw ex
			End Try


			' Table data is transferred only after the notes row exists. strTCValue holds the
			' sorted evaporating values of the string used for the table.
			InitData(TcString, strTCValue, TeTc)
			' The grid string returned by RatingTable, with the model and model type from
			' PerfConditions, is what fills the report table emptied above.
			TransferDataToAccess(TeTc, PerfConditions.Model, PerfConditions.ModelType)
		Catch ex As Exception
			Throw
		End Try

	End Sub

	''' <summary>
	''' Used for every text value put into SQL here. Nothing becomes an empty string, and each
	''' single quote is doubled, so "5'C" becomes "5''C" inside the quoted literal.
	''' </summary>
	Private Shared Function EscapeSqlText(ByVal value As String) As String
		If value Is Nothing Then Return ""
		Return value.Replace("'", "''")
	End Function


End Class
