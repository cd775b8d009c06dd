' Builds one display row for a compressor search by merging a matched compressor record from
' _structCompressorList with the matching search-result DataRow. Identity, rating and coefficient
' values come from the record. Test conditions and the A and M coefficients come from the search
' row, and four temperature fields are converted to SI when Unit is not SI. NoOfUnloaders and
' IsDigitial are set in layers: an EVI or non-EVI rule chain runs first, then model-prefix rules,
' then a list of specific models, then a horizontal check, and each later layer overwrites the
' earlier ones. The finished row is added to a one-row schema clone that is returned, and a copy
' is imported into _dtCompressorList. Progress is then reported through Worker from the
' _recordCounter and _totalRecords fields.
Imports System.Data.Common
Imports System.Globalization
Imports EnergyCalculator.PerformanceData
Imports DataAccessLayer.DataAccessLayer
Imports CommonUtility.clsCommonUtility
Partial Public Class clsCompressorSelector

#Region "Fill Compressor List Table"
    ''' <summary>
    ''' Builds one display row from the matched compressor at mintRecordCounter and the
    ''' search-result row. It adds that row to a schema copy of _dtCompressorList, reports progress
    ''' with the row as user state, and returns the copy. Any exception is passed on to the
    ''' caller.
    ''' </summary>
    Private Function FillCompressorListTable(mintRecordCounter As Integer, mdrRowFromSearchResults As DataRow) As DataTable
        Dim drNewRow As DataRow
        Dim dtCloneTable As DataTable
        Dim modelNo As String
        Dim progress As Integer

        ' Clone copies only the schema of _dtCompressorList, not its rows. The returned table
        ' therefore holds at most this one row; the row is also added to the full list below.
        dtCloneTable = _dtCompressorList.Clone
        ' The new row uses the clone's schema and stays detached until it is added at the end. Any
        ' column not assigned below keeps its DefaultValue, which is DBNull unless the schema sets
        ' another.
        drNewRow = dtCloneTable.NewRow

        Try
            ' mintRecordCounter must be a valid index into _structCompressorList. An out-of-range
            ' index throws, and the error is passed on to the caller.
            drNewRow("FC_Model") = _structCompressorList(mintRecordCounter).CompressorModelNo
            ' Each name used with drNewRow must exist in the _dtCompressorList schema, and each
            ' name used with mdrRowFromSearchResults must exist in the search table. A missing
            ' column name makes the DataRow indexer throw an ArgumentException, which the Catch
            ' passes on.
            drNewRow("FC_Refrigerant") = _structCompressorList(mintRecordCounter).CompressorRefrigerant.RefrigerantName
            drNewRow("FC_Frequency") = _structCompressorList(mintRecordCounter).CompressorFrequency
            drNewRow("RT_Phase") = _structCompressorList(mintRecordCounter).CompressorPhase
            drNewRow("RT_Application") = _structCompressorList(mintRecordCounter).ApplicationDescription

            ' When the record has no nameplate voltage, the tested voltage from the search row is
            ' shown instead. RT_TestedVolts_Database below always keeps the search value, so both
            ' can be compared later.
            If IsNothing(_structCompressorList(mintRecordCounter).CompressorNamePlateVoltage) Then
                drNewRow("RT_TestedVolts") = mdrRowFromSearchResults("RT_TestedVolts")
            Else
                drNewRow("RT_TestedVolts") = _structCompressorList(mintRecordCounter).CompressorNamePlateVoltage
            End If

            drNewRow("RT_ProdType") = _structCompressorList(mintRecordCounter).CompressorProductType
            drNewRow("FC_RatingRefNo") = _structCompressorList(mintRecordCounter).CompressorRatingRefNo
            drNewRow("FC_PubCode") = _structCompressorList(mintRecordCounter).CompressorPubCode
            drNewRow("ConstRG") = _structCompressorList(mintRecordCounter).ConstRG
            ' "N1" with InvariantCulture gives one decimal, a period as the decimal point and
            ' commas for grouping, whatever the user's culture is. For example, 1234.56 becomes
            ' "1,234.6".
            drNewRow("Superheat") = _structCompressorList(mintRecordCounter).Superheat.ToString("N1", CultureInfo.InvariantCulture)
            drNewRow("ReturnGas") = _structCompressorList(mintRecordCounter).ReturnGas.ToString("N1", CultureInfo.InvariantCulture)

            ' Values from the search row are copied as they are. A DBNull there becomes DBNull in
            ' the display row, provided the target column allows nulls.
            drNewRow("RT_ConstSuperHeat") = mdrRowFromSearchResults("RT_ConstSuperHeat")
            ' The If operator evaluates only the chosen argument, so CDbl and UnitConvert run only
            ' when Unit is not SI. Then RT_SuperHeat must hold a value that CDbl accepts. Otherwise the exception is
            ' passed on to the caller. The same applies to
            ' RT_ReturnGasTemp, RT_Ambient and RT_Subcool below.
            drNewRow("RT_SuperHeat") = If(Unit = EnumUnit.SI, mdrRowFromSearchResults("RT_SuperHeat"), CommonUtility.UnitConversion.UnitConvert(CDbl(mdrRowFromSearchResults("RT_SuperHeat")), UConversion.Temperature_dTR, EnumUnit.SI))
            ' Return gas temperature and ambient use the Temperature_dTF conversion. Superheat and
            ' subcooling use Temperature_dTR.
            drNewRow("RT_ReturnGasTemp") = If(Unit = EnumUnit.SI, mdrRowFromSearchResults("RT_ReturnGasTemp"), CommonUtility.UnitConversion.UnitConvert(CDbl(mdrRowFromSearchResults("RT_ReturnGasTemp")), UConversion.Temperature_dTF, EnumUnit.SI))
            ' These approval, rounding and cycle-type flags are passed through unchanged from the
            ' search row.
            drNewRow("RT_ApprVoltageCodes") = mdrRowFromSearchResults("RT_ApprVoltageCodes")
            drNewRow("RT_RoundingMethod") = mdrRowFromSearchResults("RT_RoundingMethod")
            drNewRow("RT_Booster") = mdrRowFromSearchResults("RT_Booster")
            drNewRow("RT_DemCool") = mdrRowFromSearchResults("RT_DemCool")
            drNewRow("RT_TwoStg") = mdrRowFromSearchResults("RT_TwoStg")
            drNewRow("RT_TwoStgwSC") = mdrRowFromSearchResults("RT_TwoStgwSC")
            drNewRow("RT_Ambient") = If(Unit = EnumUnit.SI, mdrRowFromSearchResults("RT_Ambient"), CommonUtility.UnitConversion.UnitConvert(CDbl(mdrRowFromSearchResults("RT_Ambient")), UConversion.Temperature_dTF, EnumUnit.SI))
            drNewRow("RT_PubPerfNo") = mdrRowFromSearchResults("RT_PubPerfNo")
            drNewRow("RT_MidDew") = mdrRowFromSearchResults("RT_MidDew")
            ' This keeps the search row's tested voltage even when RT_TestedVolts above took the
            ' nameplate voltage.
            drNewRow("RT_TestedVolts_Database") = mdrRowFromSearchResults("RT_TestedVolts")
            ' The source column is RT_Subcool and the target column is RT_Subcooling, so renaming
            ' either one needs a matching change here.
            drNewRow("RT_Subcooling") = If(Unit = EnumUnit.SI, mdrRowFromSearchResults("RT_Subcool"), CommonUtility.UnitConversion.UnitConvert(CDbl(mdrRowFromSearchResults("RT_Subcool")), UConversion.Temperature_dTR, EnumUnit.SI))
            drNewRow("FC_Application") = mdrRowFromSearchResults("FC_Application")

            ' The " (Max)" suffix is added only for CoefficientFiles with EVIFlag set and
            ' EconomizerSettings containing "auto" in any letter case. Both IsEconomized branches
            ' then give the same text, for example 4.0 becomes "4.0 (Max)". EconomizerSettings
            ' must not be Nothing when this path runs, because ToLower is called on it.
            If SeldalixParent = EnumSeldalixParent.CoefficientFiles Then
                If PerformanceData.InputData.EVIFlag = True Then
                    If IsEconomized And PerformanceData.InputData.EconomizerSettings.ToLower.Contains("auto") Then
                        drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture) + " (Max)"
                    ElseIf Not (IsEconomized) And PerformanceData.InputData.EconomizerSettings.ToLower.Contains("auto") Then
                        drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture) + " (Max)"
                    Else
                        drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture)
                    End If
                Else
                    drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture)
                End If
            Else
                ' Outside CoefficientFiles, every branch writes the same plain "N1" text, whatever
                ' Unit or EVIFlag is set to.
                If Unit = EnumUnit.SI Then
                    If PerformanceData.InputData.EVIFlag = True Then
                        drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture)
                    Else
                        drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture)
                    End If
                Else
                    drNewRow("Subcool") = _structCompressorList(mintRecordCounter).Subcooling.ToString("N1", CultureInfo.InvariantCulture)
                End If
            End If
            drNewRow("Status") = _structCompressorList(mintRecordCounter).Status
            drNewRow("ProductType") = _structCompressorList(mintRecordCounter).ProductType
            drNewRow("ModelType") = _structCompressorList(mintRecordCounter).ModelType
            drNewRow("ApplicationAbbreviation") = _structCompressorList(mintRecordCounter).ApplicationAbbreviation
            drNewRow("RatedCapacity") = _structCompressorList(mintRecordCounter).RatedCapacity
            drNewRow("MatchPercentage") = _structCompressorList(mintRecordCounter).MatchPercentage
            drNewRow("EER") = _structCompressorList(mintRecordCounter).RatedEER

            ' These maximums can be replaced by the global Te and Tc below when CoefficientFiles
            ' runs in Model mode.
            drNewRow("RT_MaxEvap") = _structCompressorList(mintRecordCounter).MaxEvap
            drNewRow("RT_MaxCond") = _structCompressorList(mintRecordCounter).MaxCond

            ' In Condition mode and outside CoefficientFiles, the row shows the global conditions.
            ' The AppMaxEvap and AppMaxCond values are written only for CoefficientFiles when the
            ' setting is not Condition.
            If SeldalixParent = EnumSeldalixParent.CoefficientFiles Then
                If ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.Condition Then
                    drNewRow("EvapTemp") = PerformanceData.GlobalPerfConditions.Te
                    drNewRow("CondTemp") = PerformanceData.GlobalPerfConditions.Tc
                Else
                    drNewRow("EvapTemp") = _structCompressorList(mintRecordCounter).AppMaxEvap
                    drNewRow("CondTemp") = _structCompressorList(mintRecordCounter).AppMaxCond
                End If
            Else
                drNewRow("EvapTemp") = PerformanceData.GlobalPerfConditions.Te
                drNewRow("CondTemp") = PerformanceData.GlobalPerfConditions.Tc
            End If
            ' In CoefficientFiles Model mode, this block runs after the one above and overwrites
            ' EvapTemp and CondTemp. It also overwrites RT_MaxEvap and RT_MaxCond with the global
            ' Te and Tc. So the AppMax values stay only when the setting is neither Condition nor
            ' Model.
            If SeldalixParent = EnumSeldalixParent.CoefficientFiles Then
                If ProductInfoByCond_ByModel = EnumProductInfoByCond_ByModel.Model Then
                    drNewRow("RT_MaxEvap") = PerformanceData.GlobalPerfConditions.Te
                    drNewRow("RT_MaxCond") = PerformanceData.GlobalPerfConditions.Tc
                    drNewRow("EvapTemp") = PerformanceData.GlobalPerfConditions.Te
                    drNewRow("CondTemp") = PerformanceData.GlobalPerfConditions.Tc
                End If
            End If

            ' FormatNumber rounds to a whole number and uses the regional settings for digit
            ' grouping. For example, 12345.6 becomes "12,346" under a comma-grouping culture. The
            ' column then holds text rather than a number.
            drNewRow("RatedPower") = FormatNumber(_structCompressorList(mintRecordCounter).RatedPower, 0)
            drNewRow("RatedCurrent") = _structCompressorList(mintRecordCounter).RatedCurrent
            drNewRow("RatedMFRate") = FormatNumber(_structCompressorList(mintRecordCounter).RatedMFRate, 0)
            ' The isentropic efficiency keeps one decimal, again formatted by the regional
            ' settings.
            drNewRow("IsentropicEfficiency") = FormatNumber(_structCompressorList(mintRecordCounter).IsentropicEfficiency, 1)
            ' A zero means no value, so the text "NA" is shown. A non-zero LRA is stored
            ' unformatted, while RLA, RLA156 and MCC below are formatted with "N1".
            If _structCompressorList(mintRecordCounter).LRA = 0 Then
                drNewRow("LRA") = "NA"
            Else
                drNewRow("LRA") = _structCompressorList(mintRecordCounter).LRA
            End If
            If _structCompressorList(mintRecordCounter).RLA = 0 Then
                drNewRow("RLA") = "NA"
            Else
                ' For example, an RLA of 23.44 becomes "23.4". An RLA of 0 becomes "NA" above.
                drNewRow("RLA") = _structCompressorList(mintRecordCounter).RLA.ToString("N1", CultureInfo.InvariantCulture)
            End If
            If _structCompressorList(mintRecordCounter).RLA156 = 0 Then
                drNewRow("RLA156") = "NA"
            Else
                drNewRow("RLA156") = _structCompressorList(mintRecordCounter).RLA156.ToString("N1", CultureInfo.InvariantCulture)
            End If
            If _structCompressorList(mintRecordCounter).MCC = 0 Then
                drNewRow("MCC") = "NA"
            Else
                drNewRow("MCC") = _structCompressorList(mintRecordCounter).MCC.ToString("N1", CultureInfo.InvariantCulture)
            End If
            drNewRow("Unloader") = _structCompressorList(mintRecordCounter).Unloader
            ' The C and W coefficient sets come from the matched record. The A and M sets below
            ' come from the search row.
            drNewRow("RT_C0") = _structCompressorList(mintRecordCounter).RT_C0
            drNewRow("RT_C1") = _structCompressorList(mintRecordCounter).RT_C1
            drNewRow("RT_C2") = _structCompressorList(mintRecordCounter).RT_C2
            drNewRow("RT_C3") = _structCompressorList(mintRecordCounter).RT_C3
            drNewRow("RT_C4") = _structCompressorList(mintRecordCounter).RT_C4
            drNewRow("RT_C5") = _structCompressorList(mintRecordCounter).RT_C5
            drNewRow("RT_C6") = _structCompressorList(mintRecordCounter).RT_C6
            drNewRow("RT_C7") = _structCompressorList(mintRecordCounter).RT_C7
            drNewRow("RT_C8") = _structCompressorList(mintRecordCounter).RT_C8
            drNewRow("RT_C9") = _structCompressorList(mintRecordCounter).RT_C9
            drNewRow("RT_W0") = _structCompressorList(mintRecordCounter).RT_W0
            drNewRow("RT_W1") = _structCompressorList(mintRecordCounter).RT_W1
            drNewRow("RT_W2") = _structCompressorList(mintRecordCounter).RT_W2
            drNewRow("RT_W3") = _structCompressorList(mintRecordCounter).RT_W3
            drNewRow("RT_W4") = _structCompressorList(mintRecordCounter).RT_W4
            drNewRow("RT_W5") = _structCompressorList(mintRecordCounter).RT_W5
            drNewRow("RT_W6") = _structCompressorList(mintRecordCounter).RT_W6
            drNewRow("RT_W7") = _structCompressorList(mintRecordCounter).RT_W7
            drNewRow("RT_W8") = _structCompressorList(mintRecordCounter).RT_W8
            drNewRow("RT_W9") = _structCompressorList(mintRecordCounter).RT_W9
            ' The A and M coefficients and RT_Template are copied unchanged from the search row,
            ' including any DBNull.
            drNewRow("RT_A0") = mdrRowFromSearchResults("RT_A0")
            drNewRow("RT_A1") = mdrRowFromSearchResults("RT_A1")
            drNewRow("RT_A2") = mdrRowFromSearchResults("RT_A2")
            drNewRow("RT_A3") = mdrRowFromSearchResults("RT_A3")
            drNewRow("RT_A4") = mdrRowFromSearchResults("RT_A4")
            drNewRow("RT_A5") = mdrRowFromSearchResults("RT_A5")
            drNewRow("RT_A6") = mdrRowFromSearchResults("RT_A6")
            drNewRow("RT_A7") = mdrRowFromSearchResults("RT_A7")
            drNewRow("RT_A8") = mdrRowFromSearchResults("RT_A8")
            drNewRow("RT_A9") = mdrRowFromSearchResults("RT_A9")
            drNewRow("RT_M0") = mdrRowFromSearchResults("RT_M0")
            drNewRow("RT_M1") = mdrRowFromSearchResults("RT_M1")
            drNewRow("RT_M2") = mdrRowFromSearchResults("RT_M2")
            drNewRow("RT_M3") = mdrRowFromSearchResults("RT_M3")
            drNewRow("RT_M4") = mdrRowFromSearchResults("RT_M4")
            drNewRow("RT_M5") = mdrRowFromSearchResults("RT_M5")
            drNewRow("RT_M6") = mdrRowFromSearchResults("RT_M6")
            drNewRow("RT_M7") = mdrRowFromSearchResults("RT_M7")
            drNewRow("RT_M8") = mdrRowFromSearchResults("RT_M8")
            drNewRow("RT_M9") = mdrRowFromSearchResults("RT_M9")
            drNewRow("RT_Template") = mdrRowFromSearchResults("RT_Template")

            ' Only values above 1000 become grouped, rounded text. For example, 1500.4 becomes
            ' "1,500", while 1000 and 999.7 are stored as numbers. The Format function follows the
            ' current culture, unlike the invariant "N1" fields.
            If (_structCompressorList(mintRecordCounter).CompressorCapacity) > 1000 Then
                drNewRow("CompressorCapacity") = Format(_structCompressorList(mintRecordCounter).CompressorCapacity, "#,###")
            Else
                drNewRow("CompressorCapacity") = _structCompressorList(mintRecordCounter).CompressorCapacity
            End If

            ' "#.#0" always gives two decimals but drops a lone leading zero. For example, 12.3
            ' becomes "12.30" and 0.456 becomes ".46".
            drNewRow("CompressorEER") = Format(_structCompressorList(mintRecordCounter).CompressorEER, "#.#0")

            ' Evaporator capacity follows the same rule as compressor capacity, above 1000 becomes
            ' grouped text.
            If (_structCompressorList(mintRecordCounter).EvaporatorCapacity) > 1000 Then
                drNewRow("EvaporatorCapacity") = Format(_structCompressorList(mintRecordCounter).EvaporatorCapacity, "#,###")
            Else
                drNewRow("EvaporatorCapacity") = _structCompressorList(mintRecordCounter).EvaporatorCapacity
            End If

            drNewRow("EvaporatorEER") = Format(_structCompressorList(mintRecordCounter).EvaporatorEER, "#.#0")

            ' The model number is kept in a local for the prefix rules after the EVI and non-EVI
            ' chains. Those rules compare it in lower case.
            modelNo = _structCompressorList(mintRecordCounter).CompressorModelNo
            ' Each chain stops at its first matching branch, so the order of the ElseIf tests
            ' decides the label. Mid is 1-based and reads the third or fourth character of the
            ' model. VB And and Or evaluate both operands, so FCTandems, FCUnloader1 and
            ' FCUnloader2 must not be Nothing whenever a test that uses them is reached.
            If (PerformanceData.InputData.EVIFlag = True) Then
                If (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "U" And _structCompressorList(mintRecordCounter).FCTandems.ToLower = "y") _
                        Or Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "U" And _structCompressorList(mintRecordCounter).FCTandems.ToLower = "y" Then

                    ' This branch needs "U" as the third character and a tandem flag of "y" in any
                    ' case.
                    drNewRow("NoOfUnloaders") = "EVI + Unevn Tan"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 4, 1) = "U" And _structCompressorList(mintRecordCounter).FCTandems.ToLower = "y" And Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "D") Then

                    ' For example, a model starting "ABDU" with tandem "y" ends here as "EVI + Dig
                    ' UnevnTan". The non-EVI chain also requires both unloader fields to be
                    ' non-blank before it gives its matching label.
                    drNewRow("NoOfUnloaders") = "EVI + Dig UnevnTan"
                    drNewRow("IsDigitial") = "digital"
                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "H" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") Then
                    ' The third character "H" with product type "Z" is the horizontal case. The
                    ' check after the prefix rules sets it again and also changes OilCooler.
                    drNewRow("NoOfUnloaders") = "EVI + Digital"
                    drNewRow("IsDigitial") = "horizontal"
                ElseIf (_structCompressorList(mintRecordCounter).FCTandems.ToLower = "y" And Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "D") Then

                    drNewRow("NoOfUnloaders") = "EVI + Dig Evn Tan"
                    drNewRow("IsDigitial") = "digital"
                ElseIf (_structCompressorList(mintRecordCounter).FCTandems.ToLower = "y") Then
                    ' Any tandem model not caught by the uneven or digital tests above is labelled
                    ' an even tandem.
                    drNewRow("NoOfUnloaders") = "EVI + Evn Tan"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 4, 1) = "D" And _structCompressorList(mintRecordCounter).CompressorProductType = "D" Then

                    ' The fourth character "D" or "X" with product "D", or the third character "D"
                    ' with product "Z", all give "EVI + Digital".
                    drNewRow("NoOfUnloaders") = "EVI + Digital"
                    drNewRow("IsDigitial") = "digital"
                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 4, 1) = "X" And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    drNewRow("NoOfUnloaders") = "EVI + Digital"
                    drNewRow("IsDigitial") = "digital"
                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "D" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") Then

                    drNewRow("NoOfUnloaders") = "EVI + Digital"
                    drNewRow("IsDigitial") = "digital"
                ElseIf (_structCompressorList(mintRecordCounter).FCUnloader1.ToLower = "y" And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    ' FCUnloader1 is tested before FCUnloader2 for product "D". So a product "D"
                    ' model with both flags "y" gets "EVI + 1 Unloader".
                    drNewRow("NoOfUnloaders") = "EVI + 1 Unloader"
                    drNewRow("IsDigitial") = "Unloader"

                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1).ToLower = "s" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") Then
                    ' The third character "s" in any case with product "Z" gives the two-stage
                    ' label. Unlike the non-EVI chain, the unloader fields are not checked here.
                    drNewRow("NoOfUnloaders") = "EVI + 2 Stage"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf (_structCompressorList(mintRecordCounter).FCUnloader2.ToLower = "y" And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    drNewRow("NoOfUnloaders") = "EVI + 2 Unloader"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf _structCompressorList(mintRecordCounter).FCUnloader2.ToLower = "y" Then

                    ' For example, a product "Z" model whose third character is not "s", "H" or
                    ' "D" and whose FCUnloader2 is "y" ends here as "EVI + 3 Stage".
                    drNewRow("NoOfUnloaders") = "EVI + 3 Stage"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf _structCompressorList(mintRecordCounter).FCUnloader1.ToLower = "y" Then
                    drNewRow("NoOfUnloaders") = "EVI + 1 Unloader"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf _structCompressorList(mintRecordCounter).NoOfUnloaders = "NA" Then
                    ' With no unloader, tandem or digital match, the label is plain "EVI",
                    ' whatever NoOfUnloaders holds.
                    drNewRow("NoOfUnloaders") = "EVI"
                    drNewRow("IsDigitial") = "notdigital"
                Else
                    drNewRow("NoOfUnloaders") = "EVI"
                    drNewRow("IsDigitial") = "notdigital"
                End If
            Else
                ' The non-EVI chain follows the EVI order but drops the "EVI + " prefix and adds
                ' tests for specific model prefixes. Several tandem and two-stage branches also
                ' require both unloader fields to be non-blank after Trim. Its fallback label is
                ' "-".
                If (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "U" And _structCompressorList(mintRecordCounter).FCTandems.ToLower = "y") _
                        Or Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "U" And _structCompressorList(mintRecordCounter).FCTandems.ToLower = "y" Then

                    drNewRow("NoOfUnloaders") = "Unevn Tan"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf ((_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DKDF93K") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                         Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DRDF11M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D")) _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DKDR35M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DMDR37M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DRDR40M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then
                    ' ToUpper makes these StartsWith tests ignore case. The same model list is
                    ' tested again after the prefix rules, so these models keep this label even
                    ' when a prefix rule would change it.
                    drNewRow("NoOfUnloaders") = "1 Unl + Digital"
                    drNewRow("IsDigitial") = "Digital"

                ElseIf ((_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DHDF93K") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                         Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DJDF11M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D")) _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DHDR35M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DGDR37M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DJDR40M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    ' This is the second model list, which gives a plain digital label. It is also
                    ' repeated after the prefix rules.
                    drNewRow("NoOfUnloaders") = "Digital"
                    drNewRow("IsDigitial") = "digital"

                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "H" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") Then
                    drNewRow("NoOfUnloaders") = "Digital"
                    drNewRow("IsDigitial") = "horizontal"

                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 4, 1) = "U" And _structCompressorList(mintRecordCounter).FCTandems.ToLower = "y" And Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "D" _
                        And ((Not ((_structCompressorList(mintRecordCounter).FCUnloader1.ToLower.Trim) = "")) And ((Not ((_structCompressorList(mintRecordCounter).FCUnloader2.ToLower.Trim) = ""))))) Then
                    ' For example, a model starting "ABDU" with tandem "y" but a blank FCUnloader1
                    ' fails here and in the next branch. It falls through to "Evn Tan".
                    drNewRow("NoOfUnloaders") = "Dig UnevnTan"
                    drNewRow("IsDigitial") = "digital"

                ElseIf (_structCompressorList(mintRecordCounter).FCTandems.ToLower = "y" And Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "D" _
                        And ((Not (_structCompressorList(mintRecordCounter).FCUnloader1.ToLower.Trim) = "")) And ((Not ((_structCompressorList(mintRecordCounter).FCUnloader2.ToLower.Trim) = "")))) Then

                    ' This is the even digital tandem: tandem "y", third character "D" and both
                    ' unloader fields non-blank.
                    drNewRow("NoOfUnloaders") = "Dig Evn Tan"
                    drNewRow("IsDigitial") = "digital"

                ElseIf (_structCompressorList(mintRecordCounter).FCTandems.ToLower = "y") Then

                    ' A tandem that failed the digital tests, including one with blank unloader
                    ' fields, ends here.
                    drNewRow("NoOfUnloaders") = "Evn Tan"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 4, 1) = "D" And _structCompressorList(mintRecordCounter).CompressorProductType = "D" Then

                    drNewRow("NoOfUnloaders") = "Digital"
                    drNewRow("IsDigitial") = "digital"

                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 4, 1) = "X" And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    drNewRow("NoOfUnloaders") = "Digital"
                    drNewRow("IsDigitial") = "digital"

                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "D" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") Then

                    drNewRow("NoOfUnloaders") = "Digital"
                    drNewRow("IsDigitial") = "digital"

                ElseIf (_structCompressorList(mintRecordCounter).FCUnloader1.ToLower = "y" And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    drNewRow("NoOfUnloaders") = "1 Unloader"
                    drNewRow("IsDigitial") = "Unloader"

                ElseIf (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1).ToLower = "s" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") _
                           And ((Not (_structCompressorList(mintRecordCounter).FCUnloader1.ToLower.Trim) = "")) And ((Not (_structCompressorList(mintRecordCounter).FCUnloader2.ToLower.Trim) = "")) Then
                    ' This needs the third character "s", product "Z" and both unloader fields
                    ' non-blank. Otherwise a product "Z" model can still reach "3 Stage" or "1
                    ' Unloader" below.
                    drNewRow("NoOfUnloaders") = "2 Stage"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf (_structCompressorList(mintRecordCounter).FCUnloader2.ToLower = "y" And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                    drNewRow("NoOfUnloaders") = "2 Unloader"
                    drNewRow("IsDigitial") = "Unloader"

                ElseIf _structCompressorList(mintRecordCounter).FCUnloader2.ToLower = "y" Then
                    ' FCUnloader2 "y" without product "D" is labelled three-stage, for example on
                    ' a product "Z" model.
                    drNewRow("NoOfUnloaders") = "3 Stage"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf _structCompressorList(mintRecordCounter).FCUnloader1.ToLower = "y" Then
                    drNewRow("NoOfUnloaders") = "1 Unloader"
                    drNewRow("IsDigitial") = "Unloader"
                ElseIf _structCompressorList(mintRecordCounter).NoOfUnloaders = "NA" Then
                    ' "-" means no unloader, whatever the NoOfUnloaders field of the record holds.
                    drNewRow("NoOfUnloaders") = "-"
                    drNewRow("IsDigitial") = "notdigital"
                Else
                    drNewRow("NoOfUnloaders") = "-"
                    drNewRow("IsDigitial") = "notdigital"
                End If
            End If

            ' These prefix rules run after either chain and overwrite its label, even when EVIFlag
            ' is set. For example, an EVI model starting "4dr" that got "EVI + Evn Tan" above ends
            ' as "1 Unloader". Models with none of these prefixes keep the chain's label.
            If modelNo.ToLower.StartsWith("4de") _
                        Or modelNo.ToLower.StartsWith("4dc") _
                        Or modelNo.ToLower.StartsWith("4dk") _
                        Or modelNo.ToLower.StartsWith("4dr") _
                        Or modelNo.ToLower.StartsWith("6dk") _
                        Or modelNo.ToLower.StartsWith("6dw") _
                        Or modelNo.ToLower.StartsWith("6dm") _
                        Or modelNo.ToLower.StartsWith("6dr") _
                        Or modelNo.ToLower.StartsWith("6dc") _
                        Or modelNo.ToLower.StartsWith("6de") _
                        Or modelNo.ToLower.StartsWith("4dn") _
                        Or modelNo.ToLower.StartsWith("4dp") _
                        Or modelNo.ToLower.StartsWith("4ds") _
                        Or modelNo.ToLower.StartsWith("3de") _
                        Or modelNo.ToLower.StartsWith("3dp") _
                        Or modelNo.ToLower.StartsWith("3dk") _
                        Or modelNo.ToLower.StartsWith("3dt") _
                        Or modelNo.ToLower.StartsWith("3dh") _
                        Or modelNo.ToLower.StartsWith("3dj") _
                        Or modelNo.ToLower.StartsWith("3dg") _
                        Or modelNo.ToLower.StartsWith("3dr") Then
                drNewRow("NoOfUnloaders") = "1 Unloader"
                drNewRow("IsDigitial") = "Unloader"

            ElseIf modelNo.ToLower.StartsWith("6dp") _
                    Or modelNo.ToLower.StartsWith("6dy") _
                    Or modelNo.ToLower.StartsWith("6dn") _
                    Or modelNo.ToLower.StartsWith("6ds") _
                    Or modelNo.ToLower.StartsWith("6dd") _
                    Or modelNo.ToLower.StartsWith("6df") Then

                ' These six prefixes are labelled with two unloaders. The same overwrite applies,
                ' whatever EVIFlag or the record's unloader flags say.
                drNewRow("NoOfUnloaders") = "2 Unloader"
                drNewRow("IsDigitial") = "Unloader"
            End If


            ' This runs after the prefix rules, whatever EVIFlag is. For example, "6DKDF93K..."
            ' with product "D" first gets "1 Unloader" from the "6dk" prefix and ends here as "1
            ' Unl + Digital". The same model with another product type stays "1 Unloader".
            If ((_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DKDF93K") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                         Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DRDF11M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D")) _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DKDR35M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DMDR37M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DRDR40M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then
                drNewRow("NoOfUnloaders") = "1 Unl + Digital"
                drNewRow("IsDigitial") = "Digital"

            ElseIf ((_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DHDF93K") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                         Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DJDF11M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D")) _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DHDR35M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DGDR37M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") _
                        Or (_structCompressorList(mintRecordCounter).CompressorModelNo.ToUpper.StartsWith("6DJDR40M") And _structCompressorList(mintRecordCounter).CompressorProductType = "D") Then

                ' Prefixes such as "6DH", "6DJ" and "6DG" are not in the prefix rules. So for
                ' product "D" this block is what sets their digital label when EVIFlag is set.
                drNewRow("NoOfUnloaders") = "Digital"
                drNewRow("IsDigitial") = "digital"
            End If

            ' The raw family, unloader and tandem flags are stored next to the derived labels, so
            ' the display can check the source values.
            drNewRow("FCFamily") = _structCompressorList(mintRecordCounter).FC_Family
            drNewRow("FCUnloader1") = _structCompressorList(mintRecordCounter).FCUnloader1
            drNewRow("FCUnloader2") = _structCompressorList(mintRecordCounter).FCUnloader2
            drNewRow("FCTandem") = _structCompressorList(mintRecordCounter).FCTandems
            drNewRow("CompNumber_Left_KW") = _structCompressorList(mintRecordCounter).CompNumber_Left_KW
            drNewRow("SuctionGroup_Left_KW") = _structCompressorList(mintRecordCounter).SuctionGroup_Left_KW
            drNewRow("EvapSuperheat_Left_KW") = _structCompressorList(mintRecordCounter).EvapSuperheat_Left_KW
            drNewRow("LiqTemp_Left_KW") = _structCompressorList(mintRecordCounter).LiqTemp_Left_KW
            drNewRow("NaturalSubcooling_Left_KW") = _structCompressorList(mintRecordCounter).NaturalSubcooling_Left_KW
            drNewRow("CurrentlyUnused_Left_KW") = _structCompressorList(mintRecordCounter).CurrentlyUnused_Left_KW
            ' OilCooler is copied here but is overwritten with "Horizontal" in the next block for
            ' horizontal models.
            drNewRow("OilCooler") = _structCompressorList(mintRecordCounter).OilCooler

            ' This is the last label step and overrides everything above for third character "H"
            ' with product "Z". It also replaces the record's OilCooler value.
            If (Mid(_structCompressorList(mintRecordCounter).CompressorModelNo, 3, 1) = "H" And _structCompressorList(mintRecordCounter).CompressorProductType = "Z") Then
                drNewRow("NoOfUnloaders") = "Digital"
                drNewRow("IsDigitial") = "horizontal"
                drNewRow("OilCooler") = "Horizontal"
            End If

            drNewRow("CompressorFamily") = _structCompressorList(mintRecordCounter).CompressorFamily
            drNewRow("MinCondTemp") = _structCompressorList(mintRecordCounter).MinCondTemp
            drNewRow("Modulated") = _structCompressorList(mintRecordCounter).ModulatedDisplay
            drNewRow("EconoSubcooling") = _structCompressorList(mintRecordCounter).EconoSubcooling

            ' CDbl must accept HorsePower, or the exception is passed on. HP_Sort keeps the
            ' raw value, including 0, while HorsePower shows "NA".
            If CDbl(_structCompressorList(mintRecordCounter).HorsePower) = 0 Then
                drNewRow("HorsePower") = "NA"
            Else
                drNewRow("HorsePower") = _structCompressorList(mintRecordCounter).HorsePower.ToString(CultureInfo.InvariantCulture)
            End If
            drNewRow("HP_Sort") = _structCompressorList(mintRecordCounter).HorsePower

            ' CHR follows the same rule as the capacities: only values above 1000 become grouped,
            ' rounded text.
            If (_structCompressorList(mintRecordCounter).CHR) > 1000 Then
                drNewRow("CHR") = Format(_structCompressorList(mintRecordCounter).CHR, "#,###")
            Else
                drNewRow("CHR") = _structCompressorList(mintRecordCounter).CHR
            End If

            ' The subcooling capacities and AEER are filled only for CompressorExcel. For other
            ' parents these columns keep their default, normally DBNull.
            If SeldalixParent = EnumSeldalixParent.CompressorExcel Then
                If (_structCompressorList(mintRecordCounter).SubcoolingCapacity) > 1000 Then
                    drNewRow("SubcoolingCapacity") = Format(_structCompressorList(mintRecordCounter).SubcoolingCapacity, "#,###")
                Else
                    drNewRow("SubcoolingCapacity") = _structCompressorList(mintRecordCounter).SubcoolingCapacity
                End If
                drNewRow("CondSCCap") = _structCompressorList(mintRecordCounter).CondSCCap
                drNewRow("NatSCCap") = _structCompressorList(mintRecordCounter).NaturalSCCap
                drNewRow("AEER") = _structCompressorList(mintRecordCounter).AEER
            End If

            ' AcceptChanges marks the row Unchanged in the clone, so the returned table reports no
            ' pending additions.
            dtCloneTable.Rows.Add(drNewRow)
            dtCloneTable.AcceptChanges()
            ' A DataRow can belong to only one table, so ImportRow adds a copy with the same
            ' values and row state. Adding drNewRow itself would throw. Later edits to drNewRow do
            ' not reach the copy in _dtCompressorList.
            _dtCompressorList.ImportRow(drNewRow)

            ' This uses the _recordCounter field, not the mintRecordCounter argument. VB "/" is
            ' floating division and CInt rounds half to even. For example, 37 * 100 / 200 = 18.5
            ' gives 18. If _totalRecords is 0, the result is NaN or Infinity and CInt throws, and
            ' the error is passed on after the row was added.
            progress = CInt(_recordCounter * 100 / _totalRecords)

            ' The user state is drNewRow, the row held by the returned clone, not the copy in
            ' _dtCompressorList.
            Worker.ReportProgress(progress, drNewRow)

        Catch ex As Exception
            ' A bare Throw re-raises the original exception with its stack trace. Any row imported
            ' before the failure stays in _dtCompressorList.
            Throw
        End Try

        ' The result holds exactly the new row.
        Return dtCloneTable
    End Function
#End Region
End Class
