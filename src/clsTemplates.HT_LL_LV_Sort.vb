' Picks a label template name and display text for a compressor from its product type letter,
' refrigerant code, model string and, in two of the three functions, an application code. Each
' function follows the same path: an outer Select on the trimmed product type, an inner Select on
' the trimmed, upper-cased refrigerant, then tests on model prefixes or on characters at fixed
' positions to choose among template names. The three functions share no state. Each builds a
' fresh five-slot array holding the template name, product literal, compressor literal and
' application literal in slots 0 to 3, and leaves slot 4 unfilled. An unknown product type yields
' "0" in slots 0, 2 and 3 and a message in slot 1.
Partial Public Class clsTemplates

    ''' <summary>
    ''' Model comes before Application here, while LV_Sort takes Application before Model, so
    ''' positional callers must match each signature. String locals start as Nothing, so a known
    ''' product type with an unlisted refrigerant returns Nothing in slots 0 to 2.
    ''' </summary>
    Public Function HT_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        ' Determine template file to use
        Dim Temp_File As String
        Dim Prod_lit As String
        Dim Comp_lit As String
        Dim AppLit As String
        ' A bound of 4 gives indices 0 through 4, but only 0 to 3 are assigned, so callers receive
        ' five entries and the last is always Nothing.
        Dim Labels(4) As String

        ' Application is compared as given, with no trimming or upper-casing. Any other code
        ' leaves AppLit as Nothing unless the unknown-product branch later sets it to "0".
        If Application = "H5" Then AppLit = "50% LOADED"
        If Application = "H3" Then AppLit = "33% UNLOADED"
        If Application = "H7" Then AppLit = "75% UNLOADED"

        ' ProdType is trimmed only; unlike the refrigerant, it is not upper-cased before matching.
        Select Case Trim(ProdType)
            Case "A"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Prod_lit = "COPELAWELD®  HCFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_22_Aspera"
                    Case "134A"
                        Prod_lit = "COPELAWELD®  HFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_134a_Aspera"
                    Case "450A"
                        Prod_lit = "VALRERIX®  HFO-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_450A_Aspera"
                    Case "513A"
                        Prod_lit = "VALRERIX®  HFO-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        ' The prefix test upper-cases the model first, so "are..." and "ARE..."
                        ' both pick the hermetic 513A template. Any other model reuses this
                        ' product type's 134a template.
                        If Model.ToUpper.StartsWith("ARE") Then
                            Temp_File = "HT_513A_Hermetic"
                        Else
                            Temp_File = "HT_134a_Aspera"
                        End If
                End Select

            Case "B"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        Prod_lit = "VALRERIX®  HFC-" & Refrigerant
                        Comp_lit = "SCREW COMPRESSOR"
                        Temp_File = "MT_134a_Screw"
                End Select

            Case "H"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Prod_lit = "COPELAWELD®  HCFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        ' Order matters: the four SR prefixes are tested before the bare "S" check
                        ' below, so "SRB..." gets HT_22_Hermetic_90 while "SXY..." gets
                        ' HT_22_Hermetic_25. A model shorter than three characters makes Mid
                        ' return fewer characters, which simply fails these tests.
                        If UCase(Mid(Model, 1, 3)) = "SRA" Or _
                           UCase(Mid(Model, 1, 3)) = "SRB" Or _
                           UCase(Mid(Model, 1, 3)) = "SRG" Or _
                           UCase(Mid(Model, 1, 3)) = "SRJ" Then
                            Temp_File = "HT_22_Hermetic_90"
                        ElseIf UCase(Mid(Model, 1, 1)) = "S" Then
                            Temp_File = "HT_22_Hermetic_25"
                        ElseIf UCase(Mid(Model, 1, 3)) = "JRL" Or _
                               UCase(Mid(Model, 1, 1)) = "Y" Or _
                               UCase(Mid(Model, 1, 1)) = "V" Or _
                               UCase(Mid(Model, 1, 1)) = "P" Then
                            Temp_File = "HT_22_Hermetic_90"
                        ElseIf UCase(Mid(Model, 1, 3)) = "JRH" Or _
                               UCase(Mid(Model, 1, 3)) = "JRF" Then
                            Temp_File = "HT_22_Hermetic_90_a"
                        Else
                            Temp_File = "HT_22_Hermetic"
                        End If

                    ' Both refrigerants share one template. Only the literal prefix differs, and
                    ' it is chosen by checking the normalised refrigerant value again.
                    Case "134A", "513A"
                        If UCase(Trim(Refrigerant)) = "513A" Then
                            Prod_lit = "COPELAWELD®  HFO-" & Refrigerant
                        Else
                            Prod_lit = "COPELAWELD®  HFC-" & Refrigerant
                        End If

                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_134a_Hermetic"

                    Case "12"
                        Prod_lit = "COPELAWELD®  CFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        ' JRE and JRL prefixes are checked before the single-letter prefixes. Any
                        ' other model, including an empty one, falls through to HT_12_Hermetic.
                        If UCase(Mid(Model, 1, 3)) = "JRE" Or _
                           UCase(Mid(Model, 1, 3)) = "JRL" Then
                            Temp_File = "HT_12_Hermetic_0"
                        ElseIf UCase(Mid(Model, 1, 1)) = "Y" Or _
                               UCase(Mid(Model, 1, 1)) = "V" Or _
                               UCase(Mid(Model, 1, 1)) = "S" Then
                            Temp_File = "HT_12_Hermetic_Y"
                        ElseIf UCase(Mid(Model, 1, 1)) = "D" Then
                            Temp_File = "HT_12_Hermetic_D"
                        Else
                            Temp_File = "HT_12_Hermetic"
                        End If

                    Case "404A"
                        Prod_lit = "COPELAWELD®  HFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_404A_Hermetic"

                    Case "407C"
                        Prod_lit = "COPELAWELD®  HFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_407C_Hermetic"
                    Case "450A"
                        Prod_lit = "COPELAWELD®  HFO-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_450A_Hermetic"
                    Case "513A"
                        Prod_lit = "COPELAWELD®  HFO-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_513A_Hermetic"

                End Select

            Case "S"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Prod_lit = "COPELAMETIC®  HCFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"

                        ' For refrigerant 22 the application code is tested before the model. With
                        ' H3, only a 9RP2 prefix changes the template; the 9R and NRB2 rules apply
                        ' only to other applications.
                        If Application = "H3" Then
                            If UCase(Left(Model, 4)) = "9RP2" Then
                                Temp_File = "HT_22_Semi-Herm_110_140"
                            Else
                                Temp_File = "HT_22_Semi-Herm_H3"
                            End If
                        ElseIf UCase(Left(Model, 2)) = "9R" Or UCase(Left(Model, 4)) = "NRB2" Then
                            Temp_File = "HT_22_Semi-Herm_9"
                        Else
                            Temp_File = "HT_22_Semi-Herm"
                        End If

                    Case "12"
                        ' Both branches set the same literals; only the template depends on
                        ' whether the model's first character is "9".
                        If UCase(Mid(Model, 1, 1)) = "9" Then
                            Prod_lit = "COPELAMETIC®  CFC-" & Refrigerant
                            Comp_lit = "COMPRESSOR"
                            Temp_File = "HT_12_Semi-Herm"

                        Else
                            Prod_lit = "COPELAMETIC®  CFC-" & Refrigerant
                            Comp_lit = "COMPRESSOR"
                            Temp_File = "HT_12_Semi-Herm_E"
                        End If
                    Case "134A"
                        Prod_lit = "COPELAMETIC®  HFC-" & Refrigerant
                        Comp_lit = "COMPRESSOR"
                        Temp_File = "HT_134a_Semi-Herm"


                End Select

            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        Prod_lit = "COPELAMETIC®  HFC-" & Refrigerant
                        Comp_lit = "DISCUS® COMPRESSOR"
                        Temp_File = "HT_134a_Discus"
                    Case "12"
                        Prod_lit = "COPELAMETIC®  CFC-" & Refrigerant
                        Comp_lit = "DISCUS® COMPRESSOR"
                        ' Only the first two model characters are compared, so any model starting
                        ' "2D", "3D" or "MD" gets the _5 template whatever follows.
                        If UCase(Left(Model, 2)) = "2D" Or _
                           UCase(Left(Model, 2)) = "3D" Or _
                           UCase(Left(Model, 2)) = "MD" Then
                            Temp_File = "HT_12_Discus_5"
                        Else
                            Temp_File = "HT_12_Discus"
                        End If

                    Case "22"
                        Prod_lit = "COPELAMETIC®  HCFC-" & Refrigerant
                        Comp_lit = "DISCUS® COMPRESSOR"
                        ' H3 and H7 share the _25 template. H5 or any other code uses the plain
                        ' Discus template.
                        If Application = "H3" Or Application = "H7" Then
                            Temp_File = "HT_22_Discus_25"
                        Else
                            Temp_File = "HT_22_Discus"
                        End If
                End Select

            Case "Z"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"

                        ' The KA test searches anywhere in the model through InStr rather than at
                        ' a fixed position, so "ZF15KAE" and "ZS26KAE" both match. ZS or ZF models
                        ' without it get the template whose name starts with HL instead of HT.
                        If UCase(Mid(Model, 1, 2)) = "ZS" Or UCase(Mid(Model, 1, 2)) = "ZF" Then
                            If InStr(1, Model, "KA") > 0 Then
                                Temp_File = "HT_134a_Scroll_ZSKA"
                            Else
                                Temp_File = "HL_134a_Scroll"
                            End If
                        ElseIf UCase(Model).StartsWith("ZH") And UCase(Model).Contains("KCE") Then
                            Temp_File = "HT_134a_Scroll_ZH_KCE"
                        Else
                            Temp_File = "HT_134a_Scroll"
                        End If

                    Case "407C", "407A", "407F"
                        ' The HV and HG application codes override every model test. All five
                        ' branches set the same two literals and differ only in the template.
                        If Application = "HV" Then
                            Prod_lit = "HCFC-" & Refrigerant
                            Comp_lit = "VALRERIX SCROLL®"
                            Temp_File = "HV_407C_Scroll"
                        ElseIf Application = "HG" Then
                            Prod_lit = "HCFC-" & Refrigerant
                            Comp_lit = "VALRERIX SCROLL®"
                            Temp_File = "HG_407C_Scroll"
                        ElseIf Left(Model, 2) = "ZS" Then
                            Prod_lit = "HCFC-" & Refrigerant
                            Comp_lit = "VALRERIX SCROLL®"
                            Temp_File = "HT_407C_Scroll_ZSKA"
                        ElseIf Left(Model, 2) = "ZB" Then
                            Prod_lit = "HCFC-" & Refrigerant
                            Comp_lit = "VALRERIX SCROLL®"
                            Temp_File = "MT_407C_Scroll_ZBK5"
                        Else
                            Prod_lit = "HCFC-" & Refrigerant
                            Comp_lit = "VALRERIX SCROLL®"
                            Temp_File = "HT_407C_Scroll"
                        End If
                    Case "22"
                        Prod_lit = "HCFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        ' Tests run in this order: the HD application, then ZB with "KB" at
                        ' positions 5 and 6 (for "ZB38KBE", Mid(Model, 5, 2) gives "KB"), then the
                        ' ZBD prefix, then ZX, and last "KA" at positions 5 and 6 under any
                        ' prefix.
                        If Application = "HD" Then
                            Temp_File = "HD_22_Scroll"
                        ElseIf UCase(Mid(Model, 1, 2)) = "ZB" And UCase(Mid(Model, 5, 2)) = "KB" Then
                            Temp_File = "HT_22_Scroll_KB"
                        ElseIf UCase(Left(Model, 3)) = "ZBD" Then
                            Temp_File = "HT_22_Scroll_ZBD"
                        ElseIf UCase(Mid(Model, 1, 2)) = "ZX" Then
                            Temp_File = "HT_22_Scroll_ZX"
                        ElseIf UCase(Mid(Model, 5, 2)) = "KA" Then
                            If UCase(Left(Model, 2)) = "ZS" Then
                                Temp_File = "HT_22_Scroll_ZSKA"
                            Else
                                Temp_File = "HT_22_Scroll_KA"
                            End If
                        Else
                            Temp_File = "HT_22_Scroll"
                        End If

                    Case "410A"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        ' The HW application takes precedence over the model. ZBD69 and ZBD78
                        ' share one template. The ZHI branch needs "K1P" at positions 6 to 8, so
                        ' "ZHI23K1P" matches.
                        If Application = "HW" Then
                            Temp_File = "HW_410A_Scroll"
                        ElseIf UCase(Mid(Model, 1, 5)) = "ZBD69" Or UCase(Mid(Model, 1, 5)) = "ZBD78" Then
                            Temp_File = "HT_410A_Scroll_ZBD69"
                        ElseIf UCase(Mid(Model, 1, 3)) = "ZHI" And UCase(Mid(Model, 6, 3)) = "K1P" Then
                            Temp_File = "HT_410A_Scroll_ZHI_K1P"
                        Else
                            Temp_File = "HT_410A_Scroll"
                        End If

                    Case "404A", "507"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        If Application = "HD" Then
                            Temp_File = "HD_404A_Scroll"
                        ElseIf UCase(Mid(Model, 1, 2)) = "ZB" And UCase(Mid(Model, 5, 2)) = "KB" Then
                            Temp_File = "HT_404A_Scroll_KB"
                        ElseIf UCase(Mid(Model, 1, 6)) = "ZB50KC" _
                            Or UCase(Mid(Model, 1, 6)) = "ZB58KC" _
                            Or UCase(Mid(Model, 1, 6)) = "ZB66KC" _
                            Or UCase(Mid(Model, 1, 6)) = "ZB76KC" _
                            Or UCase(Mid(Model, 1, 6)) = "ZB88KC" Then
                            Temp_File = "HT_404A_Scroll_KC"
                        ElseIf UCase(Mid(Model, 1, 6)) = "ZB95KC" _
                            Or UCase(Mid(Model, 1, 7)) = "ZB114KC" Then
                            Temp_File = "HT_404A_Scroll_KC_S"
                        Else
                            Temp_File = "HT_404A_Scroll"
                        End If

                End Select
            Case Else
                ' The unknown-product branch places "0" in the template, compressor and
                ' application slots and a readable message with the trimmed product type in the
                ' product slot, overwriting any AppLit set above.
                Temp_File = "0"
                Prod_lit = "The Product Type " & Trim(ProdType) & " does not exist."
                Comp_lit = "0"
                AppLit = "0"
        End Select
        ' Slots are filled in the fixed order that callers index by position: 0 template, 1
        ' product literal, 2 compressor literal, 3 application literal.
        Labels(0) = Temp_File
        Labels(1) = Prod_lit
        Labels(2) = Comp_lit
        Labels(3) = AppLit
        Return Labels
    End Function
    ''' <summary>
    ''' Only product type Z is handled. There is no application parameter, so AppLit stays Nothing
    ''' on every matched path and becomes "0" only for an unknown product.
    ''' </summary>
    Public Function LL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        ' Determine template file to use
        Dim Temp_File As String
        Dim Prod_lit As String
        Dim Comp_lit As String
        Dim AppLit As String
        Dim Labels(4) As String

        Select Case Trim(ProdType)

            Case "Z"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    ' Five refrigerants share one pair of templates and all get the "HFC-" prefix.
                    ' The only split is for ZF models with "K3" at positions 5 and 6, such as
                    ' "ZF13K3E".
                    Case "404A", "507", "407A", "407C", "407F"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        If UCase(Mid(Model, 1, 2)) = "ZF" And UCase(Mid(Model, 5, 2)) = "K3" Then
                            Temp_File = "LT_404A_Scroll_K3"
                        Else
                            Temp_File = "LT_404A_Scroll"
                        End If
                    Case "22"
                        Prod_lit = "HCFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        Temp_File = "LT_22_Scroll"
                    Case "134A"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        Temp_File = "LT_134a_Scroll"

                End Select


            Case Else
                Temp_File = "0"
                Prod_lit = "The Product Type " & Trim(ProdType) & " does not exist."
                Comp_lit = "0"
                AppLit = "0"
        End Select

        ' The slot layout matches HT_Sort. A refrigerant that is not listed under Z leaves slots 0
        ' to 2 as Nothing.
        Labels(0) = Temp_File
        Labels(1) = Prod_lit
        Labels(2) = Comp_lit
        Labels(3) = AppLit
        Return Labels
    End Function
    ''' <summary>
    ''' Application is the third parameter and Model the fourth, the reverse of HT_Sort. Only "LM"
    ''' produces an application literal.
    ''' </summary>
    Public Function LV_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Application As String, ByVal Model As String) As String()
        ' Determine template file to use
        Dim Temp_File As String
        Dim Prod_lit As String
        Dim Comp_lit As String
        Dim AppLit As String
        Dim Labels(4) As String

        If Application = "LM" Then AppLit = "50% LOADED"

        Select Case Trim(ProdType)
            Case "Z"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    Case "404A", "507"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        ' ZFD and ZMD prefixes switch to the LM template, whatever the Application
                        ' argument holds.
                        If UCase(Mid(Model, 1, 3)) = "ZFD" Or _
                          UCase(Mid(Model, 1, 3)) = "ZMD" Then
                            Temp_File = "LM_404A_Scroll"
                        Else
                            Temp_File = "LV_404A_Scroll"
                        End If

                    Case "22"
                        Prod_lit = "HCFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        Temp_File = "LV_22_Scroll"

                    Case "407A", "407C", "407F"
                        Prod_lit = "HCFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        ' All three 407 grades share these templates. "KVE" anywhere in the model
                        ' selects the plain 407A template, and every other model gets the _K5
                        ' variant.
                        If InStr(1, Model, "KVE") > 0 Then
                            Temp_File = "LV_407A_Scroll"
                        Else
                            Temp_File = "LV_407A_Scroll_K5"
                        End If

                    Case "134A"
                        Prod_lit = "HFC-" & Refrigerant
                        Comp_lit = "VALRERIX SCROLL®"
                        Temp_File = "LV_134a_Scroll"

                End Select

            Case "B"
                'Check Refrigerant
                Select Case UCase(Trim(Refrigerant))
                    ' Here the B product type covers only 404A and 22, while HT_Sort's B branch
                    ' covers only 134A.
                    Case "404A"
                        Prod_lit = "VALRERIX®  HFC-" & Refrigerant
                        Comp_lit = "SCREW COMPRESSOR"
                        Temp_File = "LV_404A_Screw"
                    Case "22"
                        Prod_lit = "VALRERIX®  HCFC-" & Refrigerant
                        Comp_lit = "SCREW COMPRESSOR"
                        Temp_File = "LV_22_Screw"
                End Select

            Case Else
                Temp_File = "0"
                Prod_lit = "The Product Type " & Trim(ProdType) & " does not exist."
                Comp_lit = "0"
                AppLit = "0"
        End Select
        ' As in the other two functions, a B or Z product with an unlisted refrigerant returns
        ' Nothing in slots 0 to 2. AppLit is filled only for LM or for an unknown product.
        Labels(0) = Temp_File
        Labels(1) = Prod_lit
        Labels(2) = Comp_lit
        Labels(3) = AppLit
        Return Labels
    End Function
End Class
