' Rescales a compressor's rated capacity, power and efficiency to a customer's return-gas and
' subcooling conditions, and estimates the compressor discharge temperature, using the property
' routines on objclsRefrigProps. CalcCustCap_ parses two pipe-delimited coefficient lists and
' evaluates them with Calc10 at the evaporating and condensing temperatures. It then scales
' capacity by refrigeration effect and suction vapour volume, and returns "capacity|power|ratio".
' CalcDischargeTemp_ adds compressor power to the suction enthalpy to find a discharge state,
' subtracts an empirical correction, and sends hermetic models with the listed prefixes to
' CalcDischargeTemp_Hermetic. Both discharge methods return text, and "N/A" on any exception.
Imports System.Math

Partial Public Class clsCalculations

    ''' <summary>
    ''' When mychkUseDefaults is not 0, capacity and ratio are never computed and come back as 0;
    ''' power is still returned.
    ''' </summary>
    Public Function CalcCustCap_(ByVal myrefr As String, ByVal myTe As Single, ByVal myTc As Single, ByVal myRG As Single, ByVal mySC As Single, ByVal mychkUseDefaults As Integer, ByVal myConvMid_Dew As Integer, ByVal myUseVoltCode As String, ByVal myFreq As Long, ByVal mySC_File As Single, ByVal myRG_File As Single, ByVal cc As String, ByVal ww As String, ByVal UseMetric As Boolean, ByVal CapUnits As String, ByVal MFUnits As String, ByVal myUsefulSH As Double, ByVal Pc As Double, ByVal Ps As Double, ByVal hNewRG As Double, ByVal hNewSC As Double, ByVal vNewRG As Double, Optional ByVal CFH As Double = 0, Optional ByVal ProdType As String = "", Optional ByVal RoundingMethod As Integer = 0) As String
        Dim myCap As Double
        Dim myCF_Eq() As Double, mypwr_Eq() As Double
        Dim myCF As Double

        Dim LCaseCapUnits As String

        Dim Z As Double
        Dim Temp11 As Double, Temp12 As Double
        Dim Enthalpy1 As Double, Enthalpy2 As Double, dblEnthalpy2 As Double, dblPL As Double, dblPA As Double
        Dim tmpstr As String
        Dim Temp1 As Double, Temp32 As Double, Enthalpy4 As Double, dblTmp As Double

        Dim RatedCap As Double

        Dim VP As Double, VT As Double
        Dim VPs As Double, VTs As Double
        Dim dblVapVol As Double
        Dim dblTeiApp As Double
        Dim ArrCF(9) As Double
        Dim intPos As Integer, intIdx As Integer

        ReDim myCF_Eq(10)
        ReDim mypwr_Eq(10)

        ' Each "|" closes the value gathered since the previous "|", and Right drops that leading
        ' delimiter, so cc must start and end with "|". For example, "|1.5|2.0|" sets
        ' myCF_Eq(0)=1.5 and myCF_Eq(1)=2.0, and a final value with no trailing "|" is ignored. An
        ' empty field "||" reaches CDbl as "" and throws, and only 11 values fit the array.
        intIdx = -1
        tmpstr = ""
        For intPos = 1 To Len(cc)
            If Mid(cc, intPos, 1) = "|" AndAlso Len(tmpstr) <> 0 Then
                intIdx = intIdx + 1
                myCF_Eq(intIdx) = CDbl(Right(tmpstr, Len(tmpstr) - 1))
                tmpstr = ""
            End If
            tmpstr = tmpstr & Mid(cc, intPos, 1)
        Next

        ' ww is parsed the same way into the power coefficients.
        intIdx = -1
        tmpstr = ""
        For intPos = 1 To Len(ww)
            If Mid(ww, intPos, 1) = "|" AndAlso Len(tmpstr) <> 0 Then
                intIdx = intIdx + 1
                mypwr_Eq(intIdx) = CDbl(Right(tmpstr, Len(tmpstr) - 1))
                tmpstr = ""
            End If
            tmpstr = tmpstr & Mid(ww, intPos, 1)
        Next

        ' For 407C, unless myConvMid_Dew is 1, suction pressure is rebuilt across the glide: Ps
        ' ends as the mean of the dew pressure at myTe and the bubble pressure at Temp11. This Ps
        ' feeds the vapour enthalpy and vapour-volume lookups below.
        If myrefr = "407C" And myConvMid_Dew <> 1 Then
            VP = objclsRefrigProps.P_Dew(myrefr, myTc)
            VT = objclsRefrigProps.P_Bubble(myrefr, myTc)
            Pc = (VP + VT) / 2

            VPs = objclsRefrigProps.P_Dew(myrefr, myTe)
            VTs = objclsRefrigProps.P_Bubble(myrefr, myTe)
            Ps = (VPs + VTs) / 2

            ' Condenser-exit liquid is taken at the bubble temperature at the condensing dew
            ' pressure, less mySC. Its enthalpy, Enthalpy4, is carried unchanged to the evaporator
            ' inlet.
            dblTeiApp = objclsRefrigProps.T_Bubble(myrefr, VP)
            Temp32 = dblTeiApp - mySC
            Enthalpy4 = objclsRefrigProps.Enthalpy_L(myrefr, Temp32)

            Temp1 = objclsRefrigProps.T_Bubble(myrefr, VPs)
            Temp12 = objclsRefrigProps.T_Dew(myrefr, VPs)
            Enthalpy1 = objclsRefrigProps.Enthalpy_L(myrefr, Temp1)
            Enthalpy2 = objclsRefrigProps.Enthalpy_V(myrefr, Temp12, VPs)

            ' Temperature is interpolated by enthalpy: if Enthalpy4 lies 30% of the way from
            ' saturated liquid to vapour and the glide is 10 degrees, the inlet is Temp1 + 3.
            ' Temp11 averages that inlet temperature with the dew temperature.
            dblTmp = (((Enthalpy4 - Enthalpy1) / (Enthalpy2 - Enthalpy1)) * (Temp12 - Temp1)) + Temp1
            Temp11 = (dblTmp + Temp12) / 2

            Ps = (objclsRefrigProps.P_Bubble(myrefr, Temp11) + VPs) / 2
        End If

        ' For 704A, Format returns text that converts back to Double, which leaves capacity at one
        ' decimal and power at a whole number.
        RatedCap = Calc10(myTe, myTc, myCF_Eq)
        If myrefr = "704A" Then
            RatedCap = Format(Round(RatedCap, 1), "###.00")
        End If
        ' From here on, dblTmp holds the rated power; it is both the middle output value and the
        ' divisor of the ratio.
        dblTmp = Calc10(myTe, myTc, mypwr_Eq)
        If myrefr = "704A" Then
            dblTmp = Format(Round(dblTmp, 1), "####")
        End If

        If mychkUseDefaults = 0 Then
            ' dblPA is the rated refrigeration effect, taken at the file's return-gas temperature
            ' and subcooling; dblEnthalpy2 is the same quantity at the caller's new conditions.
            Temp12 = myTc - mySC_File
            Enthalpy1 = objclsRefrigProps.Enthalpy_V(myrefr, myRG_File, Ps)
            Enthalpy2 = objclsRefrigProps.Enthalpy_L(myrefr, Temp12)
            dblEnthalpy2 = hNewRG - hNewSC
            dblPL = Enthalpy1 - hNewRG
            dblPA = Enthalpy1 - Enthalpy2

            dblVapVol = objclsRefrigProps.Vapor_Vol(myrefr, myRG_File, Ps)
            ' RatedCap/dblPA is the rated mass flow, the vapour-volume ratio adjusts it to the new
            ' suction state, and the new effect turns it back into capacity. Example: 10000/80 =
            ' 125, times 1.0/1.1 = 113.64, times 85 gives 9659.
            z = RatedCap / dblPA
            z = z * dblVapVol / vNewRG

            myCap = System.Math.Round(z * dblEnthalpy2, 0)

            ' Example: 9659/1000 gives 9.66. A zero power yields infinity rather than an
            ' exception, because both operands are Double.
            myCF = System.Math.Round(myCap / dblTmp, 2)
        End If

        ' Only "watts" and "kcal/hr", in any case, set a metric capacity; any other CapUnits
        ' leaves ArrCF(1) at 0. The ratio goes through EERtoCOP.
        If UseMetric = True Then
            LCaseCapUnits = LCase(CapUnits)
            If LCaseCapUnits = "watts" Then
                ArrCF(1) = objclsRefrigProps.Cnvrt(myCap, "BTUHtoW")
                ArrCF(1) = myRound(ArrCF(1), 3, RoundingMethod)
            ElseIf LCaseCapUnits = "kcal/hr" Then
                ArrCF(1) = objclsRefrigProps.Cnvrt(myCap, "BTUHtokCalh")
                ArrCF(1) = myRound(ArrCF(1), 2, RoundingMethod)
            End If
            ArrCF(3) = objclsRefrigProps.Cnvrt(myCF, "EERtoCOP")
            ArrCF(3) = myRound(ArrCF(3), 4, RoundingMethod)
        Else
            ArrCF(1) = myRound(myCap, 1, RoundingMethod)
            ArrCF(3) = myRound(myCF, 5, RoundingMethod)
        End If

        ' Power gets no unit conversion in either branch.
        ArrCF(2) = myRound(dblTmp, 9, RoundingMethod)

        CalcCustCap_ = (ArrCF(1)) & "|" & (ArrCF(2)) & "|" & (ArrCF(3))
    End Function

    ''' <summary>
    ''' In °C when blnIsMetricForDischargeTemp is set. Returns "NA" for product type "h" with other
    ''' model prefixes, and "N/A" on any exception, including non-numeric dblAmbientTemp or a null
    ''' Model or product type (And does not short-circuit).
    ''' </summary>
    Public Function CalcDischargeTemp_(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblSubcooling As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intCapacity As Integer, ByVal intPower As Integer, ByVal strProductType As String, ByVal dblAmbientTemp As String, ByVal strAppCode As String, ByVal Model As String, Optional ByVal IsEVI As Boolean = False, Optional ByVal dblSET As Double = 0, Optional ByVal dblCondenserExitSubcooling As Double = 0, Optional ByVal dblInjectionFlowRate As Double = 0, Optional ByVal dblInjectionPressure As Double = 0) As String
        Dim Pressure1 As Double, Pressure2 As Double, Temp2 As Double, SuperHeat2 As Double, Entropy1 As Double, Enthalpy1 As Double, Enthalpy2 As Double
        Dim eta0 As Double, eta1 As Double, eta2 As Double, kappa As Double, d As Double, Barg As Double
        Dim kappa1 As Double

        Dim dblX1 As Double, dblX3 As Double, dblTmp As Double, a As Double, b As Double, c As Double, dblPN As Double, dblPN2 As Double
        Dim dblEnthalpy2 As Double, qy0 As Double, dblY_Range As Double

        Dim strDisTemp As String

        Try
            strDisTemp = "NA"

            strRefrigerant = strRefrigerant.Replace("-", "")

            ' The hermetic branch returns before the flow conversion and FtoC below, so it gets
            ' the mass flow exactly as passed and its result is never converted to metric.
            If strProductType.ToLower() = "h" And (Model.ToLower.StartsWith("cr") Or Model.ToLower.StartsWith("cs") Or Model.ToLower.StartsWith("cf") Or Model.ToLower.StartsWith("cp")) Then
                strDisTemp = CalcDischargeTemp_Hermetic(strRefrigerant, dblEvapTemp, dblCondTemp, dblRG, dblRefrigerantMassFlowRate, intPower)
                Return strDisTemp
            ElseIf (strProductType.ToLower() = "h" And (Model.ToLower.StartsWith("cr") = False) And (Model.ToLower.StartsWith("cs") = False) And (Model.ToLower.StartsWith("cf") = False) And (Model.ToLower.StartsWith("cp") = False)) Then
                Return strDisTemp
            End If

            ' These EVI coefficients belong to a full quadratic in X1 (ambient minus return gas),
            ' dblTmp (uncorrected discharge minus ambient), both times (flow/100)^-0.8, and X3
            ' (the pressure ratio).
            eta0 = 7.7626506
            eta2 = -0.0024886
            eta1 = 0.0004406
            kappa = 0.0764987
            kappa1 = 0.0027517
            d = 0.0161853
            Barg = -0.0097354
            a = -0.463943
            b = 0.3032435
            c = -0.5724302

            dblPN2 = 0
            dblTmp = 0
            dblPN = 0
            dblY_Range = 0

            ' Flows become lb/h, rounded to whole numbers. Units containing "kg/hr" are read as
            ' kg/h; any other units are treated as g/s.
            If blnIsMetricForDischargeTemp Then
                If MFUnitsForDischargeTemp.ToLower().Contains("kg/hr") Then
                    dblRefrigerantMassFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblRefrigerantMassFlowRate, "KGHtoLBH"), 0)
                    dblInjectionFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblInjectionFlowRate, "KGHtoLBH"), 0)
                Else
                    dblRefrigerantMassFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblRefrigerantMassFlowRate, "GStoLBH"), 0)
                    dblInjectionFlowRate = Math.Round(objclsRefrigProps.Cnvrt(dblInjectionFlowRate, "GStoLBH"), 0)
                End If
            End If

            ' Format rounds to fixed decimals and returns text, which converts back to Double, so
            ' that rounding carries into every later step.
            Pressure1 = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblEvapTemp), "0.000")
            Pressure2 = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblCondTemp), "0.00")

            Enthalpy1 = Format(objclsRefrigProps.E_tp(dblRG, Pressure1, strRefrigerant), "0.00")

            If IsEVI Then
                ' SuperHeat2 first holds the temperature dblSET + dblCondenserExitSubcooling, then
                ' the enthalpy at that temperature and dblInjectionPressure.
                SuperHeat2 = dblSET + dblCondenserExitSubcooling
                SuperHeat2 = Format(objclsRefrigProps.E_tp(SuperHeat2, dblInjectionPressure, strRefrigerant), "0.00")
                ' Power in watts times 3.412 gives Btu/h, which is added to both streams' enthalpy
                ' flow and divided by total flow. Example: 5000 W, 400 lb/h at 110 and 50 lb/h at
                ' 100 give (17060+44000+5000)/450 = 146.80.
                dblEnthalpy2 = Format(((intPower * 3.412) + (dblRefrigerantMassFlowRate * Enthalpy1) + (dblInjectionFlowRate * SuperHeat2)) / (dblRefrigerantMassFlowRate + dblInjectionFlowRate), "0.00")
                Temp2 = Format(objclsRefrigProps.T_pe(Pressure2, dblEnthalpy2, strRefrigerant), "0.00")

                ' X1 is scaled by suction flow alone, while dblTmp uses suction plus injection
                ' flow.
                dblX1 = Format((dblAmbientTemp - dblRG) * ((dblRefrigerantMassFlowRate / 100) ^ (-0.8)), "0.0000")
                dblTmp = CDbl(Format(((Temp2 - CDbl(dblAmbientTemp)) * ((dblRefrigerantMassFlowRate + dblInjectionFlowRate) / 100) ^ (-0.8)), "0.0000"))
                dblX3 = Format((Pressure2 / Pressure1), "0.0000")

                dblPN2 = eta0 + (eta2 * dblX1 ^ 2) + (eta1 * dblTmp ^ 2) + (kappa * dblX3 ^ 2) + (kappa1 * dblX1 * dblTmp) + (d * dblX1 * dblX3) + (Barg * dblTmp * dblX3) + (a * dblX1) + (b * dblTmp) + (c * dblX3)

                ' CInt rounds to the nearest integer, with halves going to even.
                strDisTemp = CInt(Temp2 - dblPN2)
            Else
                Enthalpy2 = Format(Enthalpy1 + ((intPower / dblRefrigerantMassFlowRate) * 3.412), "0.00")
                Entropy1 = Format(objclsRefrigProps.S_tp(dblRG, Pressure1, strRefrigerant), "0.00000")
                ' qy0 is passed to T_pe and then divides the flow term in the default branch.
                Temp2 = Format(objclsRefrigProps.T_pe(Pressure2, Enthalpy2, strRefrigerant, qy0), "0.00")
                ' "d" and "d_correction" use their own coefficients in the same quadratic, with
                ' dblTmp scaled by suction flow only.
                If strProductType.ToLower() = "d" Or strProductType.ToLower() = "d_correction" Then
                    eta0 = 12.2610259
                    eta2 = 0.3409135
                    eta1 = 0.0020147
                    kappa = 0.1370218
                    kappa1 = -0.0489965
                    d = -0.0804921
                    Barg = -0.0081664
                    a = -4.1955993
                    b = 0.8759201
                    c = -1.0445701
                    dblX1 = Format((dblAmbientTemp - dblRG) * ((dblRefrigerantMassFlowRate / 100) ^ (-0.8)), "0.0000")
                    dblTmp = Format(((Temp2 - dblAmbientTemp) * ((dblRefrigerantMassFlowRate / 100) ^ (-0.8))), "0.0000")
                    dblX3 = Format((Pressure2 / Pressure1), "0.0000")
                    dblPN2 = eta0 + (eta2 * dblX1 ^ 2) + (eta1 * dblTmp ^ 2) + (kappa * dblX3 ^ 2) + (kappa1 * dblX1 * dblTmp) + (d * dblX1 * dblX3) + (Barg * dblTmp * dblX3) + (a * dblX1) + (b * dblTmp) + (c * dblX3)
                    strDisTemp = CInt(Temp2 - dblPN2)
                Else
                    ' Linear correction. Example: 400^-0.8 ≈ 0.0083, so with qy0 = 1, dblPN2 =
                    ' 0.008. Temp2 200 and ambient 95 give 2.6564×105×0.008 + 1.428 ≈ 3.66, and
                    ' the result is 196.
                    dblPN2 = Format(((dblRefrigerantMassFlowRate ^ (-0.8)) / qy0), "0.000")
                    dblTmp = Format((Temp2 - dblAmbientTemp), "0.0")
                    dblPN = (2.6564 * dblTmp * dblPN2) + 1.428
                    strDisTemp = CInt(Temp2 - dblPN)
                End If
            End If

            ' strDisTemp holds °F up to this point.
            If blnIsMetricForDischargeTemp Then
                ' The conversion rounds to whole °C and FormatNumber adds one decimal, so 196 °F
                ' becomes "91.0".
                strDisTemp = Math.Round(objclsRefrigProps.Cnvrt(CDbl(strDisTemp), "FtoC"), 0)
            End If

            strDisTemp = FormatNumber(strDisTemp, 1)

            CalcDischargeTemp_ = strDisTemp
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function

    ''' <summary>
    ''' Uses a fixed 95 where the main method uses ambient, and skips integer rounding. Example:
    ''' Temp2 200, flow 400 and dblTmp 1 give 200 − 3.1798×105×0.00828 − 2.3427 ≈ 194.9.
    ''' </summary>
    Public Function CalcDischargeTemp_Hermetic(ByVal strRefrigerant As String, ByVal dblEvapTemp As Double, ByVal dblCondTemp As Double, ByVal dblRG As Double, ByVal dblRefrigerantMassFlowRate As Double, ByVal intPower As Integer) As String
        Dim dblTmp As Double

        Try
            Dim dblEnthalpy As Double, dblEnthalpy2 As Double, dblTemp1 As Double, dblTemp2 As Double, dblPres2 As Double
            Dim strDisTemp As String = "NA"
            Dim strStatus As String = "E"
            Dim dblRetval As String = "A"

            ' Despite its name, dblTemp1 holds the evaporating dew pressure.
            dblTemp1 = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblEvapTemp), "0.000")
            dblEnthalpy = Format(objclsRefrigProps.E_tp(dblRG, dblTemp1, strRefrigerant), "0.00")
            dblEnthalpy2 = Format(dblEnthalpy + ((intPower / dblRefrigerantMassFlowRate) * 3.412), "0.00")
            dblPres2 = Format(objclsRefrigProps.P_Dew(strRefrigerant, dblCondTemp), "0.00")
            ' dblTmp is passed to T_pe and then divides the flow term on the next line.
            dblTemp2 = Format(objclsRefrigProps.T_pe(dblPres2, dblEnthalpy2, strRefrigerant, dblTmp), "0.00")
            strDisTemp = dblTemp2 - ((3.1798 * (dblTemp2 - 95) * (dblRefrigerantMassFlowRate ^ (-0.8))) / dblTmp) - 2.3427
            strDisTemp = FormatNumber(strDisTemp, 1)
            Return strDisTemp
        Catch ex As Exception
            Return "N/A"
        End Try
    End Function

End Class
