' Rates a compressor at one evaporating and condensing temperature and returns the result as a
' pipe-delimited string. Temperatures are first checked against the operating envelope. Outside
' it, only the evaporating and condensing pressures are reported. Inside it, any restriction area
' is checked, metric inputs are converted to °F, the return gas temperature is chosen from
' Defaults, and the polynomial coefficients parsed from cc, ww, aa and mm are evaluated by Calc10.
' Capacity is then corrected from the rated return gas to the actual suction gas, and the results
' are rounded and packed in a fixed field order.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Public Class clsCalculations
#Region "Public Fields"
#End Region

    Public Function PerfValsG_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, _
ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0) As String

        ' Any runtime error jumps to errorexit, so the caller sees "|0|" and no partial results.
        ' This includes a failed CDbl, a coefficient index past 10, or a division that raises.
        On Error GoTo errorexit
        Dim RestrictionsInEffect As Single
        Dim FileFlag As Boolean
        Dim Amps As Double
        Dim amp_corr As Double
        Dim Pd_e As Double
        Dim Pd_c As Double
        Dim MFcoeffs() As Double
        Dim LiqEnth As Double
        Dim CapCoeffs() As Double
        Dim WattCoeffs() As Double
        Dim dP_c As Double
        Dim bP_c As Double
        Dim RGVapVol As Double
        Dim SuctGasVapVol As Double
        Dim Sub_Cool_Temp As Double
        Dim T_Bub As Double
        Dim T_Dew As Double
        Dim DewPress_e As Double
        Dim BubPress_e As Double
        Dim mix_T As Double
        Dim midP_e As Double
        Dim T_Bub_c As Double
        Dim midP_c As Double
        Dim MidDewStore_Tc As Double
        Dim MidDewStore_Te As Double
        Dim Filechars() As String
        Dim CurrAmpCoeffs() As Double
        Dim SuctGasTemp As Double
        Dim RestrictionNotes As String
        Dim Enthalpy_SC_C As Double
        Dim BubEnth As Double
        Dim DewEnth As Double
        Dim mid_T_e As Double
        Dim mid_T_c As Double
        Dim Capacity As Double
        Dim Watts As Double
        Dim MFlbhr As Double
        Dim MFlbs As Double
        Dim EER As Double
        Dim Enthalpy_e As Double
        Dim Enthalpy_act As Double
        Dim LiqTemp As Double
        Dim Useful_Capacity As Double

        ' Ret_Val slots: 0 status, 1 capacity, 2 watts, 3 amps, 4 mass flow, 5 EER or COP, 6
        ' liquid temperature, 7 evaporating pressure, 8 condensing pressure, 9 useful capacity.
        ' Slots not set on a path stay 0 in the output.
        Dim Ret_Val(9) As Double


        Dim Ret_string As String
        ' Each array holds indices 0 to 10, so at most eleven coefficients per string. A twelfth
        ' coefficient raises and ends in errorexit.
        CapCoeffs = New Double(10) {}
        WattCoeffs = New Double(10) {}
        MFcoeffs = New Double(10) {}
        CurrAmpCoeffs = New Double(10) {}

        ' Status codes set below: 1 acceptable, 2 outside envelope, 3 inside a restricted area, 4
        ' superheat too low. The error return uses 0.
        Ret_Val(0) = 1   ' acceptable


        Ret_string = "Envelope Restrictions will be shown here."
        ' A restriction string of only "|" is treated the same as an empty one, so no restriction
        ' check is made.
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            RestrictionsInEffect = 0
        Else
            RestrictionsInEffect = 1
        End If
        'Make sure that the temperatures are within the envelope
        If objclsTemplates.outsideEnv_(Te, Tc, 0, EnvString) = 1.0! Then
            ' Only pressures are produced here. Capacity, watts, amps, flow, EER, liquid
            ' temperature and useful capacity stay 0.
            Ret_Val(0) = 2   'outside env.
            Ret_string = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."

            ' For "704A", no pressure lookup is made, so Pd_e and Pd_c remain 0. The reported
            ' gauge values then come out as -14.7 psi rounded.
            If Not refr = "704A" Then
                If UseMetric Then
                    ' The pressures and the 407C blocks below work in °F, as the calculation inside
                    ' the envelope does.
                    Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                    Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                    ' Subcooling is a temperature difference, so it is scaled by 9/5 without the
                    ' 32 offset. For example, 5 K becomes 9 °F.
                    SC = SC * 9 / 5
                End If
                Pd_c = objclsRefrigProps.P_Dew(refr, Tc)
                Pd_e = objclsRefrigProps.P_Dew(refr, Te)
                'initialization
                If refr = "407C" Then
                    ' For 407C, a MidDewFlag of "D" forces ConvMid_Dew on. This skips the
                    ' midpoint-pressure block below and, further down, jumps past the temperature
                    ' swap.
                    If MidDewFlag = "D" Then ConvMid_Dew = True
                End If
                If refr = "407C" And Not ConvMid_Dew Then
                    'This is assumed to be providing a Dew Point pressure for 407C,
                    'adjust to mid_point pressure
                    dP_c = objclsRefrigProps.P_Dew(refr, Tc)
                    bP_c = objclsRefrigProps.P_Bubble(refr, Tc)
                    ' The condensing pressure is the average of dew and bubble pressure. For
                    ' example, a dew pressure of 300 and a bubble pressure of 310 give 305.
                    midP_c = (dP_c + bP_c) / 2
                    Pd_c = midP_c
                    DewPress_e = objclsRefrigProps.P_Dew(refr, Te)
                    BubPress_e = objclsRefrigProps.P_Bubble(refr, Te)
                    midP_e = (DewPress_e + BubPress_e) / 2
                    Pd_e = midP_e
                    'Convert to mid_point temperature, then subcool to determine enthalpy
                    T_Bub_c = objclsRefrigProps.T_Bubble(refr, dP_c)
                    Sub_Cool_Temp = T_Bub_c - SC
                    Enthalpy_SC_C = objclsRefrigProps.Enthalpy_L(refr, Sub_Cool_Temp)
                    T_Bub = objclsRefrigProps.T_Bubble(refr, DewPress_e)
                    T_Dew = objclsRefrigProps.T_Dew(refr, DewPress_e)
                    BubEnth = objclsRefrigProps.Enthalpy_L(refr, T_Bub)
                    DewEnth = objclsRefrigProps.Enthalpy_V(refr, T_Dew, DewPress_e)
                    ' Linear interpolation places the subcooled liquid's enthalpy between bubble
                    ' and dew enthalpy and maps it onto the temperature glide. For example,
                    ' Enthalpy_SC_C 40, BubEnth 20, DewEnth 120, T_Bub 20 and T_Dew 30 give mix_T
                    ' = 20/100*10+20 = 22, so mid_T_e = (22+30)/2 = 26.
                    mix_T = (Enthalpy_SC_C - BubEnth) / (DewEnth - BubEnth) * (T_Dew - T_Bub) + T_Bub
                    mid_T_e = (mix_T + (T_Dew)) / 2
                    'Convert the mid_point pressure back to the dew point value and process
                    Pd_e = objclsRefrigProps.P_Bubble(refr, mid_T_e) + DewPress_e
                    Pd_e = Pd_e / 2
                End If
                ' For refrigerants other than 407C, this block computes values but leaves Te, Tc,
                ' Pd_e and Pd_c unchanged.
                If ConvMid_Dew = True Then
                    dP_c = objclsRefrigProps.P_Dew(refr, Tc)
                    bP_c = objclsRefrigProps.P_Bubble(refr, Tc)
                    midP_c = (dP_c + bP_c) / 2
                    DewPress_e = objclsRefrigProps.P_Dew(refr, Te)
                    T_Bub_c = objclsRefrigProps.T_Bubble(refr, dP_c)
                    ' The condensing midpoint temperature averages the bubble and dew
                    ' temperatures. For example, a dew of 100 and a bubble of 90 give 95.
                    mid_T_c = (T_Bub_c + Tc) / 2
                    Sub_Cool_Temp = T_Bub_c - SC
                    Enthalpy_SC_C = objclsRefrigProps.Enthalpy_L(refr, Sub_Cool_Temp)
                    T_Bub = objclsRefrigProps.T_Bubble(refr, DewPress_e)
                    T_Dew = objclsRefrigProps.T_Dew(refr, DewPress_e)
                    BubEnth = objclsRefrigProps.Enthalpy_L(refr, T_Bub)
                    DewEnth = objclsRefrigProps.Enthalpy_V(refr, T_Dew, DewPress_e)
                    mix_T = (Enthalpy_SC_C - BubEnth) / (DewEnth - BubEnth) * (T_Dew - T_Bub) + T_Bub
                    mid_T_e = (mix_T + (T_Dew)) / 2
                    MidDewStore_Tc = Tc
                    MidDewStore_Te = Te
                    ' Only 407C without the "D" flag has its dew temperatures replaced by the
                    ' midpoint temperatures before the pressures are reported.
                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            GoTo NoConvMid_Dew
                        Else
                            Te = mid_T_e
                            Tc = mid_T_c
                        End If
                    End If
                End If
NoConvMid_Dew:
                ' A -999 from either dew-pressure lookup is handled as a failure and returns
                ' "|0|".
                If Pd_c = -999 Or Pd_e = -999 Then
                    GoTo errorexit
                End If
            End If

            ' The metric evaporating pressure keeps one decimal and the condensing pressure keeps
            ' none.
            If UseMetric Then
                Ret_Val(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(Pd_e, "PSItoBAR"), 1), "###.0")
                Ret_Val(8) = Math.Round(objclsRefrigProps.Cnvrt(Pd_c, "PSItoBAR"), 0)
            Else
                ' 14.7 is subtracted to give gauge pressure. Low gauge values keep one decimal.
                ' For example, 20 psia gives 5.3, while 40 psia gives 25.3, which rounds to 25.
                If Pd_e - 14.7 < 10 Then
                    Ret_Val(7) = Math.Round(Pd_e - 14.7, 1)
                Else
                    Ret_Val(7) = Math.Round(Pd_e - 14.7, 0)
                End If
                Ret_Val(8) = Math.Round(Pd_c - 14.7, 0)
            End If
        Else
            'In normal envelope
            'Check to see if compressor is outside restricted area, if so
            'print warning message
            If RestrictionsInEffect = 1 Then   'See if envelope restrictions in place
                ' A zero from the restricted-envelope test marks the point as inside the
                ' restricted area. The notes then replace the message and the status becomes 3,
                ' but the calculation still runs.
                If objclsTemplates.outsideEnv_(Te, Tc, RestrictionsInEffect, RestrictEnvString) = 0.0 Then   'Restrict if zero
                    Ret_string = EnvelopeRestrictionNotes
                    Ret_Val(0) = 3
                Else
                    Ret_string = "Envelope Restrictions will be shown here."
                End If
            End If

            ' The curves, property calls and the superheat check below all work in °F, so the
            ' metric inputs are converted first.
            If UseMetric Then
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                SC = SC * 9 / 5
                UsefulSH = UsefulSH * 9 / 5
                ' In "RG" mode RGSH is an absolute temperature and needs the full C-to-F
                ' conversion. In "SH" mode it is a superheat difference, so only the 9/5 scale
                ' applies.
                If Defaults = "RG" Then
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                ElseIf Defaults = "SH" Then
                    RGSH = RGSH * 9 / 5
                End If

            End If

            'Commences calculations in standard envelope.
            'Option 1 - backwards iteration with no superheat defined.
            '           Should supply return gas superheat file
            'Option 2 - backwards iteration with constant superheat defined
            '           Should supply return gas superheat file and constant superheat value
            'Option 3 - forward iteration with suction gas temp defined
            '           Should supply return gas temperature file
            'Option 4 - forward iteration with superheat defined
            '           Should supply return gas superheat value
            If Defaults = "Y" Then
                ' SuctGasTemp is the return gas temperature actually in use. RG_File is the return
                ' gas temperature the coefficients were rated at.
                FileFlag = True
                ' With constant superheat, the rated and actual return gas temperatures are equal.
                ' The vapor volume ratio below is then 1 and no flow correction results.
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    'option 2 - const superheat
                    SuctGasTemp = Te + SH_File
                    ' RG_File is overwritten here, so the file value passed in is ignored whenever
                    ' ConstSH is set.
                    RG_File = Te + SH_File
                Else
                    'Option 1 - superheat read from file
                    SuctGasTemp = RG_File
                End If
            ElseIf Defaults = "RG" Then
                'option 3 - calculate SuctGasTemp based on RGSH as absolute RG temp
                FileFlag = False
                ' The actual suction gas temperature comes from the caller, while RG_File stays
                ' the rated temperature unless ConstSH overrides it.
                SuctGasTemp = RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If
            ElseIf Defaults = "SH" Then
                'option 4 - calculate SuctGasTemp based on RGSH as option of superheat
                FileFlag = False
                ' For example, Te 20 °F and RGSH 18 give a suction gas temperature of 38 °F.
                SuctGasTemp = Te + RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If
            Else
                ' A Defaults value other than "Y", "RG" or "SH" returns "|0|".
                GoTo errorexit
            End If

            ' The suction gas must be at least 5 °F above Te. For example, Te 20 needs 25 or more.
            ' In metric the limit is shown converted back to °C.
            If SuctGasTemp < Te + 5 Then
                If UseMetric Then
                    Ret_string = "Compressor superheat too low.  Return gas temperature must be greater than " & Math.Round(objclsRefrigProps.Cnvrt(Te + 5, "FtoC"), 1)
                Else
                    Ret_string = "Compressor superheat too low.  Return gas temperature must be greater than " & Te + 5
                End If
                Ret_Val(0) = 4
            Else
                'Acceptable superheat value, begin iterations
                RestrictionNotes = ""
                'Initialize coefficient arrays
                Filechars = cc.Split("|")
                ' Each string is expected to start and end with "|". Splitting "|a|b|c|" gives
                ' five parts, and indices 1 to 3 fill coefficients 0 to 2, so the empty first and
                ' last parts are skipped.
                For i As Integer = 1 To Filechars.Length - 2
                    CapCoeffs(i - 1) = CDbl(Filechars(i))
                Next
                Filechars = ww.Split("|")
                For i As Integer = 1 To Filechars.Length - 2
                    WattCoeffs(i - 1) = CDbl(Filechars(i))
                Next
                Filechars = aa.Split("|")
                For i As Integer = 1 To Filechars.Length - 2
                    CurrAmpCoeffs(i - 1) = CDbl(Filechars(i))
                Next
                Filechars = mm.Split("|")
                For i As Integer = 1 To Filechars.Length - 2
                    MFcoeffs(i - 1) = CDbl(Filechars(i))
                Next

                ' Pressures are looked up again here because Te and Tc are now in °F.
                If Not refr = "704A" Then
                    'Perform initial enthalpy calculations
                    Pd_c = objclsRefrigProps.P_Dew(refr, Tc)
                    Pd_e = objclsRefrigProps.P_Dew(refr, Te)
                    If Pd_c = -999 Or Pd_e = -999 Then
                        GoTo errorexit
                    End If
                End If

                'initialization
                If refr = "407C" Then
                    If MidDewFlag = "D" Then ConvMid_Dew = True
                End If

                ' This is the same 407C midpoint adjustment as in the outside-envelope branch, now
                ' applied before the curves are evaluated.
                If refr = "407C" And Not ConvMid_Dew Then
                    'This is assumed to be providing a Dew Point pressure for 407C,
                    'adjust to mid_point pressure
                    dP_c = objclsRefrigProps.P_Dew(refr, Tc)
                    bP_c = objclsRefrigProps.P_Bubble(refr, Tc)
                    midP_c = (dP_c + bP_c) / 2
                    Pd_c = midP_c
                    DewPress_e = objclsRefrigProps.P_Dew(refr, Te)
                    BubPress_e = objclsRefrigProps.P_Bubble(refr, Te)
                    midP_e = (DewPress_e + BubPress_e) / 2
                    Pd_e = midP_e
                    'Convert to mid_point temperature, then subcool to determine enthalpy
                    T_Bub_c = objclsRefrigProps.T_Bubble(refr, dP_c)
                    Sub_Cool_Temp = T_Bub_c - SC
                    Enthalpy_SC_C = objclsRefrigProps.Enthalpy_L(refr, Sub_Cool_Temp)
                    T_Bub = objclsRefrigProps.T_Bubble(refr, DewPress_e)
                    T_Dew = objclsRefrigProps.T_Dew(refr, DewPress_e)
                    BubEnth = objclsRefrigProps.Enthalpy_L(refr, T_Bub)
                    DewEnth = objclsRefrigProps.Enthalpy_V(refr, T_Dew, DewPress_e)
                    mix_T = (Enthalpy_SC_C - BubEnth) / (DewEnth - BubEnth) * (T_Dew - T_Bub) + T_Bub
                    mid_T_e = (mix_T + (T_Dew)) / 2
                    'Convert the mid_point pressure back to the dew point value and process
                    Pd_e = objclsRefrigProps.P_Bubble(refr, mid_T_e) + DewPress_e
                    Pd_e = Pd_e / 2
                End If

                If ConvMid_Dew = True Then
                    dP_c = objclsRefrigProps.P_Dew(refr, Tc)
                    bP_c = objclsRefrigProps.P_Bubble(refr, Tc)
                    midP_c = (dP_c + bP_c) / 2
                    DewPress_e = objclsRefrigProps.P_Dew(refr, Te)
                    T_Bub_c = objclsRefrigProps.T_Bubble(refr, dP_c)
                    mid_T_c = (T_Bub_c + Tc) / 2
                    Sub_Cool_Temp = T_Bub_c - SC
                    Enthalpy_SC_C = objclsRefrigProps.Enthalpy_L(refr, Sub_Cool_Temp)
                    T_Bub = objclsRefrigProps.T_Bubble(refr, DewPress_e)
                    T_Dew = objclsRefrigProps.T_Dew(refr, DewPress_e)
                    BubEnth = objclsRefrigProps.Enthalpy_L(refr, T_Bub)
                    DewEnth = objclsRefrigProps.Enthalpy_V(refr, T_Dew, DewPress_e)
                    mix_T = (Enthalpy_SC_C - BubEnth) / (DewEnth - BubEnth) * (T_Dew - T_Bub) + T_Bub
                    mid_T_e = (mix_T + (T_Dew)) / 2
                    MidDewStore_Tc = Tc
                    MidDewStore_Te = Te
                    ' When Te and Tc are swapped to midpoints, the capacity, watts, amps and flow
                    ' curves below are evaluated at the midpoint temperatures.
                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            GoTo NoConvMid_Dew2
                        Else
                            Te = mid_T_e
                            Tc = mid_T_c
                        End If
                    End If
                End If
NoConvMid_Dew2:
                ' All four quantities come from the same Calc10 form with different coefficient
                ' sets, at the same Te and Tc.
                Capacity = Calc10(Te, Tc, CapCoeffs)
                Watts = Calc10(Te, Tc, WattCoeffs)
                Amps = Calc10(Te, Tc, CurrAmpCoeffs)
                MFlbhr = Calc10(Te, Tc, MFcoeffs)

                ' This first EER is replaced after capacity is corrected below.
                EER = Capacity / Watts
                ' TestedVolts is rounded to a whole number by CLng before the amp factor is looked
                ' up.
                amp_corr = DetermineAmpFactor_(CLng(TestedVolts), Freq, UseVoltCode, Phase, ProdType)
                Amps = Amps * amp_corr
                Enthalpy_e = objclsRefrigProps.Enthalpy_V(refr, SuctGasTemp, Pd_e)
                Enthalpy_act = objclsRefrigProps.Enthalpy_V(refr, RG_File, Pd_e)
                ' Liquid enthalpy is backed out of the rated curves: rated suction enthalpy minus
                ' the capacity per unit of mass flow.
                LiqEnth = Enthalpy_act - Capacity / MFlbhr
                'Precondition return gas temp
                LiqTemp = FindSoln(refr, LiqEnth)
                'set subcool temp
                LiqTemp = LiqTemp - SC
                LiqEnth = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)
                RGVapVol = objclsRefrigProps.Vapor_Vol(refr, RG_File, Pd_e)
                SuctGasVapVol = objclsRefrigProps.Vapor_Vol(refr, SuctGasTemp, Pd_e)
                ' Mass flow is scaled by the ratio of vapor volumes from the rated to the actual
                ' suction gas. For example, volumes of 1.0 rated and 1.1 actual give a flow of
                ' 0.909 times the curve value.
                MFlbs = MFlbhr * RGVapVol / SuctGasVapVol
                MFlbhr = MFlbs
                'This code adjusts capacity based on temp and flow difference
                Capacity = MFlbhr * (Enthalpy_e - LiqEnth)
                ' Capacity is now the corrected flow times the enthalpy rise from subcooled liquid
                ' to actual suction gas, so EER is recomputed from it.
                EER = Capacity / Watts
                'Determine superheat of useful cooling
                ' Same as capacity, but it uses vapor enthalpy at Te + UsefulSH instead of the
                ' actual return gas.
                Useful_Capacity = MFlbhr * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, Pd_e) - LiqEnth)

                If UseMetric Then
                    ' Only "watts" and "kcal/hr" are accepted, and the comparison ignores case.
                    ' Any other unit, including the empty default, returns "|0|".
                    Select Case LCase(CapUnits)
                        Case "watts"
                            Ret_Val(1) = myRound(objclsRefrigProps.Cnvrt(Capacity, "BTUHtoW"), 3, RoundingMethod)
                            Ret_Val(9) = myRound(objclsRefrigProps.Cnvrt(Useful_Capacity, "BTUHtoW"), 3, RoundingMethod)
                        Case "kcal/hr"
                            Ret_Val(1) = myRound(objclsRefrigProps.Cnvrt(Capacity, "BTUHtokCalh"), 2, RoundingMethod)
                            Ret_Val(9) = myRound(objclsRefrigProps.Cnvrt(Useful_Capacity, "BTUHtokCalh"), 2, RoundingMethod)
                        ' An unmatched capacity unit discards everything computed so far.
                        Case Else
                            GoTo errorexit
                    End Select
                    ' Watts and amps are not converted in metric mode and are rounded the same way
                    ' in both unit systems.
                    Ret_Val(2) = myRound(Watts, 9, RoundingMethod)
                    Ret_Val(3) = myRound(Amps, 12, RoundingMethod)

                    ' As with capacity, only the two listed mass flow units are accepted, and
                    ' anything else returns "|0|".
                    Select Case LCase(MFUnits)
                        Case "g/s"
                            Ret_Val(4) = myRound(objclsRefrigProps.Cnvrt(MFlbhr, "LBHtoGS"), 6, RoundingMethod)
                        Case "kg/hr"
                            Ret_Val(4) = myRound(objclsRefrigProps.Cnvrt(MFlbhr, "LBStoKGH"), 7, RoundingMethod)
                        Case Else
                            GoTo errorexit
                    End Select
                    ' In metric mode, slot 5 holds a COP converted from EER instead of the EER
                    ' itself.
                    Ret_Val(5) = myRound(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"), 4, RoundingMethod)
                    Ret_Val(6) = Math.Round(objclsRefrigProps.Cnvrt(LiqTemp, "FtoC"), 1)
                    Ret_Val(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(Pd_e, "PSItoBAR"), 1), "###.0")
                    Ret_Val(8) = Math.Round(objclsRefrigProps.Cnvrt(Pd_c, "PSItoBAR"), 0)
                Else
                    ' In the imperial path the values are reported in the units the curves and
                    ' property calls produce, with no conversion.
                    Ret_Val(1) = myRound(Capacity, 1, RoundingMethod)
                    Ret_Val(2) = myRound(Watts, 9, RoundingMethod)
                    Ret_Val(3) = myRound(Amps, 12, RoundingMethod)
                    Ret_Val(4) = myRound(MFlbhr, 8, RoundingMethod)
                    Ret_Val(5) = myRound(EER, 5, RoundingMethod)
                    Ret_Val(6) = Math.Round(LiqTemp, 1)
                    ' This uses the same gauge rule as the outside-envelope branch, so low
                    ' evaporating pressures keep one decimal.
                    If Pd_e - 14.7 < 10 Then
                        Ret_Val(7) = Math.Round(Pd_e - 14.7, 1)
                    Else
                        Ret_Val(7) = Math.Round(Pd_e - 14.7, 0)
                    End If

                    Ret_Val(8) = Math.Round(Pd_c - 14.7, 0)
                    Ret_Val(9) = myRound(Useful_Capacity, 1, RoundingMethod)
                End If

            End If
        End If
10:     Return "|" & Ret_Val(0) & "|" & Ret_Val(1) & "|" & Ret_Val(2) & "|" & Ret_Val(3) & "|" & Ret_Val(4) & "|" & Ret_Val(5) & "|" & Ret_Val(6) & "|" & Ret_Val(7) & "|" & Ret_Val(8) & "|" & Ret_string & "|" & Ret_Val(9) & "|"

' Reached from On Error or by GoTo. Only the status field is returned, and it is 0.
errorexit:
        Return "|0|"

    End Function

End Class
