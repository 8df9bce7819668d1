' Maps a compressor description (product type code, refrigerant, model string and, for LT_Sort,
' application and yes/no flags) to a template name plus the title text shown with it. Each of the
' three functions walks nested Select Case blocks keyed first on the trimmed product type, then on
' the upper-cased, trimmed refrigerant, and then on model prefixes or suffixes and flags, where
' the first matching branch wins. The functions share no state and can be called in any order.
' Each returns a five-slot array: template name, main title, subtitle and status title in slots 0
' to 3, with slot 4 never assigned. An unknown product type yields the sentinel "0" for the
' template name and an explanatory main title.
Partial Public Class clsTemplates
#Region "Lodestar"

    ''' <summary>
    ''' Returns {templateName, MainTitle, SubTitle, StatusTitle, Nothing}. A combination that
    ''' reaches no assignment leaves the affected slots as Nothing rather than "0". For example,
    ''' product type "A" with refrigerant "290" and Application "LD" matches neither inner case.
    ''' StatusTitle is set only for an unknown product type, so it is Nothing for every recognised
    ''' one.
    ''' </summary>
    Public Function LT_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Booster As String, ByVal DemCool As String, ByVal Model As String, ByVal TwoStgwSC As String, ByVal TwoStg As String, ByVal Application As String) As String()
        Dim MainTitle, SubTitle, StatusTitle, templateName As String
        ' The upper bound 4 gives indices 0 to 4, so five slots exist but only 0 to 3 are filled
        ' below.
        Dim strArray(4) As String
        ' Only surrounding spaces are removed from the product type, while the refrigerant is also
        ' upper-cased, so "404a" still matches "404A" below.
        Select Case Trim(ProdType)
            Case "V"
                ' Titles append the Refrigerant argument as passed, untrimmed and in its original
                ' case. For example, " 404a" yields a title ending "HFC- 404a".
                MainTitle = "Vilter®  HFC-" & Refrigerant
                SubTitle = "COMPRESSOR"
                templateName = "2V_22_SHVilter"
            ' The refrigerant cases here are exclusive to this product type; any refrigerant not
            ' listed leaves all three outputs unset.
            Case "A"
                Select Case UCase(Trim(Refrigerant))
                    Case "134A"
                        MainTitle = "COPELAWELD®  HFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_134a_Aspera"
                    Case "404A"
                        MainTitle = "COPELAWELD®  HFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_404A_Aspera"
                    Case "502"
                        MainTitle = "COPELAWELD®  HCFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_502_Aspera"
                    Case "22"
                        MainTitle = "VALRERIX®  HCFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_22_Aspera"
                    Case "290"
                        ' Application is compared exactly, without trimming or upper-casing,
                        ' unlike the refrigerant.
                        Select Case Application
                            Case "LT"
                                MainTitle = "VALRERIX®  HF-" & Refrigerant
                                SubTitle = "COMPRESSOR"
                                templateName = "LT_290_Aspera"
                            Case "LA"
                                MainTitle = "VALRERIX®  HF-" & Refrigerant
                                SubTitle = "COMPRESSOR"
                                templateName = "LA_290_Aspera"
                        End Select
                End Select
            Case "B"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        MainTitle = "VALRERIX®  HFC-" & Refrigerant
                        SubTitle = "SCREW COMPRESSOR"
                        templateName = "LT_404A_Screw"
                    Case "22"
                        MainTitle = "VALRERIX®  HCFC-" & Refrigerant
                        SubTitle = "SCREW COMPRESSOR"
                        templateName = "LT_22_Screw"
                End Select
            Case "H"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        MainTitle = "COPELAWELD®  HCFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_22_Hermetic"
                    ' Refrigerants "404A" and "507" share one template and differ only in the
                    ' refrigerant echoed in MainTitle.
                    Case "404A", "507"
                        MainTitle = "COPELAWELD®  HFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_404A_Hermetic"
                    Case "502"
                        MainTitle = "COPELAWELD®  HCFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_502_Hermetic"
                    Case "12"
                        MainTitle = "COPELAWELD®  CFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_12_Hermetic"
                    Case "290"
                        Select Case Application
                            Case "LT"
                                MainTitle = "COPELAWELD®  HF-" & Refrigerant
                                SubTitle = "COMPRESSOR"
                                templateName = "LT_290_Hermetic"
                            Case "LA"
                                MainTitle = "COPELAWELD®  HF-" & Refrigerant
                                SubTitle = "COMPRESSOR"
                                templateName = "LA_290_Hermetic"
                        End Select
                    Case "448A", "449A"
                        ' Only Application "LT" is handled for these refrigerants; any other
                        ' application leaves the outputs unset.
                        Select Case Application
                            Case "LT"
                                ' Calls methods on Model directly, so Model must not be Nothing on
                                ' this path. The Mid, Left and Right calls used elsewhere accept
                                ' Nothing as an empty string. For example, "  rft123" trims and
                                ' upper-cases to "RFT123" and selects the RFT template.
                                If Model.Trim().ToUpper().StartsWith("RFT") Then

                                    MainTitle = "COPELAWELD®  HFO-" & Refrigerant
                                    SubTitle = "COMPRESSOR"
                                    templateName = "LT_448A_Hermetic_RFT"

                                Else

                                    MainTitle = "COPELAWELD®  HFO-" & Refrigerant
                                    SubTitle = "COMPRESSOR"
                                    templateName = "LT_448A_Hermetic"

                                End If

                        End Select
                End Select
            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        ' Booster is tested before DemCool, so when both flags are "Yes" or "Y"
                        ' the booster template wins.
                        If Trim(Booster) = "Yes" Or Trim(Booster) = "Y" Then
                            templateName = "BS_22_Discus_Booster"
                            MainTitle = "COPELAMETIC®  HCFC-" & Refrigerant
                            SubTitle = "DISCUS® COMPRESSOR"
                        ElseIf Trim(DemCool) = "Yes" Or Trim(DemCool) = "Y" Then
                            MainTitle = "COPELAMETIC®  HCFC-" & Refrigerant
                            SubTitle = "DISCUS® COMPRESSOR"
                            ' The suffix is read from the trimmed model, so trailing spaces do not
                            ' hide an "AWX" ending.
                            If (Right(Trim(Model), 3) = "AWX") Then
                                templateName = "LD_22_Discus_AWX"
                            Else
                                templateName = "LT_22_Discus_DemCool"
                            End If
                        Else
                            MainTitle = "COPELAMETIC®  HCFC-" & Refrigerant
                            SubTitle = "DISCUS® COMPRESSOR"
                            templateName = "LT_22_Discus"
                        End If
                    Case "404A"
                        MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                        SubTitle = "DISCUS® COMPRESSOR"
                        ' For "404A", MainTitle and SubTitle are set before the branch on
                        ' Application, so every application gets titles. Only "LD" gets the prefix
                        ' and suffix variants.
                        If Application = "LD" Then
                            ' The prefix test runs before the AWX suffix test, so a model such as
                            ' "3DG...AWX" gets the MOD template, not the AWX one. Mid(Model, 1, 3)
                            ' is not trimmed, so a leading space defeats the prefix match.
                            If UCase(Mid(Model, 1, 3)) = "3DG" Or UCase(Mid(Model, 1, 3)) = "3DH" Or UCase(Mid(Model, 1, 3)) = "3DJ" Or UCase(Mid(Model, 1, 3)) = "3DR" Then
                                templateName = "LD_404A_DiscusMOD"
                            ElseIf (Right(Trim(Model), 3) = "AWX") Then
                                templateName = "LD_404A_Discus_AWX"
                            Else
                                templateName = "LD_404A_Discus"
                            End If
                        Else
                            templateName = "LT_404A_Discus"
                        End If
                    Case "502"
                        MainTitle = "COPELAMETIC®  HCFC-" & Refrigerant
                        SubTitle = "DISCUS® COMPRESSOR"
                        templateName = "LT_502_Discus"
                    Case "507"
                        MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                        SubTitle = "DISCUS® COMPRESSOR"
                        ' "507" reuses the 404A templates but without the 3D-prefix or AWX
                        ' variants that 404A gets for Application "LD".
                        If Application = "LD" Then
                            templateName = "LD_404A_Discus"
                        Else
                            templateName = "LT_404A_Discus"
                        End If
                    Case "12"
                        MainTitle = "COPELAMETIC®  CFC-" & Refrigerant
                        SubTitle = "DISCUS® COMPRESSOR"
                        templateName = "LT_12_Discus"
                    Case "407A", "407C", "407F"
                        ' For these refrigerants, "LD" gets titles without the brand prefix and
                        ' with a leading-space subtitle. "LS" and every other application get the
                        ' branded titles.
                        If Application = "LD" Then
                            If UCase(Mid(Model, 1, 3)) = "3DG" Or UCase(Mid(Model, 1, 3)) = "3DH" Or UCase(Mid(Model, 1, 3)) = "3DJ" Or UCase(Mid(Model, 1, 3)) = "3DR" Then
                                MainTitle = "HFC-" & Refrigerant
                                SubTitle = " Semi-Hermetic"
                                templateName = "LD_404A_DiscusMOD"
                            Else
                                MainTitle = "HFC-" & Refrigerant
                                SubTitle = " Semi-Hermetic"
                                templateName = "LD_407A_Discus"
                            End If
                        ElseIf Application = "LS" Then
                            MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                            SubTitle = "DISCUS® COMPRESSOR"
                            templateName = "LS_407A_Discus"
                        Else
                            MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                            SubTitle = "DISCUS® COMPRESSOR"
                            templateName = "LT_407A_Discus"
                        End If
                    Case "410A"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "DISCUS® COMPRESSOR"
                        templateName = "LT_410A_Discus_3P"
                End Select
            Case "Z"
                ' Application "LN" is checked before the refrigerant, so under "LN" every
                ' refrigerant, including ones unlisted below, gets the same template.
                Select Case Application
                    Case "LN"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        templateName = "LN_404A_Scroll"
                    Case Else
                        Select Case UCase(Trim(Refrigerant))
                            Case "404A", "507", "448A", "449A"
                                ' "448A" and "449A" share the 404A template and differ only in the
                                ' "HFO-" title prefix.
                                If UCase(Trim(Refrigerant)) = "448A" Or UCase(Trim(Refrigerant)) = "449A" Then
                                    MainTitle = "HFO-" & Refrigerant
                                    SubTitle = "VALRERIX SCROLL®"
                                Else
                                    MainTitle = "HFC-" & Refrigerant
                                    SubTitle = "VALRERIX SCROLL®"
                                End If
                                templateName = "LT_404A_Scroll"
                            Case "134A"
                                MainTitle = "HFC-" & Refrigerant
                                SubTitle = "VALRERIX SCROLL®"
                                templateName = "LT_134a_Scroll"
                            Case "290"
                                ' InStr starting at position 2 returns 0 when "KCU" is absent and
                                ' a position of at least 2 when found, so "> 1" means "found". For
                                ' example, "ZB38KCU" finds "KCU" at 5. A model failing either test
                                ' leaves all outputs unset, and Model must not be Nothing here.
                                If Model.ToUpper.StartsWith("ZB") And (InStr(2, Model, "KCU") > 1) Then
                                    MainTitle = "HC-" & Refrigerant
                                    SubTitle = "VALRERIX SCROLL®"
                                    templateName = "LT_290_Scroll"
                                End If
                        End Select
                End Select
            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        MainTitle = "COPELAMETIC®  HCFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        ' For "9T" models, TwoStgwSC takes precedence over TwoStg. When neither is
                        ' "Yes" or "Y", the titles are set but templateName stays Nothing.
                        If UCase(Mid(Model, 1, 2)) = "9T" Then
                            If Trim(TwoStgwSC) = "Yes" Or Trim(TwoStgwSC) = "Y" Then
                                templateName = "LT_22_Semi-Herm_2St_SC"
                            ElseIf Trim(TwoStg) = "Yes" Or Trim(TwoStg) = "Y" Then
                                templateName = "LT_22_Semi-Herm_2St"
                            End If
                        ElseIf UCase(Mid(Model, 1, 2)) = "4S" Or UCase(Mid(Model, 1, 2)) = "6S" Then
                            templateName = "LT_22_Semi-Herm-S"
                        ElseIf UCase(Left(Model, 1)) = "K" Then
                            templateName = "LT_22_Semi-Herm_K"
                        Else
                            templateName = "LT_22_Semi-Herm"
                        End If
                    ' This case lists "407A" and "407C" but not "407F", so "407F" with product
                    ' type "S" matches no case.
                    Case "404A", "407A", "407C"
                        MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        If Application = "LD" Then
                            templateName = "LD_404A_Semi-Herm"
                        Else
                            templateName = "LT_404A_Semi-Herm"
                        End If
                    Case "12"
                        MainTitle = "COPELAMETIC®  CFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        If UCase(Mid(Model, 1, 2)) = "9R" Then
                            templateName = "LT_12_Semi-Herm_9R"
                        ElseIf UCase(Mid(Model, 1, 3)) = "KWT" Or UCase(Mid(Model, 1, 3)) = "KWA" Or UCase(Mid(Model, 1, 4)) = "KAT1" Or UCase(Mid(Model, 1, 4)) = "KWT1" Or UCase(Mid(Model, 1, 4)) = "KAG2" Or UCase(Mid(Model, 1, 4)) = "KWG2" Or UCase(Mid(Model, 1, 4)) = "EWJ2" Or UCase(Mid(Model, 1, 4)) = "EWV2" Then
                            templateName = "LT_502_Semi-Herm"
                        ElseIf UCase(Mid(Model, 1, 1)) = "K" Or UCase(Mid(Model, 1, 4)) = "HWT2" Or UCase(Mid(Model, 1, 4)) = "HWK2" Or UCase(Mid(Model, 1, 4)) = "HAJ2" Or UCase(Mid(Model, 1, 4)) = "HWJ2" Then
                            templateName = "LT_502_Semi-Herm_0"
                        Else
                            templateName = "LT_12_Semi-Herm"
                        End If
                    Case "502"
                        MainTitle = "COPELAMETIC®  HCFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        ' The first test compares a nine-character prefix, so only models
                        ' beginning with exactly "9RS3-1010" (ignoring case) match it.
                        If UCase(Mid(Model, 1, 9)) = "9RS3-1010" Or UCase(Mid(Model, 1, 4)) = "EWA1" Or UCase(Mid(Model, 1, 4)) = "HWK2" Or UCase(Mid(Model, 1, 4)) = "HWF2" Then
                            templateName = "LT_502_Semi-Herm_0"
                        Else
                            templateName = "LT_502_Semi-Herm"
                        End If
                    ' "507" always uses the non-"LD" 404A template, whatever the Application.
                    Case "507"
                        MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_404A_Semi-Herm"
                    Case "134A"
                        MainTitle = "COPELAMETIC®  HFC-" & Refrigerant
                        SubTitle = "COMPRESSOR"
                        templateName = "LT_134A_Semi-Herm"
                End Select
            ' The template name "0" marks an unknown product type, and MainTitle carries the
            ' trimmed code in a readable message.
            Case Else
                templateName = "0"
                MainTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                SubTitle = "0"
                StatusTitle = "0"
        End Select
        ' Slot order is fixed at template, main title, subtitle, then status; slot 4 stays
        ' Nothing.
        strArray(0) = templateName
        strArray(1) = MainTitle
        strArray(2) = SubTitle
        strArray(3) = StatusTitle
        Return strArray
    End Function
#End Region

#Region "Model L"

    ''' <summary>
    ''' Handles only product type "Z". Any other product type gives the "0" sentinel result, and
    ''' StatusTitle stays Nothing for matched "Z" input.
    ''' </summary>
    Public Function ML_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Dim MainTitle, SubTitle, StatusTitle As String
        Dim strArray(4) As String
        Dim templateName As String
        Select Case Trim(ProdType)
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        MainTitle = "HCFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        ' Left reads the first four characters of the untrimmed model,
                        ' upper-cased. For example, "zf34k5e" gives "ZF34" and selects the ZFBKVE
                        ' variant.
                        If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                            templateName = "ML_22_Scroll_ZFBKVE"
                        Else
                            templateName = "ML_22_Scroll"
                        End If
                    Case "404A", "507"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                            templateName = "ML_404A_Scroll_ZFBKVE"
                        Else
                            ' Non-matching 404A and 507 models get a template whose name starts
                            ' with "MT" rather than "ML".
                            templateName = "MT_404A_Scroll"
                        End If
                    ' "407A" and "407F" share one template, while "407C" has its own.
                    Case "407A", "407F"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        templateName = "ML_407A_Scroll_ZFBKVE"
                    Case "407C"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        templateName = "ML_407C_Scroll_ZFBKVE"
                    Case "134A"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        templateName = "ML_134a_Scroll"
                End Select
            Case Else
                templateName = "0"
                MainTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                SubTitle = "0"
                StatusTitle = "0"
        End Select
        ' Unmatched refrigerants under "Z" return Nothing in slots 0 to 2.
        strArray(0) = templateName
        strArray(1) = MainTitle
        strArray(2) = SubTitle
        strArray(3) = StatusTitle
        Return strArray
    End Function
#End Region

#Region "Model 5"
    ''' <summary>
    ''' Like ML_Sort, handles only product type "Z", but it always supplies a status title. That
    ''' title is the default set below, or "0" for an unknown product type.
    ''' </summary>
    Public Function M5_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String) As String()
        Dim MainTitle, SubTitle, StatusTitle As String
        Dim strArray(4) As String
        ' Set before the Select, so it survives every "Z" path, including an unlisted refrigerant.
        ' Only the Case Else branch replaces it.
        StatusTitle = "50% LOADED"
        Dim templateName As String
        Select Case Trim(ProdType)
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A", "507"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        templateName = "M5_404A_Scroll"
                    Case "134A"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        ' This template name starts with "MT", unlike the "M5" names used by the
                        ' other refrigerants here.
                        templateName = "MT_134a_Scroll_ZMD"
                    Case "410A"
                        MainTitle = "HFC-" & Refrigerant
                        SubTitle = "VALRERIX SCROLL®"
                        ' Compares the first five characters upper-cased. For example, "zbd78kce"
                        ' gives "ZBD78" and selects the ZBD69 template.
                        If UCase(Mid(Model, 1, 5)) = "ZBD69" Or UCase(Mid(Model, 1, 5)) = "ZBD78" Then
                            templateName = "M5_410a_Scroll_ZBD69"
                        Else
                            templateName = "M5_410A_Scroll"
                        End If
                End Select
            ' Overrides the default status title with "0" so that all three title slots signal the
            ' unknown product type.
            Case Else
                templateName = "0"
                MainTitle = "The Product Type " & Trim(ProdType) & " does not exist."
                SubTitle = "0"
                StatusTitle = "0"
        End Select
        ' Same slot layout as the other two functions, so callers can read all three results the
        ' same way.
        strArray(0) = templateName
        strArray(1) = MainTitle
        strArray(2) = SubTitle
        strArray(3) = StatusTitle
        Return strArray
    End Function

#End Region

End Class
