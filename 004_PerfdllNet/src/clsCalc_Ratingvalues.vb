Imports System.Math

''' <summary>
''' Evaluates a two-variable cubic over EvapTemp and CondTemp, or takes TestValue instead, and for
''' EER divides it by a second cubic. It then rounds the result either to a step chosen from its
''' size or to a fixed number of decimals, according to RunTest and RoundingMethod.
''' FNC_CalulateRatingValue stores the unrounded figure and calls FNC_RoundRatingValue, which calls
''' SUB_INIT_RoundingPosition and, through it, SUB_Nearest. These pass intermediate values through
''' shared private fields rather than arguments, so they depend on that call order.
''' DetermineAmpFactor and DetermineVoltageValue are independent lookups that read none of this
''' state.
''' </summary>
Public Class clsCalc_Ratingvalues

    ''' <summary>
    ''' Members start at 1. An unset RunTest is 0, which matches no member, and rounding then
    ''' returns 0 for any value.
    ''' </summary>
    Enum RunTestConstants
        Capacity = 1
        ''' <summary>
        ''' EER is the only member that makes the calculation divide by the PW polynomial; together
        ''' with Amps it is rounded to decimals rather than to a whole-number step.
        ''' </summary>
        EER = 2
        Watts = 3
        Amps = 4
        MassFlow = 5
    End Enum
    ''' <summary>
    ''' Coefficients of the main polynomial, one per term in the order given in the
    ''' FNC_CalulateRatingValue summary. Each starts at 0, so a coefficient that is never set drops
    ''' its term.
    ''' </summary>
    Private mvarRT0 As Double
    Private mvarRT1 As Double
    Private mvarRT2 As Double
    Private mvarRT3 As Double
    Private mvarRT4 As Double
    Private mvarRT5 As Double
    Private mvarRT6 As Double
    Private mvarRT7 As Double
    Private mvarRT8 As Double
    Private mvarRT9 As Double
    ''' <summary>
    ''' Coefficients of the divisor polynomial, with the same term order as RT0 to RT9. They are
    ''' read only when RunTest is EER; for every other RunTest their values have no effect.
    ''' </summary>
    Private mvarPW0 As Double
    Private mvarPW1 As Double
    Private mvarPW2 As Double
    Private mvarPW3 As Double
    Private mvarPW4 As Double
    Private mvarPW5 As Double
    Private mvarPW6 As Double
    Private mvarPW7 As Double
    Private mvarPW8 As Double
    Private mvarPW9 As Double
    ''' <summary>
    ''' EvapTemp and CondTemp are E and C in both polynomials. Both default to 0, which reduces each
    ''' polynomial to its constant term, RT0 or PW0.
    ''' </summary>
    Private mvarEvapTemp As Double
    Private mvarCondTemp As Double
    ''' <summary>
    ''' Read by FNC_CalulateRatingValue to decide on the EER division and again by
    ''' SUB_INIT_RoundingPosition to pick the rounding branch, both within one calculation.
    ''' </summary>
    Private mvarRunTest As RunTestConstants
    ''' <summary>
    ''' Stored as Single, so the unrounded rating keeps only about seven significant digits.
    ''' </summary>
    Private mvarNonRoundedRatings As Single
    ''' <summary>
    ''' False by default, so the polynomials are evaluated unless a caller switches Testing on.
    ''' </summary>
    Private mvarTesting As Boolean
    ''' <summary>
    ''' Read only while Testing is True; otherwise it has no effect on the result.
    ''' </summary>
    Private mvarTestValue As Double
    ''' <summary>
    ''' These fields carry state between FNC_CalulateRatingValue, the rounding subs and
    ''' FNC_RoundRatingValue within one calculation. A second calculation must not start on the same
    ''' instance before the first returns.
    ''' </summary>
    Private varPOS As Integer
    ''' <summary>
    ''' Carries the rounding step from SUB_INIT_RoundingPosition to FNC_RoundRatingValue.
    ''' SUB_Nearest also writes it, but each calling branch assigns it again right after, so the
    ''' step that reaches the final rounding is the one set in SUB_INIT_RoundingPosition.
    ''' </summary>
    Private varCeiling As Integer
    Private varFloor As Integer
    Private varDifference As Integer
    ''' <summary>
    ''' Holds the rating while it is being rounded and is what FNC_RoundRatingValue returns. As a
    ''' Single it keeps about seven significant digits, so narrowing Round(varValue) of a very large
    ''' Double can already lose digits before any step is applied.
    ''' </summary>
    Private varTmpNum As Single
    ''' <summary>
    ''' Text of the whole-number rounding, written only in the branches that go through SUB_Nearest;
    ''' SUB_Nearest reads its length.
    ''' </summary>
    Private varTmpNumSTR As String
    ''' <summary>
    ''' The unrounded rating in Double. SUB_INIT_RoundingPosition picks its bands from it and rounds
    ''' from it, and SUB_Nearest with a step of 1 replaces it with its whole-number rounding.
    ''' </summary>
    Private varValue As Double
    Private varDigits As Integer
    ''' <summary>
    ''' True tells FNC_RoundRatingValue to apply the step in varCeiling; False means varTmpNum is
    ''' already final. SUB_INIT_RoundingPosition sets it True at the start of every call, so a False
    ''' from an earlier calculation never carries over.
    ''' </summary>
    Private varRoundNum As Boolean

    Private vNumToRound As Double
    ''' <summary>
    ''' Defaults to 0, which selects the same coarse rounding table as 2.
    ''' </summary>
    Private mvarRoundingMethod As Integer

    ''' <summary>
    ''' Returns a scale factor from the test voltage and the rated voltages. It takes the first
    ''' branch whose condition holds, so an exact combination listed early wins over a general ratio
    ''' listed later.
    ''' </summary>
    Public Function DetermineAmpFactor(ByVal Volts1 As Integer, ByVal Volts2 As Integer, ByVal Volts3 As Integer, ByVal Hertz As Integer, ByVal TestVolts As Integer) As Single
        ' Volts1 is read only in this test. A zero divisor in any branch gives Infinity, or NaN
        ' when TestVolts is also 0, rather than an exception, because "/" on Integers works in
        ' Double.
        If Volts1 = 0 And Volts2 = 0 Then
            ' With Volts1 and Volts2 both 0 the ratio is taken against Volts3 whatever Hertz is:
            ' Volts3 = 230 and TestVolts = 230 give 1.
            DetermineAmpFactor = TestVolts / Volts3
        ElseIf Volts2 = 220 And Hertz = 50 And TestVolts = 230 Then
            DetermineAmpFactor = 1
        ElseIf Volts2 = 380 And Hertz = 50 And TestVolts = 400 Then
            DetermineAmpFactor = 1
        ElseIf Volts2 = 380 And Hertz = 50 And TestVolts = 200 Then
            DetermineAmpFactor = 0.5
        ElseIf Volts3 = 220 And Hertz = 50 And TestVolts = 400 Then
            DetermineAmpFactor = TestVolts / Volts2
            '        20040122 new
        ElseIf Volts2 = 200 And Hertz = 50 And TestVolts = 200 Then
            DetermineAmpFactor = 1
        ElseIf Volts2 = 220 And Hertz = 50 Then
            DetermineAmpFactor = TestVolts / Volts2
        ElseIf Volts2 = 380 And Hertz = 50 Then
            DetermineAmpFactor = TestVolts / Volts2
        ElseIf Volts3 = 220 And Hertz = 50 Then
            DetermineAmpFactor = TestVolts / Volts3
        ElseIf Volts3 = 220 And Hertz = 60 Then
            DetermineAmpFactor = TestVolts / Volts3
        ElseIf Volts3 = 230 And Hertz = 50 Then
            DetermineAmpFactor = TestVolts / Volts3
        ElseIf Volts3 = 230 And Hertz = 60 Then
            DetermineAmpFactor = TestVolts / Volts3
        ElseIf Volts3 = 460 And Hertz = 60 Then
            DetermineAmpFactor = TestVolts / Volts3

        Else
            ' The fallback uses the mean of Volts2 and Volts3. For 200 and 230 the mean is 215, so
            ' TestVolts = 230 gives about 1.070.
            DetermineAmpFactor = TestVolts / ((Volts2 + Volts3) / 2)
        End If
    End Function

    ''' <summary>
    ''' Maps a voltage code to a description by exact string matches on Hertz ("60" or "50"), Phase
    ''' ("1" or "3") and Volts. Any other combination returns an empty string. The same code can
    ''' differ by frequency: CAA is 115 V at 60 Hz and 100 V at 50 Hz. ProdType is consulted only
    ''' for the 50 Hz codes that branch on it.
    ''' </summary>
    Public Function DetermineVoltageValue(ByVal Volts As String, ByVal Hertz As String, ByVal Phase As String, ByVal ProdType As String) As String
        ' Starting from an empty string means an unknown code, phase or frequency returns ""
        ' rather than Nothing, so callers can test for that.
        DetermineVoltageValue = ""
        ' Hertz and Phase are compared as text, so "60" matches but a value such as "60 " or
        ' "60Hz" falls through to the empty result.
        Select Case Hertz
            Case "60"
                Select Case Phase
                    Case "1"
                        ' Each description gives voltage, phase and frequency joined by dashes,
                        ' then padding, a dash and a code, as in 115-1-60 for CAA.
                        Select Case Volts
                            '                    Single Phase
                            Case "CAA" : DetermineVoltageValue = "115-1-60             -CAA" '/ 1-0-0
                            ' IAB appears again further down. Select Case takes the first matching
                            ' Case, so this entry is the one used.
                            Case "IAB" : DetermineVoltageValue = "230-1-60             -IAB" '/ 0-2-2
                            Case "SEA" : DetermineVoltageValue = "115-1-60             -SEA"
                                '                    next new one is similar to next old one with the exclusion of A/B indicator
                            Case "IFA" : DetermineVoltageValue = "115-1-60             -IFA" '/ 1-0-3  20031211
                            Case "CAB" : DetermineVoltageValue = "230-1-60             -CAB"
                            Case "PFB" : DetermineVoltageValue = "230-1-60             -PFB"  ' / 0-2-A
                            Case "PKB" : DetermineVoltageValue = "230-1-60             -PKB"  ' / 0-2-3 20031211
                            Case "PAB" : DetermineVoltageValue = "230-1-60             -PAB"  ' / 0-2-4 20031211
                            Case "CAH" : DetermineVoltageValue = "208-1-60             -CAH"
                            Case "PFH" : DetermineVoltageValue = "208-1-60             -PFH"  ' / 0-E-9 new
                            ' Dual-voltage codes put both voltages before the phase, as in
                            ' 208/230-1-60.
                            Case "CAV" : DetermineVoltageValue = "208/230-1-60       -CAV"
                            Case "CFA" : DetermineVoltageValue = "115-1-60             -CFA"
                            Case "CFB" : DetermineVoltageValue = "230-1-60             -CFB"
                            Case "CFV" : DetermineVoltageValue = "208/230-1-60       -CFV"
                            Case "CSV" : DetermineVoltageValue = "208/230-1-60       -CSV"
                            Case "IAA" : DetermineVoltageValue = "115-1-60             -IAA"
                            Case "IAB" : DetermineVoltageValue = "230-1-60             -IAB"
                            Case "IAH" : DetermineVoltageValue = "208-1-60             -IAH"
                            Case "IAV" : DetermineVoltageValue = "208/230-1-60       -IAV"
                            Case "PAA" : DetermineVoltageValue = "115-1-60             -PAA"
                            Case "PAV" : DetermineVoltageValue = "208/230-1-60       -PAV"
                            Case "PFJ" : DetermineVoltageValue = "265-1-60             -PFJ"
                            Case "PAJ" : DetermineVoltageValue = "265-1-60             -PAJ"
                                '20040603
                            Case "PFQ" : DetermineVoltageValue = "265-1-60             -PFQ"
                            Case "PFV" : DetermineVoltageValue = "208/230-1-60       -PFV"
                            Case "SAA" : DetermineVoltageValue = "115-1-60             -SAA"
                            Case "XAA" : DetermineVoltageValue = "115-1-60             -XAA"  ' / 1-0-4 20031211
                            Case "XAB" : DetermineVoltageValue = "230-1-60             -XAB"  '/ 1-0-4 20031211
                        End Select

                    ' Several three-phase codes here also appear in the 50 Hz list, such as TAC
                    ' and TSK, but map to different voltages there.
                    Case "3"
                        Select Case Volts
                            '                    Three Phase
                            Case "TE5" : DetermineVoltageValue = "200/230-3-60       -TE5"
                            Case "EWD" : DetermineVoltageValue = "460-3-60             -EWD"
                            Case "EWE" : DetermineVoltageValue = "575-3-60             -EWE"  ' / 0-B-6 20031211
                                '                    next new one replaces old 'EV7=>200/220-380-3-60   -EV7'
                            Case "ES8" : DetermineVoltageValue = "200/220-380-3-60   -ES8"
                            Case "ESX" : DetermineVoltageValue = "220-3-60             -ESX"
                                '20040506
                            Case "EW8" : DetermineVoltageValue = "200/220-380-3-60   -EW8"

                            Case "FSC" : DetermineVoltageValue = "208/230-3-60       -FSC"
                            Case "TKC" : DetermineVoltageValue = "208/230-3-60       -TKC"
                            Case "FSD" : DetermineVoltageValue = "460-3-60             -FSD"
                            Case "FSU" : DetermineVoltageValue = "200-3-60             -FSU"  ' / 0-4-P 20031211
                            Case "FWC" : DetermineVoltageValue = "208/230-3-60       -FWC"
                            Case "FWD" : DetermineVoltageValue = "460-3-60             -FWD"
                            Case "FXD" : DetermineVoltageValue = "460-3-60             -FXD"
                            Case "FXU" : DetermineVoltageValue = "200-3-60             -FXU"  ' / 0-P-0 20031211
                            Case "FXX" : DetermineVoltageValue = "220-3-60             -FXX"

                            Case "TA7" : DetermineVoltageValue = "380-3-60             -TA7"
                            Case "TAC" : DetermineVoltageValue = "208/230-3-60       -TAC"
                            Case "TAD" : DetermineVoltageValue = "460-3-60             -TAD"
                            Case "TAE" : DetermineVoltageValue = "575-3-60             -TAE"
                            Case "TAU" : DetermineVoltageValue = "200-3-60             -TAU"  ' / A-6-A 20031211
                            Case "TF5" : DetermineVoltageValue = "200/230-3-60       -TF5"  ' / 5-A-L  20031211
                            Case "TX5" : DetermineVoltageValue = "200/230-3-60       -TX5"  '/ X-5-L 20031211
                            Case "TF7" : DetermineVoltageValue = "380-3-60             -TF7"
                            Case "TX7" : DetermineVoltageValue = "380-3-60             -TX7"
                            Case "TFC" : DetermineVoltageValue = "208/230-3-60       -TFC"
                            Case "TFD" : DetermineVoltageValue = "460-3-60             -TFD"
                            Case "TXD" : DetermineVoltageValue = "460-3-60             -TXD"
                            Case "TFE" : DetermineVoltageValue = "575-3-60             -TFE"
                            Case "TFU" : DetermineVoltageValue = "200-3-60             -TFU"  ' / 9-P-0
                            Case "TH7" : DetermineVoltageValue = "380-3-60             -TH7" ' / 0-m-0
                            Case "THC" : DetermineVoltageValue = "208/230-3-60       -THC"
                            Case "THD" : DetermineVoltageValue = "460-3-60             -THD"  ' / 0-m-Z
                            Case "THE" : DetermineVoltageValue = "575-3-60             -THE"
                            Case "TLC" : DetermineVoltageValue = "208/230-3-60       -TLC"
                            Case "TLD" : DetermineVoltageValue = "460-3-60             -TLD"  ' / 0-m-S
                            Case "TLE" : DetermineVoltageValue = "575-3-60             -TLE"  ' / 0-m-R

                            Case "TS7" : DetermineVoltageValue = "380-3-60             -TS7"
                            Case "TSC" : DetermineVoltageValue = "208/230-3-60       -TSC"
                            Case "TSD" : DetermineVoltageValue = "460-3-60             -TSD"
                            Case "TSE" : DetermineVoltageValue = "575-3-60             -TSE"
                            ' TSK, TWK and TXK carry three voltages in one description, 208/230
                            ' and 460.
                            Case "TSK" : DetermineVoltageValue = "208/230-460-3-60   -TSK"
                            Case "TSN" : DetermineVoltageValue = "230/460-3-60       -TSN"
                            Case "TSU" : DetermineVoltageValue = "200-3-60             -TSU"
                            Case "TW5" : DetermineVoltageValue = "200/230-3-60       -TW5"
                            Case "TW7" : DetermineVoltageValue = "380-3-60             -TW7"
                            Case "TWC" : DetermineVoltageValue = "208/230-3-60       -TWC"
                            Case "TWD" : DetermineVoltageValue = "460-3-60             -TWD"
                            Case "TWE" : DetermineVoltageValue = "575-3-60             -TWE"
                            Case "TWK" : DetermineVoltageValue = "208/230-460-3-60   -TWK"
                            Case "TXE" : DetermineVoltageValue = "575-3-60             -TXE"  ' / 9-Z-5 20031211
                            Case "TXK" : DetermineVoltageValue = "208/230-460-3-60   -TXK"  '/ 9-Z-4
                            Case "TXN" : DetermineVoltageValue = "230/460-3-60       -TXN"  ' / 9-Z-3
                            Case "TEC" : DetermineVoltageValue = "208/230-3-60       -TEC"
                            Case "TE7" : DetermineVoltageValue = "380-3-60             -TE7"
                            Case "TEE" : DetermineVoltageValue = "575-3-60             -TEE"
                            Case "TED" : DetermineVoltageValue = "460-3-60             -TED"
                            Case "TA5" : DetermineVoltageValue = "200/230-3-60       -TA5"
                        End Select

                End Select

            ' In this 50 Hz branch the description for some codes also depends on ProdType.
            Case "50"
                Select Case Phase
                    Case "1"
                        Select Case Volts
                            '                    Single Phase
                            '20040901 changing to 100V
                            Case "CAA" : DetermineVoltageValue = "100-1-50             -CAA"
                                ' / 2-0-0 20031211
                            Case "CAB" : DetermineVoltageValue = "200/240-1-50       -CAB"  '/ 2-2-E
                            ' The description for IAB at 50 Hz ends in -IFB, so here the suffix
                            ' differs from the code passed in.
                            Case "IAB" : DetermineVoltageValue = "200/240-1-50       -IFB"
                            Case "CAF" : DetermineVoltageValue = "115-1-50             -CAF"  ' / 2-0-Q 20031211
                                '20040304
                            Case "CAG"
                                ' Only ProdType "A" gives the 220/240 V text; any other value,
                                ' including an empty string, gives 230 V. IAG and PAG below follow
                                ' the same rule.
                                Select Case ProdType
                                    Case "A" : DetermineVoltageValue = "220/240-1-50       -CAG"
                                    Case Else : DetermineVoltageValue = "230-1-50             -CAG"
                                End Select
                            Case "CAS"
                                ' Only "Z" gives 220 V and any other ProdType gives 240 V, the
                                ' same split as for IAS below.
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "220-1-50             -CAS"
                                    Case Else : DetermineVoltageValue = "240-1-50             -CAS"
                                End Select
                                ' / 2-0-R 20031211
                            Case "PFS" : DetermineVoltageValue = "220-1-50             -PFS"
                            Case "PFX" : DetermineVoltageValue = "240-1-50             -PFX"
                            Case "CAV"
                                ' Either "S" or "D" gives the dual 200/220 V text and anything
                                ' else gives 200 V; the same pair decides CFV and IAV.
                                Select Case ProdType
                                    Case "S", "D" : DetermineVoltageValue = "200/220-1-50       -CAV"
                                    Case Else : DetermineVoltageValue = "200-1-50             -CAV"
                                End Select
                            Case "CAZ" : DetermineVoltageValue = "220/240-1-50       -CAZ"
                            Case "CFV"
                                Select Case ProdType
                                    Case "S", "D" : DetermineVoltageValue = "200/220-1-50       -CFV"
                                    Case Else : DetermineVoltageValue = "200-1-50             -CFV"
                                End Select
                            Case "CFZ" : DetermineVoltageValue = "220/240-1-50       -CFZ"
                            Case "IAA" : DetermineVoltageValue = "100-1-50             -IAA" ' / 3-0-0 20031211
                            Case "IAF" : DetermineVoltageValue = "115-1-50             -IAF"
                            Case "IAG"
                                Select Case ProdType
                                    Case "A" : DetermineVoltageValue = "220/240-1-50       -IAG"
                                    Case Else : DetermineVoltageValue = "230-1-50             -IAG"
                                End Select
                            Case "IAS"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "220-1-50             -IAS"
                                    Case Else : DetermineVoltageValue = "240-1-50             -IAS"
                                End Select
                            Case "IAT" : DetermineVoltageValue = "200/240-1-50       -IAT"
                            Case "PFI" : DetermineVoltageValue = "208/230-1-50       -PFI"
                                ' / 3-0-H 20031211
                            Case "IAV"
                                Select Case ProdType
                                    Case "S", "D" : DetermineVoltageValue = "200/220-1-50       -IAV"
                                    Case Else : DetermineVoltageValue = "200-1-50             -IAV"
                                End Select
                            Case "IAZ" : DetermineVoltageValue = "220/240-1-50       -IAZ"

                            Case "PAA" : DetermineVoltageValue = "100-1-50             -PAA"
                                ' / 3-0-0 20031211
                            Case "PAG"
                                Select Case ProdType
                                    Case "A" : DetermineVoltageValue = "220/240-1-50       -PAG"
                                    Case Else : DetermineVoltageValue = "230-1-50             -PAG"
                                End Select
                            Case "PAI" : DetermineVoltageValue = "208/230-1-50       -PAI"
                            Case "PAJ" : DetermineVoltageValue = "220/240-1-50       -PAJ"
                            Case "PAV" : DetermineVoltageValue = "200-1-50             -PAV"

                            Case "PFG" : DetermineVoltageValue = "230-1-50             -PFG"
                                ' / 3-0-3

                            Case "CFG" : DetermineVoltageValue = "230-1-50             -CFG"
                                ' / 7-0-G 20031211

                            Case "PAZ" : DetermineVoltageValue = "220/240-1-50       -PAZ"
                            Case "PFJ" : DetermineVoltageValue = "220/240-1-50       -PFJ"
                            Case "PFT" : DetermineVoltageValue = "200/240-1-50       -PFT"
                            Case "PFV" : DetermineVoltageValue = "200-1-50             -PFV"
                            Case "PFZ" : DetermineVoltageValue = "220/240-1-50       -PFZ"


                            '20040901 changing to 100V
                            Case "SAA" : DetermineVoltageValue = "100-1-50             -SAA"
                                ' / 3-5-0 20031211
                            Case "SAZ" : DetermineVoltageValue = "220/240-1-50       -SAZ"
                        End Select
                    ' Three-phase 50 Hz codes; several map to ranges such as 380/420 where the 60
                    ' Hz list gives a single voltage.
                    Case "3"
                        Select Case Volts
                            '                    Three Phase
                            Case "ES8" : DetermineVoltageValue = "200/346-3-50       -ES8"

                            Case "ESL" : DetermineVoltageValue = "210/240-380-3-50   -ESL"
                            Case "ESM" : DetermineVoltageValue = "380/420-3-50       -ESM"
                            Case "EW8" : DetermineVoltageValue = "200/346-3-50       -EW8"

                            Case "FSD" : DetermineVoltageValue = "380/420-3-50       -FSD"
                            Case "FSM" : DetermineVoltageValue = "380/420-3-50       -FSM"  '/ 0-4-T 20031211
                            Case "FSR" : DetermineVoltageValue = "200/240-3-50       -FSR"  ' / 0-4-K 20031211
                            Case "TKR" : DetermineVoltageValue = "200/240-3-50       -TKR"  ' 20031211
                            Case "FXD" : DetermineVoltageValue = "380/420-3-50       -FXD"

                            ' "Z" gives 200 V alone and any other ProdType gives 200/220 V.
                            Case "TAC"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200-3-50             -TAC"  '/ 7-0-5 20031211
                                    Case Else : DetermineVoltageValue = "200/220-3-50       -TAC"
                                End Select
                            Case "TAD" : DetermineVoltageValue = "380/420-3-50       -TAD"  '/ 0-6-2
                            Case "TAE" : DetermineVoltageValue = "500-3-50             -TAE"
                            Case "TAM" : DetermineVoltageValue = "380/420-3-50       -TAM"
                            Case "TAU" : DetermineVoltageValue = "200-3-50             -TAU"
                                '20041030
                            Case "TF5"
                                ' For TF5, "Z" gives 200/220 V and any other ProdType 200/240 V,
                                ' the same split as TW5 below.
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200/220-3-50       -TF5"  ' / 6-5-8 20031211
                                    Case Else : DetermineVoltageValue = "200/240-3-50       -TF5"  '/ 7-0-7 20031211
                                End Select
                            Case "TX5" : DetermineVoltageValue = "200/220-3-50       -TX5"  '/ 7-0-6 20031211
                            Case "TF9" : DetermineVoltageValue = "415-3-50             -TF9"


                            '29.08.97
                            Case "TFC"
                                ' TFC returns the TAC descriptions, as do THC, TLC, TSC and TWC
                                ' below, so for these five codes the text ends in -TAC and does
                                ' not show which code was passed.
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200-3-50             -TAC"
                                    Case Else : DetermineVoltageValue = "200/220-3-50       -TAC"
                                End Select
                            Case "TFD" : DetermineVoltageValue = "380/420-3-50       -TFD"
                            Case "TXD" : DetermineVoltageValue = "380/420-3-50       -TXD"
                            Case "TFP" : DetermineVoltageValue = "380-3-50             -TFP"
                            Case "TFE" : DetermineVoltageValue = "500-3-50             -TFE"
                                ' QF 8579 22.3. Standard nderung ausgefhrt 22.3.2002
                            Case "TFM" : DetermineVoltageValue = "380/420-3-50       -TFM"
                            Case "TFU" : DetermineVoltageValue = "200-3-50             -TFU"
                            Case "TFW" : DetermineVoltageValue = "200/220-3-50       -TFW"

                                '9.4. Tabelle korrigiert gem gltigem Standard
                            Case "THC"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200-3-50             -TAC"
                                    Case Else : DetermineVoltageValue = "200/220-3-50       -TAC"
                                End Select
                            Case "THD" : DetermineVoltageValue = "380/420-3-50       -THD"

                            Case "THE" : DetermineVoltageValue = "500-3-50             -THE"
                            Case "TLC"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200-3-50             -TAC"
                                    Case Else : DetermineVoltageValue = "200/220-3-50       -TAC"
                                End Select
                            Case "TLD" : DetermineVoltageValue = "380/420-3-50       -TLD"
                            Case "TLE" : DetermineVoltageValue = "500-3-50             -TLE"
                            Case "TSC"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200-3-50             -TAC"  ' / 8-S-0
                                    Case Else : DetermineVoltageValue = "200/220-3-50       -TAC"  '/ 8-S-0
                                End Select
                            Case "TSD" : DetermineVoltageValue = "380/420-3-50       -TSD"
                            Case "TSE" : DetermineVoltageValue = "500-3-50             -TSE"
                            Case "TSK" : DetermineVoltageValue = "200/400-3-50       -TSK"
                            Case "TSM" : DetermineVoltageValue = "380/420-3-50       -TSM"  '/ 8-S-S 20031211
                            Case "TSN" : DetermineVoltageValue = "200/400-3-50       -TSN"
                            Case "TSU" : DetermineVoltageValue = "200-3-50             -TSU"

                            Case "TW5"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200/220-3-50       -TW5"  ' / F-5-8
                                    Case Else : DetermineVoltageValue = "200/240-3-50       -TW5"  ' / R-5-8
                                End Select
                            Case "TWC"
                                Select Case ProdType
                                    Case "Z" : DetermineVoltageValue = "200-3-50             -TAC"
                                    Case Else : DetermineVoltageValue = "200/220-3-50       -TAC"
                                End Select

                            Case "TWD" : DetermineVoltageValue = "380/420-3-50       -TWD"
                            Case "TWE" : DetermineVoltageValue = "500-3-50             -TWE"
                            Case "TWR" : DetermineVoltageValue = "200/240-3-50       -TWR"
                            Case "TXE" : DetermineVoltageValue = "500-3-50             -TXE"
                            Case "TFR" : DetermineVoltageValue = "220/240-3-50       -TFR"
                            Case "TXK" : DetermineVoltageValue = "200/400-3-50       -TXK"
                            Case "TXN" : DetermineVoltageValue = "200/400-3-50       -TXN"

                        End Select
                End Select
        End Select
        ' Returns whatever the Select Case built, which is still "" when nothing matched.
        Return DetermineVoltageValue
    End Function

    ''' <summary>
    ''' Selects whether the divisor polynomial is evaluated and, together with RoundingMethod, which
    ''' rounding bands and precisions apply.
    ''' </summary>
    Public Property RunTest() As RunTestConstants
        Get
            RunTest = mvarRunTest
        End Get
        Set(ByVal vRunTest As RunTestConstants)
            mvarRunTest = vRunTest
        End Set
    End Property
    ''' <summary>
    ''' C in both polynomials; stored as given, with no range check.
    ''' </summary>
    Public Property CondTemp() As Double
        Get
            CondTemp = mvarCondTemp
        End Get
        Set(ByVal vCondTemp As Double)
            mvarCondTemp = vCondTemp
        End Set
    End Property
    ''' <summary>
    ''' E in both polynomials; stored as given, with no range check.
    ''' </summary>
    Public Property EvapTemp() As Double
        Get
            EvapTemp = mvarEvapTemp
        End Get
        Set(ByVal vEvapTemp As Double)
            mvarEvapTemp = vEvapTemp
        End Set
    End Property
    ''' <summary>
    ''' PW9 down to PW0 feed only the EER divisor polynomial.
    ''' </summary>
    Public Property PW9() As Double
        Get
            PW9 = mvarPW9
        End Get
        Set(ByVal vPW9 As Double)
            mvarPW9 = vPW9
        End Set
    End Property
    Public Property PW8() As Double
        Get
            PW8 = mvarPW8
        End Get
        Set(ByVal vPW8 As Double)
            mvarPW8 = vPW8
        End Set
    End Property
    Public Property PW7() As Double
        Get
            PW7 = mvarPW7
        End Get
        Set(ByVal vPW7 As Double)
            mvarPW7 = vPW7
        End Set
    End Property
    Public Property PW6() As Double
        Get
            PW6 = mvarPW6
        End Get
        Set(ByVal vPW6 As Double)
            mvarPW6 = vPW6
        End Set
    End Property
    Public Property PW5() As Double
        Get
            PW5 = mvarPW5
        End Get
        Set(ByVal vPW5 As Double)
            mvarPW5 = vPW5
        End Set
    End Property
    Public Property PW4() As Double
        Get
            PW4 = mvarPW4
        End Get
        Set(ByVal vPW4 As Double)
            mvarPW4 = vPW4
        End Set
    End Property
    Public Property PW3() As Double
        Get
            PW3 = mvarPW3
        End Get
        Set(ByVal vPW3 As Double)
            mvarPW3 = vPW3
        End Set
    End Property
    Public Property PW2() As Double
        Get
            PW2 = mvarPW2
        End Get
        Set(ByVal vPW2 As Double)
            mvarPW2 = vPW2
        End Set
    End Property
    Public Property PW1() As Double
        Get
            PW1 = mvarPW1
        End Get
        Set(ByVal vPW1 As Double)
            mvarPW1 = vPW1
        End Set
    End Property
    Public Property PW0() As Double
        Get
            PW0 = mvarPW0
        End Get
        Set(ByVal vPW0 As Double)
            mvarPW0 = vPW0
        End Set
    End Property
    ''' <summary>
    ''' RT9 down to RT0 feed the main polynomial for every RunTest while Testing is False.
    ''' </summary>
    Public Property RT9() As Double
        Get
            RT9 = mvarRT9
        End Get
        Set(ByVal vRT9 As Double)
            mvarRT9 = vRT9
        End Set
    End Property
    Public Property RT8() As Double
        Get
            RT8 = mvarRT8
        End Get
        Set(ByVal vRT8 As Double)
            mvarRT8 = vRT8
        End Set
    End Property
    Public Property RT7() As Double
        Get
            RT7 = mvarRT7
        End Get
        Set(ByVal vRT7 As Double)
            mvarRT7 = vRT7
        End Set
    End Property
    Public Property RT6() As Double
        Get
            RT6 = mvarRT6
        End Get
        Set(ByVal vRT6 As Double)
            mvarRT6 = vRT6
        End Set
    End Property
    Public Property RT5() As Double
        Get
            RT5 = mvarRT5
        End Get
        Set(ByVal vRT5 As Double)
            mvarRT5 = vRT5
        End Set
    End Property
    Public Property RT4() As Double
        Get
            RT4 = mvarRT4
        End Get
        Set(ByVal vRT4 As Double)
            mvarRT4 = vRT4
        End Set
    End Property
    Public Property RT3() As Double
        Get
            RT3 = mvarRT3
        End Get
        Set(ByVal vRT3 As Double)
            mvarRT3 = vRT3
        End Set
    End Property
    Public Property RT2() As Double
        Get
            RT2 = mvarRT2
        End Get
        Set(ByVal vRT2 As Double)
            mvarRT2 = vRT2
        End Set
    End Property
    Public Property RT1() As Double
        Get
            RT1 = mvarRT1
        End Get
        Set(ByVal vRT1 As Double)
            mvarRT1 = vRT1
        End Set
    End Property
    Public Property RT0() As Double
        Get
            RT0 = mvarRT0
        End Get
        Set(ByVal vRT0 As Double)
            mvarRT0 = vRT0
        End Set
    End Property

    ''' <summary>
    ''' Written by FNC_CalulateRatingValue on each call, so a value set here is replaced on the next
    ''' calculation; the rounding code never reads it.
    ''' </summary>
    Public Property NonRounded_Ratings() As Single
        Get
            NonRounded_Ratings = mvarNonRoundedRatings
        End Get
        Set(ByVal vNonRoundedRatings As Single)
            mvarNonRoundedRatings = vNonRoundedRatings
        End Set
    End Property
    ''' <summary>
    ''' Evaluates a cubic in evaporating temperature E and condensing temperature C: RT0 + RT1·E +
    ''' RT2·C + RT3·E² + RT4·E·C + RT5·C² + RT6·E³ + RT7·C·E² + RT8·E·C² + RT9·C³. Each coefficient
    ''' is tied to its term. For example, RT0 = 1000 and RT1 = 20 with all others 0 and E = -10
    ''' gives 800.
    ''' </summary>
    Public Function FNC_CalulateRatingValue() As Single
        ' In Testing mode TestValue replaces the polynomial entirely, including the EER division,
        ' but RunTest still selects the rounding rules.
        If Not Testing Then
            'Calculates the Rating value
            'Calculate Capacity
            varValue = RT0
            ' Terms are added one at a time into the Double varValue in the order of the summary,
            ' and each product is formed in Double.
            varValue = varValue + RT1 * EvapTemp
            varValue = varValue + RT2 * CondTemp
            ' ^ yields a Double, and squaring drops the sign, so E = -10 and E = 10 both give 100
            ' here.
            varValue = varValue + RT3 * EvapTemp ^ 2
            varValue = varValue + RT4 * (EvapTemp * CondTemp)
            varValue = varValue + RT5 * CondTemp ^ 2
            ' Cubing keeps the sign: E = -10 gives -1000, so for negative E a positive RT6 lowers
            ' the result.
            varValue = varValue + RT6 * EvapTemp ^ 3
            ' The power is taken before the product, so with C = 40 and E = -10 this term is RT7 ·
            ' 4000.
            varValue = varValue + RT7 * (CondTemp * EvapTemp ^ 2)
            varValue = varValue + RT8 * (EvapTemp * CondTemp ^ 2)
            varValue = varValue + RT9 * CondTemp ^ 3
            ' Only EER divides by the PW polynomial; Capacity, Watts, Amps and MassFlow round the
            ' RT polynomial itself.
            If RunTest = RunTestConstants.EER Then
                ' The power sum is accumulated in Single, so it carries less precision than the
                ' Double capacity sum.
                Dim varTmpEER As Single
                ' Each partial sum is computed in Double and narrowed back to Single on
                ' assignment, so rounding error can build up term by term.
                varTmpEER = PW0
                varTmpEER = varTmpEER + PW1 * EvapTemp
                varTmpEER = varTmpEER + PW2 * CondTemp
                varTmpEER = varTmpEER + PW3 * EvapTemp ^ 2
                ' Without brackets, PW4 * EvapTemp * CondTemp multiplies left to right, which
                ' gives the same product as the bracketed form in the main sum.
                varTmpEER = varTmpEER + PW4 * EvapTemp * CondTemp
                varTmpEER = varTmpEER + PW5 * CondTemp ^ 2
                varTmpEER = varTmpEER + PW6 * EvapTemp ^ 3
                varTmpEER = varTmpEER + PW7 * CondTemp * EvapTemp ^ 2
                varTmpEER = varTmpEER + PW8 * EvapTemp * CondTemp ^ 2
                varTmpEER = varTmpEER + PW9 * CondTemp ^ 3
                ' EER is capacity divided by the PW polynomial at the same E and C. A zero power
                ' sum gives Infinity or NaN, not an exception.
                varValue = varValue / varTmpEER
            End If
        Else
            ' TestValue is taken as is, so for EER it is treated as the finished ratio.
            varValue = TestValue  'Raw test data
        End If
        ' This must stay ahead of the rounding call. In the step-1 bands SUB_Nearest overwrites
        ' varValue with its whole-number rounding, so storing it afterwards would lose the raw
        ' value. The Double is narrowed to Single here.
        NonRounded_Ratings = varValue
        ' The rounded figure comes back as a Single; the unrounded one stays available through
        ' NonRounded_Ratings.
        Return FNC_RoundRatingValue()
    End Function

    ''' <summary>
    ''' Reads varValue, RunTest and RoundingMethod. It sets varTmpNum, the step in varCeiling (0
    ''' means one decimal place) and varRoundNum.
    ''' </summary>
    Private Sub SUB_INIT_RoundingPosition() 'It needs VarTmpNum, RunTest
        ' Reset on every call. Only the EER and Amps branches, and the step-1 bands through
        ' SUB_Nearest, turn it off.
        varRoundNum = True
        ' RoundingMethod 0, the default, and 2 share this table. Every other value uses the finer
        ' table below.
        If RoundingMethod = 2 Or RoundingMethod = 0 Then
            Select Case RunTest
                Case RunTestConstants.Capacity
                    ' Math.Round without digits rounds halves to even, so 999.5 and 1000.5 both
                    ' give 1000, and both land in the step-10 band.
                    varTmpNum = Round(varValue)
                    ' Str puts a leading space before non-negative numbers; Trim removes it, so
                    ' the length counts only the digits and any minus sign.
                    varTmpNumSTR = Trim(Str(varTmpNum))
                    ' Bands are chosen on the whole-number rounding, and negative values fall in
                    ' the lowest band with a step of 1. Example: 67890 takes a step of 500, and
                    ' 135.78 rounds to 136, giving 68000.
                    If varTmpNum < 1000 Then
                        ' Step 1 returns this whole-number rounding unchanged: 123.6 gives 124.
                        SUB_Nearest(1)
                        varCeiling = 1
                    ElseIf varTmpNum >= 1000 And varTmpNum < 10000 Then
                        ' Example: 4567 is divided by 10 to 456.7, rounded to 457 and multiplied
                        ' back to 4570.
                        SUB_Nearest(10)
                        varCeiling = 10
                    ElseIf varTmpNum >= 10000 And varTmpNum < 50000 Then
                        ' Example: 23456 gives 234.56, then 235, then 23500.
                        SUB_Nearest(100)
                        varCeiling = 100
                    ElseIf varTmpNum >= 50000 And varTmpNum < 100000 Then
                        SUB_Nearest(500)
                        varCeiling = 500
                    ElseIf varTmpNum >= 100000 Then
                        ' Example: 234567 gives 234.567, then 235, then 235000.
                        SUB_Nearest(1000)
                        ' The caller sets varCeiling only after SUB_Nearest returns, replacing the
                        ' 10000 that SUB_Nearest stores for a step of 1000. Swapping these two
                        ' lines would change the step used.
                        varCeiling = 1000
                    End If
                ' EER and Amps are rounded to one decimal place and returned without step
                ' rounding, so 3.46 becomes 3.5.
                Case RunTestConstants.EER, RunTestConstants.Amps
                    varRoundNum = False
                    varTmpNum = Round(varValue, 1)
                    varCeiling = 0
                ' Watts uses its own bands, with a step of 50 from 5000: 7321 gives 146.42, then
                ' 146, then 7300.
                Case RunTestConstants.Watts
                    varTmpNum = Round(varValue)
                    varTmpNumSTR = Trim(Str(varTmpNum))
                    If varTmpNum < 1000 Then
                        SUB_Nearest(1)
                        varCeiling = 1
                    ElseIf varTmpNum >= 1000 And varTmpNum < 5000 Then
                        SUB_Nearest(10)
                        varCeiling = 10
                    ElseIf varTmpNum >= 5000 And varTmpNum < 10000 Then
                        SUB_Nearest(50)
                        varCeiling = 50
                    ElseIf varTmpNum >= 10000 Then
                        SUB_Nearest(100)
                        varCeiling = 100
                    End If
                ' MassFlow adds a step of 5 between 500 and 1000: 734 gives 146.8, then 147, then
                ' 735.
                Case RunTestConstants.MassFlow
                    varTmpNum = Round(varValue)
                    varTmpNumSTR = Trim(Str(varTmpNum))
                    If varTmpNum < 500 Then
                        SUB_Nearest(1)
                        varCeiling = 1
                    ElseIf varTmpNum >= 500 And varTmpNum < 1000 Then
                        SUB_Nearest(5)
                        varCeiling = 5
                    ElseIf varTmpNum >= 1000 And varTmpNum < 5000 Then
                        SUB_Nearest(10)
                        varCeiling = 10
                    ElseIf varTmpNum >= 5000 And varTmpNum < 10000 Then
                        SUB_Nearest(50)
                        varCeiling = 50
                    ElseIf varTmpNum >= 10000 Then
                        SUB_Nearest(100)
                        varCeiling = 100
                    End If
                ' Any other RunTest yields 0. varCeiling keeps its previous value, which makes no
                ' difference because 0 rounds to 0.
                Case Else
                    varTmpNum = 0
            End Select
            ' Secondary Rounding parameters
        Else
            ' Covers every RoundingMethod other than 0 and 2.
            Select Case RunTest
                ' These three share one set of bands in this table, unlike the coarse table, where
                ' each has its own.
                Case RunTestConstants.Capacity, RunTestConstants.Watts, RunTestConstants.MassFlow
                    varTmpNum = Round(varValue)
                    varTmpNumSTR = Trim(Str(varTmpNum))
                    ' The band is chosen on Round(varValue), but the value is rounded from
                    ' varValue itself. So 74.6 counts as 75 and goes to the half-step band.
                    If varTmpNum < 75 Then
                        ' Below 75 the value keeps one decimal place: 12.34 gives 12.3.
                        ' Debug.Print output appears only in debug builds.
                        varTmpNum = Round(varValue, 1) ''/0.1
                        varCeiling = 0
                        Debug.Print(varTmpNum, varValue)
                    ElseIf varTmpNum >= 75 And varTmpNum < 150 Then
                        ' Rounds to the nearest 0.5: 98.37 / 5 = 19.674, which becomes 19.7 and
                        ' then 98.5. With varCeiling = 0 the final pass rounds to one decimal
                        ' place, which removes binary residue left by the multiplication.
                        varTmpNum = Round(varValue / 5, 1) * 5 '20040411 ''/0.5
                        varCeiling = 0
                        Debug.Print(varTmpNum, varValue)
                    ElseIf varTmpNum >= 150 And varTmpNum < 1000 Then
                        ' From 150 up to 999 the result is the whole-number rounding, with no
                        ' further step.
                        SUB_Nearest(1) ''/1
                        varCeiling = 1
                    ElseIf varTmpNum >= 1000 And varTmpNum < 2000 Then
                        ' Example: 1237 takes a step of 5, and 247.4 rounds to 247, giving 1235.
                        SUB_Nearest(5) ''/5
                        varCeiling = 5
                    ElseIf varTmpNum >= 2000 And varTmpNum < 10000 Then
                        ' Example: 5678 gives 567.8, then 568, then 5680.
                        SUB_Nearest(10) ''/10
                        varCeiling = 10
                    ElseIf varTmpNum >= 10000 And varTmpNum < 20000 Then
                        ' Example: 15030 gives 300.6, then 301, then 15050.
                        SUB_Nearest(50) ''/50
                        varCeiling = 50
                    ElseIf varTmpNum >= 20000 And varTmpNum < 100000 Then
                        ' Example: 45678 gives 456.78, then 457, then 45700.
                        SUB_Nearest(100) ''/100
                        varCeiling = 100
                    ElseIf varTmpNum >= 100000 And varTmpNum < 200000 Then
                        ' Example: 123456 gives 246.912, then 247, then 123500.
                        SUB_Nearest(500)
                        varCeiling = 500
                    ElseIf varTmpNum >= 200000 Then
                        ' Example: 234567 gives 234.567, then 235, then 235000.
                        SUB_Nearest(1000)
                        varCeiling = 1000
                    End If
                Case RunTestConstants.EER, RunTestConstants.Amps
                    varRoundNum = False
                    ' Rounds to the nearest 0.02: 3.456 / 2 = 1.728, which becomes 1.73 and then
                    ' 3.46.
                    varTmpNum = Round(varValue / 2, 2) * 2 '20031211
                    varCeiling = 0
                Case Else
                    ' An unset or unknown RunTest gives 0 in this table as well.
                    varTmpNum = 0
            End Select
        End If
    End Sub
    Property RoundNum() As Double
        Get
            RoundNum = vNumToRound
        End Get
        Set(ByVal vRounding As Double)
            vNumToRound = vRounding
        End Set
    End Property

    ''' <summary>
    ''' Used as the raw rating in place of both polynomials while Testing is True.
    ''' </summary>
    Public Property TestValue() As Double
        Get
            TestValue = mvarTestValue
        End Get
        Set(ByVal vTestValue As Double)
            mvarTestValue = vTestValue
        End Set
    End Property
    ''' <summary>
    ''' Switches FNC_CalulateRatingValue between the polynomials and TestValue; the rounding runs
    ''' either way.
    ''' </summary>
    Public Property Testing() As Boolean
        Get
            Testing = mvarTesting
        End Get
        Set(ByVal vTesting As Boolean)
            mvarTesting = vTesting
        End Set
    End Property
    ''' <summary>
    ''' This reads varValue left by the last FNC_CalulateRatingValue call. Called on its own it
    ''' rounds the previous result, or 0 on a new instance.
    ''' </summary>
    Public Function FNC_RoundRatingValue() As Single
        Dim varGT As Long
        Dim varGU As Long
        Dim varMEtemp As Double
        Dim varRound1 As String
        varGT = 0
        varGU = 0
        varMEtemp = 0
        varRound1 = ""
        ' Must run before the check below, because it refreshes varTmpNum, varCeiling and
        ' varRoundNum from varValue, RunTest and RoundingMethod.
        SUB_INIT_RoundingPosition() 'It needs VarTmpNum, RunTest
        ' False for EER, Amps and the step-1 bands, whose varTmpNum is already final.
        If varRoundNum Then
            ' A step of 0 means one decimal place. For the finer bands this is a second pass over
            ' a value already rounded in SUB_INIT_RoundingPosition.
            If varCeiling = 0 Then
                varTmpNum = Round(varTmpNum, 1)
            Else
                ' Math.Round defaults to banker's rounding, so exact halves go to the even
                ' multiple. With a step of 100, 12250 gives 12200 and 12350 gives 12400. The input
                ' is varTmpNum, already rounded to a whole number, so 12349.6 first becomes 12350
                ' and then 12400.
                varTmpNum = Round(Round(varTmpNum / varCeiling, 0) * varCeiling, 0)
            End If
        End If
        ' Returns 0 for an unknown RunTest, because varTmpNum was set to 0 and rounding 0 leaves
        ' it 0.
        Return varTmpNum
    End Function

    ''' <summary>
    ''' Any integer is accepted: 0 and 2 select the coarse table, and every other value selects the
    ''' finer one.
    ''' </summary>
    Public Property RoundingMethod() As Integer
        Get
            RoundingMethod = mvarRoundingMethod
        End Get
        Set(ByVal vRoundingMethod As Integer)
            mvarRoundingMethod = vRoundingMethod
        End Set
    End Property
    ''' <summary>
    ''' Only steps 1, 5, 10, 50, 100, 500 and 1000 have a Case; any other step just sets varDigits.
    ''' Step 1 rounds varValue in place and clears varRoundNum, so FNC_RoundRatingValue returns
    ''' varTmpNum without a second rounding.
    ''' </summary>
    Private Sub SUB_Nearest(ByVal vNearest As Integer) 'It uses VarTmpNum and fills VarPOS VarDigits VarCeiling varFloor VarDifference and varValue

        ' Only the step-1 case changes the rating itself; the other cases just fill fields, and
        ' the caller then reassigns varCeiling.
        Select Case vNearest
            Case 1 ''Nearest=1
                varDigits = 1
                ' varValue is replaced by its whole-number rounding, the same value the caller
                ' already put in varTmpNum, so the returned figure is unchanged by this line.
                varValue = Round(varValue)
                varRoundNum = False
            Case 5 ''  Nearest=5 20030221
                varDigits = 1
                ' The caller replaces this 10 with 5 right after return; every calling branch
                ' likewise sets its own varCeiling after SUB_Nearest.
                varCeiling = 10
                varFloor = 5
                varDifference = 3
            Case 10 ''Nearest=10
                varDigits = 1
                varCeiling = 10
                varFloor = 5
                varDifference = 6
            Case 50 ''Nearest=50
                varDigits = 1
                varCeiling = 100
                varFloor = 50
                varDifference = 25
            Case 100 ''Nearest=100
                varDigits = 2
                varCeiling = 100
                varFloor = 50
                varDifference = 51
            Case 500 ''Nearest=500
                varDigits = 2
                varCeiling = 500
                varFloor = 100
                varDifference = 50
            Case 1000 ''Nearest=1000
                varDigits = 3
                varCeiling = 10000
                varFloor = 1000
                varDifference = 500
            Case Else
                varDigits = 1
        End Select
        varPOS = Len(varTmpNumSTR) + 1 - varDigits
    End Sub

End Class
