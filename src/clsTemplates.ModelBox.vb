' Maps a compressor's product type, refrigerant and, for some groups, model code, stage flags or
' application code to a row of model-box text for one compressor group (EM, XL, OX, LC, MC, VX,
' HL). Each *_Sort function picks a template key, a refrigerant or company label, a catalog label
' and an LH_End field through nested Select Case blocks. It returns them in slots 0 to 3 of a
' five-slot string array; slot 4 is never set. Only an unknown product type (or application code,
' for VX and HL) fills the slots with "0" and an error message. A known type paired with an
' unlisted refrigerant leaves the slots as Nothing. ModelBoxVoltageValues separately splits a
' packed voltage-code string, picks the selected code and converts every code through
' DetermineVoltageValue_.
Option Explicit On

Partial Public Class clsTemplates

#Region "Modelbox Sorting Section"
    '******************************************************************************
    '
    '	  Modelbox Sorting Section Begin Marker
    '
    '******************************************************************************

#Region "VY Group Sorting"

    ''' <summary>
    ''' Returns {template key, label, catalog, LH_End} for the EM group. LH_End is only assigned on
    ''' the unknown-type path, so on every matched path slot 3 is Nothing.
    ''' </summary>
    Function EM_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim CompModelString As String
        Dim DataArray(4) As String

        ' ProdType is trimmed but not upper-cased, so "a" does not match "A" and falls into the
        ' error branch. Refrigerant is upper-cased for matching only; the label concatenates the
        ' raw argument, so " 134a" yields "DORVINO®  HFC- 134a".
        Select Case Trim(ProdType)
            Case "A"
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        CompanyString = "DORVINO®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_134a_Aspera"
                    Case "404A"
                        CompanyString = "DORVINO®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_404A_Aspera"
                    Case "290"
                        CompanyString = "DORVINO®  HF-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_290_Aspera"
                End Select
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        CompanyString = "HFC-" & Refrigerant
                        CatalogString = "VALRERIX SCROLL®"
                        CompModelString = "EM_134a_Scroll"

                    Case "22"
                        CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_22_Scroll"

                    Case "404A", "507"
                        CompanyString = "HFC-" & Refrigerant
                        CatalogString = "VALRERIX SCROLL®"
                        ' The two-letter prefix test ignores case, but the "KA" search is
                        ' case-sensitive and matches anywhere in Model. So "ZS21KA" gets the ZSKA
                        ' key, while "zs21ka" falls through to EM_404A_Scroll.
                        If UCase(Microsoft.VisualBasic.Left(Model, 2)) = "ZS" And InStr(1, Model, "KA", CompareMethod.Binary) > 0 Then
                            CompModelString = "EM_404a_Scroll_ZSKA"
                        ElseIf UCase(Microsoft.VisualBasic.Left(Model, 2)) = "ZI" And InStr(1, Model, "KA", CompareMethod.Binary) > 0 Then
                            CompModelString = "EM_404a_Scroll_ZIKA"
                        Else
                            CompModelString = "EM_404A_Scroll"
                        End If

                    Case "410A"
                        CompanyString = "HFC-" & Refrigerant
                        CatalogString = "VALRERIX SCROLL®"
                        CompModelString = "ZP_410A_Scroll"

                    Case "407C", "407A", "407F"
                        ' Needs "ZS" in characters 1-2 and "KA" or "K4" in characters 5-6,
                        ' compared upper-cased; for example "ZS38K4E" matches. Any other
                        ' 407-series model leaves all four slots as Nothing, because nothing is
                        ' assigned outside this If.
                        If (UCase(Microsoft.VisualBasic.Mid(Model, 1, 2)) = "ZS" And UCase(Microsoft.VisualBasic.Mid(Model, 5, 2)) = "KA") Or (UCase(Microsoft.VisualBasic.Mid(Model, 1, 2)) = "ZS" And UCase(Microsoft.VisualBasic.Mid(Model, 5, 2)) = "K4") Then
                            CompanyString = "HFC-" & Refrigerant
                            CatalogString = "VALRERIX SCROLL®"
                            CompModelString = "EM_407C_Scroll_ZSKA"

                        End If
                End Select
            Case "H"
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        CompanyString = "DORVINO®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_134a_Hermetic"
                    Case "404A"
                        CompanyString = "DORVINO®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_404A_Hermetic"
                    ' R-507 shares the 404A hermetic template key; only the label text carries
                    ' "507".
                    Case "507"
                        CompanyString = "DORVINO®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_404A_Hermetic"
                    Case "12"
                        CompanyString = "DORVINO®  CFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_12_Hermetic"

                    Case "290"
                        CompanyString = "VALRERIX®  HF-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "EM_290_Hermetic"
                End Select
            ' Reached only for a product type not listed above. The four slots become "0", "0",
            ' "0" and a message naming the trimmed type, which callers can test for in slot 0.
            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

' Every path arrives here: matched cases fall through the End Select, and the unknown-type case
' jumps with GoTo.
ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        EM_Sort = DataArray
    End Function
#End Region


#Region "XL Group Sorting"

    ''' <summary>
    ''' Returns the same four-slot layout as EM_Sort for the XL group, using two yes/no stage flags
    ''' and the model prefix to choose among semi-hermetic template keys.
    ''' </summary>
    Function XL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal Model As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim CompModelString As String
        Dim DataArray(4) As String

        Select Case Trim(ProdType)
            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "502"
                        ' Only the exact trimmed strings "Yes" or "Y" count as true, so "yes" or
                        ' "y" are treated as no. TwoStgwSC is tested before TwoStg, so when both
                        ' are set the with-SC template wins.
                        If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                            CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                            CatalogString = "COMPRESSOR"
                            ' Models starting with "9TK" (any case) get the "_80" variant of the
                            ' two-stage key; every other model gets the plain key.
                            If UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TK" Then
                                CompModelString = "XL_502_Semi-Herm_2Stage_WithSC_80"
                            Else
                                CompModelString = "XL_502_Semi-Herm_2Stage_WithSC"
                            End If
                        ElseIf Trim(TwoStg) = "Yes" Or Trim(TwoStg) = "Y" Then
                            CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                            CatalogString = "COMPRESSOR"
                            If UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TK" Then
                                CompModelString = "XL_502_Semi-Herm_2Stage_80"
                            Else
                                CompModelString = "XL_502_Semi-Herm_2Stage"
                            End If
                        Else
                            CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                            CatalogString = "COMPRESSOR"
                            CompModelString = "XL_502_Semi-Herm"
                        End If

                    ' R-404A and R-507 both map to the XL_404A_Semi-Herm key and differ only in
                    ' the label.
                    Case "404A"
                        CompanyString = "RENVEDEX®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "XL_404A_Semi-Herm"
                    Case "507"
                        CompanyString = "RENVEDEX®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "XL_404A_Semi-Herm"

                    Case "22"
                        ' For R-22 there is no single-stage branch: with neither flag set, all
                        ' slots stay Nothing.
                        If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                            CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                            CatalogString = "COMPRESSOR"
                            CompModelString = "XL_22_Semi-Herm_2Stage_WithSC"

                        ElseIf Trim(TwoStg) = "Yes" Or Trim(TwoStg) = "Y" Then
                            CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                            CatalogString = "COMPRESSOR"
                            CompModelString = "XL_22_Semi-Herm_2Stage"
                        End If

                End Select
            ' Scroll type "Z" only knows R-744, and its label is fixed text that does not include
            ' the Refrigerant argument.
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "744"
                        CompanyString = "CO2 - R744"
                        CatalogString = "VALRERIX SCROLL®"
                        CompModelString = "XL_744_Scroll"
                End Select
            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        XL_Sort = DataArray
    End Function
#End Region


#Region "OX Group Sorting"

    ''' <summary>
    ''' OX-group variant; the Booster and DemCool parameters take no part in the selection.
    ''' </summary>
    Function OX_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Booster As String, ByVal DemCool As String, ByVal Model As String, ByVal TwoStgwSC As String, ByVal TwoStg As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim CompModelString As String
        Dim DataArray(4) As String

        Select Case Trim(ProdType)
            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        ' For R-22 the label and catalog are set before the model check. A model
                        ' outside 9TL/9TH/9TK, or a missing with-SC flag, therefore returns filled
                        ' labels with a Nothing template key in slot 0.
                        If UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TL" Or UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TH" Then
                            If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                                CompModelString = "LT_22_Semi-Herm_2St_SC"
                            End If
                        ElseIf UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TK" Then
                            If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                                CompModelString = "XL_22_Semi-Herm_2Stage_WithSC"
                            End If
                        End If

                    Case "502"
                        ' R-502 yields a result only when the with-SC flag is "Yes" or "Y". It
                        ' also needs a 9TL or 9TH model for the template key; otherwise the slots
                        ' stay Nothing or hold labels without a key.
                        If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                            CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                            CatalogString = "COMPRESSOR"
                            If UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TL" Or UCase(Microsoft.VisualBasic.Mid(Model, 1, 3)) = "9TH" Then
                                CompModelString = "XL_502_Semi-Herm_2Stage_WithSC"
                            End If
                        End If
                End Select
            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        OX_Sort = DataArray
    End Function
#End Region


#Region "LC Group Sorting"
    ''' <summary>
    ''' LC group: scroll, semi-hermetic and Discus types each map to a fixed template key per
    ''' refrigerant.
    ''' </summary>
    Function LC_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim CompModelString As String
        Dim DataArray(4) As String

        Select Case Trim(ProdType)
            ' Type "Z" does not inspect Refrigerant. Any value gets the LC_404A_Scroll key, and
            ' the label still shows the value passed in.
            Case "Z"
                CompanyString = "HFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "LC_404A_Scroll"

            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        CompanyString = "RENVEDEX®  HFC-" & Refrigerant
                        CatalogString = "COMPRESSOR"
                        CompModelString = "LC_404A_Semi-Herm"

                End Select

            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                        CatalogString = "DISCUS® COMPRESSOR"
                        CompModelString = "LC_22_Discus"
                    Case "404A"
                        CompanyString = "RENVEDEX®  HFC-" & Refrigerant
                        CatalogString = "DISCUS® COMPRESSOR"
                        CompModelString = "LC_404A_Discus"
                End Select

            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        LC_Sort = DataArray

    End Function
#End Region


#Region "MC Group Sorting"

    ''' <summary>
    ''' MC group: only Discus type "D" is recognised, with R-22 and R-404A as its refrigerants.
    ''' </summary>
    Function MC_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim CompModelString As String
        Dim DataArray(4) As String

        Select Case Trim(ProdType)
            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        CompanyString = "RENVEDEX®  HCFC-" & Refrigerant
                        CatalogString = "DISCUS® COMPRESSOR"
                        CompModelString = "MC_22_Discus"

                    Case "404A"
                        CompanyString = "RENVEDEX®  HFC-" & Refrigerant
                        CatalogString = "DISCUS® COMPRESSOR"
                        CompModelString = "MC_404A_Discus"
                End Select

            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        MC_Sort = DataArray
    End Function
#End Region

#Region "VX Group Sorting"

    ''' <summary>
    ''' VX group: the branch is chosen by the application code alone. ProdType appears only in the
    ''' error message, and Refrigerant only in the label.
    ''' </summary>
    Function VX_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim DataArray(4) As String
        Dim CompModelString As String

        ' Application is trimmed but compared case-sensitively, so "v1" reaches the error branch,
        ' whose message then names ProdType rather than the application code.
        Select Case Trim(Application)
            Case "V1"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "V1_410a_Scroll"
            Case "V2"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "V2_410a_Scroll"
            Case "V3"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "V3_410a_Scroll"
            Case "V4"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "V3_410a_Scroll"

            Case "V5"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "V5_410a_Scroll"
            Case "VA"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "VA_410a_Scroll"
            Case "VB"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "VB_410a_Scroll"

            Case "VC"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "VC_410a_Scroll"

            Case "VD"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "VD_410a_Scroll"

            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        VX_Sort = DataArray
    End Function
#End Region


#Region "HL Group Sorting"
    ''' <summary>
    ''' HL group: a single application code "HL" maps to the HL_32_Scroll key. Any other code
    ''' returns the "0" error row.
    ''' </summary>
    Function HL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        Dim CatalogString As String
        Dim CompanyString As String
        Dim LH_EndString As String
        Dim CompModelString As String
        Dim DataArray(4) As String

        Select Case Trim(Application)
            Case "HL"
                CompanyString = "HCFC-" & Refrigerant
                CatalogString = "VALRERIX SCROLL®"
                CompModelString = "HL_32_Scroll"

            Case Else
                CompModelString = "0"
                CompanyString = "The Product Type " & Trim(ProdType) & " does not exist."
                CatalogString = "0"
                LH_EndString = "0"
                GoTo ErrorLabel
        End Select

ErrorLabel:
        DataArray(0) = CompModelString
        DataArray(1) = CompanyString
        DataArray(2) = CatalogString
        DataArray(3) = LH_EndString
        HL_Sort = DataArray

    End Function
#End Region

    ''' <summary>
    ''' Builds the same five-slot layout as the *_Sort results with slots 0 to 3 set to "0",
    ''' matching the unknown-type row that callers already recognise. The declared return type is
    ''' Object.
    ''' </summary>
    Function myErrorFunction()
#Region "Error Handling"
        Dim I As Integer
        Dim DataArray(4) As String
        ' Slot 4 stays Nothing, as in every *_Sort result.
        For I = 0 To 3
            DataArray(I) = "0"
        Next
        myErrorFunction = DataArray
#End Region

    End Function

    ''' <summary>
    ''' Returns a 48-slot string array. Slot 0 holds the code count N, and slot 1 holds the
    ''' converted value of the selected code. Slots 2 to N+1 hold the raw 3-character codes, and
    ''' slots N+2 to 2N+1 hold each code's converted value in the same order.
    ''' </summary>
    Function ModelBoxVoltageValues(ByVal AllVoltages As String, ByVal Phase As String, ByVal ProductType As String, ByVal TestedVolts As Double, ByVal Frequency As String, ByVal Model As String, ByVal UseVoltCode As String) As String()
        Dim NumVolts As Integer
        Dim k As Integer
        Dim a As Integer
        Dim r As Integer
        Dim Temp(0 To 23) As String
        Dim VectT(0 To 47) As String
        Dim tAllVolt(0 To 23) As String

        NumVolts = 0
        ' AllVoltages must be N three-character codes joined by single separators, giving length
        ' 4N-1 for N from 1 to 23. For example, three codes give length 11. With 23 codes the last
        ' converted value lands in slot 2*23+1 = 47, the top of VectT.
        Select Case Len(AllVoltages)
            Case 3
                NumVolts = 1
            Case 7
                NumVolts = 2
            Case 11
                NumVolts = 3
            Case 15
                NumVolts = 4
            Case 19
                NumVolts = 5
            Case 23
                NumVolts = 6
            Case 27
                NumVolts = 7
            Case 31
                NumVolts = 8
            Case 35
                NumVolts = 9
            Case 39
                NumVolts = 10
            Case 43
                NumVolts = 11
            Case 47
                NumVolts = 12
            Case 51
                NumVolts = 13
            Case 55
                NumVolts = 14
            Case 59
                NumVolts = 15
            Case 63
                NumVolts = 16
            Case 67
                NumVolts = 17
            Case 71
                NumVolts = 18
            Case 75
                NumVolts = 19
            Case 79
                NumVolts = 20
            Case 83
                NumVolts = 21
            Case 87
                NumVolts = 22
            Case 91
                NumVolts = 23
            Case Else
                ' Any other length, including an empty string, returns a result whose slots 0 and
                ' 1 both hold "-1" (the integer -1 is converted to a string) and whose remaining
                ' slots are Nothing.
                VectT(0) = -1
                VectT(1) = -1
                ModelBoxVoltageValues = VectT
                Exit Function
        End Select

        ' k is the 1-based start of the next code; stepping by 4 skips the separator, so three
        ' codes are read from positions 1, 5 and 9.
        k = 1

        For a = 1 To NumVolts
            Temp(a) = ""
        Next a
        For a = 1 To NumVolts
            Temp(a) = Mid(AllVoltages, k, 3)
            VectT(a + 1) = Temp(a)
            k = k + 4
            ' The selected index r is the last code equal to the first three characters of
            ' UseVoltCode. r stays 0 when nothing matches.
            If Temp(a) = Microsoft.VisualBasic.Left(UseVoltCode, 3) Then
                r = a
            End If
        Next a
        ' Fallback pass, run only when UseVoltCode matched no code: it compares each code with the
        ' last three characters of Model instead. It rewrites the same Temp and VectT entries, so
        ' the extracted codes are unchanged.
        k = 1
        If r = 0 Then
            For a = 1 To NumVolts
                Temp(a) = Mid(AllVoltages, k, 3)
                VectT(a + 1) = Temp(a)
                k = k + 4
                If Temp(a) = Microsoft.VisualBasic.Right(Model, 3) Then
                    r = a
                End If
            Next a
        End If

        ' Resizes to indexes 0 to N+1 so tAllVolt(1..N) can hold the converted values. Index 0 is
        ' never assigned and stays Nothing.
        ReDim Preserve tAllVolt(0 To NumVolts + 1)

        ' Each code is converted with the same Frequency, Phase and ProductType arguments. The
        ' converted value for code a is stored both in tAllVolt(a) and N+1 slots after the raw
        ' code's slot in VectT.
        For a = 1 To NumVolts
            tAllVolt(a) = DetermineVoltageValue_(Temp(a), Frequency, Phase, ProductType)
            VectT(a + NumVolts + 1) = tAllVolt(a)
        Next a
        ' N is stored as text because VectT is a string array.
        VectT(0) = NumVolts
        ' When neither UseVoltCode nor Model matched a code, r is 0 and slot 1 receives the
        ' unassigned tAllVolt(0), i.e. Nothing.
        VectT(1) = tAllVolt(r)
        ModelBoxVoltageValues = VectT
    End Function 'Modelbox

#End Region
    '******************************************************************************
    '
    '	  Modelbox Sorting Section End Marker
    '
    '******************************************************************************
End Class
