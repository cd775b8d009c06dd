' Builds the empty schema of the compressor result list: a DataTable named FilteredResults, stored
' in the class field _dtCompressorList, with 118 typed columns and no rows. The single method
' creates one DataColumn per field, gives it a name and a String, Double or Int32 type, and then
' appends the columns in a fixed order that sets each column's ordinal position. The field is
' replaced with a brand-new table on every call, so rows from an earlier run are gone afterwards.
' The method therefore has to run before any code that fills or reads _dtCompressorList by column
' name or position.
Imports DataAccessLayer
Imports System.Xml.Serialization

Partial Public Class clsCompressorSelector

#Region " Private Variables "
#End Region

    ''' <summary>
    ''' Recreates _dtCompressorList from scratch in three phases: declare all columns, set each name
    ''' and type, then add them to the table. The declaration order and the naming order do not
    ''' matter. Only the order of the Columns.Add calls fixes the column positions that positional
    ''' readers of the table depend on.
    ''' </summary>
    Public Sub CreateCompressorListTable()
        ' Each variable only holds a detached column until it is passed to Columns.Add. A column
        ' declared here but never added would not appear in the table. Every one of the 118
        ' declared columns is added further down.
        Dim dcModel As New DataColumn
        Dim dcRefrigerant As New DataColumn
        Dim dcFrequency As New DataColumn
        Dim dcPhase As New DataColumn
        Dim dcApplication As New DataColumn
        Dim dcTestedVoltage As New DataColumn
        Dim dcProductType As New DataColumn
        Dim dcRatingRefNo As New DataColumn
        Dim dcPubCode As New DataColumn
        Dim dcSuperheat As New DataColumn
        Dim dcSubcool As New DataColumn
        Dim dcStatus As New DataColumn
        Dim dcProdType As New DataColumn
        Dim dcModelType As New DataColumn
        Dim dcApplication_Abbr As New DataColumn
        Dim dcRatedCapacity As New DataColumn
        Dim dcMatchPercentage As New DataColumn
        Dim dcEER As New DataColumn
        Dim dcMaxEvap As New DataColumn
        Dim dcMaxCond As New DataColumn
        Dim dcRatedPower As New DataColumn
        Dim dcRatedCurrent As New DataColumn
        Dim dcRatedMFRate As New DataColumn
        Dim dcIsentropicEfficiency As New DataColumn

        Dim dcCompCap As New DataColumn
        Dim dcCompEER As New DataColumn
        Dim dcEvapCap As New DataColumn
        Dim dcEvapEER As New DataColumn
        Dim dcNoofUnloaders As New DataColumn

        ' Four groups of ten Double columns follow (C, W, A and M, each numbered 0 to 9). In the
        ' table they are named with an RT_ prefix and take consecutive positions 34 to 73.
        Dim dcC0 As New DataColumn
        Dim dcC1 As New DataColumn
        Dim dcC2 As New DataColumn
        Dim dcC3 As New DataColumn
        Dim dcC4 As New DataColumn
        Dim dcC5 As New DataColumn
        Dim dcC6 As New DataColumn
        Dim dcC7 As New DataColumn
        Dim dcC8 As New DataColumn
        Dim dcC9 As New DataColumn

        Dim dcW0 As New DataColumn
        Dim dcW1 As New DataColumn
        Dim dcW2 As New DataColumn
        Dim dcW3 As New DataColumn
        Dim dcW4 As New DataColumn
        Dim dcW5 As New DataColumn
        Dim dcW6 As New DataColumn
        Dim dcW7 As New DataColumn
        Dim dcW8 As New DataColumn
        Dim dcW9 As New DataColumn

        Dim dcA0 As New DataColumn
        Dim dcA1 As New DataColumn
        Dim dcA2 As New DataColumn
        Dim dcA3 As New DataColumn
        Dim dcA4 As New DataColumn
        Dim dcA5 As New DataColumn
        Dim dcA6 As New DataColumn
        Dim dcA7 As New DataColumn
        Dim dcA8 As New DataColumn
        Dim dcA9 As New DataColumn

        Dim dcM0 As New DataColumn
        Dim dcM1 As New DataColumn
        Dim dcM2 As New DataColumn
        Dim dcM3 As New DataColumn
        Dim dcM4 As New DataColumn
        Dim dcM5 As New DataColumn
        Dim dcM6 As New DataColumn
        Dim dcM7 As New DataColumn
        Dim dcM8 As New DataColumn
        Dim dcM9 As New DataColumn

        Dim dcCondTemp As New DataColumn
        Dim dcEvapTemp As New DataColumn
        Dim dcFamily As New DataColumn
        Dim dcMinCondTemp As New DataColumn

        Dim dcModulated As New DataColumn
        Dim dcEconoSub As New DataColumn
        Dim dcHorsePower As New DataColumn
        Dim dcLRA As New DataColumn
        Dim dcRLA As New DataColumn
        Dim dcRLA156 As New DataColumn
        Dim dcMCC As New DataColumn
        Dim dcFCUnloader1 As New DataColumn
        Dim dcFCUnloader2 As New DataColumn
        Dim dcFCTandem As New DataColumn

        Dim dcHP_Sort As New DataColumn
        Dim dcRGTemp As New DataColumn
        Dim dcConstant As New DataColumn
        Dim dcFCFamily As New DataColumn
        Dim dcIsDigital As New DataColumn


        Dim dcFC_Application As New DataColumn

        Dim dcCHR As New DataColumn

        Dim dcCondSCCap As New DataColumn
        Dim dcNatSCCap As New DataColumn
        Dim dcAEER As New DataColumn
        Dim dcOilCooler As New DataColumn

        ' This group holds six named columns plus dcBlank. They are added together and occupy
        ' positions 110 to 116, with dcBlank in the middle.
        Dim dcRT_CompressorNumber_Left_KW As New DataColumn
        Dim dcRT_Suction_Left_KW As New DataColumn
        ' dcBlank never gets a ColumnName or DataType. When added, it takes the DataTable's
        ' generated default name and the default String type, and it can only be found reliably by
        ' its position, 112.
        Dim dcBlank As New DataColumn
        Dim dcRT_EvapSuperheat_Left_KW As New DataColumn
        Dim dcRT_LiquidTemp_Left_KW As New DataColumn
        Dim dcRT_NaturalSubcooling_Left_KW As New DataColumn
        Dim dcRT_CurrentlyUnused_Left_KW As New DataColumn

        Dim dcUnloader As New DataColumn

        Dim dcRT_PubPerfNo As New DataColumn
        Dim dcRT_Template As New DataColumn

        Dim dcRT_ConstSuperHeat As New DataColumn
        Dim dcRT_SuperHeat As New DataColumn
        Dim dcRT_ReturnGasTemp As New DataColumn
        Dim dcRT_ApprVoltageCodes As New DataColumn
        Dim dcRT_RoundingMethod As New DataColumn
        Dim dcRT_Booster As New DataColumn
        Dim dcRT_DemCool As New DataColumn
        Dim dcRT_TwoStg As New DataColumn
        Dim dcRT_TwoStgwSC As New DataColumn
        Dim dcRT_Ambient As New DataColumn

        Dim dcRT_MidDew As New DataColumn
        Dim dcRT_TestedVolts As New DataColumn
        Dim dcSubcooling As New DataColumn

        Dim dcSubcoolingCapacity As New DataColumn

        ' Assigning a new DataTable drops the field's previous table. Any caller still holding the
        ' old reference keeps seeing the old rows and schema, not this fresh, empty one.
        _dtCompressorList = New DataTable
        ' The TableName is what identifies the table when it is serialized or written as XML, and
        ' it must be unique if the table is placed in a DataSet.
        _dtCompressorList.TableName = "FilteredResults"

        ' Int32 column. A value assigned to a row must convert to an integer. Text such as 2.5
        ' cannot, and the DataRow setter rejects it with an exception naming this column.
        dcUnloader.ColumnName = "Unloader"
        dcUnloader.DataType = System.Type.GetType("System.Int32")

        ' Columns carrying the FC_ or RT_ prefixes use those exact strings as their names, so
        ' lookups elsewhere must match them character for character, apart from letter case.
        dcModel.ColumnName = "FC_Model"
        dcModel.DataType = System.Type.GetType("System.String")

        dcRefrigerant.ColumnName = "FC_Refrigerant"
        dcRefrigerant.DataType = System.Type.GetType("System.String")

        dcFrequency.ColumnName = "FC_Frequency"
        dcFrequency.DataType = System.Type.GetType("System.String")

        dcPhase.ColumnName = "RT_Phase"
        dcPhase.DataType = System.Type.GetType("System.String")

        dcApplication.ColumnName = "RT_Application"
        dcApplication.DataType = System.Type.GetType("System.String")

        ' This column is named RT_TestedVolts. A second, separate column further down is named
        ' RT_TestedVolts_Database. Renaming either to match the other would make Columns.Add throw
        ' a DuplicateNameException, because names in one table must be unique regardless of case.
        dcTestedVoltage.ColumnName = "RT_TestedVolts"
        dcTestedVoltage.DataType = System.Type.GetType("System.String")

        dcProductType.ColumnName = "RT_ProdType"
        dcProductType.DataType = System.Type.GetType("System.String")

        dcRatingRefNo.ColumnName = "FC_RatingRefNo"
        dcRatingRefNo.DataType = System.Type.GetType("System.String")

        dcPubCode.ColumnName = "FC_PubCode"
        dcPubCode.DataType = System.Type.GetType("System.String")

        ' Superheat and Subcool are String columns, so any number stored in them is kept as text.
        ' Comparisons or sorting on them are textual, not numeric.
        dcSuperheat.ColumnName = "Superheat"
        dcSuperheat.DataType = System.Type.GetType("System.String")

        dcSubcool.ColumnName = "Subcool"
        dcSubcool.DataType = System.Type.GetType("System.String")

        dcStatus.ColumnName = "Status"
        dcStatus.DataType = System.Type.GetType("System.String")

        ' ProductType sits alongside RT_ProdType as a separate String column. The two are distinct
        ' names and can hold different values for the same row.
        dcProdType.ColumnName = "ProductType"
        dcProdType.DataType = System.Type.GetType("System.String")

        dcModelType.ColumnName = "ModelType"
        dcModelType.DataType = System.Type.GetType("System.String")
        dcApplication_Abbr.ColumnName = "ApplicationAbbreviation"
        dcApplication_Abbr.DataType = System.Type.GetType("System.String")

        ' RatedCapacity, MatchPercentage and EER are Double, so sorting or filtering through a
        ' DataView on them is numeric. For example, 9.5 orders before 10.2.
        dcRatedCapacity.ColumnName = "RatedCapacity"
        dcRatedCapacity.DataType = System.Type.GetType("System.Double")

        dcMatchPercentage.ColumnName = "MatchPercentage"
        dcMatchPercentage.DataType = System.Type.GetType("System.Double")

        dcEER.ColumnName = "EER"
        dcEER.DataType = System.Type.GetType("System.Double")

        ' RT_MaxEvap and RT_MaxCond are Int32. A fractional Double assigned to them goes through
        ' the standard numeric conversion, which rounds, so 45.6 would be stored as 46.
        dcMaxEvap.ColumnName = "RT_MaxEvap"
        dcMaxEvap.DataType = System.Type.GetType("System.Int32")

        dcMaxCond.ColumnName = "RT_MaxCond"
        dcMaxCond.DataType = System.Type.GetType("System.Int32")

        ' CondTemp and EvapTemp are Strings, while MinCondTemp further down is a Double. Comparing
        ' a value from one with the other needs an explicit conversion first.
        dcCondTemp.ColumnName = "CondTemp"
        dcCondTemp.DataType = System.Type.GetType("System.String")
        dcEvapTemp.ColumnName = "EvapTemp"
        dcEvapTemp.DataType = System.Type.GetType("System.String")


        ' These rated figures are Double and sit at positions 21 to 24, right after the Int32
        ' Unloader column.
        dcRatedPower.ColumnName = "RatedPower"
        dcRatedPower.DataType = System.Type.GetType("System.Double")

        dcRatedCurrent.ColumnName = "RatedCurrent"
        dcRatedCurrent.DataType = System.Type.GetType("System.Double")

        dcRatedMFRate.ColumnName = "RatedMFRate"
        dcRatedMFRate.DataType = System.Type.GetType("System.Double")

        dcIsentropicEfficiency.ColumnName = "IsentropicEfficiency"
        dcIsentropicEfficiency.DataType = System.Type.GetType("System.Double")

        ' LRA, RLA, RLA156 and MCC are String columns. Numeric sorting on them would be textual,
        ' so "100" orders before "20".
        dcLRA.ColumnName = "LRA"
        dcLRA.DataType = System.Type.GetType("System.String")

        dcRLA.ColumnName = "RLA"
        dcRLA.DataType = System.Type.GetType("System.String")

        dcRLA156.ColumnName = "RLA156"
        dcRLA156.DataType = System.Type.GetType("System.String")

        dcMCC.ColumnName = "MCC"
        dcMCC.DataType = System.Type.GetType("System.String")


        ' The four capacity and EER figures here are Double and are added at positions 29 to 32.
        dcCompCap.ColumnName = "CompressorCapacity"
        dcCompCap.DataType = System.Type.GetType("System.Double")

        dcCompEER.ColumnName = "CompressorEER"
        dcCompEER.DataType = System.Type.GetType("System.Double")

        dcEvapCap.ColumnName = "EvaporatorCapacity"
        dcEvapCap.DataType = System.Type.GetType("System.Double")

        dcEvapEER.ColumnName = "EvaporatorEER"
        dcEvapEER.DataType = System.Type.GetType("System.Double")

        ' NoofUnloaders is a String column, separate from the Int32 column named Unloader. The two
        ' carry no constraint linking them.
        dcNoofUnloaders.ColumnName = "NoofUnloaders"
        dcNoofUnloaders.DataType = System.Type.GetType("System.String")

        ' The C group becomes columns RT_C0 to RT_C9, at positions 34 to 43.
        dcC0.ColumnName = "RT_C0"
        dcC0.DataType = System.Type.GetType("System.Double")

        dcC1.ColumnName = "RT_C1"
        dcC1.DataType = System.Type.GetType("System.Double")

        dcC2.ColumnName = "RT_C2"
        dcC2.DataType = System.Type.GetType("System.Double")

        dcC3.ColumnName = "RT_C3"
        dcC3.DataType = System.Type.GetType("System.Double")

        dcC4.ColumnName = "RT_C4"
        dcC4.DataType = System.Type.GetType("System.Double")

        dcC5.ColumnName = "RT_C5"
        dcC5.DataType = System.Type.GetType("System.Double")

        dcC6.ColumnName = "RT_C6"
        dcC6.DataType = System.Type.GetType("System.Double")

        dcC7.ColumnName = "RT_C7"
        dcC7.DataType = System.Type.GetType("System.Double")

        dcC8.ColumnName = "RT_C8"
        dcC8.DataType = System.Type.GetType("System.Double")

        dcC9.ColumnName = "RT_C9"
        dcC9.DataType = System.Type.GetType("System.Double")

        ' The W group becomes RT_W0 to RT_W9, at positions 44 to 53.
        dcW0.ColumnName = "RT_W0"
        dcW0.DataType = System.Type.GetType("System.Double")

        dcW1.ColumnName = "RT_W1"
        dcW1.DataType = System.Type.GetType("System.Double")

        dcW2.ColumnName = "RT_W2"
        dcW2.DataType = System.Type.GetType("System.Double")

        dcW3.ColumnName = "RT_W3"
        dcW3.DataType = System.Type.GetType("System.Double")

        dcW4.ColumnName = "RT_W4"
        dcW4.DataType = System.Type.GetType("System.Double")

        dcW5.ColumnName = "RT_W5"
        dcW5.DataType = System.Type.GetType("System.Double")

        dcW6.ColumnName = "RT_W6"
        dcW6.DataType = System.Type.GetType("System.Double")

        dcW7.ColumnName = "RT_W7"
        dcW7.DataType = System.Type.GetType("System.Double")

        dcW8.ColumnName = "RT_W8"
        dcW8.DataType = System.Type.GetType("System.Double")

        dcW9.ColumnName = "RT_W9"
        dcW9.DataType = System.Type.GetType("System.Double")

        ' The A group becomes RT_A0 to RT_A9, at positions 54 to 63.
        dcA0.ColumnName = "RT_A0"
        dcA0.DataType = System.Type.GetType("System.Double")

        dcA1.ColumnName = "RT_A1"
        dcA1.DataType = System.Type.GetType("System.Double")

        dcA2.ColumnName = "RT_A2"
        dcA2.DataType = System.Type.GetType("System.Double")

        dcA3.ColumnName = "RT_A3"
        dcA3.DataType = System.Type.GetType("System.Double")

        dcA4.ColumnName = "RT_A4"
        dcA4.DataType = System.Type.GetType("System.Double")

        dcA5.ColumnName = "RT_A5"
        dcA5.DataType = System.Type.GetType("System.Double")

        dcA6.ColumnName = "RT_A6"
        dcA6.DataType = System.Type.GetType("System.Double")

        dcA7.ColumnName = "RT_A7"
        dcA7.DataType = System.Type.GetType("System.Double")

        dcA8.ColumnName = "RT_A8"
        dcA8.DataType = System.Type.GetType("System.Double")

        dcA9.ColumnName = "RT_A9"
        dcA9.DataType = System.Type.GetType("System.Double")

        ' The M group becomes RT_M0 to RT_M9, at positions 64 to 73.
        dcM0.ColumnName = "RT_M0"
        dcM0.DataType = System.Type.GetType("System.Double")

        dcM1.ColumnName = "RT_M1"
        dcM1.DataType = System.Type.GetType("System.Double")

        dcM2.ColumnName = "RT_M2"
        dcM2.DataType = System.Type.GetType("System.Double")

        dcM3.ColumnName = "RT_M3"
        dcM3.DataType = System.Type.GetType("System.Double")

        dcM4.ColumnName = "RT_M4"
        dcM4.DataType = System.Type.GetType("System.Double")

        dcM5.ColumnName = "RT_M5"
        dcM5.DataType = System.Type.GetType("System.Double")

        dcM6.ColumnName = "RT_M6"
        dcM6.DataType = System.Type.GetType("System.Double")

        dcM7.ColumnName = "RT_M7"
        dcM7.DataType = System.Type.GetType("System.Double")

        dcM8.ColumnName = "RT_M8"
        dcM8.DataType = System.Type.GetType("System.Double")

        dcM9.ColumnName = "RT_M9"
        dcM9.DataType = System.Type.GetType("System.Double")

        ' CompressorFamily and the later FCFamily are two independent String columns with
        ' different names.
        dcFamily.ColumnName = "CompressorFamily"
        dcFamily.DataType = System.Type.GetType("System.String")
        dcMinCondTemp.ColumnName = "MinCondTemp"
        dcMinCondTemp.DataType = System.Type.GetType("System.Double")


        dcModulated.ColumnName = "Modulated"
        dcModulated.DataType = System.Type.GetType("System.String")

        dcEconoSub.ColumnName = "EconoSubcooling"
        dcEconoSub.DataType = System.Type.GetType("System.String")

        ' HorsePower is text, so sorting on it orders "10" before "2". HP_Sort, right below, is a
        ' Double column that sorts those same values numerically as 2 then 10.
        dcHorsePower.ColumnName = "HorsePower"
        dcHorsePower.DataType = System.Type.GetType("System.String")

        dcHP_Sort.ColumnName = "HP_Sort"
        dcHP_Sort.DataType = System.Type.GetType("System.Double")

        dcFCUnloader1.ColumnName = "FCUnloader1"
        dcFCUnloader1.DataType = System.Type.GetType("System.String")

        dcFCUnloader2.ColumnName = "FCUnloader2"
        dcFCUnloader2.DataType = System.Type.GetType("System.String")

        dcFCTandem.ColumnName = "FCTandem"
        dcFCTandem.DataType = System.Type.GetType("System.String")

        ' ReturnGas and ConstRG are separate from the RT_ReturnGasTemp and RT_ConstSuperHeat
        ' columns defined later. All four are Strings with distinct names.
        dcRGTemp.ColumnName = "ReturnGas"
        dcRGTemp.DataType = System.Type.GetType("System.String")

        dcConstant.ColumnName = "ConstRG"
        dcConstant.DataType = System.Type.GetType("System.String")

        dcFCFamily.ColumnName = "FCFamily"
        dcFCFamily.DataType = System.Type.GetType("System.String")

        ' The column name is IsDigitial exactly as written. Code that reads or writes this field
        ' must use that spelling, or the lookup finds no column.
        dcIsDigital.ColumnName = "IsDigitial"
        dcIsDigital.DataType = System.Type.GetType("System.String")

        dcOilCooler.ColumnName = "OilCooler"
        dcOilCooler.DataType = System.Type.GetType("System.String")

        ' These RT_ columns are all Strings and are appended consecutively at positions 90 to 99.
        dcRT_ConstSuperHeat.ColumnName = "RT_ConstSuperHeat"
        dcRT_ConstSuperHeat.DataType = System.Type.GetType("System.String")

        dcRT_SuperHeat.ColumnName = "RT_SuperHeat"
        dcRT_SuperHeat.DataType = System.Type.GetType("System.String")

        dcRT_ReturnGasTemp.ColumnName = "RT_ReturnGasTemp"
        dcRT_ReturnGasTemp.DataType = System.Type.GetType("System.String")

        dcRT_ApprVoltageCodes.ColumnName = "RT_ApprVoltageCodes"
        dcRT_ApprVoltageCodes.DataType = System.Type.GetType("System.String")

        dcRT_RoundingMethod.ColumnName = "RT_RoundingMethod"
        dcRT_RoundingMethod.DataType = System.Type.GetType("System.String")

        dcRT_Booster.ColumnName = "RT_Booster"
        dcRT_Booster.DataType = System.Type.GetType("System.String")

        dcRT_DemCool.ColumnName = "RT_DemCool"
        dcRT_DemCool.DataType = System.Type.GetType("System.String")

        dcRT_TwoStg.ColumnName = "RT_TwoStg"
        dcRT_TwoStg.DataType = System.Type.GetType("System.String")

        dcRT_TwoStgwSC.ColumnName = "RT_TwoStgwSC"
        dcRT_TwoStgwSC.DataType = System.Type.GetType("System.String")

        dcRT_Ambient.ColumnName = "RT_Ambient"
        dcRT_Ambient.DataType = System.Type.GetType("System.String")

        dcRT_PubPerfNo.ColumnName = "RT_PubPerfNo"
        dcRT_PubPerfNo.DataType = System.Type.GetType("System.String")

        dcRT_MidDew.ColumnName = "RT_MidDew"
        dcRT_MidDew.DataType = System.Type.GetType("System.String")

        ' The name RT_TestedVolts_Database keeps this column distinct from the RT_TestedVolts
        ' column defined near the top. Both coexist in the table.
        dcRT_TestedVolts.ColumnName = "RT_TestedVolts_Database"
        dcRT_TestedVolts.DataType = System.Type.GetType("System.String")

        ' The column is named RT_Subcooling, which is different from the Subcool column above.
        dcSubcooling.ColumnName = "RT_Subcooling"
        dcSubcooling.DataType = System.Type.GetType("System.String")

        ' FC_Application and CHR are Strings, added together after RT_Subcooling at positions 104
        ' and 105.
        dcFC_Application.ColumnName = "FC_Application"
        dcFC_Application.DataType = System.Type.GetType("System.String")

        dcCHR.ColumnName = "CHR"
        dcCHR.DataType = System.Type.GetType("System.String")

        ' SubcoolingCapacity, CondSCCap, NatSCCap and AEER are all String columns, even though
        ' their names suggest figures. Values written to them are stored as text.
        dcSubcoolingCapacity.ColumnName = "SubcoolingCapacity"
        dcSubcoolingCapacity.DataType = System.Type.GetType("System.String")
        dcCondSCCap.ColumnName = "CondSCCap"
        dcCondSCCap.DataType = System.Type.GetType("System.String")

        dcNatSCCap.ColumnName = "NatSCCap"
        dcNatSCCap.DataType = System.Type.GetType("System.String")

        dcAEER.ColumnName = "AEER"
        dcAEER.DataType = System.Type.GetType("System.String")
        ' This column's name and type are assigned again a few lines below with identical values.
        ' The column ends up with whatever the later assignment sets.
        dcRT_CompressorNumber_Left_KW.ColumnName = "CompNumber_Left_KW"
        dcRT_CompressorNumber_Left_KW.DataType = System.Type.GetType("System.String")

        dcRT_Suction_Left_KW.ColumnName = "SuctionGroup_Left_KW"
        dcRT_Suction_Left_KW.DataType = System.Type.GetType("System.String")
        dcRT_CompressorNumber_Left_KW.ColumnName = "CompNumber_Left_KW"
        dcRT_CompressorNumber_Left_KW.DataType = System.Type.GetType("System.String")

        dcRT_EvapSuperheat_Left_KW.ColumnName = "EvapSuperheat_Left_KW"
        dcRT_EvapSuperheat_Left_KW.DataType = System.Type.GetType("System.String")

        dcRT_LiquidTemp_Left_KW.ColumnName = "LiqTemp_Left_KW"
        dcRT_LiquidTemp_Left_KW.DataType = System.Type.GetType("System.String")

        dcRT_NaturalSubcooling_Left_KW.ColumnName = "NaturalSubcooling_Left_KW"
        dcRT_NaturalSubcooling_Left_KW.DataType = System.Type.GetType("System.String")

        ' The column is named CurrentlyUnused_Left_KW exactly as given, and like the other Left_KW
        ' columns it is a String.
        dcRT_CurrentlyUnused_Left_KW.ColumnName = "CurrentlyUnused_Left_KW"
        dcRT_CurrentlyUnused_Left_KW.DataType = System.Type.GetType("System.String")

        ' Add appends each column and assigns its ordinal, starting at 0 with FC_Model. Add throws
        ' if a name is already present in the table, ignoring case, or if the column already
        ' belongs to another table.
        _dtCompressorList.Columns.Add(dcModel)
        _dtCompressorList.Columns.Add(dcRefrigerant)
        _dtCompressorList.Columns.Add(dcFrequency)
        _dtCompressorList.Columns.Add(dcPhase)
        _dtCompressorList.Columns.Add(dcApplication)
        _dtCompressorList.Columns.Add(dcTestedVoltage)
        _dtCompressorList.Columns.Add(dcProductType)
        _dtCompressorList.Columns.Add(dcRatingRefNo)
        _dtCompressorList.Columns.Add(dcPubCode)
        _dtCompressorList.Columns.Add(dcSuperheat)
        _dtCompressorList.Columns.Add(dcSubcool)
        _dtCompressorList.Columns.Add(dcStatus)
        _dtCompressorList.Columns.Add(dcProdType)
        _dtCompressorList.Columns.Add(dcModelType)
        _dtCompressorList.Columns.Add(dcApplication_Abbr)
        _dtCompressorList.Columns.Add(dcRatedCapacity)
        _dtCompressorList.Columns.Add(dcMatchPercentage)
        _dtCompressorList.Columns.Add(dcEER)
        _dtCompressorList.Columns.Add(dcMaxEvap)
        _dtCompressorList.Columns.Add(dcMaxCond)
        ' Unloader is named first in the naming phase but is added here, after RT_MaxCond, so its
        ' ordinal is 20, not 0.
        _dtCompressorList.Columns.Add(dcUnloader)
        _dtCompressorList.Columns.Add(dcRatedPower)
        _dtCompressorList.Columns.Add(dcRatedCurrent)
        _dtCompressorList.Columns.Add(dcRatedMFRate)
        _dtCompressorList.Columns.Add(dcIsentropicEfficiency)
        _dtCompressorList.Columns.Add(dcLRA)
        _dtCompressorList.Columns.Add(dcRLA)
        _dtCompressorList.Columns.Add(dcRLA156)
        _dtCompressorList.Columns.Add(dcMCC)
        _dtCompressorList.Columns.Add(dcCompCap)
        _dtCompressorList.Columns.Add(dcCompEER)
        _dtCompressorList.Columns.Add(dcEvapCap)
        _dtCompressorList.Columns.Add(dcEvapEER)
        _dtCompressorList.Columns.Add(dcNoofUnloaders)
        ' The forty C, W, A and M columns are added in group order, each group running 0 to 9,
        ' which keeps RT_C0 at 34 and RT_M9 at 73.
        _dtCompressorList.Columns.Add(dcC0)
        _dtCompressorList.Columns.Add(dcC1)
        _dtCompressorList.Columns.Add(dcC2)
        _dtCompressorList.Columns.Add(dcC3)
        _dtCompressorList.Columns.Add(dcC4)
        _dtCompressorList.Columns.Add(dcC5)
        _dtCompressorList.Columns.Add(dcC6)
        _dtCompressorList.Columns.Add(dcC7)
        _dtCompressorList.Columns.Add(dcC8)
        _dtCompressorList.Columns.Add(dcC9)
        _dtCompressorList.Columns.Add(dcW0)
        _dtCompressorList.Columns.Add(dcW1)
        _dtCompressorList.Columns.Add(dcW2)
        _dtCompressorList.Columns.Add(dcW3)
        _dtCompressorList.Columns.Add(dcW4)
        _dtCompressorList.Columns.Add(dcW5)
        _dtCompressorList.Columns.Add(dcW6)
        _dtCompressorList.Columns.Add(dcW7)
        _dtCompressorList.Columns.Add(dcW8)
        _dtCompressorList.Columns.Add(dcW9)
        _dtCompressorList.Columns.Add(dcA0)
        _dtCompressorList.Columns.Add(dcA1)
        _dtCompressorList.Columns.Add(dcA2)
        _dtCompressorList.Columns.Add(dcA3)
        _dtCompressorList.Columns.Add(dcA4)
        _dtCompressorList.Columns.Add(dcA5)
        _dtCompressorList.Columns.Add(dcA6)
        _dtCompressorList.Columns.Add(dcA7)
        _dtCompressorList.Columns.Add(dcA8)
        _dtCompressorList.Columns.Add(dcA9)
        _dtCompressorList.Columns.Add(dcM0)
        _dtCompressorList.Columns.Add(dcM1)
        _dtCompressorList.Columns.Add(dcM2)
        _dtCompressorList.Columns.Add(dcM3)
        _dtCompressorList.Columns.Add(dcM4)
        _dtCompressorList.Columns.Add(dcM5)
        _dtCompressorList.Columns.Add(dcM6)
        _dtCompressorList.Columns.Add(dcM7)
        _dtCompressorList.Columns.Add(dcM8)
        _dtCompressorList.Columns.Add(dcM9)
        ' Positions 74 to 89 follow in this order: CondTemp, EvapTemp, CompressorFamily,
        ' MinCondTemp, Modulated, EconoSubcooling, HorsePower, FCUnloader1, FCUnloader2, FCTandem,
        ' HP_Sort, ReturnGas, ConstRG, FCFamily, IsDigitial and OilCooler.
        _dtCompressorList.Columns.Add(dcCondTemp)
        _dtCompressorList.Columns.Add(dcEvapTemp)
        _dtCompressorList.Columns.Add(dcFamily)
        _dtCompressorList.Columns.Add(dcMinCondTemp)
        _dtCompressorList.Columns.Add(dcModulated)
        _dtCompressorList.Columns.Add(dcEconoSub)
        _dtCompressorList.Columns.Add(dcHorsePower)
        _dtCompressorList.Columns.Add(dcFCUnloader1)
        _dtCompressorList.Columns.Add(dcFCUnloader2)
        _dtCompressorList.Columns.Add(dcFCTandem)
        _dtCompressorList.Columns.Add(dcHP_Sort)
        _dtCompressorList.Columns.Add(dcRGTemp)
        _dtCompressorList.Columns.Add(dcConstant)
        _dtCompressorList.Columns.Add(dcFCFamily)
        _dtCompressorList.Columns.Add(dcIsDigital)
        _dtCompressorList.Columns.Add(dcOilCooler)
        _dtCompressorList.Columns.Add(dcRT_ConstSuperHeat)
        _dtCompressorList.Columns.Add(dcRT_SuperHeat)
        _dtCompressorList.Columns.Add(dcRT_ReturnGasTemp)
        _dtCompressorList.Columns.Add(dcRT_ApprVoltageCodes)
        _dtCompressorList.Columns.Add(dcRT_RoundingMethod)
        _dtCompressorList.Columns.Add(dcRT_Booster)
        _dtCompressorList.Columns.Add(dcRT_DemCool)
        _dtCompressorList.Columns.Add(dcRT_TwoStg)
        _dtCompressorList.Columns.Add(dcRT_TwoStgwSC)
        _dtCompressorList.Columns.Add(dcRT_Ambient)
        _dtCompressorList.Columns.Add(dcRT_PubPerfNo)
        _dtCompressorList.Columns.Add(dcRT_MidDew)
        _dtCompressorList.Columns.Add(dcRT_TestedVolts)
        _dtCompressorList.Columns.Add(dcSubcooling)


        ' FC_Application and CHR are added here rather than next to the other FC_ columns, so they
        ' sit at 104 and 105, after RT_Subcooling at 103.
        _dtCompressorList.Columns.Add(dcFC_Application)
        _dtCompressorList.Columns.Add(dcCHR)

        _dtCompressorList.Columns.Add(dcSubcoolingCapacity)
        _dtCompressorList.Columns.Add(dcCondSCCap)
        _dtCompressorList.Columns.Add(dcNatSCCap)
        _dtCompressorList.Columns.Add(dcAEER)

        ' The Left_KW block runs from 110 to 116, with the unnamed dcBlank at 112. Inserting or
        ' removing any column before this block shifts all of these ordinals.
        _dtCompressorList.Columns.Add(dcRT_CompressorNumber_Left_KW)
        _dtCompressorList.Columns.Add(dcRT_Suction_Left_KW)
        ' dcBlank is added with no name set, so the DataTable names it at this point using its
        ' default naming.
        _dtCompressorList.Columns.Add(dcBlank)
        _dtCompressorList.Columns.Add(dcRT_EvapSuperheat_Left_KW)
        _dtCompressorList.Columns.Add(dcRT_LiquidTemp_Left_KW)
        _dtCompressorList.Columns.Add(dcRT_NaturalSubcooling_Left_KW)
        _dtCompressorList.Columns.Add(dcRT_CurrentlyUnused_Left_KW)

        ' RT_Template is named, typed and added in one place after all the others, making it the
        ' last column at ordinal 117.
        dcRT_Template.ColumnName = "RT_Template"
        dcRT_Template.DataType = System.Type.GetType("System.String")
        _dtCompressorList.Columns.Add(dcRT_Template)

    End Sub


End Class
