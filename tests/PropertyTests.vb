Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Jobs J1 to J6 through clsPerfdll, with the REFPROP stand-in of stubs/refprop loaded. Published
''' table values are matched within 5 % for pressures and 10 % for enthalpies.
''' </summary>
Public Class PropertyTests

    ''' <summary>
    ''' Passes when actual lies within expected ± |expected| × share, so share is a fraction:
    ''' expected 83.2 with share 0.05 accepts 79.04 to 87.36. Math.Abs keeps the bounds in order for
    ''' negative expected values, and an expected value of 0 needs an exact match.
    ''' </summary>
    Private Shared Sub Near(ByVal expected As Double, ByVal actual As Double, ByVal share As Double)
        Assert.InRange(actual, expected - Math.Abs(expected) * share, expected + Math.Abs(expected) * share)
    End Sub

    <Fact>
    Public Sub J1_LoadsPureAndBlend_CriticalPointAndMolarMass()
        Dim perf As clsPerfdll = Loaded("R-22")
        Near(205.1, perf.CriticalTemp, 0.01)
        Near(723.7, perf.CriticalPress, 0.01)
        Near(86.47, perf.MolarMass, 0.001)
        ' Switching refrigerant on an instance that is already loaded has to replace the molar
        ' mass, so a stale R-22 value of 86.47 would fail here.
        perf.SetRefrigerant("410A")
        Near(72.58, perf.MolarMass, 0.001)
        perf.SetRefrigerant("R600a")
        Near(58.12, perf.MolarMass, 0.001)
    End Sub

    <Fact>
    Public Sub J1_StandardSetupWithPath_LoadsTheBlendFromItsFiles()
        Dim perf As New clsPerfdll()
        perf.SetPath("/opt/refprop")
        Assert.True(perf.InitializeRefProps_Standard("407C"))
        ' 407C is a blend with a glide, so at 40 °F the bubble pressure must exceed the dew
        ' pressure by 10 to 30.
        Assert.InRange(perf.P_Bubble_("", 40) - perf.P_Dew_("", 40), 10, 30)
    End Sub

    <Fact>
    Public Sub J2_SaturationProperties_MatchPublishedTables()
        Dim perf As clsPerfdll = Loaded("R22")
        Near(83.2, perf.P_Dew_("", 40), 0.05)
        ' For pure R22 the dew and bubble pressures must agree to 6 decimal places, and T_Dew and
        ' T_Bubble must invert that pressure back to 40.
        Assert.Equal(perf.P_Dew_("", 40), perf.P_Bubble_("", 40), 6)
        Assert.Equal(40, perf.T_Dew_("", perf.P_Dew_("", 40)), 3)
        Assert.Equal(40, perf.T_Bubble_("", perf.P_Dew_("", 40)), 3)
        Near(21.2, perf.Enthalpy_L_("", 40), 0.1)
        Near(108.1, perf.Enthalpy_V_("", 40), 0.1)
        Near(0.0128, perf.V_Liq_("", 40), 0.05)
        perf.SetRefrigerant("134A")
        Near(138.9, perf.P_Dew_("", 100), 0.05)
        perf.SetRefrigerant("410A")
        Near(132.9, perf.P_Bubble_("", 40), 0.05)
        perf.SetRefrigerant("407C")
        ' Here 80 is a pressure, and the 407C dew temperature must lie 5 to 20 degrees above its
        ' bubble temperature.
        Assert.InRange(perf.T_Dew_("", 80) - perf.T_Bubble_("", 80), 5, 20)
    End Sub

    <Fact>
    Public Sub J2_AboveTheCriticalPoint_GivesTheFailureValue()
        Dim perf As clsPerfdll = Loaded("R22")
        ' The inputs 210 °F and 800 psia lie above R22's critical temperature of 205.1 and
        ' critical pressure of 723.7 from J1, so these lookups return -999 instead of a value.
        Assert.Equal(-999, perf.P_Dew_("", 210))
        Assert.Equal(-999, perf.T_Dew_("", 800))
        Assert.Equal(-999, perf.V_Liq_("", 210))
        Assert.InRange(CDbl(New clsRefrigProps().Cnvrt(1, "M3StoCFTH")), 126000, 128000)
    End Sub

    <Fact>
    Public Sub J2_MetricUnits_GiveTheImperialValuesConverted()
        Dim perf As clsPerfdll = Loaded("R22")
        Dim psia As Double = perf.P_Dew_("", 40)
        Dim hl As Double = perf.Enthalpy_L_("", 40)
        ' Once MetricUnits is on, inputs and results use °C, bar and kJ/kg. For example, 40 °F
        ' becomes (40 − 32) / 1.8 = 4.444 °C, psia × 0.0689476 gives bar, and Btu/lb × 2.326 gives
        ' kJ/kg.
        perf.MetricUnits = True
        Assert.Equal(psia * 0.0689476, perf.P_Dew_("", 40 / 1.8 - 32 / 1.8), 4)
        Assert.Equal(hl * 2.326, perf.Enthalpy_L_("", (40 - 32) / 1.8), 3)
        Assert.Equal((40 - 32) / 1.8, perf.T_Dew_("", psia * 0.0689476), 3)
    End Sub

    <Fact>
    Public Sub J3_SuperheatedVapour_FromTemperatureAndPressure()
        Dim perf As clsPerfdll = Loaded("R22")
        ' At 83 psia R22 saturates near 40 °F, so 60 °F is about 20 degrees of superheat and h
        ' must exceed the saturated vapour enthalpy by 2 to 6.
        Dim h As Double = perf.Enthalpy_V_("", 60, 83)
        Near(111.9, h, 0.1)
        Assert.InRange(h - perf.E_P_Dew(83), 2, 6)
        ' E_tp and Enthalpy_SystemReport take the same state with the arguments in a different
        ' order and must match Enthalpy_V_.
        Assert.Equal(h, perf.E_tp(60, 83, ""), 6)
        Assert.Equal(h, perf.Enthalpy_SystemReport("", 60, 83), 6)
        Near(0.69, perf.Vapor_Vol_("", 60, 83), 0.05)
        Assert.Equal(perf.Vapor_Vol_("", 60, 83), perf.SuperHeatVolume(60, 83), 6)
        Near(0.2272, perf.Entropy_V_("", 60, 83), 0.05)
        Assert.Equal(perf.Entropy_V_("", 60, 83), perf.S_tp(60, 83, ""), 6)
    End Sub

    <Fact>
    Public Sub J4_StatesFromPressureWithEnthalpyOrEntropy()
        Dim perf As clsPerfdll = Loaded("R22")
        Dim hl As Double = perf.E_P_Bubble(83), hv As Double = perf.E_P_Dew(83)
        Near(21.2, hl, 0.1)
        Near(108.1, hv, 0.1)
        ' An enthalpy of 60 lies between hl ≈ 21.2 and hv ≈ 108.1, so the state is two-phase. For
        ' pure R22 its temperature is then the dew temperature.
        Assert.Equal(perf.T_Dew_("", 83), perf.T_pe(83, 60, ""), 3)
        ' Quality is expected to be the lever rule: (60 − 21.2) / (108.1 − 21.2) ≈ 0.446.
        Assert.Equal((60 - hl) / (hv - hl), perf.Quality(83, 60, ""), 3)
        Dim s As Double = perf.Entropy_V_("", 60, 83)
        Assert.Equal(60, perf.T_ps_("", 83, s), 1)
        Assert.Equal(perf.E_tp(60, 83, ""), perf.E_ps(83, s, ""), 1)
        ' An enthalpy of 115 is above hv, so this is the specific heat of superheated vapour.
        Near(0.16, perf.SpecificHeat_pe(83, 115, ""), 0.15)
        ' A pressure of 0 makes every one of these four lookups return -999.
        Assert.Equal({-999, -999, -999, -999}, {perf.T_pe(0, 60, ""), perf.SpecificHeat_pe(0, 60, ""), perf.T_ps_("", 0, s), perf.E_ps(0, s, "")})
        Dim e, entropy, density As Double
        ' With selector 2 the ByRef outputs must be the saturated vapour enthalpy at 83 psia and a
        ' density near 1.53.
        perf.ThermalQty("", 83, 2, e, entropy, density)
        Assert.Equal(hv, e, 6)
        Near(1.53, density, 0.05)
    End Sub

    <Fact>
    Public Sub J4_MetricUnits_TemperatureAndSpecificHeatFromPressureAndEnthalpy()
        Dim perf As clsPerfdll = Loaded("R22")
        Dim tF As Double = perf.T_pe(83, 115, "")
        Dim cp As Double = perf.SpecificHeat_pe(83, 115, "")
        perf.MetricUnits = True
        Dim bar As Double = 83 * 0.0689476
        ' In metric mode the same state, given in bar and kJ/kg, must give the imperial
        ' temperature converted to °C, and the specific heat scaled by 408.374.
        Assert.Equal((tF - 32) / 1.8, perf.T_pe(bar, 115 * 2.326, ""), 2)
        Assert.Equal(cp * 408.374, perf.SpecificHeat_pe(bar, 115 * 2.326, ""), 2)
    End Sub

    <Fact>
    Public Sub J5_LiquidTemperatureAndSubcooling_FromTheBubblePoint()
        Dim perf As clsPerfdll = Loaded("407C")
        Dim bubble As Double = perf.T_Bubble_("", perf.P_Dew_("", 100))
        Assert.InRange(bubble, 85, 95)
        ' LiquidTemp works from the bubble point at the 100 °F condensing dew point, takes off 10
        ' degrees of subcooling and returns the result formatted to one decimal. That call also
        ' fills BPT, so BPT is read only after it.
        Assert.Equal(Format(bubble - 10, "0.0"), perf.LiquidTemp(100, 20, 10, "407C"))
        Assert.Equal(bubble, perf.BPT, 6)
        ' SubCooling runs the other way: with a liquid temperature of 85 it returns the bubble
        ' point minus 85.
        Assert.Equal(Format(bubble - 85, "0.0"), perf.SubCooling(100, 20, 85, "407C"))
    End Sub

    <Fact>
    Public Sub J6_MidPointAndDewPoint_ConvertBackAndForth()
        Dim perf As clsPerfdll = Loaded("407C")
        ' The result is split on "|" into evaporating (index 0) and condensing (index 1)
        ' midpoints. The condensing midpoint is the mean of the dew point of 100 and the bubble
        ' point, rounded to one decimal.
        Dim mid() As String = perf.CalcMidPtCondEvapTemp(100, 20, 10, "407C", False).Split("|"c)
        Dim bubble As Double = perf.T_Bubble_("", perf.P_Dew_("", 100))
        Assert.Equal(Math.Round((100 + bubble) / 2, 1), CDbl(mid(1)), 6)
        Assert.InRange(CDbl(mid(0)), 14, 19)
        ' Going back from the midpoints must recover dew points of 20 and 100 to the nearest whole
        ' degree, and CalcEvapDewTemp must recover the evaporating dew point alone.
        Dim dew() As String = perf.CalcDewPtCondEvapTemp(CDbl(mid(1)), CDbl(mid(0)), 10, False).Split("|"c)
        Assert.Equal(20, CDbl(dew(0)), 0)
        Assert.Equal(100, CDbl(dew(1)), 0)
        Assert.Equal(20, CDbl(perf.CalcEvapDewTemp("407C", 100, 10, CDbl(mid(0)))), 0)
    End Sub

End Class
