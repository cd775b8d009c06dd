' Builds a rating table as one delimited string, with pipe-separated rows and semicolon-separated
' fields, for every pairing of the evaporating temperatures in Te with the condensing temperatures
' in Tc. Unless FirstHalf is "L", a header section comes first, with one row per condensing
' temperature holding the column labels and a computed pressure. Each point is then rated by
' PerfVals_Vapor1_, PerfValsG_, PerfVals_CO2_ or PerfVals_, chosen from AppCode or the template
' prefix, and that method's pipe-delimited result is unpacked into the row. The class fields
' AppCode, blnIncDLT and blnFromRatingTable are shared with the rest of the class: AppCode may be
' filled here from UseTemplate and stays set after the call. FirstHalf "F" limits the points to
' the last five condensing temperatures, and "L" limits them to the rest with no header.
Imports System.Windows.Forms

Partial Public Class clsCalculations
#Region " PerfVals_CO2 Rating Table "
    ''' <summary>
    ''' Returns the header rows and the data rows, each ending in "|". Fields within a row are
    ''' separated by ";". Most parameters pass straight through to the rating method chosen for each
    ''' point. Te, Tc, FirstHalf, UseTemplate, refr, UseMetric, MidDewFlag and dblDischargePress
    ''' shape the table itself.
    ''' </summary>
    Public Function RatingTable_(ByVal Te As String, ByVal Tc As String, ByVal refr As String, ByVal RGSH As Double,
      ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String,
      ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double,
      ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String,
       ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String,
      ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String,
      ByVal EnvelopeRestrictionNotes As String, ByVal FirstHalf As String, ByVal UseMetric As Boolean, Optional ByVal CapUnits As String = "",
      Optional ByVal MFUnits As String = "", Optional ByVal SIT_c As String = "", Optional ByVal EconBaseRRNo As String = "",
      Optional ByVal CondSC As Double = 0.0#, Optional ByVal TD As Double = 0.0#, Optional ByVal ESH As Double = 0.0#, Optional ByVal cmbAutoSC As String = "",
      Optional ByVal chkEconomizer As Boolean = False, Optional ByVal UseTemplate As String = "", Optional ByVal RoundingMethod As Integer = 0,
      Optional ByVal Model As String = "", Optional ByVal IsTranscritical As Boolean = False, Optional ByVal dblDischargePress As Double = 1305) As String
        Dim a, b, c, d, e, f As String
        Dim StartPath As String
        Dim To_Random, Tc_Random As Double
        Dim PerfValsstr_Rand As String
        Dim i As Integer
        Dim Tcstr, Testr As String
        ' Index 0 is unused and parsed values go in 1 to 20, so a Te or Tc with more than 20
        ' values raises IndexOutOfRangeException.
        Dim TcArray(20), TeArray(20) As Double
        Dim TeTcCount As Integer
        Dim x As Integer
        Dim TcCount As Integer
        Dim To_actual, Tc_actual As Double
        Dim To_actualStr, Tc_actualStr As String
        Dim jlist_ As Integer
        Dim iChar, FieldNo As Integer
        Dim op As Integer
        Dim RowStr As String
        Dim Temp1(20) As Double
        ' Holds one row per point, from index 1, in columns 1 to 11. At most 20 by 20 points fit
        ' within its 500 rows.
        Dim newnumDataPt(500, 22) As String
        Dim tempP, tempbub, tempAvg As Double
        Dim MetricCode As Double
        Dim MetricTemp As Boolean
        Dim blnAt55Bubb As Boolean
        Dim tmpSingle As Single
        Dim blnTemp As Boolean

        ' These two hold the superheat pair handed to PerfVals_CO2_ for "tc" templates; they are
        ' set in the ConstSH branch below.
        Dim PreInc_Diff_Superheat As Double
        Dim PreDec_Diff_Superheat As Double

        StartPath = Application.StartupPath

        ' Te is read as "|v1|v2|...|". Text accumulates from one pipe to the next, and a value is
        ' stored, without its leading pipe, only when a closing pipe is reached. So "|-20|0|20|"
        ' gives TeArray(1..3) = -20, 0, 20. A last value with no closing pipe is dropped, and a
        ' string that does not start with a pipe loses the first character of its first value.
        i = 0
        Tcstr = ""
        TeTcCount = 0
        While i < Len(Te)
            i = i + 1
            If Mid(Te, i, 1) = "|" Then
                If Len(Tcstr) <> 0 Then
                    TeTcCount = TeTcCount + 1
                    TeArray(TeTcCount) = CDbl(Right(Tcstr, Len(Tcstr) - 1))
                    Tcstr = ""
                End If
            End If
            Tcstr = Tcstr & Mid(Te, i, 1)
        End While

        ' x keeps the number of evaporating temperatures for the point loop, because TeTcCount is
        ' reused as a counter from here on.
        x = TeTcCount

        ' Tc is parsed the same way into TcArray.
        i = 0
        Tcstr = ""
        TeTcCount = 0
        While i < Len(Tc)
            i = i + 1
            If Mid(Tc, i, 1) = "|" Then
                If Len(Tcstr) <> 0 Then
                    TeTcCount = TeTcCount + 1
                    TcArray(TeTcCount) = CDbl(Right(Tcstr, Len(Tcstr) - 1))
                    Tcstr = ""
                End If
            End If
            Tcstr = Tcstr & Mid(Tc, i, 1)
        End While

        TcCount = TeTcCount
        ' With FirstHalf "L" no header rows are built and RowStr is never set. VB treats it as
        ' empty when concatenated, so the result then starts directly with the first data row,
        ' without a leading pipe.
        If (FirstHalf = "L") Then
        Else
            ' AppCode is a class field, so a value left by an earlier call decides the labels
            ' here. When it is blank it is set below from the first two characters of UseTemplate.
            If AppCode Is Nothing Then AppCode = ""
            If AppCode.Trim <> "" Then
                ' The six header labels match in both branches except the last one, which is "L"
                ' for these application codes and "%" for any other.
                If AppCode = "LV" Or AppCode = "MV" Or AppCode = "HV" Or AppCode = "HG" _
                    Or AppCode = "MM" Or AppCode = "LM" Or AppCode = "HI" Or AppCode = "HE" _
                    Or AppCode = "AE" Then
                    a = "C "
                    b = "P "
                    c = "A "
                    d = "M "
                    e = "E "
                    f = "L "
                Else
                    a = "C "
                    b = "P "
                    c = "A "
                    d = "M "
                    e = "E "
                    f = "% "
                End If
            Else
                If Left(UseTemplate, 2) = "LV" Or Left(UseTemplate, 2) = "MV" Or Left(UseTemplate, 2) = "HV" Or Left(UseTemplate, 2) = "HG" _
                     Or Left(UseTemplate, 2) = "MM" Or Left(UseTemplate, 2) = "LM" Or Left(UseTemplate, 2) = "HI" Or Left(UseTemplate, 2) = "HE" _
                     Or Left(UseTemplate, 2) = "AE" Then
                    a = "C "
                    b = "P "
                    c = "A "
                    d = "M "
                    e = "E "
                    f = "L "
                Else
                    a = "C "
                    b = "P "
                    c = "A "
                    d = "M "
                    e = "E "
                    f = "% "
                End If
                ' Unlike in the point loop, UseTemplate is not trimmed here.
                AppCode = CStr(Left(UseTemplate, 2))
            End If

            ' blnIncDLT, a class field, replaces the last label with "D" whichever code applied.
            If blnIncDLT = True Then
                f = "D"
            End If

            ' This flag stays True until the end of the call and is cleared just before returning.
            blnFromRatingTable = True
            blnAt55Bubb = False
            RowStr = "|"
            ' For 407C with MidDewFlag "D", ConvMid_Dew is forced True while the header pressures
            ' are computed, so the plain dew pressure is used instead of the dew/bubble average.
            ' It is set False again after the header loop, and that False is what the per-point
            ' calls receive.
            If refr = "407C" Then
                If MidDewFlag = "D" Then
                    ConvMid_Dew = True
                End If
            End If

            MetricTemp = True
            ' Builds one header row per condensing temperature, from the last value parsed back to
            ' the first.
            For i = TcCount To 1 Step -1

                If UseMetric = True Then
                    ' The property calls take Fahrenheit, so metric input is converted first.
                    ' TcArray keeps the caller's units for the row text.
                    Tc_Random = objclsRefrigProps.Cnvrt(TcArray(i), "CtoF")
                Else
                    Tc_Random = TcArray(i)
                End If

                If refr <> "704A" Then
                    ' Example: a dew pressure of 200 and a bubble pressure of 190 give 195, which
                    ' the non-metric step below writes as "(180)".
                    If refr = "407C" And ConvMid_Dew = False Then
                        tempP = objclsRefrigProps.P_Dew(refr, Tc_Random)
                        tempbub = objclsRefrigProps.P_Bubble(refr, Tc_Random)
                        tempAvg = (tempP + tempbub) / 2
                        Tc_actual = tempAvg
                        To_actualStr = CStr(Tc_actual)
                    ElseIf refr = "744" And Left(UseTemplate, 2).ToLower = "tc" Then
                        If UseMetric = True Then
                            MetricTemp = True   'we have confirmed this is the metric
                            MetricCode = TcArray(i)
                            ' Metric codes 3 to 30 use the dew pressure converted to bar and
                            ' rounded to whole bar, and a few exact codes use fixed bar values.
                            ' These branches clear MetricTemp so the bar conversion below is not
                            ' applied on top.
                            If MetricCode >= 3 AndAlso MetricCode <= 30 Then
                                To_actualStr = Math.Round(objclsRefrigProps.P_Dew("744", objclsRefrigProps.Cnvrt(TcArray(i), "CtoF")), 0)
                                To_actualStr = objclsRefrigProps.Cnvrt(To_actualStr, "PSItoBAR")
                                To_actualStr = "(" & Math.Round(CDbl(To_actualStr) - 0.0#, 0) & ")"
                                MetricTemp = False  'we do not need to have normal "metric" translated pressures
                            ElseIf MetricCode = 31 Then
                                To_actualStr = "(" & 80 & ")"
                                MetricTemp = False  'we do not need to have normal "metric" translated pressures
                            ElseIf MetricCode = 36 Then
                                To_actualStr = "(" & 90 & ")"
                                MetricTemp = False  'we do not need to have normal "metric" translated pressures
                            ElseIf MetricCode = 38 Then
                                To_actualStr = "(" & 95 & ")"
                                MetricTemp = False  'we do not need to have normal "metric" translated pressures
                            ElseIf MetricCode = 40 Then
                                To_actualStr = "(" & 100 & ")"
                                MetricTemp = False  'we do not need to have normal "metric" translated pressures
                            ElseIf MetricCode = 44 Then
                                To_actualStr = "(" & 110 & ")"
                                MetricTemp = False  'we do not need to have normal "metric" translated pressures
                            ElseIf MetricCode >= 3 AndAlso MetricCode <= 7 Then
                                To_actualStr = 592 '85f
                            ElseIf MetricCode >= 9 AndAlso MetricCode <= 11 Then
                                To_actualStr = 653 '95f
                            ElseIf MetricCode >= 13 AndAlso MetricCode <= 16 Then
                                To_actualStr = 738 '105f
                            ElseIf MetricCode >= 18.8 AndAlso MetricCode <= 21.1 Then
                                To_actualStr = 831 '115f
                            ElseIf MetricCode >= 23.8 AndAlso MetricCode <= 26.1 Then
                                To_actualStr = 933 '125f
                            ElseIf MetricCode >= 28.8 AndAlso MetricCode <= 31.1 Then
                                To_actualStr = 1088 '145f
                            ElseIf MetricCode >= 33.8 AndAlso MetricCode <= 36.1 Then
                                To_actualStr = 1305 '165f
                            ElseIf MetricCode >= 38.8 AndAlso MetricCode <= 41.1 Then
                                To_actualStr = 1450 '180f
                            ElseIf MetricCode >= 43.3 AndAlso MetricCode <= 46.1 Then
                                To_actualStr = 1668
                            ElseIf MetricCode >= 48.8 AndAlso MetricCode <= 51.6 Then
                                To_actualStr = 1741
                            End If
                        Else
                            ' In Fahrenheit, each band of condensing temperature maps to one fixed
                            ' value; for example, 100 falls in 98 to 101 and gives 1378. A
                            ' temperature between bands, such as 45, changes nothing and keeps the
                            ' previous row's value.
                            Dim CondTemp As Double = Tc_Random
                            If CondTemp >= 38 AndAlso CondTemp <= 44 Then
                                To_actualStr = 592  '85F
                            ElseIf CondTemp >= 48 AndAlso CondTemp <= 52 Then
                                To_actualStr = 653 '95F
                            ElseIf CondTemp >= 56 AndAlso CondTemp <= 62 Then
                                To_actualStr = 738 '105F
                            ElseIf CondTemp >= 66 AndAlso CondTemp <= 70 Then
                                To_actualStr = 831 '115F
                            ElseIf CondTemp >= 75 AndAlso CondTemp <= 79 Then
                                To_actualStr = 933 '125F
                            ElseIf CondTemp >= 84 AndAlso CondTemp <= 88 Then
                                To_actualStr = 1088 '145F
                            ElseIf CondTemp >= 93 AndAlso CondTemp <= 97 Then
                                To_actualStr = 1305 '165F
                            ElseIf CondTemp >= 98 AndAlso CondTemp <= 101 Then
                                To_actualStr = 1378 '170F
                            ElseIf CondTemp >= 102 AndAlso CondTemp <= 106 Then
                                To_actualStr = 1450 '180F
                            ElseIf CondTemp >= 110 AndAlso CondTemp <= 115 Then
                                To_actualStr = 1668
                            ElseIf CondTemp >= 120 AndAlso CondTemp <= 125 Then
                                To_actualStr = 1741
                            End If
                        End If
                    Else
                        To_actualStr = objclsRefrigProps.P_Dew(refr, Tc_Random)
                    End If
                Else
                    To_actualStr = objclsRefrigProps.P_Dew(refr, Tc_Random)
                End If

                ' For non-metric output, 14.7 is subtracted and the result is rounded to a whole
                ' number, so 250 gives "(235)". For metric output the value is converted to bar
                ' and rounded to one decimal, unless a 744 branch above already produced the
                ' bracketed bar value.
                If UseMetric Then
                    If MetricTemp Then
                        To_actualStr = objclsRefrigProps.Cnvrt(To_actualStr, "PSItoBAR")
                        To_actualStr = "(" & Math.Round(CDbl(To_actualStr) - 0.0#, 1) & ")"
                    End If
                Else
                    To_actualStr = "(" & Math.Round((CDbl(To_actualStr) - 14.7), 0) & ")"
                End If
                ' 704A rows carry a single blank in place of the pressure.
                If refr = "704A" Then
                    To_actualStr = " "
                End If

                ' Header rows put -500 in the first field, where data rows put an evaporating
                ' temperature. Then come the condensing temperature, the six labels, False
                ' (blnAt55Bubb is False here), a blank column and the pressure, which makes eleven
                ' fields as in data rows.
                RowStr = RowStr & "-500;" & CStr(TcArray(i)) & ";" & a & ";" & b & ";" & c _
                    & ";" & d & ";" & e & ";" & f & ";" & CStr(blnAt55Bubb) & "; ;" & To_actualStr & "|"

            Next i

            If refr = "407C" Then
                If MidDewFlag = "D" Then
                    ConvMid_Dew = False
                End If
            End If
        End If

        ' FirstHalf "F" keeps only the last five parsed condensing temperatures, in their original
        ' order, in TcArray(1..5). With eight values t1..t8, Temp1 holds them reversed and TcArray
        ' ends as t4..t8. With fewer than five values, zero entries of Temp1 are brought in. The
        ' header above still covered every value.
        If FirstHalf = "F" Then
            TeTcCount = TcCount + 1
            For i = 1 To TcCount
                TeTcCount = TeTcCount - 1
                Temp1(i) = TcArray(TeTcCount)
            Next
            TeTcCount = 0
            For i = 5 To 1 Step -1
                TeTcCount = TeTcCount + 1
                TcArray(TeTcCount) = Temp1(i)
            Next
            TcCount = 5
        ElseIf FirstHalf = "L" Then
            TcCount = TcCount - 5
        End If

        jlist_ = 0
        ' Points run from the highest Tc index down and, for each Tc, through every Te in parsed
        ' order. jlist_ numbers the points from 1.
        For TeTcCount = TcCount To 1 Step -1
            For i = 1 To x
                To_Random = TeArray(i)
                Tc_Random = TcArray(TeTcCount)
                ' A blank AppCode is filled from the trimmed template prefix and stays set for
                ' later points and later calls.
                If AppCode.Trim <> "" Then  'use passed in appcodes
                    If AppCode = "LV" Or AppCode = "MV" Or AppCode = "HV" Or AppCode = "HG" _
                        Or AppCode = "MM" Or AppCode = "LM" Or AppCode = "HI" Or AppCode = "HE" _
                        Or AppCode = "AE" Then   'use for all of those applications
                    End If
                Else
                    AppCode = Left(UseTemplate.Trim, 2)

                End If
                ' HG is not in this list, so an HG point goes on to the template checks below.
                If AppCode = "LV" Or AppCode = "MV" Or AppCode = "HV" Or AppCode = "MM" _
                    Or AppCode = "LM" Or AppCode = "HI" Or AppCode = "HE" Or AppCode = "AE" Then
                    PerfValsstr_Rand = PerfVals_Vapor1_(To_Random, Tc_Random, refr, RGSH, SC, Defaults, ConvMid_Dew,
                                                       MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH,
                                                       cc, ww, aa, mm, SIT_c,
                                                       TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString,
                                                       CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, 0.0, CapUnits, MFUnits, RoundingMethod, Model, "")

                    ' The result is unpacked like Te. Field 0 is the status code op, fields 1 to 6
                    ' overwrite the labels a to f, and fields 7 and 8 are the pressures, parsed as
                    ' numbers. Any field the result does not contain keeps its value from the
                    ' previous point or the header.
                    iChar = 0
                    Tcstr = ""
                    FieldNo = -1
                    While iChar < Len(PerfValsstr_Rand)
                        iChar = iChar + 1
                        If Mid(PerfValsstr_Rand, iChar, 1) = "|" Then
                            If Len(Tcstr) <> 0 Then
                                FieldNo = FieldNo + 1
                                Testr = Right(Tcstr, Len(Tcstr) - 1)
                                If FieldNo = 0 Then
                                    op = CInt(Testr)
                                    ' op 0 stops reading the fields. The row is then written with
                                    ' blank value columns and blank pressures.
                                    If op = 0 Then
                                        GoTo ElementBottom
                                    End If
                                End If
                                If FieldNo = 1 Then a = Testr
                                If FieldNo = 2 Then b = Testr
                                If FieldNo = 3 Then c = Testr
                                If FieldNo = 4 Then d = Testr
                                If FieldNo = 5 Then e = Testr
                                If FieldNo = 6 Then f = Testr
                                If FieldNo = 7 Then To_actual = CDbl(Testr)
                                If FieldNo = 8 Then Tc_actual = CDbl(Testr)

                                Tcstr = ""
                            End If
                        End If
                        Tcstr = Tcstr & Mid(PerfValsstr_Rand, iChar, 1)
                    End While
                Else
                    ' This branch is chosen by the template prefix, not by AppCode.
                    If Left(UseTemplate, 2) = "HG" Then
                        PerfValsstr_Rand = PerfValsG_(To_Random, Tc_Random, refr, RGSH, SC, Defaults, ConvMid_Dew,
                                                      MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH,
                                                      cc, ww, aa, mm,
                                                      TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString,
                                                      EnvelopeRestrictionNotes, UseMetric, 0.0, CapUnits, MFUnits, RoundingMethod)

                    ElseIf Left(UseTemplate, 2).ToLower = "tc" Then
                        'If "Y" Then Increasing VI SC and RGSH
                        'If "N" Then Decreasing VI SC and RGSH

                        If ConstSH = "Y" Or ConstSH = "Yes" Or ConstSH = "yes" Then
                            ' With ConstSH yes, the decreasing value is RGSH and the increasing
                            ' one is RGSH plus the evaporating temperature. Otherwise the
                            ' increasing value is RGSH and the decreasing one is RGSH minus it.
                            ' With RGSH 20 and Te -10, yes gives 20 and 10, and otherwise gives
                            ' increasing 20 and decreasing 30.
                            PreDec_Diff_Superheat = RGSH
                            PreInc_Diff_Superheat = RGSH + To_Random           'Increasing VI SC and RGSH
                        Else
                            PreInc_Diff_Superheat = RGSH
                            PreDec_Diff_Superheat = RGSH - To_Random            'Decreasing VI SC and RGSH
                        End If
                        ' Defaults "RG" forces the second pair, whatever ConstSH says.
                        If Defaults = "RG" Then
                            PreInc_Diff_Superheat = RGSH
                            PreDec_Diff_Superheat = RGSH - To_Random
                        End If
                        ' The discharge pressure passed in by the caller is used for every point.
                        PerfValsstr_Rand = PerfVals_CO2_(TestedVolts, Freq, UseVoltCode, Phase, ProdType, RG_File, SH_File, ConstSH, To_Random, Tc_Random, PreDec_Diff_Superheat, PreInc_Diff_Superheat, SC, ww, aa, mm, PreDec_Diff_Superheat, EnvString, RestrictEnvString, IsTranscritical, dblDischargePress, UseMetric, CapUnits, MFUnits, True, True)
                    Else
                        ' The D_Correction swap applies only to this PerfVals_ call. ProdType is
                        ' restored right after, so later points start again from the caller's
                        ' value.
                        Dim localproTp As String = ProdType
                        If UseTemplate.StartsWith("L") And ProdType = "D" Then
                            ProdType = "D_Correction"
                        End If
                        PerfValsstr_Rand = PerfVals_(To_Random, Tc_Random, refr, RGSH, SC, Defaults,
                          ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH,
                          cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString,
                          RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, 0.0, CapUnits, MFUnits,
                          RoundingMethod, UseTemplate)
                        ProdType = localproTp
                    End If

                    ' The result is unpacked the same way as in the vapor branch.
                    iChar = 0
                    Tcstr = ""
                    FieldNo = -1
                    While iChar < Len(PerfValsstr_Rand)
                        iChar = iChar + 1
                        If Mid(PerfValsstr_Rand, iChar, 1) = "|" Then
                            If Len(Tcstr) <> 0 Then
                                FieldNo = FieldNo + 1
                                Testr = Right(Tcstr, Len(Tcstr) - 1)
                                If FieldNo = 0 Then
                                    op = CInt(Testr)
                                    If op = 0 Then
                                        GoTo ElementBottom
                                    End If
                                End If
                                If FieldNo = 1 Then a = Testr
                                If FieldNo = 2 Then b = Testr
                                If FieldNo = 3 Then c = Testr
                                If FieldNo = 4 Then d = Testr
                                If FieldNo = 5 Then e = Testr
                                If FieldNo = 6 Then f = Testr
                                If FieldNo = 7 Then To_actual = CDbl(Testr)
                                If FieldNo = 8 Then Tc_actual = CDbl(Testr)
                                If FieldNo = 9 Then
                                End If

                                Tcstr = ""
                            End If
                        End If
                        Tcstr = Tcstr & Mid(PerfValsstr_Rand, iChar, 1)
                    End While
                End If

' Control reaches this label after unpacking, or directly when op is 0. In the op 0 case the
' fields after the status keep their earlier values, which is why op 0 rows blank the pressures
' below.
ElementBottom:

                jlist_ = jlist_ + 1
                ' op 3 sets the flag that is written in column 9 of this row.
                If op = 3 Then
                    blnAt55Bubb = True
                Else
                    blnAt55Bubb = False
                End If
                ' op 2 writes the temperatures with blank value columns but keeps the parsed
                ' pressures, for example "(180)". op 0 blanks the pressures as well.
                If op = 2 Or op = 0 Then
                    newnumDataPt(jlist_, 1) = CStr(TeArray(i))
                    newnumDataPt(jlist_, 2) = CStr(TcArray(TeTcCount))
                    newnumDataPt(jlist_, 3) = " "
                    newnumDataPt(jlist_, 4) = " "
                    newnumDataPt(jlist_, 5) = " "
                    newnumDataPt(jlist_, 6) = " "
                    newnumDataPt(jlist_, 7) = " "
                    newnumDataPt(jlist_, 8) = " "
                    newnumDataPt(jlist_, 9) = "False"
                    newnumDataPt(jlist_, 10) = "(" & To_actual & ")"
                    newnumDataPt(jlist_, 11) = "(" & Tc_actual & ")"
                    If op = 0 Then
                        newnumDataPt(jlist_, 10) = " "
                        newnumDataPt(jlist_, 11) = " "
                    End If

                Else
                    ' Any other op writes the unpacked labels and values, and op 3 marks column 9
                    ' True.
                    newnumDataPt(jlist_, 1) = CStr(TeArray(i))
                    newnumDataPt(jlist_, 2) = CStr(TcArray(TeTcCount))
                    newnumDataPt(jlist_, 3) = a
                    newnumDataPt(jlist_, 4) = b
                    newnumDataPt(jlist_, 5) = c
                    newnumDataPt(jlist_, 6) = d
                    newnumDataPt(jlist_, 7) = e
                    newnumDataPt(jlist_, 8) = f
                    newnumDataPt(jlist_, 9) = CStr(blnAt55Bubb)
                    newnumDataPt(jlist_, 10) = "(" & To_actual & ")"
                    newnumDataPt(jlist_, 11) = "(" & Tc_actual & ")"

                End If

                ' 704A rows get blank pressure columns whatever op was.
                If refr = "704A" Then
                    newnumDataPt(jlist_, 10) = " "
                    newnumDataPt(jlist_, 11) = "  "
                End If

            Next
        Next

        ' Rows are appended in the order they were rated, each as eleven semicolon-separated
        ' fields ending in a pipe.
        For i = 1 To jlist_
            RowStr = RowStr & newnumDataPt(i, 1) & ";" & newnumDataPt(i, 2) & ";" _
                & newnumDataPt(i, 3) & ";" & newnumDataPt(i, 4) & ";" & newnumDataPt(i, 5) _
                & ";" & newnumDataPt(i, 6) & ";" & newnumDataPt(i, 7) & ";" & newnumDataPt(i, 8) _
                & ";" & newnumDataPt(i, 9) & ";" & newnumDataPt(i, 10) & ";" & newnumDataPt(i, 11) & "|"
        Next

        ' The flag is cleared before returning, so code reading it after the call no longer sees a
        ' rating-table run.
        blnFromRatingTable = False
        Return RowStr

    End Function
#End Region
End Class
