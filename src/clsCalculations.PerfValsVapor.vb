Partial Public Class clsCalculations

#Region " PerfVals_Vapor_ "
    ''' <summary>
    ''' Returns one pipe-delimited string whose first field is the status: 1 for a normal result, 2
    ''' for outside the operating limits, 3 from the restricted-envelope check, and 0 for no data.
    ''' With UseMetric, temperatures arrive in °C but are worked in °F.
    ''' </summary>
    Function PerfVals_Vapor_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String,
                      ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double,
                      ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, ByVal _
                       TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String,
                       ByVal RestrictEnvString As String, ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double,
                       ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double,
                       Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0,
                       Optional ByRef EnvelopeRestrictionNotes As String = "") As String
        Dim k As Integer
        'factor by which to multiply compressor table data, based on input voltage
        Dim AmpFactor As Double
        Dim Outputs(0 To 18) As Double
        Dim CapCoeff(0 To 10) As Double
        Dim PwrCoeff(10) As Double
        Dim AmpCoeff(0 To 10) As Double
        Dim MFlowCoeff(0 To 10) As Double
        Dim SITc_File(0 To 10) As Double
        Dim RestrictionNotes As String
        Dim PerfString_Vapor As String
        Dim _SC As String
        Dim Restrict_Env_Flag As Single
        Dim blnUseConstSC As Boolean
        Dim Pdew As Double
        Dim Pdewc As Double
        Dim TBubc As Double
        Dim SuctGasTemp As Double
        Dim InterstageTemp As Double, EconSatTemp As Double, LiqTemp As Double, TempInt As Double
        Dim Enth_SUC_DEW, EntSUC_Actual As Double
        Dim CondLiqTemp As Object
        Dim Amps2 As Double
        Dim MassFlow As Double, CorrMassFlow As Double, Ent_Liq As Double, Power_Vapor As Double
        Dim LiqEnth As Double, GrCap_LiqBT110 As Double, MidHeat As Double, HMid_Liq As Double, MidVapTemp As Double
        Dim MidVapP As Double, CondLiqEnth As Double, LiqTemp_Bub10 As Double, MidMassFlow As Double, DisEnth As Double, SuctEntropy As Double, Pwr_Econ As Double, Pwr_Mid As Double, Pwr_Main As Double
        Dim Total_Work As Double, EER_Actual As Double, CapBTUH As Double, PowerRatio As Double
        Dim Pwr_Base As Double, SuctGasVapVol As Double, RGVapVol As Double, HMid_Vap As Double, Dis_Mid_InT As Double
        Dim DisTemp As Double, EconVapTemp As Double
        Dim Psuct_Betw_Stages, EconMassFlow As Double
        Dim EconVapP As Double, HEcon_Vap As Double, Ent_Liq_Bub10 As Double
        Dim UsefulCapBTUH As Double, EconHeat As Double
        Dim Water_GPM As Double, BTUH_DumSH As Double, ProdStart_StatusReturned As Double

        RestrictionNotes = "Envelope Restrictions will be shown here."

        'determine if any values exist in compressor restricted envelope file
        If (RestrictEnvString = "|") Or (RestrictEnvString = "") Then
            ' An empty string or a lone pipe means no restricted envelope, so the restricted check
            ' below is skipped.
            Restrict_Env_Flag = 0
        Else
            Restrict_Env_Flag = 1
        End If

        'start calculations here

        If (objclsTemplates.outsideEnv_(Te, Tc, Restrict_Env_Flag, EnvString) = 1) Then

            ' outsideEnv_ returned 1 against EnvString, so only pressures are reported, with
            ' status 2.
            Outputs(0) = 2
            RestrictionNotes = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."

            If UseMetric Then
                Pdewc = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Tc, "CtoF"))        'get the pressures for dewpoints back from properties.dll
                Pdew = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Te, "CtoF"))
            Else
                Pdewc = objclsRefrigProps.P_Dew(refr, Tc)
                Pdew = objclsRefrigProps.P_Dew(refr, Te)
            End If

            ' A value of -999 from P_Dew sends the caller "|0|" with no other fields.
            If ((Pdewc = -999) Or (Pdew = -999)) Then
                GoTo NoData
            End If

            If (UseMetric = True) Then

                Outputs(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(Pdew, "PSItoBAR"), 1), "###.0")

                Outputs(8) = Math.Round(objclsRefrigProps.Cnvrt(Pdewc, "PSItoBAR"), 0)
            Else
                'convert pressures to psig
                If Pdew - 14.7 < 10 Then
                    ' Pressures are absolute, and subtracting 14.7 gives psig. Below 10 psig one
                    ' decimal is kept, so 20.33 psia shows as 5.6.
                    Outputs(7) = Math.Round(Pdew - 14.7, 1)              'suction pressure
                Else
                    Outputs(7) = Math.Round(Pdew - 14.7, 0)
                End If

                Outputs(8) = Math.Round(Pdewc - 14.7, 0)             'discharge pressure
            End If

        Else

            ' From here on Te, Tc and the temperature inputs are in °F. Absolute temperatures go
            ' through CtoF, while differences are only scaled by 9/5: 5 °C becomes 41 °F, but 5 K
            ' of superheat becomes 9 °F.
            If UseMetric = True Then
                'Convert variables to Fahrenheit for ease of programming.
                'It will be changed back at the end of calcuations.
                'If temps are displayed in C, convert to F
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF")

                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF")

                UsefulSH = UsefulSH * 9 / 5

                'Use Interval Multiple for Metric Specific Temperatures
                If cmbAutoSC = "Const Liq" Then
                    ' With "Const Liq", SC is a liquid line temperature; otherwise it is a
                    ' subcooling difference.
                    SC = objclsRefrigProps.Cnvrt(SC, "CtoF")
                Else
                    SC = SC * 9 / 5
                End If

                'Go from a delta temp to a specific value
                If Defaults = "RG" Then
                    ' "RG" gives an absolute return gas temperature, while "SH" gives a superheat
                    ' difference that is added to Te below.
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                ElseIf Defaults = "SH" Then
                    RGSH = RGSH * 9 / 5
                End If

                CondSC = CondSC * 9 / 5
                TD = TD * 9 / 5
                ESH = ESH * 9 / 5
            End If

            ' "Y" takes subcooling and return gas from the file values. Any Defaults other than
            ' "Y", "RG" or "SH" ends in "|0|".
            If (Defaults = "Y") Then

                blnUseConstSC = True

                SC = SC_File

                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    'use superheat from databank
                    RG_File = Te + SH_File
                End If
                SuctGasTemp = RG_File
            ElseIf (Defaults = "RG") Then
                blnUseConstSC = False
                SuctGasTemp = RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    'use superheat from databank
                    'this is for cases where user wants to use a fixed superheat from databank but 
                    'change Te - use superheat to correct RG's displayed (both front and back end)
                    RG_File = Te + SH_File
                End If
            ElseIf (Defaults = "SH") Then
                'This procedure picks up the degree's superheat in the experiment product
                'database 
                blnUseConstSC = False
                SuctGasTemp = Te + RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    'use superheat from databank
                    'see comments above (for RG selection)
                    RG_File = Te + SH_File
                End If
            Else
                GoTo NoData
            End If

            'read in compressor constants from Database and place in appropriate variables
            Dim Comma As Integer = -1
            _SC = ""
            ' A value is parsed only when the next pipe is met, so each value must start with a
            ' pipe and the last must be followed by one. Right drops the leading pipe, so
            ' "|1.5|2|" gives 1.5 and 2. The arrays end at index 10, so more than 11 values
            ' overflow, and a non-numeric value makes CDbl throw. The same holds for the four
            ' loops below.
            For k = 1 To Len(cc)
                'find the start of each constant
                If Mid(cc, k, 1) = "|" AndAlso Len(_SC) Then
                    Comma = Comma + 1
                    CapCoeff(Comma) = CDbl(Right(_SC, Len(_SC) - 1))
                    _SC = ""
                End If
                _SC = _SC & Mid(cc, k, 1)
            Next
            Comma = -1
            _SC = ""
            For k = 1 To Len(ww)
                'find the start of each constant
                If Mid(ww, k, 1) = "|" AndAlso Len(_SC) Then
                    Comma = Comma + 1
                    PwrCoeff(Comma) = CDbl(Right(_SC, Len(_SC) - 1))
                    _SC = ""
                End If
                _SC = _SC & Mid(ww, k, 1)
            Next
            Comma = -1
            _SC = ""
            For k = 1 To Len(aa)
                'find the start of each constant
                If Mid(aa, k, 1) = "|" AndAlso Len(_SC) Then
                    Comma = Comma + 1
                    AmpCoeff(Comma) = CDbl(Right(_SC, Len(_SC) - 1))
                    _SC = ""
                End If
                _SC = _SC & Mid(aa, k, 1)
            Next
            Comma = -1
            _SC = ""
            For k = 1 To Len(mm)
                'find the start of each constant
                If Mid(mm, k, 1) = "|" AndAlso Len(_SC) Then
                    Comma = Comma + 1
                    MFlowCoeff(Comma) = CDbl(Right(_SC, Len(_SC) - 1))
                    _SC = ""
                End If
                _SC = _SC & Mid(mm, k, 1)
            Next
            Comma = -1
            _SC = ""
            For k = 1 To Len(SIT_c)
                'find the start of each constant
                If Mid(SIT_c, k, 1) = "|" AndAlso Len(_SC) Then
                    Comma = Comma + 1
                    SITc_File(Comma) = CDbl(Right(_SC, Len(_SC) - 1))
                    _SC = ""
                End If
                _SC = _SC & Mid(SIT_c, k, 1)
            Next

            'Check to see if conditions are outside of the restricted compressor operating envelope
            If Restrict_Env_Flag = 1 Then
                ' A result of 0 against the restricted envelope sets status 3. Both unit branches
                ' below keep that status instead of overwriting it with 1.
                If (objclsTemplates.outsideEnv_(Te, Tc, Restrict_Env_Flag, RestrictEnvString) = 0) Then
                    RestrictionNotes = EnvelopeRestrictionNotes
                    RestrictionNotes = "Envelope Restrictions will be shown here."
                    Outputs(0) = 3
                Else
                    RestrictionNotes = "Envelope Restrictions will be shown here."
                End If
            End If

            'get the pressures for dewpoints back from properties.dll
            Pdewc = objclsRefrigProps.P_Dew(refr, Tc)
            ' Te and Tc are already in °F here, unlike the outside-limits branch, which converts
            ' them before calling P_Dew.
            Pdew = objclsRefrigProps.P_Dew(refr, Te)
            If ((Pdewc = -999) Or (Pdew = -999)) Then
                GoTo NoData
            End If

            ' Bubble temperature at the condensing dew pressure; the liquid temperatures below are
            ' offsets from it, such as TBubc - CondSC and TBubc - 10.
            TBubc = objclsRefrigProps.T_Bubble(refr, Pdewc)

            Power_Vapor = Calc10(Te, Tc, PwrCoeff)

            'calculate current, interpolate for appropriate voltages
            Amps2 = Calc10(Te, Tc, AmpCoeff)

            MassFlow = Calc10(Te, Tc, MFlowCoeff)

            AmpFactor = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, ProdType)

            ' Only the current is scaled for voltage; power and mass flow keep their table values.
            Amps2 = Amps2 * AmpFactor

            '''''''make calculations '''''''''''''

            'get enthalpies for evaluating capacity
            Enth_SUC_DEW = objclsRefrigProps.Enthalpy_V(refr, SuctGasTemp, Pdew)

            EntSUC_Actual = objclsRefrigProps.Enthalpy_V(refr, RG_File, Pdew)

            CondLiqTemp = TBubc - CondSC

            CondLiqEnth = objclsRefrigProps.Enthalpy_L(refr, CondLiqTemp)

            'Get a baseline
            TempInt = Calc10(Te, Tc, SITc_File)

            'Calculate Subcooling and other variables if appropriate based on selected rating conditions
            If (cmbAutoSC = "Auto") Then
                'If the auto subcooling option is selected
                InterstageTemp = Calc10(Te, Tc, SITc_File) + (10 - CondSC)
                ' InterstageTemp is the SIT-coefficient value shifted by 10 minus CondSC, so a
                ' baseline of 40 with CondSC 5 gives 45.
                LiqTemp = InterstageTemp + TD
                ' In Auto mode SC is derived here instead of taken from input, and this derived
                ' value is what Outputs(15) reports.
                SC = TBubc - LiqTemp - CondSC
                EconSatTemp = InterstageTemp

            ElseIf (cmbAutoSC = "Const Liq") Then
                'If the constant liquid line option is selected
                InterstageTemp = Calc10(Te, Tc, SITc_File) + (10 - CondSC)
                EconSatTemp = SC - TD
                LiqTemp = SC

            ElseIf (cmbAutoSC = "Const SC") Then
                'If the constant subcooling option is selected
                LiqTemp = TBubc - SC - CondSC
                InterstageTemp = Calc10(Te, Tc, SITc_File) + (10 - CondSC)
                EconSatTemp = LiqTemp - TD
            End If

            'Call the calculations.
            LiqEnth = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)

            RGVapVol = objclsRefrigProps.Vapor_Vol(refr, RG_File, Pdew)
            SuctGasVapVol = objclsRefrigProps.Vapor_Vol(refr, SuctGasTemp, Pdew)

            ' Scales the table mass flow by the ratio of vapor volumes at RG_File and
            ' SuctGasTemp, both at suction dew pressure. Volumes of 1.10 and 1.00 raise the flow
            ' by 10%. Every later capacity and work term uses this corrected flow.
            CorrMassFlow = MassFlow * RGVapVol / SuctGasVapVol
            MassFlow = CorrMassFlow
            CapBTUH = MassFlow * (Enth_SUC_DEW - LiqEnth)
            EconHeat = MassFlow * (CondLiqEnth - LiqEnth)
            Psuct_Betw_Stages = objclsRefrigProps.P_Dew(refr, InterstageTemp)
            EconVapTemp = EconSatTemp + ESH
            EconVapP = objclsRefrigProps.P_Dew(refr, EconSatTemp)
            HEcon_Vap = objclsRefrigProps.Enthalpy_V(refr, EconVapTemp, EconVapP)

            EconMassFlow = EconHeat / (HEcon_Vap - CondLiqEnth)

            LiqTemp_Bub10 = TBubc - 10
            Ent_Liq_Bub10 = objclsRefrigProps.Enthalpy_L(refr, LiqTemp_Bub10)

            Dis_Mid_InT = TempInt + 10
            Ent_Liq = objclsRefrigProps.Enthalpy_L(refr, Dis_Mid_InT)
            GrCap_LiqBT110 = MassFlow * (Enth_SUC_DEW - Ent_Liq)
            MidHeat = MassFlow * (Ent_Liq_Bub10 - Ent_Liq)
            HMid_Liq = Ent_Liq_Bub10

            MidVapTemp = TempInt + 10
            MidVapP = objclsRefrigProps.P_Dew(refr, TempInt)
            HMid_Vap = objclsRefrigProps.Enthalpy_V(refr, MidVapTemp, MidVapP)

            MidMassFlow = MidHeat / (HMid_Vap - HMid_Liq)

            ' The entropy at the suction state, then the temperature at condensing dew pressure
            ' with that same entropy, gives the isentropic discharge state. The two blocks below
            ' repeat this for two other suction states.
            SuctEntropy = objclsRefrigProps.Entropy_V(refr, EconVapTemp, EconVapP)
            DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)

            DisEnth = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
            ' 0.29307112 converts Btu/h to watts, so each isentropic work is in the same unit as
            ' the table power it is combined with.
            Pwr_Econ = 0.29307112 * EconMassFlow * (DisEnth - HEcon_Vap)

            SuctEntropy = objclsRefrigProps.Entropy_V(refr, MidVapTemp, MidVapP)
            DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)

            DisEnth = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
            Pwr_Mid = 0.29307112 * MidMassFlow * (DisEnth - HMid_Vap)

            SuctEntropy = objclsRefrigProps.Entropy_V(refr, SuctGasTemp, Pdew)
            DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)

            DisEnth = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
            Pwr_Main = 0.29307112 * MassFlow * (DisEnth - Enth_SUC_DEW)

            Pwr_Base = Power_Vapor - Pwr_Mid - Pwr_Main

            Total_Work = Power_Vapor

            Power_Vapor = Pwr_Base + Pwr_Econ + Pwr_Main

            ' Total_Work still holds the unadjusted table power here. A zero table power makes
            ' this Double division give Infinity or NaN instead of raising an exception.
            PowerRatio = Power_Vapor / Total_Work

            ' Scales the non-compression part of the table power by PowerRatio and adds the two
            ' isentropic works back. With table power 1000, Pwr_Mid 200, Pwr_Main 300
            ' and Pwr_Econ 250, Pwr_Base is 500 and the ratio is 1050/1000 = 1.05. The
            ' result is 500 × 1.05 + 250 + 300 = 1075.
            Power_Vapor = Pwr_Base * PowerRatio + Pwr_Econ + Pwr_Main

            EER_Actual = CapBTUH / Power_Vapor

            ' Capacity counting only UsefulSH of superheat: the suction enthalpy is taken at Te +
            ' UsefulSH instead of at the return gas state.
            UsefulCapBTUH = MassFlow * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, Pdew) - LiqEnth)

            Outputs(2) = myRound(Power_Vapor, 9, RoundingMethod)

            Outputs(3) = myRound(Amps2, 12, RoundingMethod)

            'convert data to metric if necessary
            If UseMetric = True Then
                If Outputs(0) <> 3 Then
                    Outputs(0) = 1
                End If
                Outputs(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(Pdew, "PSItoBAR"), 1), "###.0")
                'convert pressures to bars
                Outputs(8) = Math.Round(objclsRefrigProps.Cnvrt(Pdewc, "PSItoBAR"), 0)       'discharge pressure

                'convert back to C for display in output table
                Outputs(12) = Math.Round(objclsRefrigProps.Cnvrt(InterstageTemp, "FtoC"), 1)

                ' Any CapUnits other than these two leaves outputs 1, 10, 14 and 16 at 0. The same
                ' holds for MFUnits and outputs 4 and 9.
                Select Case LCase(CapUnits)
                    Case "watts"
                        Outputs(1) = myRound(objclsRefrigProps.Cnvrt(CapBTUH, "BTUHtoW"), 3, RoundingMethod)
                        Outputs(10) = Math.Round(objclsRefrigProps.Cnvrt(EconHeat, "BTUHtoW"), 0)
                        Outputs(16) = myRound(objclsRefrigProps.Cnvrt(UsefulCapBTUH, "BTUHtoW"), 3, RoundingMethod)
                        Outputs(14) = Math.Round(objclsRefrigProps.Cnvrt(BTUH_DumSH, "BTUHtoW"), 0)
                    Case "kcal/hr"
                        Outputs(1) = myRound(objclsRefrigProps.Cnvrt(CapBTUH, "BTUHtokCalh"), 2, RoundingMethod)
                        Outputs(10) = Math.Round(objclsRefrigProps.Cnvrt(EconHeat, "BTUHtokCalh"), 0)
                        Outputs(16) = myRound(objclsRefrigProps.Cnvrt(UsefulCapBTUH, "BTUHtokCalh"), 2, RoundingMethod)
                        Outputs(14) = Math.Round(objclsRefrigProps.Cnvrt(BTUH_DumSH, "BTUHtokCalh"), 0)
                End Select

                Select Case LCase(MFUnits)
                    Case "g/s"
                        Outputs(4) = myRound(objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS"), 6, RoundingMethod)
                        Outputs(9) = Math.Round(objclsRefrigProps.Cnvrt(EconMassFlow, "LBHtoGS"), 1)
                    Case "kg/hr"
                        Outputs(4) = myRound(objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH"), 7, RoundingMethod)
                        Outputs(9) = Math.Round(objclsRefrigProps.Cnvrt(EconMassFlow, "LBStoKGH"), 1)
                End Select

                Outputs(5) = myRound(objclsRefrigProps.Cnvrt(EER_Actual, "EERtoCOP"), 4, RoundingMethod)

                Outputs(6) = Math.Round(objclsRefrigProps.Cnvrt(LiqTemp, "FtoC"), 1)

                If (chkEconomizer = True) Then
                    Outputs(11) = Math.Round(objclsRefrigProps.Cnvrt(Psuct_Betw_Stages, "PSItoBAR"), 1)            'discharge pressure at base conditions
                    Outputs(18) = Math.Round(objclsRefrigProps.Cnvrt(EconVapP, "PSItoBAR"), 1)         'suction pressure at base conditions
                End If
                Outputs(13) = Math.Round(objclsRefrigProps.Cnvrt(Water_GPM, "GPMtoM3H"), 2)

                If (cmbAutoSC = "Const Liq") Then
                    Outputs(15) = Math.Round(objclsRefrigProps.Cnvrt(SC, "FtoC"), 1)
                Else
                    ' Outside "Const Liq", SC is a difference, so only 5/9 is applied, with no
                    ' offset.
                    Outputs(15) = Math.Round((SC * 5 / 9), 1)
                End If

                Outputs(17) = Math.Round(objclsRefrigProps.Cnvrt(EconSatTemp, "FtoC"), 1)
            Else
                ' Keeps status 3 from the restricted-envelope check.
                If Outputs(0) <> 3 Then
                    Outputs(0) = 1
                End If
                Outputs(1) = myRound(CapBTUH, 1, RoundingMethod)

                Outputs(4) = myRound(MassFlow, 8, RoundingMethod)

                Outputs(5) = myRound(EER_Actual, 5, RoundingMethod)
                Outputs(6) = Math.Round(LiqTemp, 1)

                ' ProdType "B" reports this flow as a whole number.
                If ProdType = "B" Then
                    Outputs(9) = Math.Round(EconMassFlow, 0)
                Else
                    Outputs(9) = Math.Round(EconMassFlow, 1)
                End If

                'convert pressures to psig for display in output table
                If (Pdew - 14.7) < 10 Then
                    Outputs(7) = Math.Round(Pdew - 14.7, 1)      'suction pressure
                Else
                    Outputs(7) = Math.Round(Pdew - 14.7, 0)
                End If

                Outputs(8) = Math.Round(Pdewc - 14.7, 0)       'discharge pressure

                Outputs(10) = Math.Round(EconHeat, 0)
                Outputs(11) = Math.Round(Psuct_Betw_Stages - 14.7, 1)
                Outputs(12) = Math.Round(InterstageTemp, 1)
                Outputs(13) = Math.Round(Water_GPM, 2)
                Outputs(14) = Math.Round(BTUH_DumSH, 0)
                Outputs(15) = Math.Round(SC, 1)
                Outputs(16) = myRound(UsefulCapBTUH, 1, RoundingMethod)
                Outputs(18) = Math.Round(EconVapP - 14.7, 1)
                Outputs(17) = Math.Round(EconSatTemp, 1)

            End If

            If ProdStart_StatusReturned = -61 Then     'too much HP
                RestrictionNotes = "Allowed Power Input Exceeded"
            End If
        End If

        'export data

        PerfString_Vapor = "|" & Outputs(0) & "|" & Outputs(1) & "|" _
               & Outputs(2) & "|" & Outputs(3) & "|" & Outputs(4) & "|" _
               & Outputs(5) & "|" & Outputs(6) & "|" & Outputs(7) & "|" _
               & Outputs(8) & "|" & Outputs(9) & "|" & Outputs(10) & "|" _
               & Outputs(11) & "|" & Outputs(12) & "|" & Outputs(13) & "|" _
               & Outputs(14) & "|" & Outputs(15) & "|" & RestrictionNotes & "|" & Outputs(16) & "|"

        PerfString_Vapor = PerfString_Vapor & Outputs(17) & "|" & Outputs(18) & "|"

        ' Field order is fixed: status, outputs 1 to 15, RestrictionNotes, then outputs 16, 17 and
        ' 18, each followed by a pipe. A pipe inside RestrictionNotes would shift every later
        ' field.
        Return PerfString_Vapor

' Status 0 with no other fields, reached when P_Dew has no data or Defaults is unknown.
NoData:
        'no data exists for this set of conditions
        PerfString_Vapor = "|0|"

        Return PerfString_Vapor

    End Function

#End Region

End Class
