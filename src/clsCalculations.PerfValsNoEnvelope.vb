Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class clsCalculations

    Public Function PerfVals_NoEnvelope(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, ByVal RGSH As Double, ByVal SC As Double, _
        ByVal Defaults As String, ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, ByVal UseVoltCode As String, _
        ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, ByVal SH_File As Double, ByVal ConstSH As String, _
        ByVal cc As String, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal TestedVolts As Double, _
        ByVal Phase As Integer, ByVal ProdType As String, ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, _
        ByVal EnvelopeRestrictionNotes As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, Optional ByVal CapUnits As String = "", _
        Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, Optional ByVal UseTemplate As String = "") As String
        'This function calculates the performance values for an envelope with no break points

        ' Input:
        '   Te              Evaporating temperature
        '   Tc              Condensing temperature
        '   refr            Refrigerant
        '   RGSH            Return Gas temperature or Superheat
        '   SC              Subcooling
        '   Defaults        Y = use the file's values, RG = RGSH is return gas temperature, SH = RGSH is superheat
        '   ConvMid_Dew     Middle-Dew calculation flag
        '   MidDewFlag      D = dew values were calculated to assume mid-dew assumption.
        '   UseVoltCode     Voltage for amp conversion
        '   Freq            Frequency
        '   SC_File         SC from the file
        '   RG_File         RG from the file
        '   SH_File         SH from the file
        '   ConstSH         Y = user has told us to use constant SH
        '   Tests           cc,ww,aa,mm =   Capacity, Watts, Amps and Mass flow coefficients
        '   TestedVolts     Tested voltage (from file)
        '   Phase           Single phase or Multiphase product being tested (for amps calculation)
        '   ProdType        Product type
        '   CFH             Flow coefficient; 0 = use the flow from the coefficients
        '   EnvString       Far Envelope String
        '   RestrictEnvString   String describing envelope restrictions
        '   EnvelopeRestrictionNotes    Notes on the envelope restrictions
        '   UseMetric       Inputs and outputs in metric units
        '   UsefulSH        Superheat for the useful cooling
        '   CapUnits        Metric capacity units
        '   MFUnits         Metric mass flow units
        '   RoundingMethod  Rounding method
        '   UseTemplate     Template name
        ' Output:
        '   PerfVals_NoEnvelope       String containing the status and performance values:
        '                           Status, Capacity, Watts, Amps, Mass Flow, EER, Isentropic Efficiency,
        '                           Suct P, Disc P, Envelope Restriction Notes, Useful Cooling
        '                           The values are separated by |'s

        On Error GoTo myErrHandler

        Dim CapCoeff() As Double, AmpCoeff() As Double, PwrCoeff() As Double, MFlowCoeff() As Double
        Dim extracolumn() As Double
        Dim Capacity As Double, Watts As Double, Amps As Double, MassFlow As Double, EER As Double
        Dim Amps_adj As Double, Cap_Fac As Double, UsefulCap As Double, IsenEff As Double
        Dim Q As Double, Q_FC_SCAsFile As Double, mFlow_FC_SCAsFile As Double, EER_FC As Double
        Dim dhFile As Double, dhRG As Double
        Dim MidPs As Double, MidPc As Double, SuctVapVol As Double
        Dim PD_atT2 As Double, PB_atT2 As Double, PD_atT3 As Double, PB_atT3 As Double
        Dim CondPressure As Double, SuctPressure As Double, TbubbleCond As Double
        Dim SCAsFile As Double, ENTHL1 As Double, ENTHV2 As Double, ENTHV3 As Double
        Dim ENTHLSC As Double, ENTHVFile As Double, h2 As Double, h3 As Double
        Dim hSuct As Double, hDisc As Double, Entr As Double, Tss As Double
        Dim TbSC As Double, t3 As Double, TbDisc As Double, ThdAsFile As Double
        Dim TeMid As Double, TcMid As Double, TeOrig As Double, TcOrig As Double, TeDew As Double
        Dim TsubFile As Double, TsubSC As Double, RG As Double
        Dim VolFlowCFH As Double, FlowRatio As Double, FileVapVol As Double
        Dim idx As Integer, idx1 As Integer, ShortString As String
        Dim DefrostString As String, SatPress_Check As Single
        Dim FileDefaults As Boolean

        ' extracolumn(0..9) holds status, capacity, watts, amps, mass flow, EER, isentropic
        ' efficiency, suction pressure, discharge pressure and useful cooling. Each coefficient
        ' array holds up to 11 values.
        ReDim extracolumn(9), CapCoeff(10), PwrCoeff(10), AmpCoeff(10), MFlowCoeff(10)


        ' Status 1 = normal, 3 = restriction notes shown, 4 = superheat too low. The error result
        ' carries status 0.
        extracolumn(0) = 1
        DefrostString = "Envelope Restrictions will be shown here."
        ' "|" or an empty string means there are no restrictions to check.
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            SatPress_Check = 0
        Else
            SatPress_Check = 1
        End If
        If SatPress_Check = 1 Then
            ' When outsideEnv_ returns 0, the restriction notes replace the default text and the
            ' status becomes 3.
            If objclsTemplates.outsideEnv_(Te, Tc, SatPress_Check, RestrictEnvString) = 0 Then
                DefrostString = EnvelopeRestrictionNotes
                extracolumn(0) = 3
            Else
                DefrostString = "Envelope Restrictions will be shown here."
            End If
        End If

        ' Absolute temperatures get the full C to F conversion. Differences (SC, UsefulSH, and
        ' RGSH when it is superheat) only scale by 9/5, so 5 C of subcooling becomes 9 F.
        If UseMetric Then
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

        ' Defaults must be Y, RG or SH; anything else returns the error string. With Y, RGSH and
        ' SC are ignored.
        If Defaults = "Y" Then
            'Defaults using originalSH or SC
            FileDefaults = True
            SC = SC_File
            ' With constant superheat, the file's reference return gas follows the current Te
            ' instead of the stored RG_File.
            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                RG = Te + SH_File
                RG_File = Te + SH_File
            Else
                RG = RG_File
            End If
        ElseIf Defaults = "RG" Then
            FileDefaults = False
            RG = RGSH 'Defaults using original RG
            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                RG_File = Te + SH_File
            End If
        ElseIf Defaults = "SH" Then
            FileDefaults = False
            RG = Te + RGSH 'Defaults using original SH

            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                RG_File = Te + SH_File
            End If
        Else
            GoTo myErrHandler
        End If
        ' Minimum 10 F superheat. This runs after any metric conversion, so Te is in F here.
        ' Example: Te 20 F needs RG of at least 30 F. Status 4 skips the calculation, and columns
        ' 1 to 9 are output as 0.
        If RG < Te + 10 And Not ProdType = "V" Then
            'Peform error handling for Suction Temperature too close to evaporating temp
            If UseMetric Then
                DefrostString = "Compressor superheat too low.  Return gas temperature must be greater than " & _
                                Math.Round(objclsRefrigProps.Cnvrt(Te + 10, "FtoC"), 1)
            Else
                DefrostString = "Compressor superheat too low.  Return gas temperature must be greater than " & _
                                Te + 10
            End If
            extracolumn(0) = 4
        Else
            ' Each coefficient string is a run of "|"-prefixed values and must end with "|". A
            ' value is stored only when the next "|" is reached. Example: "|1.5|2.3|" gives 1.5
            ' and 2.3. More than 11 values, or text that is not numeric, ends in the error
            ' handler.
            idx = -1
            ShortString = ""
            For idx1 = 1 To Len(cc)
                If Mid(cc, idx1, 1) = "|" Then
                    If Len(ShortString) <> 0 Then
                        idx = idx + 1
                        CapCoeff(idx) = Microsoft.VisualBasic.Right(ShortString, Len(ShortString) - 1)
                        ShortString = ""
                    End If
                End If
                ShortString = ShortString & Mid(cc, idx1, 1)
            Next idx1
            idx = -1
            ShortString = ""
            For idx1 = 1 To Len(ww)
                If Mid(ww, idx1, 1) = "|" Then
                    If Len(ShortString) <> 0 Then
                        idx = idx + 1
                        PwrCoeff(idx) = Microsoft.VisualBasic.Right(ShortString, Len(ShortString) - 1)
                        ShortString = ""
                    End If
                End If
                ShortString = ShortString & Mid(ww, idx1, 1)
            Next idx1
            idx = -1
            ShortString = ""
            For idx1 = 1 To Len(aa)
                If Mid(aa, idx1, 1) = "|" Then
                    If Len(ShortString) <> 0 Then
                        idx = idx + 1
                        AmpCoeff(idx) = Microsoft.VisualBasic.Right(ShortString, Len(ShortString) - 1)
                        ShortString = ""
                    End If
                End If
                ShortString = ShortString & Mid(aa, idx1, 1)
            Next idx1
            idx = -1
            ShortString = ""
            For idx1 = 1 To Len(mm)
                If Mid(mm, idx1, 1) = "|" Then
                    If Len(ShortString) <> 0 Then
                        idx = idx + 1
                        MFlowCoeff(idx) = Microsoft.VisualBasic.Right(ShortString, Len(ShortString) - 1)
                        ShortString = ""
                    End If
                End If
                ShortString = ShortString & Mid(mm, idx1, 1)
            Next idx1

            If Not refr = "704A" Then
                'get the saturation pressures
                CondPressure = objclsRefrigProps.P_Dew(refr, Tc)
                SuctPressure = objclsRefrigProps.P_Dew(refr, Te) 'psi
                ' -999 is the failure value from P_Dew.
                If CondPressure = -999 Or SuctPressure = -999 Then
                    GoTo myErrHandler
                End If
            End If
            '------------------------------------------
            'If refrigerant is 407C and MidDew is used
            'then assign the Dew point to the ConvMid_Dew
            'flag and run the calculation using the
            'mid-dew option.
            If refr = "407C" AndAlso MidDewFlag = "D" Then
                ConvMid_Dew = True
            End If


            ' For 407C without mid-dew, the saturation pressures are the average of the dew and
            ' bubble pressures. The suction pressure is then reset from the mid evaporator
            ' temperature.
            If refr = "407C" And ConvMid_Dew = False Then
                PD_atT3 = objclsRefrigProps.P_Dew(refr, Tc)
                PB_atT3 = objclsRefrigProps.P_Bubble(refr, Tc)
                MidPc = (PD_atT3 + PB_atT3) / 2
                CondPressure = MidPc
                PD_atT2 = objclsRefrigProps.P_Dew(refr, Te)
                PB_atT2 = objclsRefrigProps.P_Bubble(refr, Te)
                MidPs = (PD_atT2 + PB_atT2) / 2
                SuctPressure = MidPs
                TbDisc = objclsRefrigProps.T_Bubble(refr, PD_atT3)
                ' Tc is treated as a dew temperature. The liquid line temperature is the bubble
                ' point at that pressure less the subcooling.
                SCAsFile = TbDisc - SC
                ENTHL1 = objclsRefrigProps.Enthalpy_L(refr, SCAsFile)
                TbSC = objclsRefrigProps.T_Bubble(refr, PD_atT2)
                t3 = objclsRefrigProps.T_Dew(refr, PD_atT2)
                ENTHV2 = objclsRefrigProps.Enthalpy_L(refr, TbSC)
                h2 = objclsRefrigProps.Enthalpy_V(refr, t3, PD_atT2)
                ' Estimate the evaporator inlet temperature by linear interpolation between bubble
                ' (TbSC) and dew (t3), using the inlet liquid's enthalpy fraction. Example: TbSC
                ' 10, t3 20, fraction 0.25 gives 12.5, so TeMid = (12.5 + 20) / 2 = 16.25.
                ThdAsFile = (ENTHL1 - ENTHV2) / (h2 - ENTHV2) * (t3 - TbSC) + TbSC
                TeMid = (ThdAsFile + t3) / 2
                SuctPressure = (objclsRefrigProps.P_Bubble(refr, TeMid) + PD_atT2) / 2
            End If
            If ConvMid_Dew = True Then 'work through middle value calculation
                'Calculate the mid dew/bubble point temperatures for
                'the condensing and the evaporating side.
                PD_atT3 = objclsRefrigProps.P_Dew(refr, Tc)
                PB_atT3 = objclsRefrigProps.P_Bubble(refr, Tc)
                MidPc = (PD_atT3 + PB_atT3) / 2
                PD_atT2 = objclsRefrigProps.P_Dew(refr, Te)
                TbDisc = objclsRefrigProps.T_Bubble(refr, PD_atT3)
                TcMid = (TbDisc + Tc) / 2
                SCAsFile = TbDisc - SC
                ENTHL1 = objclsRefrigProps.Enthalpy_L(refr, SCAsFile)
                TbSC = objclsRefrigProps.T_Bubble(refr, PD_atT2)
                t3 = objclsRefrigProps.T_Dew(refr, PD_atT2)
                ENTHV2 = objclsRefrigProps.Enthalpy_L(refr, TbSC)
                h2 = objclsRefrigProps.Enthalpy_V(refr, t3, PD_atT2)
                ThdAsFile = (ENTHL1 - ENTHV2) / (h2 - ENTHV2) * (t3 - TbSC) + TbSC
                TeMid = (ThdAsFile + t3) / 2
                TeOrig = Te
                TcOrig = Tc
                ' The coefficients are evaluated at the mid temperatures only when MidDewFlag is
                ' not "D".
                If refr = "407C" Then
                    If Not MidDewFlag = "D" Then
                        Te = TeMid
                        Tc = TcMid
                    End If
                End If
            End If

            Capacity = Calc10(Te, Tc, CapCoeff)
            Watts = Calc10(Te, Tc, PwrCoeff)

            'HH templates: add the compressor power (as Btu/hr) to the capacity
            If Left(UseTemplate, 2) = "HH" Then
                ' 3.41 Btu/hr per W, so 1000 W adds 3410 Btu/hr. This must run before EER is
                ' formed so EER includes it.
                Capacity = Capacity + (Watts * 3.41)
            End If
            Amps = Calc10(Te, Tc, AmpCoeff)
            MassFlow = Calc10(Te, Tc, MFlowCoeff)
            EER = Capacity / Watts
            ' XEX means no voltage correction.
            If UseVoltCode = "XEX" Then
                Amps_adj = 1         '1 means no change to the amps
            Else
                'CORRECT FOR AMPS DEPENDING ON a voltage, FREQUENCY AND PHASE.
                Amps_adj = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, ProdType)
            End If
            Amps = Amps * Amps_adj
            ' For 407C, superheat is measured from the dew temperature at the suction pressure,
            ' not from Te. That Te may have been replaced by the mid value.
            If refr = "407C" Then
                'dew temperature at the suction pressure
                TeDew = objclsRefrigProps.T_Dew(refr, SuctPressure)
                If Defaults = "Y" Then
                    FileDefaults = True
                    SC = SC_File
                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                        RG = TeDew + SH_File
                        RG_File = TeDew + SH_File
                    Else
                        RG = RG_File
                    End If
                ElseIf Defaults = "RG" Then
                    FileDefaults = False
                    RG = RGSH 'Defaults using original RG
                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                        RG_File = TeDew + SH_File
                    End If
                ElseIf Defaults = "SH" Then
                    FileDefaults = False
                    RG = TeDew + RGSH 'Defaults using original SH

                    If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                        RG_File = TeDew + SH_File
                    End If
                Else
                    GoTo myErrHandler
                End If
                Tc = objclsRefrigProps.T_Bubble(refr, CondPressure)
            End If
            ' Rescale the rated values from the file's return gas and subcooling to the requested
            ' ones. Q is the new enthalpy difference and dhFile is the rated one. Mass flow is
            ' scaled by the vapour specific volume ratio, FileVapVol at file RG over SuctVapVol at
            ' new RG.
            If Not FileDefaults Then
                TbubbleCond = objclsRefrigProps.T_Bubble(refr, CondPressure)
                TsubFile = TbubbleCond - SC_File
                TsubSC = TbubbleCond - SC
                ENTHV3 = objclsRefrigProps.Enthalpy_V(refr, RG, SuctPressure)
                ENTHVFile = objclsRefrigProps.Enthalpy_V(refr, RG_File, SuctPressure)
                h3 = objclsRefrigProps.Enthalpy_L(refr, TsubFile)
                ENTHLSC = objclsRefrigProps.Enthalpy_L(refr, TsubSC)
                Q = ENTHV3 - ENTHLSC
                dhRG = ENTHVFile - ENTHV3
                dhFile = ENTHVFile - h3
                FileVapVol = objclsRefrigProps.Vapor_Vol(refr, RG_File, SuctPressure)
                SuctVapVol = objclsRefrigProps.Vapor_Vol(refr, RG, SuctPressure)
                ' Example with CFH = 0: Capacity 10000 / dhFile 100 = 100 lb/hr. Times 1.00/1.05
                ' gives 95.24 lb/hr, and times Q 105 gives 10000 Btu/hr.
                If CFH = 0 Then
                    mFlow_FC_SCAsFile = Capacity / dhFile
                    mFlow_FC_SCAsFile = mFlow_FC_SCAsFile * FileVapVol / SuctVapVol
                    Q_FC_SCAsFile = mFlow_FC_SCAsFile * Q
                    EER_FC = Q_FC_SCAsFile / Watts
                    Capacity = Q_FC_SCAsFile
                    MassFlow = mFlow_FC_SCAsFile
                    EER = EER_FC
                Else
                    ' VolFlowCFH is the volume flow at the file suction state. It must stay positive
                    ' after division by CFH, or the result is the error string.
                    VolFlowCFH = Capacity / dhFile * FileVapVol
                    FlowRatio = VolFlowCFH / CFH 'flow cfh coefficient
                    If FlowRatio <= 0 Then
                        GoTo myErrHandler
                    End If
                    Cap_Fac = flowcf(ProdType, refr, RG_File, RG, FlowRatio)

                    Capacity = FlowRatio * Cap_Fac * Q * CFH / SuctVapVol
                    MassFlow = Capacity / Q 'lb/hr
                    EER = Capacity / Watts 'EER
                End If
                ' Useful cooling uses UsefulSH above Te instead of the actual return gas
                ' temperature.
                UsefulCap = MassFlow * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, SuctPressure) - ENTHLSC)
            Else
                ' With the file's own conditions, UsefulSH is not applied.
                UsefulCap = Capacity
            End If
            ' For 704A hDisc and hSuct stay 0, so IsenEff comes out as 0.
            If Not refr = "704A" Then
                If Not FileDefaults Then
                    ' For 407C the compression is taken between the dew pressures, not the
                    ' averaged SuctPressure/CondPressure. PD_atT2 and PD_atT3 are set by both 407C branches above.
                    If refr = "407C" Then
                        Entr = objclsRefrigProps.Entropy_V(refr, RG, PD_atT2)       'Btu/lb F
                        Tss = objclsRefrigProps.T_ps(refr, PD_atT3, Entr)    'F
                        hDisc = objclsRefrigProps.Enthalpy_V(refr, Tss, PD_atT3) ' Btu/lb
                        hSuct = objclsRefrigProps.Enthalpy_V(refr, RG, PD_atT2)      ' Btu/lb
                    Else
                        Entr = objclsRefrigProps.Entropy_V(refr, RG, SuctPressure) 'Btu/lb F
                        Tss = objclsRefrigProps.T_ps(refr, CondPressure, Entr)                        'F
                        hDisc = objclsRefrigProps.Enthalpy_V(refr, Tss, CondPressure)             ' Btu/lb
                        hSuct = objclsRefrigProps.Enthalpy_V(refr, RG, SuctPressure)           ' Btu/lb
                    End If
                Else
                    If refr = "407C" Then
                        Entr = objclsRefrigProps.Entropy_V(refr, RG_File, PD_atT2)            'Btu/lb F
                        Tss = objclsRefrigProps.T_ps(refr, PD_atT3, Entr)        'F
                        hDisc = objclsRefrigProps.Enthalpy_V(refr, Tss, PD_atT3)  ' Btu/lb

                        hSuct = objclsRefrigProps.Enthalpy_V(refr, RG_File, PD_atT2)           ' Btu/lb
                    Else
                        Entr = objclsRefrigProps.Entropy_V(refr, RG_File, SuctPressure)           'Btu/lb F
                        Tss = objclsRefrigProps.T_ps(refr, CondPressure, Entr)           'F
                        hDisc = objclsRefrigProps.Enthalpy_V(refr, Tss, CondPressure)     ' Btu/lb

                        hSuct = objclsRefrigProps.Enthalpy_V(refr, RG_File, SuctPressure)           ' Btu/lb
                    End If
                End If
            End If
            ' Isentropic efficiency in percent. Mass flow (lb/hr) times the enthalpy rise (Btu/lb)
            ' gives Btu/hr, and 0.2931 converts that to W. Example: 100 lb/hr * 20 Btu/lb = 2000
            ' Btu/hr * 0.2931 = 586.2 W; at 1000 W input this gives 58.6.
            IsenEff = 100 * MassFlow * 0.2931 * (hDisc - hSuct) / Watts
            If UseMetric Then
                'convert each value to metric units
                Select Case LCase(CapUnits)
                    Case "watts"
                        extracolumn(1) = myRound(objclsRefrigProps.Cnvrt(Capacity, "BTUHtoW"), 3, RoundingMethod)
                        extracolumn(9) = myRound(objclsRefrigProps.Cnvrt(UsefulCap, "BTUHtoW"), 3, RoundingMethod)
                    Case "kcal/hr"
                        extracolumn(1) = myRound(objclsRefrigProps.Cnvrt(Capacity, "BTUHtokCalh"), 2, RoundingMethod)
                        extracolumn(9) = myRound(objclsRefrigProps.Cnvrt(UsefulCap, "BTUHtokCalh"), 2, RoundingMethod)
                    Case Else
                        GoTo myErrHandler
                End Select
                extracolumn(2) = myRound(Watts, 9, RoundingMethod)
                extracolumn(3) = myRound(Amps, 12, RoundingMethod)
                Select Case LCase(MFUnits)
                    Case "g/s"
                        extracolumn(4) = myRound(objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS"), 6, RoundingMethod)
                    Case "kg/hr"
                        extracolumn(4) = myRound(objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH"), 7, RoundingMethod)
                    Case Else
                        GoTo myErrHandler
                End Select
                extracolumn(5) = myRound(objclsRefrigProps.Cnvrt(EER, "EERtoCOP"), 4, RoundingMethod)
                extracolumn(6) = Math.Round(IsenEff, 1)
                extracolumn(7) = Format(Math.Round(objclsRefrigProps.Cnvrt(SuctPressure, "PSItoBAR"), 1), "###.0")
                extracolumn(8) = Math.Round(objclsRefrigProps.Cnvrt(CondPressure, "PSItoBAR"), 0)
            Else
                extracolumn(1) = myRound(Capacity, 1, RoundingMethod)
                extracolumn(2) = myRound(Watts, 9, RoundingMethod)
                extracolumn(3) = myRound(Amps, 12, RoundingMethod)
                extracolumn(4) = myRound(MassFlow, 8, RoundingMethod)
                extracolumn(5) = myRound(EER, 5, RoundingMethod)
                extracolumn(6) = Math.Round(IsenEff, 1)
                ' Gauge pressure is absolute psi less 14.7. It gets one decimal below 10 psig and
                ' whole numbers above. Example: 24.0 psia gives 9.3; 60 psia gives 45.
                If SuctPressure - 14.7 < 10 Then
                    extracolumn(7) = Math.Round(SuctPressure - 14.7, 1)
                Else
                    extracolumn(7) = Math.Round(SuctPressure - 14.7, 0)
                End If

                extracolumn(8) = Math.Round(CondPressure - 14.7, 0)
                extracolumn(9) = myRound(UsefulCap, 1, RoundingMethod)

            End If
        End If
10:
        ' Eleven fields with a leading and trailing "|". The notes come before useful cooling, so
        ' a "|" inside the notes would add a field.
        PerfVals_NoEnvelope = "|" & extracolumn(0) & "|" & extracolumn(1) & "|" & extracolumn(2) & "|" & extracolumn(3) & "|" & extracolumn(4) & "|" & extracolumn(5) & "|" & _
                              extracolumn(6) & "|" & extracolumn(7) & "|" & extracolumn(8) & "|" & DefrostString & "|" & extracolumn(9) & "|"
        Exit Function
' Any runtime error and every GoTo above gives "|0|", with no performance fields.
myErrHandler:
        PerfVals_NoEnvelope = "|0|"
    End Function

End Class
