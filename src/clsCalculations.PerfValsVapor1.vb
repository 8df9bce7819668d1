' Computes one rating point for an economized two-stage compressor at evaporating temperature Te
' and condensing temperature Tc, and returns the results as a pipe-delimited string. The point is
' first checked against the operating envelope. Metric inputs are then converted to Fahrenheit,
' and the capacity, power, amp, mass-flow and intermediate-temperature coefficient strings are
' parsed and evaluated at (Te, Tc). Refrigerant-property calls correct these values for suction
' gas condition, size the economizer and mid-stage flows by energy balance, and split and rescale
' power. The function reads class-level flags (blnForceCalc, blnUseNewSITEquation, blnIncDLT,
' blnFromRatingTable) and writes the discharge-temperature unit fields before calling
' CalcDischargeTemp_.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic

Partial Public Class clsCalculations

#Region "Code"

#Region "Calculate Zone Readings - 2 stage"

    Public Function PerfVals_Vapor1_(ByVal Te As Double, ByVal Tc As Double, ByVal refr As String, _
         ByVal RGSH As Double, ByVal SC As Double, ByVal Defaults As String, _
         ByVal ConvMid_Dew As Boolean, ByVal MidDewFlag As String, _
         ByVal UseVoltCode As String, ByVal Freq As Integer, ByVal SC_File As Double, ByVal RG_File As Double, _
         ByVal SH_File As Double, ByVal ConstSH As String, ByVal cc As String, ByVal ww As String, _
         ByVal aa As String, ByVal mm As String, ByVal SIT_c As String, _
         ByVal TestedVolts As Double, ByVal Phase As Integer, ByVal ProdType As String, _
         ByVal CFH As Double, ByVal EnvString As String, ByVal RestrictEnvString As String, _
         ByVal CondSC As Double, ByVal TD As Double, ByVal ESH As Double, _
         ByVal cmbAutoSC As String, ByVal chkEconomizer As Boolean, _
         ByVal EconBaseRRNo As String, ByVal UseMetric As Boolean, ByVal UsefulSH As Double, _
         Optional ByVal CapUnits As String = "", Optional ByVal MFUnits As String = "", Optional ByVal RoundingMethod As Integer = 0, _
         Optional ByVal Model As String = "", _
         Optional ByRef EnvelopeRestrictionNotes As String = "") As String
        'June 7, 2006
        'use refrig. props to calc required values. Zone Corrections must be added to results once this procedure is called

        Dim SuctGasTemp As Double
        Dim EconSatTemp As Double
        Dim LiqTemp As Double
        Dim HSuct_Comp_Zone As Double
        Dim HDis_Comp_Zone As Double
        Dim Water_GPM As Double
        Dim BTUH_DumSH As Double
        Dim ProdStart_StatusReturned As Double
        Dim Pdewc As Double
        Dim Pdew As Double
        Dim AmpFactor As Double
        Dim TBubc As Double
        Dim Pwr2 As Double, TempPwr2 As Double, PwrRatio As Double
        Dim Pwr_Base As Double, Pwr_Econ As Double, Pwr_Mid As Double, Pwr_Main As Double
        Dim Amps2 As Double
        Dim MassFlow As Double, CorrMassFlow As Double
        Dim RGV_Comp_Zone As Double, RGV_tp2 As Double
        Dim h_in_evap As Double, h_in_cond As Double, h_in_cond_zone As Double
        Dim h_out_evap As Double, h_out_evap_zone As Double, h_out_cond As Double
        Dim SC_Zone As Object
        Dim SC_ZoneAuto As Double
        Dim AssumSC As Double
        Dim BTUH_Evap_Zone As Double, BTUH_T1_Cond As Double, BTUH_Suct_Zone_Dis As Double
        Dim Heat_Cond_Zone_t1 As Double, Heat_Cond_Zone_t2 As Double
        Dim EER_Calc As Double
        Dim Psuct_Betw_Stages As Double
        Dim EconVapTemp As Double, EconVapP As Double, HEcon_Vap As Double, EconMassFlow As Double
        Dim MidVapTemp As Double, MidVapP As Double, HMid_Vap As Double, HMid_Liq As Double, MidMassFlow As Double
        Dim Dis_Mid_InT As Double
        Dim SuctEntropy As Double
        Dim DisTemp As Double
        Dim Comp_Eff As Double
        Dim TempInt As Double, TempO As Double
        Dim CapCoeff() As Double
        Dim PwrCoeff() As Double
        Dim AmpCoeff() As Double
        Dim MFlowCoeff() As Double
        Dim SITc_File() As Double
        Dim strArray() As String
        Dim strCalcsString As String
        Dim strDisTemp As String
        Dim RestrictionNotes As String
        Dim Restrict_Env_Flag As Single
        Dim blnUseConstSC As Boolean

        Dim l As Integer

        ' Twenty result slots. Slot 0 is the status: 1 for a normal result, 2 for outside the
        ' operating envelope, 3 for inside the restricted envelope. The slots are joined in index
        ' order at the end, with RestrictionNotes placed between slots 15 and 16.
        Dim Outputs(19) As Double
        ReDim CapCoeff(10)
        ReDim PwrCoeff(10)
        ReDim AmpCoeff(10)
        ReDim MFlowCoeff(10)
        ReDim SITc_File(10)

        strCalcsString = ""
        RestrictionNotes = "Envelope Restrictions will be shown here." '2-13-06 new logic for these 

        ' An empty or lone "|" restriction string disables the restricted-envelope check further
        ' down.
        If RestrictEnvString = "|" Or RestrictEnvString = "" Then
            '2-13-06 Similar to Perfvals filter. 
            Restrict_Env_Flag = 0
        Else
            Restrict_Env_Flag = 1
        End If

        ' When blnForceCalc is True the full calculation runs even outside the envelope. Otherwise
        ' only the suction and condensing pressures are reported, and every other slot stays 0.
        If objclsTemplates.outsideEnv_(Te, Tc, Restrict_Env_Flag, EnvString) = 1 And blnForceCalc = False Then

            Outputs(0) = 2
            RestrictionNotes = "Evap: " & Te & "  Cond: " & Tc & " is outside compressor operating limits."

            'Now that we have the evap & cond satuaration temperatures, lets use this to calc the suct press 

            If UseMetric = True Then
                ' Pdewc holds the saturation pressure at Tc (condensing side) and Pdew
                ' the pressure at Te. The converted temperatures are only passed here, never
                ' stored back into Te and Tc.
                Pdewc = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Tc, "CtoF"))
                Pdew = objclsRefrigProps.P_Dew(refr, objclsRefrigProps.Cnvrt(Te, "CtoF"))
            Else
                Pdewc = objclsRefrigProps.P_Dew(refr, Tc)
                Pdew = objclsRefrigProps.P_Dew(refr, Te)
            End If

            ' P_Dew signals failure with -999, and the caller then gets only the status field
            ' "|0|".
            If Pdewc = -999 Or Pdew = -999 Then
                PerfVals_Vapor1_ = "|0|"
                Exit Function
            End If

            'Convert Suction to G by subtracting 14.7
            If UseMetric = True Then
                Outputs(7) = Format(Round(objclsRefrigProps.Cnvrt(Pdew, "PSItoBAR"), 1), "###.0") 'convert the suct press to bars
                Outputs(8) = Round(objclsRefrigProps.Cnvrt(Pdewc, "PSItoBAR"), 0) 'convert the cond press to bars
            Else
                ' Gauge suction pressures under 10 keep one decimal and larger ones are whole
                ' numbers. For example, 20.1 psia gives 5.4, while 40 psia gives 25.
                If (Pdew - 14.7) < 10 Then
                    Outputs(7) = Round(Pdew - 14.7, 1)
                Else
                    Outputs(7) = Round(Pdew - 14.7, 0)
                End If
                Outputs(8) = Round(Pdewc - 14.7, 0)
            End If
        Else

            If UseMetric = True Then
                ' From here on every temperature is in Fahrenheit. Absolute temperatures go
                ' through CtoF, but temperature differences are only scaled by 9/5, so 10 K of
                ' superheat becomes 18 °F.
                Te = objclsRefrigProps.Cnvrt(Te, "CtoF") 'convert Te to F
                Tc = objclsRefrigProps.Cnvrt(Tc, "CtoF") 'convert Tc to F

                UsefulSH = UsefulSH * 9 / 5                  'convert the UsefulSH value to deg Farenheit
                ' In "Const Liq" mode SC holds an absolute liquid temperature rather than a
                ' subcooling difference, so it needs a full conversion.
                If cmbAutoSC = "Const Liq" Then
                    SC = objclsRefrigProps.Cnvrt(SC, "CtoF") 'convert the Sub Cooling value to deg Farenheit (deg F rep temp diff here)
                Else
                    SC = SC * 9 / 5
                End If
                ' With "RG", RGSH is an absolute rated gas temperature. With "SH" it is a
                ' superheat above Te.
                If Defaults = "RG" Then 'some conditional statements for deriving constant suct superheat and rated gas temp
                    RGSH = objclsRefrigProps.Cnvrt(RGSH, "CtoF")
                ElseIf Defaults = "SH" Then
                    RGSH = RGSH * 9 / 5
                End If

                CondSC = CondSC * 9 / 5  'convert the condenser sub cooling value to deg farenheit
                TD = TD * 9 / 5 'convert td from metric to imperial
                ESH = ESH * 9 / 5 'convert esh from metric to imperial

            End If

            ' Defaults selects where the suction gas temperature SuctGasTemp comes from. "Y" also
            ' forces the file subcooling. When ConstSH is Y or YES, RG_File is replaced by Te +
            ' SH_File.
            If Defaults = "Y" Then

                ' Only the "Y" path sets this flag, and it later makes the efficiency calculation
                ' use the RG_File suction state.
                blnUseConstSC = True
                SC = SC_File
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If
                SuctGasTemp = RG_File
            ElseIf Defaults = "RG" Then
                blnUseConstSC = False
                SuctGasTemp = RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If

            ElseIf Defaults = "SH" Then
                blnUseConstSC = False
                SuctGasTemp = Te + RGSH
                If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                    RG_File = Te + SH_File
                End If

            Else
                ' Any Defaults value other than "Y", "RG" or "SH" ends the calculation before any
                ' coefficients are read.
                PerfVals_Vapor1_ = "|0|"
                Exit Function
            End If

            ' Each coefficient string is expected to start and end with "|", so the first and last
            ' split elements are skipped. For example, "|1.2|3.4|" fills slots 0 and 1 with 1.2
            ' and 3.4. Each array holds 11 values, and Option Strict Off converts each text value
            ' to Double implicitly.
            strArray = cc.Split("|"c)

            For l = 1 To strArray.Length - 2
                CapCoeff(l - 1) = strArray(l)
            Next

            strArray = ww.Split("|"c)

            For l = 1 To strArray.Length - 2
                PwrCoeff(l - 1) = strArray(l)
            Next

            strArray = aa.Split("|"c)

            For l = 1 To strArray.Length - 2
                AmpCoeff(l - 1) = strArray(l)
            Next

            strArray = mm.Split("|"c)

            For l = 1 To strArray.Length - 2
                MFlowCoeff(l - 1) = strArray(l)
            Next

            strArray = SIT_c.Split("|"c)

            For l = 1 To strArray.Length - 2
                SITc_File(l - 1) = strArray(l)
            Next

            'Created 3-14-05 -- check the data against the restricted envelope for the compressor box
            If Restrict_Env_Flag = 1 Then
                If objclsTemplates.outsideEnv_(Te, Tc, Restrict_Env_Flag, RestrictEnvString) = 0 Then
                    RestrictionNotes = EnvelopeRestrictionNotes
                    RestrictionNotes = "Envelope Restrictions will be shown here."
                    ' Status 3 marks a point inside the restricted envelope. The later status
                    ' assignments only set 1 when the status is not already 3, so this mark
                    ' survives.
                    Outputs(0) = 3
                Else
                    RestrictionNotes = "Envelope Restrictions will be shown here."
                End If

            End If

            'Now that we have the evap & cond satuaration temperatures, lets use this to calc the suct press 

            Pdewc = objclsRefrigProps.P_Dew(refr, Tc)          'sat pressure for temp = Tc data
            ' These pressures are recomputed here because Te and Tc are now in Fahrenheit for both
            ' unit systems.
            Pdew = objclsRefrigProps.P_Dew(refr, Te)    'sat pressure for temp = Te data
            If Pdewc = -999 Or Pdew = -999 Then
                PerfVals_Vapor1_ = "|0|"
                Exit Function
            End If

            'sat liquid temp at the cond pressure
            TBubc = objclsRefrigProps.T_Bubble(refr, Pdewc)

            ' Power, amps and uncorrected mass flow are each evaluated at (Te, Tc) from their
            ' parsed coefficients. Capacity coefficients are used only for "zw" models, below.
            Pwr2 = Calc10(Te, Tc, PwrCoeff) ' all ww corrs 
            Amps2 = Calc10(Te, Tc, AmpCoeff) ' all aa corrs
            MassFlow = Calc10(Te, Tc, MFlowCoeff) 'all mm corrs

            AmpFactor = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, Phase, ProdType) 'figure the correct amp factor

            ' The raw amp value is scaled by a factor chosen from tested voltage, frequency, phase
            ' and product type.
            Amps2 = Amps2 * AmpFactor

            'Correct for Superheat change

            h_out_evap = objclsRefrigProps.Enthalpy_V(refr, SuctGasTemp, Pdew) 'h2
            h_out_evap_zone = objclsRefrigProps.Enthalpy_V(refr, RG_File, Pdew) 'h2 (changed RGT b/c RGT does NOT change from comp box to evap box)

            ' Liquid at the bubble temperature less the condenser subcooling sets the evaporator
            ' inlet enthalpy. The same enthalpy is reused as AssumSC and h_out_cond.
            SC_Zone = TBubc - CondSC
            h_in_evap = objclsRefrigProps.Enthalpy_L(refr, SC_Zone) 'h4

            'Liquid Temp leaving condenser coil. From Look-up Table & Factored Data

            If blnUseNewSITEquation = True Then
                ' The fixed equation replaces the SIT_c coefficients. For example, Te 20 and Tc
                ' 100 give 16 + 50 - 21 = 45. TempO serves as the intermediate saturation
                ' temperature for the between-stage pressure.
                TempInt = 0.8 * Te + 0.5 * Tc - 21
                TempO = TempInt
            Else
                TempInt = Calc10(Te, Tc, SITc_File)
                TempO = TempInt 'reference condenser outlet temp
            End If

            ' The mode decides LiqTemp and EconSatTemp. In "Auto" with TempO 45, TD 10, TBubc 105
            ' and CondSC 5, LiqTemp is 55 and SC becomes 45. Any other mode string leaves LiqTemp
            ' and EconSatTemp at 0.
            If cmbAutoSC = "Auto" Then
                LiqTemp = TempO + TD
                SC = TBubc - LiqTemp - CondSC
                EconSatTemp = TempO
            ElseIf cmbAutoSC = "Const Liq" Then
                EconSatTemp = SC - TD
                LiqTemp = SC
            ElseIf cmbAutoSC = "Const SC" Then
                LiqTemp = TBubc - SC - CondSC
                EconSatTemp = LiqTemp - TD
            End If

            h_in_cond_zone = objclsRefrigProps.Enthalpy_L(refr, LiqTemp)      ' h7
            ' RGV_Comp_Zone and RGV_tp2 are the specific volumes at the file rated gas state and
            ' at the actual suction gas state. Their ratio rescales the flow.
            RGV_Comp_Zone = objclsRefrigProps.Vapor_Vol(refr, RG_File, Pdew)     'Rated Gas - tp 1
            RGV_tp2 = objclsRefrigProps.Vapor_Vol(refr, SuctGasTemp, Pdew) 'Rated Gas - tp 2

            'Correct Flow for Rated Gas Change
            CorrMassFlow = MassFlow * RGV_Comp_Zone / RGV_tp2
            ' From here MassFlow is the mass flow corrected by the specific volume ratio, and
            ' every later capacity and power term uses it. Example: 500 lb/h with volumes 1.0 and
            ' 1.1 gives 454.5.
            MassFlow = CorrMassFlow

            'Make the calculated "Capacity" change based on rated gas = zone leaving gas temp
            BTUH_Evap_Zone = MassFlow * (h_out_evap - h_in_cond_zone)
            ' For models whose name starts with "zw" in any case, capacity comes straight from the
            ' capacity coefficients scaled by the same volume ratio, and the
            ' mass-flow-times-enthalpy value is discarded.
            If Model.ToLower().StartsWith("zw") Then
                BTUH_Evap_Zone = Calc10(Te, Tc, CapCoeff)
                BTUH_Evap_Zone *= RGV_Comp_Zone / RGV_tp2
            End If

            Heat_Cond_Zone_t1 = MassFlow * (h_in_evap - h_in_cond_zone)

            AssumSC = h_in_evap

            ' Saturation pressure at TempO is reported as the between-stage suction pressure.
            Psuct_Betw_Stages = objclsRefrigProps.P_Dew(refr, TempO)
            ' The economizer vapor state is its saturation temperature plus ESH superheat, at the
            ' saturation pressure of EconSatTemp.
            EconVapTemp = EconSatTemp + ESH
            EconVapP = objclsRefrigProps.P_Dew(refr, EconSatTemp)
            HEcon_Vap = objclsRefrigProps.Enthalpy_V(refr, EconVapTemp, EconVapP)
            EconMassFlow = Heat_Cond_Zone_t1 / (HEcon_Vap - AssumSC)

            ' The mid-stage balance follows the same pattern. Heat between the condenser-exit
            ' liquid and liquid at TempInt + TD, divided by the mid vapor enthalpy rise, gives
            ' MidMassFlow.
            SC_ZoneAuto = TBubc - CondSC
            h_out_cond = objclsRefrigProps.Enthalpy_L(refr, SC_ZoneAuto)
            Dis_Mid_InT = TempInt + TD
            h_in_cond = objclsRefrigProps.Enthalpy_L(refr, Dis_Mid_InT)

            BTUH_T1_Cond = MassFlow * (h_out_evap - h_in_cond)
            Heat_Cond_Zone_t2 = MassFlow * (h_out_cond - h_in_cond)

            HMid_Liq = h_out_cond
            MidVapTemp = TempInt + TD
            MidVapP = objclsRefrigProps.P_Dew(refr, TempInt)
            HMid_Vap = objclsRefrigProps.Enthalpy_V(refr, MidVapTemp, MidVapP)
            MidMassFlow = Heat_Cond_Zone_t2 / (HMid_Vap - HMid_Liq)

            'isentropic compression to the cond pressure for each flow
            SuctEntropy = objclsRefrigProps.Entropy_V(refr, EconVapTemp, EconVapP)
            DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)
            HDis_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
            Pwr_Econ = 0.29307112 * EconMassFlow * (HDis_Comp_Zone - HEcon_Vap)

            SuctEntropy = objclsRefrigProps.Entropy_V(refr, MidVapTemp, MidVapP)
            DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)
            HDis_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
            Pwr_Mid = 0.29307112 * MidMassFlow * (HDis_Comp_Zone - HMid_Vap)

            SuctEntropy = objclsRefrigProps.Entropy_V(refr, SuctGasTemp, Pdew)
            DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)
            HDis_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
            Pwr_Main = 0.29307112 * MassFlow * (HDis_Comp_Zone - h_out_evap)

            ' The mid-stage and main shares are removed from the coefficient power, and the
            ' economizer share is added back. The remaining base share is scaled by the resulting
            ' ratio. With Pwr2 10000, Mid 2000, Main 6000 and Econ 1500, the base is 2000, the
            ' ratio is 0.95, and the final power is 1900 + 1500 + 6000 = 9400.
            Pwr_Base = Pwr2 - Pwr_Mid - Pwr_Main
            TempPwr2 = Pwr2
            Pwr2 = Pwr_Base + Pwr_Econ + Pwr_Main
            PwrRatio = Pwr2 / TempPwr2
            Pwr2 = Pwr_Base * PwrRatio + Pwr_Econ + Pwr_Main

            '''' EER Calc 
            EER_Calc = BTUH_Evap_Zone / Pwr2

            ' Useful capacity assumes suction gas at Te + UsefulSH instead of the actual suction
            ' temperature, and it is reported in slot 16.
            BTUH_Suct_Zone_Dis = MassFlow * (objclsRefrigProps.Enthalpy_V(refr, Te + UsefulSH, Pdew) - h_in_cond_zone)

            Comp_Eff = LiqTemp
            ' For refrigerant "704A" the suction and discharge enthalpies are not recomputed here.
            If refr <> "704A" Then
                If Not blnUseConstSC Then
                    SuctEntropy = objclsRefrigProps.Entropy_V(refr, SuctGasTemp, Pdew)
                    DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)
                    HDis_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
                    HSuct_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, SuctGasTemp, Pdew)
                Else
                    SuctEntropy = objclsRefrigProps.Entropy_V(refr, RG_File, Pdew)
                    DisTemp = objclsRefrigProps.T_ps(refr, Pdewc, SuctEntropy)
                    HDis_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, DisTemp, Pdewc)
                    HSuct_Comp_Zone = objclsRefrigProps.Enthalpy_V(refr, RG_File, Pdew)
                End If
            End If

            ' Efficiency is the isentropic power as a percentage of the final power, and anything
            ' at 100 or above is reported as 95. For example, 8000 of isentropic power against
            ' 9400 gives 85.1.
            Comp_Eff = 100 * MassFlow * 0.2931 * (HDis_Comp_Zone - HSuct_Comp_Zone) / Pwr2
            If Comp_Eff >= 100 Then
                Comp_Eff = 95
            End If

            ' Power and amps are rounded with myRound under the caller's RoundingMethod, and both
            ' unit systems share these two slots.
            Outputs(2) = myRound(Pwr2, 9, RoundingMethod)
            Outputs(3) = myRound(Amps2, 12, RoundingMethod)

            If UseMetric = True Then
                If Outputs(0) <> 3 Then
                    Outputs(0) = 1
                End If
                Outputs(7) = Format(Round(objclsRefrigProps.Cnvrt(Pdew, "PSItoBAR"), 1), "###.0") 'convert the suct press to bars
                Outputs(8) = Round(objclsRefrigProps.Cnvrt(Pdewc, "PSItoBAR"), 0) 'convert the cond press to bars
                Outputs(12) = Round(objclsRefrigProps.Cnvrt(TempO, "FtoC"), 1)

                ' Only "watts" and "kcal/hr" are handled, and any other CapUnits leaves slots 1,
                ' 10, 14 and 16 at 0. Likewise, any MFUnits other than "g/s" or "kg/hr" leaves
                ' slots 4 and 9 at 0.
                Select Case LCase(CapUnits)
                    Case "watts"
                        Outputs(1) = myRound(objclsRefrigProps.Cnvrt(BTUH_Evap_Zone, "BTUHtoW"), 3, RoundingMethod)
                        Outputs(10) = Round(objclsRefrigProps.Cnvrt(Heat_Cond_Zone_t1, "BTUHtoW"), 0)
                        Outputs(16) = myRound(objclsRefrigProps.Cnvrt(BTUH_Suct_Zone_Dis, "BTUHtoW"), 3, RoundingMethod)
                        Outputs(14) = Round(objclsRefrigProps.Cnvrt(BTUH_DumSH, "BTUHtoW"), 0)
                    Case "kcal/hr"
                        Outputs(1) = myRound(objclsRefrigProps.Cnvrt(BTUH_Evap_Zone, "BTUHtokCalh"), 2, RoundingMethod)
                        Outputs(10) = Round(objclsRefrigProps.Cnvrt(Heat_Cond_Zone_t1, "BTUHtokCalh"), 0)
                        Outputs(16) = myRound(objclsRefrigProps.Cnvrt(BTUH_Suct_Zone_Dis, "BTUHtokCalh"), 2, RoundingMethod)
                        Outputs(14) = Round(objclsRefrigProps.Cnvrt(BTUH_DumSH, "BTUHtokCalh"), 0)
                End Select

                Select Case LCase(MFUnits)
                    Case "g/s"
                        Outputs(4) = Round(objclsRefrigProps.Cnvrt(MassFlow, "LBHtoGS"), 0)
                        Outputs(9) = Round(objclsRefrigProps.Cnvrt(EconMassFlow, "LBHtoGS"), 1)
                    Case "kg/hr"
                        Outputs(4) = Round(objclsRefrigProps.Cnvrt(MassFlow, "LBStoKGH"), 0)
                        Outputs(9) = Round(objclsRefrigProps.Cnvrt(EconMassFlow, "LBStoKGH"), 1)
                End Select

                Outputs(5) = myRound(objclsRefrigProps.Cnvrt(EER_Calc, "EERtoCOP"), 4, RoundingMethod)
                Outputs(6) = Round(objclsRefrigProps.Cnvrt(LiqTemp, "FtoC"), 1)
                ' Between-stage and economizer pressures are reported in metric only when the
                ' economizer option is checked.
                If chkEconomizer Then
                    Outputs(11) = Round(objclsRefrigProps.Cnvrt(Psuct_Betw_Stages, "PSItoBAR"), 1)
                    Outputs(18) = Round(objclsRefrigProps.Cnvrt(EconVapP, "PSItoBAR"), 1)
                End If
                Outputs(13) = Round(objclsRefrigProps.Cnvrt(Water_GPM, "GPMtoM3H"), 2)
                ' In "Const Liq" mode SC is an absolute temperature and needs an offset
                ' conversion. Otherwise it is a difference and only scales by 5/9.
                If cmbAutoSC = "Const Liq" Then
                    Outputs(15) = Round(objclsRefrigProps.Cnvrt(SC, "FtoC"), 1)
                Else
                    Outputs(15) = Round(SC * 5 / 9, 1)
                End If
                Outputs(17) = Round(objclsRefrigProps.Cnvrt(EconSatTemp, "FtoC"), 1)
                Outputs(19) = Round(Comp_Eff, 1)

                ' The unit system and mass-flow units are stored in class-level fields before
                ' CalcDischargeTemp_ is called.
                blnIsMetricForDischargeTemp = UseMetric
                MFUnitsForDischargeTemp = MFUnits
                If blnIncDLT And blnFromRatingTable Then
                    ' When both flags are set, slot 6 holds the discharge temperature instead of
                    ' the liquid temperature. It is computed from the already converted and
                    ' rounded metric slots, with subcooling recomputed as TBubc - LiqTemp -
                    ' CondSC.
                    Outputs(6) = CalcDischargeTemp_(refr, Te, Tc, SuctGasTemp, TBubc - LiqTemp - CondSC, Outputs(4), Outputs(1), Outputs(2), ProdType, AmbientTemp, AppCode, Model, True, Outputs(17), CondSC, Outputs(9), Outputs(11))
                End If
            Else
                If Outputs(0) <> 3 Then
                    Outputs(0) = 1
                End If
                Outputs(1) = myRound(BTUH_Evap_Zone, 1, RoundingMethod)
                Outputs(4) = Round(MassFlow, 0)
                Outputs(5) = myRound(EER_Calc, 5, RoundingMethod)
                Outputs(6) = Round(LiqTemp, 1)
                ' Product type "B" reports economizer flow as a whole number, and all other types
                ' keep one decimal.
                If ProdType = "B" Then
                    Outputs(9) = Round(EconMassFlow, 0)
                Else
                    Outputs(9) = Round(EconMassFlow, 1)
                End If
                If (Pdew - 14.7) < 10 Then
                    Outputs(7) = Round(Pdew - 14.7, 1)
                Else
                    Outputs(7) = Round(Pdew - 14.7, 0)
                End If
                Outputs(8) = Round(Pdewc - 14.7, 0)
                Outputs(10) = Round(Heat_Cond_Zone_t1, 0)
                Outputs(11) = Round(Psuct_Betw_Stages - 14.7, 1)
                Outputs(12) = Round(TempO, 1)
                Outputs(13) = Round(Water_GPM, 2)
                Outputs(14) = Round(BTUH_DumSH, 0)
                Outputs(15) = Round(SC, 1)
                Outputs(16) = myRound(BTUH_Suct_Zone_Dis, 1, RoundingMethod)
                Outputs(18) = Round(EconVapP - 14.7, 1)
                Outputs(17) = Round(EconSatTemp, 1)
                Outputs(19) = Round(Comp_Eff, 1)
                If blnIncDLT And blnFromRatingTable Then
                    ' The returned string is converted to Double implicitly under Option Strict
                    ' Off when it is stored in slot 6.
                    strDisTemp = CalcDischargeTemp_(refr, Te, Tc, SuctGasTemp, TBubc - LiqTemp - CondSC, Outputs(4), Outputs(1), Outputs(2), ProdType, AmbientTemp, AppCode, Model, True, Outputs(17), CondSC, Outputs(9), Outputs(11))
                    Outputs(6) = strDisTemp
                End If
            End If

            If ProdStart_StatusReturned = -61 Then
                RestrictionNotes = "Allowed Power Input Exceeded"
            End If

        End If

        ' The result is twenty-one fields between a leading and a trailing pipe: slots 0 to 15,
        ' then the restriction note, then slots 16 to 19.
        PerfVals_Vapor1_ = "|" & Outputs(0) & "|" & Outputs(1) & "|" & Outputs(2) & "|" & Outputs(3) & "|" & Outputs(4) & "|" & Outputs(5) & "|" & Outputs(6) & "|" & Outputs(7) & "|" & Outputs(8) & "|" & Outputs(9) & "|" & Outputs(10) & "|" & Outputs(11) & "|" & Outputs(12) & "|" & Outputs(13) & "|" & Outputs(14) & "|" & Outputs(15) & "|" & RestrictionNotes & "|" & Outputs(16) & "|"
        PerfVals_Vapor1_ = PerfVals_Vapor1_ & Outputs(17) & "|" & Outputs(18) & "|"
        PerfVals_Vapor1_ = PerfVals_Vapor1_ & Outputs(19) & "|"

    End Function


#End Region

#End Region

End Class
