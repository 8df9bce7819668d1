Imports Xunit

''' <summary>
''' Jobs J7 to J19: performance points, rating tables and the calculations behind them, on R22
''' with the coefficient and envelope formats of the jobs list. Expected values are worked out
''' from the property wrappers and the coefficients: capacity at 20 °F / 120 °F is 24480 Btu/h,
''' power 5880 W, current 11 A and mass flow 400 lb/h.
''' </summary>
Public Class PerformanceTests

    ''' <summary>
    ''' Ten capacity coefficients in the order 1, te, tc, te², te·tc, tc², te³, te²·tc, te·tc², tc³,
    ''' as in the J16 fit; at 20/120 they give 30000 + 8000 − 18000 + 2000 − 4800 + 7200 + 80 =
    ''' 24480 Btu/h.
    ''' </summary>
    Private Const Cap As String = "|30000|400|-150|5|-2|0.5|0.01|0|0|0|"
    ''' <summary>
    ''' Same order: 1500 − 200 + 3600 + 20 + 240 + 720 = 5880 W at 20/120.
    ''' </summary>
    Private Const Pwr As String = "|1500|-10|30|0.05|0.1|0.05|0|0|0|0|"
    ''' <summary>
    ''' Only the tc term is non-zero, so the current is 5 + 0.05·120 = 11 A.
    ''' </summary>
    Private Const Amp As String = "|5|0|0.05|0|0|0|0|0|0|0|"
    ''' <summary>
    ''' 400 + 6·20 − 120 = 400 lb/h at 20/120.
    ''' </summary>
    Private Const Flow As String = "|400|6|-1|0|0|0|0|0|0|0|"
    ''' <summary>
    ''' Four te;tc corner points with a trailing flag; the tests rely on 20/120 falling inside and
    ''' 20/150 outside.
    ''' </summary>
    Private Const Env As String = "|1;-40;70;0|2;50;80;0|3;-40;110;1|4;50;140;1|"
    ''' <summary>
    ''' The same corners in °C: 70, 80, 110 and 140 °F become 21.1, 26.7, 43.3 and 60, and 50 °F
    ''' becomes 10.
    ''' </summary>
    Private Const MetricEnv As String = "|1;-40;21.1;0|2;10;26.7;0|3;-40;43.3;1|4;10;60;1|"
    Private Const Sit As String = "|40|0|0|0|0|0|0|0|0|0|"

    ''' <summary>
    ''' Runs PerfVals with the rating inputs fixed. The result starts with "|", so field 0 is empty,
    ''' 1 is the status, 2 capacity, 3 power, 4 current, 5 mass flow, 8 and 9 suction and discharge
    ''' pressure, and 10 the restriction label.
    ''' </summary>
    Private Shared Function Point(ByVal perf As clsPerfdll, ByVal te As Double, ByVal tc As Double, ByVal rg As Double, ByVal sc As Double,
                                  Optional ByVal cc As String = Cap, Optional ByVal restrict As String = "|", Optional ByVal metric As Boolean = False,
                                  Optional ByVal refr As String = "22") As String()
        ' Metric points take the °C envelope to match their °C temperatures.
        Dim envelope As String = If(metric, MetricEnv, Env)
        Return perf.PerfVals(te, tc, refr, rg, sc, "RG", False, "", "TFD", 60, 15, 65, 20, "N", cc, Pwr, Amp, Flow, 460, 3, "D", 0, envelope, restrict,
                             "Restricted", metric, 20, "watts", "g/s").Split("|"c)
    End Function

    ''' <summary>Capacity at a new return gas and subcooling from the rating at 65 °F and 15 °F.</summary>
    Private Shared Function Corrected(ByVal perf As clsPerfdll, ByVal rated As Double, ByVal rg As Double, ByVal sc As Double) As Double
        ' ps is the suction pressure, the dew pressure at the 20 °F evaporating temperature.
        Dim ps As Double = perf.P_Dew_("", 20)
        ' Mass flow at the rating is capacity over the enthalpy rise from 65 °F return gas to
        ' liquid at 120 − 15 = 105 °F. The specific-volume ratio rescales it to the new return
        ' gas, since the same volume of warmer gas carries less mass.
        Dim flow As Double = rated / (perf.E_tp(65, ps, "") - perf.Enthalpy_L_("", 105)) * perf.Vapor_Vol_("", 65, ps) / perf.Vapor_Vol_("", rg, ps)
        ' Capacity at the new point uses liquid at 120 − sc, so sc = 5 gives 115 °F.
        Return flow * (perf.E_tp(rg, ps, "") - perf.Enthalpy_L_("", 120 - sc))
    End Function

    ''' <summary>Both points are outside the envelope, and the metric pressures are the imperial ones in bar.</summary>
    Private Shared Sub SamePressuresOutside(ByVal imperial() As String, ByVal metric() As String)
        ' Status 2 marks a point outside the envelope in both unit systems.
        Assert.Equal({"2", "2"}, {imperial(1), metric(1)})
        ' Imperial pressures are gauge psi, so 14.7 is added before converting to bar; precision 0
        ' compares the values rounded to whole numbers.
        Assert.Equal((CDbl(imperial(8)) + 14.7) * 0.0689474, CDbl(metric(8)), 0)
        Assert.Equal((CDbl(imperial(9)) + 14.7) * 0.0689474, CDbl(metric(9)), 0)
    End Sub

    ''' <summary>
    ''' The expected discharge temperature compresses 65 °F return gas to the 120 °F dew pressure
    ''' and adds 3000 W over 600 lb/h, 3000 / 600 · 3.412 ≈ 17.06 Btu/lb. It then subtracts a loss
    ''' term built from (t2 − 95 ambient), 600^−0.8 ≈ 0.006 and the cp returned by T_pe.
    ''' </summary>
    <Fact>
    Public Sub J7_DischargeTemp_FromTheCompressedState()
        Dim perf As clsPerfdll = Loaded("22")
        Dim cp As Double
        Dim t2 As Double = perf.T_pe(perf.P_Dew_("", 120), perf.E_tp(65, perf.P_Dew_("", 20), "") + 3000 / 600 * 3.412, "", cp)
        Dim expected As Double = t2 - (2.6564 * (t2 - 95) * 600 ^ -0.8 / cp + 1.428)
        Dim result As String = perf.CalcDischargeTemp("22", 20, 120, 65, 15, 600, 30000, 3000, "Z", "95", "", "ZR")
        Assert.InRange(CDbl(result), expected - 1, expected + 1)
        Assert.InRange(CDbl(result), 150, 250)
        ' Changing the model string from ZR to CS10K6E must leave the result unchanged.
        Assert.Equal(result, perf.CalcDischargeTemp("22", 20, 120, 65, 15, 600, 30000, 3000, "Z", "95", "", "CS10K6E"))
    End Sub

    ''' <summary>
    ''' At 45 °F return gas and 5 °F subcooling, the capacity must match the 24480 Btu/h rating
    ''' carried through Corrected.
    ''' </summary>
    <Fact>
    Public Sub J8_PerfVals_CorrectsTheRatingToReturnGasAndSubcooling()
        Dim perf As clsPerfdll = Loaded("22")
        Dim r() As String = Point(perf, 20, 120, 45, 5)
        Dim capacity As Double = Corrected(perf, 24480, 45, 5)
        Assert.Equal("1", r(1))
        Assert.InRange(CDbl(r(2)), capacity - 100, capacity + 100)
        ' The coefficients give 5880 W, and the power field reads 5900.
        Assert.Equal({"5900", "11"}, {r(3), r(4)})
        ' Pressures are reported as gauge, the dew pressure minus 14.7, rounded to whole psi.
        Assert.Equal(Math.Round(perf.P_Dew_("", 20) - 14.7), CDbl(r(8)))
        Assert.Equal(Math.Round(perf.P_Dew_("", 120) - 14.7), CDbl(r(9)))
    End Sub

    <Fact>
    Public Sub J8_PerfVals_StatusForEnvelopeSuperheatRestrictionAndBadCoefficients()
        Dim perf As clsPerfdll = Loaded("22")
        ' At 150 °F condensing the point is outside: status 2 with capacity 0, while the discharge
        ' pressure is still filled.
        Dim outside() As String = Point(perf, 20, 150, 65, 15)
        Assert.Equal({"2", "0"}, {outside(1), outside(2)})
        Assert.Equal(Math.Round(perf.P_Dew_("", 150) - 14.7), CDbl(outside(9)))
        ' Return gas at 22 °F over a 20 °F evaporator is 2 °F of superheat, which yields status 4.
        Assert.Equal("4", Point(perf, 20, 120, 22, 15)(1))
        ' The restriction area spans te 10 to 30 and tc 100 to 125, so 20/120 lies in it; the
        ' status becomes 3, with the label in field 10.
        Dim restricted() As String = Point(perf, 20, 120, 65, 15, restrict:="|1;10;100;0|2;30;100;0|3;10;125;1|4;30;125;1|")
        Assert.Equal({"3", "Restricted"}, {restricted(1), restricted(10)})
        ' The coefficient "4x0" is not a number, and the whole output shrinks to "|0|".
        Assert.Equal("|0|", String.Join("|", Point(perf, 20, 120, 65, 15, cc:="|30000|4x0|")))
        ' With ForceCalculate set, the outside point comes back with status 1.
        perf.ForceCalculate = True
        Assert.Equal("1", Point(perf, 20, 150, 65, 15)(1))
    End Sub

    <Fact>
    Public Sub J8_PerfVals_MetricGivesTheImperialPointInWattsAndGramsPerSecond()
        Dim perf As clsPerfdll = Loaded("22")
        Dim imperial() As String = Point(perf, 20, 120, 65, 15)
        ' Temperatures convert with (t − 32)/1.8, but temperature differences such as the 15 °F
        ' subcooling are only divided by 1.8.
        Dim metric() As String = Point(perf, (20 - 32) / 1.8, (120 - 32) / 1.8, (65 - 32) / 1.8, 15 / 1.8, metric:=True)
        Assert.Equal("1", metric(1))
        ' 1 Btu/h is 0.29307 W; the 1% band allows for rounding in both results.
        Assert.InRange(CDbl(metric(2)), 0.99 * CDbl(imperial(2)) * 0.29307, 1.01 * CDbl(imperial(2)) * 0.29307)
        ' 1 lb/h is about 0.126 g/s.
        Assert.InRange(CDbl(metric(5)), 0.99 * CDbl(imperial(5)) * 0.126, 1.01 * CDbl(imperial(5)) * 0.126)
        ' Metric pressure is absolute bar, psia times 0.0689474, with no atmospheric offset.
        Assert.Equal(Math.Round(perf.P_Dew_("", 120) * 0.0689474), CDbl(metric(9)))
        ' A blend repeats the outside-envelope check, and refr is passed so PerfVals uses the same
        ' fluid.
        perf.SetRefrigerant("407C")
        Dim outside() As String = Point(perf, 20, 150, 65, 15, refr:="407C")
        Dim metricOutside() As String = Point(perf, (20 - 32) / 1.8, (150 - 32) / 1.8, (65 - 32) / 1.8, 15 / 1.8, metric:=True, refr:="407C")
        SamePressuresOutside(outside, metricOutside)
    End Sub

    <Fact>
    Public Sub J9_PerfValsNoEnvelope_CalculatesOutsideTheEnvelope()
        Dim perf As clsPerfdll = Loaded("22")
        ' The same 20/150 point that PerfVals rejects is calculated here.
        Dim r() As String = perf.PerfVals_NoEnvelope(20, 150, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, 460, 3, "D", 0, Env, "|", "", False, 20).Split("|"c)
        Assert.Equal("1", r(1))
        ' At rating return gas and subcooling, the capacity is the bare polynomial: 30000 + 8000 −
        ' 22500 + 2000 − 6000 + 11250 + 80 = 22830 Btu/h.
        Dim rated As Double = 30000 + 400 * 20 - 150 * 150 + 5 * 400 - 2 * 3000 + 0.5 * 22500 + 0.01 * 8000
        Assert.InRange(CDbl(r(2)), rated - 100, rated + 100)
    End Sub

    <Fact>
    Public Sub J10_PerfValsG_WorksBackToTheLiquidTemperatureAndSubcoolsFromIt()
        Dim perf As clsPerfdll = Loaded("22")
        Dim ps As Double = perf.P_Dew_("", 20)
        ' A constant flow coefficient equal to the rated capacity over the rating enthalpy rise
        ' makes the flow reproduce 24480 Btu/h at the rating.
        Dim flow As Double = 24480 / (perf.E_tp(65, ps, "") - perf.Enthalpy_L_("", 105))
        Dim r() As String = perf.PerfValsG(20, 120, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, "|" & flow & "|0|0|0|0|0|0|0|0|0|", 460, 3, "D", 0, Env, "|", "", False, 20).Split("|"c)
        Assert.Equal("1", r(1))
        ' Field 7 is the liquid temperature: the 105 °F rating liquid less the 15 °F subcooling,
        ' 90 °F.
        Assert.InRange(CDbl(r(7)), 105 - 15 - 0.2, 105 - 15 + 0.2)
        ' Capacity then uses the liquid enthalpy at that 90 °F.
        Dim capacity As Double = flow * (perf.E_tp(65, ps, "") - perf.Enthalpy_L_("", 90))
        Assert.InRange(CDbl(r(2)), capacity - 100, capacity + 100)
        perf.SetRefrigerant("407C")
        Dim outside() As String = perf.PerfValsG(20, 150, "407C", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, 460, 3, "D", 0, Env, "|", "", False, 20).Split("|"c)
        ' Metric run of the same outside point, with the °C envelope and watts and g/s units.
        Dim metric() As String = perf.PerfValsG((20 - 32) / 1.8, (150 - 32) / 1.8, "407C", (65 - 32) / 1.8, 15 / 1.8, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, 460, 3, "D", 0, MetricEnv, "|", "", True, 20, "watts", "g/s").Split("|"c)
        SamePressuresOutside(outside, metric)
    End Sub

    <Fact>
    Public Sub J11_VaporInjection_CapacityFromFlowAndEnthalpies()
        Dim perf As clsPerfdll = Loaded("22")
        Dim ps As Double = perf.P_Dew_("", 20)
        ' The expected liquid is 10 °F below the 105 °F rating liquid, at 95 °F; the Flow
        ' coefficients give 400 lb/h at 20/120.
        Dim capacity As Double = 400 * (perf.E_tp(65, ps, "") - perf.Enthalpy_L_("", 120 - 15 - 10))
        Dim vapor() As String = perf.PerfVals_Vapor(20, 120, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, Env, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)
        Dim vapor1() As String = perf.PerfVals_Vapor1(20, 120, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, Env, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)
        Assert.Equal({"1", "1"}, {vapor(1), vapor1(1)})
        Assert.InRange(CDbl(vapor(2)), capacity - 500, capacity + 500)
        ' Both injection variants must give the identical capacity string.
        Assert.Equal(vapor(2), vapor1(2))
    End Sub

    <Fact>
    Public Sub J11_VaporInjection_FileSuperheatRestrictionAndFailedPressure()
        Dim perf As clsPerfdll = Loaded("22")
        Dim rg() As String = perf.PerfVals_Vapor(20, 120, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, Env, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)
        ' The call with zero return gas and subcooling, "Y" flags and 45 must agree with the RG
        ' call above.
        Dim file() As String = perf.PerfVals_Vapor(20, 120, "22", 0, 0, "Y", False, "", "TFD", 60, 15, 0, 45, "Y", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, Env, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)
        Assert.Equal(rg(2), file(2))
        Dim rg1() As String = perf.PerfVals_Vapor1(20, 120, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, Env, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)
        Dim file1() As String = perf.PerfVals_Vapor1(20, 120, "22", 0, 0, "Y", False, "", "TFD", 60, 15, 0, 45, "Y", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, Env, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)
        Assert.Equal(rg1(2), file1(2))
        ' A metric point checked against the °F restriction list still lands in the restricted
        ' area, status 3.
        Dim restricted() As String = perf.PerfVals_Vapor((20 - 32) / 1.8, (120 - 32) / 1.8, "22", (65 - 32) / 1.8, 15 / 1.8, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, MetricEnv,
                                                         "|1;10;100;0|2;30;100;0|3;10;125;1|4;30;125;1|", 10 / 1.8, 10 / 1.8, 10 / 1.8, "Const SC", True, "", True, 20 / 1.8, "watts", "g/s").Split("|"c)
        Assert.Equal("3", restricted(1))
        ' Raising the upper edge to 250 °F puts 20/210 inside the envelope, so any failure comes
        ' from the calculation.
        Dim wide As String = "|1;-40;70;0|2;50;80;0|3;-40;250;1|4;50;250;1|"
        ' 210 °F is above the critical temperature of R22, so no condensing dew pressure exists;
        ' PerfVals_Vapor reports status 0 and PerfVals_Vapor1 returns only "|0|".
        Assert.Equal("0", perf.PerfVals_Vapor(20, 210, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, wide, "|", 10, 10, 10, "Const SC", True, "", False, 20).Split("|"c)(1))
        Assert.Equal("|0|", perf.PerfVals_Vapor1(20, 210, "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, Sit, 460, 3, "D", 0, wide, "|", 10, 10, 10, "Const SC", True, "", False, 20))
    End Sub

    <Fact>
    Public Sub J12_CO2_SubcriticalAndTranscritical()
        Dim perf As clsPerfdll = Loaded("744")
        Dim ps As Double = perf.P_Dew_("", 20)
        ' The expected capacity treats the flow as 500 + 8·te − 0.1·pc, which at te 20 is 660 −
        ' 0.1·pc.
        Dim flowCoeff As String = "|500|8|-0.1|0|0|0|0|0|0|0|"
        Dim envelope As String = "|1;-40;0;0|2;50;10;0|3;-40;140;1|4;50;150;1|"
        Dim r() As String = perf.PerfVals_CO2("460", 60, "TFD", 3, "D", 40, 20, "N", 20, 70, 20, 40, 5, "|3000|-20|5|0|0|0|0|0|0|0|", Amp, flowCoeff, 20, envelope, "|", False, 0, False, "", "").Split("|"c)
        Dim pc As Double = perf.P_Dew_("", 70)
        ' Subcritical case: the liquid leaves at 70 − 5 = 65 °F, and the suction state is 40 °F
        ' gas at the 20 °F dew pressure.
        Dim capacity As Double = (500 + 160 - 0.1 * pc) * (perf.E_tp(40, ps, "") - perf.Enthalpy_L_("", 65))
        Assert.Equal("1", r(1))
        Assert.InRange(CDbl(r(2)), capacity - 200, capacity + 200)
        ' Field 9 carries the condensing pressure, compared to one decimal.
        Assert.Equal(Math.Round(pc, 1), CDbl(r(9)), 1)
        ' With the transcritical flag, the 1305 discharge pressure is taken as given rather than
        ' from saturation.
        Dim t() As String = perf.PerfVals_CO2("460", 60, "TFD", 3, "D", 40, 20, "N", 20, 100, 20, 40, 5, "|3000|-20|5|0|0|0|0|0|0|0|", Amp, flowCoeff, 20, envelope, "|", True, 1305, False, "", "").Split("|"c)
        ' Flow becomes 500 + 160 − 130.5 = 529.5, and the gas-cooler exit enthalpy is taken at 100
        ' °F and 1305.
        capacity = (500 + 160 - 130.5) * (perf.E_tp(40, ps, "") - perf.Enthalpy_V_("", 100, 1305))
        Assert.InRange(CDbl(t(2)), capacity - 200, capacity + 200)
        Assert.Equal("1305", t(9))
    End Sub

    <Fact>
    Public Sub J13_RatingTable_FirstHalfHasTheHeaderAndTheLastFiveCondensingRows()
        Dim perf As clsPerfdll = Loaded("22")
        ' Two evaporating by seven condensing temperatures with option "F"; entries starting
        ' "-500;" are header entries, seven in all.
        Dim table() As String = perf.RatingTable("|20|40|", "|80|90|100|110|120|125|130|", "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, 460, 3, "D", 0, Env, "|", "", "F", False, "", "", "", "", 0, 0, 0, "", False, "").Trim("|"c).Split("|"c)
        Assert.Equal(7, table.Count(Function(entry) entry.StartsWith("-500;")))
        Dim rows = table.Where(Function(entry) Not entry.StartsWith("-500;")).Select(Function(entry) entry.Split(";"c)).ToList()
        Assert.Equal(10, rows.Count)
        ' Rows carry only the five highest condensing temperatures, in descending order.
        Assert.Equal({"130", "125", "120", "110", "100"}, rows.Select(Function(row) row(1)).Distinct().ToArray())
        Dim row20_120 As String() = rows.Single(Function(row) row(0) = "20" And row(1) = "120")
        Dim point20_120() As String = Point(perf, 20, 120, 65, 15)
        ' Fields 2 to 7 of a row match the single-point result.
        Assert.Equal(point20_120.Skip(2).Take(6).ToArray(), row20_120.Skip(2).Take(6).ToArray())
        ' Field 10 holds the gauge discharge pressure in parentheses.
        Assert.Equal("(" & Math.Round(perf.P_Dew_("", 120) - 14.7) & ")", row20_120(10))
    End Sub

    <Fact>
    Public Sub J13_RatingTable_CO2BetweenThePressureBandsTakesTheCallersDischargePressure()
        Dim perf As clsPerfdll = Loaded("744")
        Dim table As String = perf.RatingTable("|20|", "|90|", "744", 20, 5, "SH", False, "", "TFD", 60, 5, 40, 20, "N", "", "|3000|-20|5|0|0|0|0|0|0|0|", Amp, "|500|8|-0.1|0|0|0|0|0|0|0|", 460, 3, "D", 0,
                                               "|1;-40;0;0|2;50;10;0|3;-40;140;1|4;50;150;1|", "|", "", "S", False, "", "", "", "", 0, 0, 0, "", False, "TC_744_Discus", 0, "", True, 1200)
        ' The header shows the caller's 1200 as gauge, 1200 − 14.7 ≈ 1185, while the rows keep
        ' 1200.
        Assert.StartsWith("|-500;90;C ;P ;A ;M ;E ;% ;False; ;(1185)|20;90;", table)
        Assert.EndsWith(";(1200)|", table)
        Dim metric As String = perf.RatingTable("|-6.7|", "|32|", "744", 20 / 1.8, 5 / 1.8, "SH", False, "", "TFD", 60, 5, 40, 20, "N", "", "|3000|-20|5|0|0|0|0|0|0|0|", Amp, "|500|8|-0.1|0|0|0|0|0|0|0|", 460, 3, "D", 0,
                                                "|1;-40;-17.8;0|2;10;-12.2;0|3;-40;60;1|4;10;65.6;1|", "|", "", "S", True, "watts", "g/s", "", "", 0, 0, 0, "", False, "TC_744_Discus", 0, "", True, 1200)
        ' In metric, the header gives 1200 · 0.0689474 ≈ 82.7 bar.
        Assert.StartsWith("|-500;32;C ;P ;A ;M ;E ;% ;False; ;(82.7)|", metric)
    End Sub

    <Fact>
    Public Sub J8_IncludeDLT_RatingRowsShowTheDischargeTemperature()
        Dim perf As clsPerfdll = Loaded("22")
        ' IncludeDLT, together with an ambient and a model, adds a discharge-temperature column.
        perf.IncludeDLT = True
        perf.AmbientTemp = "95"
        perf.Model = "3PA3R10ME-TFD"
        Dim row() As String = perf.RatingTable("|20|", "|120|", "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, 460, 3, "D", 0, Env, "|", "", "S", False, "", "", "", "", 0, 0, 0, "", False, "").Split("|"c).Single(Function(entry) entry.StartsWith("20;")).Split(";"c)
        ' The eighth field of the header turns to "D" for that column.
        Assert.Equal("D", perf.RatingTable("|20|", "|120|", "22", 65, 15, "RG", False, "", "TFD", 60, 15, 65, 20, "N", Cap, Pwr, Amp, Flow, 460, 3, "D", 0, Env, "|", "", "S", False, "", "", "", "", 0, 0, 0, "", False, "").Split(";"c)(7))
        ' The row's field 7 must equal CalcDischargeTemp fed with the row's own mass flow,
        ' capacity and power.
        Assert.Equal(CDbl(perf.CalcDischargeTemp("22", 20, 120, 65, 15, CDbl(row(5)), CDbl(row(2)), CDbl(row(3)), "D", "95", "", "3PA3R10ME-TFD")), CDbl(row(7)))
    End Sub

    <Fact>
    Public Sub J14_TableHeaders_LabelTheRatingConditions()
        Dim perf As New clsPerfdll()
        Dim h() As String = perf.TableHeaders("3PA3R10ME-TFD", "22", "RG", "MD", "", "N", "TFD", "460-3-60", "PP1", 15, 15, 65, 65, 20, False, 95, False, "", "", "", "No", 0, "No", "H4", "HCFC-22", 5, 60, 3, "D", 230).Split("|"c)
        ' Header fields 1 to 5 give the model, return gas, subcooling, ambient, and the PP1 code
        ' joined to the motor code.
        Assert.Equal({"3PA3R10ME-TFD", "65 °F Return Gas", "15 °F Subcooling", "95 °F Ambient Air Over", "PP1-TFD"}, h.Skip(1).Take(5).ToArray())
        Assert.Equal("TFD    460-3-60", h(12))
        Assert.EndsWith("Current @ 460 V", h(13))
    End Sub

    <Fact>
    Public Sub J15_CustomCapacity_ByTheThreeForms()
        Dim perf As clsPerfdll = Loaded("22")
        Dim cc() As Double = {30000, 400, -150, 5, -2, 0.5, 0.01, 0, 0, 0}
        Dim ww() As Double = {1500, -10, 30, 0.05, 0.1, 0.05, 0, 0, 0, 0}
        ' Expected capacity at 45 °F return gas and 5 °F subcooling, rounded to whole Btu/h.
        Dim capacity As Double = Math.Round(Corrected(perf, 24480, 45, 5))
        Dim e() As Double = perf.CalcCustCapE("22", 20, 120, 45, 5, 0, 0, "TFD", 60, 15, 65, cc, ww, False, "", "")
        Assert.Equal(capacity, e(4), 0)
        Dim ps As Double = perf.P_Dew_("", 20)
        ' The string and _FE forms take these states directly: return gas at 45 °F, liquid at 120
        ' − 5 = 115 °F, and the return-gas specific volume.
        Dim hRG As Double = perf.E_tp(45, ps, ""), hSC As Double = perf.Enthalpy_L_("", 115), vRG As Double = perf.Vapor_Vol_("", 45, ps)
        Dim s() As String = perf.CalcCustCap("22", 20, 120, 45, 5, 0, 0, "TFD", 60, 15, 65, Cap, Pwr, False, "", "", 20, 0, ps, hRG, hSC, vRG).Split("|"c)
        ' The string form's first field must equal element 1 of the array form.
        Assert.Equal(e(1), CDbl(s(0)))
        Dim fe() As Double = perf.CalcCustCap_FE("22", 20, 120, 45, 5, 0, 0, "TFD", 60, 15, 65, cc, ww, False, "", "", 20, 0, ps, hRG, hSC, vRG, hRG)
        Assert.Equal(capacity, fe(4), 0)
    End Sub

    <Fact>
    Public Sub J16_CalcCoeff_RecoversTheTenCoefficients()
        Dim perf As New clsPerfdll()
        Dim coeff() As Double = {30000, 400, -150, 5, -2, 0.5, 0.01, 0.02, -0.01, 0.001}
        Dim te(16), tc(16), value(16) As Double
        For i As Integer = 1 To 16
            ' (i − 1) Mod 4 steps te through −10, 0, 10, 20, and the integer quotient steps tc
            ' through 80, 100, 120, 140; for i = 6, te is 0 and tc is 100.
            te(i) = 10 * ((i - 1) Mod 4) - 10
            tc(i) = 20 * ((i - 1) \ 4) + 80
            value(i) = coeff(0) + coeff(1) * te(i) + coeff(2) * tc(i) + coeff(3) * te(i) ^ 2 + coeff(4) * te(i) * tc(i) + coeff(5) * tc(i) ^ 2 +
                       coeff(6) * te(i) ^ 3 + coeff(7) * te(i) ^ 2 * tc(i) + coeff(8) * te(i) * tc(i) ^ 2 + coeff(9) * tc(i) ^ 3
        Next
        ' Sixteen points for ten unknowns; the fit is read 1-based, so coefficient k is fit(k +
        ' 1).
        Dim fit() As Double = perf.CalcCoeff(te, tc, value, 16)
        For k As Integer = 0 To 9
            Assert.Equal(coeff(k), fit(k + 1), 3)
        Next
    End Sub

    <Fact>
    Public Sub J17_TheoreticalEER_FromIsentropicCompression()
        Dim perf As clsPerfdll = Loaded("22")
        Dim ps As Double = perf.P_Dew_("", 20), pc As Double = perf.P_Dew_("", 120)
        Dim hs As Double = perf.E_tp(65, ps, "")
        ' Isentropic discharge: the temperature at discharge pressure with the suction entropy,
        ' then the vapor enthalpy there.
        Dim hd As Double = perf.Enthalpy_V_("", perf.T_ps_("", pc, perf.S_tp(65, ps, "")), pc)
        ' The refrigerating effect, converted with 0.29307112, is divided by the isentropic work
        ' hd − hs.
        Dim eer As Double = (hs - perf.Enthalpy_L_("", 105)) / 0.29307112 / (hd - hs)
        Assert.Equal(eer, CDbl(perf.TEER(20, 120, 65, 15, "22")), 1)
        Assert.InRange(eer, 9, 16)
    End Sub

    <Fact>
    Public Sub J18_Rounding_OfRatingValues()
        Dim perf As New clsPerfdll()
        ' Both cases end at three significant figures: 12345 becomes 12300 and 3.456 becomes 3.46.
        Assert.Equal(12300, perf.COPRound(12345, 1))
        Assert.Equal(3.46, perf.COPRound(3.456, 4), 6)
        Dim rating As New clsCalc_Ratingvalues With {.RT0 = 30000, .RT1 = 400, .RT2 = -150, .RT3 = 1.234, .EvapTemp = 20, .CondTemp = 120,
                                                     .RunTest = clsCalc_Ratingvalues.RunTestConstants.Capacity}
        ' The first three terms give 30000 + 8000 − 18000 = 20000, and with RT3 the rounded
        ' capacity is 20500.
        Assert.Equal(20500, rating.FNC_CalulateRatingValue())
        rating.RunTest = clsCalc_Ratingvalues.RunTestConstants.EER
        rating.PW0 = 5000
        ' EER is capacity over PW0, 20500 / 5000 = 4.1.
        Assert.Equal(4.1, rating.FNC_CalulateRatingValue(), 4)
        Assert.Equal(4.1, rating.FNC_RoundRatingValue(), 4)
        ' With Testing set, TestValue stands in for the computed value; rounding method 1 takes
        ' 12345 to 12350 and 12.34 to 12.3.
        Dim fine As New clsCalc_Ratingvalues With {.RoundingMethod = 1, .Testing = True, .TestValue = 12345, .RunTest = clsCalc_Ratingvalues.RunTestConstants.Capacity}
        Assert.Equal(12350, fine.FNC_CalulateRatingValue())
        fine.TestValue = 12.34
        Assert.Equal(12.3, fine.FNC_CalulateRatingValue(), 4)
    End Sub

    <Fact>
    Public Sub J19_FlowCorrection_IsOneAtTheRatingTemperatureAndFollowsTheAmbient()
        Dim perf As New clsPerfdll()
        ' Equal rating and ambient temperatures give a factor of exactly 1.
        Assert.Equal(1, perf.flowcf_("D", "22", 77, 77, 0.8), 6)
        ' 95 − 77 = 18 °F is a 10 K rise; the terms sum to 1 + 0.186 − 0.29384 + 0.117555 ≈
        ' 1.0097, with 0.64 = 0.8².
        Dim expected As Double = 1 + 10 * 0.0186 + 0.8 * 10 * -0.03673 + 0.64 * 10 * 0.018368
        Assert.Equal(expected, perf.flowcf_("D", "22", 77, 95, 0.8), 6)
    End Sub

End Class
