' Loads a compressor's rating record and works out two derived values. GetInputData reads one
' rating row for a model and rating reference and stores its coefficients, flags and limits in
' InputData and the class's coefficient arrays. It then picks a report template through objPerfDll
' and splits the result into template and note fields. GetEnvRestrictionNotes fills
' InputData.EnvRestrictNotes, either from the envelope database or from a table passed in.
' CalculateSITForLiquidTempVoilation turns evaporating and condensing temperatures into an
' injection temperature using the CC coefficients.
Imports System.Data.OleDb
Imports ADODB
Imports ErrorManager
Imports DataAccessLayer
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports CommonUtility.UnitConversion

Partial Public Class PerformanceData

    ''' <summary>
    ''' Throws if no row matches the model and rating reference. The returned row is only read at
    ''' index 0.
    ''' </summary>
    Public Sub GetInputData(ByVal PerfConditions As PerformanceConditions)


        Dim dt As DataTable = New DataTable
        Dim strSQL As String
        Dim ColName As String
        Dim CoeffName As String
        Dim Index As Integer
        Dim Template As String


        strSQL = "SELECT DISTINCT CompressorList.FC_RatingRefNo, CompressorList.FC_Model, CompressorList.FC_Refrigerant, CompressorList.FC_Frequency, CompressorList.FC_CFH, CompressorList.Unloader, dbo_Rating.RT_ApprVoltageCodes, dbo_Rating.RT_TestedVolts, dbo_Rating.RT_Phase, dbo_Rating.RT_Subcool, dbo_Rating.RT_Superheat, dbo_Rating.RT_ConstSuperHeat, dbo_Rating.RT_ReturnGasTemp, dbo_Rating.RT_ConstRG, dbo_Rating.RT_MinCond, dbo_Rating.RT_MaxCond, dbo_Rating.RT_MinEvap, dbo_Rating.RT_MaxEvap, dbo_Rating.RT_Ambient, dbo_Rating.RT_DemCool, dbo_Rating.RT_Booster, dbo_Rating.RT_TwoStg, dbo_Rating.RT_TwoStgwSC, dbo_Rating.RT_C0, dbo_Rating.RT_C1, dbo_Rating.RT_C2, dbo_Rating.RT_C3, dbo_Rating.RT_C4, dbo_Rating.RT_C5, dbo_Rating.RT_C6, dbo_Rating.RT_C7, dbo_Rating.RT_C8, dbo_Rating.RT_C9, dbo_Rating.RT_W0, dbo_Rating.RT_W1, dbo_Rating.RT_W2, dbo_Rating.RT_W3, dbo_Rating.RT_W4, dbo_Rating.RT_W5, dbo_Rating.RT_W6, dbo_Rating.RT_W7, dbo_Rating.RT_W8, dbo_Rating.RT_W9, dbo_Rating.RT_A0, dbo_Rating.RT_A1, dbo_Rating.RT_A2, dbo_Rating.RT_A3, dbo_Rating.RT_A4, dbo_Rating.RT_A5, dbo_Rating.RT_A6, dbo_Rating.RT_A7, dbo_Rating.RT_A8, dbo_Rating.RT_A9, dbo_Rating.RT_M0, dbo_Rating.RT_M1, dbo_Rating.RT_M2, dbo_Rating.RT_M3, dbo_Rating.RT_M4, dbo_Rating.RT_M5, dbo_Rating.RT_M6, dbo_Rating.RT_M7, dbo_Rating.RT_M8, dbo_Rating.RT_M9, dbo_Rating.RT_MidDew, dbo_Rating.RT_Accuracy, dbo_Rating.RT_Template, ProductType.Product_Type_Description, PublicationCode.Pub_Code_Description, CompressorList.FC_PubCode, dbo_Rating.RT_Application, dbo_Rating.RT_ProdType, CompressorList.FC_Application, dbo_Rating.RT_PubPerfNo, IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV') And Left([FC_Model],1)='z' And Mid([FC_Model],3,1)='d','VID',IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV'),'VI','Normal')) AS Type, dbo_Rating.RT_RecordDate, Application.ApplicationDescription, Application.ApplicationAbbreviation, CompressorList.RLA1 AS RLA, CompressorList.HiLRA1 AS LRA "
        strSQL = strSQL & "FROM ((CompressorList INNER JOIN (dbo_Rating INNER JOIN ProductType ON dbo_Rating.RT_ProdType = ProductType.Product_Type_ID) ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo) INNER JOIN PublicationCode ON CompressorList.FC_PubCode = PublicationCode.Pub_code) INNER JOIN Application ON dbo_Rating.RT_Application = Application.ApplicationCode"
        ' Quotes in the inputs are doubled so they stay inside the SQL string literals.
        strSQL = strSQL & " WHERE FC_RatingRefNo='" & Replace(PerfConditions.RatingRefNo, "'", "''") & "' and FC_Model='" & Replace(PerfConditions.Model, "'", "''") & "'"

        dt = clsDataAccessLayer.GetDatatable(ConnectionStringRatings, CommandType.Text, strSQL)

        If dt.Rows.Count > 0 Then

            InputData.Model = dt.Rows(0)("FC_Model")

            InputData.CapacityCoeff = "|"
            InputData.PowerCoeff = "|"
            InputData.CurrentCoeff = "|"
            InputData.MFCoeff = "|"

            For Each dc As DataColumn In dt.Columns

                ColName = dc.ColumnName

                ' Only the coefficient columns selected above have five-character names containing
                ' "RT_". For "RT_C3", the letter C picks the capacity array and the digit 3
                ' becomes the array index.
                If ColName.Length = 5 And ColName.IndexOf("RT_") >= 0 Then

                    'get coeff type
                    CoeffName = ColName.Substring(ColName.IndexOf("_") + 1, 1)
                    Index = ColName.Substring(ColName.IndexOf("_") + 2, 1)


                    Select Case CoeffName

                        Case "C"
                            CapacityCoeff(Index) = dt.Rows(0)(ColName)

                        Case "W"
                            PowerCoeff(Index) = dt.Rows(0)(ColName)

                        Case "A"
                            CurrentCoeff(Index) = dt.Rows(0)(ColName)

                        Case "M"
                            MFCoeff(Index) = dt.Rows(0)(ColName)

                    End Select

                End If

            Next

            InputData.SC_File = dt.Rows(0)("RT_Subcool")
            ' A null or empty return gas temperature defaults to 65. IIf evaluates both branches,
            ' so the ToString calls run even for a null value.
            InputData.RG_File = IIf(IsDBNull(dt.Rows(0)("RT_ReturnGasTemp")), 65, IIf(dt.Rows(0)("RT_ReturnGasTemp").ToString = "", 65, dt.Rows(0)("RT_ReturnGasTemp").ToString))
            InputData.ApprVoltageCodes = dt.Rows(0)("RT_ApprVoltageCodes")
            InputData.Application = dt.Rows(0)("RT_Application").ToString
            InputData.Refrigerant = "R-" & dt.Rows(0)("FC_Refrigerant")
            InputData.Booster = dt.Rows(0)("RT_Booster")
            InputData.DemCool = dt.Rows(0)("RT_DemCool")
            InputData.TwoStg = dt.Rows(0)("RT_TwoStg")
            InputData.TwoStgwSC = dt.Rows(0)("RT_TwoStgwSC")
            InputData.Phase = dt.Rows(0)("RT_Phase")
            ' A null tested voltage defaults to 460.
            InputData.TestedVolts = IIf(IsDBNull(dt.Rows(0)("RT_TestedVolts")), 460, dt.Rows(0)("RT_TestedVolts"))
            InputData.ProdType = dt.Rows(0)("RT_ProdType")
            InputData.Template = dt.Rows(0)("RT_Template")

            ' The refrigerant is passed without the "R-" prefix added above. The last three
            ' characters of the model are also passed, so the model needs at least three
            ' characters.
            Template = objPerfDll.SelectTemplateFromDB(InputData.Application, InputData.ProdType, InputData.Refrigerant.Split("-").GetValue(1).ToString, InputData.Model, InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, _
                                    InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, InputData.TestedVolts, InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), InputData.Template)
            ' "|0|0|0|0|" is the reply when no stored template was found. In that case the
            ' template is worked out again by SelectTemplate, with an empty template argument.
            If Template = "|0|0|0|0|" Then
                Template = objPerfDll.SelectTemplate(InputData.Application, InputData.ProdType, InputData.Refrigerant.Split("-").GetValue(1).ToString, InputData.Model, InputData.Booster, InputData.DemCool, InputData.TwoStgwSC, _
                                    InputData.TwoStg, InputData.ApprVoltageCodes, InputData.Phase, InputData.TestedVolts, InputData.Frequency, InputData.Model.Substring(InputData.Model.Length - 3), "")
            End If
            ' The string begins with "|", so index 0 is empty. Index 1 is the template, 2 the
            ' refrigerant note and 3 the scroll note.
            Dim arrTemplateAndNotes As String() = Template.Split("|")
            UseTemplate = arrTemplateAndNotes(1)
            InputData.Template = UseTemplate
            InputData.ReportAtrributeScroll = arrTemplateAndNotes(3)
            InputData.ReportAttributeRefirgerant = arrTemplateAndNotes(2)

            For Each strVR As String In arrTemplateAndNotes

                ' Any segment containing both a "-" and the model's suffix after its last "-" sets
                ' the voltage code. The code is that suffix, three spaces, then the segment's
                ' first space-separated word; the last matching segment wins.
                If strVR.Contains(InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1)) And strVR.Contains("-") Then
                    InputData.ReportAttributeVoltCode = InputData.Model.Substring(InputData.Model.LastIndexOf("-") + 1) + "   " + strVR.Split(" ").GetValue(0).ToString
                End If

            Next

            ' A lone "|" is read as an empty restriction list, so the flag is cleared. Anything
            ' else sets it.
            If InputData.RestrictEnvString = "|" Then
                InputData.EnvRestrictFlag = False
            Else
                InputData.EnvRestrictFlag = True
            End If

            '-----------------------------------------------------
            'Don't run VSD routine for now
            '-----------------------------------------------------
            If InputData.Application = "LV" And InputData.ProdType = "B" Then
                ' This returns before FC_CFH is copied into InputData for LV applications with
                ' product type B.
                Exit Sub
            End If
            '-----------------------------------------------------

            InputData.CFH = dt.Rows(0)("FC_CFH")

            dt.Dispose()


        Else

            Throw New Exception("Data for Model: " & PerfConditions.Model & ", Rating Ref No.: " & PerfConditions.RatingRefNo & " not found")
        End If

    End Sub

    ''' <summary>
    ''' The notes come from the envelope database when no preloaded table is given or it has no
    ''' rows. Otherwise they come from the rows of the given table.
    ''' </summary>
    Private Sub GetEnvRestrictionNotes(ByVal Template As String, ByVal Metric As Boolean, Optional _dtEnvelopeRestrictionNotes As DataTable = Nothing)

        Dim dtEnvNotes As DataTable = New DataTable

        If _dtEnvelopeRestrictionNotes Is Nothing OrElse _dtEnvelopeRestrictionNotes.Rows.Count = 0 Then

            dtEnvNotes = clsDataAccessLayer.GetDatatable(ConnectionStringEnvelopes, CommandType.Text, _
            " Select * from EnvRestrictionsNotes Where Template='" & Replace(Template, "'", "''") & "' And Metric=" & IIf(Metric, 1, 0).ToString & "")

            If dtEnvNotes.Rows.Count > 0 Then
                ' Only the first matching database row is used. With no match, EnvRestrictNotes
                ' keeps its earlier value.
                InputData.EnvRestrictNotes = dtEnvNotes.Rows(0)("Notes")
            End If

        Else

            ' This filters by the template and a Metric value of 1 or 0. Boolean True gives "True"
            ' from ToString. If several rows match, the last one's notes remain.
            For Each dr As DataRow In _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & Replace(Template, "'", "''") & "' and Metric=" & IIf(Metric.ToString = "True", 1, 0).ToString)
                InputData.EnvRestrictNotes = dr("Notes").ToString
            Next

        End If

        dtEnvNotes.Dispose()

        If _dtEnvelopeRestrictionNotes IsNot Nothing Then
            ' The caller's table is disposed here as well as the local one.
            _dtEnvelopeRestrictionNotes.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Returns the injection temperature rounded to one decimal, in the current unit system. On any
    ''' exception the error is logged and the function returns 0, the default Double.
    ''' </summary>
    Function CalculateSITForLiquidTempVoilation(ByVal RatingRefNo As String, ByVal te As Double, ByVal Tc As Double, ByVal EconoDeltaT As Double) As Double

        Try
            Dim SITRating, SIT, SITafterRoundOff As Double
            SITRating = 0
            SIT = 0
            SITafterRoundOff = 0

            ' Fills CC, which the polynomial below reads.
            Call GetVaporInjectionCoefficients(RatingRefNo)

            If Unit = EnumUnit.Metric Then
            Else
                ' The polynomial works in °C, so imperial inputs are converted first.
                te = UnitConvert(te, UConversion.FahrenheitToCelsius, 1)
                Tc = UnitConvert(Tc, UConversion.FahrenheitToCelsius, 1)
            End If

            ' This is a ten-term cubic in te and Tc, with every coefficient taken from CC.
            SITRating = CC(0)
            SITRating += CC(1) * te
            SITRating += CC(2) * Tc
            SITRating += CC(3) * te ^ 2
            SITRating += CC(4) * (te * Tc)
            SITRating += CC(5) * Tc ^ 2
            SITRating += CC(6) * te ^ 3
            SITRating += CC(7) * (Tc * te ^ 2)
            SITRating += CC(8) * (te * Tc ^ 2)
            SITRating += CC(9) * Tc ^ 3
            ' Each side is wrapped in commas so that only whole list entries match. With the list
            ' "A1,B2,", the reference "B2" matches, but "A" or "1,B" do not.
            If ("," + NewSITRatingRefNumbers).Contains("," + RatingRefNo + ",") Then
                ' The linear formula replaces the polynomial for listed ratings. For example, te =
                ' -10 and Tc = 40 give -8 + 20 - 21 = -9 °C.
                SITRating = (0.8 * te) + (0.5 * Tc) - 21
            End If

            If Unit = EnumUnit.Metric Then
                SIT = SITRating
                ' In metric units, an EconoDeltaT of 0 is replaced by an offset of 10.
                If EconoDeltaT = 0 Then
                    SITafterRoundOff = SIT + 10
                Else
                    SITafterRoundOff = SIT + EconoDeltaT
                End If
            Else
                SIT = SITRating
                ' EconoDeltaT is a °F difference here; × 5/9 makes it a °C difference before SIT (°C) goes to °F.
                SITafterRoundOff = UnitConvert(SIT + EconoDeltaT * 5 / 9, UConversion.CelsiusToFahrenheit, 1)
            End If

            Dim IT As Double = Math.Round(SITafterRoundOff, 1)

            Return IT
        Catch ex As Exception
            clsErrorHandler.LogError(ex)
        End Try

    End Function

End Class
