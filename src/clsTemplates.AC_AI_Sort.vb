Partial Public Class clsTemplates

    ''' <summary>
    ''' Returns the template name, the description, the product group and the load text, in that
    ''' order. A product type outside H, B, D, Z and S gives "0" in every slot except the
    ''' description, which holds an error text. A known product type with an unmatched refrigerant
    ''' leaves the first three slots Nothing.
    ''' </summary>
    Public Function AC_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        ' Each matching branch below assigns these three together, so for a known product type the
        ' caller gets all three filled or all three Nothing, never a mix.
        Dim strName As String
        Dim strAppDesc As String
        Dim strGroupName As String
        ' Declared with upper bound 4, so the array has five slots; only 0 to 3 are filled and
        ' slot 4 is always Nothing.
        Dim strSort(4) As String
        ' Starts as the literal text "Null", not Nothing, so any application code not matched
        ' below returns "Null" as the load text.
        Dim strLoad As String = "Null"

        ' The load text depends only on Application, plus the model prefix for AC and A6, and is
        ' set before the product type is examined. Comparisons are exact and case-sensitive with
        ' no trimming, so "ah" or " AH" leave "Null". AH and A5 produce the same text.
        If Application = "AH" Then
            strLoad = "50% LOADED"
        ElseIf Application = "AL" Then
            strLoad = "Larger Model Of Uneven Tandem"
        ElseIf Application = "AV" Then
            strLoad = "3500 RPM"
        ElseIf Application = "AC" And (Left(Model, 4) = "ZBHV" Or Left(Model, 3) = "ZBV") Then
            strLoad = "6000 RPM"
        ElseIf Application = "AS" Then
            strLoad = "Smaller Model Of Uneven Tandem"
        ElseIf Application = "A6" Then
            ' ZPS and ZRS models at A6 are labelled as modulated rather than as a fixed
            ' percentage.
            If Left(Model, 3) = "ZPS" Or Left(Model, 3) = "ZRS" Then
                strLoad = "Modulated Capacity"
            Else
                ' Unlike the other percentage texts, this one is in mixed case.
                strLoad = "66% Loaded"
            End If
        ElseIf Application = "A3" Then
            strLoad = "33% LOADED"
        ElseIf Application = "A5" Then
            strLoad = "50% LOADED"
        ElseIf Application = "A2" Then
            strLoad = "25% LOADED"
        ElseIf Application = "A7" Then
            strLoad = "75% LOADED"
        End If

        ' Product type is trimmed but not uppercased here. Refrigerant is matched trimmed and
        ' uppercased, while descriptions append it as passed. For example, " 407c" selects the
        ' 407C branch but prints "HFC- 407c".
        Select Case Trim(ProdType)
            '-----------------------For AC "H" -------------------------
            Case "H"
                ' This prefix test does not uppercase the model, unlike the S, Y and CR tests
                ' further down.
                If Mid(Model, 1, 2) = "CI" Then
                    ' Only 407C and 22 are recognised for CI models. 410A, which the non-CI branch
                    ' accepts, leaves the three outputs Nothing here.
                    Select Case UCase(Trim(Refrigerant))
                        Case "407C"
                            strAppDesc = "DORVINO®  HFC-" & Refrigerant
                            strGroupName = "COMPRESSOR"
                            strName = "AC_407c_CI"
                        Case "22"
                            strAppDesc = "DORVINO®  HCFC-" & Refrigerant
                            strGroupName = "COMPRESSOR"
                            strName = "AC_22_CI"
                    End Select
                Else
                    ' Non-CI hermetic models recognise 407C, 22 and 410A. Because the refrigerant
                    ' is uppercased for matching, "410a" selects the 410A case.
                    Select Case UCase(Trim(Refrigerant))
                        Case "407C"
                            strAppDesc = "DORVINO®  HFC-" & Refrigerant
                            strGroupName = "COMPRESSOR"
                            strName = "AC_407c_Hermetic"
                        Case "22"
                            strAppDesc = "DORVINO®  HCFC-" & Refrigerant
                            strGroupName = "COMPRESSOR"
                            ' The AO application is tested before the model prefix, so an AO model
                            ' starting with S, Y or CR still gets the AO template.
                            If Application = "AO" Then
                                strName = "AO_22_Hermetic"
                            ElseIf UCase(Mid(Model, 1, 1)) = "S" Or UCase(Mid(Model, 1, 1)) = "Y" Then
                                strName = "AC_22_Hermetic_S"
                            ElseIf UCase(Mid(Model, 1, 2)) = "CR" Then
                                strName = "AC_22_Hermetic_CR"
                            Else
                                ' Any other R22 hermetic model, for example "H30" with application
                                ' AC, falls to the plain template.
                                strName = "AC_22_Hermetic"
                            End If
                        Case "410A"
                            strAppDesc = "DORVINO®  HFC-" & Refrigerant
                            strGroupName = "COMPRESSOR"
                            strName = "AC_410A_Hermetic"
                    End Select
                End If
                ''----------------For AC "B"------------------------
            Case "B"
                ' Screw compressors recognise 22, 407C and 134A. Because of the uppercasing,
                ' "134a" also selects the 134A case.
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        strAppDesc = "VALRERIX®  HCFC-" & Refrigerant
                        strGroupName = "SCREW COMPRESSOR"
                        strName = "AC_22_Screw"
                    Case "407C"
                        strAppDesc = "VALRERIX®  HFC-" & Refrigerant
                        strGroupName = "SCREW COMPRESSOR"
                        strName = "AC_407c_Screw"
                    Case "134A"
                        strAppDesc = "VALRERIX®  HFC-" & Refrigerant
                        strGroupName = "SCREW COMPRESSOR"
                        strName = "AC_134a_Screw"
                End Select
                '---------------------For AC "D"-------------------------
            Case "D"
                ' Discus recognises seven refrigerant codes spread over four cases. Any other code
                ' leaves the outputs Nothing.
                Select Case UCase(Trim(Refrigerant))
                    ' 407A and 407F share the 407C template; only the description shows which
                    ' refrigerant was passed.
                    Case "407C", "407A", "407F"
                        strAppDesc = "RENVEDEX®  HFC-" & Refrigerant
                        strGroupName = "DISCUS® COMPRESSOR"
                        strName = "AC_407c_Discus"
                    Case "134A"
                        strAppDesc = "RENVEDEX®  HFC-" & Refrigerant
                        strGroupName = "DISCUS® COMPRESSOR"
                        ' Under D, 134A maps to a template whose name carries an HT prefix rather
                        ' than AC.
                        strName = "HT_134a_AWXa"
                    Case "22"
                        strAppDesc = "RENVEDEX®  HCFC-" & Refrigerant
                        strGroupName = "DISCUS® COMPRESSOR"
                        ' The A5 test is case-sensitive on Application, like the A5 load-text
                        ' check above. With "A5" the result therefore gets both the A5 template
                        ' and "50% LOADED".
                        If Application = "A5" Then
                            strName = "AC_22_Discus_A5"
                        Else
                            strName = "AC_22_Discus"
                        End If
                    ' 507 and 404A reuse the R22 Discus template.
                    Case "507", "404A"
                        strAppDesc = "RENVEDEX®  HFC-" & Refrigerant
                        strGroupName = "DISCUS® COMPRESSOR"
                        strName = "AC_22_Discus"
                End Select
                '--------------------------------------------------
            Case "Z"
                ' Scroll models recognise 407C, 22, 410A, 134A and 32. Within each refrigerant the
                ' ElseIf chain is order-sensitive: the first test that passes wins, so special
                ' models and applications listed earlier shadow the general ZR/ZP pattern.
                Select Case UCase(Trim(Refrigerant))
                    Case "407C"
                        ' The single-model and application checks come before the ZR/ZP pattern.
                        ' An AP or AE model matching that pattern therefore gets the AP or AE
                        ' template.
                        If Left(Model, 8) = "ZR144KCE" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_407c_Scroll_ZR144KCE"
                        ElseIf Application = "AP" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AP_22_Scroll"
                        ElseIf Application = "AE" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AE_407c_Scroll"
                        ElseIf Left(Model, 3) = "ZRH" And Model.ToUpper.Contains("KTE") Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_407C_Scroll_ZRHxxKTE"
                        ElseIf (Model.ToUpper.StartsWith("ZR") And (Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ")) And Model.ToUpper.Contains("KC")) _
                            Or (Model.ToUpper.StartsWith("ZP") And (Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ")) And Model.ToUpper.Contains("KC")) Then
                            ' The test above uppercases the model. It accepts a ZR prefix other
                            ' than ZRD, ZRT, ZRU, ZRY or ZRJ, or a ZP prefix other than ZPT, ZPU,
                            ' ZPY, ZPD, ZPI or ZPJ, and in either case requires "KC" anywhere in
                            ' the model. For example "zr34kc-tfd" and "ZP54KCE" match, while
                            ' "ZRD34KC" (excluded prefix) and "ZP54K5" (no KC) do not.
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_ZRKC_ZPKC_Scroll"
                        Else
                            ' Reached by any 407C scroll model not caught above, including models
                            ' with the excluded ZR and ZP prefixes.
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_407c_Scroll"
                        End If
                    Case "22"
                        ' R22 checks run in this order: AO, AP, AE, one exact model, the ZR/ZP
                        ' pattern, then the fallback.
                        If Application = "AO" Then
                            strAppDesc = "HCFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AO_22_Scroll"
                        ElseIf Application = "AP" Then
                            strAppDesc = "HCFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AP_22_Scroll"
                        ElseIf Application = "AE" Then
                            strAppDesc = "HCFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AE_407c_Scroll"
                        ElseIf Model = "ZR67KC-PFV" Then
                            strAppDesc = "HCFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_22_Scroll_ZR67KC-PFV"
                        ElseIf (Model.ToUpper.StartsWith("ZR") And (Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ")) And Model.ToUpper.Contains("KC")) _
                            Or (Model.ToUpper.StartsWith("ZP") And (Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ")) And Model.ToUpper.Contains("KC")) Then
                            ' This branch prints "HFC-" although the refrigerant here is 22.
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_ZRKC_ZPKC_Scroll"
                        Else
                            strAppDesc = "HCFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_22_Scroll"
                        End If
                    Case "410A"
                        ' For 410A, the AO, WC/W4, AE and AP applications are all checked before
                        ' any model test, so these applications ignore the model entirely.
                        If Application = "AO" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AO_22_Scroll"
                        ElseIf Application = "WC" Or Application = "W4" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "WC_407c_Scroll"
                        ElseIf Application = "AE" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AE_407c_Scroll"
                        ElseIf Application = "AP" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AP_22_Scroll"
                        ElseIf (Model.ToUpper.StartsWith("ZR") And (Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ")) And Model.ToUpper.Contains("KC")) _
                            Or (Model.ToUpper.StartsWith("ZP") And (Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ")) And Model.ToUpper.Contains("KC")) Then
                            ' Same ZR/ZP pattern as the other refrigerants, but 410A gets its own
                            ' pattern template.
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_ZRKC_ZPKC_410A_Scroll"
                        ElseIf UCase(Mid(Model, 1, 3)) = "ZPS" And UCase(Mid(Trim(Model), Len(Trim(Model)) - 2, 1)) = "P" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            ' InStr here is case-sensitive, so a model with a lower-case "k5" gets
                            ' the S template.
                            If InStr(1, Trim(Model), "K5") > 0 Then
                                strName = "AC_410a_Scroll_K5"
                            Else
                                strName = "AC_410a_Scroll_S"
                            End If
                        ElseIf UCase(Mid(Model, 1, 6)) = "ZP51K5" Or UCase(Mid(Model, 1, 6)) = "ZP54K5" Or UCase(Mid(Model, 1, 9)) = "ZP57K5-PF" Or UCase(Mid(Model, 1, 9)) = "ZP61K5-PF" Or UCase(Mid(Model, 1, 10)) = "ZP61K5E-PF" Or UCase(Mid(Model, 1, 11)) = "ZP23K3E-PFV" Or UCase(Mid(Model, 1, 11)) = "ZP26K3E-PFV" Or UCase(Mid(Model, 1, 11)) = "ZP49K5E-PFJ" Or UCase(Mid(Model, 1, 11)) = "ZP32K3E-PFV" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_410a_Scroll_K5"
                        ElseIf UCase(Mid(Model, 1, 8)) = "ZPJ91KXE" Or UCase(Mid(Model, 1, 8)) = "ZPI91KXE" Or UCase(Mid(Model, 1, 7)) = "ZP61K5E" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_410a_Scroll_s"
                        ElseIf UCase(Model).StartsWith("ZJ") And UCase(Model).Contains("KH") Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_410A_Scroll_ZJKH"
                        ElseIf InStr(1, Model, "K6") > 0 Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_410a_Scroll_K6"
                        Else
                            ' Any remaining 410A model, for example "ZP54K3E", uses the plain
                            ' template.
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_410a_Scroll"
                        End If
                    Case "134A"
                        ' CheckForSpecter is evaluated before the variable-speed test, so a model
                        ' it accepts never reaches the var templates.
                        If CheckForSpecter(Model) Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_134a_SpecterScroll"
                        ElseIf Mid(Model, 3, 1) = "V" Or Mid(Model, 4, 1) = "V" Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            If Application = "AC" Then
                                strName = "AC_134a_Scroll_var"
                            ElseIf Application = "AV" Then
                                strName = "AV_134a_Scroll_var"
                            Else
                                strName = "AC_134a_Scroll"
                            End If
                        ElseIf (Model.ToUpper.StartsWith("ZR") And (Not Model.ToUpper.StartsWith("ZRD") And Not Model.ToUpper.StartsWith("ZRT") And Not Model.ToUpper.StartsWith("ZRU") And Not Model.ToUpper.StartsWith("ZRY") And Not Model.ToUpper.StartsWith("ZRJ")) And Model.ToUpper.Contains("KC")) _
                      Or (Model.ToUpper.StartsWith("ZP") And (Not Model.ToUpper.StartsWith("ZPT") And Not Model.ToUpper.StartsWith("ZPU") And Not Model.ToUpper.StartsWith("ZPY") And Not Model.ToUpper.StartsWith("ZPD") And Not Model.ToUpper.StartsWith("ZPI") And Not Model.ToUpper.StartsWith("ZPJ")) And Model.ToUpper.Contains("KC")) Then
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_ZRKC_ZPKC_Scroll"
                        Else
                            strAppDesc = "HFC-" & Refrigerant
                            strGroupName = "VALRERIX SCROLL®"
                            strName = "AC_134a_Scroll"
                        End If
                    ' Every R32 scroll gets the AE template regardless of application or model.
                    Case "32"
                        strAppDesc = "HFC-" & Refrigerant
                        strGroupName = "VALRERIX SCROLL®"
                        strName = "AE_32_Scroll"
                End Select
                '------------------------For AC"S" models--------------------------
            Case "S"
                ' Semi-hermetic models recognise only 407C and 22.
                Select Case UCase(Trim(Refrigerant))
                    Case "407C"
                        ' These descriptions put one space after the trade mark and another after
                        ' the hyphen, so the result ends in "HFC- 407C", unlike the other product
                        ' types.
                        strAppDesc = "RENVEDEX® HFC- " & Refrigerant
                        strGroupName = "COMPRESSOR"
                        strName = "AC_407c_Semi-Herm"
                    Case "22"
                        ' Here the A5 application selects a separate template, as it also does for
                        ' the Discus R22 branch.
                        If Application = "A5" Then
                            strName = "AC_22_Semi-Herm_5"
                            strAppDesc = "RENVEDEX® HCFC- " & Refrigerant
                            strGroupName = "COMPRESSOR"
                        Else
                            strName = "AC_22_Semi-Herm"
                            strAppDesc = "RENVEDEX® HCFC- " & Refrigerant
                            strGroupName = "COMPRESSOR"
                        End If
                End Select
            ' Overwrites the load text from the application check, so an unknown product type
            ' returns "0" rather than a load description.
            Case Else
                ' The product type is matched after trimming but case-sensitively, so "h" or "z"
                ' lands here as an unknown type.
                strName = "0"
                ' The trimmed product type is echoed into the message, so " Q " yields "The
                ' Product Type Q does not exist."
                strAppDesc = "The Product Type " & Trim(ProdType) & " does not exist."
                strGroupName = "0"
                strLoad = "0"
        End Select
        strSort(0) = strName
        strSort(1) = strAppDesc
        strSort(2) = strGroupName
        strSort(3) = strLoad

        ' A new array is built on each call, so the caller can keep or change it without affecting
        ' later calls.
        Return strSort
    End Function

    ''' <summary>
    ''' Only product type Z with refrigerant 22 yields a template. The load slot stays Nothing for
    ''' that case, because strLoad is assigned only for an unknown product type.
    ''' </summary>
    Public Function AI_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Dim strName As String
        Dim strAppDesc As String
        Dim strGroupName As String
        ' Five slots as in AC_Sort; slot 4 is always Nothing.
        Dim strSort(4) As String
        ' Unlike AC_Sort there is no "Null" default and no application parameter, so no load text
        ' is ever derived here.
        Dim strLoad As String

        ' Matched after trimming but case-sensitively, so "z" is treated as an unknown product
        ' type.
        Select Case Trim(ProdType)
            '-----------------------For AI "Z" -------------------------
            Case "Z"
                ' Any refrigerant other than 22 leaves name, description and group Nothing while
                ' the product type is still Z.
                Select Case UCase(Trim(Refrigerant))
                    ' Uppercasing and trimming let " 22 " match, while the description keeps the
                    ' spaces and gives "HCFC- 22 ".
                    Case "22"
                        strAppDesc = "HCFC-" & Refrigerant
                        strGroupName = "VALRERIX SCROLL®"
                        strName = "AI_22_Scroll"
                End Select
            ' Mirrors the AC_Sort error path, so both functions return the same message and "0"
            ' markers for an unknown product type.
            Case Else
                strName = "0"
                strAppDesc = "The Product Type " & Trim(ProdType) & " does not exist."
                strGroupName = "0"
                strLoad = "0"
        End Select
        strSort(0) = strName
        strSort(1) = strAppDesc
        strSort(2) = strGroupName
        strSort(3) = strLoad

        Return strSort
    End Function

End Class
