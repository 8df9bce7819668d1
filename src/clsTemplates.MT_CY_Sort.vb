' Maps a compressor's product type, refrigerant, model number and application code to a template
' name plus the brand and family text that go with it, returned as a string array. MT_Sort
' branches first on the trimmed product-type letter, then on the trimmed, uppercased refrigerant,
' and within some branches on model-number prefixes, fixed character positions or the application
' code. CY_Sort follows the same shape for a single product type and refrigerant. Both fill slots
' 0 to 3 with template, brand, family and a fourth value, and an unknown product type yields "0"
' in every slot except the brand, which holds an error message. The two functions share no state
' and can be called in any order.
#Region " Option Statements "

Option Explicit On

#End Region

Partial Public Class clsTemplates

#Region " Objects, Variables, Structures, Enumerations  "
#End Region

#Region " Constructors and Destructors "

#End Region

#Region " Methods and Properties "

    ''' <param name="Application">"MD" for Discus or "MV" for Scroll Medium Temp</param>
    Public Function MT_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()

        ' Upper bound 4 gives five slots, but only indices 0 to 3 are assigned below; any of the
        ' four variables that no branch sets is returned as Nothing in its slot.
        Dim ret(4) As String
        Dim Template As String
        Dim Brand As String
        Dim Family As String
        Dim Load As String

        ' Load is set here only for application code "MM". Otherwise it stays Nothing unless the
        ' unknown-type branch sets it to "0". It is returned in slot 3.
        If Application = "MM" Then Load = "50% LOADED"

        ' Product type is trimmed but not uppercased, so " Z " matches while "z" falls to Case
        ' Else. Refrigerant is trimmed and uppercased only for matching, and the Brand strings
        ' append the caller's value unchanged, so " 134a" under type Z selects the 134A case and
        ' yields "HFC- 134a".
        Select Case Trim(ProdType)

            Case "V"
                ' Any Application other than "V1", including empty, takes the three-stage
                ' template. Brand and family are identical in both arms, and Refrigerant only
                ' feeds the brand text.
                If Application = "V1" Then 'Vilter Single Stage Semi-Herm V1 = single stage, V3 = 3 stage
                    Brand = "Vilter®  HFC-" & Refrigerant
                    Family = "COMPRESSOR"
                    Template = "1V_22_SHVilter"
                Else           'Vilter, 3 Stage Semi-Hermetic
                    Brand = "Vilter®  HFC-" & Refrigerant
                    Family = "COMPRESSOR"
                    Template = "3V_22_SHVilter"
                End If

            Case "A"
                ' Only 22, 404A, 507 and 290 are recognised. Any other refrigerant leaves
                ' Template, Brand and Family as Nothing.
                Select Case UCase(Trim(Refrigerant))
                    Case "22"           'HCFC-22 Semi-Hermetic
                        Brand = "COPELAWELD®  HCFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_22_Aspera"
                    Case "404A", "507"           'HFC-404A Semi-Hermetic
                        Brand = "COPELAWELD®  HFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_404A_Aspera"
                    Case "290"          'HC-290 Semi-Hermetic
                        Brand = "COPELAWELD®  HF-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_290_Aspera"
                End Select

            ' This branch recognises 22, 404A and 134A only and never looks at Model or
            ' Application. Any other refrigerant returns Nothing in slots 0 to 2.
            Case "B"
                'Semi-Hermetic Screw Compressor
                Select Case UCase(Trim(Refrigerant))
                    Case "22"           'HCFC-22 Semi-Hermetic Screw
                        Brand = "VALRERIX®  HCFC-" & Refrigerant
                        Family = "SCREW COMPRESSOR"
                        Template = "MT_22_Screw"
                    Case "404A"           'HFC-404A Semi-Hermetic Screw
                        Brand = "VALRERIX®  HFC-" & Refrigerant
                        Family = "SCREW COMPRESSOR"
                        Template = "MT_404A_Screw"
                    Case "134A"           'HFC-134a Semi-Hermetic Screw
                        Brand = "VALRERIX®  HFC-" & Refrigerant
                        Family = "SCREW COMPRESSOR"
                        Template = "MT_134a_Screw"
                End Select

            Case "H"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"            'HCFC-22 Semi-Hermetic
                        Brand = "COPELAWELD®  HCFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        ' Only the first two characters are compared, after uppercasing, so a
                        ' model starting "js" also picks the _70 template.
                        If UCase(Mid(Model, 1, 2)) = "JS" Then
                            Template = "MT_22_Hermetic_70"
                        Else
                            Template = "MT_22_Hermetic"
                        End If
                    Case "134A"           'HFC-134a Semi-Hermetic
                        Brand = "COPELAWELD®  HFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_134a_Hermetic"
                    ' 507, 404A and 407A share one template and differ only in the brand text,
                    ' which carries the refrigerant as passed.
                    Case "507"           'HFC-404A Hermetic
                        Brand = "COPELAWELD®  HFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_404A_Hermetic"
                    Case "404A"           'HFC-404A Hermetic
                        Brand = "COPELAWELD®  HFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_404A_Hermetic"
                    Case "407A"          'HFC-404A Hermetic
                        Brand = "COPELAWELD®  HFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_404A_Hermetic"
                    Case "502"          'HCFC-502 Hermetic
                        Brand = "COPELAWELD®  HCFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_502_Hermetic"
                    ' The model prefix decides the template. "RS" gives MT_12_Hermetic, a first
                    ' letter of Y or V gives the 90_145_Y template, and anything else, including
                    ' an empty model, falls back to MT_502_Hermetic while the brand still shows
                    ' refrigerant 12.
                    Case "12"          'CFC/HCFC-22 Semi-Hermetic
                        Brand = "COPELAWELD®  HCFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        'Select Template based on Compressor Model prefix.
                        If UCase(Mid(Model, 1, 2)) = "RS" Then
                            Template = "MT_12_Hermetic"
                        ElseIf (UCase(Mid(Model, 1, 1)) = "Y") Or (UCase(Mid(Model, 1, 1)) = "V") Then
                            Template = "MT_12_Semi-Herm_90_145_Y"
                        Else 'Just DEFAULT to R502_Hermetic
                            Template = "MT_502_Hermetic"
                        End If
                    Case "290"          'HC-290 Hermetic
                        Brand = "COPELAWELD®  HF-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_290_Hermetic"
                    Case "448A", "449A"
                        ' Brand, family and template are set only for models beginning "RST". Any
                        ' other 448A or 449A model here returns Nothing in slots 0 to 2.
                        If UCase(Left(Model, 3)) = "RST" Then
                            Brand = "COPELAWELD®  HFO-" & Refrigerant
                            Family = "COMPRESSOR"
                            Template = "MT_448A_Hermetic_RST"
                        End If
                End Select

            Case "Z"
                Select Case UCase(Trim(Refrigerant))          'Determine Refrigerant
                    Case "22", "407C"           'HCFC-22 Scroll
                        Brand = "HCFC-" & Refrigerant
                        Family = "VALRERIX SCROLL®"
                        ' The first four characters are compared against three prefixes. A "ZXI"
                        ' model reaches its own test only when none of those three match, and
                        ' every other model gets MT_22_Scroll.
                        If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" Or UCase(Left(Model, 4)) = "ZF41" Then
                            'Select Template based on Compressor Model prefix.
                            Template = "MV_407C_Scroll_ZFBKVE"
                        Else
                            If UCase(Mid(Model, 1, 3)) = "ZXI" Then
                                'ZXI
                                Template = "MV_404A_Scroll_ZXI"
                            Else
                                Template = "MT_22_Scroll"
                            End If
                        End If
                    Case "134A"          'HFC-134A
                        Brand = "HFC-" & Refrigerant
                        Family = "VALRERIX SCROLL®"
                        ' On a model shorter than three characters, Mid returns only what is
                        ' there, so short models fall to the plain template.
                        If UCase(Mid(Model, 1, 3)) = "ZMD" Then
                            Template = "MT_134a_Scroll_ZMD"    'ZMD highly modulated
                        Else
                            Template = "MT_134a_Scroll"
                        End If
                    Case "404A", "507", "407F"           'HFC-404A Scroll
                        Brand = "HFC-" & Refrigerant
                        Family = "VALRERIX SCROLL®"
                        ' Application is compared untrimmed and case-sensitively. "MV" and "MM"
                        ' share this path and "MD" has its own, while every other value, including
                        ' empty, goes to the final Else.
                        If Application = "MV" Or Application = "MM" Then
                            ' Tests run top to bottom. "ZMD26" therefore reaches MM_404A_Scroll
                            ' before the ZMD18 test, and a ZF25, ZF34 or ZF41 model reaches the
                            ' ZFBKVE template only when it is neither ZFD nor ZMD.
                            If UCase(Mid(Model, 1, 3)) = "ZFD" Or UCase(Mid(Model, 1, 5)) = "ZMD26" Then 'ZFD              
                                Template = "MM_404A_Scroll"
                            ElseIf UCase(Mid(Model, 1, 5)) = "ZMD18" Then
                                Template = "MV_404A_Scroll_ZMD18"     'ZMD highly modulated
                            ElseIf UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" _
                                Or UCase(Left(Model, 4)) = "ZF41" Then 'Select Template based on Compressor Model prefix.
                                Template = "MV_404A_Scroll_ZFBKVE"
                            ElseIf UCase(Mid(Model, 1, 3)) = "ZXI" Then
                                Template = "MV_404A_Scroll_ZXI"   'ZXI              
                            Else
                                Template = "MV_404A_Scroll"
                            End If
                        ElseIf Application = "MD" Then
                            ' Each Mid count matches its prefix length: six characters for
                            ' "ZB95KQ" and seven for "ZB114KQ". Any other MD model gets
                            ' MD_404A_Scroll.
                            If UCase(Mid(Model, 1, 6)) = "ZB95KQ" Or UCase(Mid(Model, 1, 7)) = "ZB114KQ" Then
                                Template = "MD_404A_Scroll_S"
                            Else
                                Template = "MD_404A_Scroll"
                            End If
                        Else
                            ' InStr returns the 1-based position of "K5", or 0 if absent, so the
                            ' test needs "K5" somewhere after the first character. For "ZB45K5E"
                            ' it returns 5 and selects the ZBK5 template. The model is searched as
                            ' given, without UCase.
                            If InStr(1, Model, "K5") > 1 Or InStr(1, Model, "K5") > 1 Then
                                Brand = "HFC-" & Refrigerant
                                Family = "VALRERIX SCROLL®"
                                Template = "MT_407A_Scroll_ZBK5"
                            
                            ElseIf UCase(Mid(Model, 1, 2)) = "ZB" And UCase(Mid(Model, 5, 2)) = "K3" Then
                                ' This is reached by a model starting "ZB" whose fifth and sixth
                                ' characters are "K3", such as "ZB21K3E".
                                Template = "MT_404A_Scroll_K3"
                            
                            ElseIf UCase(Mid(Model, 1, 6)) = "ZB95KC" Or UCase(Mid(Model, 1, 7)) = "ZB114KC" Then
                                Template = "MT_404A_Scroll_KC_S"
                            ElseIf UCase(Mid(Model, 1, 3)) = "ZBD" And UCase(Mid(Model, 6, 3)) = "KQE" Then
                                If UCase(Mid(Model, 4, 2)) = "29" Then
                                    ' For "ZBD29KQE", characters 1 to 3 are "ZBD", 6 to 8 are
                                    ' "KQE" and 4 to 5 are "29", so this template is chosen.
                                    ' "ZBD45KQE" passes the outer test but gets
                                    ' MT_404A_Scroll_KQE.
                                    Template = "MT_404A_Scroll_29KQE"
                                Else
                                    Template = "MT_404A_Scroll_KQE"
                                End If
                            ElseIf UCase(Mid(Model, 1, 2)) = "ZB" Then
                                ' This is the catch-all for remaining "ZB" models, so it must stay
                                ' after the K3, KC_S and KQE tests or those models would land
                                ' here. "ZB45KCE" fails each earlier test and ends here.
                                Template = "MT_404A_Scroll_KC"
                            ElseIf Left(Model, 2) = "ZS" And InStr(1, Model, "KA") > 0 Then
                                ' Left is not uppercased here, so the model must start with "ZS"
                                ' exactly, while "KA" may appear anywhere in it.
                                Template = "MT_404A_Scroll_ZSKA"
                            Else
                                Template = "MT_404A_Scroll"
                            End If
                        End If
                    Case "407A", "407F", "448A", "449A"
                        ' Only "MV" takes the MV templates. "MM", "MD" and any other code go to
                        ' the K5 test instead.
                        If Application = "MV" Then
                            If UCase(Left(Model, 4)) = "ZF25" Or UCase(Left(Model, 4)) = "ZF34" _
                                Or UCase(Left(Model, 4)) = "ZF41" Then 'Select Template based on Compressor Model prefix.
                                Brand = "HFC-" & Refrigerant
                                Family = "VALRERIX SCROLL®"
                                Template = "MV_407A_ScrollZFBKVE"
                            Else
                                Brand = "HFC-" & Refrigerant
                                Family = "VALRERIX SCROLL®"
                                Template = "MV_407A_Scroll"
                            End If
                        Else
                            If InStr(1, Model, "K5") > 1 Or InStr(1, Model, "K5") > 1 Then
                                Brand = "HFC-" & Refrigerant
                                Family = "VALRERIX SCROLL®"
                                Template = "MT_407A_Scroll_ZBK5"
                            Else
                                Brand = "HFC-" & Refrigerant
                                Family = "VALRERIX SCROLL®"
                                Template = "MT_407A_Scroll"
                            End If
                        End If
                        ' This runs after either branch above. For 448A and 449A it replaces the
                        ' HFC- prefix with HFO- and keeps the chosen template and family.
                        If UCase(Trim(Refrigerant)) = "448A" Or UCase(Trim(Refrigerant)) = "449A" Then
                            Brand = "HFO-" & Refrigerant
                        End If
                    Case "410A"           'HFC-410A Scroll
                        'Select Template based on Compressor Model prefix.
                        Brand = "HFC-" & Refrigerant
                        Family = "VALRERIX SCROLL®"
                        ' ZBD69 and ZBD78 are tested before Application, so those models take the
                        ' ZBD69 template whatever the application code.
                        If UCase(Mid(Model, 1, 5)) = "ZBD69" Or UCase(Mid(Model, 1, 5)) = "ZBD78" Then
                            Template = "MT_410A_Scroll_ZBD69"
                        ElseIf Application = "MV" Then
                            Template = "MV_410A_Scroll"
                        Else
                            Template = "MT_410A_Scroll"
                        End If
                    Case "448A", "449A"           'HC-448A Scroll
                        If (Model.ToUpper.StartsWith("ZB")) And InStr(1, Model, "K5") > 1 Then
                            Brand = "HFO-" & Refrigerant
                            Family = "VALRERIX SCROLL®"
                            Template = "MT_448_Scroll"
                        End If
                End Select

            Case "S"
                'Semi-Hermetic Reciprocating Compressor
                Select Case UCase(Trim(Refrigerant)) 'Determine Refrigerant
                    Case "22"  'HCFC-22 Semi-Hermetic
                        Brand = "COPELAMETIC®  HCFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_22_Semi-Herm"

                    ' Four refrigerants share one template, and only the brand text differs.
                    Case "404A", "407A", "407F", "407C" 'HFC-404A Semi-Hermetic
                        Brand = "COPELAMETIC®  HFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_404A_Semi-Herm"

                    ' The model prefix decides the template. "9R" gives 90_130, "NR", "MR" or
                    ' "EWB2" give 90_145, and anything else gives the plain 12 template.
                    Case "12"  'CFC/HCFC-22 Semi-Hermetic
                        Brand = "COPELAMETIC®  CFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        'Select Template based on Compressor Model prefix.
                        If UCase(Mid(Model, 1, 2)) = "9R" Then
                            Template = "MT_12_Semi-Herm_90_130"
                        ElseIf UCase(Mid(Model, 1, 2)) = "NR" Or UCase(Mid(Model, 1, 2)) = "MR" Then
                            Template = "MT_12_Semi-Herm_90_145"
                        ElseIf UCase(Mid(Model, 1, 4)) = "EWB2" Then
                            Template = "MT_12_Semi-Herm_90_145"
                        Else
                            Template = "MT_12_Semi-Herm"
                        End If
                    Case "502"            'HCFC-502 Semi-Hermetic
                        Brand = "COPELAMETIC®  HCFC-" & Refrigerant
                        Family = "COMPRESSOR"
                        Template = "MT_502_Semi-Herm"
                End Select

            Case "D"
                'Discus High Speed Compressor
                Select Case UCase(Trim(Refrigerant))          'Determine Refrigerant
                    Case "22"  'HCFC-22 Discus
                        Brand = "COPELAMETIC®  HCFC-" & Refrigerant
                        Family = "DISCUS® COMPRESSOR"

                        ' Under "MD", models whose first three characters are 3DE, 3DK, 3DP or 3DT
                        ' get the MOD templates, and a fifth character of "S" picks the _S variant
                        ' in both groups. Outside "MD", only a model ending in "AWX" after
                        ' trimming gets a different template from MT_22_Discus.
                        If Application = "MD" Then
                            If UCase(Mid(Model, 1, 3)) = "3DE" Or UCase(Mid(Model, 1, 3)) = "3DK" Or UCase(Mid(Model, 1, 3)) = "3DP" Or UCase(Mid(Model, 1, 3)) = "3DT" Then
                                If UCase(Mid(Model, 5, 1)) = "S" Then
                                    Template = "MD_22_DiscusMOD_S"
                                Else
                                    Template = "MD_22_DiscusMOD"
                                End If
                            ElseIf UCase(Mid(Model, 5, 1)) = "S" Then
                                Template = "MD_22_Discus_S"
                            Else
                                Template = "MD_22_Discus"
                            End If
                        ElseIf Right(Trim(Model), 3) = "AWX" Then
                            Template = "MD_22_Discus_AWX"
                        Else
                            Template = "MT_22_Discus"
                        End If
                    Case "404A", "507"
                        Brand = "COPELAMETIC®  HFC-" & Refrigerant 'HFC-404A Discus
                        Family = "DISCUS® COMPRESSOR"
                        If Application = "MD" Then
                            If UCase(Mid(Model, 1, 3)) = "3DE" Or UCase(Mid(Model, 1, 3)) = "3DK" Or UCase(Mid(Model, 1, 3)) = "3DP" Or UCase(Mid(Model, 1, 3)) = "3DT" Then
                                If UCase(Mid(Model, 5, 1)) = "S" Then
                                    Template = "MD_404A_DiscusMOD_S"
                                Else
                                    Template = "MD_404A_DiscusMOD"
                                End If
                            ElseIf UCase(Mid(Model, 5, 1)) = "S" Then
                                Template = "MD_404A_Discus_S"
                            ElseIf Right(Trim(Model), 3) = "AWX" Then
                                Template = "MD_404A_Discus_AWX"
                            Else
                                Template = "MD_404A_Discus"
                            End If
                        Else
                            ' Any application other than "MD" gets this one template regardless of
                            ' model.
                            Template = "MT_404A_Discus"
                        End If
                    Case "502"          'HCFC-502 Discus
                        Brand = "COPELAMETIC®  HCFC-" & Refrigerant
                        Family = "DISCUS® COMPRESSOR"
                        ' A model whose first four characters are "9DB1" or "9DS1" gets the _25
                        ' template.
                        If UCase(Mid(Model, 1, 4)) = "9DB1" Or UCase(Mid(Model, 1, 4)) = "9DS1" Then
                            Template = "MT_502_Discus_25"
                        Else
                            Template = "MT_502_Discus"
                        End If
                    Case "12"          'CFC-12 Discus
                        Brand = "COPELAMETIC®  CFC-" & Refrigerant
                        Family = "DISCUS® COMPRESSOR"
                        Template = "MT_12_Discus"

                    Case "407A", "407C", "407F"         'HFC-407c Discus
                        Brand = "COPELAMETIC®  HFC-" & Refrigerant
                        Family = "DISCUS® COMPRESSOR"
                        ' The fifth character is compared without UCase, so only an uppercase "S"
                        ' selects the _S template. Application is not consulted.
                        If Mid(Model, 5, 1) = "S" Then
                            Template = "MD_407A_Discus_S"
                        Else
                            Template = "MD_407A_Discus"
                        End If

                    Case "410A"           'HFC-410A Discus
                        'Select Template based on Compressor Model prefix.
                        Brand = "HFC-" & Refrigerant
                        Family = "DISCUS® COMPRESSOR"
                        ' Every 410A model of this type gets the same template, and its brand is
                        ' just the HFC designation.
                        Template = "MD_410A_Discus_3P"

                    Case "134A"           'HFC-134A Discus
                        Brand = "HFC-" & Refrigerant
                        Family = "DISCUS® COMPRESSOR"
                        Template = "MD_134a_Discus"
                End Select


            Case Else
                ' For an unknown product type, template, family and load are set to the marker "0"
                ' and brand gets a readable message. A known type with an unmatched refrigerant
                ' never reaches here and returns Nothing in those slots instead.
                Template = "0"
                Brand = "The Product Type " & Trim(ProdType) & " does not exist."
                Family = "0"
                Load = "0"

        End Select

        'Display Correct Sheet With Correct Info.
        ret(0) = Template
        ' The slot order is template, brand, family, load.
        ret(1) = Brand
        ret(2) = Family
        ret(3) = Load

        Return ret
    End Function

    ''' <summary>
    ''' This follows the same lookup shape as MT_Sort but takes no model or application input. Only
    ''' type "Z" with refrigerant "704A" produces a template.
    ''' </summary>
    Public Function CY_Sort(ByVal ProdType As String, ByVal Refrigerant As String) As String()

        ' Slots 0 to 3 are filled. Slot 3 carries Final_Location, which only the unknown-type
        ' branch sets.
        Dim ret(4) As String
        Dim Template As String
        Dim Brand As String
        Dim Family As String
        Dim Final_Location As String


        Select Case Trim(ProdType)
            'Zone Scroll
            Case "Z"
                Select Case UCase(Trim(Refrigerant))
                    Case "704A"           'First Zone Scroll DH Units
                        Brand = "HCF-" & Refrigerant
                        Family = "VALRERIX SCROLL®"
                        Template = "CY_704A_Scroll"
                    ' Any other refrigerant for type "Z" leaves all four values as Nothing, unlike
                    ' an unknown type, which returns "0" markers.
                    Case Else

                End Select
            Case Else
                Template = "0"
                Brand = "The Product Type " & Trim(ProdType) & " does not exist."
                Family = "0"
                Final_Location = "0"
        End Select

        'Display Correct Sheel With Correct Info.
        ret(0) = Template
        ret(1) = Brand
        ret(2) = Family
        ' Final_Location is "0" for an unknown product type and Nothing otherwise.
        ret(3) = Final_Location

        Return ret
    End Function

#End Region


End Class
