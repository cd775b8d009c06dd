' Looks up compressor rating records for a model, rating reference number and application, and
' loads them into the shared InputData that the performance calculations read. GetRatings runs a
' joined query across the compressor list, rating, product type, publication code and application
' tables and passes the result to FillInputData. GetRatingsForChangedSettings runs almost the same
' query and passes the result to FillInputDataForChangedConditions. That routine lays the changed
' suction, subcooling and economizer settings over the stored ratings. Shared fields carry the
' state, so InputData, GlobalPerfConditions, EconConditions and the Shared ChangedPerfConditions
' must be assigned before the changed-settings path runs, and every instance writes into the same
' InputData.
Option Explicit On
Imports PerfdllNet
Imports System.Data.SqlClient
Imports System
Imports CommonUtility
Imports ProjectInfo


Partial Public Class PerformanceData

    ''' <summary>
    ''' Shared by every instance. The fill routines overwrite its fields in place, so it must
    ''' already exist before they run.
    ''' </summary>
    Public Shared InputData As Inputs
    Public Shared GlobalPerfConditions As PerformanceConditions
    ''' <summary>
    ''' VB array bounds are upper indexes, so each of these tables holds 51 entries, index 0 to 50.
    ''' </summary>
    Public Shared TableEnvTe(50) As Decimal
    Public Shared TableEnvTc(50) As Decimal
    ''' <summary>
    ''' Ten entries each, index 0 to 9, the same count as the numbered coefficient columns per group
    ''' in the rating query.
    ''' </summary>
    Dim CapacityCoeff(9) As Double
    Dim PowerCoeff(9) As Double
    Dim CurrentCoeff(9) As Double
    Dim MFCoeff(9) As Double
    Public Outputs As TmyOutputs
    Public Shared TeString As String
    Public Shared TcString As String
    ''' <summary>
    ''' Holds the template name chosen in FillInputDataForChangedConditions: either EUR_95 or the
    ''' first field of the selected template string.
    ''' </summary>
    Public Shared UseTemplate As String
    Public Shared DefaultUnitsTextVal As String

    Public Shared NewModel As Boolean = False
    Public Shared ChangedPerfConditions As ChangedPerformanceConditions
    Public Shared EconConditions As EconomizerConditions
    ''' <summary>
    ''' Receives the fifth bar-delimited field of the selected template. It holds the text NULL
    ''' until a template has been loaded.
    ''' </summary>
    Private LoadedText As String = "NULL"
    Dim objIsenEff As New clsCalculateIsentropicEfficiency_VI
    Public Shared CC(10), CI(10) As String
    Public intVoltValue As Integer
    Public Shared dblPow_WOMechSC As Double

    Public Shared dblCap_WOMechSC As Double


    ''' <summary>
    ''' The NewModel parameter hides the shared field of the same name inside this method. When
    ''' NewModel is False, the application code comes from the first single-point or annual-cost
    ''' record, depending on the active tab and parent screen. When it is True, the code comes from
    ''' PerfConditions. A non-null PerfConditions.ApplicationType then overrides either choice.
    ''' </summary>
    Public Sub GetRatings(ByVal PerfConditions As PerformanceConditions, Optional ByVal NewModel As Boolean = False)
        Dim dR As DataTable = New DataTable, strSQL As String, strApplication As String
        If NewModel = False Then
            If clsCommonUtility.ISMechanicalTab = True Then
                strApplication = SinglePointPerf(0).ApplicationType
            Else
                If clsCommonUtility.SeldalixParent = EnumSeldalixParent.Seldalix_Selection Then
                    strApplication = SinglePointPerf(0).ApplicationType
                Else : strApplication = AnnualOperatingCost(0).ApplicationType
                End If
            End If
        Else
            strApplication = PerfConditions.ApplicationType
        End If
        '/* Conditional Statement added as part of 13155
        If Not PerfConditions.ApplicationType Is Nothing Then
            strApplication = PerfConditions.ApplicationType
        End If
        ' The computed Type column is VID when the application is one of the eight listed codes
        ' and the model starts with z and has d as its third character. Other rows with a listed
        ' code get VI, and all remaining rows get Normal. For example, an MM row whose model fits
        ' that pattern gives VID, and the same MM row with any other model gives VI.
        strSQL = "SELECT DISTINCT CompressorList.FC_RatingRefNo, CompressorList.FC_Model, CompressorList.NominalVoltage, " & _
             "CompressorList.FC_Refrigerant, CompressorList.FC_Frequency, CompressorList.FC_CFH, CompressorList.Unloader, " & _
             "CompressorList.FC_ElectricalCode, dbo_Rating.RT_ApprVoltageCodes, " & _
        "dbo_Rating.RT_TestedVolts, dbo_Rating.RT_Phase, dbo_Rating.RT_Subcool, dbo_Rating.RT_Superheat, " & _
        "dbo_Rating.RT_ConstSuperHeat, dbo_Rating.RT_ReturnGasTemp, dbo_Rating.RT_ConstRG," & _
       " dbo_Rating.RT_MinCond, dbo_Rating.RT_MaxCond, dbo_Rating.RT_MinEvap, dbo_Rating.RT_MaxEvap, dbo_Rating.RT_Ambient," & _
       " dbo_Rating.RT_DemCool, dbo_Rating.RT_Booster, dbo_Rating.RT_TwoStg, dbo_Rating.RT_TwoStgwSC, dbo_Rating.RT_C0," & _
       " dbo_Rating.RT_C1, dbo_Rating.RT_C2, dbo_Rating.RT_C3, dbo_Rating.RT_C4, dbo_Rating.RT_C5, dbo_Rating.RT_C6, dbo_Rating.RT_C7," & _
       " dbo_Rating.RT_C8, dbo_Rating.RT_C9," & _
       " dbo_Rating.RT_W0, dbo_Rating.RT_W1, dbo_Rating.RT_W2, dbo_Rating.RT_W3, dbo_Rating.RT_W4, dbo_Rating.RT_W5, dbo_Rating.RT_W6," & _
       " dbo_Rating.RT_W7, dbo_Rating.RT_W8, dbo_Rating.RT_W9, dbo_Rating.RT_A0, dbo_Rating.RT_A1, dbo_Rating.RT_A2, dbo_Rating.RT_A3," & _
       " dbo_Rating.RT_A4, dbo_Rating.RT_A5, dbo_Rating.RT_A6, dbo_Rating.RT_A7, dbo_Rating.RT_A8, dbo_Rating.RT_A9, dbo_Rating.RT_M0," & _
       " dbo_Rating.RT_M1, dbo_Rating.RT_M2, dbo_Rating.RT_M3, dbo_Rating.RT_M4, dbo_Rating.RT_M5, dbo_Rating.RT_M6, dbo_Rating.RT_M7," & _
       " dbo_Rating.RT_M8, dbo_Rating.RT_M9, dbo_Rating.RT_MidDew, dbo_Rating.RT_Accuracy, dbo_Rating.RT_Template," & _
       " ProductType.Product_Type_Description, PublicationCode.Pub_Code_Description, CompressorList.FC_PubCode," & _
       " dbo_Rating.RT_Application, dbo_Rating.RT_ProdType, CompressorList.FC_Application, dbo_Rating.RT_PubPerfNo,dbo_Rating.RT_RoundingMethod" & _
       ", IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV') And Left([FC_Model],1)='z' And Mid([FC_Model],3,1)='d','VID'" & _
       ",IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV'),'VI','Normal')) AS Type" & _
       ", dbo_Rating.RT_RecordDate" & _
       ", Application.ApplicationDescription, Application.ApplicationAbbreviation, CompressorList.RLA1 AS RLA, CompressorList.HiLRA1 AS LRA " & _
       "FROM ((CompressorList INNER JOIN (dbo_Rating INNER JOIN ProductType " & _
        "ON dbo_Rating.RT_ProdType = ProductType.Product_Type_ID) ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo)" & _
         " INNER JOIN PublicationCode ON CompressorList.FC_PubCode = PublicationCode.Pub_code) " & _
         "INNER JOIN Application ON dbo_Rating.RT_Application = Application.ApplicationCode"

        ' Each apostrophe is doubled before its value is embedded in the literal, so a model
        ' containing an apostrophe still matches instead of ending the string early.
        strSQL = strSQL + " WHERE FC_RatingRefNo='" & Replace(PerfConditions.RatingRefNo, "'", "''") & "' and FC_Model='" & Replace(PerfConditions.Model, "'", "''") _
            & "' and FC_Application='" & Replace(strApplication, "'", "''") & "'"
        dR = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, strSQL)

        ' A nonblank nominal voltage narrows the query only when the three keys match more than
        ' one row. In every other case the query text stays unchanged.
        If dR.Rows.Count > 1 Then
            If Not PerfConditions.NominalVoltage Is Nothing Then
                If PerfConditions.NominalVoltage.Trim() <> "" Then
                    strSQL = strSQL & " and NominalVoltage ='" & Replace(PerfConditions.NominalVoltage, "'", "''") & "'"
                End If
            End If

        End If
        ' The query runs a second time whether or not the voltage filter was added, so dR holds
        ' the narrowed rows whenever narrowing happened.
        dR = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, strSQL)
        ' When no row matches, an exception naming the model and reference number is raised and
        ' FillInputData is not called.
        If dR.Rows.Count > 0 Then
            FillInputData(dR, Nothing, Nothing, Nothing)
        Else : Throw New Exception("Data for Model: " & PerfConditions.Model & ", Rating Ref No.: " & PerfConditions.RatingRefNo _
            & " not found")
        End If
        dR.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike GetRatings, the application code here always comes from the single-point or
    ''' annual-cost record. The query also leaves out FC_ElectricalCode, and no nominal-voltage
    ''' narrowing is applied.
    ''' </summary>
    Public Sub GetRatingsForChangedSettings(ByVal ChangedPerfConditions As ChangedPerformanceConditions)
        Dim dR As DataTable = New DataTable, strSQL As String, strApplication As String
        If clsCommonUtility.ISMechanicalTab = True Then
            strApplication = SinglePointPerf(0).ApplicationType
        Else
            If clsCommonUtility.SeldalixParent = EnumSeldalixParent.Seldalix_Selection Then
                strApplication = SinglePointPerf(0).ApplicationType
            Else : strApplication = AnnualOperatingCost(0).ApplicationType
            End If
        End If


        strSQL = "SELECT DISTINCT CompressorList.FC_RatingRefNo, CompressorList.FC_Model, CompressorList.NominalVoltage, " & _
             "CompressorList.FC_Refrigerant, CompressorList.FC_Frequency, CompressorList.FC_CFH, CompressorList.Unloader, " & _
             "dbo_Rating.RT_ApprVoltageCodes, " & _
        "dbo_Rating.RT_TestedVolts, dbo_Rating.RT_Phase, dbo_Rating.RT_Subcool, dbo_Rating.RT_Superheat, " & _
        "dbo_Rating.RT_ConstSuperHeat, dbo_Rating.RT_ReturnGasTemp, dbo_Rating.RT_ConstRG," & _
       " dbo_Rating.RT_MinCond, dbo_Rating.RT_MaxCond, dbo_Rating.RT_MinEvap, dbo_Rating.RT_MaxEvap, dbo_Rating.RT_Ambient," & _
       " dbo_Rating.RT_DemCool, dbo_Rating.RT_Booster, dbo_Rating.RT_TwoStg, dbo_Rating.RT_TwoStgwSC, dbo_Rating.RT_C0," & _
       " dbo_Rating.RT_C1, dbo_Rating.RT_C2, dbo_Rating.RT_C3, dbo_Rating.RT_C4, dbo_Rating.RT_C5, dbo_Rating.RT_C6, dbo_Rating.RT_C7," & _
       " dbo_Rating.RT_C8, dbo_Rating.RT_C9," & _
       " dbo_Rating.RT_W0, dbo_Rating.RT_W1, dbo_Rating.RT_W2, dbo_Rating.RT_W3, dbo_Rating.RT_W4, dbo_Rating.RT_W5, dbo_Rating.RT_W6," & _
       " dbo_Rating.RT_W7, dbo_Rating.RT_W8, dbo_Rating.RT_W9, dbo_Rating.RT_A0, dbo_Rating.RT_A1, dbo_Rating.RT_A2, dbo_Rating.RT_A3," & _
       " dbo_Rating.RT_A4, dbo_Rating.RT_A5, dbo_Rating.RT_A6, dbo_Rating.RT_A7, dbo_Rating.RT_A8, dbo_Rating.RT_A9, dbo_Rating.RT_M0," & _
       " dbo_Rating.RT_M1, dbo_Rating.RT_M2, dbo_Rating.RT_M3, dbo_Rating.RT_M4, dbo_Rating.RT_M5, dbo_Rating.RT_M6, dbo_Rating.RT_M7," & _
       " dbo_Rating.RT_M8, dbo_Rating.RT_M9, dbo_Rating.RT_MidDew, dbo_Rating.RT_Accuracy, dbo_Rating.RT_Template," & _
       " ProductType.Product_Type_Description, PublicationCode.Pub_Code_Description, CompressorList.FC_PubCode," & _
       " dbo_Rating.RT_Application, dbo_Rating.RT_ProdType, CompressorList.FC_Application, dbo_Rating.RT_PubPerfNo,dbo_Rating.RT_RoundingMethod" & _
       ", IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV') And Left([FC_Model],1)='z' And Mid([FC_Model],3,1)='d','VID'" & _
       ",IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV'),'VI','Normal')) AS Type" & _
       ", dbo_Rating.RT_RecordDate" & _
       ", Application.ApplicationDescription, Application.ApplicationAbbreviation, CompressorList.RLA1 AS RLA, CompressorList.HiLRA1 AS LRA " & _
       "FROM ((CompressorList INNER JOIN (dbo_Rating INNER JOIN ProductType " & _
        "ON dbo_Rating.RT_ProdType = ProductType.Product_Type_ID) ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo)" & _
         " INNER JOIN PublicationCode ON CompressorList.FC_PubCode = PublicationCode.Pub_code) " & _
         "INNER JOIN Application ON dbo_Rating.RT_Application = Application.ApplicationCode"

        strSQL = strSQL + " WHERE FC_RatingRefNo='" & Replace(ChangedPerfConditions.RatingRefNo, "'", "''") & "' and FC_Model='" & Replace(ChangedPerfConditions.Model, "'", "''") _
            & "' and FC_Application='" & Replace(strApplication, "'", "''") & "'"


        dR = DataAccessLayer.clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, strSQL)

        ' The error text uses the model and reference number already held in the shared InputData,
        ' not the values in ChangedPerfConditions.
        If dR.Rows.Count > 0 Then
            FillInputDataForChangedConditions(dR, ChangedPerfConditions)
        Else : Throw New Exception("Data for Model: " & InputData.Model & ", Rating Ref No.: " & InputData.RatingRefNo _
            & " not found")
        End If

    End Sub

    ''' <summary>
    ''' Reads only the first row of dtRatings and writes into the shared InputData. The parameter
    ''' hides the shared field of the same name. Qualified PerformanceData.ChangedPerfConditions
    ''' references below therefore read the shared field, while unqualified ones read the argument.
    ''' </summary>
    Private Sub FillInputDataForChangedConditions(ByVal dtRatings As DataTable, ByVal ChangedPerfConditions As PerformanceData.ChangedPerformanceConditions)
        InputData.Model = dtRatings.Rows(0).Item("FC_Model")
        ' Each coefficient string starts with a bar, so the finished string is bar-delimited at
        ' both ends.
        InputData.CapacityCoeff = "|"
        InputData.PowerCoeff = "|"
        InputData.CurrentCoeff = "|"
        InputData.MFCoeff = "|"
        Dim strCoeff As String, strColumn As String
        For Each c As DataColumn In dtRatings.Columns
            strColumn = c.ColumnName
            ' Only five-character names containing RT_ qualify, which in this query are the
            ' numbered coefficient columns. The letter after the underscore picks the group: for
            ' RT_W3 the underscore sits at index 2, so the letter is W. Values are appended in
            ' SELECT order, which gives |W0|W1|...|W9| for power.
            If strColumn.Length = 5 And strColumn.IndexOf("RT_") >= 0 Then
                strCoeff = strColumn.Substring(strColumn.IndexOf("_") + 1, 1)
                Select Case strCoeff
                    Case "C"
                        InputData.CapacityCoeff = InputData.CapacityCoeff & dtRatings.Rows(0).Item(strColumn).ToString & "|"
                    Case "W"
                        InputData.PowerCoeff = InputData.PowerCoeff & dtRatings.Rows(0).Item(strColumn).ToString & "|"
                    Case "A"
                        InputData.CurrentCoeff = InputData.CurrentCoeff & dtRatings.Rows(0).Item(strColumn).ToString & "|"
                    Case "M"
                        InputData.MFCoeff = InputData.MFCoeff & dtRatings.Rows(0).Item(strColumn).ToString & "|"
                End Select
            End If
        Next
        ' A null or empty stored return-gas temperature falls back to 65.
        InputData.RG_File = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_ReturnGasTemp")), 65, IIf(dtRatings.Rows(0).Item("RT_ReturnGasTemp").ToString() = "", 65, dtRatings.Rows(0).Item("RT_ReturnGasTemp").ToString()))
        ' DataRow lookup by name falls back to a case-insensitive match. That is how RT_SuperHeat
        ' here and rt_MidDew below find the columns selected as RT_Superheat and RT_MidDew.
        InputData.SC_File = dtRatings.Rows(0).Item("RT_Subcool")
        InputData.SH_File = dtRatings.Rows(0).Item("RT_SuperHeat")

        '/* Changes made as part 16543
        If PerformanceData.ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then

            ' Under constant return gas, compressor superheat is the return-gas temperature minus
            ' Te, formatted to one decimal place. Return gas 65 with Te 20 gives 45.0.
            InputData.ReturnGasTemp = (ChangedPerfConditions.ReturnGasTemp)
            InputData.CompSuperheat = Format(Val(InputData.ReturnGasTemp) - ChangedPerfConditions.Te, "0.0")
            InputData.EvapSuperHeat = (GlobalPerfConditions.EvapSuperheat)
            InputData.Subcool = Format(ChangedPerfConditions.SubcoolingTemp, "0.0")

            '/* Changes made as part 15784 
            'ReturnGasTemp should not change as there is no change in Evap Superheat
        Else

            ' In this branch the ReturnGasTemp value is added to Te instead, so Te -10 with 20
            ' gives 10.0. In both branches evaporator superheat comes from GlobalPerfConditions,
            ' not from the changed settings.
            InputData.ReturnGasTemp = (ChangedPerfConditions.ReturnGasTemp)
            InputData.CompSuperheat = Format(Val(ChangedPerfConditions.Te) + InputData.ReturnGasTemp, "0.0")
            InputData.EvapSuperHeat = (GlobalPerfConditions.EvapSuperheat)
            InputData.Subcool = Format(ChangedPerfConditions.SubcoolingTemp, "0.0")
        End If
        '/*End- for 16543
        If clsCommonUtility.IsEconomized = True Then

            ' With an economizer, the plain subcool is forced to zero and condenser subcooling is
            ' decided by EconSettings.
            InputData.EconomizerSuperheat = EconConditions.EconSuperheat
            InputData.EconomizerTD = EconConditions.EconDeltaT
            InputData.Subcool = 0

            ' Setting 0 means Auto with no condenser subcool, and setting 1 keeps the changed
            ' subcooling value. Any other value stores a liquid temperature: Tc from
            ' GlobalPerfConditions minus the changed subcooling, so Tc 100 with subcooling 10
            ' gives 90.
            If EconConditions.EconSettings = "0" Then
                InputData.EconomizerSettings = "Auto"
                InputData.EconCondenserSubcool = 0
            ElseIf EconConditions.EconSettings = "1" Then
                InputData.EconomizerSettings = "Const SC"
                InputData.EconCondenserSubcool = PerformanceData.ChangedPerfConditions.SubcoolingTemp
            Else
                InputData.EconomizerSettings = "Const Liq"
                InputData.EconCondenserSubcool = GlobalPerfConditions.Tc - PerformanceData.ChangedPerfConditions.SubcoolingTemp
            End If


        Else
            ' Without an economizer, the defaults 0, 10 and 10 are used as they stand in IP units.
            ' In other unit systems they are converted from IP temperature differences.
            InputData.EconCondenserSubcool = IIf(clsCommonUtility.Unit = EnumUnit.IP, 0, UnitConversion.UnitConvert(0, UConversion.DiffTemp, EnumUnit.IP))
            InputData.EconomizerSuperheat = IIf(clsCommonUtility.Unit = EnumUnit.IP, 10, UnitConversion.UnitConvert(10, UConversion.DiffTemp, EnumUnit.IP))
            InputData.EconomizerTD = IIf(clsCommonUtility.Unit = EnumUnit.IP, 10, UnitConversion.UnitConvert(10, UConversion.DiffTemp, EnumUnit.IP))
            InputData.EconomizerSettings = "Auto"
        End If


        ' A null accuracy becomes 0.
        InputData.Accuracy = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_Accuracy")), 0, dtRatings.Rows(0).Item("RT_Accuracy"))
        InputData.ConstSuperHeat = dtRatings.Rows(0).Item("RT_ConstSuperHeat")
        InputData.ConstRG = dtRatings.Rows(0).Item("RT_ConstRG")
        InputData.ApprVoltageCodes = (dtRatings.Rows(0).Item("RT_ApprVoltageCodes"))
        InputData.Application = dtRatings.Rows(0).Item("RT_Application").ToString
        ' These eight codes set EVIFlag and load extra coefficients for the rating reference
        ' number already held in InputData. This list has HE where the query's Type list has HG.
        If InputData.Application = "LV" Or InputData.Application = "MV" Or InputData.Application = "HV" _
        Or InputData.Application = "MM" Or InputData.Application = "LM" Or InputData.Application = "HI" _
        Or InputData.Application = "AE" Or InputData.Application = "HE" Then
            InputData.EVIFlag = True
            GetVaporInjectionCoefficients(InputData.RatingRefNo)
        Else
            InputData.EVIFlag = False
        End If
        ' The R- prefix is removed again by splitting on the dash for the template lookups below.
        ' A stored 404A becomes R-404A here and is passed back as 404A.
        InputData.Refrigerant = "R-" & dtRatings.Rows(0).Item("FC_Refrigerant")
        InputData.Frequency = (dtRatings.Rows(0).Item("FC_Frequency"))
        InputData.PubCodeFile = (dtRatings.Rows(0).Item("FC_PubCode"))
        InputData.PubCode = (dtRatings.Rows(0).Item("FC_PubCode"))
        InputData.Booster = (dtRatings.Rows(0).Item("RT_Booster"))
        InputData.DemCool = (dtRatings.Rows(0).Item("RT_DemCool"))
        InputData.TwoStg = (dtRatings.Rows(0).Item("RT_TwoStg"))
        InputData.TwoStgwSC = (dtRatings.Rows(0).Item("RT_TwoStgwSC"))
        ' Ambient defaults to 95 when the column is null or empty. The value is kept as it is in
        ' IP units and is otherwise converted from an IP temperature.
        InputData.Ambient = IIf(clsCommonUtility.Unit = EnumUnit.IP, IIf(IsDBNull(dtRatings.Rows(0).Item("RT_Ambient")), 95, IIf(dtRatings.Rows(0).Item("RT_Ambient").ToString() = "", 95, dtRatings.Rows(0).Item("RT_Ambient").ToString())), UnitConversion.UnitConvert(IIf(IsDBNull(dtRatings.Rows(0).Item("RT_Ambient")), 95, IIf(dtRatings.Rows(0).Item("RT_Ambient").ToString() = "", 95, dtRatings.Rows(0).Item("RT_Ambient").ToString())), UConversion.Temp, EnumUnit.IP))
        InputData.Phase = dtRatings.Rows(0).Item("RT_Phase")
        InputData.MidDew = ConvertMixRefrigerant_MidToDewPoint(InputData.Refrigerant, dtRatings.Rows(0).Item("rt_MidDew"))
        ' A missing publication performance number becomes the string 0, and a missing tested
        ' voltage below becomes 460.
        InputData.PubPerfNo = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_PubPerfNo")), "0", dtRatings.Rows(0).Item("RT_PubPerfNo"))

        InputData.TestedVolts = IIf(IsDBNull(dtRatings.Rows(0).Item("RT_TestedVolts")), 460, dtRatings.Rows(0).Item("RT_TestedVolts"))
        InputData.ProdType = dtRatings.Rows(0).Item("RT_ProdType")
        InputData.Template = dtRatings.Rows(0).Item("RT_Template")
        Dim Template As String
        ' The last three characters of the model go in as a separate argument, so the model must
        ' have at least three characters or Substring throws.
        Template = clsCommonUtility.objPerfDll.SelectTemplateFromDB(InputData.Application, InputData.ProdType, _
                           InputData.Refrigerant.Split("-").GetValue(1).ToString, _
                           InputData.Model, InputData.Booster, _
                           InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, _
                           InputData.TestedVolts, InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), _
                           InputData.Template)
        ' A result of four zero fields counts as no stored template. In that case the rule-based
        ' SelectTemplate is tried with an empty template name.
        If Template = "|0|0|0|0|" Then Template = clsCommonUtility.objPerfDll.SelectTemplate( _
                           InputData.Application, InputData.ProdType, _
                           InputData.Refrigerant.Split("-").GetValue(1).ToString, _
                           InputData.Model, InputData.Booster, _
                           InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, _
                           InputData.TestedVolts, InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), "")
        ' The template string starts with a bar, so element 0 is empty. Fields 1 to 4 are the
        ' template name, refrigerant attribute, scroll attribute and loaded text, and fewer than
        ' five elements would make these index reads throw.
        Dim strArray = Template.Split("|"c)
        ' The approval code ewk, in any letter case, forces the EUR_95 template whatever the
        ' lookup returned.
        If InputData.ApprVoltageCodes.ToLower = "ewk" Then
            UseTemplate = "EUR_95"
        Else
            UseTemplate = strArray(1)
        End If
        LoadedText = strArray(4)
        InputData.Template = UseTemplate
        InputData.ReportAtrributeScroll = strArray(3)
        InputData.ReportAttributeRefirgerant = strArray(2)
        ' A template field that contains both the model's text after its last dash and a dash sets
        ' the voltage code. The code becomes that suffix, three spaces, then the field's first
        ' space-separated word. A later match overwrites an earlier one.
        For Each s As String In strArray
            If s.Contains(InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1)) And s.Contains("-") = True Then
                InputData.ReportAttributeVoltCode = InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1) + "   " + s.Split(" ").GetValue(0).ToString

            End If
        Next
        ' A nonblank NominalVoltage already held in InputData replaces the scanned voltage code.
        ' The new code is the last three model characters, a space, then the voltage, phase and
        ' frequency joined by dashes.
        If Not InputData.NominalVoltage Is Nothing Then
            If InputData.NominalVoltage <> "" Then
                InputData.ReportAttributeVoltCode = Right(InputData.Model, 3) + " " & InputData.NominalVoltage & "-" & dtRatings.Rows(0).Item("RT_Phase") & "-" _
                    & dtRatings.Rows(0).Item("FC_Frequency")
            End If
        End If

        ' For LV rows with product type B, CFH keeps whatever InputData already holds. All other
        ' rows take FC_CFH, or 0 when it is null.
        If InputData.Application = "LV" And InputData.ProdType = "B" Then
        Else
            InputData.CFH = IIf(IsDBNull(dtRatings.Rows(0).Item("FC_CFH")), 0, dtRatings.Rows(0).Item("FC_CFH"))
        End If

    End Sub



End Class
