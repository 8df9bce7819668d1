' Builds a rating table as a single delimited string, with records separated by "|" and eleven ";"
' fields per record. The Te and Tc lists are parsed from pipe-separated strings first. Unless
' FirstHalf is "L", one header record per condensing value is written next, carrying its pressure
' label. Then one performance routine is called per evaporating/condensing pair and its reply is
' split into one record per pair. The shared AppCode, blnIncDLT and blnFromRatingTable fields are
' read or set along the way, and AppCode decides which performance routine each pair goes to.
Option Strict Off
Option Explicit On

Partial Public Class clsCalculations

#Region " RatingTable_ "
    ''' <summary>
    ''' Returns the header records, when built, followed by one record per Te/Tc pair. With
    ''' FirstHalf "L" no header is written, so the result has no leading "|" and is empty when no
    ''' rows are produced. dblDischargePress is used only on the "tc" template path, both as a
    ''' header label and as an argument to PerfVals_CO2_.
    ''' </summary>
    Public Function RatingTable_(ByVal Te As String, ByVal Tc As String, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, _
    ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, _
    ByVal ConstSH As String, ByVal cc As String, _
    ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, _
    ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal FirstHalf As String, ByVal UseMetric As Boolean, _
    Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal SIT_c As String = "", _
    Optional ByVal EconBaseRRNo As String = "", Optional ByVal CondSC As Double = 0.0, Optional ByVal TD As Double = 0.0, _
    Optional ByVal ESH As Double = 0, Optional ByVal cmbAutoSC As String = "", Optional ByVal chkEconomizer As Boolean = False, _
    Optional ByVal UseTemplate As String = "", _
    Optional ByVal RoundingMethod As Integer = 0, Optional ByVal Model As String = "", Optional ByVal IsTranscritical As Boolean = False, Optional ByVal dblDischargePress As Double = 1305.0) As String

        ' TeValues and TcValues take indexes 1 to 20, so Te and Tc may hold at most 20 values each. 20 x
        ' 20 = 400 rows fit in strArr.
        Dim TcarrTemp(20) As Double
        ' Each Te/Tc pair fills one row, starting at row 1 and numbered by Counter. Columns 1 to
        ' 11 hold the record fields in output order.
        Dim strArr(500, 22) As String

        ' Starts empty, so only the header branch below adds the leading "|".
        Dim RatingHeader As String = ""
        Dim intCharMarker As Integer
        Dim intTDLMarker As Integer
        Dim strTemp As String
        Dim CountF As Integer
        Dim CounterTc As Integer
        Dim PerfHeader As String
        Dim PerfVals As String
        Dim OK As Boolean
        Dim intFirstLoop As Integer
        Dim intSecondLoop As Integer
        ' DoubleDel is a String. The arithmetic done on it below works only through Option Strict
        ' Off conversions, so it must hold a number, not a parenthesised label, whenever
        ' arithmetic is applied to it.
        Dim DoubleDel As String
        Dim intStrLenPerfHeader As Integer
        Dim strPerfHeader As String
        Dim intPerfHeaderInteger As Integer
        Dim DampersPresent As Boolean

        Dim Counter As Integer
        Dim RetVal As Integer

        Dim EvapTemp, CondTemp As Double

        Dim TeValues(20) As Double
        Dim TcValues(20) As Double

        intCharMarker = 0
        strTemp = ""
        intTDLMarker = 0
        ' A value is stored only when the next "|" is reached, and the first character of each
        ' chunk is dropped as its delimiter. Input must therefore look like "|-10|0|": that gives
        ' two values, -10 and 0. A value without a trailing "|" is not stored.
        While intCharMarker < Len(Te)
            intCharMarker = intCharMarker + 1
            If Mid(Te, intCharMarker, 1) = "|" Then
                If Len(strTemp) <> 0 Then
                    intTDLMarker = intTDLMarker + 1
                    ' Right removes the leading "|". The string is then converted to Double
                    ' implicitly, so a non-numeric value raises an InvalidCastException.
                    TeValues(intTDLMarker) = Right(strTemp, Len(strTemp) - 1)
                    strTemp = ""
                End If
            End If
            strTemp = strTemp & Mid(Te, intCharMarker, 1)
        End While
        ' CountF is the number of evaporating values, indexed from 1.
        CountF = intTDLMarker

        intCharMarker = 0
        strTemp = ""
        intTDLMarker = 0
        ' Tc is parsed with the same scheme, and CounterTc gets its count.
        While intCharMarker < Len(Tc)
            intCharMarker = intCharMarker + 1
            If Mid(Tc, intCharMarker, 1) = "|" Then
                If Len(strTemp) <> 0 Then
                    intTDLMarker = intTDLMarker + 1
                    TcValues(intTDLMarker) = Right(strTemp, Len(strTemp) - 1)
                    strTemp = ""
                End If
            End If
            strTemp = strTemp & Mid(Tc, intCharMarker, 1)
        End While
        CounterTc = intTDLMarker

        Dim strDisplay As String
        Dim COMP_LH, POWER_LH As String
        Dim EER_LH, COP_LH As String
        Dim CAPT_LH As String
        Dim dblDEWLOW_LH, dblDEWMED_LH, dblDEWV As Double

        ' With FirstHalf "L" this whole block is skipped: no header records are written, AppCode
        ' is not defaulted, and blnFromRatingTable is not set True.
        If FirstHalf = "L" Then
        Else
            ' Nothing is turned into an empty string so that the Trim calls here and in the row
            ' loop can run.
            If AppCode Is Nothing Then AppCode = ""

            If AppCode.Trim <> "" Then
                ' Both branches give the same label letters. Only strDisplay differs: "L " for the
                ' listed application codes and "% " for any other code.
                If AppCode = "LV" Or AppCode = "MV" Or AppCode = "HV" Or AppCode = "HG" Or AppCode = "MM" Or AppCode = "LM" Or AppCode = "HI" Or AppCode = "HE" Or AppCode = "AE" Then
                    COMP_LH = "C " : POWER_LH = "P " : CAPT_LH = "A " : EER_LH = "M " : COP_LH = "E " : strDisplay = "L "
                Else
                    COMP_LH = "C " : POWER_LH = "P " : CAPT_LH = "A " : EER_LH = "M " : COP_LH = "E " : strDisplay = "% "
                End If
            Else
                If Left(UseTemplate, 2) = "LV" Or Left(UseTemplate, 2) = "MV" Or Left(UseTemplate, 2) = "HV" Or Left(UseTemplate, 2) = "HG" Or _
                   Left(UseTemplate, 2) = "MM" Or Left(UseTemplate, 2) = "LM" Or Left(UseTemplate, 2) = "HI" Or Left(UseTemplate, 2) = "HE" Or Left(UseTemplate, 2) = "AE" Then

                    COMP_LH = "C " : POWER_LH = "P " : CAPT_LH = "A " : EER_LH = "M " : COP_LH = "E " : strDisplay = "L "
                Else
                    COMP_LH = "C " : POWER_LH = "P " : CAPT_LH = "A " : EER_LH = "M " : COP_LH = "E " : strDisplay = "% "

                End If

                ' When AppCode was empty, it takes the template's first two characters so the row
                ' loop can dispatch on it.
                AppCode = Left(UseTemplate, 2)
            End If

            ' blnIncDLT overrides the display label with "D", which has no trailing space.
            If blnIncDLT Then strDisplay = "D"

            ' Stays True while the performance routines run, and is cleared just before the result
            ' is returned.
            blnFromRatingTable = True

            DampersPresent = False
            RatingHeader = "|"

            ' Forcing ConvMid_Dew True makes the 407C header skip the mid-point branch and use the
            ' plain dew pressure. The flag is cleared again after the header loop.
            If refr = "407C" AndAlso MidDewFlag = "D" Then
                ConvMid_Dew = True
            End If
            Dim blnIsTc As Boolean = True

            ' Condensing values are walked from last to first, matching the order of the row
            ' groups below.
            For intFirstLoop = CounterTc To 1 Step -1

                ' P_Dew is always given Fahrenheit, so metric input is converted first.
                If UseMetric Then
                    dblDEWV = objclsRefrigProps.Cnvrt(TcValues(intFirstLoop), "CtoF")
                Else
                    dblDEWV = TcValues(intFirstLoop)
                End If

                If refr <> "704A" Then
                    If refr = "407C" And ConvMid_Dew = False Then
                        Dim p_Dew, p_Bubble, p_mid As Double
                        p_Dew = objclsRefrigProps.P_Dew(refr, dblDEWV)
                        p_Bubble = objclsRefrigProps.P_Bubble(refr, dblDEWV)
                        ' The label is the mean of dew and bubble pressure. Example with dew 200
                        ' and bubble 190: 195, which prints as "(180)" in imperial units after the
                        ' 14.7 subtraction below.
                        p_mid = (p_Dew + p_Bubble) / 2
                        dblDEWMED_LH = p_mid
                        DoubleDel = dblDEWMED_LH
                    ElseIf refr = "744" And Left(UseTemplate, 2).ToLower() = "tc" Then
                        ' A temperature in none of the bands below is labelled with the caller's
                        ' discharge pressure in psi, the one PerfVals_CO2_ uses for it.
                        DoubleDel = dblDischargePress
                        If UseMetric = True Then
                            blnIsTc = True
                            Dim temparray As Double = TcValues(intFirstLoop)
                            ' Values from 3 to 30 °C take this branch: the pressure is rounded to
                            ' whole psi, converted to bar and rounded again. Setting blnIsTc False
                            ' keeps the metric block below from converting it a second time, or
                            ' doing arithmetic on the "(...)" string.
                            If temparray >= 3 AndAlso temparray <= 30 Then
                                DoubleDel = Math.Round(objclsRefrigProps.P_Dew("744", objclsRefrigProps.Cnvrt(TcValues(intFirstLoop), "CtoF")), 0)
                                DoubleDel = objclsRefrigProps.Cnvrt(DoubleDel, "PSItoBAR")
                                DoubleDel = "(" & Math.Round(DoubleDel - 0, 0) & ")"
                                blnIsTc = False
                            ElseIf temparray = 31 Then
                                DoubleDel = "(" & 80 & ")"
                                blnIsTc = False
                            ElseIf temparray = 36 Then
                                DoubleDel = "(" & 90 & ")"
                                blnIsTc = False
                            ElseIf temparray = 38 Then
                                DoubleDel = "(" & 95 & ")"
                                blnIsTc = False
                            ElseIf temparray = 40 Then
                                DoubleDel = "(" & 100 & ")"
                                blnIsTc = False
                            ElseIf temparray = 44 Then
                                DoubleDel = "(" & 110 & ")"
                                blnIsTc = False
                            ElseIf temparray >= 3 AndAlso temparray <= 7 Then
                                DoubleDel = 592
                            ElseIf temparray >= 9 AndAlso temparray <= 11 Then
                                DoubleDel = 653
                            ElseIf temparray >= 13 AndAlso temparray <= 16 Then
                                DoubleDel = 738
                            ElseIf temparray >= 18.8 AndAlso temparray <= 21.1 Then
                                DoubleDel = 831
                            ElseIf temparray >= 23.8 AndAlso temparray <= 26.1 Then
                                DoubleDel = 933
                            ElseIf temparray >= 28.8 AndAlso temparray <= 31.1 Then
                                DoubleDel = 1088
                            ElseIf temparray >= 33.8 AndAlso temparray <= 36.1 Then
                                DoubleDel = 1305
                            ElseIf temparray >= 38.8 AndAlso temparray <= 41.1 Then
                                DoubleDel = 1450
                            ElseIf temparray >= 43.3 AndAlso temparray <= 46.1 Then
                                DoubleDel = 1668
                            ElseIf temparray >= 48.8 AndAlso temparray <= 51.6 Then
                                DoubleDel = 1741
                            End If
                        Else
                            ' The imperial bands are tested on the Fahrenheit value. Example: 95
                            ' gives 1305, which becomes "(1290)" after 14.7 is subtracted and the
                            ' result rounded.
                            Dim dblPressTc As Double = dblDEWV
                            If dblPressTc >= 38 AndAlso dblPressTc <= 44 Then
                                DoubleDel = 592
                            ElseIf dblPressTc >= 48 AndAlso dblPressTc <= 52 Then
                                DoubleDel = 653
                            ElseIf dblPressTc >= 56 AndAlso dblPressTc <= 62 Then
                                DoubleDel = 738
                            ElseIf dblPressTc >= 66 AndAlso dblPressTc <= 70 Then
                                DoubleDel = 831
                            ElseIf dblPressTc >= 75 AndAlso dblPressTc <= 79 Then
                                DoubleDel = 933
                            ElseIf dblPressTc >= 84 AndAlso dblPressTc <= 88 Then
                                DoubleDel = 1088
                            ElseIf dblPressTc >= 93 AndAlso dblPressTc <= 97 Then
                                DoubleDel = 1305
                            ElseIf dblPressTc >= 98 AndAlso dblPressTc <= 101 Then
                                DoubleDel = 1378
                            ElseIf dblPressTc >= 102 AndAlso dblPressTc <= 106 Then
                                DoubleDel = 1450
                            ElseIf dblPressTc >= 110 AndAlso dblPressTc <= 115 Then
                                DoubleDel = 1668
                            ElseIf dblPressTc >= 120 AndAlso dblPressTc <= 125 Then
                                DoubleDel = 1741
                            End If
                        End If
                    Else
                        ' Any other refrigerant, or 744 without a "tc" template, is labelled with
                        ' its dew pressure.
                        DoubleDel = objclsRefrigProps.P_Dew(refr, dblDEWV)
                    End If
                Else

                    DoubleDel = objclsRefrigProps.P_Dew(refr, dblDEWV)
                End If

                ' blnIsTc changes only in the metric 744 branch, which resets it to True on every
                ' pass. Every other refrigerant therefore gets the psi-to-bar conversion in
                ' metric. In imperial, 14.7 is subtracted: P_Dew 214.7 prints as "(200)".
                If UseMetric Then
                    If blnIsTc Then
                        DoubleDel = objclsRefrigProps.Cnvrt(DoubleDel, "PSItoBAR")
                        DoubleDel = "(" & Math.Round(DoubleDel - 0, 1) & ")"
                    End If
                Else
                    DoubleDel = "(" & Math.Round(DoubleDel - 14.7, 0) & ")"
                End If

                ' 704A gets a blank pressure label, overwriting whatever was computed above.
                If refr = "704A" Then
                    DoubleDel = " "
                End If

                ' A header record uses the same eleven fields as a row. It has -500 in the Te
                ' field, the condensing value, the six default labels, "False", a blank field and
                ' the pressure label.
                RatingHeader = RatingHeader & "-500;" & TcValues(intFirstLoop) & ";" & COMP_LH & ";" & POWER_LH & ";" & CAPT_LH & ";" & EER_LH _
                & ";" & COP_LH & ";" & strDisplay & ";" & DampersPresent & "; ;" & DoubleDel & "|"

            Next
            ' The forced ConvMid_Dew is cleared, so PerfVals_ gets False for every row when 407C
            ' is used with flag "D".
            If refr = "407C" AndAlso MidDewFlag = "D" Then ConvMid_Dew = False
        End If


        ' FirstHalf "F" keeps only the last five Tc entries, in their original order, and "L"
        ' keeps the entries before them. Example with eight entries a1..a8: the reversal into
        ' TcarrTemp and the copy back leave TcValues(1..5) = a4..a8. "F" assumes at least five
        ' entries, and the header above still lists every entry.
        If FirstHalf = "F" Then

            intTDLMarker = CounterTc + 1

            For intSecondLoop = 1 To CounterTc
                intTDLMarker = intTDLMarker - 1
                TcarrTemp(intSecondLoop) = TcValues(intTDLMarker)
            Next intSecondLoop

            intTDLMarker = 0

            For intSecondLoop = 5 To 1 Step -1
                intTDLMarker = intTDLMarker + 1
                TcValues(intTDLMarker) = TcarrTemp(intSecondLoop)
            Next intSecondLoop

            CounterTc = 5
        ElseIf FirstHalf = "L" Then
            ' With five or fewer entries, CounterTc becomes zero or negative and the row loop
            ' below produces no rows.
            CounterTc = CounterTc - 5
        End If
        ' Counter counts the pairs processed and serves as the strArr row index.
        Counter = 0

        ' The outer loop walks condensing entries from last to first and the inner loop walks
        ' evaporating entries in order, so rows are grouped by condensing temperature. EvapTemp
        ' takes the evaporating value and CondTemp the condensing one.
        For intSecondLoop = CounterTc To 1 Step -1
            For intFirstLoop = 1 To CountF

                EvapTemp = TeValues(intFirstLoop)
                CondTemp = TcValues(intSecondLoop)

                ' A non-empty AppCode is left as it is. An empty one is taken from the trimmed
                ' template, whereas the header branch uses the untrimmed one. When FirstHalf is
                ' "L", AppCode must already be non-Nothing here, because only the header branch
                ' replaces Nothing.
                If AppCode.Trim <> "" Then
                    If AppCode = "LV" Or AppCode = "MV" Or AppCode = "HV" Or AppCode = "HG" Or AppCode = "MM" Or AppCode = "LM" Or AppCode = "HI" Or AppCode = "HE" Or AppCode = "AE" Then
                    End If
                Else

                    AppCode = Left(UseTemplate.Trim, 2)

                End If


                ' "HG" is not in this list, so an HG code falls to the Else part, where the
                ' template rather than AppCode chooses the routine.
                If AppCode = "LV" Or AppCode = "MV" Or AppCode = "HV" Or AppCode = "MM" Or AppCode = "LM" Or AppCode = "HI" Or AppCode = "HE" Or AppCode = "AE" Then
                    PerfHeader = PerfVals_Vapor1_(EvapTemp, CondTemp, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, SIT_c, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, _
                                                  CondSC, TD, ESH, cmbAutoSC, chkEconomizer, EconBaseRRNo, UseMetric, 0.0, _
                                                  CapUnits, MFUnits, RoundingMethod, Model)

                    ' The reply is parsed with the same "|"-led scheme. Field 0 is a status
                    ' integer, fields 1 to 6 are labels, and fields 7 and 8 are the dew values.
                    RetVal = 0
                    PerfVals = ""
                    intStrLenPerfHeader = -1

                    While RetVal < Len(PerfHeader)
                        RetVal = RetVal + 1
                        If Mid(PerfHeader, RetVal, 1) = "|" Then
                            If Len(PerfVals) <> 0 Then
                                intStrLenPerfHeader = intStrLenPerfHeader + 1
                                strPerfHeader = Right(PerfVals, Len(PerfVals) - 1)
                                ' CInt raises an exception on a non-numeric status. Status 0 stops
                                ' parsing, so the labels keep the values left by the previous pair
                                ' or by the header defaults.
                                If intStrLenPerfHeader = 0 Then
                                    intPerfHeaderInteger = CInt(strPerfHeader)

                                    If intPerfHeaderInteger = 0 Then
                                        Exit While
                                    End If
                                End If

                                If intStrLenPerfHeader = 1 Then
                                    COMP_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 2 Then
                                    POWER_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 3 Then
                                    CAPT_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 4 Then
                                    EER_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 5 Then
                                    COP_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 6 Then
                                    strDisplay = strPerfHeader
                                End If
                                ' The dew fields are implicitly converted to Double, so they must
                                ' be numeric.
                                If intStrLenPerfHeader = 7 Then
                                    dblDEWLOW_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 8 Then
                                    dblDEWMED_LH = strPerfHeader
                                End If

                                PerfVals = ""
                            End If
                        End If
                        PerfVals = PerfVals & Mid(PerfHeader, RetVal, 1)

                    End While
                Else
                    ' This choice is made on the template prefix. A "tc" prefix is matched
                    ' regardless of case, but "HG" must be upper case.
                    If Left(UseTemplate, 2) = "HG" Then
                        PerfHeader = PerfValsG_(EvapTemp, CondTemp, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag,
                                                UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm,
                                                TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString,
                                                EnvelopeRestrictionNotes, UseMetric, 0.0, CapUnits, MFUnits, RoundingMethod)
                    ElseIf Left(UseTemplate, 2).ToLower() = "tc" Then
                        Dim temp1, temp2 As Double

                        ' Only "Y", "Yes" and "yes" count as set. With RGSH 40 and Te -10, the set
                        ' case gives temp2 = 40 and temp1 = 30. Otherwise temp1 = 40 and temp2 =
                        ' 50.
                        If ConstSH = "Y" Or ConstSH = "Yes" Or ConstSH = "yes" Then
                            temp2 = RGSH ' intCondense
                            temp1 = RGSH + EvapTemp ' intEvap
                        Else
                            temp1 = RGSH ' intCondense
                            temp2 = RGSH - EvapTemp ' intEvap
                        End If

                        ' Defaults "RG" forces the second assignment whatever ConstSH says.
                        If Defaults = "RG" Then
                            temp1 = RGSH ' intCondense

                            temp2 = RGSH - EvapTemp ' intEvap
                        End If
                        ' temp2 is passed in two argument positions, and PerfVals_CO2_ also
                        ' receives the caller's discharge pressure and transcritical flag.
                        PerfHeader = PerfVals_CO2_(TestedVolts, Freq, UseVoltCode, Phase, ProdType, RG_File, SH_File, ConstSH,
                                                    EvapTemp, CondTemp, temp2, temp1, SC, ww, aa, mm, temp2, EnvString, RestrictEnvString,
                                              IsTranscritical, dblDischargePress, UseMetric, CapUnits, MFUnits, True, True)
                    Else
                        Dim strProdType As String = ProdType
                        ' ProdType is swapped only for this call and restored right after. The
                        ' next pair, and the Else branches, therefore see the caller's value.
                        If (UseTemplate.StartsWith("L") And ProdType = "D") Then
                            ProdType = "D_Correction"
                        End If

                        PerfHeader = PerfVals_(EvapTemp, CondTemp, refr, RGSH, SC, Defaults, ConvMid_Dew, MidDewFlag, UseVoltCode, Freq, SC_File, RG_File, SH_File, ConstSH, cc, ww, aa, mm, TestedVolts, Phase, ProdType, CFH, EnvString, RestrictEnvString, EnvelopeRestrictionNotes, UseMetric, 0.0, _
                                                       CapUnits, MFUnits, RoundingMethod, UseTemplate)
                        ProdType = strProdType
                    End If
                    ' The reply is parsed the same way as the PerfVals_Vapor1_ reply above, so
                    ' both must keep the same field order.
                    RetVal = 0
                    PerfVals = ""
                    intStrLenPerfHeader = -1

                    While RetVal < Len(PerfHeader)

                        RetVal = RetVal + 1

                        If Mid(PerfHeader, RetVal, 1) = "|" Then

                            If Len(PerfVals) <> 0 Then
                                intStrLenPerfHeader = intStrLenPerfHeader + 1
                                strPerfHeader = Right(PerfVals, Len(PerfVals) - 1)

                                If intStrLenPerfHeader = 0 Then
                                    intPerfHeaderInteger = CInt(strPerfHeader)

                                    If intPerfHeaderInteger = 0 Then
                                        Exit While
                                    End If
                                End If

                                If intStrLenPerfHeader = 1 Then
                                    COMP_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 2 Then
                                    POWER_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 3 Then
                                    CAPT_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 4 Then
                                    EER_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 5 Then
                                    COP_LH = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 6 Then
                                    strDisplay = strPerfHeader
                                End If
                                If intStrLenPerfHeader = 7 Then
                                    dblDEWLOW_LH = strPerfHeader
                                End If

                                If intStrLenPerfHeader = 8 Then
                                    dblDEWMED_LH = strPerfHeader
                                End If

                                PerfVals = ""
                            End If

                        End If

                        PerfVals = PerfVals & Mid(PerfHeader, RetVal, 1)

                    End While
                End If

                ' Counter advances for every pair, including those whose status is 0 or 2.
                Counter = Counter + 1

                ' The row flag is True only for status 3.
                If intPerfHeaderInteger = 3 Then
                    OK = True
                Else
                    OK = False
                End If

                ' Status 2 writes a row with blank value fields and "False". The dew columns still
                ' take whatever the last parse left in them.
                If intPerfHeaderInteger = 2 Then


                    strArr(Counter, 1) = TeValues(intFirstLoop)
                    strArr(Counter, 2) = TcValues(intSecondLoop)
                    strArr(Counter, 3) = " "
                    strArr(Counter, 4) = " "
                    strArr(Counter, 5) = " "
                    strArr(Counter, 6) = " "
                    strArr(Counter, 7) = " "
                    strArr(Counter, 8) = " "
                    strArr(Counter, 9) = "False"
                    strArr(Counter, 10) = "(" & dblDEWLOW_LH & ")"
                    strArr(Counter, 11) = "(" & dblDEWMED_LH & ")"

                Else
                    strArr(Counter, 1) = TeValues(intFirstLoop)
                    strArr(Counter, 2) = TcValues(intSecondLoop)
                    strArr(Counter, 3) = COMP_LH
                    strArr(Counter, 4) = POWER_LH
                    strArr(Counter, 5) = CAPT_LH
                    strArr(Counter, 6) = EER_LH
                    strArr(Counter, 7) = COP_LH
                    strArr(Counter, 8) = strDisplay
                    strArr(Counter, 9) = OK
                    strArr(Counter, 10) = "(" & dblDEWLOW_LH & ")"
                    strArr(Counter, 11) = "(" & dblDEWMED_LH & ")"
                End If


                ' 704A rows get blank dew columns, one space in column 10 and two in column 11,
                ' replacing the parsed values.
                If refr = "704A" Then
                    strArr(Counter, 10) = " "
                    strArr(Counter, 11) = "  "
                End If

            Next
        Next intSecondLoop
        ' Each row is joined with ";" and ended with "|", then appended after the header records
        ' in the order the rows were filled.
        For intSecondLoop = 1 To Counter
            RatingHeader = RatingHeader & strArr(intSecondLoop, 1) & ";" & strArr(intSecondLoop, 2) & ";" & strArr(intSecondLoop, 3) & ";" _
        & strArr(intSecondLoop, 4) & ";" & strArr(intSecondLoop, 5) & ";" & strArr(intSecondLoop, 6) & ";" & strArr(intSecondLoop, 7) & ";" & strArr(intSecondLoop, 8) & ";" & strArr(intSecondLoop, 9) & ";" & strArr(intSecondLoop, 10) & ";" & strArr(intSecondLoop, 11) & "|"
        Next intSecondLoop

        ' The flag is cleared even when FirstHalf "L" meant it was never set.
        blnFromRatingTable = False

        ' The header records followed by the data rows form the returned table.
        RatingTable_ = RatingHeader

    End Function
#End Region


End Class
