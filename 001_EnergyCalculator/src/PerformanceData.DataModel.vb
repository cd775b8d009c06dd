' Loads one rating's database row into the shared InputData record and derives the temperature,
' superheat, subcooling and economizer settings a performance calculation reads. FillInputData
' copies the row's fields, builds pipe-delimited coefficient strings, pulls vapor injection
' coefficients for some applications, and resolves the template and envelope strings. GetDataModel
' reads the Application, ConstRG and file values that FillInputData writes, so FillInputData has
' to run first. Both methods share state through InputData, GlobalPerfConditions, UseTemplate,
' LoadedText and the CC and CI arrays. Values are converted whenever Unit is not EnumUnit.ENGLISH.
Imports System.Data.SqlClient
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports PerfdllNet.clsPerfdll
Partial Public Class PerformanceData
#Region "Attributes"
  Private Sub GetDataModel(ByVal dtInput As DataTable)
    Dim Te, Tc As String
    Try
      Te = ""
      Tc = ""
      Dim arrSplit(1) As Double
      ' Element 0 of the returned pair becomes Te and element 1 becomes Tc, held as strings. Later
      ' arithmetic converts them back to numbers.
      arrSplit = GetModel_Te_Tc_Conditions(InputData.Application, dtInput.Rows(0)("FC_Model").ToString(), dtInput.Rows(0)("FC_Refrigerant").ToString(), dtInput)
      Te = arrSplit(0)
      Tc = arrSplit(1)

      GlobalPerfConditions.Tc = Tc
      GlobalPerfConditions.Te = Te
      ' Both branches below run the same assignments, so the result depends only on ConstRG, Unit
      ' and the file values.
      If GlobalPerfConditions.IsCompressor = True Then
        ' A ConstRG starting with "y", in any case and after trimming, treats RG_File as an
        ' absolute temperature. Superheat is then ReturnGasTemp minus Te: with RG 65 and Te 20,
        ' CompSuperheat is "45.0", and EvapSuperHeat copies it.
        If InputData.ConstRG.Trim().ToLower().StartsWith("y") Then
          InputData.ReturnGasTemp = IIf(Unit = EnumUnit.ENGLISH, InputData.RG_File, CommonUtility.UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, 1))
          InputData.CompSuperheat = Format(Val(InputData.ReturnGasTemp) - Te, "0.0")
          InputData.EvapSuperHeat = InputData.CompSuperheat
          ' Subcool is rounded to one decimal before conversion and is converted as a temperature
          ' difference, not a temperature.
          InputData.Subcool = IIf(Unit = EnumUnit.ENGLISH, Format(InputData.SC_File, "0.0"), CommonUtility.UnitConversion.UnitConvert(Format(InputData.SC_File, "0.0"), UConversion.TD_Absolute, 1))

        Else
          ' Otherwise SH_File is a temperature difference stored in ReturnGasTemp, and
          ' CompSuperheat becomes Te plus it. With Te 20 and SH 20, CompSuperheat is "40.0" and
          ' EvapSuperHeat keeps 20.
          InputData.ReturnGasTemp = IIf(Unit = EnumUnit.ENGLISH, InputData.SH_File, CommonUtility.UnitConversion.UnitConvert(InputData.SH_File, UConversion.TD_Absolute, 1))
          InputData.CompSuperheat = Format(Val(Te) + InputData.ReturnGasTemp, "0.0")
          InputData.EvapSuperHeat = InputData.ReturnGasTemp
          InputData.Subcool = IIf(Unit = EnumUnit.ENGLISH, Format(InputData.SC_File, "0.0"), CommonUtility.UnitConversion.UnitConvert(Format(InputData.SC_File, "0.0"), UConversion.TD_Absolute, 1))
        End If
      ElseIf GlobalPerfConditions.IsCompressor = False Then
        If InputData.ConstRG.Trim().ToLower().StartsWith("y") Then
          InputData.ReturnGasTemp = IIf(Unit = EnumUnit.ENGLISH, InputData.RG_File, CommonUtility.UnitConversion.UnitConvert(InputData.RG_File, UConversion.Temperature, 1))
          InputData.CompSuperheat = Format(Val(InputData.ReturnGasTemp) - Te, "0.0")
          InputData.EvapSuperHeat = InputData.CompSuperheat
          InputData.Subcool = IIf(Unit = EnumUnit.ENGLISH, Format(InputData.SC_File, "0.0"), CommonUtility.UnitConversion.UnitConvert(Format(InputData.SC_File, "0.0"), UConversion.TD_Absolute, 1))


        Else
          InputData.ReturnGasTemp = IIf(Unit = EnumUnit.ENGLISH, InputData.SH_File, CommonUtility.UnitConversion.UnitConvert(InputData.SH_File, UConversion.TD_Absolute, 1))
          InputData.CompSuperheat = Format(Val(Te) + InputData.ReturnGasTemp, "0.0")
          InputData.EvapSuperHeat = InputData.ReturnGasTemp
          InputData.Subcool = IIf(Unit = EnumUnit.ENGLISH, Format(InputData.SC_File, "0.0"), CommonUtility.UnitConversion.UnitConvert(Format(InputData.SC_File, "0.0"), UConversion.TD_Absolute, 1))
        End If
      End If
      ' Economized runs take their values from EconConditions. Other runs get fixed defaults
      ' instead.
      If IsEconomized Then
        InputData.EconCondenserSubcool = EconConditions.EconSubcooling
        InputData.EconomizerSuperheat = EconConditions.EconSuperheat
        InputData.EconomizerTD = EconConditions.EconDeltaT
        ' A setting of "0" maps to "Auto" and "1" maps to "Const SC". Any other value, including
        ' empty, maps to "Const Liq".
        If EconConditions.EconSettings = "0" Then
          InputData.EconomizerSettings = "Auto"
        ElseIf EconConditions.EconSettings = "1" Then
          InputData.EconomizerSettings = "Const SC"
        Else
          InputData.EconomizerSettings = "Const Liq"
        End If
      Else
        ' The defaults are 0 subcool, 10 superheat and 10 TD in English units, each converted as a
        ' temperature difference for metric.
        InputData.EconCondenserSubcool = IIf(Unit = EnumUnit.ENGLISH, 0, CommonUtility.UnitConversion.UnitConvert(0, UConversion.TD_Absolute, 1))
        InputData.EconomizerSuperheat = IIf(Unit = EnumUnit.ENGLISH, 10, CommonUtility.UnitConversion.UnitConvert(10, UConversion.TD_Absolute, 1))
        InputData.EconomizerTD = IIf(Unit = EnumUnit.ENGLISH, 10, CommonUtility.UnitConversion.UnitConvert(10, UConversion.TD_Absolute, 1))
        InputData.EconomizerSettings = "Auto"
      End If

    Catch ex As Exception
      ' Throw without an argument rethrows and keeps the original stack trace. Nothing is logged
      ' or undone here.
      Throw
    End Try
  End Sub
  Private Sub FillInputData(ByVal dtRatings As DataTable, Optional ByVal _dtEnvelope As DataTable = Nothing, Optional ByVal _dtEnvelopeRestriction As DataTable = Nothing, Optional ByVal _dtEnvelopeRestrictionNotes As DataTable = Nothing)
    Dim Template As String
    InputData.Model = dtRatings.Rows(0)("FC_Model")
    ' Each coefficient string starts as "|" and gains the value plus "|" for every matching
    ' column. For example, RT_C1=1.5 and RT_C2=2 give "|1.5|2|", in the table's column order.
    InputData.CapacityCoeff = "|"
    InputData.PowerCoeff = "|"
    InputData.CurrentCoeff = "|"
    InputData.MFCoeff = "|"
    Dim Coeff As String
    For Each dc As DataColumn In dtRatings.Columns
      Dim ColumnName As String = dc.ColumnName
      ' Only five-character names containing "RT_" qualify, such as RT_C1 through RT_C9. A longer
      ' name such as RT_C10 is skipped. The letter after the first underscore picks the target,
      ' and any other letter is ignored.
      If ColumnName.Length = 5 And ColumnName.IndexOf("RT_") >= 0 Then
        Coeff = ColumnName.Substring(ColumnName.IndexOf("_") + 1, 1)
        Select Case Coeff
          Case "C"
            InputData.CapacityCoeff = InputData.CapacityCoeff & dtRatings.Rows(0).Item(ColumnName).ToString & "|"
          Case "W"
            InputData.PowerCoeff = InputData.PowerCoeff & dtRatings.Rows(0).Item(ColumnName).ToString & "|"
          Case "A"
            InputData.CurrentCoeff = InputData.CurrentCoeff & dtRatings.Rows(0).Item(ColumnName).ToString & "|"
          Case "M"
            InputData.MFCoeff = InputData.MFCoeff & dtRatings.Rows(0).Item(ColumnName).ToString & "|"
        End Select
      End If
    Next
    InputData.RatingRefNo = dtRatings.Rows(0)("FC_RatingRefNo")
    InputData.Accuracy = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_Accuracy")), 0, dtRatings.Rows(0).Item("RT_Accuracy"))
    InputData.ConstSuperHeat = dtRatings.Rows(0).Item("RT_ConstSuperHeat")
    InputData.ConstRG = dtRatings.Rows(0).Item("RT_ConstRG")
    InputData.SC_File = dtRatings.Rows(0).Item("RT_Subcool")
    InputData.SH_File = dtRatings.Rows(0).Item("RT_SuperHeat")
    ' A null or empty return gas temperature falls back to 65.
    InputData.RG_File = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_ReturnGasTemp")), 65, IIf(dtRatings.Rows(0).Item("RT_ReturnGasTemp").ToString() = "", 65, dtRatings.Rows(0).Item("RT_ReturnGasTemp").ToString()))
    InputData.ApprVoltageCodes = dtRatings.Rows(0).Item("RT_ApprVoltageCodes")
    InputData.Application = dtRatings.Rows(0)("FC_Application").ToString()
    InputData.RoundingMethod = dtRatings.Rows(0).Item("RT_RoundingMethod")
    ' Only these eight application codes turn on vapor injection and load its coefficients, using
    ' the RatingRefNo set above.
    If InputData.Application = "LV" Or InputData.Application = "MV" Or InputData.Application = "HV" Or InputData.Application = "MM" Or InputData.Application = "LM" Or InputData.Application = "HI" Or InputData.Application = "AE" Or InputData.Application = "HE" Then
      InputData.EVIFlag = True 'For Intermediate vapor injection 
      GetVaporInjectionCoefficients(InputData.RatingRefNo)
    Else
      InputData.EVIFlag = False
    End If
    ' The "R-" prefix is removed again below by Split("-")(1), so "404A" becomes "R-404A" and then
    ' "404A".
    InputData.Refrigerant = "R-" & dtRatings.Rows(0)("FC_Refrigerant")
    InputData.Frequency = dtRatings.Rows(0)("FC_Frequency")
    InputData.PubCodeFile = dtRatings.Rows(0)("FC_PubCode")
    InputData.PubCode = dtRatings.Rows(0)("FC_PubCode")
    InputData.Booster = dtRatings.Rows(0).Item("RT_Booster")
    InputData.DemCool = dtRatings.Rows(0).Item("RT_DemCool")
    InputData.TwoStg = dtRatings.Rows(0).Item("RT_TwoStg")
    InputData.TwoStgwSC = dtRatings.Rows(0).Item("RT_TwoStgwSC")
    ' A null or empty ambient falls back to 95 before any metric conversion.
    InputData.Ambient = IIf(Unit = EnumUnit.ENGLISH, IIf(IsDBNull(dtRatings.Rows(0).Item("RT_Ambient")), 95, IIf(dtRatings.Rows(0).Item("RT_Ambient").ToString() = "", 95, dtRatings.Rows(0).Item("RT_Ambient").ToString())), CommonUtility.UnitConversion.UnitConvert(IIf(IsDBNull(dtRatings.Rows(0).Item("RT_Ambient")), 95, IIf(dtRatings.Rows(0).Item("RT_Ambient").ToString() = "", 95, dtRatings.Rows(0).Item("RT_Ambient").ToString())), UConversion.Temperature, 1))
    InputData.Phase = dtRatings.Rows(0)("RT_Phase")
    InputData.MidDew = ConvertMixRefrigerant_MidToDewPoint(InputData.Refrigerant, dtRatings.Rows(0).Item("rt_MidDew"))
    InputData.PubPerfNo = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_PubPerfNo")), "0", dtRatings.Rows(0).Item("RT_PubPerfNo"))
    ' A null tested voltage defaults to 460.
    InputData.TestedVolts = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_TestedVolts")), 460, dtRatings.Rows(0).Item("RT_TestedVolts"))
    InputData.ProdType = dtRatings.Rows(0).Item("RT_ProdType")
    InputData.NominalVoltage = dtRatings.Rows(0).Item("NominalVoltage")
    InputData.Template = dtRatings.Rows(0).Item("RT_Template")
    Dim SplitRentVal() As String
    ' The last three characters of Model are passed along, so a Model shorter than three
    ' characters makes Substring throw.
    Template = objPerfDll.SelectTemplateFromDB(InputData.Application, InputData.ProdType, InputData.Refrigerant.Split("-").GetValue(1).ToString(), InputData.Model, InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, InputData.TestedVolts, InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), InputData.Template)
    '' If No template is selected then go for select template
    If Template = "|0|0|0|0|" Then
      ' The retry passes an empty template instead of the stored InputData.Template.
      Template = objPerfDll.SelectTemplate(InputData.Application, InputData.ProdType, InputData.Refrigerant.Split("-").GetValue(1).ToString(), InputData.Model, InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, InputData.TestedVolts, InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), "")
    End If
    ' The template string starts with "|", so element 0 is empty. Elements 1 through 4 are the
    ' template name, refrigerant attribute, scroll attribute and loaded text, so fewer than five
    ' elements throws.
    SplitRentVal = Template.Split("|")
    ' The voltage code "ewk", compared case-insensitively, forces EUR_95 whatever template was
    ' returned.
    If InputData.ApprVoltageCodes.ToLower() = "ewk" Then
      UseTemplate = "EUR_95"
    Else
      UseTemplate = SplitRentVal(1)
    End If
    LoadedText = SplitRentVal(4)
    InputData.Template = UseTemplate 'For Showing report for particular template
    InputData.ReportAtrributeScroll = SplitRentVal(3)
    InputData.ReportAttributeRefirgerant = SplitRentVal(2)
    ' The loop matches any segment that contains both the model suffix after its last "-" and a
    ' hyphen.
    For Each s As String In SplitRentVal
      If s.Contains(InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1)) And s.Contains("-") Then
        InputData.ReportAttributeVoltCode = InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1) + "   " + s.Split(" ").GetValue(0).ToString
      End If
    Next
    ' The voltage code text is rebuilt from the model's last three characters, the nominal
    ' voltage, the phase and the frequency, e.g. "XYZ 460-3-60".
    InputData.ReportAttributeVoltCode = Right(InputData.Model, 3) & " " & dtRatings.Rows(0).Item("NominalVoltage") & "-" & dtRatings.Rows(0)("RT_Phase") & "-" & dtRatings.Rows(0)("FC_Frequency")
    If IsNothing(InputData.ReportAttributeVoltCode) Then
      InputData.ReportAttributeVoltCode = Right(InputData.Model, 3) & "   " & dtRatings.Rows(0).Item("NominalVoltage").ToString & "-" & InputData.Phase & "-" & InputData.Frequency
    End If
    ' When no envelope table is given, GetEnvData receives Nothing for all three tables.
    If Not (IsNothing(_dtEnvelope)) Then
      InputData.EnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, _dtEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes).Item("EnvData")
      InputData.RestrictEnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, _dtEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes).Item("RestrictEnvData")
    Else
      InputData.EnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, Nothing, Nothing, Nothing).Item("EnvData")
      InputData.RestrictEnvString = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, Nothing, Nothing, Nothing).Item("RestrictEnvData")
    End If
    ' A restriction string of just "|" means no restrictions, so notes are fetched only when
    ' restrictions exist.
    If InputData.RestrictEnvString = "|" Then
      InputData.EnvRestrictFlag = False
    Else
      InputData.EnvRestrictFlag = True
      InputData.EnvRestrictNotes = GetEnvData(UseTemplate, clsCommonUtility.UseMetric, _dtEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes).Item("EnvRestrictNotes")
    End If
    ' For application LV with product type B, CFH keeps its earlier value and dtRatings is not
    ' disposed. For all other cases, a null CFH becomes "0".
    If InputData.Application = "LV" And InputData.ProdType = "B" Then
    Else
      InputData.CFH = IIf(IsDBNull(dtRatings.Rows(0).Item("FC_CFH")), "0", dtRatings.Rows(0).Item("FC_CFH"))
      dtRatings.Dispose()
    End If
  End Sub
  Private Sub GetVaporInjectionCoefficients(ByVal RatingRefNo As String)
    Dim dt As New DataTable
    Dim CNt, INt As Integer
    Dim Str, Col As String
    CNt = 0
    INt = 0
    ' Single quotes in the reference number are doubled before it is placed into the SQL text.
    dt = DataAccessLayer.clsDataAccessLayer.GetDatatable(ConnectionStringRatings, CommandType.Text, "Select * from dbo_RatingVapor where RV_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
    If dt.Rows.Count > 0 Then
      ' The part of each column name after the first underscore decides its use. Names starting
      ' with "C" fill CC and names starting with "I" fill CI, each in column order from index 0;
      ' all other columns are skipped.
      For Each dc As DataColumn In dt.Columns
        Col = dc.ColumnName
        Str = Col.Substring(Col.IndexOf("_") + 1)
        If Str.StartsWith("C") Then
          CC(CNt) = dt.Rows(0).Item(Col).ToString
          CNt = CNt + 1
        ElseIf Str.StartsWith("I") Then
          ' A null CI value is stored as "-1".
          CI(INt) = IIf(IsDBNull(dt.Rows(0).Item(Col)), "-1", dt.Rows(0).Item(Col).ToString)
          INt = INt + 1
        End If
      Next
      ' A null base reference number becomes "NA".
      InputData.EconBaseRRNo = IIf(IsDBNull(dt.Rows(0).Item("RV_EconBaseRRNo")), "NA", dt.Rows(0).Item("RV_EconBaseRRNo"))
    Else
      ' With no vapor row, CC gets these ten fixed values. CI and EconBaseRRNo are left as they
      ' were.
      CC(0) = "129.4159195"
      CC(1) = "1.617544326"
      CC(2) = "-3.216978152"
      CC(3) = "0.011476326"
      CC(4) = "-0.012565001"
      CC(5) = "0.031184344"
      CC(6) = "-1.08035E-05"
      CC(7) = "-0.000135449"
      CC(8) = "3.84099E-05"
      CC(9) = "-8.67616E-05"
    End If
    dt.Dispose()
  End Sub

#End Region

End Class
