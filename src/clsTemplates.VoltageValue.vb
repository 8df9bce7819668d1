Partial Public Class clsTemplates

    ''' <summary>
    ''' Maps an option code, frequency, phase and product type to a rating label. The label is
    ''' voltage-phase-frequency, then padding spaces, then "-" and the option code, as in "460-3-60
    ''' -TFD". Padding widths differ between entries, so label length is not constant: the TFD label
    ''' is longer than "208/230-1-60       -PFV".
    ''' </summary>
    Public Function DetermineVoltageValue_(ByVal Volts As String, ByVal Hertz As String, ByVal Phase As String, ByVal ProdType As String) As String

        ' The lookup is keyed by Hertz, then Phase, then Volts, all as string matches, so "60.0"
        ' or " 60" never match "60". A code's label depends on all three keys. "TFD" gives
        ' "460-3-60" under "60" but "380/420-3-50" under "50". "BD9" at 60 gives "230-1-60" under
        ' Phase "1" but "460-3-60" under Phase "3". Phase is only checked under "60" and "50".
        Select Case Hertz
            ' Unlike the "60" and "50" branches, this branch has no Case Else. An unknown code
            ' under Hertz "0" therefore never produces the error text; only the Volts "BD2" entry
            ' sets a result here.
            Case "0"
                ' Only "BD2" is mapped here. Its label has no frequency field, and Phase is not
                ' checked.
                Select Case Volts
                    Case "BD2"
                        ' Split on "-", this label gives four fields: "680", "3", seven spaces and
                        ' "BD2". The frequency slot holds only padding where other labels put "60"
                        ' or "50". The whole label is 17 characters.
                        DetermineVoltageValue_ = "680-3-       -BD2"
                End Select
            ' Phase picks one of two code tables under "60", and a code is looked up only in the
            ' table for that Phase. So Hertz "60", Phase "1", Volts "TFD" ends in the error text,
            ' even though "TFD" is listed in the three-phase table.
            Case "60"
                Select Case Phase
                    Case "1"
                        ' Only the first Case whose text equals Volts runs, and control then
                        ' leaves the Select, so each entry sets the result once. A Volts of
                        ' Nothing compares like an empty string in Visual Basic, matches no code,
                        ' and ends in the error text.
                        Select Case Volts
                            Case "PFV"  'NorTh
                                ' Every mapped label ends with "-" and the three-character code of
                                ' its own Case, so the last four characters are fixed whatever the
                                ' padding. Here "208/230-1-60" is followed by seven spaces, which
                                ' gives 23 characters in all.
                                DetermineVoltageValue_ = "208/230-1-60       -PFV"
                            Case "PFJ" 'North
                                ' PFJ, PAJ and PFQ share the 265-volt single-phase rating, and
                                ' their labels differ only in the final three characters.
                                ' "265-1-60" plus 13 spaces plus "-PFJ" makes 25 characters.
                                DetermineVoltageValue_ = "265-1-60             -PFJ"
                            Case "PAJ" 'North
                                DetermineVoltageValue_ = "265-1-60             -PAJ"
                            Case "PFQ"
                                DetermineVoltageValue_ = "265-1-60             -PFQ"
                            Case "PFH"
                                ' The voltage text is copied into the label exactly as written,
                                ' with no normalising. A single "208" and the combined "208/230"
                                ' are separate ratings: PFH gives "208-1-60" while PFV gives
                                ' "208/230-1-60".
                                DetermineVoltageValue_ = "208-1-60             -PFH"
                            Case "PFB"
                                DetermineVoltageValue_ = "230-1-60             -PFB"
                            Case "IAB" 'North
                                DetermineVoltageValue_ = "230-1-60             -IAB"
                            Case "IAA"
                                ' Nine codes here map to 115 volts: IAA, IFA, PFA, SAA, CAA, PAA,
                                ' CFA, XAA and SEA. Under "50", IAA, PFA, CAA and PAA become 100
                                ' volts. IFA, SAA, CFA, XAA and SEA are not listed there, so they
                                ' end in the error text.
                                DetermineVoltageValue_ = "115-1-60             -IAA"
                            Case "IAH"
                                DetermineVoltageValue_ = "208-1-60             -IAH"
                            Case "IFA" 'North
                                DetermineVoltageValue_ = "115-1-60             -IFA"
                            Case "PFA" 'North
                                DetermineVoltageValue_ = "115-1-60             -PFA"
                            Case "IAV" 'North
                                DetermineVoltageValue_ = "208/230-1-60       -IAV"
                            Case "SAA"
                                DetermineVoltageValue_ = "115-1-60             -SAA"
                            Case "CAA"
                                DetermineVoltageValue_ = "115-1-60             -CAA"
                            Case "CAV"
                                DetermineVoltageValue_ = "208/230-1-60       -CAV"
                            Case "CAH"
                                DetermineVoltageValue_ = "208-1-60             -CAH"
                            Case "CSV"
                                DetermineVoltageValue_ = "208/230-1-60       -CSV"
                            Case "PAA"
                                DetermineVoltageValue_ = "115-1-60             -PAA"
                            Case "PAV"
                                DetermineVoltageValue_ = "208/230-1-60       -PAV"
                            Case "SAV"
                                DetermineVoltageValue_ = "208/230-1-60       -SAV"
                            Case "CAB" 'North
                                ' CAB and IAB both give 230 volts at 60 Hz. Under "50" both give
                                ' the combined 200/240 group, so the same code changes from a
                                ' single voltage to a pair when Hertz changes.
                                DetermineVoltageValue_ = "230-1-60             -CAB"
                            Case "CFB"
                                DetermineVoltageValue_ = "230-1-60             -CFB"
                            Case "CFA"
                                DetermineVoltageValue_ = "115-1-60             -CFA"
                            Case "CFV"
                                DetermineVoltageValue_ = "208/230-1-60       -CFV"
                            Case "XAA"
                                DetermineVoltageValue_ = "115-1-60             -XAA"
                            Case "XAB"
                                DetermineVoltageValue_ = "230-1-60             -XAB"
                            Case "PKB"
                                DetermineVoltageValue_ = "230-1-60             -PKB"
                            Case "SEA"
                                DetermineVoltageValue_ = "115-1-60             -SEA"
                            ' Of the single-phase codes at 60 Hz, only BD9 is also listed in the
                            ' three-phase table below. The Phase value alone decides which of its
                            ' two labels is returned.
                            Case "BD9"
                                DetermineVoltageValue_ = "230-1-60             -BD9"
                            ' Volts is compared as a String, so "1E9" matches only those three
                            ' characters and is never read as a number. A Volts of "1000000000"
                            ' finds no entry and ends in the error text.
                            Case "1E9"
                                DetermineVoltageValue_ = "230-1-60             -1E9"
                            ' The error text is produced only when Hertz and Phase matched but
                            ' Volts did not. It carries no code suffix, and it is still replaced
                            ' when ProdType is "V".
                            Case Else
                                DetermineVoltageValue_ = "Error Voltage Not Found"
                        End Select
                    ' Three-phase labels carry a voltage group of one to three values joined by
                    ' "/", such as "460", "208/230" or "208/230/460". Each group is still followed
                    ' by "-3-60" and the padded code.
                    Case "3"
                        Select Case Volts
                            Case "TFD" 'North
                                ' TFD, TED, TXD, TSD and TWD all give 460 volts here and 380/420
                                ' under "50". For these codes, changing Hertz changes only the
                                ' voltage group and the frequency field of the label.
                                DetermineVoltageValue_ = "460-3-60             -TFD"
                            Case "TED"
                                DetermineVoltageValue_ = "460-3-60             -TED"
                            Case "TE5"
                                ' TE5 gives "200/230", while TEC and TFC give "208/230". The
                                ' 5-ending codes TE5, TF5, TX5 and TW5 all carry the 200/230
                                ' group, and the C-ending codes in this table carry 208/230.
                                DetermineVoltageValue_ = "200/230-3-60       -TE5"
                            Case "TEE"
                                ' TEE gives 575 volts at 60 Hz, but the "50" three-phase table
                                ' does not list it. So Hertz "50", Phase "3", Volts "TEE" ends in
                                ' the error text.
                                DetermineVoltageValue_ = "575-3-60             -TEE"
                            Case "TXD"
                                DetermineVoltageValue_ = "460-3-60             -TXD"
                            Case "TSD"
                                DetermineVoltageValue_ = "460-3-60             -TSD"
                            Case "TWD"
                                DetermineVoltageValue_ = "460-3-60             -TWD"
                            Case "MW7"
                                DetermineVoltageValue_ = "380-3-60             -MW7"
                            Case "MWD"
                                DetermineVoltageValue_ = "460-3-60             -MWD"
                            Case "TF5"
                                DetermineVoltageValue_ = "200/230-3-60       -TF5"
                            Case "TX5"
                                DetermineVoltageValue_ = "200/230-3-60       -TX5"
                            Case "TFE"
                                DetermineVoltageValue_ = "575-3-60             -TFE"
                            Case "AWC"
                                ' AWC and BWC both give 208/230 here, and neither appears under
                                ' "50". A lookup with Hertz "50" for either code returns the error
                                ' text, not a converted rating.
                                DetermineVoltageValue_ = "208/230-3-60       -AWC"
                            Case "BWC"
                                DetermineVoltageValue_ = "208/230-3-60       -BWC"
                            Case "TFC"
                                DetermineVoltageValue_ = "208/230-3-60       -TFC"
                            Case "TEC"
                                DetermineVoltageValue_ = "208/230-3-60       -TEC"
                            Case "TWC"
                                DetermineVoltageValue_ = "208/230-3-60       -TWC"
                            Case "ES8"
                                ' This label holds two voltage groups, "200/220" and "380", so it
                                ' has one more "-"-separated field than the usual
                                ' voltage-phase-frequency-code layout. The EW8 entry below has the
                                ' same shape.
                                DetermineVoltageValue_ = "200/220-380-3-60   -ES8"
                            Case "ESX"
                                ' The ESX label pads "380-3-60" with 11 spaces, two fewer than TF7
                                ' just below. The labels are therefore 23 and 25 characters long
                                ' even though their voltage text is the same.
                                DetermineVoltageValue_ = "380-3-60           -ESX"
                            Case "TSE"
                                DetermineVoltageValue_ = "575-3-60             -TSE"
                            Case "TEE"
                                DetermineVoltageValue_ = "575-3-60             -TEE"
                            Case "TWE"
                                DetermineVoltageValue_ = "575-3-60             -TWE"
                            Case "EW8"
                                DetermineVoltageValue_ = "200/220-380-3-60   -EW8"
                            Case "TF7"
                                DetermineVoltageValue_ = "380-3-60             -TF7"
                            Case "TE7"
                                DetermineVoltageValue_ = "380-3-60             -TE7"
                            Case "TX7"
                                DetermineVoltageValue_ = "380-3-60             -TX7"
                            Case "TW7"
                                DetermineVoltageValue_ = "380-3-60             -TW7"
                            Case "FSD"
                                DetermineVoltageValue_ = "460-3-60             -FSD"
                            Case "FSU"
                                ' FSU, FXU, TAU, TFU and TSU all give a plain "200" rather than a
                                ' 200/230 group. Under "50", TAU, TFU and TSU keep 200, while FSU
                                ' and FXU are not listed there.
                                DetermineVoltageValue_ = "200-3-60             -FSU"
                            Case "FWC"
                                DetermineVoltageValue_ = "208/230-3-60       -FWC"
                            Case "FWD"
                                DetermineVoltageValue_ = "460-3-60             -FWD"
                            Case "FXD"
                                DetermineVoltageValue_ = "460-3-60             -FXD"
                            Case "FXU"
                                DetermineVoltageValue_ = "200-3-60             -FXU"
                            Case "TS7"
                                DetermineVoltageValue_ = "380-3-60             -TS7"
                            Case "TSK"
                                ' The three voltages are joined by "/", so, unlike ES8, this label
                                ' still splits on "-" into the usual four fields: "208/230/460",
                                ' "3", "60" with three spaces, and "TSK".
                                DetermineVoltageValue_ = "208/230/460-3-60   -TSK"
                            Case "TSN"
                                DetermineVoltageValue_ = "230/460-3-60       -TSN"
                            Case "TXE"
                                DetermineVoltageValue_ = "575-3-60             -TXE"
                            Case "TXK"
                                DetermineVoltageValue_ = "208/230/460-3-60   -TXK"
                            Case "TXN"
                                DetermineVoltageValue_ = "230/460-3-60       -TXN"
                            Case "TWK"
                                DetermineVoltageValue_ = "208/230/460-3-60   -TWK"
                            Case "TAC"
                                DetermineVoltageValue_ = "208/230-3-60       -TAC"
                            Case "TAD"
                                DetermineVoltageValue_ = "460-3-60             -TAD"
                            Case "TAE"
                                DetermineVoltageValue_ = "575-3-60             -TAE"
                            Case "TAU"
                                DetermineVoltageValue_ = "200-3-60             -TAU"
                            Case "TFU"
                                DetermineVoltageValue_ = "200-3-60             -TFU"
                            Case "TFE"
                                DetermineVoltageValue_ = "575-3-60             -TFE"
                            Case "TH7"
                                DetermineVoltageValue_ = "380-3-60             -TH7"
                            Case "THC"
                                DetermineVoltageValue_ = "208/230-3-60       -THC"
                            Case "THD"
                                DetermineVoltageValue_ = "460-3-60             -THD"
                            Case "THE"
                                DetermineVoltageValue_ = "575-3-60             -THE"
                            Case "TLC"
                                DetermineVoltageValue_ = "208/230-3-60       -TLC"
                            Case "TLD"
                                DetermineVoltageValue_ = "460-3-60             -TLD"
                            Case "TLE"
                                DetermineVoltageValue_ = "575-3-60             -TLE"
                            Case "TSU"
                                DetermineVoltageValue_ = "200-3-60             -TSU"
                            Case "TSC"
                                DetermineVoltageValue_ = "208/230-3-60         -TSC"
                            Case "TA7"
                                DetermineVoltageValue_ = "380-3-60             -TA7"
                            Case "TW5"
                                DetermineVoltageValue_ = "200/230-3-60         -TW5"
                            Case "TKC"
                                DetermineVoltageValue_ = "208/230-3-60         -TKC"
                            Case "EWD"
                                DetermineVoltageValue_ = "460-3-60             -EWD"
                            Case "EWE"
                                DetermineVoltageValue_ = "575-3-60             -EWE"
                            Case "AWD"
                                DetermineVoltageValue_ = "460-3-60       -AWD"
                            Case "BWD"
                                ' BWD gives 440/480 while AWD just above gives 460, so codes that
                                ' share a final letter do not share a rating. Each label has to be
                                ' read from its own entry.
                                DetermineVoltageValue_ = "440/480-3-60       -BWD"
                            Case "EWD"
                                DetermineVoltageValue_ = "440/480-3-60       -EWD"
                            Case "OPE"
                                DetermineVoltageValue_ = "440/480-3-60       -OPE"
                            Case "BWX"
                                DetermineVoltageValue_ = "380/420-3-60       -BWX"
                            Case "AWX"
                                DetermineVoltageValue_ = "380-3-60             -AWX"
                            Case "EWN"
                                ' EWN and EWK carry groups that appear nowhere else in the 60 Hz
                                ' three-phase table: 250/280 and 220/240.
                                DetermineVoltageValue_ = "250/280-3-60       -EWN"
                            Case "EWK"
                                DetermineVoltageValue_ = "220/240-3-60       -EWK"
                            Case "BD9"
                                DetermineVoltageValue_ = "460-3-60             -BD9"
                            Case "FSC"
                                DetermineVoltageValue_ = "208/230-3-60       -FSC"
                            Case Else
                                DetermineVoltageValue_ = "Error Voltage Not Found"
                        End Select
                End Select
            ' Under "50", ProdType changes the result for six codes: IAG, CAS and CAV in
            ' single-phase, and TF5, TFC and TWC in three-phase. No entry under any other Hertz
            ' reads ProdType before the final "V" check.
            Case "50"
                Select Case Phase
                    Case "1"
                        Select Case Volts
                            Case "PFV" 'North
                                ' PFV gives plain 200 here against 208/230 at 60 Hz. So Hertz
                                ' "50", Phase "1", Volts "PFV" returns "200-1-50" followed by 13
                                ' spaces and "-PFV".
                                DetermineVoltageValue_ = "200-1-50             -PFV"
                            Case "PFT" 'North
                                DetermineVoltageValue_ = "200-1-50             -PFT"
                            Case "PFJ" 'North
                                ' PFJ and PAJ, which share the 265-volt label at 60 Hz, both give
                                ' 220/240 under "50".
                                DetermineVoltageValue_ = "220/240-1-50       -PFJ"
                            Case "PFZ" 'North
                                DetermineVoltageValue_ = "220/240-1-50       -PFZ"
                            Case "PAJ" 'North
                                DetermineVoltageValue_ = "220/240-1-50       -PAJ"
                            Case "IAV" 'North
                                DetermineVoltageValue_ = "200-1-50             -IAV"
                            Case "IAZ" 'North
                                DetermineVoltageValue_ = "220/240-1-50       -IAZ"
                            Case "IAF" 'North
                                DetermineVoltageValue_ = "115-1-50             -IAF"
                            Case "IAG" 'North
                                ' ProdType picks between two ratings for the same code and
                                ' frequency. "A" gives 220/240, and every other value gives 230.
                                If ProdType = "A" Then
                                    DetermineVoltageValue_ = "220/240-1-50       -IAG"
                                Else
                                    ' Any ProdType other than "A" lands here, including an empty
                                    ' string or Nothing, because neither equals "A". Hertz "50",
                                    ' Phase "1", Volts "IAG", ProdType "B" returns "230-1-50"
                                    ' padded with "-IAG".
                                    DetermineVoltageValue_ = "230-1-50             -IAG"
                                End If
                            Case "CAG" 'North
                                DetermineVoltageValue_ = "230-1-50             -CAG"
                            Case "CFG" 'North
                                DetermineVoltageValue_ = "230-1-50             -CFG"
                            Case "PFG" 'North
                                DetermineVoltageValue_ = "230-1-50             -PFG"
                            Case "CAA" 'North
                                DetermineVoltageValue_ = "100-1-50             -CAA"
                            Case "CAB"
                                DetermineVoltageValue_ = "200/240-1-50       -CAB"
                            Case "IAB" 'North
                                DetermineVoltageValue_ = "200/240-1-50       -IAB"
                            Case "CAF"
                                DetermineVoltageValue_ = "115-1-50             -CAF"
                            Case "CFZ" 'North
                                DetermineVoltageValue_ = "220/240-1-50       -CFZ"
                            Case "CAS"
                                ' "Z" gives 220, and any other ProdType gives 240.
                                If ProdType = "Z" Then
                                    DetermineVoltageValue_ = "220-1-50             -CAS"
                                Else
                                    DetermineVoltageValue_ = "240-1-50             -CAS"
                                End If
                            Case "CAV"
                                ' "A" gives 200, and any other ProdType gives 200/220.
                                If ProdType = "A" Then
                                    DetermineVoltageValue_ = "200-1-50             -CAV"
                                Else
                                    DetermineVoltageValue_ = "200/220-1-50       -CAV"
                                End If
                            Case "CAZ"
                                DetermineVoltageValue_ = "220/240-1-50       -CAZ"
                            Case "PAV"
                                DetermineVoltageValue_ = "200-1-50             -PAV"
                            Case "PAA"
                                DetermineVoltageValue_ = "100-1-50             -PAA"
                            Case "PFA"
                                DetermineVoltageValue_ = "100-1-50             -PFA"
                            Case "PAZ"
                                DetermineVoltageValue_ = "220/240-1-50       -PAZ"
                            Case "SAZ"
                                DetermineVoltageValue_ = "220/240-1-50       -SAZ"
                            Case "PFS"
                                DetermineVoltageValue_ = "220-1-50             -PFS"
                            Case "PFI"
                                ' PFI and PAI keep a 208/230 group even at 50 Hz, while most other
                                ' single-phase codes here use 100, 115, 200, 220, 230, 240 or a
                                ' 2xx/2xx pair.
                                DetermineVoltageValue_ = "208/230-1-50         -PFI"
                            Case "PAI"
                                DetermineVoltageValue_ = "208/230-1-50         -PAI"
                            Case "PAG"
                                DetermineVoltageValue_ = "230-1-50           -PAG"
                            Case "IAA"
                                DetermineVoltageValue_ = "100-1-50             -IAA"
                            Case "PFX"
                                ' PFX is listed only under "50". At 60 Hz, Phase "1", it finds no
                                ' entry and returns the error text.
                                DetermineVoltageValue_ = "240-1-50             -PFX"
                            Case Else
                                DetermineVoltageValue_ = "Error Voltage Not Found"
                        End Select
                    ' Ratings usually differ from the same code at 60 Hz. For example, TFE, TSE,
                    ' TAE, THE, TLE, TXE and TWE give 575 there and 500 here.
                    Case "3"
                        Select Case Volts
                            Case "TFD"
                                DetermineVoltageValue_ = "380/420-3-50       -TFD"
                            Case "TED"
                                DetermineVoltageValue_ = "380/420-3-50       -TED"
                            Case "TXD"
                                DetermineVoltageValue_ = "380/420-3-50       -TXD"
                            Case "TSD"
                                DetermineVoltageValue_ = "380/420-3-50       -TSD"
                            Case "TWD"
                                DetermineVoltageValue_ = "380/420-3-50       -TWD"
                            Case "MWD"
                                DetermineVoltageValue_ = "380/420-3-50       -MWD"
                            Case "MWZ" 'North
                                DetermineVoltageValue_ = "220/240-3-50       -MWZ"
                            Case "TF5"
                                ' Only "H" changes the rating, to 200/240. "Z" and all other
                                ' product types get the same 200/220 label.
                                If ProdType = "H" Then
                                    DetermineVoltageValue_ = "200/240-3-50       -TF5"
                                ElseIf ProdType = "Z" Then
                                    DetermineVoltageValue_ = "200/220-3-50       -TF5"
                                Else
                                    DetermineVoltageValue_ = "200/220-3-50       -TF5"
                                End If
                            Case "TX5"
                                DetermineVoltageValue_ = "200/220-3-50       -TX5"
                            Case "TFE"
                                DetermineVoltageValue_ = "500-3-50             -TFE"
                            Case "TWE"
                                DetermineVoltageValue_ = "500-3-50             -TWE"
                            Case "TFC"
                                ' "A" and "S" both give 200, and all other product types give
                                ' 200/220.
                                If ProdType = "A" Or ProdType = "S" Then
                                    DetermineVoltageValue_ = "200-3-50             -TFC"
                                Else
                                    DetermineVoltageValue_ = "200/220-3-50       -TFC"
                                End If
                            Case "TEC"
                                DetermineVoltageValue_ = "200-3-50             -TEC"
                            Case "TE5"
                                DetermineVoltageValue_ = "200/220-3-50       -TE5"
                            Case "TWC"
                                ' Only "A" gives 200 here. Unlike TFC above, "S" gets 200/220.
                                If ProdType = "A" Then
                                    DetermineVoltageValue_ = "200-3-50             -TWC"
                                Else
                                    DetermineVoltageValue_ = "200/220-3-50       -TWC"
                                End If
                            Case "TW5"
                                DetermineVoltageValue_ = "200/220-3-50       -TW5"
                            Case "TWR" 'North
                                DetermineVoltageValue_ = "200/240-3-50       -TWR"
                            Case "TFM" 'North
                                DetermineVoltageValue_ = "380/420-3-50       -TFM"
                            Case "ES8"
                                ' At 50 Hz, ES8 carries a single "/" group, "200/346". Unlike its
                                ' 60 Hz label, it splits on "-" into the usual four fields, and
                                ' EW8 below has the same shape.
                                DetermineVoltageValue_ = "200/346-3-50       -ES8"
                            Case "TSE"
                                DetermineVoltageValue_ = "500-3-50             -TSE"
                            Case "EW8"
                                DetermineVoltageValue_ = "200/346-3-50       -EW8"
                            Case "ESL" 'North
                                ' ESL is the only three-voltage group in this table apart from
                                ' TSK. Its "210/240/380" adds 11 characters before "-3-50".
                                DetermineVoltageValue_ = "210/240/380-3-50   -ESL"
                            Case "ESM" 'North
                                DetermineVoltageValue_ = "380/420-3-50       -ESM"
                            Case "FSD"
                                DetermineVoltageValue_ = "380/420-3-50       -FSD"
                            Case "FSM" 'North
                                DetermineVoltageValue_ = "380/420-3-50       -FSM"
                            Case "TSK"
                                ' TSK keeps three voltages at both frequencies, but the values
                                ' change: "200/380/400" here against "208/230/460" at 60 Hz.
                                DetermineVoltageValue_ = "200/380/400-3-50   -TSK"
                            Case "TSN"
                                DetermineVoltageValue_ = "200/400-3-50       -TSN"
                            Case "TAC"
                                DetermineVoltageValue_ = "200/220-3-50       -TAC"
                            Case "TAD"
                                DetermineVoltageValue_ = "380/420-3-50       -TAD"
                            Case "TAU"
                                DetermineVoltageValue_ = "200-3-50             -TAU"
                            Case "TF9"
                                ' TF9 is listed only under "50", so Hertz "60", Phase "3", Volts
                                ' "TF9" ends in the error text.
                                DetermineVoltageValue_ = "415-3-50             -TF9"
                            Case "TFU"
                                DetermineVoltageValue_ = "200-3-50             -TFU"
                            Case "TSU"
                                DetermineVoltageValue_ = "200-3-50             -TSU"
                            Case "TAE"
                                DetermineVoltageValue_ = "500-3-50             -TAE"
                            Case "FSR"
                                DetermineVoltageValue_ = "200/240-3-50       -FSR"
                            Case "THC"
                                DetermineVoltageValue_ = "200/220-3-50       -THC"
                            Case "THD"
                                DetermineVoltageValue_ = "380/420-3-50       -THD"
                            Case "THE"
                                DetermineVoltageValue_ = "500-3-50             -THE"
                            Case "TLC"
                                DetermineVoltageValue_ = "200/220-3-50       -TLC"
                            Case "TLD"
                                DetermineVoltageValue_ = "380/420-3-50       -TLD"
                            Case "TLE"
                                DetermineVoltageValue_ = "500-3-50             -TLE"
                            Case "TFP" 'North
                                DetermineVoltageValue_ = "380-3-50             -TFP"
                            Case "TKR"
                                DetermineVoltageValue_ = "200/240-3-50       -TKR"
                            Case "AWM"
                                DetermineVoltageValue_ = "380/420-3-50       -AWM"
                            Case "TWM"
                                DetermineVoltageValue_ = "380/420-3-50       -TWM"
                            Case "AWD"
                                DetermineVoltageValue_ = "380/420-3-50       -AWD"
                            Case "AWY"
                                ' AWY, BWY, EWY and TWY all give 500/550, and none of them is
                                ' listed under "60". So the same code with Hertz "60" and Phase
                                ' "3" returns the error text.
                                DetermineVoltageValue_ = "500/550-3-50       -AWY"
                            Case "BWY"
                                DetermineVoltageValue_ = "500/550-3-50       -BWY"
                            Case "EWY"
                                DetermineVoltageValue_ = "500/550-3-50       -EWY"
                            Case "TWY"
                                DetermineVoltageValue_ = "500/550-3-50       -TWY"
                            Case "OPE"
                                DetermineVoltageValue_ = "380/420-3-50       -OPE"
                            Case "BWM"
                                DetermineVoltageValue_ = "380/420-3-50       -BWM"
                            Case "AWR"
                                ' AWR, BWR, EWL, TFR and MWZ share the 220/240 group in this
                                ' table.
                                DetermineVoltageValue_ = "220/240-3-50       -AWR"
                            Case "EWL"
                                DetermineVoltageValue_ = "220/240-3-50       -EWL"
                            Case "BWR"
                                DetermineVoltageValue_ = "220/240-3-50       -BWR"
                            Case "EWM"
                                DetermineVoltageValue_ = "380/420-3-50       -EWM"
                            Case "FXD"
                                DetermineVoltageValue_ = "380/420-3-50       -FXD"
                            Case "TFR"
                                DetermineVoltageValue_ = "220/240-3-50       -TFR"
                            Case "TXE"
                                DetermineVoltageValue_ = "500-3-50             -TXE"
                            Case Else
                                DetermineVoltageValue_ = "Error Voltage Not Found"
                        End Select
                End Select
            ' Hertz values "47" and "70" select motor speed labels rather than voltage ratings.
            ' With Volts "42C" they give 2800 and 4200 RPM, whatever the Phase. Any other Volts
            ' leaves the result unassigned.
            Case "47"
                Select Case Volts
                    Case "42C"
                        ' "2800 RPM" plus 13 spaces plus "-42C" totals 25 characters. Unlike the
                        ' ProdType "V" speed labels, it keeps the code suffix.
                        DetermineVoltageValue_ = "2800 RPM             -42C"
                End Select

            Case "70"
                Select Case Volts
                    Case "42C"
                        ' Only Hertz chooses between the two 42C labels. Volts "42C" under "60" or
                        ' "50", with Phase "1" or "3", finds no entry and ends in the error text.
                        DetermineVoltageValue_ = "4200 RPM             -42C"
                End Select

        End Select

        ' This block runs after the frequency lookup and overwrites whatever that lookup set,
        ' including the error text. For ProdType "V" the result never depends on Volts or Phase:
        ' Hertz "60", Phase "3", Volts "TFD" gives "1200 RPM" followed by spaces, not "460-3-60
        ' -TFD". It must stay after the lookup, because placed before it the lookup would replace
        ' the speed label for any code it matches.
        If ProdType = "V" Then
            ' Hertz "47", Volts "42C", ProdType "V" first gets the 2800 RPM label from the lookup.
            ' This block then replaces it with the 1200 RPM label, because "47" is not "90".
            Select Case Hertz
                Case "90"
                    ' The leading space pads " 900" to the same four characters as "1200", so both
                    ' speed labels have the same length.
                    DetermineVoltageValue_ = " 900 RPM               "
                ' "12" and every other Hertz value, including "60" and "50", give the 1200 RPM
                ' label. Only "90" gives 900.
                Case "12"
                    DetermineVoltageValue_ = "1200 RPM               "
                Case Else
                    ' Case Else also catches Hertz values that no lookup branch handles, and
                    ' Nothing, since that equals neither "90" nor "12". So with ProdType "V" every
                    ' call returns a speed label and never Nothing.
                    DetermineVoltageValue_ = "1200 RPM               "
            End Select

        End If

        ' The function name is the result variable. Paths that assign nothing return Nothing
        ' rather than "Error Voltage Not Found". This happens for Hertz "0" with any Volts but
        ' "BD2", for Hertz "47" or "70" with any Volts but "42C", for Hertz "60" or "50" with a
        ' Phase other than "1" or "3", and for any other Hertz, unless ProdType is "V".
        Return DetermineVoltageValue_

    End Function
End Class
