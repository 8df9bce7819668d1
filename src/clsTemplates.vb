Option Strict Off
Option Explicit On
Partial Public Class clsTemplates

#Region "---   Coast Analysis   ---"

    'UPGRADE_NOTE: Object Variant may not be destroyed until it is explicitly set to Nothing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9E157F7-EF0C-4016-87C2-7CE1F6BB57A6"'
    Public Function CA_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal mfg As String) As Object
        ' ----------------------------------------------------------------------
        ' This function will sort the data from the PerfRatings number to
        ' determine the label template.
        '
        ' Inputs:
        '    ProdType as a string used to sort out the labeling information.
        '    Refrigerant as a string given by the application.
        '    mfg as the manufacturer name shown on the label.
        '
        ' Outputs:
        '    Function returns an array with Template, Refrigerant and Application info.
        ' ----------------------------------------------------------------------
        Dim RefrigText As String, Application As String, DrawDiagram As String
        ' Bound 4 gives five slots, 0 to 4. Slot 4 is never filled and stays Nothing, so callers
        ' read only slots 0 to 3.
        Dim Return_Renamed(4) As String
        Dim TemplateName As String

        ' ProdType is trimmed but, unlike Refrigerant, not upper-cased before matching.
        Select Case Trim(ProdType)

            Case "Z"
                'Sort data for Scroll Compressor
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        ' The label repeats Refrigerant as passed in, not the trimmed upper-case
                        ' key, so " 22" matches yet prints "HCFC- 22".
                        RefrigText = "HCFC-" & Refrigerant
                        Application = Trim(mfg) & " SCROLL"
                        TemplateName = "CA_22_Scroll"

                    Case "410A"
                        RefrigText = "HFC-" & Refrigerant
                        Application = Trim(mfg) & " SCROLL"
                        ' 410A shares the R-22 scroll template. Only the refrigerant text differs.
                        TemplateName = "CA_22_Scroll"

                End Select
            Case "D" 'A  Discuss
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        RefrigText = "HFC-" & Refrigerant
                        Application = Trim(mfg) & " Semi-Hermetic"
                        TemplateName = "LD_404A_Discus"

                End Select
            Case "S"
                Select Case UCase(Trim(Refrigerant))
                    Case "22" '22 App. non-Free Gas and Free Gas
                        RefrigText = "HCFC-" & Refrigerant
                        Application = Trim(mfg) & " Semi-Hermetic"
                        TemplateName = "CA_22_SH"

                End Select
            ' Only an unknown ProdType yields the "0" placeholders. A known ProdType with an
            ' unmatched refrigerant returns Nothing in slots 0 to 3.
            Case Else
                'Unknown product type
                TemplateName = "0"
                RefrigText = "The Product Type " & Trim(ProdType) & " does not exist."
                Application = "0"
                DrawDiagram = "0"

        End Select

        ' Slot order is what callers rely on: 0 is the template, 1 the refrigerant text, 2 the
        ' application text and 3 the diagram, which is set only in Case Else here.
        Return_Renamed(0) = TemplateName
        Return_Renamed(1) = RefrigText
        Return_Renamed(2) = Application
        Return_Renamed(3) = DrawDiagram
        ' The String array is returned as Object, so callers index it late-bound.
        CA_Sort = Return_Renamed

    End Function
#End Region
#Region "---   Louisville  ---"

    'UPGRADE_NOTE: Object Variant may not be destroyed until it is explicitly set to Nothing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9E157F7-EF0C-4016-87C2-7CE1F6BB57A6"'
    Public Function CL_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal mfg As String) As Object
        ' ----------------------------------------------------------------------
        ' This function will sort the data from the PerfRatings number to
        ' determine the label template.
        '
        ' Inputs:
        '    ProdType as a string used to sort out the labeling information.
        '    Refrigerant as a string given by the application.
        '    mfg as the manufacturer name shown on the label.
        '
        ' Outputs:
        '    Function returns an array with Template, Refrigerant and Application info.
        ' ----------------------------------------------------------------------
        Dim RefrigText As String, Application As String, DrawDiagram As String
        Dim Return_Renamed(4) As String
        Dim TemplateName As String

        Select Case Trim(ProdType)

            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        'Ultimately, we want larger text frames for "Carlyle Hermetic" in this case
                        If Trim(UCase(mfg)) = "CARLYLE" Then
                            RefrigText = "HFC-" & Refrigerant
                            Application = Trim(mfg) & " Semi-Hermetic"
                            TemplateName = "LD_404A_Discus_CA"
                        End If
                        If Trim(UCase(mfg)) = "BITZER" Then
                            RefrigText = "HFC-" & Refrigerant
                            Application = Trim(mfg) & " Semi-Hermetic"
                            TemplateName = "LD_404A_Discus_B"
                        End If
                    ' Only Bitzer gets an R-22 Discus template on this line.
                    Case "22"
                        If Trim(UCase(mfg)) = "BITZER" Then
                            RefrigText = "HCFC-" & Refrigerant
                            Application = Trim(mfg) & " Semi-Hermetic"
                            TemplateName = "LD_22_Discus"
                        End If
                End Select

            Case Else
                'Unknown product type
                TemplateName = "0"
                RefrigText = "The Product Type " & Trim(ProdType) & " does not exist."
                Application = "0"
                DrawDiagram = "0"

        End Select

        Return_Renamed(0) = TemplateName
        Return_Renamed(1) = RefrigText
        Return_Renamed(2) = Application
        Return_Renamed(3) = DrawDiagram
        CL_Sort = Return_Renamed

    End Function
#End Region
#Region "---   Mexico   ---"

    'UPGRADE_NOTE: Object Variant may not be destroyed until it is explicitly set to Nothing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="E9E157F7-EF0C-4016-87C2-7CE1F6BB57A6"'
    Public Function CM_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal mfg As String) As Object
        ' ----------------------------------------------------------------------
        ' This function will sort the data from the PerfRatings number to
        ' determine the label template.
        '
        ' Inputs:
        '    ProdType as a string used to sort out the labeling information.
        '    Refrigerant as a string given by the application.
        '    mfg as the manufacturer name shown on the label.
        '
        ' Outputs:
        '    Function returns an array with Template, Refrigerant and Application info.
        ' ----------------------------------------------------------------------
        Dim RefrigText As String, Application As String, DrawDiagram As String
        Dim Return_Renamed(4) As String
        Dim TemplateName As String

        Select Case Trim(ProdType)

            Case "D"
                Select Case UCase(Trim(Refrigerant))
                    Case "404A"
                        'Ultimately, we want larger text frames for "Carlyle Hermetic" in this case
                        If Trim(UCase(mfg)) = "BITZER" Then
                            RefrigText = "HFC-" & Refrigerant
                            Application = Trim(mfg) & " Semi-Hermetic"
                            TemplateName = "MB_404A_Discus"
                        End If
                        If Trim(UCase(mfg)) = "CARLYLE" Then
                            RefrigText = "HFC-" & Refrigerant
                            Application = Trim(mfg) & " Semi-Hermetic"
                            TemplateName = "MD_404A_Discus_CA"
                        End If
                    Case "22"

                        If Trim(UCase(mfg)) = "BITZER" Then
                            RefrigText = "HCFC-" & Refrigerant
                            Application = Trim(mfg) & " Semi-Hermetic"
                            TemplateName = "MB_22_Discus"
                        End If

                End Select

            Case Else
                'Unknown product type
                TemplateName = "0"
                RefrigText = "The Product Type " & Trim(ProdType) & " does not exist."
                Application = "0"
                DrawDiagram = "0"

        End Select

        Return_Renamed(0) = TemplateName
        Return_Renamed(1) = RefrigText
        Return_Renamed(2) = Application
        Return_Renamed(3) = DrawDiagram
        CM_Sort = Return_Renamed

    End Function
#End Region
#Region "---   X2 and X3 Coast   ---"

    ''' <summary>
    ''' This sorter picks the template from Application (X2 or X3), not from Refrigerant.
    ''' Refrigerant only fills the label text.
    ''' </summary>
    Public Function X2_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Application As String) As String()
        Dim Refrigrenvedex, Comptype, DrawDiagram, TemplateName As String
        Dim Return_Renamed(4) As String

        Select Case Trim(ProdType)

            Case "S"
                Select Case UCase(Trim(Application))
                    Case "X2"
                        ' "HFC- " keeps a space before the refrigerant, so "404A" prints
                        ' "RENVEDEX® HFC- 404A".
                        Refrigrenvedex = "RENVEDEX® HFC- " & Refrigerant
                        Comptype = "COMPRESSOR"
                        TemplateName = "X2_404A_Semi-Herm"

                    Case "X3"
                        Refrigrenvedex = "RENVEDEX® HFC- " & Refrigerant
                        Comptype = "COMPRESSOR"
                        TemplateName = "X3_404A_Semi-Herm"

                End Select

            Case "H"
                Select Case UCase(Trim(Application))
                    Case "X2"
                        Refrigrenvedex = "RENVEDEX® HFC- " & Refrigerant
                        Comptype = "COMPRESSOR"
                        ' X2 uses the same semi-hermetic template for both product types. Only X3
                        ' differs, with a Hermetic template for H.
                        TemplateName = "X2_404A_Semi-Herm"

                    Case "X3"
                        Refrigrenvedex = "RENVEDEX® HFC- " & Refrigerant
                        Comptype = "COMPRESSOR"
                        TemplateName = "X3_404A_Hermetic"

                End Select


            Case Else
                'Unknown product type
                TemplateName = "0"
                Refrigrenvedex = "The Product Type " & Trim(ProdType) & " does not exist."
                Comptype = "0"
                DrawDiagram = "0"

        End Select
        ' Slot 3 (DrawDiagram) is set only for an unknown ProdType. On a match it is Nothing.
        Return_Renamed(0) = TemplateName
        Return_Renamed(1) = Refrigrenvedex
        Return_Renamed(2) = Comptype
        Return_Renamed(3) = DrawDiagram
        X2_Sort = Return_Renamed

    End Function
#End Region
#Region "---   Hotelrooms ---"

    ''' <summary>
    ''' There is no Case Else, so an unknown ProdType returns Nothing in every slot rather than the
    ''' "0" placeholders.
    ''' </summary>
    Public Function HR_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        ' ----------------------------------------------------------------------
        ' This function will sort the data from the PerfRatings number to
        ' determine the label template.
        '
        ' Inputs:
        '    ProdType as a string used to sort out the labeling information.
        '    Refrigerant as a string given by the application.
        '    Model as the compressor model number.
        '
        ' Outputs:
        '    Function returns an array with Template, Refrigerant and Comp info.
        ' ----------------------------------------------------------------------
        Dim Refrigrenvedex, Comptype, DrawDiagram As String
        Dim Return_Renamed(4) As String
        Dim TemplateName As String

        Select Case Trim(ProdType)
            Case "Z"
                'Sort data for Scroll Compressor
                Select Case UCase(Trim(Refrigerant))

                    Case "134A"
                        ' InStr is 1-based and starts searching at position 2, so any result above
                        ' 1 means "KCE" was found; "ZH12KCE" gives 5. And does not short-circuit,
                        ' so both tests always run, and a Nothing Model throws at ToUpper.
                        If Model.ToUpper.StartsWith("ZH") And InStr(2, Model, "KCE") > 1 Then
                            Refrigrenvedex = "HFC-" & Refrigerant
                            Comptype = "VALRERIX SCROLL®"
                            TemplateName = "HR_134a_Scroll"
                        End If

                End Select
        End Select
        Return_Renamed(0) = TemplateName
        Return_Renamed(1) = Refrigrenvedex
        Return_Renamed(2) = Comptype
        Return_Renamed(3) = DrawDiagram
        HR_Sort = Return_Renamed

    End Function
#End Region
#Region "---   HP Home and Business   ---"

    Public Function HP_Sort(ByVal ProdType As String, ByVal Refrigerant As String, ByVal Model As String, ByVal Application As String) As String()
        ' ----------------------------------------------------------------------
        ' This function will sort the data from the PerfRatings number to
        ' determine the label template.
        '
        ' Inputs:
        '    ProdType as a string used to sort out the labeling information.
        '    Refrigerant as a string given by the application.
        '    Model as the compressor model number.
        '    Application as the application code.
        '
        ' Outputs:
        '    Function returns an array with Template, Refrigerant, Comp and Diagram info.
        ' ----------------------------------------------------------------------
        Dim Refrigrenvedex, Comptype, DrawDiagram, TemplateName As String
        Dim Return_Renamed(4) As String

        ' The diagram text is decided from Application before the product switch. "Null" is a
        ' literal string, not Nothing. Application is compared untrimmed.
        DrawDiagram = "Null"
        If Application = "HB" Then
            DrawDiagram = "Larger Model Of Uneven Tandem"
        ElseIf Application = "HC" Then
            DrawDiagram = "Smaller Model Of Uneven Tandem"
        End If

        Select Case Trim(ProdType)
            Case "Z"
                'Sort data for Scroll Compressor
                Select Case UCase(Trim(Refrigerant))
                    Case "407C" 'New

                        If Left(Model, 2) = "ZW" Then
                            Refrigrenvedex = "HCFC-" & Refrigerant
                            Comptype = "VALRERIX SCROLL®"
                            TemplateName = "HP_407C_Scroll"
                        Else
                            Refrigrenvedex = "HCFC-" & Refrigerant
                            Comptype = "VALRERIX SCROLL®"
                            TemplateName = "HP_407C_Scroll"
                        End If
                    Case "134A"
                        Refrigrenvedex = "HFC-" & Refrigerant
                        Comptype = "VALRERIX SCROLL®"
                        TemplateName = "HP_134a_Scroll"
                    Case "22"
                        Refrigrenvedex = "HCFC-" & Refrigerant
                        Comptype = "VALRERIX SCROLL®"
                        ' HB and HC share the HA template and differ only in the diagram text set
                        ' above. Any other Application leaves TemplateName Nothing while the two
                        ' label texts are still set.
                        If Application = "HI" Then
                            TemplateName = "HI_22_Scroll"
                        ElseIf Application = "HH" Then
                            TemplateName = "HH_22_Scroll"
                        ElseIf Application = "HE" Then
                            TemplateName = "HE_22_Scroll"
                        ElseIf Application = "HA" Or Application = "HB" Or Application = "HC" Then
                            TemplateName = "HA_22_Scroll"
                        End If
                    Case "404A", "507", "410A"


                        ' For 404A and 507 only HE gives a template, and it reuses the R-22 HE
                        ' one. The HI branch needs 410A and a model starting with ZPI. Because And
                        ' does not short-circuit, Model.ToUpper runs whenever Application is not
                        ' HE, so a Nothing Model throws there.
                        If Application = "HE" Then
                            Refrigrenvedex = "HFC-" & Refrigerant
                            Comptype = "VALRERIX SCROLL®"
                            TemplateName = "HE_22_Scroll"
                        ElseIf Application = "HI" And UCase(Trim(Refrigerant)) = "410A" And _
                            Model.ToUpper.StartsWith("ZPI") And Model.ToUpper.Contains("ZPI") Then
                            Refrigrenvedex = "HFC-" & Refrigerant
                            Comptype = "VALRERIX SCROLL®"
                            TemplateName = "HT_410A_Scroll_ZHI_K1P"
                        End If

                End Select

            Case "H"
                Select Case UCase(Trim(Refrigerant))
                    Case "22"
                        Refrigrenvedex = "DORVINO®  HCFC-" & Refrigerant
                        Comptype = "COMPRESSOR"
                        TemplateName = "HP_22_Hermetic"

                End Select

            ' An unknown ProdType also replaces the diagram text chosen above with "0".
            Case Else
                'Unknown product type
                TemplateName = "0"
                Refrigrenvedex = "The Product Type " & Trim(ProdType) & " does not exist."
                Comptype = "0"
                DrawDiagram = "0"

        End Select

        Return_Renamed(0) = TemplateName
        Return_Renamed(1) = Refrigrenvedex
        Return_Renamed(2) = Comptype
        Return_Renamed(3) = DrawDiagram
        HP_Sort = Return_Renamed

    End Function
#End Region

End Class
