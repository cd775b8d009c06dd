' Builds compressor rating tables through objPerfDll.RatingTable and loads rating data into report
' tables over OLE DB. CreateTables and CreateTables_Export each call GetRatings, work out a
' suction condition code, a suction temperature and subcooling in the shared InputData, and pick a
' volt code. Each then returns the table string, or an empty string when no template is set or any
' step throws. TransferDataToAccess is the load path: ClearDataOfThisModel removes the model's
' header and detail rows, CreateHeaderForThisModel inserts a new CompressorHeader row and reads
' back its ModelID, and CreateTempTable rewrites RatingTempTable from the "|" and ";" separated
' data. The SQL text is built by concatenation, with single quotes doubled in string values.
Imports System.Data.OleDb
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports DataAccessLayer


Partial Public Class PerformanceData


    ''' <summary>
    ''' Returns an Object holding the RatingTable string, or an empty string when UseTemplate is
    ''' Nothing or any step throws, so an empty result covers both cases. InputData.Subcool and
    ''' InputData.UseVoltCode are written as side effects.
    ''' </summary>
    Public Function CreateTables(ByVal PerfConditions As PerformanceConditions)
        Dim SuctionCondition As String = ""
        Dim SuctionTemp As Double = 0

        Dim objAdo As Object
        Dim VoltCodeValueUsed As Boolean

        Dim UseVoltCode As String = ""
        Dim EnvParams As String
        Dim Envnum As Integer
        Try
            ' GetRatings runs before any InputData field is read here, so everything below works
            ' on the values present after that call.
            GetRatings(PerfConditions, False)

            ' Only constant return gas is told apart; every other suction condition takes the
            ' superheat path. Subcooling comes from PerfConditions either way.
            If PerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                SuctionCondition = "RG"
                SuctionTemp = PerfConditions.ReturnGasTemp
                InputData.Subcool = PerfConditions.SubcoolingTemp
            Else
                SuctionCondition = "SH"
                ' Superheat comes from the file value, with 90 used when SH_File is 0; e.g.
                ' SH_File 0 gives 90, SH_File 20 gives 20.
                SuctionTemp = IIf(InputData.SH_File = 0, 90, InputData.SH_File)
                InputData.Subcool = PerfConditions.SubcoolingTemp
            End If

            ' The empty argument calls GetUseVoltCode with no nominal voltage, unlike
            ' CreateTables_Export, which passes PerfConditions.NominalVoltage when it is set.
            UseVoltCode = GetUseVoltCode("")
            InputData.UseVoltCode = UseVoltCode
            ' A volt code containing "TA5" is replaced by the fixed string only in InputData; the
            ' local UseVoltCode passed to RatingTable keeps what GetUseVoltCode returned.
            If InputData.UseVoltCode.Contains("TA5") Then
                InputData.UseVoltCode = "TA5    230-3-60"
            End If
            Dim EnvStringValue As String = ""
            If UseTemplate Is Nothing Then
                EnvStringValue = ""
            Else
                Call GetEnvTableData(UseTemplate, UseMetric)
                ' EnvParams is "|" followed by each of the ten CC entries and a "|". When all ten
                ' are empty the result is eleven pipes, which the check below turns into an empty
                ' string.
                EnvParams = "|"
                For Envnum = 0 To 9
                    EnvParams = EnvParams + CC(Envnum) + "|"
                Next
                If EnvParams = "|||||||||||" Then
                    EnvParams = String.Empty
                End If
                ' A missing economizer base reference number is sent as "NA" here, while
                ' CreateTables_Export sends an empty string.
                If InputData.EconBaseRRNo Is Nothing Then
                    InputData.EconBaseRRNo = "NA"
                End If
                ' The volt code flag is set only for refrigerants whose name contains "407C".
                VoltCodeValueUsed = IIf(InputData.Refrigerant.Contains("407C"), True, False)
                ' Commas on both sides make this an exact match on a list entry: with
                ' NewSITRatingRefNumbers "12,34," and RatingRefNo "34", ",12,34," contains ",34,",
                ' while RatingRefNo "3" does not match. The last entry matches only if the list
                ' ends with a comma.
                If ("," & NewSITRatingRefNumbers).Contains("," & InputData.RatingRefNo & ",") Then
                    objPerfDll.UseNewSITEquation = True
                Else
                    objPerfDll.UseNewSITEquation = False
                End If
                objPerfDll.AppCode = InputData.Application
                ' The refrigerant text after the first hyphen is sent, e.g. "R-404A" gives "404A";
                ' a name without a hyphen throws here and the method returns "". Where
                ' CreateTables_Export passes the condenser subcool, economizer TD, economizer
                ' superheat and EcoSettings, this call passes InputData.Subcool, 10, 10 and
                ' "Auto".
                EnvStringValue = objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant.Split("-").GetValue(1).ToString, SuctionTemp, InputData.Subcool, SuctionCondition, VoltCodeValueUsed, _
                                                               InputData.MidDew, UseVoltCode, InputData.Frequency, InputData.SC_File, InputData.RG_File, InputData.SH_File, InputData.ConstSuperHeat, _
                                                               InputData.CapacityCoeff, InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, InputData.TestedVolts, InputData.Phase, _
                                                               InputData.ProdType, InputData.CFH, InputData.EnvString, InputData.RestrictEnvString, "", "A", UseMetric, UUnitCapacity, _
                                                               UUnitMassFlow, EnvParams, InputData.EconBaseRRNo, InputData.Subcool, 10, 10, "Auto", False, UseTemplate, InputData.RoundingMethod, InputData.Model, False, _
                                                               1305)
            End If
100:        objAdo = EnvStringValue
        Catch ex As Exception
            ' Any exception is swallowed and reported as an empty string, the same value as the
            ' no-template case.
            objAdo = ""
        End Try
        Return objAdo
    End Function
    ''' <summary>
    ''' Rows are "|" separated and fields within a row are ";" separated. Old data for the model is
    ''' removed before the new header is inserted. Errors are passed on to the caller.
    ''' </summary>
    Private Sub TransferDataToAccess(ByVal ratingData As String, ByVal Model As String, ByVal modelType As String)
        ' ratingData = 1|2|3
        Dim strArr() As String
        ' Split on "|" keeps empty entries, so a trailing "|" yields a final empty string, which
        ' CreateTempTable skips.
        strArr = ratingData.Split("|")
        Dim ModelId As Integer

        Try
            ' The model's old rows are removed before the header insert, so the ModelID lookup in
            ' CreateHeaderForThisModel finds the new row rather than an older one with the same
            ' model name.
            Call ClearDataOfThisModel(Model)
            ModelId = CreateHeaderForThisModel(Model)
            '' now we have to parse the data and create rows.
            Call CreateTempTable(strArr, Model)
        Catch ex As Exception
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Export variant of CreateTables. It also fills EconCondenserSubcool and the economizer TD and
    ''' superheat, passes the nominal voltage to GetUseVoltCode, converts inputs to metric when
    ''' exporting coefficients, and sets the refrigerant on objPerfDll before the call. Returns the
    ''' RatingTable string, or an empty string when UseTemplate is Nothing or anything throws.
    ''' </summary>
    Public Function CreateTables_Export(ByVal PerfConditions As PerformanceConditions)
        Dim SuctionCondition As String = ""
        Dim SuctionTemp As Double = 0
        Dim objAdo As Object
        Dim VoltCodeValueUsed As Boolean
        Dim UseVoltCode As String = ""
        Dim EnvParams As String
        Dim Envnum As Integer
        Dim CondenserSubcoolInC As Double = 0.0
        Try
            GetRatings(PerfConditions, False)
            ' With IsConditionSettings set, the suction condition and subcooling come from
            ' ChangedPerfConditions, but the suction temperature is still
            ' PerfConditions.ReturnGasTemp in both the return gas and superheat cases.
            If GlobalPerfConditions.IsConditionSettings = True Then
                If ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                    SuctionCondition = "RG"
                    SuctionTemp = PerfConditions.ReturnGasTemp
                    ' For EVI compressors the economizer subcooling is its own setting; otherwise
                    ' EconCondenserSubcool mirrors the condenser subcooling.
                    If InputData.EVIFlag = True Then
                        InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                        InputData.EconCondenserSubcool = ChangedPerfConditions.EconomizerSubcooling
                    Else
                        InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                        InputData.EconCondenserSubcool = ChangedPerfConditions.SubcoolingTemp
                    End If
                ElseIf ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantSuperHeat Then
                    SuctionCondition = "SH"
                    SuctionTemp = PerfConditions.ReturnGasTemp
                    If InputData.EVIFlag = True Then
                        InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                        InputData.EconCondenserSubcool = ChangedPerfConditions.EconomizerSubcooling
                    Else
                        InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                        InputData.EconCondenserSubcool = ChangedPerfConditions.SubcoolingTemp
                    End If
                Else
                    ' Neither return gas nor superheat: if DefaultParameterValue contains "rg" in
                    ' any case, the return gas temperature is used. Non-EVI models then get the
                    ' condition code "Y" instead of "RG" or "SH".
                    If DefaultParameterValue.ToLower.Contains("rg") = True Then
                        SuctionTemp = PerfConditions.ReturnGasTemp
                        If InputData.EVIFlag = True Then
                            InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                            InputData.EconCondenserSubcool = ChangedPerfConditions.EconomizerSubcooling
                            SuctionCondition = "RG"
                        Else
                            InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                            InputData.EconCondenserSubcool = ChangedPerfConditions.SubcoolingTemp
                            SuctionCondition = "Y"
                        End If
                    Else
                        ' A nonzero file superheat wins; SH_File 0 falls back to the return gas
                        ' temperature, not the 90 used in CreateTables.
                        SuctionTemp = IIf(InputData.SH_File = 0, PerfConditions.ReturnGasTemp, InputData.SH_File)
                        If InputData.EVIFlag = True Then
                            InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                            InputData.EconCondenserSubcool = ChangedPerfConditions.EconomizerSubcooling
                            SuctionCondition = "SH"
                        Else
                            InputData.Subcool = ChangedPerfConditions.SubcoolingTemp
                            InputData.EconCondenserSubcool = ChangedPerfConditions.SubcoolingTemp
                            SuctionCondition = "Y"
                        End If
                    End If
                End If
            Else
                ' Without condition settings everything comes from PerfConditions, and
                ' EconCondenserSubcool equals the condenser subcooling even for EVI models.
                If PerfConditions.SuctionCondition = enumSuctionCondition.ConstantReturnGas Then
                    SuctionCondition = "RG"
                    SuctionTemp = PerfConditions.ReturnGasTemp
                    InputData.Subcool = PerfConditions.SubcoolingTemp
                    InputData.EconCondenserSubcool = PerfConditions.SubcoolingTemp
                ElseIf PerfConditions.SuctionCondition = enumSuctionCondition.ConstantSuperHeat Then
                    SuctionCondition = "SH"
                    SuctionTemp = IIf(InputData.SH_File = 0, PerfConditions.ReturnGasTemp, InputData.SH_File)
                    InputData.Subcool = PerfConditions.SubcoolingTemp
                    InputData.EconCondenserSubcool = PerfConditions.SubcoolingTemp
                Else
                    ' Same "rg" test as above; only EVI models keep "RG" or "SH", and others send
                    ' "Y".
                    If DefaultParameterValue.ToLower.Contains("rg") Then
                        If InputData.EVIFlag = True Then
                            SuctionCondition = "RG"
                        Else
                            SuctionCondition = "Y"
                        End If
                        SuctionTemp = PerfConditions.ReturnGasTemp
                        InputData.Subcool = PerfConditions.SubcoolingTemp
                        InputData.EconCondenserSubcool = PerfConditions.SubcoolingTemp
                    Else
                        If InputData.EVIFlag = True Then
                            SuctionCondition = "SH"
                        Else
                            SuctionCondition = "Y"
                        End If
                        SuctionTemp = IIf(InputData.SH_File = 0, PerfConditions.ReturnGasTemp, InputData.SH_File)
                        InputData.Subcool = PerfConditions.SubcoolingTemp
                        InputData.EconCondenserSubcool = PerfConditions.SubcoolingTemp
                    End If
                End If
            End If

            If InputData.EVIFlag = True Then
                VoltCodeValueUsed = True
            Else
                VoltCodeValueUsed = False
            End If
            ' A set nominal voltage is passed to GetUseVoltCode; otherwise the empty string asks
            ' for the default, as in CreateTables.
            If Not PerfConditions.NominalVoltage Is Nothing Then
                UseVoltCode = GetUseVoltCode(PerfConditions.NominalVoltage)
            Else
                UseVoltCode = GetUseVoltCode("")
            End If
            InputData.UseVoltCode = UseVoltCode
            If InputData.UseVoltCode.Contains("TA5") Then
                InputData.UseVoltCode = "TA5    230-3-60"
            End If
            Dim EnvStringValue As String = ""
            If UseTemplate Is Nothing Then
                EnvStringValue = ""
            Else
                Call GetEnvTableData(UseTemplate, UseMetric)
                EnvParams = "|"
                ' Environment parameters are collected only for EVI models with product type "Z";
                ' in every other case EnvParams stays "|" and is cleared below.
                If InputData.EVIFlag = True And InputData.ProdType = "Z" Then
                    For Envnum = 0 To 9
                        EnvParams = EnvParams + CC(Envnum) + "|"
                    Next
                End If
                ' Two empty forms are cleared: eleven pipes when all ten CC entries are empty, and
                ' a lone "|" when the loop was skipped.
                If EnvParams = "|||||||||||" Or EnvParams = "|" Then
                    EnvParams = String.Empty
                End If
                If InputData.EconBaseRRNo Is Nothing Then
                    InputData.EconBaseRRNo = ""
                End If
                ' Economizer TD and superheat come from the changed conditions when those are set.
                ' Otherwise both default to 10 in English units, or to 10 converted as a
                ' temperature difference in other units.
                If GlobalPerfConditions.IsConditionSettings = True Then
                    InputData.EconomizerTD = ChangedPerfConditions.EconomizerDeltaT
                    InputData.EconomizerSuperheat = ChangedPerfConditions.EconomizerSuperheat
                Else
                    InputData.EconomizerTD = 10
                    InputData.EconomizerSuperheat = 10
                    InputData.EconomizerTD = IIf(Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifference, 1))
                    InputData.EconomizerSuperheat = IIf(Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.TemperatureDifference, 1))
                End If
                Dim DefEvSubcoolinKH As Double = 0
                If VI_NONVI = EnumVI_NONVI.NONVI Then
                    DefEvSubcoolinKH = 0
                Else
                    DefEvSubcoolinKH = GlobalPerfConditions.SubcoolingTemp
                End If
                If intVoltValue = -1 Then
                    intVoltValue = InputData.TestedVolts
                End If
                ' The voltage passed to RatingTable is always InputData.TestedVolts, whatever
                ' intVoltValue held before.
                intVoltValue = InputData.TestedVolts
                ' This refrigerant test decides the flag passed to RatingTable; e.g. "R-407C" sets
                ' it True whatever EVIFlag is.
                VoltCodeValueUsed = IIf(InputData.Refrigerant.Contains("407C"), True, False)
                ' Conversion happens only for coefficient export in metric units. Superheat is a
                ' temperature difference, so it uses DeltaTemperature, while a return gas value is
                ' an absolute temperature. For non-EVI models in this branch, CondenserSubcoolInC
                ' stays at 0.0.
                If Unit = EnumUnit.Metric And IsFromExportCoefficients = True Then
                    If ChangedPerfConditions.SuctionCondition = enumSuctionCondition.ConstantSuperHeat Then
                        SuctionTemp = UnitConversion.UnitConvert(SuctionTemp, UConversion.DeltaTemperature, 2)
                    Else
                        SuctionTemp = UnitConversion.UnitConvert(SuctionTemp, UConversion.Temperature, 2)
                    End If
                    If InputData.EVIFlag = True Then
                        ' With "Const Liq" the economizer value is converted as an absolute
                        ' temperature; any other setting converts it as a difference.
                        If PerfConditions.EcoSettings = "Const Liq" Then
                            InputData.EconCondenserSubcool = UnitConversion.UnitConvert(InputData.EconCondenserSubcool, UConversion.Temperature, 2)
                        Else
                            InputData.EconCondenserSubcool = UnitConversion.UnitConvert(InputData.EconCondenserSubcool, UConversion.DeltaTemperature, 2)
                        End If

                        InputData.EconomizerTD = UnitConversion.UnitConvert(InputData.EconomizerTD, UConversion.DeltaTemperature, 2)
                        InputData.EconomizerSuperheat = UnitConversion.UnitConvert(InputData.EconomizerSuperheat, UConversion.DeltaTemperature, 2)
                        CondenserSubcoolInC = UnitConversion.UnitConvert(ChangedPerfConditions.CondSC, UConversion.DeltaTemperature, 2)
                    End If
                Else
                    ' Outside metric export the condenser subcooling is passed as stored, with no
                    ' conversion.
                    CondenserSubcoolInC = ChangedPerfConditions.CondSC
                End If
                ' SetRefrigerant gets the name with "R-" removed, e.g. "R-407C" becomes "407C",
                ' while RatingTable below still gets the text after the first hyphen.
                objPerfDll.SetRefrigerant(InputData.Refrigerant.Replace("R-", ""))
                If ("," & NewSITRatingRefNumbers).Contains("," & InputData.RatingRefNo & ",") Then
                    objPerfDll.UseNewSITEquation = True
                Else
                    objPerfDll.UseNewSITEquation = False
                End If
                objPerfDll.AppCode = InputData.Application
                ' Unlike the CreateTables call, this one passes EconCondenserSubcool as the
                ' subcool, intVoltValue as the tested volts, and the separate condenser subcool,
                ' economizer TD and superheat, PerfConditions.EcoSettings and True where
                ' CreateTables passes fixed values.
                EnvStringValue = objPerfDll.RatingTable(TeString, TcString, InputData.Refrigerant.Split("-").GetValue(1).ToString, SuctionTemp, InputData.EconCondenserSubcool, _
                                     SuctionCondition, VoltCodeValueUsed, InputData.MidDew, UseVoltCode, InputData.Frequency, InputData.SC_File, InputData.RG_File, _
                                     InputData.SH_File, InputData.ConstSuperHeat, InputData.CapacityCoeff, InputData.PowerCoeff, InputData.CurrentCoeff, InputData.MFCoeff, intVoltValue, InputData.Phase, InputData.ProdType, _
                               InputData.CFH, InputData.EnvString, InputData.RestrictEnvString, "", "A", UseMetric, UUnitCapacity, UUnitMassFlow, EnvParams, InputData.EconBaseRRNo, _
                                CondenserSubcoolInC, InputData.EconomizerTD, InputData.EconomizerSuperheat, PerfConditions.EcoSettings, True, UseTemplate, InputData.RoundingMethod, InputData.Model, False, 1305)
            End If
100:        objAdo = EnvStringValue
        Catch ex As Exception
            ' As in CreateTables, any exception becomes an empty result; InputData changes made
            ' before the failure remain.
            objAdo = ""
        End Try
        Return objAdo
    End Function
    ''' <summary>
    ''' Empties RatingTempTable, then writes six rows for each non-empty rating row: capacity,
    ''' power, current, mass flow, EER and isentropic efficiency, numbered 1 to 6. Each row must
    ''' split on ";" into at least eleven fields. Fields 0, 1, 8, 9 and 10 are shared by all six
    ''' rows, and fields 2 to 7 hold the six values. Fewer fields throw IndexOutOfRangeException and
    ''' the load stops.
    ''' </summary>
    Private Sub CreateTempTable(ByVal RatingData() As String, ByVal Model As String)
        Dim objcmd As OleDbCommand
        Dim oleConn As New OleDbConnection(ConnectionStringReports)
        ' Single quotes are doubled because the values sit inside quoted SQL literals; e.g. a'b
        ' becomes a''b.
        Model = Replace(Model, "'", "''")
        Try
            If oleConn.State = ConnectionState.Closed Then
                oleConn.Open()
            End If
            objcmd = oleConn.CreateCommand
            ' The whole table is cleared, not just the rows for Model, so only the latest load
            ' remains.
            objcmd.CommandText = " Delete from RatingTempTable "
            objcmd.ExecuteNonQuery()
            Dim iCounter As Integer
            Dim TempValue() As String
            Dim SplitItems() As String
            For Each item As String In RatingData
                If item.Length > 0 Then
                    TempValue = item.Split(";")
                    For iCounter = 0 To TempValue.Length - 1
                        ' Every field gets the same quote doubling as Model before it goes into
                        ' the INSERT text.
                        TempValue(iCounter) = Replace(TempValue(iCounter), "'", "''")
                    Next
                    ' A single space marks an empty pressure field. Otherwise the field must
                    ' contain "(" then a number and ")", or SplitItems(1) throws. With psia
                    ' selected in English units, the number gets one standard atmosphere (14.696
                    ' psi) added and is rounded: "(60)" becomes "(75)", and any text before "(" is
                    ' dropped.
                    If Not TempValue(10) = " " Then
                        SplitItems = Split(TempValue(10), "(", -1, CompareMethod.Text)
                        Dim split_psi() As String = Split(SplitItems(1), ")", -1, CompareMethod.Text)
                        If Unit = EnumUnit.English Then
                            If UPressureUnit = "Absolute Pressure (psia)" Then
                                TempValue(10) = "(" & FormatNumber(split_psi(0) + 14.696, 0) & ")"
                            End If
                        End If

                    End If
                    ' Field 1 goes in the third column, field 0 in the second and the Model
                    ' argument in the first.
                    Dim strModel As String = TempValue(1)
                    ' Field 9 gets the same psia handling as field 10.
                    If Not TempValue(9) = " " Then
                        SplitItems = Split(TempValue(9), "(", -1, CompareMethod.Text)
                        Dim split_psi() As String = Split(SplitItems(1), ")", -1, CompareMethod.Text)
                        If Unit = EnumUnit.English Then
                            If UPressureUnit = "Absolute Pressure (psia)" Then
                                TempValue(9) = "(" & FormatNumber(split_psi(0) + 14.696, 0) & ")"
                            End If
                        End If

                    End If
                    ' If an insert fails, the load stops and the error is passed on. Rows
                    ' already written are not rolled back.
                    Try
                        'Capacity
                        objcmd = oleConn.CreateCommand
                        ' No column list is given, so values follow the table's column order:
                        ' model, field 0, field 1, row number, label, unit letter, the value,
                        ' fields 9 and 10, then field 8.
                        objcmd.CommandText = " Insert Into RatingTempTable values('" & Model & "','" & _
                                                 TempValue(0) & "','" & _
                                                 strModel & "',1,'Capacity','C','" & _
                                                 TempValue(2) & "','" & _
                                                 TempValue(9) & "','" & _
                                                 TempValue(10) & "','" & TempValue(8) & "')"
                        objcmd.ExecuteNonQuery()


                        'Power

                        objcmd = oleConn.CreateCommand
                        objcmd.CommandText = " Insert Into RatingTempTable values('" & Model & "','" & _
                                                 TempValue(0) & "','" & _
                                                 strModel & "',2,'Power','P','" & _
                                                 TempValue(3) & "','" & _
                                                 TempValue(9) & "','" & _
                                                 TempValue(10) & "','" & TempValue(8) & "')"
                        objcmd.ExecuteNonQuery()

                        'Current
                        objcmd = oleConn.CreateCommand
                        objcmd.CommandText = " Insert Into RatingTempTable values('" & Model & "','" & _
                                                 TempValue(0) & "','" & _
                                                 strModel & "',3,'Current','A','" & _
                                                 TempValue(4) & "','" & _
                                                 TempValue(9) & "','" & _
                                                 TempValue(10) & "','" & TempValue(8) & "')"
                        objcmd.ExecuteNonQuery()

                        'Mass Flow

                        objcmd = oleConn.CreateCommand
                        objcmd.CommandText = " Insert Into RatingTempTable values('" & Model & "','" & _
                                                 TempValue(0) & "','" & _
                                                 strModel & "',4,'Mass Flow','M','" & _
                                                 TempValue(5) & "','" & _
                                                 TempValue(9) & "','" & _
                                                 TempValue(10) & "','" & TempValue(8) & "')"
                        objcmd.ExecuteNonQuery()

                        'EER

                        objcmd = oleConn.CreateCommand
                        objcmd.CommandText = " Insert Into RatingTempTable values('" & Model & "','" & _
                                                 TempValue(0) & "','" & _
                                                 strModel & "',5,'EER','E','" & _
                                                 TempValue(6) & "','" & _
                                                 TempValue(9) & "','" & _
                                                 TempValue(10) & "','" & TempValue(8) & "')"
                        objcmd.ExecuteNonQuery()

                        'Isentropic Efficiency

                        objcmd = oleConn.CreateCommand
                        objcmd.CommandText = " Insert Into RatingTempTable values('" & Model & "','" & _
                                                 TempValue(0) & "','" & _
                                                 strModel & "',6,'Isentropic Efficiency','%','" & _
                                                 TempValue(7) & "','" & _
                                                 TempValue(9) & "','" & _
                                                 TempValue(10) & "','" & TempValue(8) & "')"
                        objcmd.ExecuteNonQuery()

                    Catch ex As Exception
                        Throw
                    End Try

                End If
            Next
        Catch ex As Exception
            Throw

        Finally
            ' The connection is closed and disposed whether the load finished or threw.
            oleConn.Close()
            oleConn.Dispose()
            ' objcmd is Nothing when opening the connection threw, hence the check.
            If objcmd IsNot Nothing Then objcmd.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Removes a model's report rows from child tables to parent. If no CompressorHeader row has
    ''' this model name, the lookup gives no nonzero ModelID and nothing is deleted.
    ''' </summary>
    Private Sub ClearDataOfThisModel(ByVal Model As String)
        Dim objcmd As OleDbCommand
        Dim oleConn As New OleDbConnection(ConnectionStringReports)
        Model = Replace(Model, "'", "''")
        Try
            Dim obj As Object = clsDataAccessLayer.ExecuteScalar(ConnectionStringReports, CommandType.Text, "Select ModelID from CompressorHeader where Model='" & Model & "'")
            Dim ModelID As Integer
            ' TryParse leaves ModelID at 0 for a null or non-numeric result, which the next line
            ' treats as no existing model.
            Integer.TryParse(obj, ModelID)
            If Not ModelID = 0 Then

                Try
                    If oleConn.State = ConnectionState.Closed Then
                        oleConn.Open()
                    End If
                    objcmd = oleConn.CreateCommand
                    ' PerformanceDetail goes first because its subquery finds header IDs through
                    ' PerformanceHeader, which the next statement deletes; CompressorHeader is
                    ' removed last.
                    objcmd.CommandText = "Delete from PerformanceDetail Where HeaderID in ( select HeaderID From PerformanceHeader where ModelID=" & ModelID.ToString & ")"
                    objcmd.ExecuteNonQuery()
                    objcmd = oleConn.CreateCommand
                    objcmd.CommandText = "Delete from  PerformanceHeader where ModelID=" & ModelID.ToString
                    objcmd.ExecuteNonQuery()

                    objcmd = oleConn.CreateCommand
                    objcmd.CommandText = "Delete from  CompressorHeader where ModelID=" & ModelID.ToString
                    objcmd.ExecuteNonQuery()
                    oleConn.Dispose()
                    objcmd.Dispose()
                Catch ex As Exception
                    Throw
                Finally
                    oleConn.Dispose()
                End Try
            End If

        Catch ex As Exception
            Throw

        End Try
    End Sub
    ''' <summary>
    ''' Inserts one CompressorHeader row for the model from InputData and returns its ModelID, read
    ''' back by model name, or 0 if the lookup does not parse as an integer.
    ''' </summary>
    Private Function CreateHeaderForThisModel(ByVal Model As String) As Integer
        Dim Attribute1 As String
        Dim Attribute2 As String
        Dim ModelId As Integer = 0
        Dim ReturnInfo, Info As String
        Model = Replace(Model, "'", "''")
        ' Temperature class from the application prefix: "LV" or "LT" gives low, "MV" or "MT"
        ' gives medium, and anything else, including an empty string, gives high.
        If InputData.Application.StartsWith("LV") Or InputData.Application.StartsWith("LT") Then
            Attribute1 = "Low Temprature"
        ElseIf InputData.Application.StartsWith("MV") Or InputData.Application.StartsWith("MT") Then
            Attribute1 = "Medium Temprature"
        Else
            Attribute1 = "High Temperature"
        End If
        ' Eight prefixes mark a VI application. Among those, a model whose first letter is z and
        ' third letter is d, in any case, gives "VID"; e.g. "zxd12" gives VID and "zx12" gives VI.
        ' Other prefixes, including "MT" and "LT", give "Normal".
        If InputData.Application.StartsWith("MV") Or InputData.Application.StartsWith("HV") Or InputData.Application.StartsWith("MM") Or InputData.Application.StartsWith("LM") Or InputData.Application.StartsWith("HG") Or InputData.Application.StartsWith("HI") Or InputData.Application.StartsWith("AE") Or InputData.Application.StartsWith("LV") Then
            If InputData.Model.ToLower.StartsWith("z") And Mid(InputData.Model.ToLower, 3, 1) = "d" Then
                Info = "VID"
            Else
                Info = "VI"
            End If

        Else
            Info = "Normal"
        End If
        Attribute2 = InputData.Application.Substring(InputData.Application.LastIndexOf("_") + 1)
        ' Values match the column list by position, so the temperature class lands in Application,
        ' the volt code in Attribute1 and the VI class in Type. RG_File, Subcool, Ambient and
        ' Frequency are written as text via ToString.
        Call clsDataAccessLayer.ExecuteNonQuery(ConnectionStringReports, CommandType.Text, "Insert into CompressorHeader" & _
                     " (Model,ReturnGas,Subcooling,AmbiantAirOver,Refrigerant,AttributeScroll," & _
                        " Application,Attribute1,Frequency,Type)" & _
                           " Values ('" & Model & "','" & _
                                    InputData.RG_File.ToString & "','" & _
                                    InputData.Subcool.ToString & "','" & _
                                    InputData.Ambient.ToString & "','" & _
                                    Replace(InputData.ReportAttributeRefirgerant, "'", "''") & "','" & _
                                    Replace(InputData.ReportAtrributeScroll.Trim, "'", "''") & "','" & _
                                    Attribute1 & "','" & _
                                    Replace(InputData.ReportAttributeVoltCode, "'", "''") & "','" & _
                                    InputData.Frequency.ToString & "','" & _
                                    Info & "')")
        ' The ModelID is looked up by model name right after the insert. Because
        ' TransferDataToAccess runs ClearDataOfThisModel first, the match is the row just
        ' inserted.
        ReturnInfo = clsDataAccessLayer.ExecuteScalar(ConnectionStringReports, _
                                                       CommandType.Text, _
                                                       "Select ModelID from CompressorHeader " & _
                                                       "Where Model ='" & Model & "'")
        Integer.TryParse(ReturnInfo, ModelId)
        Return ModelId
    End Function
End Class
