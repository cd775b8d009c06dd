Imports System.Drawing.Printing


Imports VB = Microsoft.VisualBasic
Imports System.Diagnostics

Partial Public Class clsTemplates

    ''' <summary>
    ''' This maps an electrical code, frequency and phase to the rating text printed on performance
    ''' templates. Hertz, Phase, Volts and ProdType are matched as whole strings, so "60" matches
    ''' but "60.0" or " 60" does not. The text reads volts-phase-hertz, then spaces, then a dash and
    ''' the code. For example, Volts "TFD", Hertz "60", Phase "3" gives "460-3-60             -TFD",
    ''' while the same code at Hertz "50" gives "380/420-3-50       -TFD".
    ''' </summary>
    Public Function DetermineVoltageValue_(ByVal Volts As String, ByVal Hertz As String, ByVal Phase As String, ByVal ProdType As String) As String

        'Copied from VBack.  Made sure variables were defined.

        Dim strVR As String

        ' Only Hertz values "0", "60", "50", "47" and "70" are handled. Any other value leaves
        ' strVR unset, so the function returns Nothing instead of the error text, unless ProdType
        ' is "V".
        Select Case Hertz
            ' Frequency "0" ignores Phase and knows only "BD2", whose text has no hertz field.
            ' With no Case Else here, any other code returns Nothing rather than the error text.
            Case "0"
                ' The lookup reads only its four arguments and no field of the class, so the same
                ' arguments always give the same text and calls can be made in any order. Under
                ' "0" the Phase argument is never read: Volts "BD2" with Phase "1", "3" or empty
                ' gives the same rating.
                Select Case Volts
                    Case "BD2"
                        ' Two spaces follow "3-" where the other entries hold a hertz number, so
                        ' this text still has the volts-phase-hertz-dash-code shape with an empty
                        ' hertz field. "BD2" is listed under no other frequency, so Hertz "60" or
                        ' "50" with this code gives the error text instead.
                        strVR = "680-3-       -BD2"
                End Select
            ' Hertz is compared as a string, not as a number, so values such as "060" or "60Hz"
            ' match no Case here or below and leave strVR unset.
            Case "60"
                ' Phase must be "1" or "3". Any other value matches neither branch and leaves
                ' strVR unset, giving Nothing. A code can sit under both phases with different
                ' text: "BD9" prints 230-1-60 as single phase and 460-3-60 as three phase.
                Select Case Phase
                    ' Single phase at 60 Hz uses five ratings in this list: 115, 208, 230, 265 and
                    ' the range 208/230. For example, "IAA" gives "115-1-60             -IAA" and
                    ' "IAV" gives "208/230-1-60       -IAV".
                    Case "1"
                        ' Volts is matched as a whole string, so a code with a trailing space,
                        ' such as "PFV ", matches no entry and reaches the error text below.
                        Select Case Volts
                            Case "PFV"
                                ' The padding before the dash is not the same width in every
                                ' entry. Here seven spaces follow a twelve-character rating, while
                                ' "265-1-60" in the next entry is followed by thirteen. The code
                                ' therefore does not sit at a fixed column and is found after the
                                ' last dash.
                                strVR = "208/230-1-60       -PFV"
                            Case "PFJ"
                                strVR = "265-1-60             -PFJ"
                            Case "PAJ"
                                strVR = "265-1-60             -PAJ"
                            Case "PFQ"
                                strVR = "265-1-60             -PFQ"
                            Case "PFH"
                                strVR = "208-1-60             -PFH"
                            Case "PFB"
                                strVR = "230-1-60             -PFB"
                            Case "IAB"
                                strVR = "230-1-60             -IAB"
                            Case "IAA"
                                strVR = "115-1-60             -IAA"
                            Case "IAH"
                                strVR = "208-1-60             -IAH"
                            Case "IFA"
                                strVR = "115-1-60             -IFA"
                            Case "PFA"
                                strVR = "115-1-60             -PFA"
                            Case "IAV"
                                strVR = "208/230-1-60       -IAV"
                            Case "SAA"
                                strVR = "115-1-60             -SAA"
                            Case "CAA"
                                strVR = "115-1-60             -CAA"
                            Case "CAV"
                                strVR = "208/230-1-60       -CAV"
                            Case "CAH"
                                strVR = "208-1-60             -CAH"
                            Case "CSV"
                                strVR = "208/230-1-60       -CSV"
                            Case "PAA"
                                strVR = "115-1-60             -PAA"
                            Case "PAV"
                                strVR = "208/230-1-60       -PAV"
                            Case "SAV"
                                strVR = "208/230-1-60       -SAV"
                            Case "CAB"
                                strVR = "230-1-60             -CAB"
                            Case "CFB"
                                strVR = "230-1-60             -CFB"
                            Case "CFA"
                                strVR = "115-1-60             -CFA"
                            Case "CFV"
                                strVR = "208/230-1-60       -CFV"
                            Case "XAA"
                                strVR = "115-1-60             -XAA"
                            Case "XAB"
                                strVR = "230-1-60             -XAB"
                            Case "PKB"
                                strVR = "230-1-60             -PKB"
                            Case "SEA"
                                strVR = "115-1-60             -SEA"
                            Case "BD9"
                                strVR = "230-1-60             -BD9"
                            Case "1E9"
                                ' "1E9" is listed only in this single-phase 60 Hz block, so the
                                ' same code with Phase "3" or Hertz "50" gives the error text.
                                strVR = "230-1-60             -1E9"
                            ' Only a known frequency and phase with an unknown code reach this
                            ' text. Callers that test for the error message must also handle
                            ' Nothing from the other paths.
                            Case Else
                                ' Example: Volts "TFD" with Hertz "60" and Phase "1" lands here,
                                ' because "TFD" is listed only in the three-phase block. A Volts
                                ' value of Nothing compares equal to an empty string in Visual
                                ' Basic, matches no code and also ends here.
                                strVR = "Error Voltage Not Found"
                        End Select

                    ' In most entries of this block the last character of the code goes with one
                    ' rating: "D" with 460, "E" with 575, "C" with 208/230, "7" with 380 and "U"
                    ' with 200. Entries such as "BWD" at 440/480 and "OPE" at 440/480 break the
                    ' pattern. The lookup never derives a rating from the code's characters, so
                    ' each new code needs its own Case.
                    Case "3"
                        Select Case Volts
                            ' Select Case stops at the first matching Case. Where a code is listed
                            ' more than once in this block, only its first entry is ever returned,
                            ' so text must be changed at the first listing.
                            Case "TFD"
                                strVR = "460-3-60             -TFD"
                            Case "TED"
                                strVR = "460-3-60             -TED"
                            Case "TE5"
                                strVR = "200/230-3-60       -TE5"
                            Case "TEE"
                                strVR = "575-3-60             -TEE"
                            Case "TXD"
                                strVR = "460-3-60             -TXD"
                            Case "TSD"
                                strVR = "460-3-60             -TSD"
                            Case "TWD"
                                strVR = "460-3-60             -TWD"
                            Case "MW7"
                                strVR = "380-3-60             -MW7"
                            Case "MWD"
                                strVR = "460-3-60             -MWD"
                            Case "TF5"
                                strVR = "200/230-3-60       -TF5"
                            Case "TX5"
                                strVR = "200/230-3-60       -TX5"
                            Case "TFE"
                                strVR = "575-3-60             -TFE"
                            Case "AWC"
                                strVR = "208/230-3-60       -AWC"
                            Case "BWC"
                                strVR = "208/230-3-60       -BWC"
                            Case "TFC"
                                strVR = "208/230-3-60       -TFC"
                            Case "TEC"
                                strVR = "208/230-3-60       -TEC"
                            Case "TWC"
                                strVR = "208/230-3-60       -TWC"
                            Case "ES8"
                                ' "ES8" and "EW8" join two ratings, 200/220 and 380, with a dash,
                                ' so this text has one more dash-separated field than the others.
                                ' Under 50 Hz the same codes print 200/346 instead.
                                strVR = "200/220-380-3-60   -ES8"
                            Case "ESX"
                                strVR = "380-3-60           -ESX"
                            Case "TSE"
                                strVR = "575-3-60             -TSE"
                            Case "TEE"
                                strVR = "575-3-60             -TEE"
                            Case "TWE"
                                strVR = "575-3-60             -TWE"
                            Case "EW8"
                                strVR = "200/220-380-3-60   -EW8"
                            Case "TF7"
                                strVR = "380-3-60             -TF7"
                            Case "TE7"
                                strVR = "380-3-60             -TE7"
                            Case "TX7"
                                strVR = "380-3-60             -TX7"
                            Case "TW7"
                                strVR = "380-3-60             -TW7"
                            Case "FSD"
                                strVR = "460-3-60             -FSD"
                            Case "FSU"
                                ' "FSU" and "FXU" print 200 here and are not listed under 50 Hz,
                                ' where they give the error text.
                                strVR = "200-3-60             -FSU"
                            Case "FWC"
                                strVR = "208/230-3-60       -FWC"
                            Case "FWD"
                                strVR = "460-3-60             -FWD"
                            Case "FXD"
                                strVR = "460-3-60             -FXD"
                            Case "FXU"
                                strVR = "200-3-60             -FXU"
                            Case "TS7"
                                strVR = "380-3-60             -TS7"
                            Case "TSK"
                                ' "TSK", "TXK" and "TWK" carry three voltages at 60 Hz. At 50 Hz
                                ' only "TSK" is listed, as 200/380/400. "TXK" and "TWK" give the
                                ' error text there.
                                strVR = "208/230/460-3-60   -TSK"
                            Case "TSN"
                                strVR = "230/460-3-60       -TSN"
                            Case "TXE"
                                strVR = "575-3-60             -TXE"
                            Case "TXK"
                                strVR = "208/230/460-3-60   -TXK"
                            Case "TXN"
                                strVR = "230/460-3-60       -TXN"
                            Case "TWK"
                                strVR = "208/230/460-3-60   -TWK"
                            Case "TAC"
                                strVR = "208/230-3-60       -TAC"
                            Case "TAD"
                                strVR = "460-3-60             -TAD"
                            Case "TAE"
                                strVR = "575-3-60             -TAE"
                            Case "TAU"
                                strVR = "200-3-60             -TAU"
                            Case "TFU"
                                strVR = "200-3-60             -TFU"
                            Case "TFE"
                                strVR = "575-3-60             -TFE"
                            Case "TH7"
                                strVR = "380-3-60             -TH7"
                            Case "THC"
                                strVR = "208/230-3-60       -THC"
                            Case "THD"
                                strVR = "460-3-60             -THD"
                            Case "THE"
                                strVR = "575-3-60             -THE"
                            Case "TLC"
                                strVR = "208/230-3-60       -TLC"
                            Case "TLD"
                                strVR = "460-3-60             -TLD"
                            Case "TLE"
                                strVR = "575-3-60             -TLE"
                            Case "TSU"
                                strVR = "200-3-60             -TSU"
                            Case "TSC"
                                strVR = "208/230-3-60         -TSC"
                            Case "TA7"
                                strVR = "380-3-60             -TA7"
                            Case "TW5"
                                strVR = "200/230-3-60         -TW5"
                            Case "TKC"
                                strVR = "208/230-3-60         -TKC"
                            Case "EWD"
                                strVR = "460-3-60             -EWD"
                            Case "EWE"
                                strVR = "575-3-60             -EWE"
                            Case "AWD"
                                strVR = "460-3-60       -AWD"
                            Case "BWD"
                                strVR = "440/480-3-60       -BWD"
                            Case "EWD"
                                strVR = "440/480-3-60       -EWD"
                            Case "OPE"
                                strVR = "440/480-3-60       -OPE"
                            Case "BWX"
                                strVR = "380/420-3-60       -BWX"
                            Case "AWX"
                                strVR = "380-3-60             -AWX"
                            Case "EWN"
                                strVR = "250/280-3-60       -EWN"
                            Case "EWK"
                                strVR = "220/240-3-60       -EWK"
                            Case "BD9"
                                strVR = "460-3-60             -BD9"
                            Case "FSC" ' added for RAC.
                                strVR = "208/230-3-60       -FSC"
                            Case Else
                                ' Example: "MWZ" is listed only under 50 Hz, so Hertz "60", Phase
                                ' "3" with "MWZ" gives this error text. Hertz "50" with the same
                                ' code gives "220/240-3-50       -MWZ".
                                strVR = "Error Voltage Not Found"
                        End Select

                End Select
            ' The 50 Hz lists are separate from the 60 Hz ones. A code added under one frequency
            ' is unknown under the other and gives the error text there.
            Case "50"
                ' A code's 50 Hz text cannot be worked out from its 60 Hz entry. "PFV" prints
                ' 208/230 at 60 Hz but 200 at 50 Hz, and "CAA" prints 115 at 60 Hz but 100 at 50
                ' Hz.
                Select Case Phase
                    Case "1"
                        Select Case Volts
                            Case "PFV"
                                strVR = "200-1-50             -PFV"
                            Case "PFT"
                                strVR = "200-1-50             -PFT"
                            Case "PFJ"
                                strVR = "220/240-1-50       -PFJ"
                            Case "PFZ"
                                strVR = "220/240-1-50       -PFZ"
                            Case "PAJ"
                                strVR = "220/240-1-50       -PAJ"
                            Case "IAV"
                                strVR = "200-1-50             -IAV"
                            Case "IAZ"
                                strVR = "220/240-1-50       -IAZ"
                            Case "IAF"
                                strVR = "115-1-50             -IAF"
                            Case "IAG"
                                ' Product type "A" prints 220/240, and every other type, including
                                ' an empty one, prints 230.
                                If ProdType = "A" Then '02/11/09
                                    strVR = "220/240-1-50       -IAG"
                                Else
                                    strVR = "230-1-50             -IAG"
                                End If

                            Case "CAG"
                                strVR = "230-1-50             -CAG"
                            Case "CFG"
                                strVR = "230-1-50             -CFG"
                            Case "PFG"
                                strVR = "230-1-50             -PFG"
                            Case "CAA"
                                strVR = "100-1-50             -CAA"
                            Case "CAB"
                                strVR = "200/240-1-50       -CAB"
                            Case "IAB"
                                strVR = "200/240-1-50       -IAB"
                            Case "CAF"
                                strVR = "115-1-50             -CAF"
                            Case "CFZ"
                                strVR = "220/240-1-50       -CFZ"
                            Case "CAS"
                                ' Only product type "Z" prints 220, and all other types print 240.
                                If ProdType = "Z" Then '03/12/09
                                    strVR = "220-1-50             -CAS"
                                Else
                                    strVR = "240-1-50             -CAS"
                                End If
                            Case "CAV"
                                ' Product type "A" prints 200 alone, and every other type prints
                                ' 200/220.
                                If ProdType = "A" Then
                                    strVR = "200-1-50             -CAV"
                                Else
                                    strVR = "200/220-1-50       -CAV"
                                End If
                            Case "CAZ"
                                strVR = "220/240-1-50       -CAZ"
                            Case "PAV"
                                strVR = "200-1-50             -PAV"
                            Case "PAA"
                                strVR = "100-1-50             -PAA"
                            Case "PFA"
                                strVR = "100-1-50             -PFA"
                            Case "PAZ"
                                strVR = "220/240-1-50       -PAZ"
                            Case "SAZ"
                                strVR = "220/240-1-50       -SAZ"
                            Case "PFS"
                                strVR = "220-1-50             -PFS"
                            Case "PFI"
                                ' "PFI" and "PAI" appear only in this 50 Hz list, so the 208/230
                                ' rating they print here is never produced for them at 60 Hz.
                                strVR = "208/230-1-50         -PFI"
                            Case "PAI"
                                strVR = "208/230-1-50         -PAI"
                            Case "PAG"
                                strVR = "230-1-50           -PAG"
                            Case "IAA"
                                strVR = "100-1-50             -IAA"
                            Case "PFX"
                                strVR = "240-1-50             -PFX"
                            Case Else
                                strVR = "Error Voltage Not Found"
                        End Select

                    Case "3"
                        Select Case Volts
                            Case "TFD"
                                strVR = "380/420-3-50       -TFD"
                            Case "TED"
                                strVR = "380/420-3-50       -TED"
                            Case "TXD"
                                strVR = "380/420-3-50       -TXD"
                            Case "TSD"
                                strVR = "380/420-3-50       -TSD"
                            Case "TWD"
                                strVR = "380/420-3-50       -TWD"
                            Case "MWD"
                                strVR = "380/420-3-50       -MWD"
                            Case "MWZ"
                                strVR = "220/240-3-50       -MWZ"
                            Case "TF5"
                                ' Only "H" prints 200/240. "Z" and every other type print 200/220.
                                If ProdType = "H" Then
                                    strVR = "200/240-3-50       -TF5"
                                ElseIf ProdType = "Z" Then
                                    strVR = "200/220-3-50       -TF5"
                                Else
                                    strVR = "200/220-3-50       -TF5"
                                End If
                            Case "TX5"
                                strVR = "200/220-3-50       -TX5"
                            Case "TFE"
                                strVR = "500-3-50             -TFE"
                            Case "TWE"
                                strVR = "500-3-50             -TWE"
                            Case "TFC"
                                ' Both "A" and "S" print 200, and every other type prints 200/220.
                                If ProdType = "A" Or ProdType = "S" Then
                                    strVR = "200-3-50             -TFC"
                                Else
                                    strVR = "200/220-3-50       -TFC"
                                End If
                            Case "TEC"
                                strVR = "200-3-50             -TEC"
                            Case "TE5"
                                strVR = "200/220-3-50       -TE5"
                            Case "TWC"
                                ' Only "A" prints 200 here, so "S" gets 200/220 for this code even
                                ' though it gets 200 for "TFC".
                                If ProdType = "A" Then
                                    strVR = "200-3-50             -TWC"
                                Else
                                    strVR = "200/220-3-50       -TWC"
                                End If
                            Case "TW5"
                                strVR = "200/220-3-50       -TW5"
                            Case "TWR"
                                strVR = "200/240-3-50       -TWR"
                            Case "TFM"
                                strVR = "380/420-3-50       -TFM"
                            Case "ES8"
                                strVR = "200/346-3-50       -ES8"
                            Case "TSE"
                                strVR = "500-3-50             -TSE"
                            Case "EW8"
                                strVR = "200/346-3-50       -EW8"
                            Case "ESL"
                                ' "ESL" names three voltages, and neither "ESL" nor "ESM" is
                                ' listed at 60 Hz, so both give the error text there.
                                strVR = "210/240/380-3-50   -ESL"
                            Case "ESM"
                                strVR = "380/420-3-50       -ESM"
                            Case "FSD"
                                strVR = "380/420-3-50       -FSD"
                            Case "FSM"
                                strVR = "380/420-3-50       -FSM"
                            Case "TSK"
                                strVR = "200/380/400-3-50   -TSK"
                            Case "TSN"
                                strVR = "200/400-3-50       -TSN"
                            Case "TAC"
                                strVR = "200/220-3-50       -TAC"
                            Case "TAD"
                                strVR = "380/420-3-50       -TAD"
                            Case "TAU"
                                strVR = "200-3-50             -TAU"
                            Case "TF9"
                                strVR = "415-3-50             -TF9"
                            Case "TFU"
                                strVR = "200-3-50             -TFU"
                            Case "TSU"
                                strVR = "200-3-50             -TSU"
                            Case "TAE"
                                strVR = "500-3-50             -TAE"
                            Case "FSR"
                                strVR = "200/240-3-50       -FSR"
                            Case "THC"
                                strVR = "200/220-3-50       -THC"
                            Case "THD"
                                strVR = "380/420-3-50       -THD"
                            Case "THE"
                                strVR = "500-3-50             -THE"
                            Case "TLC"
                                strVR = "200/220-3-50       -TLC"
                            Case "TLD"
                                strVR = "380/420-3-50       -TLD"
                            Case "TLE"
                                strVR = "500-3-50             -TLE"
                            Case "TFP"
                                strVR = "380-3-50             -TFP"
                            Case "TKR"
                                strVR = "200/240-3-50       -TKR"
                            Case "AWM"
                                strVR = "380/420-3-50       -AWM"
                            Case "TWM"
                                strVR = "380/420-3-50       -TWM"
                            Case "AWD"
                                strVR = "380/420-3-50       -AWD"
                            Case "AWY"
                                ' "AWY", "BWY", "EWY" and "TWY" share the 500/550 range and appear
                                ' only under 50 Hz.
                                strVR = "500/550-3-50       -AWY"
                            Case "BWY"
                                strVR = "500/550-3-50       -BWY"
                            Case "EWY"
                                strVR = "500/550-3-50       -EWY"
                            Case "TWY"
                                strVR = "500/550-3-50       -TWY"
                            Case "OPE"
                                strVR = "380/420-3-50       -OPE"
                            Case "BWM"
                                strVR = "380/420-3-50       -BWM"
                            Case "AWR"
                                strVR = "220/240-3-50       -AWR"
                            Case "EWL"
                                strVR = "220/240-3-50       -EWL"
                            Case "BWR"
                                strVR = "220/240-3-50       -BWR"
                            Case "EWM"
                                strVR = "380/420-3-50       -EWM"
                            Case "FXD"
                                strVR = "380/420-3-50       -FXD"
                            Case "TFR"
                                strVR = "220/240-3-50       -TFR"
                            Case "TXE"
                                strVR = "500-3-50             -TXE"
                            Case Else
                                ' Example: Volts "TF9" with Hertz "60" and Phase "3" ends at the
                                ' 60 Hz error text, since "TF9" is listed only in this block,
                                ' where it prints "415-3-50             -TF9".
                                strVR = "Error Voltage Not Found"
                        End Select

                End Select
            ' Frequencies "47" and "70" carry a speed rating instead of volts and ignore Phase.
            ' "42C" prints 2800 RPM at "47" and 4200 RPM at "70". With no Case Else, any other
            ' code gives Nothing.
            Case "47"
                ' "42C" is the only code in these two blocks and appears under no other frequency,
                ' so "42C" at "60" or "50" gives the error text.
                Select Case Volts
                    Case "42C"
                        strVR = "2800 RPM             -42C"

                End Select
            Case "70"
                Select Case Volts
                    Case "42C"
                        ' Like the volt ratings, both speed texts end in a dash and the code, and
                        ' "2800 RPM" and "4200 RPM" have the same width, so their dashes line up.
                        strVR = "4200 RPM             -42C"

                End Select
        End Select
        ' This runs after the whole lookup and overwrites its result, including the error text or
        ' Nothing. Product type "V" therefore always prints a speed rating, and Volts and Phase
        ' have no effect for it.
        If ProdType = "V" Then
            ' Debug.Print writes only in builds with DEBUG defined. It has no effect on the
            ' returned text.
            Debug.Print(Hertz)
            ' Hertz "90" and "12" match no Case of the first Select, so strVR is still Nothing
            ' when this block runs. These values give text only for ProdType "V" and return
            ' Nothing for any other type. Example: ProdType "V", Hertz "47", Volts "42C" first
            ' gets "2800 RPM             -42C" and then "1200 RPM               ", which drops the
            ' code suffix.
            Select Case Hertz
                ' Only Hertz "90" prints 900 RPM. Every other value, including "60" or "50", ends
                ' at 1200 RPM.
                Case "90"
                    ' The leading space makes this text the same length as the 1200 RPM text.
                    strVR = " 900 RPM               "
                Case "12"
                    ' The "V" texts end in spaces with no dash or code, unlike each rating from
                    ' the lookup above, so a caller that reads the code after the last dash finds
                    ' none here.
                    strVR = "1200 RPM               "
                ' This gives the same text as Case "12", so any unlisted frequency also prints
                ' 1200 RPM.
                Case Else
                    ' A Hertz of Nothing or empty with ProdType "V" also lands here. Nothing
                    ' compares equal to "", which matches neither "90" nor "12", and the result is
                    ' "1200 RPM               ".
                    strVR = "1200 RPM               "
            End Select
        End If
        ' This may be Nothing when Hertz, Phase or the code under "0", "47" or "70" is not matched
        ' and ProdType is not "V".
        Return strVR
    End Function

End Class
