' Builds a temperature profile for a weather station: GetAER reads an hourly AER file, counts the
' hours that pass a date window and a daily peak-hour window into 5°F buckets, and records the
' minimum, maximum and hour total. SetDB then writes those values as a new row of the weather
' database, and ReadDB or ReadDB_Inter load a stored row back into the same fields. Station header
' values live in Shared fields, so every instance sees the last values written by any of these
' methods, while Buckets and labels belong to each instance. clsLineData holds one hourly record.
Imports CommonUtility.clsCommonUtility
Imports ADODB
Imports DataAccessLayer.clsDataAccessLayer
Imports System.Globalization

Public Class clsMod_WeatherData
    ''' <summary>
    ''' Bucket i counts hours from i*5-60 up to i*5-55 °F; indexes run 0 to 40, so -60 up to 145 °F.
    ''' </summary>
    Private Buckets(40) As Integer
    Private privBucketLabels(40) As Integer
    Public Shared WBAN As String
    Public Shared City As String
    Public Shared Country As String
    Public Shared State As String
    Public Shared TimeZone As Single
    Public Shared Latitude As String
    Public Shared Longitude As String
    Public Shared Elevation As Single
    Public Shared MinTemperature As Single
    Public Shared MaxTemperature As Single
    Public Shared TotalHours As Integer
    Private temp
    ''' <summary>
    ''' Room for exactly 8760 hourly records, one non-leap year.
    ''' </summary>
    Private WeatherData(8759) As clsLineData
    Private strFileName As String
    Private blnIsAERFileFound As Boolean = False

    Public Sub New()
        Try
            ' Conversions from text to Single (TimeZone, Elevation, CSng in GetAER) follow the
            ' thread culture, so en-US makes "." the decimal mark for the whole thread.
            System.Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
        Catch ex As Exception
            Dim strMsg As String = ""
        End Try

    End Sub
    Public Property FileName() As String
        Get
            Return strFileName
        End Get
        Set(ByVal value As String)
            strFileName = value
        End Set
    End Property

    Public Property IsAERFileFound() As Boolean
        Get
            Return blnIsAERFileFound
        End Get
        Set(ByVal value As Boolean)
            blnIsAERFileFound = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the first file in the AER folder under the application directory whose full path
    ''' contains StationNumber, ignoring case. File order is whatever GetFiles returns.
    ''' IsAERFileFound is only ever set to True here, so after one success it stays True.
    ''' </summary>
    Private Sub ReadFilename(ByVal StationNumber As String)
        Try
            FileName = ""
            Dim strAEPath As String
            strAEPath = Application.StartupPath & "\" & "AER" & "\"
            Dim strArrAEFiles() As String
            strArrAEFiles = IO.Directory.GetFiles(strAEPath, "*.aer")
            For i As Integer = 0 To strArrAEFiles.Length - 1
                If InStr(strArrAEFiles(i), StationNumber, CompareMethod.Text) Then
                    FileName = strArrAEFiles(i)
                    If FileName <> "" Then
                        IsAERFileFound = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns the whole file as one string, or Nothing when opening or reading fails. A single
    ''' ReadToEnd empties the reader, so the loop runs at most once.
    ''' </summary>
    Public Function ReadTextVal(ByVal FileName As String)
        'Open a new streadReader
        Try
            Dim sTotal As String
            sTotal = ""
            Dim myStreamReader As IO.StreamReader = IO.File.OpenText(FileName)
            Do While myStreamReader.Peek <> -1
                sTotal = sTotal & myStreamReader.ReadToEnd()
            Loop
            myStreamReader.Close()
            myStreamReader.Dispose()
            ReadTextVal = sTotal
        Catch ex As Exception
            ReadTextVal = Nothing
        End Try
    End Function

    ''' <summary>
    ''' StationNumber selects the file. The six period arguments bound a date-and-hour window.
    ''' StartPeak and EndPeak bound the hours of each day. Any zero among a group turns that filter
    ''' off.
    ''' </summary>
    Public Sub GetAER(ByVal StationNumber As String, Optional ByVal StartMonth As Single = 0, Optional ByVal StartDay As Single = 0, Optional ByVal StartTime As Single = 0, Optional ByVal EndMonth As Single = 0, Optional ByVal EndDay As Single = 0, Optional ByVal EndTime As Single = 0, Optional ByVal StartPeak As Single = 0, Optional ByVal EndPeak As Single = 0)
        ' read the file

        Try
            Dim sngTemp As Single
            Dim Day, Year As Integer
            Dim Month As Integer
            Dim RH As Single
            Dim AP As Single
            Dim Time As Integer
            Dim i As Integer
            Dim s As Integer
            Dim sBuffer() As String = Nothing
            Dim sBuffer2() As String = Nothing
            Dim Datafile As String
            Dim ComInclude As Boolean
            Dim Tempy As String
            ReadFilename(StationNumber)
            ' With no matching file, FileName is "" and ReadTextVal returns Nothing, so the Split
            ' throws and the error reaches the caller.
            Tempy = ReadTextVal(FileName)
            ' The file is one comma-separated stream. Fields 0 to 6 are the header. After them
            ' come 8760 records of seven fields: year, month, day, hour, temperature, humidity and
            ' pressure. A shorter file raises an index error, which is rethrown.
            sBuffer = Tempy.Split(",")

            WBAN = sBuffer(0)
            City = sBuffer(1)
            State = sBuffer(2)
            TimeZone = sBuffer(3)
            Longitude = sBuffer(4)
            Latitude = sBuffer(5)
            Elevation = sBuffer(6)
            ' These values stay as they are when no hour passes the filters, giving 200, -200 and
            ' 0 hours.
            MinTemperature = 200.0#
            MaxTemperature = -200.0#
            TotalHours = 0
            s = 0
            i = 0

            Do
                WeatherData(i) = New clsLineData
                Year = CInt(sBuffer(s + 7))
                WeatherData(i).Year = Year
                Month = CInt(sBuffer(s + 8))
                WeatherData(i).Month = Month
                Day = CInt(sBuffer(s + 9))
                WeatherData(i).Day = Day
                Time = CInt(sBuffer(s + 10))
                WeatherData(i).Hour = Time
                sngTemp = CSng(sBuffer(s + 11))
                WeatherData(i).DryBulbTemperature = sngTemp
                RH = CSng(sBuffer(s + 12))
                WeatherData(i).RelativeHumidity = RH
                AP = CSng(sBuffer(s + 13))
                WeatherData(i).AtmosphericPressure = AP

                ' The window is inclusive at both ends. For start 3/15 hour 8 and end 5/10 hour
                ' 17, all of April counts. March counts from day 15 hour 8 on, and May up to day
                ' 10 hour 17. Months count in full only when they fall numerically between
                ' StartMonth and EndMonth, so the window does not wrap past December.
                If StartMonth = 0 Or StartDay = 0 Or StartTime = 0 Or EndMonth = 0 Or EndDay = 0 Or EndTime = 0 Then
                    ComInclude = True
                Else
                    If Month > StartMonth And Month < EndMonth Then
                        ComInclude = True
                    ElseIf Month = StartMonth And Month <> EndMonth Then
                        If Day > StartDay Then
                            ComInclude = True
                        ElseIf Day = StartDay Then
                            If Time >= StartTime Then
                                ComInclude = True
                            Else
                                ComInclude = False
                            End If
                        Else
                            ComInclude = False
                        End If
                    ElseIf Month = StartMonth And Month = EndMonth Then
                        If Day > StartDay And Day < EndDay Then
                            ComInclude = True
                        ElseIf Day = StartDay And Day <> EndDay Then
                            If Time >= StartTime Then
                                ComInclude = True
                            Else
                                ComInclude = False
                            End If
                        ElseIf Day = StartDay And Day = EndDay Then
                            If Time >= StartTime And Time <= EndTime Then
                                ComInclude = True
                            Else
                                ComInclude = False
                            End If
                        ElseIf Day = EndDay Then
                            If Time <= EndTime Then
                                ComInclude = True
                            Else
                                ComInclude = False
                            End If
                        Else
                            ComInclude = False
                        End If
                    ElseIf Month = EndMonth Then
                        If Day < EndDay Then
                            ComInclude = True
                        ElseIf Day = EndDay Then
                            If Time <= EndTime Then
                                ComInclude = True
                            Else
                                ComInclude = False
                            End If
                        Else
                            ComInclude = False
                        End If
                    Else
                        ComInclude = False
                    End If
                End If


                If ComInclude = True Then
                    ' The peak test compares the record hour with both bounds inclusively, e.g. 9
                    ' to 17 keeps hours 9 through 17.
                    If StartPeak = 0 Or EndPeak = 0 Or (Time >= StartPeak And Time <= EndPeak) Then
                        If sngTemp < MinTemperature Then MinTemperature = sngTemp
                        If sngTemp > MaxTemperature Then MaxTemperature = sngTemp
                        'Increase the bucket items
                        Buckets(CInt(Int((sngTemp + 60) / 5))) += 1
                        TotalHours = TotalHours + 1
                    End If
                End If
                s += 7
                i += 1
            Loop Until i > 8759
            ' WeatherData is Nothing from here on, so a later GetAER on the same instance throws at
            ' its first record. Buckets are never cleared, so counts from repeated calls add up.
            WeatherData = Nothing
            sBuffer = Nothing


        Catch ex As Exception
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Conn must be a real ADODB connection; it is opened and closed here. IsCustom alone picks
    ''' [Custom Data] and IsInternational alone picks International. Neither or both picks [Weather
    ''' Data].
    ''' </summary>
    Public Sub SetDB(ByVal IsCustom As Boolean, Optional ByVal IsInternational As Boolean = False, Optional ByVal Conn As ADODB.Connection = Nothing)
        Dim i As Integer
        Dim Rs As New ADODB.Recordset
        If IsCustom = False Then IsCustom = False
        If IsInternational = False Then IsInternational = False

        Conn.ConnectionString = ConnectionStringWeather
        If IsCustom = True And IsInternational = False Then
            Conn.Open()
            Rs.Open("SELECT * FROM [Custom Data]", Conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        ElseIf IsCustom = False And IsInternational = True Then
            Conn.Open()
            Rs.Open("SELECT * FROM International", Conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        Else
            Conn.Open()

            Rs.Open("SELECT * FROM [Weather Data]", Conn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
        End If

        ' Each call appends a new row; no existing row is looked up or replaced.
        Rs.AddNew()
        ' Only the part of City before the first comma is kept. "SPRINGFIELD, IL" is stored as
        ' "Springfield".
        If InStr(City, ",", CompareMethod.Binary) > 0 Then
            Rs.Fields("City").Value = EIPropCase(Trim(Left(City, InStr(City, ",", CompareMethod.Binary) - 1)))
        Else
            Rs.Fields("City").Value = EIPropCase(Trim(City))
        End If

        Dim intBinlimit As Integer
        If Not IsInternational Then
            Rs.Fields("WBAN").Value = WBAN
            Rs.Fields("State").Value = State
            For i = 1 To 36
                privBucketLabels(i) = i * 5 - 60
                ' Str puts a leading space before positive numbers, and Trim removes it, so bucket
                ' 13 gives "5F Bin". Buckets 0 and 37 to 40 are not written here.
                Rs.Fields(Trim(Str(privBucketLabels(i)) & "F Bin")).Value = Buckets(i)
            Next
        Else
            ' International rows store Country in place of WBAN and State.
            Rs.Fields("Country").Value = Country
            For i = 1 To 36
                If Buckets(i) > 0 Then
                    ' The same labels as the domestic ones, which ReadDB_Inter reads: bucket 15
                    ' (15 to 20) goes to "15F Bin". Only nonzero buckets are written.
                    privBucketLabels(i) = i * 5 - 60
                    Rs.Fields(Trim(Str(privBucketLabels(i)) & "F Bin")).Value = Buckets(i)
                End If
            Next
        End If
        Rs.Fields("Time Zone").Value = TimeZone
        Rs.Fields("Latitude").Value = Latitude
        Rs.Fields("Longitude").Value = Longitude
        Rs.Fields("Elevation").Value = Elevation
        Rs.Fields("Min Temperature").Value = MinTemperature
        Rs.Fields("Max Temperature").Value = MaxTemperature
        Rs.Fields("Total Hours").Value = TotalHours
        Rs.Update()
        Rs.Close()
        Conn.Close()

    End Sub
    ''' <summary>
    ''' index is not read. When IsCustom is False the row is found by WBAN. Otherwise the
    ''' IsWeather_International and IsWeather_Custom flags pick the query, and strWBAN serves as the
    ''' country. Quotes in the values are doubled before they are joined into the SQL text.
    ''' </summary>
    Public Sub ReadDB(ByVal index As Integer, ByVal strWBAN As String, Optional ByVal IsCustom As Boolean = False, Optional ByVal strCity As String = "")
        Dim i As Integer
        Dim dt As New DataTable
        If IsCustom = False Then
            Dim strSelect As String = " Select * from [Weather Data] Where WBAN='" & Replace(strWBAN, "'", "''") & "'"
            dt = GetDatatable(ConnectionStringWeather, CommandType.Text, strSelect)
        Else
            Dim strType As String = "Non Adiabatic"
            ' When both flags are False, no query runs and dt stays empty.
            If IsWeather_International And IsWeather_Custom Then
                Dim strSelect As String = "Select * from qryWeatherData Where City='" & Replace(strCity, "'", "''") & "' AND Country='" & Replace(strWBAN, "'", "''") & "' AND Type='" & strType & "'"
                dt = GetDatatable(ConnectionStringWeather, CommandType.Text, strSelect)
            ElseIf Not IsWeather_International And IsWeather_Custom Then
                Dim strSelect As String = " Select * from [Custom Data]"
                dt = GetDatatable(ConnectionStringWeather, CommandType.Text, strSelect)
            ElseIf IsWeather_International And Not IsWeather_Custom Then
                Dim strSelect As String = "Select * from qryWeatherData Where City='" & Replace(strCity, "'", "''") & "' AND Country='" & Replace(strWBAN, "'", "''") & "' AND Type='" & strType & "'"
                dt = GetDatatable(ConnectionStringWeather, CommandType.Text, strSelect)
            End If

        End If
        ' With no matching row the header fields keep their earlier values. The bucket loop below
        ' then fails on Rows(0).
        If dt.Rows.Count > 0 Then
            WBAN = dt.Rows(0)("WBAN").ToString()
            City = dt.Rows(0)("City").ToString()
            State = dt.Rows(0)("State").ToString()
            ' Text values are converted to Single and Integer through the thread culture set in
            ' New.
            TimeZone = dt.Rows(0)("Time Zone").ToString()
            Latitude = dt.Rows(0)("Latitude").ToString()
            Longitude = dt.Rows(0)("Longitude").ToString()
            Elevation = dt.Rows(0)("Elevation").ToString()
            MinTemperature = dt.Rows(0)("Min Temperature").ToString()
            MaxTemperature = dt.Rows(0)("Max Temperature").ToString()
            TotalHours = dt.Rows(0)("Total Hours").ToString()
        End If

        ' Bucket i is filled from the column labelled (i+1)*5-60, so "-55F Bin" loads index 0 and
        ' "120F Bin" loads index 35. Entries 36 to 40 keep their values.
        For i = 0 To 35
            privBucketLabels(i) = (i + 1) * 5 - 60
            Buckets(i) = dt.Rows(0)(Trim(Str(privBucketLabels(i)) & "F Bin")).ToString()
        Next
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Matches a row by city and country, and also by state when one is given. Only rows of Type
    ''' "Non Adiabatic" qualify.
    ''' </summary>
    Public Sub ReadDB_Inter(ByVal strCountry As String, Optional ByVal strState As String = "", Optional ByVal strCity As String = "")
        Dim i As Integer
        Dim dt As New DataTable
        Dim strType As String = "Non Adiabatic"
        Dim strSelect As String
        Dim msg As String
        If String.IsNullOrEmpty(strState) Then
            strSelect = "Select * from qryWeatherData Where City='" & Replace(strCity, "'", "''") & "' AND Country='" & Replace(strCountry, "'", "''") & "' AND Type='" & strType & "'"
        Else
            strSelect = "Select * from qryWeatherData Where City='" & Replace(strCity, "'", "''") & "' and State='" & Replace(strState, "'", "''") & "' AND Country='" & Replace(strCountry, "'", "''") & "' AND Type='" & strType & "'"
        End If
        dt = GetDatatable(ConnectionStringWeather, CommandType.Text, strSelect)
        If dt.Rows.Count > 0 Then
            ' The country value is put into WBAN, so callers reading WBAN after this get the
            ' country.
            WBAN = dt.Rows(0)("Country").ToString()
            City = dt.Rows(0)("City").ToString()
            State = dt.Rows(0)("State").ToString()
            TimeZone = dt.Rows(0)("Time Zone").ToString()
            Latitude = dt.Rows(0)("Latitude").ToString()
            Longitude = dt.Rows(0)("Longitude").ToString()
            Elevation = dt.Rows(0)("Elevation").ToString()
            MinTemperature = dt.Rows(0)("Min Temperature").ToString()
            MaxTemperature = dt.Rows(0)("Max Temperature").ToString()
            TotalHours = dt.Rows(0)("Total Hours").ToString()
        End If
        ' Uses the same one-step label shift as ReadDB, and fails the same way when no row
        ' matched.
        For i = 0 To 35
            privBucketLabels(i) = (i + 1) * 5 - 60
            Buckets(i) = dt.Rows(0)(Trim(Str(privBucketLabels(i)) & "F Bin")).ToString()
        Next
        dt = Nothing
    End Sub

    ''' <summary>
    ''' Returns the raw hour count for an index from 0 to 40; any other index raises an exception.
    ''' </summary>
    Public Function BucketData(ByVal index As Integer) As Integer
        BucketData = Buckets(index)
    End Function
    ''' <summary>
    ''' Overwrites a count directly. Later SetDB calls write whatever is stored here.
    ''' </summary>
    Public Sub SetBucketData(ByVal index As Integer, ByVal Count As Integer)
        Buckets(index) = Count
    End Sub
    ''' <summary>
    ''' A label is zero until SetDB or ReadDB fills that index.
    ''' </summary>
    Public Function BucketLabel(ByVal index As Integer) As Integer
        BucketLabel = privBucketLabels(index)
    End Function
    ''' <summary>
    ''' Lowercases the text, then capitalizes the first letter of each space-separated word. "NEW
    ''' YORK" becomes "New York". Repeated spaces leave empty words, so the spacing is kept.
    ''' </summary>
    Private Function EIPropCase(ByVal EIString)
        Dim EIx
        EIPropCase = ""
        Dim efa
        efa = Split(LCase(EIString), " ")
        For EIx = LBound(efa) To UBound(efa)
            EIPropCase = EIPropCase & " " & UCase(Left(efa(EIx), 1)) & Mid(efa(EIx), 2)
        Next EIx
        EIPropCase = Mid(EIPropCase, 2) ' eliminate the extra space at the beginning.
    End Function

End Class
''' <summary>
''' One hourly weather observation: date, hour, dry-bulb temperature in °F, relative humidity and
''' pressure in PSI.
''' </summary>
Public Class clsLineData
    Public Year As Integer
    Public Month As Integer
    Public Day As Integer
    Public Hour As Integer
    Public DryBulbTemperature As Single
    Public RelativeHumidity As Single
    Public AtmosphericPressure As Single

    ''' <summary>
    ''' Parses a fixed-column line using 1-based Mid positions. Val yields 0 for blank or
    ''' non-numeric text, so a bad field becomes 0 rather than an error.
    ''' </summary>
    Public Sub UploadString(ByRef DataString As String)
        ' Only two year digits are read, columns 2 to 3.
        Year = Val(Mid(DataString, 2, 2))
        Month = Val(Mid(DataString, 4, 2))
        Day = Val(Mid(DataString, 6, 2))
        Hour = Val(Mid(DataString, 8, 2))
        ' The dry-bulb temperature is coded in the AER file
        ' as degrees C * 10. The "+ 32" will convert from C to F.
        DryBulbTemperature = Math.Round(Val(Mid(DataString, 68, 4)) / 10 * 9 / 5 + 32, 1)
        RelativeHumidity = Val(Mid(DataString, 80, 3))
        ' The atmospheric pressure is coded in the AER file
        ' as KPa * 100. The "* 0.01450377" will convert it to PSI.
        AtmosphericPressure = Math.Round(Val(Mid(DataString, 85, 4)) * 0.01450377, 2)
    End Sub
End Class
