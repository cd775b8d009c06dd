' Fills the compressor envelope structure for the current template and works out the subcooling
' value used by the performance calculations. GetEnvelopeCorners reads in-memory envelope tables
' into parallel condensing, evaporating and type arrays, joining two boundary runs into one
' continuous outline. It records the rounded temperature extremes. It then repeats the walk for a
' restricted area when the envelopes database lists one, adding a note for the requested unit
' system. SetAutomaticSubcoolingValue picks a bubble-point difference, zero, or a returned value
' plus a condensing offset, depending on liquid-temperature, economizer and parent settings, and
' writes the result to shared class state.
#Region " Imports "

Imports DataAccessLayer
Imports CommonUtility
Imports CommonUtility.clsCommonUtility
Imports System.Math
Imports EnergyCalculator
Imports EnergyCalculator.PerformanceData
Imports System.Resources
Imports ProjectInfo
Imports System.Xml.Serialization

#End Region

Partial Public Class clsCompressorSelector

#Region "Private Variables"
#End Region

#Region "Function"
    ''' <summary>
    ''' Point rows are always filtered with Metric = 0, so bytMetric only selects the restriction
    ''' note. _dtNormalEnvelope, _dtEnvelopeRestriction, _dtEnvelopeRestrictionNotes and
    ''' _strCompressorTemplate are read here, so they must be set before the call.
    ''' </summary>
    Public Sub GetEnvelopeCorners(ByVal bytMetric As Byte)
        Try
            Dim drData As DataRow
            Dim i As Integer
            ' j is the write index shared by both outline loops. Because it is a Byte,
            ' Convert.ToByte throws OverflowException when writing the 256th point.
            Dim j As Byte = 0
            For Each drData In _dtNormalEnvelope.Select("Template LIKE '" & _strCompressorTemplate & "' AND EnvType = 0 AND Metric = 0", "DataOrder")
                ' ReDim Preserve sizes each array to j + 1 elements and keeps earlier points, so
                ' after the last row the arrays hold exactly this call's points.
                ReDim Preserve _structCompressorEnvelopePoint.CondensingPoint(j)
                ReDim Preserve _structCompressorEnvelopePoint.EvaporatorPoint(j)
                ReDim Preserve _structCompressorEnvelopePoint.EnvelopeType(j)
                _structCompressorEnvelopePoint.CondensingPoint(j) = Convert.ToSingle(drData("Tc"))
                _structCompressorEnvelopePoint.EvaporatorPoint(j) = Convert.ToSingle(drData("Te"))
                _structCompressorEnvelopePoint.EnvelopeType(j) = Convert.ToInt16(drData("EnvType"))
                j = Convert.ToByte(j + 1)
            Next

            Dim strSQL As String = ""
            strSQL = "Template LIKE '" & _strCompressorTemplate & "' AND EnvType = 1 AND Metric = 0"
            ' EnvType 1 rows are walked from the highest DataOrder down and appended after the
            ' EnvType 0 rows, so the second boundary runs back toward the start. Example: type 0
            ' orders 1,2,3 and type 1 orders 1,2 give the sequence 0-1, 0-2, 0-3, 1-2, 1-1.
            For i = _dtNormalEnvelope.Select(strSQL, "DataOrder").Length - 1 To 0 Step -1
                ' The same filter and sort are evaluated again on each pass, so index i refers to
                ' the same ordered result as the loop bounds.
                drData = _dtNormalEnvelope.Select(strSQL, "DataOrder")(i)
                ReDim Preserve _structCompressorEnvelopePoint.CondensingPoint(j)
                ReDim Preserve _structCompressorEnvelopePoint.EvaporatorPoint(j)
                ReDim Preserve _structCompressorEnvelopePoint.EnvelopeType(j)
                _structCompressorEnvelopePoint.CondensingPoint(j) = Convert.ToSingle(drData("Tc"))
                _structCompressorEnvelopePoint.EvaporatorPoint(j) = Convert.ToSingle(drData("Te"))
                _structCompressorEnvelopePoint.EnvelopeType(j) = Convert.ToInt16(drData("EnvType"))
                j = Convert.ToByte(j + 1)
            Next
            ' The first point seeds all four extremes, so at least one EnvType 0 or 1 row must
            ' exist for the template. Convert.ToInt16 rounds to the nearest whole degree, with
            ' ties to even: 54.6 becomes 55 and -12.5 becomes -12.
            _dblEvaporatorTempMin = Convert.ToInt16(_structCompressorEnvelopePoint.EvaporatorPoint(0))
            _dblEvaporatorTempMax = Convert.ToInt16(_structCompressorEnvelopePoint.EvaporatorPoint(0))
            _dblCondensingTempMin = Convert.ToInt16(_structCompressorEnvelopePoint.CondensingPoint(0))
            _dblCondensingTempMax = Convert.ToInt16(_structCompressorEnvelopePoint.CondensingPoint(0))
            ' The scan covers both boundaries, because they share the same arrays.
            For i = 0 To _structCompressorEnvelopePoint.EvaporatorPoint.Length - 1
                If (_structCompressorEnvelopePoint.EvaporatorPoint(i) < _dblEvaporatorTempMin) Then _dblEvaporatorTempMin = Convert.ToInt16(_structCompressorEnvelopePoint.EvaporatorPoint(i))
                If (_structCompressorEnvelopePoint.EvaporatorPoint(i) >= _dblEvaporatorTempMax) Then _dblEvaporatorTempMax = Convert.ToInt16(_structCompressorEnvelopePoint.EvaporatorPoint(i))
                If (_structCompressorEnvelopePoint.CondensingPoint(i) < _dblCondensingTempMin) Then _dblCondensingTempMin = Convert.ToInt16(_structCompressorEnvelopePoint.CondensingPoint(i))
                If (_structCompressorEnvelopePoint.CondensingPoint(i) > _dblCondensingTempMax) Then _dblCondensingTempMax = Convert.ToInt16(_structCompressorEnvelopePoint.CondensingPoint(i))
            Next

            'Restriction Area
            Dim strSql1 As String = "Select Template, DataOrder, Te, Tc,  EnvType FROM EnvRestrictions WHERE Template LIKE '" & Replace(_strCompressorTemplate, "'", "''") & "' AND  EnvType = 0 AND Metric = 0 ORDER BY DataOrder"

            ' Only the row count of this database query is used, to decide whether a restricted
            ' area exists. The restricted points themselves come from the in-memory
            ' _dtEnvelopeRestriction table. Quotes in the template are doubled so that the name
            ' stays inside the SQL literal.
            Dim dtTemp As New DataTable
            dtTemp = clsDataAccessLayer.GetDatatable(clsCommonUtility.ConnectionStringEnvelopes, CommandType.Text, strSql1)
            If dtTemp.Rows.Count > 0 Then
                _structCompressorEnvelopePoint.RestrictedArea = True
            Else
                _structCompressorEnvelopePoint.RestrictedArea = False
                ' Returning here leaves the restricted arrays and RestrictedAreaNote as an earlier
                ' call left them.
                Return
            End If
            ' j restarts so the restricted outline fills its own arrays from index 0.
            j = 0
            For Each drData In _dtEnvelopeRestriction.Select("Template Like '" & _strCompressorTemplate & "' And EnvType=0 And Metric = 0", "DataOrder")
                ReDim Preserve _structCompressorEnvelopePoint.CondensingPointRestricted(j)
                ReDim Preserve _structCompressorEnvelopePoint.EvaporatorPointRestricted(j)
                ReDim Preserve _structCompressorEnvelopePoint.EnvelopeTypeRestricted(j)
                _structCompressorEnvelopePoint.CondensingPointRestricted(j) = Convert.ToSingle(drData("Tc"))
                _structCompressorEnvelopePoint.EvaporatorPointRestricted(j) = Convert.ToSingle(drData("Te"))
                _structCompressorEnvelopePoint.EnvelopeTypeRestricted(j) = Convert.ToInt16(drData("EnvType"))
                j = Convert.ToByte(j + 1)
            Next

            ' Sorting by DataOrder Desc gives the same reversed second boundary as the index loop
            ' above, so the restricted outline is joined the same way.
            For Each drData In _dtEnvelopeRestriction.Select("Template LIKE '" & _strCompressorTemplate & "' AND EnvType = 1 AND Metric = 0 ", "DataOrder Desc")
                ReDim Preserve _structCompressorEnvelopePoint.CondensingPointRestricted(j)
                ReDim Preserve _structCompressorEnvelopePoint.EvaporatorPointRestricted(j)
                ReDim Preserve _structCompressorEnvelopePoint.EnvelopeTypeRestricted(j)
                _structCompressorEnvelopePoint.CondensingPointRestricted(j) = Convert.ToSingle(drData("Tc"))
                _structCompressorEnvelopePoint.EvaporatorPointRestricted(j) = Convert.ToSingle(drData("Te"))
                _structCompressorEnvelopePoint.EnvelopeTypeRestricted(j) = Convert.ToInt16(drData("EnvType"))
                j = Convert.ToByte(j + 1)
            Next

            ' The first matching note row wins, and its text gets a "Red " prefix. No match clears
            ' the note.
            If _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & _strCompressorTemplate & "' AND Metric = " & bytMetric).Length > 0 Then
                drData = _dtEnvelopeRestrictionNotes.Select("Template LIKE '" & _strCompressorTemplate & "' AND Metric = " & bytMetric)(0)
                _structCompressorEnvelopePoint.RestrictedAreaNote = "Red " & Convert.ToString(drData("Notes"))
            Else
                _structCompressorEnvelopePoint.RestrictedAreaNote = ""
            End If
        Catch ex As Exception
            ' Any failure, including the Byte overflow of j or a missing column, reaches the
            ' caller from here.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Sets AutomaticSubcooling from the bubble point and the injection limit siTemp. Some branches
    ''' leave it unchanged. Any exception is passed on to the caller.
    ''' </summary>
    Private Sub SetAutomaticSubcoolingValue(ByVal Perf As EnergyCalculator.PerformanceData, ByVal ReturnValues_7 As String, ByVal ReturnValues_16 As String, ByVal Refrigerant As String, ByVal units As String)
        ' ReturnValues_7 and ReturnValues_16 are strings mixed with Doubles, so each comparison or
        ' subtraction parses the text again through implicit conversion.
        Try
            Dim bubblePointTemp As Double = 0
            Dim siTemp As Double = 0
            ' The string is converted to Double for this comparison. A negative value becomes "0",
            ' and a non-numeric value throws to the caller.
            If ReturnValues_16 < 0 Then
                ReturnValues_16 = 0
            End If

            ' With a constant liquid temperature, the result depends on the bubble point at the
            ' global Tc, Te and subcooling conditions. Otherwise it is built from ReturnValues_16.
            If _blnConstantLiquidTemp = True Then
                ' Hyphens are removed from the refrigerant name before the call, so R-410A becomes
                ' R410A. The result is read back from objPerfDll.BPT.
                Call objPerfDll.LiquidTemp(PerformanceData.GlobalPerfConditions.Tc, PerformanceData.GlobalPerfConditions.Te,
                                           PerformanceData.GlobalPerfConditions.SubcoolingTemp, Refrigerant.Replace("-", ""))
                ' Format rounds the bubble point to one decimal as text, which is then converted
                ' back to Double: 41.27 becomes 41.3.
                bubblePointTemp = Format(objPerfDll.BPT, "0.0")

                ' siTemp is the lowest allowed liquid-temperature limit, and the requested
                ' subcooling is compared against it below.
                siTemp = Perf.CalculateSITForLiquidTempVoilation(InputData.RatingRefNo, PerformanceData.GlobalPerfConditions.Te, PerformanceData.GlobalPerfConditions.Tc, InputData.EconomizerTD)

                If SeldalixParent = EnumSeldalixParent.ChillSelector Then
                    If ProjectVICompressorEconoSettings = 2 Then
                        ' When the project subcooling is below the limit, the limit wins: a bubble
                        ' point of 40.0 and siTemp of 15.0 give 25.0.
                        If ProjectVICompressorEconoSubcooling < siTemp Then
                            ' The message appears only while IsVoilatingLiquidTemp_MsgBoxShown is
                            ' not True, so it shows once until that flag is reset.
                            ' IsVoilatingLiquidTemp ends False on both paths.
                            If IsVoilatingLiquidTemp_MsgBoxShown = True Then
                                Me.IsVoilatingLiquidTemp = False
                            Else
                                Me.IsVoilatingLiquidTemp = True
                            End If
                            If (Me.IsVoilatingLiquidTemp = True) Then
                                MsgBox("Liquid Temperature specified on the Project Details Window is invalid for one or more Vapor Injected Compressors Models. " & vbCrLf &
                                       "Product Selection Software will automatically correct the specified value and use the lowest temperature possible.",
                                       MsgBoxStyle.Information, "Product Selection Software")
                                Me.IsVoilatingLiquidTemp = False
                                Me.IsVoilatingLiquidTemp_MsgBoxShown = True
                            End If
                            AutomaticSubcooling = bubblePointTemp - siTemp
                        Else
                            ' Subcooling is the bubble point minus ReturnValues_7, floored at
                            ' zero: a bubble point of 40.0 with "35" gives 5.0, and with "42"
                            ' gives 0.
                            If bubblePointTemp <= ReturnValues_7 Then
                                AutomaticSubcooling = 0
                            Else
                                AutomaticSubcooling = bubblePointTemp - ReturnValues_7
                            End If

                        End If
                    Else
                        If ProjectVICompressorEconoSettings = 2 Then
                            AutomaticSubcooling = PerformanceData.GlobalPerfConditions.SubcoolingTemp
                        Else
                            ' ReturnValues_16 was already floored at "0" above, so "-3" with
                            ' SetCondSubool 5 gives 5.
                            AutomaticSubcooling = CDbl(ReturnValues_16) + SetCondSubool
                        End If

                    End If
                Else
                    ' Outside ChillSelector, AutomaticSubcooling changes only when the selection
                    ' is economized with EconSettings = 2. Every other case keeps its previous
                    ' value.
                    If IsEconomized Then
                        If EconConditions.EconSettings = 2 Then
                            ' This follows the same rule as the ChillSelector path, but compares
                            ' EconConditions.EconSubcooling against siTemp.
                            If EconConditions.EconSubcooling < siTemp Then
                                If IsVoilatingLiquidTemp_MsgBoxShown = True Then
                                    Me.IsVoilatingLiquidTemp = False
                                Else
                                    Me.IsVoilatingLiquidTemp = True
                                End If
                                If (Me.IsVoilatingLiquidTemp = True) Then
                                    MsgBox("Liquid Temperature specified is invalid for one or more Vapor Injected Compressors Models. " & vbCrLf &
                                           "Product Selection Software will automatically correct the specified value and use the lowest temperature possible.",
                                           MsgBoxStyle.Information, "Product Selection Software")
                                    Me.IsVoilatingLiquidTemp = False
                                    Me.IsVoilatingLiquidTemp_MsgBoxShown = True
                                End If
                                AutomaticSubcooling = bubblePointTemp - siTemp
                            Else
                                If bubblePointTemp <= ReturnValues_7 Then
                                    AutomaticSubcooling = 0
                                Else
                                    AutomaticSubcooling = bubblePointTemp - ReturnValues_7
                                End If

                            End If
                        End If
                    End If
                End If
            Else
                ' Without a constant liquid temperature, the result is the clamped ReturnValues_16
                ' plus SetCondSubool, with one exception below.
                If InputData.EVIFlag Then
                    If IsEconomized Then
                        AutomaticSubcooling = CDbl(ReturnValues_16) + SetCondSubool
                    Else
                        If SeldalixParent = EnumSeldalixParent.ChillSelector Then
                            If ProjectVICompressorEconoSettings = 1 Then
                                AutomaticSubcooling = CDbl(ReturnValues_16) + SetCondSubool
                            Else
                                ' A ChillSelector, non-economized EVI selection whose setting is
                                ' not 1 is the only case on this path that takes ReturnValues_16
                                ' without adding SetCondSubool.
                                AutomaticSubcooling = ReturnValues_16
                            End If
                        Else
                            AutomaticSubcooling = CDbl(ReturnValues_16) + SetCondSubool
                        End If
                    End If
                Else
                    AutomaticSubcooling = CDbl(ReturnValues_16) + SetCondSubool
                End If
            End If

        Catch ex As Exception
            ' A bare Throw passes the exception on with its original stack trace.
            Throw
        End Try
    End Sub
#End Region
End Class
