' Computes an annual energy efficiency ratio from 36 temperature bins and loads the inputs that
' this calculation and the performance routines read. CalcTotalAEER fills the per-bin efficiency
' array. It then scales published power to the design-point capacity, sums the bin energies and
' divides the annual capacity by that total. GetInputParamters and FillResultBoxData copy
' conditions and model data from the shared PerformanceData globals into InputSystem. The database
' helpers load vapor-injection coefficients, envelope strings, notes and CFH, and GetUseVoltCode
' builds a voltage code from the model suffix. Every routine swallows its own exceptions, so a
' failure leaves the shared state partly written instead of stopping the caller.
Imports EnergyCalculator.clsCalcAEER
Imports CommonUtility
Imports System.Data.SqlClient
Imports UIHelper
Imports DataAccessLayer
Imports PerformanceData.EnumUserSpecified

Partial Public Class clsCalcAEER


#Region "Private Variables"

#End Region
#Region "Public Variables"

#End Region
#Region "AEER Calculation"
    ''' <summary>
    ''' Reads the bin arrays (BinHours, PublishedEER, PublishedCapacity, PublishedPower,
    ''' TimeSpentAtTemp), which must already be filled for all 36 bins, indexes 0 to 35. Writes
    ''' BinEfficieny, ActualPower, TotalEnergy and TotalAEER. Any exception is swallowed, so earlier
    ''' bins may be updated while TotalAEER keeps its previous value.
    ''' </summary>
    Public Sub CalcTotalAEER()
        Try
            Dim intTimeSpent As Integer = 0
            ' Bins with zero hours are skipped entirely, so their BinEfficieny entries keep
            ' whatever value they already held.
            While (intTimeSpent <= 35)
                If (mdlCommon.BinHours(intTimeSpent) <> 0) Then
                    ' A zero EER is stored as zero efficiency rather than dividing by zero.
                    If (PublishedEER(intTimeSpent)) = 0 Then
                        BinEfficieny(intTimeSpent) = 0
                    Else
                        ' Format rounds to nine decimals as a string, and the string is converted
                        ' back to a number on assignment. For example, 0.3 hours-fraction over an
                        ' EER of 7 stores 0.042857143.
                        BinEfficieny(intTimeSpent) = Format((TimeSpentAtTemp(intTimeSpent) / PublishedEER(intTimeSpent)), "0.000000000")
                    End If
                End If
                intTimeSpent += 1
            End While
            '2. Calculating the Energy Consumption at each temperature:
            '---------------------------------------------------------
            Dim Percent As Double = 0.0
            Dim AnalysisTemp As Double

            '3. Calculating the Actual power dependant on Load:
            '--------------------------------------------------
            If (mdlCommon.objProjectDetails.Design.Conditions.IsEvaporator) Then
                AnalysisTemp = clsCommonUtility.PrimaryLoadEvap
            Else
                AnalysisTemp = clsCommonUtility.PrimaryLoad 'Primary Load
            End If
            Dim CapacityAtDesignPoint As Double = 0
            ' User-entered compressors evaluate their own coefficients at the design evaporating
            ' and condensing temperatures. All others get the capacity from
            ' ViewCapacity_Power_AtDesginPoint.
            If mdlCommon.objProjectDetails.Design.Conditions.CompressorManufacture.ToLower().Contains("user") = True Then
                ' Ten-term cubic polynomial in evaporating temperature Te and condensing
                ' temperature Tc: C0 + C1·Te + C2·Tc + C3·Te² + C4·Te·Tc + C5·Tc² + C6·Te³ +
                ' C7·Tc·Te² + C8·Te·Tc² + C9·Tc³. The result passes through Single precision
                ' before it is stored.
                CapacityAtDesignPoint = Convert.ToSingle(CapacityCoefficient(0) + CapacityCoefficient(1) * mdlCommon.objProjectDetails.Design.Conditions.EvapTemp + CapacityCoefficient(2) * mdlCommon.objProjectDetails.Design.Conditions.CondTemp + CapacityCoefficient(3) * Math.Pow(mdlCommon.objProjectDetails.Design.Conditions.EvapTemp, 2) + CapacityCoefficient(4) * mdlCommon.objProjectDetails.Design.Conditions.EvapTemp * mdlCommon.objProjectDetails.Design.Conditions.CondTemp + CapacityCoefficient(5) * Math.Pow(mdlCommon.objProjectDetails.Design.Conditions.CondTemp, 2) + CapacityCoefficient(6) * Math.Pow(mdlCommon.objProjectDetails.Design.Conditions.EvapTemp, 3) + CapacityCoefficient(7) * mdlCommon.objProjectDetails.Design.Conditions.CondTemp * Math.Pow(mdlCommon.objProjectDetails.Design.Conditions.EvapTemp, 2) + CapacityCoefficient(8) * mdlCommon.objProjectDetails.Design.Conditions.EvapTemp * Math.Pow(mdlCommon.objProjectDetails.Design.Conditions.CondTemp, 2) + CapacityCoefficient(9) * Math.Pow(mdlCommon.objProjectDetails.Design.Conditions.CondTemp, 3))
                ' Rounds the design capacity to one decimal place so that every bin compares
                ' against the same fixed value.
                CapacityAtDesignPoint = CommonUtility.clsCommonUtility.objPerfDll.COPRound(CapacityAtDesignPoint, 1)
            Else
                CapacityAtDesignPoint = ViewCapacity_Power_AtDesginPoint(mdlCommon.objProjectDetails.Design.Conditions.EvapTemp, mdlCommon.objProjectDetails.Design.Conditions.CondTemp)
            End If
            Dim intNoOfBin As Integer = 0


            While (intNoOfBin <= 35)
                If (mdlCommon.BinHours(intNoOfBin) <> 0) Then
                    ' When a bin's published capacity exceeds the design capacity, the unit is
                    ' assumed to run proportionally less. Power is scaled by design/published. For
                    ' example, a design capacity of 40000 against a published 50000 gives 0.8, so
                    ' 5000 W becomes 4000 W.
                    If (PublishedCapacity(intNoOfBin) > CapacityAtDesignPoint) Then
                        Percent = CapacityAtDesignPoint / PublishedCapacity(intNoOfBin)
                        ActualPower(intNoOfBin) = Format(PublishedPower(intNoOfBin) * Percent, "0")
                        ' Energy is hours times watts divided by 1000, rounded to a whole number.
                        ' For example, 100 hours at 4000 W gives 400.
                        TotalEnergy(intNoOfBin) = Format((mdlCommon.BinHours(intNoOfBin) * ActualPower(intNoOfBin)) / 1000, "0")
                    Else
                        ' At or below the design capacity, the published power is used unscaled.
                        ActualPower(intNoOfBin) = PublishedPower(intNoOfBin)
                        TotalEnergy(intNoOfBin) = Format((mdlCommon.BinHours(intNoOfBin) * ActualPower(intNoOfBin)) / 1000, "0")
                    End If
                End If
                intNoOfBin += 1
            End While
            '4. To calculate the total anunal energy consumption:
            '----------------------------------------------------
            Dim TotalAnnualEnergy As Double = 0.0
            Dim intSummation As Integer = 0
            ' Sums every TotalEnergy entry, including bins skipped above, so those entries
            ' contribute whatever they held before this call.
            For intSummation = 0 To TotalEnergy.Length - 1
                TotalAnnualEnergy += TotalEnergy(intSummation)
            Next
            TotalAnnualEnergy = Format(TotalAnnualEnergy, "0")
            ' AEER is annual hours times design capacity, divided by 1000 times annual energy, to
            ' two decimals. For example, 8760 h × 40000 / (1000 × 30000) = 11.68.
            TotalAEER = Format(((CommonUtility.clsCommonUtility.TotalAnnualHours) * CapacityAtDesignPoint) / (1000 * TotalAnnualEnergy), "0.00")
        Catch ex As Exception

        End Try
    End Sub
#End Region
#Region "Perf Dll Wrargs"
    ''Please Note: Volts should always ne 460-3-60 for LV application
    ''Voltcode required
    Private Sub GetInputParamters()
        ' Both IsCompressor branches set the same four fields in the same way. Only the suction
        ' condition changes how the compressor superheat is derived.
        Try


            If (PerformanceData.GlobalPerfConditions.IsCompressor = True) Then

                ' Under constant return gas, the compressor superheat is the return gas
                ' temperature minus the evaporating temperature. For example, 65 − 20 gives 45.0.
                If (PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas) Then
                    'Pressure or rating tables or other sources where evaporator capacity is known, unload/load cycles are likLvely to
                    'occur during normal operations, and condensing temperature is above ambient. The best option is
                    'to set superheat and return gas temperature. Energy testing is usually performed at high loads/liquid only
                    'conditions and at test specific constant RG and superheat values. Experience shows that the actual return gas is
                    'specifically a function of condensing temperature. Real unit performance has return gas specific to the setpoints,
                    'which might be different than the test facility. In ARI 1250, the evaporator capacities increase from test as actual
                    'RG is less than test RG and decrease as the actual RG is more than the test RG. The best practice, therefore, is
                    'to estimate superheat, determine return gas and associated superheat correction at each bin hour.

                    'Response:
                    'We need to take much care in selecting the Return gas and superheat ..as default values in Perfomancedata dll 
                    'wrappter also may not completely reflect the actual situation  

                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    ' Val parses the stored return gas value, and the difference is formatted to
                    ' one decimal before being stored.
                    InputSystem.CompSuperheat = Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0")
                Else

                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp

                    ' For any other suction condition, the evaporating temperature and the
                    ' ReturnGasTemp value are added. For example, Te 20 plus 25 gives 45.0.
                    InputSystem.CompSuperheat = Format(Val(PerformanceData.GlobalPerfConditions.Te) + Convert.ToDouble(InputSystem.ReturnGasTemp), "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0")
                End If

            ElseIf (PerformanceData.GlobalPerfConditions.IsCompressor = False) Then
                ' Same derivation as the compressor branch: return gas minus Te for constant
                ' return gas, otherwise Te plus the ReturnGasTemp value.
                If (PerformanceData.GlobalPerfConditions.SuctionCondition = PerformanceData.enumSuctionCondition.ConstantReturnGas) Then
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = Format(Val(InputSystem.ReturnGasTemp) - PerformanceData.GlobalPerfConditions.Te, "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0")
                Else
                    InputSystem.ReturnGasTemp = PerformanceData.GlobalPerfConditions.ReturnGasTemp
                    InputSystem.CompSuperheat = Format(Val(PerformanceData.GlobalPerfConditions.Te) + Convert.ToDouble(InputSystem.ReturnGasTemp), "0.0")
                    InputSystem.EvapSuperHeat = PerformanceData.GlobalPerfConditions.EvapSuperheat
                    InputSystem.Subcool = Format(PerformanceData.GlobalPerfConditions.SubcoolingTemp, "0.0")
                End If
            End If

            ' Economizer defaults are fixed English values: 0 condenser subcool, 10 superheat and
            ' 10 temperature difference. In metric mode they are passed through the temperature
            ' conversion instead.
            InputSystem.EconCondenserSubcool = IIf(clsCommonUtility.Unit = EnumUnit.English, 0, UnitConversion.UnitConvert(0, UConversion.Temperature, EnumUnit.Metric))
            InputSystem.EconomizerSuperheat = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, EnumUnit.Metric))
            InputSystem.EconomizerTD = IIf(clsCommonUtility.Unit = EnumUnit.English, 10, UnitConversion.UnitConvert(10, UConversion.Temperature, EnumUnit.Metric))
            ' The economizer mode is always set to the literal "Auto".
            InputSystem.EconomizerSettings = "Auto"
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Copies the model and rating fields one by one from PerformanceData.InputData into
    ''' InputSystem. Those globals must be loaded before this runs, and the values are taken from
    ''' there, not from the arguments.
    ''' </summary>
    Public Sub FillResultBoxData(ByVal RatingRefNo As String, Optional ByVal blnIsFromCapacitySetup As Boolean = False)
        Try
            InputSystem.Model = PerformanceData.InputData.Model
            InputSystem.CapacityCoeff = PerformanceData.InputData.CapacityCoeff
            InputSystem.PowerCoeff = PerformanceData.InputData.PowerCoeff
            InputSystem.CurrentCoeff = PerformanceData.InputData.CurrentCoeff
            InputSystem.MFCoeff = PerformanceData.InputData.MFCoeff
            InputSystem.RatingRefNo = PerformanceData.InputData.RatingRefNo
            InputSystem.Accuracy = PerformanceData.InputData.Accuracy
            InputSystem.ConstSuperHeat = PerformanceData.InputData.ConstSuperHeat
            InputSystem.ConstRG = PerformanceData.InputData.ConstRG
            InputSystem.SC_File = PerformanceData.InputData.SC_File
            InputSystem.SH_File = PerformanceData.InputData.SH_File
            InputSystem.RG_File = PerformanceData.InputData.RG_File
            InputSystem.ApprVoltageCodes = PerformanceData.InputData.ApprVoltageCodes
            InputSystem.Application = PerformanceData.InputData.Application
            InputSystem.EVIFlag = PerformanceData.InputData.EVIFlag
            InputSystem.Refrigerant = PerformanceData.InputData.Refrigerant
            InputSystem.Frequency = PerformanceData.InputData.Frequency
            InputSystem.PubCodeFile = PerformanceData.InputData.PubCodeFile
            InputSystem.PubCode = PerformanceData.InputData.PubCode
            InputSystem.Booster = PerformanceData.InputData.Booster
            InputSystem.DemCool = PerformanceData.InputData.DemCool
            InputSystem.TwoStg = PerformanceData.InputData.TwoStg
            InputSystem.TwoStgwSC = PerformanceData.InputData.TwoStgwSC
            InputSystem.Ambient = PerformanceData.InputData.Ambient
            InputSystem.Phase = PerformanceData.InputData.Phase
            InputSystem.MidDew = PerformanceData.InputData.MidDew
            InputSystem.PubPerfNo = PerformanceData.InputData.PubPerfNo
            InputSystem.TestedVolts = PerformanceData.InputData.TestedVolts
            InputSystem.ProdType = PerformanceData.InputData.ProdType
            InputSystem.Template = PerformanceData.InputData.Template
            InputSystem.ReportAtrributeScroll = PerformanceData.InputData.ReportAtrributeScroll
            InputSystem.ReportAttributeRefirgerant = PerformanceData.InputData.ReportAttributeRefirgerant
            InputSystem.ReportAttributeVoltCode = PerformanceData.InputData.ReportAttributeVoltCode
            InputSystem.EnvString = PerformanceData.InputData.EnvString
            InputSystem.RestrictEnvString = PerformanceData.InputData.RestrictEnvString
            InputSystem.EnvRestrictFlag = PerformanceData.InputData.EnvRestrictFlag
            InputSystem.EnvRestrictNotes = PerformanceData.InputData.EnvRestrictNotes
            InputSystem.NominalVoltage = PerformanceData.InputData.NominalVoltage
            ' For a low-temperature ("LV") application with product type "B", CFH is not copied,
            ' so InputSystem.CFH keeps its previous value.
            If InputSystem.Application = "LV" And InputSystem.ProdType = "B" Then
                ' => BoosterCodeFile, BoosterPubCode,BoosterInterstageCondition should be empty or contain default value
            Else
                InputSystem.CFH = PerformanceData.InputData.CFH
            End If

        Catch ex As Exception
        End Try
    End Sub
#Region "VaporInjection"

    ''' <summary>
    ''' Loads the vapor-injection coefficients for one rating into the CC and CI arrays and sets the
    ''' economizer base rating number.
    ''' </summary>
    Private Sub GetVaporInjectionCoefficients(ByVal RatingRefNo As String)
        Try

            Dim strColumnName, strColumnType As String
            Dim intTempC As Integer = 0
            Dim intTempI As Integer = 0
            Dim dtRatings As New DataTable
            ' CC is cleared first, so a rating with no row leaves it all zero or empty. CI is not
            ' cleared and keeps values from any earlier call.
            Array.Clear(CC, 0, CC.Length)
            ' Single quotes in the rating number are doubled so that the value stays inside the
            ' SQL string literal.
            dtRatings = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringRatings, CommandType.Text, "Select * from dbo_RatingVapor where RV_RatingRefNo='" & Replace(RatingRefNo, "'", "''") & "'")
            If dtRatings.Rows.Count > 0 Then
                For Each column As DataColumn In dtRatings.Columns
                    strColumnName = column.ColumnName
                    ' The text after the first underscore in each column name decides the target.
                    ' For example, "RV_C3" gives "C3" and goes to CC, and "RV_I0" goes to CI.
                    strColumnType = strColumnName.Substring(strColumnName.IndexOf("_") + 1)
                    If strColumnType.StartsWith("C") Then
                        ' Only the first row is read. Coefficients land in CC in the table's
                        ' column order, not by the number in the column name, so reordering
                        ' columns shifts the indexes.
                        CC(intTempC) = dtRatings.Rows(0)(strColumnName).ToString
                        intTempC += 1
                    ElseIf strColumnType.StartsWith("I") Then
                        ' A null injection coefficient is stored as "-1", which distinguishes it
                        ' from a real value.
                        CI(intTempI) = IIf(IsDBNull((dtRatings.Rows(0)(strColumnName))), "-1", dtRatings.Rows(0)(strColumnName).ToString)
                        intTempI += 1
                    End If
                Next
                ' A missing base rating number becomes "NA".
                InputSystem.EconBaseRRNo = IIf(IsDBNull((dtRatings.Rows(0)("RV_EconBaseRRNo"))), "NA", dtRatings.Rows(0)("RV_EconBaseRRNo"))
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region
#Region "GetEnvRecords"
    'get the envlope data
    Private Function GetEnvData(ByVal Template As String, ByVal Metric As Boolean) As Dictionary(Of String, String)
        ' Returns a dictionary with three keys: "EnvData", "RestrictEnvData" and
        ' "EnvRestrictNotes". On any exception it returns Nothing instead, so callers must check
        ' for that.
        Try
            Dim EnvData As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Dim dtEnvelope As DataTable = New DataTable
            Dim strEnvData As String = "|"
            Dim intRow As Integer = 1
            ' Metric is sent as 1 or 0, and rows are ordered by DataOrder so that the envelope
            ' points keep their sequence.
            dtEnvelope = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from Envelopes Where Template='" + Replace(Template, "'", "''") + "' and Metric=" + IIf(Metric.ToString() = "True", 1, 0).ToString() + " order by DataOrder")
            If dtEnvelope.Rows.Count > 0 Then
                For Each drEnv As DataRow In dtEnvelope.Rows
                    ' Each row is appended as "index;Te;Tc;EnvType|" after a leading "|". For
                    ' example, two rows give "|1;-10;40;A|2;0;50;A|". With no rows the string
                    ' stays "|".
                    strEnvData = strEnvData + intRow.ToString() + ";" + drEnv("Te").ToString() + ";" + drEnv("Tc").ToString() + ";" + drEnv("EnvType").ToString() + "|"
                    intRow += 1
                Next
            End If
            EnvData.Add("EnvData", strEnvData)

            Dim dtEnvRestrict As DataTable = New DataTable
            Dim strEnvRestrictData As String = "|"
            Dim intRestictRow As Integer = 1
            ' Restriction points use the same ordering and the same "|n;Te;Tc;EnvType|" format,
            ' numbered from 1 independently of the envelope rows.
            dtEnvRestrict = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictions Where Template='" + Replace(Template, "'", "''") + "' and Metric=" + IIf(Metric.ToString() = "True", 1, 0).ToString() + "  order by DataOrder")
            If dtEnvRestrict.Rows.Count > 0 Then
                For Each drEnvRes As DataRow In dtEnvRestrict.Rows
                    strEnvRestrictData = strEnvRestrictData + intRestictRow.ToString() + ";" + drEnvRes("Te").ToString() + ";" + drEnvRes("Tc").ToString() + ";" + drEnvRes("EnvType").ToString() + "|"
                    intRestictRow += 1
                Next
            End If
            EnvData.Add("RestrictEnvData", strEnvRestrictData)

            Dim dtEnvNotes As DataTable = New DataTable
            Dim strEnvNotes As String = ""
            Dim intNotes As Integer = 1
            ' Only the first notes row is used. With no rows, the notes value stays an empty
            ' string.
            dtEnvNotes = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" + Replace(Template, "'", "''") + "' and Metric=" + IIf(Metric.ToString() = "True", 1, 0).ToString())
            If dtEnvNotes.Rows.Count > 0 Then
                ' A null Notes value becomes an empty string.
                strEnvNotes = dtEnvNotes.Rows(0)("Notes").ToString()
            End If
            EnvData.Add("EnvRestrictNotes", strEnvNotes)

            Return EnvData

        Catch ex As Exception

            Return Nothing
        End Try
    End Function
    'Get CFH from Compressor table
    Private Function GetCFH(ByVal RatingrefnoTemp As String)
        ' Returns the fc_CFH value for a rating as an Object. A database null or an empty value
        ' becomes the string "0", and an exception returns Nothing.
        Dim result As Object
        Dim obj As Object
        Dim SqlCond As String
        Try
            ' Single quotes in the rating number are doubled before the value is placed into the
            ' query.
            SqlCond = "Select fc_CFH From Compressorlist Where fc_Ratingrefno='" & Replace(RatingrefnoTemp, "'", "''") & "'"
            obj = clsDataAccessLayer.ExecuteScalar(clsCommonUtility.ConnectionStringRatings, CommandType.Text, SqlCond)
            If IsDBNull(obj) Then
                obj = "0"
            Else
                If obj.ToString = "" Then
                    obj = "0"
                End If
            End If
            result = obj
            Return result
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    'getting envelope restriction notes 
    Private Sub GetEnvRestrictionNotes(ByVal Template As String, ByVal Metric As Boolean)
        ' Writes the first notes row for the template and unit system into
        ' InputSystem.EnvRestrictNotes. When there are no rows, the field keeps its current value.
        Dim dtEnvNotes As DataTable
        Try
            dtEnvNotes = New DataTable
            dtEnvNotes = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(Metric, 1, 0).ToString & "")
            If dtEnvNotes.Rows.Count > 0 Then
                InputSystem.EnvRestrictNotes = dtEnvNotes.Rows(0)("Notes")
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Builds a voltage code from the last three characters of the model, followed by four spaces
    ''' and a voltage-phase-frequency text. The last character of the model selects the case.
    ''' Returns Nothing on an exception.
    ''' </summary>
    Private Function GetUseVoltCode() As String
        Dim strVoltCode As String
        Try
            strVoltCode = ""
            ' Right(Right(Model, 3), 1) is simply the model's last character. For example, a model
            ' ending "ABK" at 60 Hz gives "ABK    460-3-60".
            If Right(Right(InputSystem.Model, 3), 1) = "K" Or Right(Right(InputSystem.Model, 3), 1) = "N" Then
                If InputSystem.Frequency = 60 Then
                    ' Any frequency other than 60 falls to the 50 Hz text.
                    strVoltCode = Right(InputSystem.Model, 3) + "    " + "460-3-60" ' Perf_ApprVoltage
                Else
                    strVoltCode = Right(InputSystem.Model, 3) + "    " + "400-3-50" ' Perf_ApprVoltage
                End If
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "8" Then
                If InputSystem.Frequency = 60 Then
                    strVoltCode = Right(InputSystem.Model, 3) + "    " + "380-3-60" 'where Perf_ApprVoltage =
                Else
                    strVoltCode = Right(InputSystem.Model, 3) + "    " + "200-3-50" 'where Perf_ApprVoltage =

                End If
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "L" Then
                ' Models ending in "L" get the same 50 Hz text regardless of
                ' InputSystem.Frequency.
                strVoltCode = Right(InputSystem.Model, 3) + "    " + "380/420-3-50" 'where Perf_ApprVoltage =
            ElseIf Right(Right(InputSystem.Model, 3), 1) = "X" Then
                If InputSystem.Frequency = 60 Then
                    ' Models ending in "X" take their three-character prefix from ApprVoltageCodes
                    ' instead of from the model.
                    strVoltCode = Right(InputSystem.ApprVoltageCodes, 3) + "    " + "380-3-60" 'where Perf_ApprVoltage =
                Else
                    strVoltCode = Right(InputSystem.ApprVoltageCodes, 3) + "    " + "200-3-50" 'where Perf_ApprVoltage =
                End If
            Else
                ' The next line replaces this value, so the code returned for other suffixes is
                ' the model suffix followed by NominalVoltage-Phase-Frequency. For example,
                ' nominal voltage 230, phase 3 and frequency 60 give "xxx    230-3-60".
                strVoltCode = Left(Right(InputSystem.Model, 3) + "    " + clsCommonUtility.objPerfDll.DetermineVoltageValue(Right(InputSystem.Model, 3), InputSystem.Frequency, InputSystem.Phase, InputSystem.ProdType), 20)
                'if LV application and condensing unit then for every model
                strVoltCode = Right(InputSystem.Model, 3) & "    " & InputSystem.NominalVoltage & "-" & InputSystem.Phase & "-" & InputSystem.Frequency
            End If
            Return strVoltCode
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

  
End Class
