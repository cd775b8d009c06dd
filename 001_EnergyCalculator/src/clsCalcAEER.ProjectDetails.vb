' Loads a saved project from a line-oriented text file into a new clsProjectDetails and, only if
' every line parses, publishes it as clsCommonUtility.ObjProjectInfo. Reading is strictly
' sequential: for each section the reader skips forward to the first line containing the section
' title, then consumes a fixed run of "label: value" lines, keeping the trimmed text after the
' first colon and never checking the label. Position alone decides which property a value lands
' in, so adding, removing or reordering a line in the file or in this method shifts every later
' value. Compressor lines hold comma-separated lists that become string arrays, and the two
' analysis-period dates are reordered to suit the current UI culture's short date pattern. Any
' exception is logged and swallowed, and the reader is closed whether or not parsing succeeds.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Globalization

Imports EnergyCalculator.EnergyCalculatorDAL
Imports ProjectInfo
Imports CommonUtility

Imports ErrorManager.clsErrorHandler
Partial Public Class clsCalcAEER

    ''' <summary>
    ''' objProjectDetails is replaced before the Try block, so a failed load still leaves this
    ''' instance holding a new, partly filled object, while the shared ObjProjectInfo keeps whatever
    ''' it held before. Callers receive no exception; a failed parse shows only as ObjProjectInfo
    ''' not being reassigned and as an entry passed to LogError.
    ''' </summary>
    Public Sub InitializeProjectDetails(ByVal filePath As String)
        objProjectDetails = New clsProjectDetails
        ' Declared outside the Try so the Finally block can reach it; it stays Nothing if the
        ' StreamReader constructor throws, for example on a missing file.
        Dim stream As StreamReader = Nothing
        Dim strLine As String
        Dim strValues() As String
        ' Reused as the scratch holder for the value part of every comma-separated compressor line
        ' before that value is split into an array.
        Dim strApplicationCode As String = ""
        strLine = String.Empty
        Try
            ' The True argument lets the reader choose its encoding from a byte order mark, so
            ' files saved as UTF-8 or UTF-16 with a BOM decode correctly.
            stream = New StreamReader(filePath, True)
            strLine = stream.ReadLine()
            ' Skips any preamble up to the first line containing the section title. ReadLine
            ' returns Nothing at end of file, so a missing title makes Contains throw a
            ' NullReferenceException that the Catch logs; every later title search behaves the
            ' same way.
            While Not strLine.Contains("Project Information")
                strLine = stream.ReadLine()
            End While

            ' From here each field is exactly one line in fixed order; the first line after the
            ' title supplies the engineering unit, stored on the compressor data rather than on
            ' the project information.
            strLine = stream.ReadLine()
            ' Splitting on ':' and taking GetValue(1) keeps only the text between the first and
            ' second colon, then Trim removes padding, so "Name : X " gives "X" and "Label: 08:30"
            ' gives "08". A line without any colon makes GetValue(1) throw
            ' IndexOutOfRangeException and aborts the whole load.
            objProjectDetails.CompressorData.EngineeringUnit = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.ProjectInformation.Name = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.ProjectInformation.Application = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.ProjectInformation.Description = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' The saved date line is read only to keep the position; ProjectDate is set to today's
            ' date with the time part cleared, never to the text in the file.
            objProjectDetails.Project.ProjectInformation.ProjectDate = Now.Date

            strLine = stream.ReadLine()
            ' Quote, order and revision form an optional block: a blank line here means the block
            ' is absent and the three properties keep their initial values. In VB a Nothing string
            ' compares equal to "", so end of file takes the same path and then fails in the next
            ' title search.
            If strLine <> "" Then
                objProjectDetails.Project.ProjectInformation.QuoteNo = strLine.Split(":").GetValue(1).ToString.Trim
                strLine = stream.ReadLine()
                objProjectDetails.Project.ProjectInformation.OrderNo = strLine.Split(":").GetValue(1).ToString.Trim

                strLine = stream.ReadLine()
                objProjectDetails.Project.ProjectInformation.Revision = strLine.Split(":").GetValue(1).ToString.Trim
            End If

            ' Scanning resumes after the optional block or after the blank line, and any extra
            ' lines before the customer title are skipped by the search.
            strLine = stream.ReadLine()
            While Not strLine.Contains("Customer Information")
                strLine = stream.ReadLine()
            End While

            ' Twelve customer lines follow in a fixed order with no skipped lines between them,
            ' each stored as the raw trimmed text.
            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Company = strLine.Split(":").GetValue(1).ToString.Trim


            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.AddressLine1 = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.AddressLine2 = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.City = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.State = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Country = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.PostalCode = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Phone = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Mobile = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Fax = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Email = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Project.CustomerInformation.Contact = strLine.Split(":").GetValue(1).ToString.Trim

            ' The design-system title search starts after the contact line, so it also tolerates
            ' extra lines between the two sections.
            strLine = stream.ReadLine()
            While Not strLine.Contains("Design System")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' The flag-like values are assigned as read; if a target property is not a String, VB
            ' converts the text on assignment, and text it cannot convert throws and ends the
            ' load.
            objProjectDetails.Design.Conditions.DesignSystem.IsFixed = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.DesignSystem.IsVariable = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.DesignSystem.IsSimple = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.DesignSystem.IsAdvanced = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.DesignSystem.Advanced_LT_MT = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' DesignLoad is read here, while the separate DesignLoadEvap value comes later, after
            ' the condensing temperature.
            objProjectDetails.Design.Conditions.DesignSystem.DesignLoad = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.DesignSystem.IsMidPoint = strLine.Split(":").GetValue(1).ToString.Trim

            ' Each doubled ReadLine discards one line whose content is never inspected, so that
            ' line must be present even when blank; these pairs are part of the fixed layout, and
            ' dropping one shifts every later field by a line.
            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.RefrigerantDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.MidPointBasis = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            ' The mid-point evaporating and condensing temperatures are read as a pair, then one
            ' skipped line separates them from the regular pair below.
            objProjectDetails.Design.Conditions.EvapTempMid = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.CondTempMid = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.EvapTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.CondTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' This value is stored under DesignSystem even though it sits among the Conditions
            ' lines, immediately after CondTemp in the file.
            objProjectDetails.Design.Conditions.DesignSystem.DesignLoadEvap = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.EvapSuperheatDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.SubcoolingDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.ReturnGasTempDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            ' The rated and user-specified flags are each preceded by a discarded line, as are the
            ' compressor and evaporator flags that follow.
            objProjectDetails.Design.Conditions.IsRatedDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.IsUserSpecifiedDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.IsCompressor = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.IsEvaporator = strLine.Split(":").GetValue(1).ToString.Trim

            ' No line is skipped between the evaporator flag and the two minimum condensing
            ' temperatures, and condenser subcooling follows directly after them.
            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.MinCondTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.MinCondTempMid = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.CondSubcoolingDesign = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            ' One discarded line precedes the transcritical flag; the discharge pressure then
            ' follows directly.
            objProjectDetails.Design.Conditions.IsTranscritical = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.DischargePressure = strLine.Split(":").GetValue(1).ToString.Trim

            ' Contains is case-sensitive and matches any line holding the text, so this search
            ' stops at the first line after DischargePressure that contains "Subcooling".
            strLine = stream.ReadLine()
            While Not strLine.Contains("Subcooling")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' Required flag, mechanical temperature and natural temperature are three consecutive
            ' lines.
            objProjectDetails.Design.Subcooling.IsRequired = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Subcooling.MechanicalTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Subcooling.NaturalTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' Any lines between the subcooling values and the energy rate title are skipped.
            While Not strLine.Contains("Energy Rate")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' Only one line is read for the energy rate section before the next title search.
            objProjectDetails.Design.EnergyRate.EnergyRate = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            While Not strLine.Contains("Heat Sink")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' Variable heat sink, constant heat sink and circulating fluid temperature are three
            ' consecutive lines, stored as read.
            objProjectDetails.Design.HeatSink.VariableHeatSink = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.HeatSink.ConstantHeatSink = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.HeatSink.CirculatingFluidTemp = strLine.Split(":").GetValue(1).ToString.Trim

            ' The ambient temperature conversion depends on the global unit setting: under SI the
            ' text goes through CType to Integer, which parses with the current culture and rounds
            ' half to even, so "22.5" becomes 22 and "23.5" becomes 24; otherwise it goes to
            ' Double and keeps its decimals. Non-numeric text throws InvalidCastException and ends
            ' the load.
            If clsCommonUtility.Unit = EnumUnit.SI Then
                strLine = stream.ReadLine()
                objProjectDetails.Design.HeatSink.CondenserAmbientTemp = CType(strLine.Split(":").GetValue(1).ToString.Trim, Integer)
            Else
                strLine = stream.ReadLine()
                objProjectDetails.Design.HeatSink.CondenserAmbientTemp = CType(strLine.Split(":").GetValue(1).ToString.Trim, Double)
            End If

            strLine = stream.ReadLine()
            ' Any lines between the heat sink values and the fans title are skipped.
            While Not strLine.Contains("Fans")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' The evaporator and condenser fan values are converted to Integer with the same
            ' half-to-even rounding, while the include and exclude lines beside each are assigned
            ' as read.
            objProjectDetails.Design.Fans.Evaparator = CType(strLine.Split(":").GetValue(1).ToString.Trim, Integer)

            strLine = stream.ReadLine()
            objProjectDetails.Design.Fans.EvapratorInclude = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Fans.EvaparatorExclude = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Fans.CondenserTemp = CType(strLine.Split(":").GetValue(1).ToString.Trim, Integer)

            strLine = stream.ReadLine()
            objProjectDetails.Design.Fans.CondenserInclude = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Fans.CondenserExclude = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' Any lines between the fan values and the weather city title are skipped.
            While Not strLine.Contains("Weather City")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' Country, state, city, longitude, latitude and the minimum and maximum temperatures
            ' are seven consecutive lines, stored as the trimmed text.
            objProjectDetails.Weather.WeatherCity.Country = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.WeatherCity.State = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.WeatherCity.City = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.WeatherCity.Longitude = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.WeatherCity.Latitude = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.WeatherCity.MinTemperature = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.WeatherCity.MaxTemperature = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' Any lines between the weather city values and the analysis period title are skipped.
            While Not strLine.Contains("Analysis Period")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' Full-year flag and partial-year value come first, followed by the start and end date
            ' lines.
            objProjectDetails.Weather.AnalysisPeriod.IsFullYear = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.AnalysisPeriod.PartialYear = strLine.Split(":").GetValue(1).ToString.Trim

            ' The start date value is split on '-' into three parts whose middle part is passed to
            ' GetIntMonthFromName to obtain a month number. A value with fewer than three parts
            ' throws IndexOutOfRangeException.
            strLine = stream.ReadLine()
            strLine = strLine.Split(":").GetValue(1).ToString.Trim
            strValues = strLine.Split("-")
            ' The current UI culture is used, not the current culture, so the argument order below
            ' follows the display language settings.
            Dim dtfi As DateTimeFormatInfo = CultureInfo.CurrentUICulture.DateTimeFormat
            Dim RegionDateFormat As String = dtfi.ShortDatePattern()
            ' Only the first character of the short date pattern is kept, and it is lowercased in
            ' each comparison: "M/d/yyyy" gives "m", "dd.MM.yyyy" gives "d", "yyyy-MM-dd" gives
            ' "y". RegionDateFormat and dtfi are reused for the end date, so the start date must
            ' be parsed first.
            RegionDateFormat = Mid(RegionDateFormat, 1, 1)
            ' For a month-first culture, parts P0-Mon-P2 are passed as (month number, P0, P2),
            ' moving the month to the front.
            If RegionDateFormat.ToLower() = "m" Then
                objProjectDetails.Weather.AnalysisPeriod.StartDate = GetDateInfo(UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(0), strValues(2))
            ElseIf RegionDateFormat.ToLower() = "d" Then
                ' For a day-first culture, the parts keep their file order as (P0, month number,
                ' P2).
                objProjectDetails.Weather.AnalysisPeriod.StartDate = GetDateInfo(strValues(0), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(2))
            ElseIf RegionDateFormat.ToLower() = "y" Then
                ' For a year-first culture, the outer parts are swapped and passed as (P2, month
                ' number, P0); the "a" branch below uses the same order.
                objProjectDetails.Weather.AnalysisPeriod.StartDate = GetDateInfo(strValues(2), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(0))
            ElseIf RegionDateFormat.ToLower() = "a" Then
                objProjectDetails.Weather.AnalysisPeriod.StartDate = GetDateInfo(strValues(2), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(0))
            ElseIf (Mid(dtfi.ShortDatePattern(), 1, 3).ToLower() = "m" And Mid(dtfi.ShortDatePattern(), 1, 5).ToLower() = "a") Or (Mid(dtfi.ShortDatePattern(), 1, 3).ToLower() = "m" And Mid(dtfi.ShortDatePattern(), 1, 6).ToLower() = "a") Then
                objProjectDetails.Weather.AnalysisPeriod.EndDate = GetDateInfo(strValues(0), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(2))
            End If

            ' The end date line is split exactly like the start date, and its argument order is
            ' chosen from the same RegionDateFormat.
            strLine = stream.ReadLine()
            strLine = strLine.Split(":").GetValue(1).ToString.Trim
            strValues = strLine.Split("-")
            ' When no branch matches the leading character, this block does not assign EndDate.
            If RegionDateFormat.ToLower() = "m" Then
                objProjectDetails.Weather.AnalysisPeriod.EndDate = GetDateInfo(UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(0), strValues(2))
            ElseIf RegionDateFormat.ToLower() = "d" Then
                objProjectDetails.Weather.AnalysisPeriod.EndDate = GetDateInfo(strValues(0), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(2))
            ElseIf RegionDateFormat.ToLower() = "y" Then
                objProjectDetails.Weather.AnalysisPeriod.EndDate = GetDateInfo(strValues(2), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(0))
            ElseIf RegionDateFormat.ToLower() = "a" Then
                objProjectDetails.Weather.AnalysisPeriod.EndDate = GetDateInfo(strValues(2), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(0))
            ElseIf (Mid(dtfi.ShortDatePattern(), 1, 3).ToLower() = "m" And Mid(dtfi.ShortDatePattern(), 1, 5).ToLower() = "a") Or (Mid(dtfi.ShortDatePattern(), 1, 3).ToLower() = "m" And Mid(dtfi.ShortDatePattern(), 1, 6).ToLower() = "a") Then
                objProjectDetails.Weather.AnalysisPeriod.EndDate = GetDateInfo(strValues(0), UIHelper.Common.GetIntMonthFromName(strValues(1)), strValues(2))
            End If

            strLine = stream.ReadLine()
            ' Any lines between the end date and the time frame title are skipped.
            While Not strLine.Contains("Time Frame")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' 24-hour flag, user-defined flag, start time and end time are four consecutive lines;
            ' the times are kept as text, cut at any colon inside them.
            objProjectDetails.Weather.TimeFrame.Is24HrDay = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.TimeFrame.IsUserDefined = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.TimeFrame.StartTime = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Weather.TimeFrame.EndTime = strLine.Split(":").GetValue(1).ToString.Trim

            ' The VI compressor lines follow the end time after one discarded line, with no title
            ' search, so they rely on the exact line count of the time frame section.
            strLine = stream.ReadLine()
            strLine = stream.ReadLine()
            objProjectDetails.Design.VICompressors.YesVI = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.VICompressors.NoVI = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.VICompressors.Settings = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.VICompressors.LiquidTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' Temperature range and compressor manufacturer are also read by position, straight
            ' after the VI lines, and stored under Design.Conditions.
            objProjectDetails.Design.Conditions.ProjectTempRange = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.Design.Conditions.CompressorManufacture = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' Because Contains is used, this search stops at the first line containing "Compressor
            ' Data"; the mechanical section title also contains that text, so the plain compressor
            ' section must come first in the file.
            While Not strLine.Contains("Compressor Data")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' Description and code are single values; list-valued lines start with the family line
            ' below.
            objProjectDetails.CompressorData.ApplicationDesc = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData.ApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' VB Split on ',' keeps empty entries and does not trim, so "A, B" gives {"A", " B"}
            ' and an empty value gives a one-element array holding an empty string. Each list
            ' below is split independently, and their lengths are not compared here.
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.Family = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.ProductType = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            ' Availability, voltage, phase, frequency and modulation are single values rather than
            ' lists, assigned as read.
            objProjectDetails.CompressorData.Avialability = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData.Voltage = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData.Phase = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData.Frequency = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData.Modulation = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            ' Model names and quantities are lists split the same way as the family and product
            ' type.
            objProjectDetails.CompressorData.ModelName = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.Qty = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            ' Capacity, EER and the lines that follow are comma-separated lists as well, kept as
            ' string arrays without any numeric conversion here.
            objProjectDetails.CompressorData.CompressorCapacity = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.CompressorEER = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.EvaporatorCapacity = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.EvaporatorEER = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.NoOfUnloaders = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.RatingRefNo = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.Current = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.MassFlowRate = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.LRA = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.RLA = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            ' The AEER values are kept as the text entries of the file, one array element per
            ' comma-separated entry.
            objProjectDetails.CompressorData.AEER = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.TotalDesignLoad = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.SatInjectionTemp = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.InjectionPressure = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.CompressorPower = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.LiquidTemp = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.InjectionFlowRate = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.EconomizerLoad = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.IsentropicEfficiency = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.HorsePower = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.Modulated = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.CondHeatRejection = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            objProjectDetails.CompressorData.SubcoolingCapacity = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            strApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim
            ' The oil cooler list is the last line of this section that is read by position.
            objProjectDetails.CompressorData.Oilcooler = Split(strApplicationCode, ",")

            strLine = stream.ReadLine()
            ' Any lines between the oil cooler list and the mechanical section title are skipped
            ' by this search.
            While Not strLine.Contains("Compressor Data Mechanical")
                strLine = stream.ReadLine()
            End While

            strLine = stream.ReadLine()
            ' The mechanical section repeats many labels of the first compressor section, but
            ' every value, including model name and quantity, is stored as a single trimmed string
            ' with no comma splitting.
            objProjectDetails.CompressorData_Mech.ApplicationDesc = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.ApplicationCode = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' The temperature range line sits here in this section, between the application code
            ' and the product type, unlike the first section.
            objProjectDetails.CompressorData_Mech.TempRange = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.ProductType = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Avialability = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Voltage = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Phase = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Frequency = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Modulation = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.ModelName = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Qty = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.CompressorCapacity = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.CompressorEER = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.EvaporatorCapacity = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.EvaporatorEER = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.NoOfUnloaders = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.RatingRefNo = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Current = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.MassFlowRate = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.LRA = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.RLA = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' AEER here is one string, not an array, even when the line holds several
            ' comma-separated entries.
            objProjectDetails.CompressorData_Mech.AEER = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.TotalDesignLoad = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.SatInjectionTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.InjectionPressure = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.CompressorPower = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.LiquidTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.InjectionFlowRate = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.EconomizerLoad = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.IsentropicEfficiency = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.HorsePower = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Modulated = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.CondHeatRejection = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' Refrigerant and the lines through TEvap have no counterpart among the lines read for
            ' the first compressor section.
            objProjectDetails.CompressorData_Mech.Refrigerant = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.RGOrSH = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.Subcooling = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.MinCondTemp = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.ApplicationDescGrid = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.ModelType = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.CompressorFamily = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.TEvap = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            objProjectDetails.CompressorData_Mech.SubcoolingCapacity = strLine.Split(":").GetValue(1).ToString.Trim

            strLine = stream.ReadLine()
            ' The oil cooler value is the last line read; anything after it in the file is
            ' ignored.
            objProjectDetails.CompressorData_Mech.OilCooler = strLine.Split(":").GetValue(1).ToString.Trim

            ' The shared reference is set only after every line has parsed, so a failed call
            ' leaves the previously published project in place.
            clsCommonUtility.ObjProjectInfo = objProjectDetails
        Catch ex As Exception
            ' Every exception type ends here, is passed to LogError and is not rethrown, so the
            ' method returns normally even when the file is missing or malformed.
            LogError(ex)
        Finally
            ' Runs on success and failure alike, releasing the file handle so the project file can
            ' be reopened or overwritten afterwards.
            If stream IsNot Nothing Then
                stream.Close()
                stream.Dispose()
            End If
        End Try
    End Sub

End Class
