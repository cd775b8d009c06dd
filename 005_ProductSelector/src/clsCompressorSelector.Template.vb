' Finds the plotting template for a selected compressor and reads the condensing-temperature range
' of an envelope. Both GetTemplate overloads gather the same rating attributes from one row and
' pass them to the performance library: model, refrigerant, application, product type, tested
' volts, frequency, phase, stored template and option flags. One overload fetches that row by
' rating reference number and the other takes a row the caller already holds. SelectTemplateFromDB
' is tried first, and when it answers "|0|0|0|0|" SelectTemplate is asked instead. The answer is
' cut to the field after the first '|' and left in the shared field _strCompressorTemplate.
' GetMinCondensingFromEnvelope filters the shared normal envelope table and stores the 'Tc'
' temperatures and their minimum and maximum in class fields.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DataAccessLayer.clsDataAccessLayer
Imports PerfdllNet
Imports EnergyCalculator.clsEnergyCalculator
Imports CommonUtility.clsCommonUtility

Partial Public Class clsCompressorSelector


#Region "Private Variables"
    'set as class variable instead of stack to prevent overflow

#End Region
    ''' <summary>
    ''' To get the template of corresponding selected compressor for Plot.
    ''' </summary>
    ''' <param name="strCompressorRatingReferenceNo"></param>
    ''' <param name="strNot"></param>
    ''' <param name="strNO"></param>
    ''' <param name="strNA"></param>
    ''' <remarks></remarks>
    Public Sub GetTemplate(ByVal strCompressorRatingReferenceNo As String, ByRef strNot As String, ByRef strNO As String, ByRef strNA As String, ByVal compressorType As Integer)

        ' Holds the rating lookup result; only its first row is ever read.
        Dim colQuery As DataTable
        Try


            Dim introomVolt, intFrequency, intPhase As Integer

            Dim strCompressorRefrigerant, strCompressorApplication, strCompressorProductType, strVolts, strCompressorVoltsLetterCode, strCompressorModel, strbooster, strDemCool, strTwoStg, strTwoStgSep, strQuery, strCompressorTemplate1 As String


            ' Every string starts empty, so any value that is not read from a row reaches the
            ' library call as "" rather than Nothing.
            strbooster = ""
            strCompressorRefrigerant = ""
            strCompressorApplication = ""
            strVolts = ""
            strCompressorProductType = ""
            strCompressorVoltsLetterCode = ""
            strCompressorModel = ""
            strDemCool = ""
            strTwoStg = ""
            strTwoStgSep = ""
            strQuery = ""

            colQuery = New DataTable
            strCompressorTemplate1 = ""


            ' Joins each compressor to its rating, product type, publication code and application.
            ' The computed Type column is 'VID' when FC_Application is one of the eight listed
            ' codes, the model starts with 'z' and its third character is 'd'. It is 'VI' for the
            ' listed codes otherwise and 'Normal' for all others. For example, application 'MM'
            ' with a model whose first character is 'z' and third is 'd' gives 'VID'.
            strQuery = "SELECT DISTINCT CompressorList.FC_RatingRefNo, CompressorList.FC_Model, CompressorList.FC_Refrigerant, CompressorList.FC_Frequency, CompressorList.FC_CFH, CompressorList.Unloader, dbo_Rating.RT_ApprVoltageCodes, dbo_Rating.RT_TestedVolts, dbo_Rating.RT_Phase, dbo_Rating.RT_Subcool, dbo_Rating.RT_Superheat, dbo_Rating.RT_ConstSuperHeat, dbo_Rating.RT_ReturnGasTemp, dbo_Rating.RT_ConstRG, dbo_Rating.RT_MinCond, dbo_Rating.RT_MaxCond, dbo_Rating.RT_MinEvap, dbo_Rating.RT_MaxEvap, dbo_Rating.RT_Ambient, dbo_Rating.RT_DemCool, dbo_Rating.RT_Booster, dbo_Rating.RT_TwoStg, dbo_Rating.RT_TwoStgwSC, dbo_Rating.RT_C0, dbo_Rating.RT_C1, dbo_Rating.RT_C2, dbo_Rating.RT_C3, dbo_Rating.RT_C4, dbo_Rating.RT_C5, dbo_Rating.RT_C6, dbo_Rating.RT_C7, dbo_Rating.RT_C8, dbo_Rating.RT_C9, dbo_Rating.RT_W0, dbo_Rating.RT_W1, dbo_Rating.RT_W2, dbo_Rating.RT_W3, dbo_Rating.RT_W4, dbo_Rating.RT_W5, dbo_Rating.RT_W6, dbo_Rating.RT_W7, dbo_Rating.RT_W8, dbo_Rating.RT_W9, dbo_Rating.RT_A0, dbo_Rating.RT_A1, dbo_Rating.RT_A2, dbo_Rating.RT_A3, dbo_Rating.RT_A4, dbo_Rating.RT_A5, dbo_Rating.RT_A6, dbo_Rating.RT_A7, dbo_Rating.RT_A8, dbo_Rating.RT_A9, dbo_Rating.RT_M0, dbo_Rating.RT_M1, dbo_Rating.RT_M2, dbo_Rating.RT_M3, dbo_Rating.RT_M4, dbo_Rating.RT_M5, dbo_Rating.RT_M6, dbo_Rating.RT_M7, dbo_Rating.RT_M8, dbo_Rating.RT_M9, dbo_Rating.RT_MidDew, dbo_Rating.RT_Accuracy, dbo_Rating.RT_Template, ProductType.Product_Type_Description, PublicationCode.Pub_Code_Description, CompressorList.FC_PubCode, dbo_Rating.RT_Application, dbo_Rating.RT_ProdType, CompressorList.FC_Application, dbo_Rating.RT_PubPerfNo, IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV') And Left([FC_Model],1)='z' And Mid([FC_Model],3,1)='d','VID',IIf([FC_Application] In ('MM','LM','HG','HI','AE','LV','MV','HV'),'VI','Normal')) AS Type, dbo_Rating.RT_RecordDate, Application.ApplicationDescription, Application.ApplicationAbbreviation, CompressorList.RLA1 AS RLA, CompressorList.HiLRA1 AS LRA "
            strQuery = strQuery & "FROM ((CompressorList INNER JOIN (dbo_Rating INNER JOIN ProductType ON dbo_Rating.RT_ProdType = ProductType.Product_Type_ID) ON CompressorList.FC_RatingRefNo = dbo_Rating.RT_RatingRefNo) INNER JOIN PublicationCode ON CompressorList.FC_PubCode = PublicationCode.Pub_code) INNER JOIN Application ON dbo_Rating.RT_Application = Application.ApplicationCode"
            ' Single quotes in the reference number are doubled so the value stays one SQL string
            ' literal, e.g. O'B becomes O''B.
            strQuery = strQuery & " WHERE FC_RatingRefNo = '" & Replace(strCompressorRatingReferenceNo, "'", "''") & "'"


            ' Runs the text query against the connection string exposed by the imported data
            ' access layer and returns the rows as a DataTable.
            colQuery = GetDatatable(ConnectionStringCPSEC, CommandType.Text, strQuery)

            ' The two branches read the same columns and differ only in how refrigerant and
            ' frequency are handed to the library. Any compressorType other than 1 or 2 skips
            ' both, leaving _strCompressorTemplate as it was.
            If compressorType = 1 Then
                If colQuery.Rows.Count > 0 Then

                    ' Only the first row is used, even if the query returns more than one.
                    strCompressorModel = Convert.ToString(colQuery.Rows(0)("FC_Model"))

                    ' The voltage letter code is the model's last three characters, e.g.
                    ' "ABC123-XYZ" gives "XYZ". A model shorter than three characters makes
                    ' Substring throw, and the Catch passes that on.
                    strCompressorVoltsLetterCode = strCompressorModel.Substring(strCompressorModel.Length - 3, 3)
                    If strCompressorVoltsLetterCode = "" Then
                        strCompressorVoltsLetterCode = strNot
                    End If

                    ' The refrigerant gets an "R-" prefix here, e.g. "404A" becomes "R-404A". The
                    ' library calls below split it on "-" and pass element 1, so "404A" is what
                    ' they receive.
                    strCompressorRefrigerant = "R-" & Convert.ToString(colQuery.Rows(0)("FC_Refrigerant"))

                    strCompressorApplication = Convert.ToString(colQuery.Rows(0)("RT_Application"))

                    strCompressorProductType = Convert.ToString(colQuery.Rows(0)("RT_ProdType"))

                    ' Convert.ToInt32 throws on DBNull, so tested volts, frequency and phase must
                    ' all be filled in the rating row or the method fails.
                    introomVolt = Convert.ToInt32(colQuery.Rows(0)("RT_TestedVolts"))

                    intFrequency = Convert.ToInt32(colQuery.Rows(0)("FC_Frequency"))

                    intPhase = Convert.ToInt32(colQuery.Rows(0)("RT_Phase"))

                    ' The stored template from the rating row is what SelectTemplateFromDB
                    ' receives as its last argument.
                    strCompressorTemplate1 = colQuery.Rows(0)("RT_Template")

                    ' Without approved voltage codes, the model's own letter code stands in as the
                    ' voltage list.
                    If Not IsDBNull(colQuery.Rows(0)("RT_ApprVoltageCodes")) Then
                        strVolts = Convert.ToString(colQuery.Rows(0)("RT_ApprVoltageCodes"))
                    Else
                        strVolts = strCompressorVoltsLetterCode 'added for plot application 10th phase
                    End If

                    ' Each nullable option flag falls back to the caller's strNO, so the library
                    ' gets a value for booster, demand cooling and both two-stage flags even when
                    ' the column is empty.
                    If Not IsDBNull(colQuery.Rows(0)("RT_Booster")) Then
                        strbooster = Convert.ToString(colQuery.Rows(0)("RT_Booster"))
                    Else
                        strbooster = strNO
                    End If

                    If Not IsDBNull(colQuery.Rows(0)("RT_DemCool")) Then
                        strDemCool = Convert.ToString(colQuery.Rows(0)("RT_DemCool"))
                    Else
                        strDemCool = strNO
                    End If

                    If Not IsDBNull(colQuery.Rows(0)("RT_TwoStgwSC")) Then
                        strTwoStgSep = Convert.ToString(colQuery.Rows(0)("RT_TwoStgwSC"))
                    Else
                        strTwoStgSep = strNO
                    End If

                    If Not IsDBNull(colQuery.Rows(0)("RT_TwoStg")) Then
                        strTwoStg = Convert.ToString(colQuery.Rows(0)("RT_TwoStg"))
                    Else
                        strTwoStg = strNO
                    End If

                Else
                    ' When the lookup returns no rows, there is no refrigerant to pass to the
                    ' library lookup below, so the template is left as not available.
                    _strCompressorTemplate = strNA
                    Exit Sub
                End If

                ' Also covers a voltage-codes column that is present but blank, e.g. "  " is
                ' replaced by the letter code.
                If Trim(strVolts) = "" Then
                    strVolts = strCompressorVoltsLetterCode
                End If

                ' First lookup passes the stored template. Refrigerant "R-404A" is split to
                ' "404A", phase goes as a string, and volts and frequency go as integers.
                _strCompressorTemplate = objPerfDll.SelectTemplateFromDB(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant.Split("-").GetValue(1).ToString(), strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, intPhase.ToString(), introomVolt, intFrequency, strCompressorVoltsLetterCode, strCompressorTemplate1)

                ' "|0|0|0|0|" is taken as no match from the stored-template lookup, so
                ' SelectTemplate is tried with the same attributes and an empty template.
                If _strCompressorTemplate = "|0|0|0|0|" Then
                    _strCompressorTemplate = objPerfDll.SelectTemplate(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant.Split("-").GetValue(1).ToString(), strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, intPhase.ToString(), introomVolt, intFrequency, strCompressorVoltsLetterCode, "")
                End If

                ' The library returns a pipe-delimited string, and the template name is the field
                ' after the first '|'. For example, "|ABC|1|2|" yields "ABC". A result with no '|'
                ' has no second field and is kept as it is.
                If _strCompressorTemplate.Split(Convert.ToChar("|")).Length > 1 Then
                    _strCompressorTemplate = _strCompressorTemplate.Split(Convert.ToChar("|"))(1)
                End If

                If _strCompressorTemplate.IndexOf("'") > 0 Then
                    _strCompressorTemplate.Replace("'", "' '")
                End If
            ElseIf compressorType = 2 Then ''vsd compressor

                ' Reads the same columns as branch 1; the refrigerant is kept without the "R-"
                ' prefix because it is passed to the library unchanged.
                If colQuery.Rows.Count > 0 Then

                    strCompressorModel = Convert.ToString(colQuery.Rows(0)("FC_Model"))

                    ' Same three-character letter code as branch 1, with the same exception for a
                    ' model shorter than three characters.
                    strCompressorVoltsLetterCode = strCompressorModel.Substring(strCompressorModel.Length - 3, 3)
                    If strCompressorVoltsLetterCode = "" Then
                        strCompressorVoltsLetterCode = strNot
                    End If

                    ' No "R-" prefix here, so no split is needed at the library calls below, e.g.
                    ' "404A" is passed as "404A".
                    strCompressorRefrigerant = Convert.ToString(colQuery.Rows(0)("FC_Refrigerant"))

                    strCompressorApplication = Convert.ToString(colQuery.Rows(0)("RT_Application"))

                    strCompressorProductType = Convert.ToString(colQuery.Rows(0)("RT_ProdType"))

                    ' Tested volts, frequency and phase must be non-null here too, since
                    ' Convert.ToInt32 throws on DBNull.
                    introomVolt = Convert.ToInt32(colQuery.Rows(0)("RT_TestedVolts"))

                    intFrequency = Convert.ToInt32(colQuery.Rows(0)("FC_Frequency"))

                    intPhase = Convert.ToInt32(colQuery.Rows(0)("RT_Phase"))

                    strCompressorTemplate1 = colQuery.Rows(0)("RT_Template")

                    If Not IsDBNull(colQuery.Rows(0)("RT_ApprVoltageCodes")) Then
                        strVolts = Convert.ToString(colQuery.Rows(0)("RT_ApprVoltageCodes"))
                    Else
                        strVolts = strCompressorVoltsLetterCode 'added for plot application 10th phase
                    End If

                    ' Missing flags default to strNO exactly as in branch 1.
                    If Not IsDBNull(colQuery.Rows(0)("RT_Booster")) Then
                        strbooster = Convert.ToString(colQuery.Rows(0)("RT_Booster"))
                    Else
                        strbooster = strNO
                    End If

                    If Not IsDBNull(colQuery.Rows(0)("RT_DemCool")) Then
                        strDemCool = Convert.ToString(colQuery.Rows(0)("RT_DemCool"))
                    Else
                        strDemCool = strNO
                    End If

                    If Not IsDBNull(colQuery.Rows(0)("RT_TwoStgwSC")) Then
                        strTwoStgSep = Convert.ToString(colQuery.Rows(0)("RT_TwoStgwSC"))
                    Else
                        strTwoStgSep = strNO
                    End If

                    If Not IsDBNull(colQuery.Rows(0)("RT_TwoStg")) Then
                        strTwoStg = Convert.ToString(colQuery.Rows(0)("RT_TwoStg"))
                    Else
                        strTwoStg = strNO
                    End If

                Else
                    _strCompressorTemplate = strNA
                End If

                If Trim(strVolts) = "" Then
                    strVolts = strCompressorVoltsLetterCode
                End If

                ' Unlike branch 1, frequency is passed as a string (e.g. 60 becomes "60") and the
                ' refrigerant goes in unsplit.
                _strCompressorTemplate = objPerfDll.SelectTemplateFromDB(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant, strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, Convert.ToString(intPhase), introomVolt, Convert.ToString(intFrequency), strCompressorVoltsLetterCode, strCompressorTemplate1)

                ' Same no-match marker and fallback as branch 1, with an empty template argument.
                If _strCompressorTemplate = "|0|0|0|0|" Then
                    _strCompressorTemplate = objPerfDll.SelectTemplate(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant, strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, Convert.ToString(intPhase), introomVolt, Convert.ToString(intFrequency), strCompressorVoltsLetterCode, "")
                End If

                ' Keeps the field after the first '|', as in branch 1.
                If _strCompressorTemplate.Split(Convert.ToChar("|")).Length > 1 Then
                    _strCompressorTemplate = _strCompressorTemplate.Split(Convert.ToChar("|"))(1)
                End If

                If _strCompressorTemplate.IndexOf("'") > 0 Then
                    _strCompressorTemplate.Replace("'", "' '")
                End If
            End If

        Catch ex As Exception
            ' Any failure in the lookup, conversions or library calls is passed on to the caller.
            Throw ex

        End Try
    End Sub

    'For Envelope intital minCondensing at Compressor 
    Public Sub GetMinCondensingFromEnvelope(ByVal Template As String)
        ' Every exception is swallowed here, so a failed filter or conversion gives the caller no
        ' error.
        Try
            Dim byteCounter As Byte
            Dim drrows As DataRow
            Dim tblEnvelope As New DataTable
            Dim strTempsArray() As DataRow
            Dim i As Integer
            ' Selects the envelope rows whose Template matches the argument as a LIKE pattern,
            ' whose Metric is 1 when UseMetric is set and 0 otherwise, and whose Te_Tc is 'Tc',
            ' ordered by DataOrder. The template text goes into the filter as given, so any
            ' wildcard characters in it act as patterns.
            strTempsArray = _dtNormalEnvelope_Table.Select("Template LIKE '" & Template & "' and Metric=" & IIf(UseMetric, 1, 0).ToString & " and Te_Tc='Tc'", "DataOrder")
            ' byteCounter starts at 0 and is both the next index and the count of rows copied so
            ' far.
            For Each drrows In strTempsArray
                ' Both arrays grow by one slot per row, keeping earlier entries; three matching
                ' rows give arrays of length 3, and only the condensing array is filled.
                ReDim Preserve dblCondensingPoint(byteCounter)
                ReDim Preserve dblEvaporatorPoint(byteCounter)
                ' Temp is converted to Single, so a non-numeric or null Temp ends the method
                ' through the empty Catch.
                dblCondensingPoint(byteCounter) = Convert.ToSingle(drrows("Temp"))
                byteCounter = byteCounter + 1
            Next
            ' Minimum and maximum are both seeded with the first temperature rounded by
            ' Convert.ToInt16, which uses banker's rounding, e.g. 44.5 becomes 44.
            dblCondensingPointMin = Convert.ToInt16(dblCondensingPoint(0))
            dblCondensingPointMax = Convert.ToInt16(dblCondensingPoint(0))
            ' One pass over every stored value; temperatures 40, 55 and 30 end with minimum 30 and
            ' maximum 55.
            For i = 0 To (dblCondensingPoint.Length - 1)
                If dblCondensingPoint(i) < dblCondensingPointMin Then
                    dblCondensingPointMin = dblCondensingPoint(i)
                End If
                If dblCondensingPoint(i) > dblCondensingPointMax Then
                    dblCondensingPointMax = dblCondensingPoint(i)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' To get the template of corresponding selected compressor for Plot.
    ''' </summary>
    ''' <param name="mdrRow"></param>
    ''' <param name="strNot"></param>
    ''' <param name="strNO"></param>
    ''' <param name="strNA"></param>
    ''' <remarks></remarks>
    Public Sub GetTemplate(ByVal mdrRow As DataRow, ByRef strNot As String, ByRef strNO As String, ByRef strNA As String, ByVal compressorType As Integer)

        ' Does the same work as the reference-number overload but takes the rating row from the
        ' caller, so no query is run.
        Try
            Dim introomVolt, intFrequency, intPhase As Integer

            Dim strCompressorRefrigerant, strCompressorApplication, strCompressorProductType, strVolts As String
            Dim strCompressorVoltsLetterCode, strCompressorModel, strbooster, strDemCool, strTwoStg, strTwoStgSep, strCompressorTemplate1 As String


            strbooster = ""
            strCompressorRefrigerant = ""
            strCompressorApplication = ""
            strVolts = ""
            strCompressorProductType = ""
            strCompressorVoltsLetterCode = ""
            strCompressorModel = ""
            strDemCool = ""
            strTwoStg = ""
            strTwoStgSep = ""

            Dim colQuery As New DataTable
            strCompressorTemplate1 = ""

            ' compressorType picks the branch as in the other overload; values other than 1 and 2
            ' leave _strCompressorTemplate unchanged.
            If compressorType = 1 Then


                ' With a Nothing row the template is set to strNA but the method goes on. The
                ' refrigerant stays empty, so splitting it on "-" yields one element, and
                ' GetValue(1) at the library call then throws.
                If Not mdrRow Is Nothing Then

                    ' The row needs the same column names the other overload's query returns;
                    ' DataRow.Item throws ArgumentException for a missing column.
                    strCompressorModel = Convert.ToString(mdrRow.Item("FC_Model"))

                    ' Letter code is the model's last three characters, as in the other overload.
                    strCompressorVoltsLetterCode = strCompressorModel.Substring(strCompressorModel.Length - 3, 3)
                    If strCompressorVoltsLetterCode = "" Then
                        strCompressorVoltsLetterCode = strNot
                    End If

                    ' Prefixed with "R-" and split again below, so the library receives the bare
                    ' refrigerant, e.g. "404A".
                    strCompressorRefrigerant = "R-" & Convert.ToString(mdrRow.Item("FC_Refrigerant"))

                    strCompressorApplication = Convert.ToString(mdrRow.Item("RT_Application"))

                    strCompressorProductType = Convert.ToString(mdrRow.Item("RT_ProdType"))

                    ' These three columns must be non-null, since Convert.ToInt32 throws on
                    ' DBNull.
                    introomVolt = Convert.ToInt32(mdrRow.Item("RT_TestedVolts"))

                    intFrequency = Convert.ToInt32(mdrRow.Item("FC_Frequency"))

                    intPhase = Convert.ToInt32(mdrRow.Item("RT_Phase"))

                    ' The row's stored template is later passed to SelectTemplateFromDB as its
                    ' last argument.
                    strCompressorTemplate1 = mdrRow.Item("RT_Template")

                    ' Falls back to the letter code when the row has no approved voltage codes.
                    If Not IsDBNull(mdrRow("RT_ApprVoltageCodes")) Then
                        strVolts = Convert.ToString(mdrRow("RT_ApprVoltageCodes"))
                    Else
                        strVolts = strCompressorVoltsLetterCode 'added for plot application 10th phase
                    End If

                    ' Missing option flags default to the caller's strNO, as in the other
                    ' overload.
                    If Not IsDBNull(mdrRow("RT_Booster")) Then
                        strbooster = Convert.ToString(mdrRow("RT_Booster"))
                    Else
                        strbooster = strNO
                    End If

                    If Not IsDBNull(mdrRow("RT_DemCool")) Then
                        strDemCool = Convert.ToString(mdrRow("RT_DemCool"))
                    Else
                        strDemCool = strNO
                    End If

                    If Not IsDBNull(mdrRow("RT_TwoStgwSC")) Then
                        strTwoStgSep = Convert.ToString(mdrRow("RT_TwoStgwSC"))
                    Else
                        strTwoStgSep = strNO
                    End If

                    If Not IsDBNull(mdrRow("RT_TwoStg")) Then
                        strTwoStg = Convert.ToString(mdrRow("RT_TwoStg"))
                    Else
                        strTwoStg = strNO
                    End If

                Else
                    _strCompressorTemplate = strNA

                End If

                ' A blank voltage list is replaced by the letter code before the library is asked.
                If Trim(strVolts) = "" Then
                    strVolts = strCompressorVoltsLetterCode
                End If

                ' Same stored-template lookup as the other overload's branch 1, with volts and
                ' frequency passed as integers.
                _strCompressorTemplate = objPerfDll.SelectTemplateFromDB(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant.Split("-").GetValue(1).ToString(), strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, intPhase.ToString(), introomVolt, intFrequency, strCompressorVoltsLetterCode, strCompressorTemplate1)

                ' The no-match marker triggers the same SelectTemplate fallback with an empty
                ' template.
                If _strCompressorTemplate = "|0|0|0|0|" Then
                    _strCompressorTemplate = objPerfDll.SelectTemplate(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant.Split("-").GetValue(1).ToString(), strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, intPhase.ToString(), introomVolt, intFrequency, strCompressorVoltsLetterCode, "")
                End If

                ' Keeps the field after the first '|', e.g. "|ABC|1|2|" gives "ABC".
                If _strCompressorTemplate.Split(Convert.ToChar("|")).Length > 1 Then
                    _strCompressorTemplate = _strCompressorTemplate.Split(Convert.ToChar("|"))(1)
                End If

                If _strCompressorTemplate.IndexOf("'") > 0 Then
                    _strCompressorTemplate.Replace("'", "' '")
                End If
            ElseIf compressorType = 2 Then ''vsd compressor

                ' With a Nothing row, strNA is assigned and the remaining values stay empty for
                ' the library calls below.
                If Not mdrRow Is Nothing Then

                    strCompressorModel = Convert.ToString(mdrRow("FC_Model"))

                    ' Letter code comes from the last three characters of the model, as in branch
                    ' 1.
                    strCompressorVoltsLetterCode = strCompressorModel.Substring(strCompressorModel.Length - 3, 3)
                    If strCompressorVoltsLetterCode = "" Then
                        strCompressorVoltsLetterCode = strNot
                    End If

                    ' Refrigerant is kept without the "R-" prefix because branch 2 passes it
                    ' unchanged.
                    strCompressorRefrigerant = Convert.ToString(mdrRow("FC_Refrigerant"))

                    strCompressorApplication = Convert.ToString(mdrRow("RT_Application"))

                    strCompressorProductType = Convert.ToString(mdrRow("RT_ProdType"))

                    ' Convert.ToInt32 throws on DBNull, so these three columns must be filled in
                    ' the row.
                    introomVolt = Convert.ToInt32(mdrRow("RT_TestedVolts"))

                    intFrequency = Convert.ToInt32(mdrRow("FC_Frequency"))

                    intPhase = Convert.ToInt32(mdrRow("RT_Phase"))

                    strCompressorTemplate1 = mdrRow("RT_Template")

                    ' Falls back to the letter code when there are no approved voltage codes.
                    If Not IsDBNull(mdrRow("RT_ApprVoltageCodes")) Then
                        strVolts = Convert.ToString(mdrRow("RT_ApprVoltageCodes"))
                    Else
                        strVolts = strCompressorVoltsLetterCode 'added for plot application 10th phase
                    End If

                    ' Each missing flag defaults to strNO.
                    If Not IsDBNull(mdrRow("RT_Booster")) Then
                        strbooster = Convert.ToString(mdrRow("RT_Booster"))
                    Else
                        strbooster = strNO
                    End If

                    If Not IsDBNull(mdrRow("RT_DemCool")) Then
                        strDemCool = Convert.ToString(mdrRow("RT_DemCool"))
                    Else
                        strDemCool = strNO
                    End If

                    If Not IsDBNull(mdrRow("RT_TwoStgwSC")) Then
                        strTwoStgSep = Convert.ToString(mdrRow("RT_TwoStgwSC"))
                    Else
                        strTwoStgSep = strNO
                    End If

                    If Not IsDBNull(mdrRow("RT_TwoStg")) Then
                        strTwoStg = Convert.ToString(mdrRow("RT_TwoStg"))
                    Else
                        strTwoStg = strNO
                    End If

                Else
                    _strCompressorTemplate = strNA
                End If

                ' A blank voltage list becomes the letter code, as in the other branches.
                If Trim(strVolts) = "" Then
                    strVolts = strCompressorVoltsLetterCode
                End If

                ' Frequency goes to the library as a string and the refrigerant unsplit, matching
                ' the other overload's branch 2.
                _strCompressorTemplate = objPerfDll.SelectTemplateFromDB(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant, strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, Convert.ToString(intPhase), introomVolt, Convert.ToString(intFrequency), strCompressorVoltsLetterCode, strCompressorTemplate1)

                ' "|0|0|0|0|" again means no match, so SelectTemplate is tried with an empty
                ' template.
                If _strCompressorTemplate = "|0|0|0|0|" Then
                    _strCompressorTemplate = objPerfDll.SelectTemplate(strCompressorApplication, strCompressorProductType, strCompressorRefrigerant, strCompressorModel, strbooster, strDemCool, strTwoStgSep, strTwoStg, strVolts, Convert.ToString(intPhase), introomVolt, Convert.ToString(intFrequency), strCompressorVoltsLetterCode, "")
                End If

                ' Keeps the field after the first '|', as in the other branches.
                If _strCompressorTemplate.Split(Convert.ToChar("|")).Length > 1 Then
                    _strCompressorTemplate = _strCompressorTemplate.Split(Convert.ToChar("|"))(1)
                End If

                If _strCompressorTemplate.IndexOf("'") > 0 Then
                    _strCompressorTemplate.Replace("'", "' '")
                End If
            End If
        Catch ex As Exception
            ' Failures from the row reads or library calls are passed to the caller.
            Throw ex
        End Try
    End Sub

End Class
