' Computes compressor performance for the "744" refrigerant from three pipe-delimited coefficient
' sets and returns the results as a pipe-delimited string. It also provides a separate volume
' correction factor, flowcf. PerfVals_CO2_ checks the envelope strings, picks a discharge
' pressure, and converts metric inputs to °F-based units. It then evaluates power, current and
' mass flow through Calc10 at the evaporating temperature and discharge pressure. Capacity, EER,
' isentropic efficiency and heat rejection follow from objclsRefrigProps enthalpies, and metric
' requests are converted back at the end. flowcf corrects a volume fraction by Newton iteration
' for return gas temperature, then scales it for a second temperature, clamping each stage.
Imports VB = Microsoft.VisualBasic

Partial Public Class clsCalculations


    ''' <summary>
    ''' Returns "|status|" followed by ten values. Status is 2 when outsideEnv_ on strEnvString
    ''' returns 1. Status is 3 when a non-empty RestrictEnvString check returns 0, and 1 otherwise.
    ''' </summary>
    Public Function PerfVals_CO2_(ByVal TestedVolts As String, ByVal Freq As Integer, ByVal UseVoltCode As String, ByVal phase As Integer, ByVal ProdType As String, ByVal dblRG_File As Double, ByVal dblSH_File As Double, ByVal ConstSH As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblSHTemp As Double, ByVal dblRGTemp As Double, ByVal dblSubcooling As Double, ByVal ww As String, ByVal aa As String, ByVal mm As String, ByVal dblEvapSH As Double, ByVal strEnvString As String, ByVal RestrictEnvString As String, ByVal IsTranscritical As Boolean, ByVal dblDischargePress As Double, ByVal IsMetric As Boolean, ByVal strCapUnit As String, ByVal strMFUnit As String, Optional ByVal IsAuto As Boolean = False, Optional ByVal IsFromFullMatrix As Boolean = False) 'EFF1804 ADD IsFromFullMatrix
        ' Any exception, such as a non-numeric coefficient or more than ten of them, is caught
        ' here. The function then returns "|0|".
        Try
            Dim dblPower As Double
            Dim dblAmpCoeff As Double()
            Dim dblMFlowCoeff As Double()

            Dim dblAmps As Double
            Dim dblIsenPower As Double
            Dim dblMassFlow As Double
            Dim dblSuct As Double
            Dim dblEvap As Double
            Dim dblEvapPress As Double
            Dim dblEER As Double
            Dim dblCapacity As Double
            Dim dblIsenEff As Double
            Dim dblLiqEnth As Double
            Dim dblSuctEnth As Double
            Dim dblSuctEntr As Double
            Dim dblDischEnth As Double
            Dim dblAvailCap As Double
            Dim dblHeatRejection As Double

            Dim n As Integer
            Dim bCapped As Boolean
            Dim dblPwrCoeff() As Double
            Dim sEnvList As String

            ' Early exit with all values zero except the evaporating pressure. P_Dew is evaluated
            ' with a °F temperature, so in metric the pressure is recomputed after converting the
            ' temperature and is then shown in bar with one decimal.
            If objclsTemplates.outsideEnv_(dblEvapTemp, dblCondTemp, 0, strEnvString) = 1 Then
                dblEvapPress = objclsRefrigProps.P_Dew("744", dblEvapTemp)
                If IsMetric Then
                    dblEvapTemp = objclsRefrigProps.Cnvrt(dblEvapTemp, "CtoF")

                    dblEvapPress = objclsRefrigProps.P_Dew("744", dblEvapTemp)
                    dblEvapPress = CDbl(VB.Format(Math.Round(objclsRefrigProps.Cnvrt(dblEvapPress, "PSItoBAR"), 1), "###.0"))

                End If
                Return ("|2|0|0|0|0|0|0| " & Math.Round(dblEvapPress, 1) & "|0|0|")
            ElseIf RestrictEnvString = "|" Or RestrictEnvString = "" Then
                n = 0
            Else
                n = 1
            End If

            bCapped = False
            If n = 1 Then
                ' n = 1 is passed through as the third argument. A 0 return marks the point as
                ' capped.
                If objclsTemplates.outsideEnv_(dblEvapTemp, dblCondTemp, n, RestrictEnvString) = 0 Then
                    bCapped = True
                    sEnvList = "|3|"
                Else
                    sEnvList = "|1|"
                End If
            Else
                sEnvList = "|1|"
            End If

            'FOR FULL MATRIX REFRIGERANT SELECTION AMB TEMP vs CONDENSING PRESSURE EFF1803 ADD SECTION BELOW
            If IsFromFullMatrix = True Then
                ' Select Case takes the first matching Case, so a metric 20 °C uses P_Dew at 68
                ' °F. A temperature that matches no Case keeps the dblDischargePress passed in.
                ' Imperial example: 90 °F falls in 84 To 88? No, it falls in no band and stays
                ' unchanged, while 86 °F gives 1088.
                If IsMetric Then
                    Select Case dblCondTemp
                        Case 3 To 30
                            dblDischargePress = objclsRefrigProps.P_Dew("744", objclsRefrigProps.Cnvrt(dblCondTemp, "CtoF"))
                        Case 3 To 7
                            dblDischargePress = 592
                        Case 9 To 11
                            dblDischargePress = 653
                        Case 13 To 16
                            dblDischargePress = 738
                        Case 18.8 To 21.1
                            dblDischargePress = 831
                        Case 23.8 To 26.1
                            dblDischargePress = 933
                        Case 28.8 To 31.1
                            dblDischargePress = 1088
                        Case 33 To 36.1
                            dblDischargePress = 1305
                        Case 38
                            dblDischargePress = 1305
                        Case 38.8 To 41.1
                            dblDischargePress = 1450
                        Case 43.3 To 46.1
                            dblDischargePress = 1668
                        Case 48.8 To 51.6
                            dblDischargePress = 1741
                    End Select
                Else
                    Select Case dblCondTemp
                        Case 38 To 44
                            dblDischargePress = 592
                        Case 48 To 52
                            dblDischargePress = 653
                        Case 56 To 62
                            dblDischargePress = 738
                        Case 66 To 70
                            dblDischargePress = 831
                        Case 75 To 79
                            dblDischargePress = 933
                        Case 84 To 88
                            dblDischargePress = 1088
                        Case 93 To 97
                            dblDischargePress = 1305
                        Case 98 To 101
                            dblDischargePress = 1378
                        Case 102 To 106
                            dblDischargePress = 1450
                        Case 110 To 115
                            dblDischargePress = 1668
                        Case 120 To 125
                            dblDischargePress = 1741
                    End Select
                End If
            End If
            'END OF EFF1803

            If IsMetric Then
                ' Superheat and subcooling are temperature differences, so they are scaled by 9/5
                ' without the 32° offset. For example, 10 K becomes 18 °F.
                dblEvapTemp = objclsRefrigProps.Cnvrt(dblEvapTemp, "CtoF")
                dblCondTemp = objclsRefrigProps.Cnvrt(dblCondTemp, "CtoF")
                dblSHTemp = dblSHTemp * 9 / 5
                dblRGTemp = objclsRefrigProps.Cnvrt(dblRGTemp, "CtoF")
                dblSubcooling = dblSubcooling * 9 / 5
                dblEvapSH = dblEvapSH * 9 / 5
            End If

            ' The check runs after conversion, so the 85 °F threshold applies to metric input too,
            ' at about 29.4 °C.
            If IsFromFullMatrix = True AndAlso dblCondTemp >= 85 Then
                IsTranscritical = True
            End If


            ' Each array holds ten coefficients, indexes 0–9. Any index not filled below stays 0.
            ReDim dblPwrCoeff(9)
            ReDim dblAmpCoeff(9)
            ReDim dblMFlowCoeff(9)

            Dim Arr() As String

            ' The strings are pipe-wrapped. "|1.5|2|" splits to {"", "1.5", "2", ""} with UBound
            ' 3, so i = 1 to 2 fills indexes 0 and 1 and skips the empty ends.
            Arr = ww.Split("|"c)

            Dim i As Integer
            For i = 1 To UBound(Arr) - 1
                dblPwrCoeff(i - 1) = CDbl(Arr(i))
            Next i

            Arr = aa.Split("|"c)
            For i = 1 To UBound(Arr) - 1
                dblAmpCoeff(i - 1) = CDbl(Arr(i))
            Next i

            Arr = mm.Split("|"c)
            For i = 1 To UBound(Arr) - 1
                dblMFlowCoeff(i - 1) = CDbl(Arr(i))
            Next i

            dblEvap = dblEvapTemp
            ' A transcritical point uses the supplied or matrix pressure. Otherwise the pressure
            ' is the dew pressure at the condensing temperature.
            If IsTranscritical Then
                dblDischargePress = dblDischargePress
            Else
                dblDischargePress = objclsRefrigProps.P_Dew("744", dblCondTemp)
            End If

            ' "Y" or "YES" in any case sets the rating suction temperature to evaporating
            ' temperature plus the file superheat. Otherwise the file return gas temperature is
            ' used. dblSuct is used only for the rated vapor volume below.
            If UCase(ConstSH) = "Y" Or UCase(ConstSH) = "YES" Then
                dblSuct = (dblEvapTemp + dblSH_File)
            Else
                dblSuct = dblRG_File
            End If

            'UKW etc :
            dblPower = Calc10(dblEvap, dblDischargePress, dblPwrCoeff)

            ' Current is computed from the same polynomial inputs as power and is then scaled for
            ' the requested voltage, frequency and phase.
            dblAmps = Calc10(dblEvap, dblDischargePress, dblAmpCoeff)

            '*** 03/09/06 *** Original code updated to use variable
            'phase and eliminate ambiguity.
            Dim UseVoltFactor As Double

            UseVoltFactor = DetermineAmpFactor_(TestedVolts, Freq, UseVoltCode, phase, ProdType)

            dblAmps = dblAmps * UseVoltFactor

            dblMassFlow = Calc10(dblEvap, dblDischargePress, dblMFlowCoeff)

            dblEvapPress = objclsRefrigProps.P_Dew("744", dblEvapTemp)
            If IsTranscritical Then
                ' A transcritical point takes the outlet enthalpy as vapor at the condensing
                ' temperature and discharge pressure. A subcritical point uses saturated liquid at
                ' condensing temperature minus subcooling.
                dblLiqEnth = objclsRefrigProps.Enthalpy_V("744", dblCondTemp, dblDischargePress)
            Else
                dblLiqEnth = objclsRefrigProps.Enthalpy_L("744", (dblCondTemp - dblSubcooling))
            End If

            dblSuctEnth = objclsRefrigProps.Enthalpy_V("744", dblRGTemp, dblEvapPress)

            Dim dblRatedVapVol As Double
            Dim dblSuctVapVol As Double

            ' Both volumes use the evaporating pressure, so only the temperature differs: dblSuct
            ' for rated and dblRGTemp for actual.
            dblRatedVapVol = objclsRefrigProps.Vapor_Vol("R744", dblSuct, dblEvapPress)
            dblSuctVapVol = objclsRefrigProps.Vapor_Vol("R744", dblRGTemp, dblEvapPress)

            ' The polynomial mass flow is at rated suction density. Scaling by the volume ratio
            ' moves it to the actual return gas. For example, 100 × 0.20 / 0.22 ≈ 90.9.
            dblMassFlow = dblMassFlow * dblRatedVapVol / dblSuctVapVol

            ' EER is capacity over power, for example 10000 / 1000 = 10.
            dblCapacity = dblMassFlow * (dblSuctEnth - dblLiqEnth)
            dblEER = (dblCapacity / dblPower)

            dblSuctEntr = objclsRefrigProps.Entropy_V("744", dblRGTemp, dblEvapPress)
            ' The discharge enthalpy is taken at discharge pressure with the suction entropy,
            ' which gives the isentropic end state.
            dblDischEnth = objclsRefrigProps.E_ps(dblDischargePress, dblSuctEntr, "744")

            ' 3.413 Btu/h per W. For example, 100 lb/h × 34.13 Btu/lb isentropic rise / 3.413 =
            ' 1000 W. dblIsenEff is that power as a percent of the rated power.
            dblIsenPower = dblMassFlow * (dblDischEnth - dblSuctEnth) / 3.413
            dblIsenEff = (dblIsenPower / dblPower) * 100
            ' Power is converted to Btu/h and added, so 10000 Btu/h capacity with 1000 W gives
            ' 13413.
            dblHeatRejection = dblCapacity + (dblPower * 3.413)

            'overlayed cap & mf calc
            If dblEvapSH = dblSHTemp Then
                dblAvailCap = dblCapacity
            Else
                Dim dblhSubC As Double
                Dim dblhSHsuc As Double

                If IsTranscritical Then
                    dblhSubC = dblLiqEnth
                Else
                    dblhSubC = objclsRefrigProps.Enthalpy_L("744", dblCondTemp)
                End If
                dblhSHsuc = objclsRefrigProps.Enthalpy_V("744", dblEvapTemp + dblEvapSH, dblEvapPress)
                dblAvailCap = dblMassFlow * (dblhSHsuc - dblhSubC)

            End If

            'Unit Conversions:
            If IsMetric = True Then
                ' A unit string matching neither Case leaves both capacities in Btu/h.
                ' dblHeatRejection is not converted in either branch.
                Select Case strCapUnit.ToLower
                    Case "watts"
                        dblCapacity = myRound(objclsRefrigProps.Cnvrt(dblCapacity, "BTUHtoW"), 3, 1)
                        dblAvailCap = myRound(objclsRefrigProps.Cnvrt(dblAvailCap, "BTUHtoW"), 3, 1)
                    Case "kcal/hr"
                        dblCapacity = myRound(objclsRefrigProps.Cnvrt(dblCapacity, "BTUHtokCalh"), 2, 1)
                        dblAvailCap = myRound(objclsRefrigProps.Cnvrt(dblAvailCap, "BTUHtokCalh"), 2, 1)
                End Select

                dblPower = myRound(dblPower, 9, 1)
                dblAmps = myRound(dblAmps, 12, 1)
                Select Case strMFUnit.ToLower
                    Case "g/s"
                        dblMassFlow = myRound(objclsRefrigProps.Cnvrt(dblMassFlow, "LBHtoGS"), 6, 1)
                    Case "kg/hr"
                        dblMassFlow = myRound(objclsRefrigProps.Cnvrt(dblMassFlow, "LBStoKGH"), 7, 1)
                End Select

                ' The EER becomes a COP for metric output.
                dblEER = myRound(objclsRefrigProps.Cnvrt(dblEER, "EERtoCOP"), 4, 1)

                dblIsenEff = Math.Round(dblIsenEff, 1)
                dblEvapPress = CDbl(VB.Format(Math.Round(objclsRefrigProps.Cnvrt(dblEvapPress, "PSItoBAR"), 1), "###.0"))
                ' The discharge pressure is rounded to whole bar here, so the final one-decimal
                ' rounding adds nothing.
                dblDischargePress = Math.Round(objclsRefrigProps.Cnvrt(dblDischargePress, "PSItoBAR"), 0)
                ' Field order: status, capacity, power, current, mass flow, EER, dblIsenEff,
                ' evaporating pressure, discharge pressure, available capacity, heat rejection.
                Return (sEnvList & Math.Round(dblCapacity, 0) & "|" & Math.Round(dblPower, 0) & "|" & Math.Round(dblAmps, 1) & "|" & Math.Round(dblMassFlow, 0) & "|" & Math.Round(dblEER, _
                        2) & "|" & Math.Round(dblIsenEff, 2) & "|" & Math.Round(dblEvapPress, 1) & "|" & Math.Round(dblDischargePress, 1) & "|" & Math.Round(dblAvailCap, 0) & "|" & Math.Round( _
                        dblHeatRejection, 0) & "|")
            Else

                ' The imperial branch leaves the pressures in psi and leaves dblIsenEff unrounded
                ' until the final Math.Round.
                dblCapacity = myRound(dblCapacity, 1, 1)

                dblPower = myRound(dblPower, 1, 1)
                dblAmps = myRound(dblAmps, 1, 1)

                dblMassFlow = myRound(dblMassFlow, 1, 1)

                dblEER = myRound(dblEER, 1, 1)

                dblAvailCap = myRound(dblAvailCap, 1, 1)

                Return (sEnvList & Math.Round(dblCapacity, 0) & "|" & Math.Round(dblPower, 0) & "|" & Math.Round(dblAmps, 1) & "|" & Math.Round(dblMassFlow, 0) & "|" & Math.Round(dblEER, _
                        2) & "|" & Math.Round(dblIsenEff, 2) & "|" & Math.Round(dblEvapPress, 1) & "|" & Math.Round(dblDischargePress, 1) & "|" & Math.Round(dblAvailCap, 0) & "|" & Math.Round( _
                        dblHeatRejection, 0) & "|")


            End If


        Catch ex As Exception
            Return "|0|"
        End Try

    End Function
    Public Function flowcf(ByVal ProdType As String, ByVal refr As String, ByVal rgtemp As Double, ByVal agtemp As Double, ByVal vol As Double) As Double

        Dim cf As Double
        Dim btemp As Double
        Dim dtemp As Double
        Dim L As Double, result As Double
        Dim a1 As Double, a2 As Double
        Dim x As Double, x0 As Double, x2 As Double, x3 As Double
        Dim cpc As Double
        ' Both temperatures arrive in °F and are worked in °C around a 25 °C reference.
        rgtemp = objclsRefrigProps.Cnvrt(rgtemp, "FtoC")
        agtemp = objclsRefrigProps.Cnvrt(agtemp, "FtoC")
        ' cpc is 1.2 only for ProdType "D" or "S" with "404A". It scales L linearly and a2 by its
        ' square.
        If ProdType = "D" Or ProdType = "S" Then
            If refr = "404A" Then
                cpc = 1.2
            Else
                cpc = 1.0
            End If
        Else
            cpc = 1.0
        End If
        btemp = 0.015
        ' vol is capped at 1, and the final division uses this capped value.
        If vol > 1 Then
            vol = 1
        End If
        a1 = 0.0186
        L = -0.03673 * cpc
        a2 = 0.018368 * cpc * cpc       'EFF0407 UPGRADE ACCUACY OF VOLUME CORRECTION BASED ON INTERACTION WITH SUCTION TEMPERATURE CHANGE
        x = vol
        ' Newton's method solves x(1 + d·a1) + x²·d·L + x³·d·a2 = vol for x, where d = rgtemp −
        ' 25. It starts from x = vol and stops once a step is under 0.0001. At exactly 25 °C, x
        ' stays vol.
        If rgtemp <> 25.0 Then

            dtemp = rgtemp - 25.0
            x0 = 0
            Do While Math.Abs(x - x0) > 0.0001
                x0 = x
                x2 = x0 * x0
                x3 = x0 * x2
                x = x0 - (x0 * (1.0 + dtemp * a1) + x2 * dtemp * L + x3 * dtemp * a2 - vol) / (1.0 + dtemp * a1 + 2.0 * x0 * dtemp * L + 3.0 * x2 * dtemp * a2)        'EFF0407
            Loop
            ' The linear estimate vol / (1 + 0.015·d) and vol bound x. For example, with vol 0.8
            ' and 35 °C, d = 10, so x is kept within [0.696, 0.8].
            result = vol / (1.0 + dtemp * btemp)
            Dim maximum As Double = vol           'EFF0403, FORCE VCF TO STAY WITHIN BOUNDARIES OF UNCORRECTED IF IT IS OUT OF THEM        
            Dim minimum As Double = vol

            If result >= maximum Then
                maximum = result
            Else
                minimum = result
            End If
            If x >= maximum Then
                x = maximum
            ElseIf x <= minimum Then
                x = minimum
            End If
        End If
        x0 = x
        x2 = x0 * x0
        dtemp = agtemp - 25.0
        ' a1 still holds 0.0186 on the right side before it is overwritten. The result is the
        ' agtemp multiplier, evaluated with the corrected fraction x0.
        a1 = 1.0 + dtemp * a1 + x0 * dtemp * L + x2 * dtemp * a2 'EFF0407
        result = 1.0 + dtemp * btemp
        ' The multiplier is clamped between 1 and 1 + 0.015·d. For example, agtemp 35 °C gives d =
        ' 10, so the range is [1, 1.15].
        Dim maximum1 As Double = 1       'EFF0403, FORCE VCF TO STAY WITHIN BOUNDARIES OF 1 IF IT IS OUT OF THEM        
        Dim minimum1 As Double = 1

        If result >= maximum1 Then
            maximum1 = result
        Else
            minimum1 = result
        End If
        If a1 >= maximum1 Then
            a1 = maximum1
        ElseIf a1 <= minimum1 Then
            a1 = minimum1
        End If
        ' The returned factor is the clamped multiplier times the corrected fraction, relative to
        ' the capped vol.
        a1 = a1 * x0 / vol

        cf = a1
        flowcf = cf

    End Function

End Class
