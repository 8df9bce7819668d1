' Rates a compressor at one evaporating and condensing temperature pair and returns the results as
' one pipe-delimited string. Control runs from an envelope check to one of two outcomes. Outside
' the envelope only the two pressures are produced. Otherwise the code converts units, picks the
' return-gas basis and parses four coefficient strings. It then evaluates them with Calc10,
' corrects capacity and mass flow for the actual return gas, subcooling or flow, and derives
' efficiency or discharge temperature. It reads objclsRefrigProps, objclsTemplates and the class
' flags blnForceCalc, blnIncDLT and blnFromRatingTable, and writes two fields before calling
' CalcDischargeTemp_. Any failure returns "|0|".
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Windows.Forms

Partial Public Class clsCalculations

    ''' <summary>
    ''' Returns "|status|capacity|power|amps|massflow|EER or COP|efficiency or
    ''' DLT|suction|condensing|message|useful capacity|". Status is 1 for a normal result, 2 outside
    ''' the operating envelope, 3 inside a restriction envelope and 4 for too little superheat.
    ''' Defaults chooses the basis: "Y" takes SC and return gas from the file values, "RG" reads
    ''' RGSH as a return gas temperature, and "SH" reads it as superheat above Te.
    ''' </summary>
    Public Function PerfVals_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String

        ' Any runtime error, such as CDbl failing on a coefficient, goes to the label that returns
        ' "|0|".
        On Error GoTo Error_Renamed

        ' Slot 0 holds the status and slots 1 to 9 hold the values; slots that are never assigned
        ' stay 0 in the returned string.
        Dim ReturnStr(9) As Double
        ' Each array holds 11 coefficients, and entries the input string does not fill stay 0.
        Dim CapCoeff(10) As Double
        Dim PwrCoeff(10) As Double
        Dim AmpCoeff(10) As Double
        Dim MFlowCoeff(10) As Double

        ' Keeps Tc as the caller passed it, before any metric conversion or 407C substitution, for
        ' the imperial discharge-temperature call.
        Dim CallerTc As Double
        Dim ErrorString As String
        Dim Restrict_Env_Flag As Single

        Dim CondPressure As Double
        Dim SuctPressure As Double
        Dim CondDewPress As Double
        Dim CondBubPress As Double
        Dim Pd As Double
        Dim SuctDewPress As Double
        Dim SuctBubPress As Double
        Dim MidPs As Double
        Dim BuLiqTdew As Double
        Dim LiqTemp As Double
        Dim LiqEnthalpy As Double
        Dim DewTbubble As Double
        Dim TDew As Double
        Dim DewSCEnth As Double
        Dim DewV_enth As Double
        Dim DewT As Double
        Dim MidDewT As Double
        Dim MidTdew As Double
        Dim BackupTe As Double
        Dim BackupTc As Double

        Dim DefYorX As Boolean
        Dim SH_Used As Double
        Dim word_array() As String
        Dim CapIdx As Integer
        Dim PwrIdx As Integer
        Dim AmpIdx As Integer
        Dim MFlowIdx As Integer

        Dim FirstCapBTUH As Double
        Dim FirstPowerWatts As Double
        Dim FirstAmps As Double
        Dim FirstMFlow As Double
        Dim FirstEER As Double
        Dim FirstAmpFactor As Double
        Dim FirstIsAuxCorrected As Boolean

        Dim AdjForMidDewOpt As Double
        Dim MidPoint As Double
        Dim VolFactor As Double
        Dim FirstVapVol As Double
        Dim SecondVapVol As Double
        Dim FirstSatTemp As Double
        Dim FileLiqTemp As Double
        Dim AuxRGEnth As Double
        Dim AuxFileLiqEnth As Double
        Dim MFlowSHS As Double
        Dim AuxMFlow As Double
        Dim AuxSHEnth As Double
        Dim AuxLiqTemp As Double
        Dim AuxLiqEnth As Double
        Dim AuxCapBTUH As Double
        Dim AuxEER As Double
        Dim AuxUsefulCap As Double

        Dim TeDew As Double
        Dim TbubbleCond As Double
        Dim NewSC_FileTemp As Double
        Dim NewSCTemp As Double
        Dim FirstEvapEnth As Double
        Dim SecondEvapEnth As Double
        Dim FileLiqEnthalpy As Double
        Dim FirstLiqEnthalpy As Double
        Dim FirstUsefulEnthalpyChange As Double
        Dim SecondUsefulEnthalpyChange As Double
        Dim FirstNetEnthalpyChange As Double
        Dim RGVapVol As Double
        Dim SHVapVol As Double
        Dim FileMFlow As Double
        Dim CorrCapBTUH As Double
        Dim CorrEER As Double
        Dim VolFlowCFH As Double
        Dim FlowRatio As Double
        Dim FlowCorr As Double
        Dim UsefulCapBTUH As Double

        Dim SucEntropy As Double
        Dim IsenDischTemp As Double
        Dim IsenDischEnth As Double
        Dim SucEnth As Double
        Dim Comp_Eff As Double
        Dim FirstDLTString As String

        CallerTc = Tc

        ' The status starts at 1 (normal) and later branches overwrite it.
        ReturnStr(0) = 1
        ErrorString = "Envelope Restrictions will be shown here."
        ' An empty string or a lone "|" means there is no restriction envelope.
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            Restrict_Env_Flag = 0
        Else
            Restrict_Env_Flag = 1
        End If

        ' Check the envelope
        If objclsTemplates.outsideEnv_(Te, Tc, 0, EnvString) = 1 And blnForceCalc = False Then
            ' Used when the point is outside the envelope and blnForceCalc is False. Only the
            ' pressures are computed, so capacity, power and the other values come out as 0.
            ReturnStr(0) = 2
            ErrorString = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."

            If refr <> "704A" Then
                If UseMetric = True Then
                    ' The pressures and the 407C blocks below work in °F, as the calculation inside
                    ' the envelope does.
                    Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                    Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                    ' SC is a temperature difference, so it is scaled by 9/5 with no offset; 5 K
                    ' becomes 9 °F.
                    SC = SC * 9 / 5
                End If
                CondPressure = objclsRefrigProps.P_Dew(refr, (Tc))
                SuctPressure = objclsRefrigProps.P_Dew(refr, (Te))

                ' The "D" flag forces the dew-conversion branch for 407C, whatever the caller
                ' passed.
                If refr = "407C" AndAlso MidDewFlag = "D" Then
                    ConvMid_Dew = True
                End If

                ' For 407C without dew conversion, both pressures start as the mean of dew and
                ' bubble pressures; for example, 300 and 290 psia give 295. The suction pressure
                ' is then refined below.
                If refr = "407C" And ConvMid_Dew = False Then
                    CondDewPress = objclsRefrigProps.P_Dew(refr, (Tc))
                    CondBubPress = objclsRefrigProps.P_Bubble(refr, (Tc))
                    Pd = (CondDewPress + CondBubPress) / 2

                    CondPressure = Pd

                    SuctDewPress = objclsRefrigProps.P_Dew(refr, (Te))
                    SuctBubPress = objclsRefrigProps.P_Bubble(refr, (Te))
                    MidPs = (SuctDewPress + SuctBubPress) / 2

                    SuctPressure = MidPs

                    BuLiqTdew = objclsRefrigProps.T_Bubble(refr, CondDewPress)
                    LiqTemp = BuLiqTdew - SC

                    LiqEnthalpy = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)
                    '407C SC enthalpy at dewpoint
                    DewTbubble = objclsRefrigProps.T_Bubble(refr, SuctDewPress)
                    TDew = objclsRefrigProps.T_Dew(refr, SuctDewPress)

                    DewSCEnth = objclsRefrigProps.Enthalpy_L(refr, DewTbubble)
                    DewV_enth = objclsRefrigProps.Enthalpy_V(refr, TDew, SuctDewPress)

                    ' Interpolates linearly in enthalpy between saturated liquid at DewTbubble and
                    ' vapor at TDew. For example, LiqEnthalpy 40, DewSCEnth 20 and DewV_enth 120
                    ' give a fraction of 0.2. With TDew 45 and DewTbubble 35, DewT becomes 37 and
                    ' MidDewT becomes 41.
                    DewT = ((LiqEnthalpy - DewSCEnth) / (DewV_enth - DewSCEnth)) * (TDew - DewTbubble) + DewTbubble
                    MidDewT = (DewT + TDew) / 2

                    ' Replaces the mean pressure set just above with the mean of the bubble
                    ' pressure at MidDewT and the suction dew pressure.
                    SuctPressure = (objclsRefrigProps.P_Bubble(refr, MidDewT) + SuctDewPress) / 2
                End If
                ' Pd is computed here but not stored in CondPressure, so the condensing pressure
                ' stays at the dew pressure. MidTdew averages Tc with the bubble temperature at
                ' that pressure.
                If ConvMid_Dew = True Then
                    CondDewPress = objclsRefrigProps.P_Dew(refr, (Tc))
                    CondBubPress = objclsRefrigProps.P_Bubble(refr, (Tc))
                    Pd = (CondDewPress + CondBubPress) / 2

                    SuctDewPress = objclsRefrigProps.P_Dew(refr, (Te))
                    BuLiqTdew = objclsRefrigProps.T_Bubble(refr, CondDewPress)
                    MidTdew = (BuLiqTdew + Tc) / 2
                    LiqTemp = BuLiqTdew - SC

                    LiqEnthalpy = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)
                    '407C SC enthalpy at dewpoint
                    DewTbubble = objclsRefrigProps.T_Bubble(refr, SuctDewPress)
                    TDew = objclsRefrigProps.T_Dew(refr, SuctDewPress)

                    DewSCEnth = objclsRefrigProps.Enthalpy_L(refr, DewTbubble)
                    DewV_enth = objclsRefrigProps.Enthalpy_V(refr, TDew, SuctDewPress)

                    DewT = ((LiqEnthalpy - DewSCEnth) / (DewV_enth - DewSCEnth)) * (TDew - DewTbubble) + DewTbubble
                    MidDewT = (DewT + TDew) / 2
                    'Backup 407_C values to send to SH limits method

                    BackupTe = Te
                    BackupTc = Tc

                    ' Only 407C without the "D" flag swaps Te and Tc for the midpoint
                    ' temperatures; other refrigerants keep their values.
                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            GoTo SkipConvMidDew
                        Else
                            Te = MidDewT ' if convert MidDP, temporarily change Te to convert as MidDewT with respect to DewPt, Pc
                            Tc = MidTdew
                        End If
                    End If
                End If
SkipConvMidDew:
                ''STOP Execution if CondPressure or SuctPressure is absurd
                If CondPressure = -999 Or SuctPressure = -999 Then
                    GoTo Error_Renamed
                End If
            End If


            ' Metric reports bar; imperial reports gauge psi by subtracting 14.7, with one decimal
            ' below 10 psig. For example, 20.2 psia gives 5.5 and 84.7 psia gives 70.
            If UseMetric = True Then
                ReturnStr(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(SuctPressure, "PSItoBAR"), 1), "###.0")
                ReturnStr(8) = Math.Round(objclsRefrigProps.Cnvrt(CondPressure, "PSItoBAR"), 0)
            Else
                If SuctPressure - 14.7 < 10 Then
                    ReturnStr(7) = Math.Round(SuctPressure - 14.7, 1)
                Else
                    ReturnStr(7) = Math.Round(SuctPressure - 14.7, 0)
                End If
                ReturnStr(8) = Math.Round(CondPressure - 14.7, 0)
            End If


        Else

            ' Envelope Restriction
            If Restrict_Env_Flag = 1 Then
                ' A result of 0 from the restriction check sets status 3 and shows the notes; the
                ' calculation still goes on, so status 3 results carry full values.
                If objclsTemplates.outsideEnv_(Te, Tc, Restrict_Env_Flag, RestrictEnvString) = 0 Then
                    ErrorString = EnvelopeRestrictionNotes
                    ReturnStr(0) = 3
                Else
                    ErrorString = "Envelope Restrictions will be shown here."
                End If
            End If


            ' Absolute temperatures go through CtoF, while SC, UsefulSH and an "SH"-basis RGSH are
            ' differences scaled by 9/5. An "RG"-basis RGSH is an absolute temperature and is
            ' converted like Te.
            If UseMetric = True Then
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")
                SC = SC * 9 / 5
                UsefulSH = UsefulSH * 9 / 5
                If Defaults = "RG" Then
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                ElseIf Defaults = "SH" Then
                    RGSH = RGSH * 9 / 5
                End If
            End If

            ' Compressor default Computation
            If Defaults = "Y" Then

                ' DefYorX stays False on every basis here; only the 407C "Y" path further down
                ' sets it True. That switches the isentropic calculation to RG_File.
                DefYorX = False

                ' With ConstSH set, return gas is Te plus SH_File for both the used and the file
                ' condition. For example, Te 20 and SH_File 20 give 40 °F.
                SC = SC_File
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    SH_Used = Te + SH_File
                    RG_File = Te + SH_File
                Else
                    SH_Used = RG_File
                End If


            ElseIf Defaults = "RG" Then

                DefYorX = False

                ' On the "RG" basis, RGSH is itself the return gas temperature.
                SH_Used = RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If

            ElseIf Defaults = "SH" Then

                DefYorX = False

                ' On the "SH" basis, the return gas is Te plus the requested superheat.
                SH_Used = Te + RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If
            Else
                ' Any other Defaults value ends the calculation with "|0|".
                GoTo Error_Renamed
            End If



            ' Return gas must exceed Te + 5 °F unless ProdType is "V" or Defaults is "Y". For
            ' example, Te 20 with SH_Used 24 gives status 4 and the message limit 25. The metric
            ' message converts the limit back to °C.
            If (SH_Used < Te + 5) And ProdType <> "V" And Defaults <> "Y" Then
                If UseMetric Then
                    ErrorString = "Compressor superheat too low.  Return gas temperature must be greater than " & Math.Round(objclsRefrigProps.Cnvrt(Te + 5, "FtoC"), 1)
                Else
                    ErrorString = "Compressor superheat too low.  Return gas temperature must be greater than " & (Te + 5)
                End If
                ReturnStr(0) = 4
            Else

                ' Compute correction values
                word_array = cc.Split("|"c)
                For CapIdx = 1 To word_array.Length - 2
                    CapCoeff(CapIdx - 1) = CDbl(word_array(CapIdx))
                Next CapIdx

                word_array = ww.Split("|"c)
                For PwrIdx = 1 To word_array.Length - 2
                    PwrCoeff(PwrIdx - 1) = CDbl(word_array(PwrIdx))
                Next PwrIdx

                word_array = aa.Split("|"c)
                For AmpIdx = 1 To word_array.Length - 2
                    AmpCoeff(AmpIdx - 1) = CDbl(word_array(AmpIdx))
                Next AmpIdx

                word_array = mm.Split("|"c)
                For MFlowIdx = 1 To word_array.Length - 2
                    MFlowCoeff(MFlowIdx - 1) = CDbl(word_array(MFlowIdx))
                Next MFlowIdx

                ' Pressures are recomputed here because Te and Tc are now in °F.
                If refr <> "704A" Then
                    CondPressure = objclsRefrigProps.P_Dew(refr, (Tc))
                    SuctPressure = objclsRefrigProps.P_Dew(refr, (Te))
                    ' The -999 check comes before the 407C block, which overwrites these pressures
                    ' for 407C.
                    If CondPressure = -999 Or SuctPressure = -999 Then
                        GoTo Error_Renamed
                    End If
                End If
                If refr = "407C" AndAlso MidDewFlag = "D" Then
                    ConvMid_Dew = True
                End If

                ' This block repeats the 407C midpoint and dew conversion done on the
                ' out-of-envelope path; both copies must stay in step.
                If refr = "407C" And ConvMid_Dew = False Then
                    CondDewPress = objclsRefrigProps.P_Dew(refr, (Tc))
                    CondBubPress = objclsRefrigProps.P_Bubble(refr, (Tc))
                    Pd = (CondDewPress + CondBubPress) / 2
                    CondPressure = Pd
                    SuctDewPress = objclsRefrigProps.P_Dew(refr, (Te))
                    SuctBubPress = objclsRefrigProps.P_Bubble(refr, (Te))
                    MidPs = (SuctDewPress + SuctBubPress) / 2
                    SuctPressure = MidPs
                    BuLiqTdew = objclsRefrigProps.T_Bubble(refr, CondDewPress)
                    LiqTemp = BuLiqTdew - SC
                    LiqEnthalpy = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)
                    '407C SC enthalpy at dewpoint
                    DewTbubble = objclsRefrigProps.T_Bubble(refr, SuctDewPress)
                    TDew = objclsRefrigProps.T_Dew(refr, SuctDewPress)
                    DewSCEnth = objclsRefrigProps.Enthalpy_L(refr, DewTbubble)
                    DewV_enth = objclsRefrigProps.Enthalpy_V(refr, TDew, SuctDewPress)
                    DewT = ((LiqEnthalpy - DewSCEnth) / (DewV_enth - DewSCEnth)) * (TDew - DewTbubble) + DewTbubble
                    MidDewT = (DewT + TDew) / 2
                    SuctPressure = (objclsRefrigProps.P_Bubble(refr, MidDewT) + SuctDewPress) / 2
                End If
                ' As on the out-of-envelope path, this keeps CondPressure at the dew pressure and,
                ' for 407C without "D", replaces Te and Tc with MidDewT and MidTdew.
                If ConvMid_Dew = True Then
                    CondDewPress = objclsRefrigProps.P_Dew(refr, (Tc))
                    CondBubPress = objclsRefrigProps.P_Bubble(refr, (Tc))
                    Pd = (CondDewPress + CondBubPress) / 2
                    SuctDewPress = objclsRefrigProps.P_Dew(refr, (Te))
                    BuLiqTdew = objclsRefrigProps.T_Bubble(refr, CondDewPress)
                    MidTdew = (BuLiqTdew + Tc) / 2
                    LiqTemp = BuLiqTdew - SC
                    LiqEnthalpy = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)
                    '407C SC enthalpy at dewpoint
                    DewTbubble = objclsRefrigProps.T_Bubble(refr, SuctDewPress)
                    TDew = objclsRefrigProps.T_Dew(refr, SuctDewPress)
                    DewSCEnth = objclsRefrigProps.Enthalpy_L(refr, DewTbubble)
                    DewV_enth = objclsRefrigProps.Enthalpy_V(refr, TDew, SuctDewPress)
                    DewT = ((LiqEnthalpy - DewSCEnth) / (DewV_enth - DewSCEnth)) * (TDew - DewTbubble) + DewTbubble
                    MidDewT = (DewT + TDew) / 2
                    'Backup 407_C values to send to SH limits method
                    BackupTe = Te
                    BackupTc = Tc

                    If refr = "407C" Then
                        If MidDewFlag = "D" Then
                            GoTo SkipConvMidDew2
                        Else
                            Te = MidDewT ' if convert MidDP, temporarily change Te to convert as MidDewT with respect to DewPt, Pc
                            Tc = MidTdew
                        End If
                    End If
                End If
SkipConvMidDew2:
                ' Each coefficient set is evaluated at the same Te and Tc pair, which for
                ' converted 407C are the midpoint temperatures rather than the caller's values.
                FirstCapBTUH = Calc10(Te, Tc, CapCoeff)
                FirstPowerWatts = Calc10(Te, Tc, PwrCoeff)
                ' For "HH" templates, power is added to capacity at 3.41 BTUH per watt; 1000 W
                ' adds 3410 BTUH.
                If Left(UseTemplate, 2) = "HH" Then
                    FirstCapBTUH = FirstCapBTUH + (FirstPowerWatts * 3.41)
                End If
                FirstAmps = Calc10(Te, Tc, AmpCoeff)
                FirstMFlow = Calc10(Te, Tc, MFlowCoeff)
                FirstEER = FirstCapBTUH / FirstPowerWatts

                ' Code "XEX" leaves amps uncorrected; any other code gets its factor from
                ' DetermineAmpFactor_.
                If UseVoltCode = "XEX" Then
                    FirstAmpFactor = 1
                Else
                    FirstAmpFactor = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, Left(ProdType, 1))
                End If
                FirstAmps = FirstAmps * FirstAmpFactor

                FirstIsAuxCorrected = False
                ' The auxiliary correction applies to 407, 448 and 449 blends when Defaults is not
                ' "Y" and ProdType is longer than one character. Its values are used only in the
                ' imperial output.
                If Defaults <> "Y" And (refr.Contains("407") Or refr.Contains("448") Or refr.Contains("449")) And ProdType.Length > 1 Then
                    FirstIsAuxCorrected = True

                    AdjForMidDewOpt = 0.02 ' discussed in meeting on 8/11/2015
                    ' The threshold line is 1.625·Te + 130. For Te 20 that is 162.5: Tc 170 gives
                    ' VolFactor 1, and Tc 120 gives 0.62.
                    MidPoint = (1.625 * Te) + 130
                    If MidPoint < Tc Then
                        VolFactor = 1
                    Else
                        VolFactor = 0.62
                    End If

                    FirstVapVol = objclsRefrigProps.Vapor_Vol(refr, SH_Used, SuctPressure)
                    SecondVapVol = objclsRefrigProps.Vapor_Vol(refr, RG_File, SuctPressure)

                    FirstSatTemp = objclsRefrigProps.T_Bubble(refr, CondPressure)
                    FileLiqTemp = FirstSatTemp - SC_File
                    AuxRGEnth = objclsRefrigProps.Enthalpy_V(refr, RG_File, SuctPressure)
                    AuxFileLiqEnth = objclsRefrigProps.Enthalpy_L(refr, FileLiqTemp)
                    ' Mass flow at file conditions is capacity divided by the enthalpy rise from
                    ' file liquid to file return gas.
                    MFlowSHS = FirstCapBTUH / (AuxRGEnth - AuxFileLiqEnth)

                    ' The volume-ratio change is applied in part. A ratio of 1.05 with VolFactor
                    ' 0.62 scales the flow by 1 + 0.62·0.05 = 1.031.
                    AuxMFlow = (1 + (VolFactor * ((SecondVapVol / FirstVapVol) - 1))) * MFlowSHS

                    AuxSHEnth = objclsRefrigProps.Enthalpy_V(refr, SH_Used, SuctPressure)
                    AuxLiqTemp = FirstSatTemp - SC
                    AuxLiqEnth = objclsRefrigProps.Enthalpy_L(refr, AuxLiqTemp)
                    ' Capacity is then restated with the used return gas and the requested
                    ' subcooling at the same corrected flow.
                    AuxCapBTUH = AuxMFlow * (AuxSHEnth - AuxLiqEnth)
                    AuxEER = AuxCapBTUH / FirstPowerWatts
                    AuxUsefulCap = AuxMFlow * (objclsRefrigProps.Enthalpy_V(refr, (Te + UsefulSH), SuctPressure) - AuxLiqEnth)
                End If

                If refr = "407C" Then
                    ' For 407C the basis is reselected against the dew temperature at the suction
                    ' pressure, since Te may now be MidDewT.
                    TeDew = objclsRefrigProps.T_Dew(refr, SuctPressure)
                    '''''SH limits========
                    ' 407C has Dew Pt active for RG
                    ' If default Y then set SHrg to RTF Rg temps
                    If Defaults = "Y" Then

                        ' Only here does DefYorX become True, so only 407C on the "Y" basis takes
                        ' its isentropic suction state from RG_File.
                        DefYorX = True

                        SC = SC_File
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                            SH_Used = TeDew + SH_File
                            RG_File = TeDew + SH_File
                        Else
                            SH_Used = RG_File
                        End If
                    ElseIf Defaults = "RG" Then

                        DefYorX = False

                        SH_Used = RGSH
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                            RG_File = TeDew + SH_File
                        End If

                    ElseIf Defaults = "SH" Then

                        DefYorX = False

                        SH_Used = TeDew + RGSH
                        If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                            RG_File = TeDew + SH_File
                        End If
                    Else
                        GoTo Error_Renamed
                    End If

                    ' Reset Tc1 (Condensing temperature) to the bubble point temperature for Table 1 Condense Temp.
                    Tc = objclsRefrigProps.T_Bubble(refr, CondPressure)
                End If

                ' The SC temp is the SC difference below Tbubble
                TbubbleCond = objclsRefrigProps.T_Bubble(refr, CondPressure)
                ' Liquid temperatures lie the subcooling below the bubble temperature at
                ' condensing pressure; a bubble point of 100 with SC 10 gives 90 °F.
                NewSC_FileTemp = TbubbleCond - SC_File
                NewSCTemp = TbubbleCond - SC

                ' Compute for evaporator side information
                FirstEvapEnth = objclsRefrigProps.Enthalpy_V(refr, SH_Used, SuctPressure)
                SecondEvapEnth = objclsRefrigProps.Enthalpy_V(refr, RG_File, SuctPressure)
                FileLiqEnthalpy = objclsRefrigProps.Enthalpy_L(refr, NewSC_FileTemp)
                FirstLiqEnthalpy = objclsRefrigProps.Enthalpy_L(refr, NewSCTemp)

                ' The useful change runs from liquid at the requested subcooling to vapor at the
                ' used return gas. The net change runs from file liquid to file return gas and
                ' recovers mass flow from the file capacity.
                FirstUsefulEnthalpyChange = FirstEvapEnth - FirstLiqEnthalpy
                SecondUsefulEnthalpyChange = SecondEvapEnth - FirstEvapEnth
                FirstNetEnthalpyChange = SecondEvapEnth - FileLiqEnthalpy

                RGVapVol = objclsRefrigProps.Vapor_Vol(refr, RG_File, SuctPressure)
                SHVapVol = objclsRefrigProps.Vapor_Vol(refr, SH_Used, SuctPressure)

                ' With no displacement (CFH 0), mass flow at file conditions is scaled by the
                ' specific-volume ratio. For example, 500 lb/h with RGVapVol 1.10 and SHVapVol
                ' 1.00 gives 550 lb/h.
                If CFH = 0 Then
                    FileMFlow = FirstCapBTUH / FirstNetEnthalpyChange
                    FileMFlow = FileMFlow * RGVapVol / SHVapVol
                    CorrCapBTUH = FileMFlow * FirstUsefulEnthalpyChange
                    CorrEER = CorrCapBTUH / FirstPowerWatts
                    FirstCapBTUH = CorrCapBTUH
                    FirstMFlow = FileMFlow
                    FirstEER = CorrEER
                Else
                    ' Volumetric flow is file mass flow times file specific volume. Because
                    ' FlowRatio·CFH equals VolFlowCFH, the capacity below is
                    ' VolFlowCFH·FlowCorr/SHVapVol lb/h times the useful enthalpy change.
                    VolFlowCFH = FirstCapBTUH / FirstNetEnthalpyChange * RGVapVol
                    FlowRatio = VolFlowCFH / CFH
                    If FlowRatio <= 0 Then
                        GoTo Error_Renamed
                    End If
                    FlowCorr = flowcf(Left(ProdType, 1), refr, RG_File, SH_Used, FlowRatio)
                    FirstCapBTUH = FlowRatio * FlowCorr * FirstUsefulEnthalpyChange * CFH / SHVapVol
                    FirstMFlow = FirstCapBTUH / FirstUsefulEnthalpyChange
                    FirstEER = FirstCapBTUH / FirstPowerWatts
                End If

                ' Useful capacity takes the vapor enthalpy at Te + UsefulSH instead of the used
                ' return gas, at the same mass flow.
                UsefulCapBTUH = FirstMFlow * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, SuctPressure) - FirstLiqEnthalpy)

                ' For 704A no isentropic state is computed, so IsenDischEnth and SucEnth stay 0
                ' and Comp_Eff comes out 0.
                If refr <> "704A" Then
                    If DefYorX = False Then
                        If refr = "407C" Then
                            ' 407C uses the dew pressures. One of the two 407C blocks above always
                            ' runs for 407C, so SuctDewPress and CondDewPress are set here.
                            SucEntropy = objclsRefrigProps.Entropy_V(refr, SH_Used, SuctDewPress)
                            IsenDischTemp = objclsRefrigProps.T_ps(refr, CondDewPress, SucEntropy)
                            IsenDischEnth = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, CondDewPress)
                            SucEnth = objclsRefrigProps.Enthalpy_V(refr, SH_Used, SuctDewPress)
                        Else
                            SucEntropy = objclsRefrigProps.Entropy_V(refr, SH_Used, SuctPressure)
                            IsenDischTemp = objclsRefrigProps.T_ps(refr, CondPressure, SucEntropy)
                            IsenDischEnth = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, CondPressure)
                            SucEnth = objclsRefrigProps.Enthalpy_V(refr, SH_Used, SuctPressure)
                        End If
                    ElseIf refr = "407C" Then
                        SucEntropy = objclsRefrigProps.Entropy_V(refr, RG_File, SuctDewPress)
                        IsenDischTemp = objclsRefrigProps.T_ps(refr, CondDewPress, SucEntropy)
                        IsenDischEnth = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, CondDewPress)
                        SucEnth = objclsRefrigProps.Enthalpy_V(refr, RG_File, SuctDewPress)
                    Else
                        SucEntropy = objclsRefrigProps.Entropy_V(refr, RG_File, SuctPressure)
                        IsenDischTemp = objclsRefrigProps.T_ps(refr, CondPressure, SucEntropy)
                        IsenDischEnth = objclsRefrigProps.Enthalpy_V(refr, IsenDischTemp, CondPressure)
                        SucEnth = objclsRefrigProps.Enthalpy_V(refr, RG_File, SuctPressure)
                    End If
                End If

                ' The result is a percentage: lb/h times BTU/lb gives BTUH, and 0.2931 turns that
                ' into watts. For example, 600 lb/h times 20 BTU/lb is 12000 BTUH, about 3517 W;
                ' against 5000 W input that is 70.3.
                Comp_Eff = 100 * FirstMFlow * 0.2931 * (IsenDischEnth - SucEnth) / FirstPowerWatts


                ' Values of 100 or more are reported as 95.
                If Comp_Eff >= 100 Then
                    Comp_Eff = 95
                End If

                ' The metric branch has no auxiliary correction and reports COP in slot 5; a
                ' capacity or mass-flow unit it does not list gives "|0|".
                If UseMetric = True Then
                    Select Case LCase(CapUnits) ' ANM Updates
                        Case "watts"
                            ReturnStr(1) = myRound((objclsRefrigProps.Cnvrt(FirstCapBTUH, "BTUHtoW")), 3, RoundingMethod)
                            ReturnStr(9) = myRound((objclsRefrigProps.Cnvrt(UsefulCapBTUH, "BTUHtoW")), 3, RoundingMethod)
                        Case "kcal/hr"
                            ReturnStr(1) = myRound(objclsRefrigProps.Cnvrt(FirstCapBTUH, "BTUHtokCalh"), 2, RoundingMethod)
                            ReturnStr(9) = myRound(objclsRefrigProps.Cnvrt(UsefulCapBTUH, "BTUHtokCalh"), 2, RoundingMethod)
                        Case Else
                            GoTo Error_Renamed
                    End Select
                    ReturnStr(2) = myRound(FirstPowerWatts, 9, RoundingMethod) ' we are being asked to put more precision here
                    ReturnStr(3) = myRound(FirstAmps, 12, RoundingMethod)
                    Select Case LCase(MFUnits) ' ANM Updates
                        Case "g/s"
                            ReturnStr(4) = Math.Round(objclsRefrigProps.Cnvrt(FirstMFlow, "LBHtoGS"), 0)
                        Case "kg/hr"
                            ReturnStr(4) = Math.Round(objclsRefrigProps.Cnvrt(FirstMFlow, "LBStoKGH"), 0)
                        Case Else
                            GoTo Error_Renamed
                    End Select
                    ReturnStr(5) = myRound(objclsRefrigProps.Cnvrt(FirstEER, "EERtoCOP"), 4, RoundingMethod) 'COP  EER ON PI SCREEN, COP IN MET

                    ' Records the unit choices in class-level fields just before
                    ' CalcDischargeTemp_ may be called.
                    blnIsMetricForDischargeTemp = UseMetric
                    MFUnitsForDischargeTemp = MFUnits
                    If blnIncDLT = True And blnFromRatingTable = True Then
                        ' The metric call passes the converted Te and Tc and the already converted
                        ' and rounded flow, capacity and power from slots 4, 1 and 2.
                        ReturnStr(6) = CalcDischargeTemp_(refr, Te, Tc, SH_Used, SC, ReturnStr(4), ReturnStr(1), ReturnStr(2), ProdType, AmbientTemp, AppCode, Model, False, 0, 0, 0, 0)
                    Else
                        ReturnStr(6) = Math.Round(Comp_Eff, 1)
                    End If
                    ' Pressures are formatted the same way as on the out-of-envelope path.
                    ReturnStr(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(SuctPressure, "PSItoBAR"), 1), "###.0")
                    ReturnStr(8) = Math.Round(objclsRefrigProps.Cnvrt(CondPressure, "PSItoBAR"), 0)

                Else

                    ' With the auxiliary correction, capacity, flow, EER and useful capacity come
                    ' from the Aux values. Power, amps and efficiency stay on the uncorrected
                    ' basis.
                    If FirstIsAuxCorrected = True Then
                        ReturnStr(1) = myRound(AuxCapBTUH, 1, RoundingMethod)  'adjusted capacity
                        ReturnStr(2) = myRound(FirstPowerWatts, 9, RoundingMethod)
                        ReturnStr(3) = myRound(FirstAmps, 12, RoundingMethod)
                        ReturnStr(4) = Math.Round(AuxMFlow, 0)
                        ReturnStr(5) = myRound(AuxEER, 5, RoundingMethod)
                        ReturnStr(6) = Math.Round(Comp_Eff, 1)
                        ' Gauge psi gets one decimal below 10 psig and none above.
                        If (SuctPressure - 14.7) < 10 Then
                            ReturnStr(7) = Math.Round(SuctPressure - 14.7, 1)
                        Else
                            ReturnStr(7) = Math.Round(SuctPressure - 14.7, 0)
                        End If
                        ReturnStr(8) = Math.Round(CondPressure - 14.7, 0)
                        ReturnStr(9) = myRound(AuxUsefulCap, 1, RoundingMethod)
                    Else
                        ReturnStr(1) = myRound(FirstCapBTUH, 1, RoundingMethod)  'adjusted capacity
                        ReturnStr(2) = myRound(FirstPowerWatts, 9, RoundingMethod)
                        ReturnStr(3) = myRound(FirstAmps, 12, RoundingMethod)
                        ReturnStr(4) = Math.Round(FirstMFlow, 0)
                        ReturnStr(5) = myRound(FirstEER, 5, RoundingMethod)
                        ReturnStr(6) = Math.Round(Comp_Eff, 1)
                        If (SuctPressure - 14.7) < 10 Then
                            ReturnStr(7) = Math.Round(SuctPressure - 14.7, 1)
                        Else
                            ReturnStr(7) = Math.Round(SuctPressure - 14.7, 0)
                        End If
                        ReturnStr(8) = Math.Round(CondPressure - 14.7, 0)
                        ReturnStr(9) = myRound(UsefulCapBTUH, 1, RoundingMethod)
                    End If

                    ' TQ_DLT13f 07/07/2010
                    If blnIncDLT = True And blnFromRatingTable = True Then
                        ' The imperial call passes CallerTc, the unconverted condensing
                        ' temperature; the returned string is converted to Double when stored in
                        ' slot 6.
                        FirstDLTString = CalcDischargeTemp_(refr, Te, CallerTc, SH_Used, SC, ReturnStr(4), ReturnStr(1), ReturnStr(2), ProdType, AmbientTemp, AppCode, Model, False, 0, 0, 0, 0)
                        ReturnStr(6) = FirstDLTString
                    Else
                        ReturnStr(6) = Math.Round(Comp_Eff, 1)
                    End If

                End If
            End If

        End If

10:

        ' The message text sits between slot 8 and slot 9, so readers must index fields by
        ' position, with the message tenth.
        Return "|" & ReturnStr(0) & "|" & ReturnStr(1) & "|" & ReturnStr(2) & "|" & ReturnStr(3) & "|" & ReturnStr(4) & "|" & ReturnStr(5) & "|" & ReturnStr(6) & "|" & ReturnStr(7) & "|" & ReturnStr(8) & "|" & ErrorString & "|" & ReturnStr(9) & "|"

' Every failure path returns the status 0 alone, with no message or values.
Error_Renamed:
        Return "|0|"

    End Function


End Class
