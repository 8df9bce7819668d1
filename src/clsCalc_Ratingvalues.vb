' Evaluates a ten-term cubic polynomial in evaporating and condensing temperature from the RT
' coefficients, optionally divides it by a second polynomial built from the PW coefficients, and
' rounds the result to a step chosen from its size and the selected test type. Callers set the
' coefficients, both temperatures, RunTest and RoundingMethod through properties, then call
' FNC_CalulateRatingValue. That method stores the unrounded figure in NonRounded_Ratings and hands
' control to FNC_RoundRatingValue. The rounding helpers SUB_INIT_RoundingPosition and SUB_Nearest
' pass their results only through shared private fields (varValue, varTmpNum, varCeiling,
' varRoundNum), so an instance keeps the working state of its latest calculation. Two independent
' helpers turn a voltage code plus frequency, phase and product type into a display label, and
' compute an amperage scaling factor from nominal and test voltages.
Imports System.Math

Public Class clsCalc_Ratingvalues
    ''' <summary>
    ''' RT0 to RT9 are the coefficients of the rating polynomial. RT0 is the constant term and the
    ''' rest follow the term order used in FNC_CalulateRatingValue: E, C, E², E·C, C², E³, C·E²,
    ''' E·C², C³, with E the evaporating and C the condensing temperature.
    ''' </summary>
    Private mvarRT0 As Double 'local copy
    Private mvarRT1 As Double 'local copy
    Private mvarRT2 As Double 'local copy
    Private mvarRT3 As Double 'local copy
    Private mvarRT4 As Double 'local copy
    Private mvarRT5 As Double 'local copy
    Private mvarRT6 As Double 'local copy
    Private mvarRT7 As Double 'local copy
    Private mvarRT8 As Double 'local copy
    Private mvarRT9 As Double 'local copy
    ''' <summary>
    ''' PW0 to PW9 are coefficients of a second polynomial with the same term order, used only when
    ''' RunTest is EER, where the RT polynomial is divided by it.
    ''' </summary>
    Private mvarPW0 As Double 'local copy
    Private mvarPW1 As Double 'local copy
    Private mvarPW2 As Double 'local copy
    Private mvarPW3 As Double 'local copy
    Private mvarPW4 As Double 'local copy
    Private mvarPW5 As Double 'local copy
    Private mvarPW6 As Double 'local copy
    Private mvarPW7 As Double 'local copy
    Private mvarPW8 As Double 'local copy
    Private mvarPW9 As Double 'local copy
    Private mvarEvapTemp As Double 'local copy
    Private mvarCondTemp As Double 'local copy
    ''' <summary>
    ''' Defaults to 0, which matches no enum member; with 0 the rounding step falls through to Case
    ''' Else and the calculation returns 0.
    ''' </summary>
    Private mvarRunTest As RunTestConstants 'local copy
    ''' <summary>
    ''' Single, so the Double result of the polynomial is narrowed when stored here.
    ''' </summary>
    Private mvarNonRoundedRatings As Single 'local copy
    ''' <summary>
    ''' When True, mvarTestValue replaces the polynomial result but still passes through the same
    ''' rounding rules.
    ''' </summary>
    Private mvarTesting As Boolean
    Private mvarTestValue As Double
    'Variables
    'Variables used to round numbers
    Private varPOS As Integer
    ''' <summary>
    ''' Holds the rounding step that FNC_RoundRatingValue finally snaps to; 0 means keep decimal
    ''' precision instead of rounding to a multiple.
    ''' </summary>
    Private varCeiling As Integer
    Private varFloor As Integer
    Private varDifference As Integer
    ''' <summary>
    ''' Working value after the first rounding pass; it is what FNC_RoundRatingValue returns, so it
    ''' is Single regardless of varValue's precision.
    ''' </summary>
    Private varTmpNum As Single
    ''' <summary>
    ''' Text form of varTmpNum, used only to measure its length for varPOS.
    ''' </summary>
    Private varTmpNumSTR As String
    ''' <summary>
    ''' Unrounded result shared by FNC_CalulateRatingValue, SUB_INIT_RoundingPosition and
    ''' SUB_Nearest; calling FNC_RoundRatingValue on its own rounds whatever the last calculation
    ''' left here, which is 0 on a new instance.
    ''' </summary>
    Private varValue As Double
    Private varDigits As Integer
    ''' <summary>
    ''' True means FNC_RoundRatingValue applies a second rounding to varTmpNum; False means
    ''' varTmpNum is already final.
    ''' </summary>
    Private varRoundNum As Boolean
    'Parameters
    Private vNumToRound As Double
    ''' <summary>
    ''' 0 or 2 selects the coarser rounding table in SUB_INIT_RoundingPosition; any other value
    ''' selects the finer table.
    ''' </summary>
    Private mvarRoundingMethod As Integer
    ''' <summary>
    ''' SUB_INIT_RoundingPosition matches these numeric values directly as the integers 1 to 5, so
    ''' renumbering the members would change which rounding rule applies.
    ''' </summary>
    Public Enum RunTestConstants
        Capacity = 1
        EER = 2
        Watts = 3
        Amps = 4
        MassFlow = 5
    End Enum
    ''' <summary>
    ''' Controls both whether the EER division happens and which branch of the rounding tables
    ''' applies.
    ''' </summary>
    Public Property RunTest() As RunTestConstants
        Get
            RunTest = mvarRunTest
        End Get
        Set(ByVal value As RunTestConstants)
            mvarRunTest = value
        End Set
    End Property
    Public Property CondTemp() As Double
        Get
            CondTemp = mvarCondTemp
        End Get
        Set(ByVal value As Double)
            mvarCondTemp = value
        End Set
    End Property
    Public Property EvapTemp() As Double
        Get
            EvapTemp = mvarEvapTemp
        End Get
        Set(ByVal value As Double)
            mvarEvapTemp = value
        End Set
    End Property
    Public Property PW9() As Double
        Get
            PW9 = mvarPW9
        End Get
        Set(ByVal value As Double)
            mvarPW9 = value
        End Set
    End Property
    Public Property PW8() As Double
        Get
            PW8 = mvarPW8
        End Get
        Set(ByVal value As Double)
            mvarPW8 = value
        End Set
    End Property
    Public Property PW7() As Double
        Get
            PW7 = mvarPW7
        End Get
        Set(ByVal value As Double)
            mvarPW7 = value
        End Set
    End Property
    Public Property PW6() As Double
        Get
            PW6 = mvarPW6
        End Get
        Set(ByVal value As Double)
            mvarPW6 = value
        End Set
    End Property
    Public Property PW5() As Double
        Get
            PW5 = mvarPW5
        End Get
        Set(ByVal value As Double)
            mvarPW5 = value
        End Set
    End Property
    Public Property PW4() As Double
        Get
            PW4 = mvarPW4
        End Get
        Set(ByVal value As Double)
            mvarPW4 = value
        End Set
    End Property
    Public Property PW3() As Double
        Get
            PW3 = mvarPW3
        End Get
        Set(ByVal value As Double)
            mvarPW3 = value
        End Set
    End Property
    Public Property PW2() As Double
        Get
            PW2 = mvarPW2
        End Get
        Set(ByVal value As Double)
            mvarPW2 = value
        End Set
    End Property
    Public Property PW1() As Double
        Get
            PW1 = mvarPW1
        End Get
        Set(ByVal value As Double)
            mvarPW1 = value
        End Set
    End Property
    Public Property PW0() As Double
        Get
            PW0 = mvarPW0
        End Get
        Set(ByVal value As Double)
            mvarPW0 = value
        End Set
    End Property
    Public Property RT9() As Double
        Get
            RT9 = mvarRT9
        End Get
        Set(ByVal value As Double)
            mvarRT9 = value
        End Set
    End Property
    Public Property RT8() As Double
        Get
            RT8 = mvarRT8
        End Get
        Set(ByVal value As Double)
            mvarRT8 = value
        End Set
    End Property
    Public Property RT7() As Double
        Get
            RT7 = mvarRT7
        End Get
        Set(ByVal value As Double)
            mvarRT7 = value
        End Set
    End Property
    Public Property RT6() As Double
        Get
            RT6 = mvarRT6
        End Get
        Set(ByVal value As Double)
            mvarRT6 = value
        End Set
    End Property
    Public Property RT5() As Double
        Get
            RT5 = mvarRT5
        End Get
        Set(ByVal value As Double)
            mvarRT5 = value
        End Set
    End Property
    Public Property RT4() As Double
        Get
            RT4 = mvarRT4
        End Get
        Set(ByVal value As Double)
            mvarRT4 = value
        End Set
    End Property
    Public Property RT3() As Double
        Get
            RT3 = mvarRT3
        End Get
        Set(ByVal value As Double)
            mvarRT3 = value
        End Set
    End Property
    Public Property RT2() As Double
        Get
            RT2 = mvarRT2
        End Get
        Set(ByVal value As Double)
            mvarRT2 = value
        End Set
    End Property
    Public Property RT1() As Double
        Get
            RT1 = mvarRT1
        End Get
        Set(ByVal value As Double)
            mvarRT1 = value
        End Set
    End Property
    Public Property RT0() As Double
        Get
            RT0 = mvarRT0
        End Get
        Set(ByVal value As Double)
            mvarRT0 = value
        End Set
    End Property
    ''' <summary>
    ''' Overwritten on every FNC_CalulateRatingValue call and never read by it, so writing this
    ''' beforehand does not affect the calculation.
    ''' </summary>
    Public Property NonRounded_Ratings() As Single
        Get
            NonRounded_Ratings = mvarNonRoundedRatings
        End Get
        Set(ByVal value As Single)
            mvarNonRoundedRatings = value
        End Set
    End Property
    Public Property RoundNum() As Double
        Get
            RoundNum = vNumToRound
        End Get
        Set(ByVal value As Double)
            vNumToRound = value
        End Set
    End Property
    Public Property TestValue() As Double
        Get
            TestValue = mvarTestValue
        End Get
        Set(ByVal value As Double)
            mvarTestValue = value
        End Set
    End Property
    ''' <summary>
    ''' When set, FNC_CalulateRatingValue ignores coefficients and temperatures and rounds TestValue
    ''' instead.
    ''' </summary>
    Public Property Testing() As Boolean
        Get
            Testing = mvarTesting
        End Get
        Set(ByVal value As Boolean)
            mvarTesting = value
        End Set
    End Property
    ''' <summary>
    ''' Compared only against 0 and 2; every other value, including negatives, takes the finer
    ''' table.
    ''' </summary>
    Public Property RoundingMethod() As Integer
        Get
            RoundingMethod = mvarRoundingMethod
        End Get
        Set(ByVal value As Integer)
            mvarRoundingMethod = value
        End Set
    End Property
    ''' <summary>
    ''' Returns TestVolts divided by a reference voltage picked by the first matching rule. Order
    ''' matters, because the exact-match rules at the top shadow the broader Volts2 and Volts3 rules
    ''' below them. Integer operands with / give floating division, so nothing is truncated, and a
    ''' zero divisor yields infinity or NaN rather than an exception.
    ''' </summary>
    Public Function DetermineAmpFactor(ByVal Volts1 As Integer, ByVal Volts2 As Integer, ByVal Volts3 As Integer, ByVal Hertz As Integer, ByVal TestVolts As Integer) As Single
        ' Volts1 is consulted only in this test: with Volts1 and Volts2 both zero, Volts3 is the
        ' sole reference, e.g. TestVolts 230 over Volts3 230 gives 1.
        If Volts1 = 0 And Volts2 = 0 Then
            DetermineAmpFactor = TestVolts / Volts3
        ElseIf Volts2 = 220 And Hertz = 50 And TestVolts = 230 Then
            DetermineAmpFactor = 1
        ElseIf Volts2 = 380 And Hertz = 50 And TestVolts = 400 Then
            DetermineAmpFactor = 1
        ElseIf Volts2 = 380 And Hertz = 50 And TestVolts = 200 Then
            DetermineAmpFactor = 0.5
        ElseIf Volts3 = 220 And Hertz = 50 And TestVolts = 400 Then
            DetermineAmpFactor = TestVolts / Volts2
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
            ' Fallback reference is the mean of Volts2 and Volts3: e.g. Volts2 = 200, Volts3 = 240
            ' at 60 Hz with TestVolts 230 gives 230 / ((200 + 240) / 2) = 230 / 220 ≈ 1.045.
            DetermineAmpFactor = TestVolts / ((Volts2 + Volts3) / 2)
        End If

    End Function
    ''' <summary>
    ''' Builds a display label by lookup on Hertz, then Phase, then the Volts code. Only Hertz "60"
    ''' or "50" and Phase "1" or "3" are handled. The label is the voltage rating, phase and
    ''' frequency joined by dashes, then space padding, then a dash and a code. ProdType matters
    ''' only for the few codes that test it.
    ''' </summary>
    Public Function DetermineVoltageValue(ByVal Volts As String, ByVal Hertz As String, ByVal Phase As String, ByVal ProdType As String) As String
        ' Stays empty for every combination not listed below, so an empty result signals an
        ' unrecognised code, frequency or phase.
        DetermineVoltageValue = ""
        Select Case Hertz
            Case "60"
                'Beginning of 60 Hertz
                Select Case Phase
                    Case "1"
                        'Beginning of 1 Phase
                        Select Case Volts
                            Case "CAA"
                                DetermineVoltageValue = "115-1-60             -CAA"
                            Case "IAB"
                                DetermineVoltageValue = "230-1-60             -IAB"
                            Case "SEA"
                                DetermineVoltageValue = "115-1-60             -SEA"
                            Case "IFA"
                                DetermineVoltageValue = "115-1-60             -IFA"
                            Case "CAB"
                                DetermineVoltageValue = "230-1-60             -CAB"
                            Case "PFB"
                                DetermineVoltageValue = "230-1-60             -PFB"
                            Case "PKB"
                                DetermineVoltageValue = "230-1-60             -PKB"
                            Case "PAB" 'Added 8/23/2004
                                DetermineVoltageValue = "230-1-60             -PAB"
                            Case "CAH"
                                DetermineVoltageValue = "208-1-60             -CAH"
                            Case "PFH"
                                DetermineVoltageValue = "208-1-60             -PFH"
                            Case "CAV"
                                DetermineVoltageValue = "208/230-1-60       -CAV"
                            Case "CFA"
                                DetermineVoltageValue = "115-1-60             -CFA"
                            Case "CFB"
                                DetermineVoltageValue = "230-1-60             -CFB"
                            Case "CFV"
                                DetermineVoltageValue = "208/230-1-60       -CFV"
                            Case "CSV"
                                DetermineVoltageValue = "208/230-1-60       -CSV"
                            Case "IAA"
                                DetermineVoltageValue = "115-1-60             -IAA"
                            Case "IAB"
                                DetermineVoltageValue = "230-1-60             -IAB"
                            Case "IAH"
                                DetermineVoltageValue = "208-1-60             -IAH"
                            Case "IAV"
                                DetermineVoltageValue = "208/230-1-60       -IAV"
                            Case "PAA"
                                DetermineVoltageValue = "115-1-60             -PAA"
                            Case "PAV"
                                DetermineVoltageValue = "208/230-1-60       -PAV"
                            Case "PFJ"
                                DetermineVoltageValue = "265-1-60             -PFJ"
                            Case "PAJ"
                                DetermineVoltageValue = "265-1-60             -PAJ"
                            Case "PFQ"
                                DetermineVoltageValue = "265-1-60             -PFQ"
                            Case "PFV"
                                DetermineVoltageValue = "208/230-1-60       -PFV"
                            Case "SAA"
                                DetermineVoltageValue = "115-1-60             -SAA"
                            Case "XAA"
                                DetermineVoltageValue = "115-1-60             -XAA"
                            Case "XAB"
                                DetermineVoltageValue = "230-1-60             -XAB"
                        End Select
                        'End of 1 Phase
                    Case "3"
                        'Beginning of 3 Phase
                        Select Case Volts
                            Case "TE5"
                                DetermineVoltageValue = "200/230-3-60       -TE5"
                            Case "EWD"
                                DetermineVoltageValue = "460-3-60             -EWD"
                            Case "EWE"
                                DetermineVoltageValue = "575-3-60             -EWE"
                            Case "ES8"
                                DetermineVoltageValue = "200/220-380-3-60   -ES8"
                            Case "ESX"
                                DetermineVoltageValue = "220-3-60             -ESX"
                            Case "EW8"
                                DetermineVoltageValue = "200/220-380-3-60   -EW8"
                            Case "FSC"
                                DetermineVoltageValue = "208/230-3-60       -FSC"
                            Case "TKC"
                                DetermineVoltageValue = "208/230-3-60       -TKC"
                            Case "FSD"
                                DetermineVoltageValue = "460-3-60             -FSD"
                            Case "FSU"
                                DetermineVoltageValue = "200-3-60             -FSU"
                            Case "FWC"
                                DetermineVoltageValue = "208/230-3-60       -FWC"
                            Case "FWD"
                                DetermineVoltageValue = "460-3-60             -FWD"
                            Case "FXD"
                                DetermineVoltageValue = "460-3-60             -FXD"
                            Case "FXU" '15/03/2016
                                DetermineVoltageValue = "200-3-60             -FXU"
                            Case "FXX"
                                DetermineVoltageValue = "220-3-60             -FXX"
                            Case "TA7"
                                DetermineVoltageValue = "380-3-60             -TA7"
                            Case "TAC"
                                DetermineVoltageValue = "208/230-3-60       -TAC"
                            Case "TAD"
                                DetermineVoltageValue = "460-3-60             -TAD"
                            Case "TAE"
                                DetermineVoltageValue = "575-3-60             -TAE"
                            Case "TAU"
                                DetermineVoltageValue = "200-3-60             -TAU"
                            Case "TF5"
                                DetermineVoltageValue = "200/230-3-60       -TF5"
                            Case "TX5"
                                DetermineVoltageValue = "200/230-3-60       -TX5"
                            Case "TF7"
                                DetermineVoltageValue = "380-3-60             -TF7"
                            Case "TX7"
                                DetermineVoltageValue = "380-3-60             -TX7"
            'TFC, TFD, TFE, TFU, TXD (19 Jul 2005)
                            Case "TFC"
                                DetermineVoltageValue = "208/230-3-60       -TFC"
                            Case "TFD"
                                DetermineVoltageValue = "460-3-60             -TFD"
                            Case "TXD"
                                DetermineVoltageValue = "460-3-60             -TXD"
                            Case "TFE"
                                DetermineVoltageValue = "575-3-60             -TFE"
                            Case "TFU"
                                DetermineVoltageValue = "200-3-60             -TFU"
                            Case "TH7"
                                DetermineVoltageValue = "380-3-60             -TH7"
                            Case "THC"
                                DetermineVoltageValue = "208/230-3-60       -THC"
                            Case "THD"
                                DetermineVoltageValue = "460-3-60             -THD"
                            Case "THE"
                                DetermineVoltageValue = "575-3-60             -THE"
                            Case "TLC"
                                DetermineVoltageValue = "208/230-3-60       -TLC"
                            Case "TLD"
                                DetermineVoltageValue = "460-3-60             -TLD"
                            Case "TLE"
                                DetermineVoltageValue = "575-3-60             -TLE"
                            Case "TS7"
                                DetermineVoltageValue = "380-3-60             -TS7"
                            Case "TSC"
                                DetermineVoltageValue = "208/230-3-60       -TSC"
                            Case "TSD"
                                DetermineVoltageValue = "460-3-60             -TSD"
                            Case "TSE"
                                DetermineVoltageValue = "575-3-60             -TSE"
                            Case "TSK"
                                DetermineVoltageValue = "208/230-460-3-60   -TSK"
                            Case "TSN"
                                DetermineVoltageValue = "230/460-3-60       -TSN"
                            Case "TSU"
                                DetermineVoltageValue = "200-3-60             -TSU"
                            Case "TW5"
                                DetermineVoltageValue = "200/230-3-60       -TW5"
                            Case "TW7"
                                DetermineVoltageValue = "380-3-60             -TW7"
                            Case "TWC"
                                DetermineVoltageValue = "208/230-3-60       -TWC"
                            Case "TWD"
                                DetermineVoltageValue = "460-3-60             -TWD"
                            Case "TWE"
                                DetermineVoltageValue = "575-3-60             -TWE"
                            Case "TWK"
                                DetermineVoltageValue = "208/230-460-3-60   -TWK"
                            Case "TXE"
                                DetermineVoltageValue = "575-3-60             -TXE"
                            Case "TXK"
                                DetermineVoltageValue = "208/230-460-3-60   -TXK"
                            Case "TXN"
                                DetermineVoltageValue = "230/460-3-60       -TXN"
                            Case "TEC"
                                DetermineVoltageValue = "208/230-3-60       -TEC"
                            Case "TE7"
                                DetermineVoltageValue = "380-3-60             -TE7"
                            Case "TEE"
                                DetermineVoltageValue = "575-3-60             -TEE"
                            Case "TED"
                                DetermineVoltageValue = "460-3-60             -TED"
                            Case "TA5"
                                DetermineVoltageValue = "200/230-3-60       -TA5"
                        End Select
                        'End of 3 Phase
                End Select
                'End of 60 Hertz
            Case "50"
                'Beginning of 50 Hertz
                Select Case Phase
                    Case "1"
                        'Beginning of 1 Phase
                        Select Case Volts
                            Case "CAA"
                                DetermineVoltageValue = "100-1-50             -CAA"
                            Case "CAB"
                                DetermineVoltageValue = "200/240-1-50       -CAB"
                            ' At 50 Hz this code yields a label whose trailing code is IFB rather
                            ' than the input code.
                            Case "IAB"
                                DetermineVoltageValue = "200/240-1-50       -IFB"
                            Case "CAF"
                                DetermineVoltageValue = "115-1-50             -CAF"
                            Case "CAG"
                                ' ProdType "A" selects the 220/240 rating and every other value,
                                ' including empty, gives 230; IAG and PAG below follow the same
                                ' split.
                                If ProdType = "A" Then DetermineVoltageValue = "220/240-1-50       -CAG" Else DetermineVoltageValue = "230-1-50             -CAG"
                            Case "CAS"
                                ' Here "Z" selects 220 and anything else 240; IAS follows the same
                                ' rule.
                                If ProdType = "Z" Then DetermineVoltageValue = "220-1-50             -CAS" Else DetermineVoltageValue = "240-1-50             -CAS"
                            Case "PFS"
                                DetermineVoltageValue = "220-1-50             -PFS"
                            Case "PFX"
                                DetermineVoltageValue = "240-1-50             -PFX"
                            Case "CAV"
                                ' Either "S" or "D" selects the dual 200/220 rating, anything else
                                ' 200; CFV and IAV repeat this test.
                                If ProdType = "S" Or ProdType = "D" Then DetermineVoltageValue = "200/220-1-50       -CAV" Else DetermineVoltageValue = "200-1-50             -CAV"
                            Case "CAZ"
                                DetermineVoltageValue = "220/240-1-50       -CAZ"
                            Case "CFV"
                                If ProdType = "S" Or ProdType = "D" Then DetermineVoltageValue = "200/220-1-50       -CFV" Else DetermineVoltageValue = "200-1-50             -CFV"
                            Case "CFZ"
                                DetermineVoltageValue = "220/240-1-50       -CFZ"
                            Case "IAA"
                                DetermineVoltageValue = "100-1-50             -IAA"
                            Case "IAF"
                                DetermineVoltageValue = "115-1-50             -IAF"
                            Case "IAG"
                                If ProdType = "A" Then DetermineVoltageValue = "220/240-1-50       -IAG" Else DetermineVoltageValue = "230-1-50             -IAG"
                            Case "IAS"
                                If ProdType = "Z" Then DetermineVoltageValue = "220-1-50             -IAS" Else DetermineVoltageValue = "240-1-50             -IAS"
                            Case "IAT"
                                DetermineVoltageValue = "200/240-1-50       -IAT"
                            Case "PFI"
                                DetermineVoltageValue = "208/230-1-50       -PFI"
                            Case "IAV"
                                If ProdType = "S" Or ProdType = "D" Then DetermineVoltageValue = "200/220-1-50       -IAV" Else DetermineVoltageValue = "200-1-50             -IAV"
                            Case "IAZ"
                                DetermineVoltageValue = "220/240-1-50       -IAZ"
                            Case "PAA"
                                DetermineVoltageValue = "100-1-50             -PAA"
                            Case "PAG"
                                If ProdType = "A" Then DetermineVoltageValue = "220/240-1-50       -PAG" Else DetermineVoltageValue = "230-1-50             -PAG"
                            Case "PAI"
                                DetermineVoltageValue = "208/230-1-50       -PAI"
                            Case "PAJ"
                                DetermineVoltageValue = "220/240-1-50       -PAJ"
                            Case "PAV"
                                DetermineVoltageValue = "200-1-50             -PAV"
                            Case "PFG"
                                DetermineVoltageValue = "230-1-50             -PFG"
                            Case "CFG"
                                DetermineVoltageValue = "230-1-50             -CFG"
                            Case "PAZ"
                                DetermineVoltageValue = "220/240-1-50       -PAZ"
                            Case "PFJ"
                                DetermineVoltageValue = "220/240-1-50       -PFJ"
                            Case "PFT"
                                DetermineVoltageValue = "200/240-1-50       -PFT"
                            Case "PFV"
                                DetermineVoltageValue = "200-1-50             -PFV"
                            Case "PFZ"
                                DetermineVoltageValue = "220/240-1-50       -PFZ"
                            Case "SAA"
                                DetermineVoltageValue = "100-1-50             -SAA"
                            Case "SAZ"
                                DetermineVoltageValue = "220/240-1-50       -SAZ"
                        End Select
                    Case "3"
                        Select Case Volts
                            Case "ES8"
                                DetermineVoltageValue = "200/346-3-50       -ES8"
                            Case "ESL"
                                DetermineVoltageValue = "210/240-380-3-50   -ESL"
                            Case "ESM"
                                DetermineVoltageValue = "380/420-3-50       -ESM"
                            Case "EW8"
                                DetermineVoltageValue = "200/346-3-50       -EW8"
                            Case "FSD"
                                DetermineVoltageValue = "380/420-3-50       -FSD"
                            Case "FSM"
                                DetermineVoltageValue = "380/420-3-50       -FSM"
                            Case "FSR"
                                DetermineVoltageValue = "200/240-3-50       -FSR"
                            Case "TKR"
                                DetermineVoltageValue = "200/240-3-50       -TKR"
                            Case "FXD"
                                DetermineVoltageValue = "380/420-3-50       -FXD"
                            Case "TAC"
                                ' TAC, TFC, THC, TLC, TSC and TWC at 50 Hz all return a label
                                ' ending in -TAC, split by ProdType "Z" (200) versus anything else
                                ' (200/220).
                                If ProdType = "Z" Then DetermineVoltageValue = "200-3-50             -TAC" Else DetermineVoltageValue = "200/220-3-50       -TAC"
                            Case "TAD"
                                DetermineVoltageValue = "380/420-3-50       -TAD"
                            Case "TAE"
                                DetermineVoltageValue = "500-3-50             -TAE"
                            Case "TAM"
                                DetermineVoltageValue = "380/420-3-50       -TAM"
                            Case "TAU"
                                DetermineVoltageValue = "200-3-50             -TAU"
                            Case "TF5"
                                ' TF5 and TW5 split the other way: "Z" gives 200/220, anything
                                ' else 200/240.
                                If ProdType = "Z" Then DetermineVoltageValue = "200/220-3-50       -TF5" Else DetermineVoltageValue = "200/240-3-50       -TF5"
                            Case "TX5"
                                DetermineVoltageValue = "200/220-3-50       -TX5"
                            Case "TF9"
                                DetermineVoltageValue = "415-3-50             -TF9"
                            Case "TFC"
                                If ProdType = "Z" Then DetermineVoltageValue = "200-3-50             -TAC" Else DetermineVoltageValue = "200/220-3-50       -TAC"
                            Case "TFD"
                                DetermineVoltageValue = "380/420-3-50       -TFD"
                            Case "TXD"
                                DetermineVoltageValue = "380/420-3-50       -TXD"
                            Case "TFP"
                                DetermineVoltageValue = "380-3-50             -TFP"
                            Case "TFE"
                                DetermineVoltageValue = "500-3-50             -TFE"
                            Case "TFM"
                                DetermineVoltageValue = "380/420-3-50       -TFM"
                            Case "TFU"
                                DetermineVoltageValue = "200-3-50             -TFU"
                            Case "TFW"
                                DetermineVoltageValue = "200/220-3-50       -TFW"
                            Case "THC"
                                If ProdType = "Z" Then DetermineVoltageValue = "200-3-50             -TAC" Else DetermineVoltageValue = "200/220-3-50       -TAC"
                            Case "THD"
                                DetermineVoltageValue = "380/420-3-50       -THD"
                            Case "THE"
                                DetermineVoltageValue = "500-3-50             -THE"
                            Case "TLC"
                                If ProdType = "Z" Then DetermineVoltageValue = "200-3-50             -TAC" Else DetermineVoltageValue = "200/220-3-50       -TAC"
                            Case "TLD"
                                DetermineVoltageValue = "380/420-3-50       -TLD"
                            Case "TLE"
                                DetermineVoltageValue = "500-3-50             -TLE"
                            Case "TSC"
                                If ProdType = "Z" Then DetermineVoltageValue = "200-3-50             -TAC" Else DetermineVoltageValue = "200/220-3-50       -TAC"
                            Case "TSD"
                                DetermineVoltageValue = "380/420-3-50       -TSD"
                            Case "TSE"
                                DetermineVoltageValue = "500-3-50             -TSE"
                            Case "TSK"
                                DetermineVoltageValue = "200/400-3-50       -TSK"
                            Case "TSM"
                                DetermineVoltageValue = "380/420-3-50       -TSM"
                            Case "TSN"
                                DetermineVoltageValue = "200/400-3-50       -TSN"
                            Case "TSU"
                                DetermineVoltageValue = "200-3-50             -TSU"
                            Case "TW5"
                                If ProdType = "Z" Then DetermineVoltageValue = "200/220-3-50       -TW5" Else DetermineVoltageValue = "200/240-3-50       -TW5"
                            Case "TWC"
                                If ProdType = "Z" Then DetermineVoltageValue = "200-3-50             -TAC" Else DetermineVoltageValue = "200/220-3-50       -TAC"
                            Case "TWD"
                                DetermineVoltageValue = "380/420-3-50       -TWD"
                            Case "TWE"
                                DetermineVoltageValue = "500-3-50             -TWE"
                            Case "TWR"
                                DetermineVoltageValue = "200/240-3-50       -TWR"
                            Case "TXE"
                                DetermineVoltageValue = "500-3-50             -TXE"
                            Case "TFR"
                                DetermineVoltageValue = "220/240-3-50       -TFR"
                            Case "TXK"
                                DetermineVoltageValue = "200/400-3-50       -TXK"
                            Case "TXN"
                                DetermineVoltageValue = "200/400-3-50       -TXN"
                        End Select
                End Select
                'End of 50 Hertz
        End Select
    End Function
    ''' <summary>
    ''' Returns the rounded rating as Single. The unrounded Double is stored in NonRounded_Ratings
    ''' first, and the rounding step then reads the shared varValue field rather than taking an
    ''' argument.
    ''' </summary>
    Public Function FNC_CalulateRatingValue() As Single
        If mvarTesting = False Then
            ' Example with only RT0 = 100 and RT1 = 2 set and EvapTemp = 10: every other term is
            ' zero, so the sum is 100 + 2 × 10 = 120.
            varValue = mvarRT0
            varValue = varValue + (mvarRT1 * mvarEvapTemp)
            varValue = varValue + (mvarRT2 * mvarCondTemp)
            varValue = varValue + (mvarRT3 * mvarEvapTemp ^ 2)
            varValue = varValue + (mvarRT4 * (mvarEvapTemp * mvarCondTemp))
            varValue = varValue + (mvarRT5 * mvarCondTemp ^ 2)
            varValue = varValue + (mvarRT6 * mvarEvapTemp ^ 3)
            varValue = varValue + (mvarRT7 * (mvarCondTemp * mvarEvapTemp ^ 2))
            varValue = varValue + (mvarRT8 * (mvarEvapTemp * mvarCondTemp ^ 2))
            varValue = varValue + (mvarRT9 * mvarCondTemp ^ 3)
            If mvarRunTest = RunTestConstants.EER Then
                ' Declared Single, so the divisor polynomial accumulates at single precision and
                ' each partial sum is narrowed, while the numerator stays Double.
                Dim varValue2 As Single
                varValue2 = mvarPW0
                varValue2 = varValue2 + (mvarPW1 * mvarEvapTemp)
                varValue2 = varValue2 + (mvarPW2 * mvarCondTemp)
                varValue2 = varValue2 + (mvarPW3 * mvarEvapTemp ^ 2)
                varValue2 = varValue2 + (mvarPW4 * mvarEvapTemp * mvarCondTemp)
                varValue2 = varValue2 + (mvarPW5 * mvarCondTemp ^ 2)
                varValue2 = varValue2 + (mvarPW6 * mvarEvapTemp ^ 3)
                varValue2 = varValue2 + (mvarPW7 * mvarCondTemp * mvarEvapTemp ^ 2)
                varValue2 = varValue2 + (mvarPW8 * mvarEvapTemp * mvarCondTemp ^ 2)
                varValue2 = varValue2 + (mvarPW9 * mvarCondTemp ^ 3)
                ' EER is numerator over divisor, e.g. 36000 / 3000 = 12; a divisor that evaluates
                ' to zero gives floating-point infinity or NaN, not an exception.
                varValue = varValue / varValue2
            End If
        Else
            varValue = mvarTestValue
        End If
        ' Must run before rounding, because SUB_Nearest can round varValue in place, and this copy
        ' is meant to hold the unrounded figure.
        mvarNonRoundedRatings = varValue
        FNC_CalulateRatingValue = FNC_RoundRatingValue
        Exit Function
    End Function
    ''' <summary>
    ''' Chooses how varValue is rounded. It sets varTmpNum to a first rounding, sets varCeiling to
    ''' the step FNC_RoundRatingValue will snap to (0 for decimal precision), and sets varRoundNum
    ''' to whether that second pass runs. Band thresholds are tested on the value already rounded to
    ''' a whole number.
    ''' </summary>
    Private Sub SUB_INIT_RoundingPosition()
        ' Reset on every call, because SUB_Nearest(1) and the EER and Amps branches clear it.
        varRoundNum = True
        ' Coarser table: Capacity, Watts and MassFlow snap to whole-number steps that grow with
        ' magnitude, while EER and Amps keep one decimal.
        If mvarRoundingMethod = 2 Or mvarRoundingMethod = 0 Then
            Select Case mvarRunTest
                ' Capacity example: 12345.6 rounds to 12346, which lies in 10000 to 49999, so the
                ' step is 100 and FNC_RoundRatingValue gives Round(123.46) × 100 = 12300.
                Case 1
                    ' Math.Round without a digit count rounds midpoints to even, so 2.5 becomes 2
                    ' and 3.5 becomes 4; the step snapping later behaves the same way.
                    varTmpNum = Round(varValue)
                    ' Str puts a leading space before non-negative numbers, which Trim removes;
                    ' the length of this text feeds varPOS in SUB_Nearest.
                    varTmpNumSTR = Trim(Str(varTmpNum))
                    ' Below 1000 the step is 1: SUB_Nearest(1) clears varRoundNum, so varTmpNum,
                    ' already Round(varValue), is the final result.
                    If varTmpNum < 1000 Then
                        SUB_Nearest(1)
                        ' Each assignment after a SUB_Nearest call replaces the varCeiling that
                        ' SUB_Nearest set, so the step actually used is the argument passed.
                        varCeiling = 1
                    ElseIf varTmpNum >= 1000 And varTmpNum < 10000 Then
                        SUB_Nearest(10)
                        varCeiling = 10
                    ElseIf varTmpNum >= 10000 And varTmpNum < 50000 Then
                        SUB_Nearest(100)
                        varCeiling = 100
                    ElseIf varTmpNum >= 50000 And varTmpNum < 100000 Then
                        SUB_Nearest(500)
                        varCeiling = 500
                    ElseIf varTmpNum >= 100000 Then
                        SUB_Nearest(1000)
                        varCeiling = 1000
                    End If
                ' EER and Amps keep one decimal and skip the second pass, e.g. 11.87 becomes 11.9.
                Case 2, 4
                    varRoundNum = False
                    varTmpNum = Round(varValue, 1)
                    varCeiling = 0
                ' Watts uses finer bands than Capacity: e.g. 7321 lies in 5000 to 9999, so the
                ' step is 50 and 7321 / 50 = 146.42 rounds to 146, giving 7300.
                Case 3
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
                    ElseIf varTmpNum > 10000 Then
                        SUB_Nearest(100)
                        varCeiling = 100
                    End If
                ' MassFlow adds a step-5 band for 500 to 999: e.g. 637 / 5 = 127.4 rounds to 127,
                ' giving 635.
                Case 5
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
                    ElseIf varTmpNum > 10000 Then
                        SUB_Nearest(100)
                        varCeiling = 100
                    End If
                ' Any RunTest outside 1 to 5, including the default 0, produces 0.
                Case Else
                    varTmpNum = 0
            End Select
        Else
            ' Finer table: Capacity, Watts and MassFlow share one set of bands, starting with
            ' tenths and half units for small values.
            Select Case mvarRunTest
                Case 1, 3, 5
                    varTmpNum = Round(varValue)
                    varTmpNumSTR = Trim(Str(varTmpNum))
                    ' Below 75 one decimal is kept, e.g. 42.37 becomes 42.4, and the later
                    ' Round(…, 1) leaves it unchanged.
                    If varTmpNum < 75 Then
                        varTmpNum = Round(varValue, 1)
                        varCeiling = 0
                    ElseIf varTmpNum >= 75 And varTmpNum < 150 Then
                        ' 75 to 149 snaps to the nearest 0.5: 98.37 / 5 = 19.674 rounds to 19.7,
                        ' and × 5 gives 98.5.
                        varTmpNum = Round(varValue / 5, 1) * 5
                        varCeiling = 0
                    ElseIf varTmpNum >= 150 And varTmpNum < 1000 Then
                        SUB_Nearest(1)
                        varCeiling = 1
                    ElseIf varTmpNum >= 1000 And varTmpNum < 2000 Then
                        ' 1000 to 1999 uses step 5: 1237 / 5 = 247.4 rounds to 247, giving 1235.
                        SUB_Nearest(5)
                        varCeiling = 5
                    ElseIf varTmpNum >= 2000 And varTmpNum < 10000 Then
                        SUB_Nearest(10)
                        varCeiling = 10
                    ElseIf varTmpNum >= 10000 And varTmpNum < 20000 Then
                        SUB_Nearest(50)
                        varCeiling = 50
                    ElseIf varTmpNum >= 20000 And varTmpNum < 100000 Then
                        SUB_Nearest(100)
                        varCeiling = 100
                    ElseIf varTmpNum >= 100000 And varTmpNum < 200000 Then
                        SUB_Nearest(500)
                        varCeiling = 500
                    ElseIf varTmpNum >= 200000 Then
                        SUB_Nearest(1000)
                        varCeiling = 1000
                    End If
                Case 2, 4
                    varRoundNum = False
                    ' EER and Amps snap to multiples of 0.02 and skip the second pass: 10.548 / 2
                    ' = 5.274 rounds to 5.27, and × 2 gives 10.54.
                    varTmpNum = Round(varValue / 2, 2) * 2 'Changed on 12/29/2009
                    varCeiling = 0
                Case Else
                    varTmpNum = 0
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Rounds the value held in varValue under the current RunTest and RoundingMethod and returns
    ''' it as Single. Called on its own, it reuses varValue from the previous calculation.
    ''' </summary>
    Public Function FNC_RoundRatingValue() As Single
        Dim varDNum As Long
        Dim varNum As Double
        Dim varString As String
        varDNum = 0
        varString = ""
        varNum = 0
        ' Sets varTmpNum, varCeiling and varRoundNum, which the lines below read.
        SUB_INIT_RoundingPosition()
        If varRoundNum = True Then
            If varCeiling = 0 Then
                ' A step of 0 means the first pass already chose decimal precision; rounding to
                ' one decimal again keeps values from the 0.1 and 0.5 bands as they are.
                varTmpNum = Round(varTmpNum, 1)
            Else
                ' Snaps to a multiple of the step with midpoints going to even: 1245 / 10 = 124.5
                ' becomes 124, giving 1240, while 1255 / 10 = 125.5 becomes 126, giving 1260. The
                ' outer Round makes the product a whole number.
                varTmpNum = Round(Round(varTmpNum / varCeiling, 0) * varCeiling, 0)
            End If
        End If
        FNC_RoundRatingValue = varTmpNum
        Exit Function
    End Function


    ''' <summary>
    ''' For step 1 it rounds varValue in place and clears varRoundNum so no second pass runs. For
    ''' the other listed steps it sets varDigits, varCeiling, varFloor and varDifference. In every
    ''' case it computes varPOS from the length of varTmpNumSTR. Callers reassign varCeiling right
    ''' after the call, so the value set here does not reach FNC_RoundRatingValue.
    ''' </summary>
    Private Sub SUB_Nearest(ByVal vNearest As Integer)
        Select Case vNearest
            Case 1
                varDigits = 1
                ' Changes the shared varValue itself; NonRounded_Ratings was copied before
                ' rounding began, so that copy keeps the unrounded figure.
                varValue = Round(varValue)
                varRoundNum = False
            Case 5
                varDigits = 1
                varCeiling = 10
                varFloor = 5
                varDifference = 3
            Case 10
                varDigits = 1
                varCeiling = 10
                varFloor = 5
                varDifference = 6
            Case 50
                varDigits = 1
                varCeiling = 100
                varFloor = 50
                varDifference = 25
            Case 100
                varDigits = 2
                varCeiling = 100
                varFloor = 50
                varDifference = 51
            Case 500
                varDigits = 2
                varCeiling = 500
                varFloor = 100
                varDifference = 50
            Case 1000
                varDigits = 3
                varCeiling = 10000
                varFloor = 1000
                varDifference = 500
            Case Else
                varDigits = 1
        End Select
        ' E.g. varTmpNumSTR "12346" with varDigits 2 gives 5 + 1 − 2 = 4.
        varPOS = Len(varTmpNumSTR) + 1 - varDigits
    End Sub
End Class
