' Loads one compressor rating record into the shared InputData structure and defines the value
' types used to describe operating conditions, results, economizer settings and loaded inputs.
' FillInputData_NonValrerix reads only the first row of the rating table. It builds pipe-delimited
' coefficient strings and asks objPerfDll.SelectTemplate for a pipe-delimited template record.
' From that record it sets the class members UseTemplate and LoadedText, then fetches envelope
' strings through GetEnvData using that template. Several steps depend on earlier ones:
' vapor-injection coefficients need RatingRefNo, MidDew needs Refrigerant, and envelope lookup
' needs UseTemplate. GetVoltageValue stands alone, turning a voltage code and frequency into a
' nominal voltage.
Imports CommonUtility.clsCommonUtility
Imports CommonUtility
Imports DataAccessLayer
Imports PerfdllNet

Partial Public Class PerformanceData

    ''' <summary>
    ''' Groups the settings of one performance calculation, including four flags that tell which
    ''' screen the condition settings came from.
    ''' </summary>
    Structure PerformanceConditions
        Dim Model As String
        Dim ModelType As String
        Dim Refrigerant As String
        Dim ApplicationType As String
        Dim ApplicationRange As String
        Dim CapacityType As String
        Dim RatingRefNo As String
        Dim Frequency As Double
        Dim Condition As enumCondition
        Dim SuctionCondition As enumSuctionCondition
        Dim ReturnGasTemp As Double
        Dim SubcoolingTemp As Double
        Dim Te As Double
        Dim Tc As Double
        Dim CondSC As Double
        Dim DischPress As Double
        Dim IsTranscritical As Boolean
        Dim ReturnGasTemp_MechanicalSubcooling As Double
        Dim SubcoolingTemp_MechanicalSubcooling As Double
        Dim Te_MechanicalSubcooling As Double
        Dim Tc_MechanicalSubcooling As Double
        Dim MinCondTemp As Double
        Dim EconomizerSubcooling As Double
        Dim EcoSettings As String
        Dim IsCompressor As Boolean
        Dim IsConditionSettingsFromSystemReport As Boolean
        Dim IsConditionSettingsFromPerformanceReport As Boolean
        Dim IsConditionSettingsFromEnvelope As Boolean
        Dim IsConditionSettingsFromExportCoefficient As Boolean
        Dim IsConditionSettings As Boolean
        Dim EvapSuperheat As Double
        Dim CompSuperheat As Double
        Dim MaxEvapTemp As Double
        Dim NominalVoltage As String
    End Structure

    ''' <summary>
    ''' Holds one calculated operating point; ResultCode is a Single rather than a string or
    ''' integer.
    ''' </summary>
    Structure TmyOutputs
        Dim Capacity As Double
        Dim Power As Double
        Dim Current As Double
        Dim Mdot As Double
        Dim EER As Double
        Dim Ps As Double
        Dim Pc As Double
        Dim EvapCap As Double
        Dim ResultCode As Single
    End Structure

    ''' <summary>
    ''' Close to PerformanceConditions, but holds SubcoolingTemp_Max as text and adds economizer
    ''' delta-T and superheat; it has no transcritical, source or limit fields.
    ''' </summary>
    Structure ChangedPerformanceConditions
        Dim Model As String
        Dim ModelType As String
        Dim Refrigerant As String
        Dim ApplicationType As String
        Dim ApplicationRange As String
        Dim CapacityType As String
        Dim RatingRefNo As String
        Dim Frequency As Double
        Dim Condition As enumCondition
        Dim SuctionCondition As enumSuctionCondition
        Dim ReturnGasTemp As Double
        Dim SubcoolingTemp As Double
        Dim SubcoolingTemp_Max As String
        Dim Te As Double
        Dim Tc As Double
        Dim CondSC As Double
        Dim DischPress As Double
        Dim ReturnGasTemp_MechanicalSubcooling As Double
        Dim SubcoolingTemp_MechanicalSubcooling As Double
        Dim Te_MechanicalSubcooling As Double
        Dim Tc_MechanicalSubcooling As Double
        Dim EconomizerSubcooling As Double
        Dim EconomizerDeltaT As Double
        Dim EconomizerSuperheat As Double
        Dim EcoSettings As String
        Dim EvapSuperheat As Double
        Dim CompSuperheat As Double
    End Structure

    Structure EconomizerConditions
        Dim EconSubcooling As Double
        Dim EconSettings As String
        Dim EconDeltaT As Double
        Dim EconSuperheat As Double
        Dim CondSubcool As Double
    End Structure

    Enum enumCondition As Integer
        Rated = 0
        UserSpecified = 1
        DefaultSettings = 2
    End Enum

    ''' <summary>
    ''' RtrnGasTmp shares the value 0 with ConstantReturnGas, so either name matches the same stored
    ''' value.
    ''' </summary>
    Enum enumSuctionCondition As Integer
        ConstantReturnGas = 0
        ConstantSuperHeat = 1
        DefaultSettings = 2
        RtrnGasTmp = ConstantReturnGas
        S0 = 3
        S20 = 4
        TeplusForReturnGasDuringRating = 5
        Pre2002Method = 6
    End Enum

    ''' <summary>
    ''' Reads row 0 of dtRatings only, so the table must have at least one row and every column
    ''' named here. Most reads use direct assignment or CInt/CDec, which throws on DBNull except
    ''' where a default is given. On the normal path the method disposes dtRatings, so the caller
    ''' must not use it afterwards.
    ''' </summary>
    Private Sub FillInputData_NonValrerix(ByVal dtRatings As DataTable, Optional ByVal _dtEnvelope As DataTable = Nothing, Optional ByVal _dtEnvelopeRestriction As DataTable = Nothing, Optional ByVal _dtEnvelopeRestrictionNotes As DataTable = Nothing)

        InputData.Model = CStr(dtRatings.Rows(0)("FC_Model"))
        ' Each coefficient string starts with "|" and every value appends "value|". For example,
        ' columns RT_C0 and RT_C1 holding 1.5 and 2 give "|1.5|2|".
        InputData.CapacityCoeff = "|" : InputData.PowerCoeff = "|" : InputData.CurrentCoeff = "|" : InputData.MFCoeff = "|"
        Dim strTempColName As String
        Dim strCoeffType As String
        Dim col As DataColumn
        For Each col In dtRatings.Columns
            strTempColName = col.ColumnName

            ' Only five-character names containing "RT_" qualify, such as "RT_W3". The character
            ' after the underscore picks the set. Values are appended in the table's column order,
            ' not by the digit in the name.
            If (strTempColName.Length = 5 And strTempColName.IndexOf("RT_") >= 0) Then
                strCoeffType = strTempColName.Substring(strTempColName.IndexOf("_") + 1, 1)
                Select Case strCoeffType
                    Case "C"
                        InputData.CapacityCoeff = InputData.CapacityCoeff & dtRatings.Rows(0).Item(strTempColName).ToString & "|"

                    Case "W"
                        InputData.PowerCoeff = InputData.PowerCoeff & dtRatings.Rows(0).Item(strTempColName).ToString & "|"

                    Case "A"
                        InputData.CurrentCoeff = InputData.CurrentCoeff & dtRatings.Rows(0).Item(strTempColName).ToString & "|"

                    Case "M"
                        InputData.MFCoeff = InputData.MFCoeff & dtRatings.Rows(0).Item(strTempColName).ToString & "|"
                End Select
            End If

        Next col

        InputData.RatingRefNo = dtRatings.Rows(0)("FC_RatingRefNo")
        ' A null accuracy becomes 0.
        InputData.Accuracy = IIf(IsDBNull(dtRatings.Rows(0)("RT_Accuracy")), 0, dtRatings.Rows(0)("RT_Accuracy"))
        InputData.ConstSuperHeat = dtRatings.Rows(0)("RT_ConstSuperHeat")
        InputData.ConstRG = dtRatings.Rows(0)("RT_ConstRG")

        InputData.SC_File = dtRatings.Rows(0)("RT_Subcool")
        InputData.SH_File = dtRatings.Rows(0)("RT_SuperHeat")

        ' A null or empty return-gas temperature becomes 65. DBNull.ToString returns an empty
        ' string, so the eager IIf does not fail on null.
        InputData.RG_File = IIf(IsDBNull(dtRatings.Rows(0)("RT_ReturnGasTemp")), 65, IIf(dtRatings.Rows(0)("RT_ReturnGasTemp").ToString = "", 65, dtRatings.Rows(0)("RT_ReturnGasTemp").ToString))
        InputData.ApprVoltageCodes = dtRatings.Rows(0)("RT_ApprVoltageCodes")
        InputData.Application = dtRatings.Rows(0)("RT_Application").ToString

        ' Unlike accuracy, a null rounding method throws here.
        InputData.RoundingMethod = CInt(dtRatings.Rows(0)("RT_RoundingMethod"))

        ' Eight application codes mark enhanced vapor injection. The coefficient load uses
        ' RatingRefNo, so the assignment above must come first.
        If (InputData.Application = "LV" Or InputData.Application = "MV" Or InputData.Application = "HV" Or InputData.Application = "MM" Or InputData.Application = "LM" Or InputData.Application = "HI" Or InputData.Application = "AE" Or InputData.Application = "HE") Then
            InputData.EVIFlag = True
            Me.GetVaporInjectionCoefficients(InputData.RatingRefNo)
        Else
            InputData.EVIFlag = False
        End If

        ' The stored refrigerant gains an "R-" prefix, e.g. "404A" becomes "R-404A". The template
        ' call later splits on "-" to take the part after it back out.
        InputData.Refrigerant = "R-" & dtRatings.Rows(0)("FC_Refrigerant")


        InputData.Frequency = CDec(dtRatings.Rows(0)("FC_Frequency"))
        InputData.PubCodeFile = dtRatings.Rows(0)("FC_PubCode")
        InputData.PubCode = dtRatings.Rows(0)("FC_PubCode")

        InputData.Booster = dtRatings.Rows(0)("RT_Booster")
        InputData.DemCool = dtRatings.Rows(0)("RT_DemCool")
        InputData.TwoStg = dtRatings.Rows(0)("RT_TwoStg")
        InputData.TwoStgwSC = dtRatings.Rows(0)("RT_TwoStgwSC")
        ' A null or empty ambient becomes 95. Under English units the value is stored as read;
        ' otherwise it is converted from F to C. IIf evaluates both branches, so the conversion
        ' runs in either case and a non-numeric ambient fails under both units.
        InputData.Ambient = CDec(IIf(ClsCommonUtility.Unit = EnumUnit.English, IIf(IsDBNull(dtRatings.Rows(0)("RT_Ambient")), 95, IIf(dtRatings.Rows(0)("RT_Ambient").ToString = "", 95, dtRatings.Rows(0)("RT_Ambient").ToString)), (UnitConversion.UnitConvert(CDbl(IIf(IsDBNull(dtRatings.Rows(0)("RT_Ambient")), 95, IIf(dtRatings.Rows(0)("RT_Ambient").ToString = "", 95, dtRatings.Rows(0)("RT_Ambient").ToString))), UConversion.FtoC, 1))))
        InputData.Phase = CDec(dtRatings.Rows(0)("RT_Phase"))

        ' The mid-to-dew conversion depends on the refrigerant, which is why Refrigerant is set
        ' first.
        InputData.MidDew = ConvertMixRefrigerant_MidToDewPoint(InputData.Refrigerant, dtRatings.Rows(0)("rt_MidDew"))
        InputData.PubPerfNo = IIf(IsDBNull(dtRatings.Rows(0)("RT_PubPerfNo")), "0", dtRatings.Rows(0)("RT_PubPerfNo"))
        ' A null tested voltage defaults to 460; a null published performance number defaults to
        ' "0" just above.
        InputData.TestedVolts = CDec(IIf(IsDBNull(dtRatings.Rows(0)("RT_TestedVolts")), 460, dtRatings.Rows(0)("RT_TestedVolts")))
        InputData.ProdType = dtRatings.Rows(0)("RT_ProdType")

        Dim ResultCode As String = ""
        Dim useTemp As String
        Dim Temp() As String

        ' Call to function to determine template
        useTemp = objPerfDll.SelectTemplate(InputData.Application, InputData.ProdType, InputData.Refrigerant.Split("-").GetValue(1).ToString, InputData.Model, InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, CDbl(InputData.TestedVolts), InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), ResultCode)
        ' Fields 1 to 4 are read below, so the returned record needs at least five fields. Field 1
        ' is the template, 2 the refrigerant label, 3 the scroll label and 4 the loaded text.
        Temp = useTemp.Split("|")

        ' The "ewk" voltage codes are matched case-insensitively. They force the EUR_95 template,
        ' while the loaded text and report labels still come from the returned record.
        If (InputData.ApprVoltageCodes.ToLower() = "ewk") Then
            UseTemplate = "EUR_95"
        Else
            UseTemplate = Temp(1)
        End If
        LoadedText = Temp(4)

        InputData.Template = UseTemplate
        InputData.ReportAtrributeScroll = Temp(3)
        InputData.ReportAttributeRefirgerant = Temp(2)

        Dim tempString As String

        ' Every field is scanned, and the last one that contains both a hyphen and the model's
        ' voltage suffix sets the label. The suffix is the text after the model's last hyphen, or
        ' the whole model if there is none. For example, suffix "TFD" and field "380-420 TFD" give
        ' "TFD   380-420".
        For Each tempString In Temp
            'store the VoltCode digits to be displayed on the report
            If tempString.Contains(InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1)) And tempString.Contains("-") = True Then
                InputData.ReportAttributeVoltCode = (InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1)) & "   " & (tempString.Split(" ").GetValue(0).ToString)
            End If
        Next

        ' The envelope lookup uses UseTemplate, so the EUR_95 override also changes which envelope
        ' is read. Without an envelope table, all three tables are passed as Nothing.
        If Not IsNothing(_dtEnvelope) Then
            InputData.EnvString = GetEnvData(UseTemplate, ClsCommonUtility.UseMetric, _dtEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes).Item("EnvData")
            InputData.RestrictEnvString = GetEnvData(UseTemplate, ClsCommonUtility.UseMetric, _dtEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes).Item("RestrictEnvData")
        Else
            InputData.EnvString = GetEnvData(UseTemplate, ClsCommonUtility.UseMetric, Nothing, Nothing, Nothing).Item("EnvData")
            InputData.RestrictEnvString = GetEnvData(UseTemplate, ClsCommonUtility.UseMetric, Nothing, Nothing, Nothing).Item("RestrictEnvData")
        End If

        ' A restriction string of just "|" means there are no restriction entries.
        If InputData.RestrictEnvString = "|" Then
            InputData.EnvRestrictFlag = False
        Else
            InputData.EnvRestrictFlag = True
        End If

        ' Low-temperature products of type B return here, which leaves CFH unset and dtRatings
        ' undisposed.
        If (InputData.Application = "LV" And InputData.ProdType = "B") Then Return
        ' A null CFH becomes "0".
        InputData.CFH = IIf(IsDBNull(dtRatings.Rows(0)("FC_CFH")), "0", dtRatings.Rows(0)("FC_CFH"))
        dtRatings.Dispose()

    End Sub

    ''' <summary>
    ''' The shape of InputData. The loader above fills many fields, while the report header, footer
    ''' and economizer fields are not set there.
    ''' </summary>
    Structure Inputs
        Dim RatingRefNo As String
        Dim Model As String
        Dim PubCode As String
        Dim PubCodeFile As String
        Dim PubPerfNo As String
        Dim ProdType As String
        Dim Application As String
        Dim ApprVoltageCodes As String
        Dim Refrigerant As String
        Dim ConstSuperHeat As String
        Dim ConstRG As String
        Dim DemCool As String
        Dim Booster As String
        Dim TwoStg As String
        Dim TwoStgwSC As String
        Dim MidDew As String
        Dim CapacityCoeff As String
        Dim PowerCoeff As String
        Dim CurrentCoeff As String
        Dim MFCoeff As String
        Dim EnvString As String
        Dim RestrictEnvString As String
        Dim CFH As String
        Dim EconBaseRRNo As String
        Dim UseVoltCode As String
        Dim ReportAtrributeScroll As String
        Dim ReportAttributeVoltCode As String
        Dim ReportAttributeRefirgerant As String
        Dim Template As String
        Dim ReportHeaderReturnGas As String
        Dim ReportHeaderSubcooling As String
        Dim ReportHeaderAmbient As String
        Dim ReportFooterCode As String
        Dim ReportFooterRatingRefNo As String
        Dim ReportFooterNoteLine1 As String
        Dim ReportFooterNoteLine2 As String
        Dim EnvRestrictNotes As String
        Dim EconomizerSettings As String
        Dim RTTemplate As String
        Dim NominalVoltage As String
        Dim RoundingMethod As Integer
        Dim TestedVolts As Decimal
        Dim Frequency As Decimal
        Dim Phase As Decimal
        Dim Subcool As Decimal
        Dim SC_File As Decimal
        Dim EvapSuperHeat As Decimal
        Dim CompSuperheat As Decimal
        Dim SH_File As Decimal
        Dim ReturnGasTemp As Decimal
        Dim RG_File As Decimal
        Dim MinCond As Decimal
        Dim MaxCond As Decimal
        Dim MinEvap As Decimal
        Dim MaxEvap As Decimal
        Dim Ambient As Decimal
        Dim Accuracy As Decimal
        Dim EconCondenserSubcool As Decimal
        Dim EconomizerTD As Decimal
        Dim EconomizerSuperheat As Decimal
        Dim RG_SH As Double
        Dim SC As Double
        Dim EVIFlag As Boolean
        Dim EnvRestrictFlag As Boolean
    End Structure

    ''' <summary>
    ''' Returns a nominal voltage, or -1 for an unrecognised combination. The frequency text must
    ''' match "0", "60" or "50" exactly. At 60 and 50 only the code's last character counts, after
    ''' upper-casing. For example, "TFD" gives 460 at "60" and 380 at "50".
    ''' </summary>
    Public Function GetVoltageValue(Volts As String, Hertz As String, ProdType As String) As Integer
        Select Case Hertz
            ' At frequency "0" the whole code must equal "BD2", compared case-sensitively.
            Case "0"
                Select Case Volts
                    Case "BD2"
                        Return 680
                    Case Else
                        Return -1
                End Select
            Case "60"
                Select Case Right(Volts, 1).ToUpper
                    Case "A" : Return 115
                    Case "B" : Return 230
                    Case "C" : Return 230
                    Case "D" : Return 460
                    Case "E" : Return 575
                    Case "H" : Return 208
                    Case "J" : Return 265
                    Case "K" : Return 230
                    Case "N" : Return 230
                    Case "U" : Return 200
                    Case "V" : Return 230
                    Case "3" : Return 200
                    Case "4" : Return 100
                    Case "5" : Return 230
                    Case "6" : Return 230
                    Case "7" : Return 380
                    Case "8" : Return 380
                    Case Else : Return -1
                End Select
            Case "50"
                Select Case Right(Volts, 1).ToUpper
                    Case "A" : Return 100
                    Case "B" : Return 200
                    Case "V" : Return 220
                    Case "C" : Return 220
                    Case "D" : Return 380
                    Case "E" : Return 500
                    Case "F" : Return 115
                    Case "G" : Return 230
                    Case "I" : Return 208
                    Case "J" : Return 220
                    Case "Z" : Return 220
                    Case "K" : Return 200
                    Case "N" : Return 200
                    Case "L" : Return 220
                    Case "M" : Return 380
                    Case "P" : Return 380
                    Case "R" : Return 200
                    Case "4" : Return 100
                    Case "3" : Return 200
                    ' The product type changes the result only for codes ending in "5" or "S". A
                    ' code ending in "5" with ProdType "H" gives 220; any other type gives 200.
                    Case "5"
                        If (ProdType = "H") Then
                            Return 220
                        Else
                            Return 200
                        End If
                    ' A code ending in "S" gives 220 for ProdType "Z" and 240 otherwise.
                    Case "S"
                        If (ProdType = "Z") Then
                            Return 220
                        Else
                            Return 240
                        End If
                    Case "T" : Return 200
                    Case "X" : Return 220
                    Case "8" : Return 200
                    Case "Z" : Return 220
                    Case "R" : Return 200
                    Case "L" : Return 220
                    Case "F" : Return 115
                    Case "H" : Return 200     'Added for cr_process (L35Z)
                    Case "I" : Return 208     'Added for cr_process (L* voltage)
                    Case "M" : Return 380
                    Case "P" : Return 380  'Added for cr_process (L35Z)
                    Case "T" : Return 200  'Added L390N voltage
                    Case "W" : Return 200   '(L030)
                    Case "Y" : Return 500   'L120L
                    Case Else : Return -1
                End Select
            Case Else : Return -1
        End Select

    End Function
End Class
