Imports Xunit

''' <summary>
''' Jobs J7 to J19: performance points, rating tables and the calculations behind them, on R22
''' with the coefficient and envelope formats of the jobs list.
''' </summary>
Public Class PerformanceTests

    Private Shared Function Loaded(ByVal refr As String) As clsPerfdll
        Dim perf As New clsPerfdll()
        perf.InitializeRefProps()
        perf.SetRefrigerant(refr)
        Return perf
    End Function

    <Fact>
    Public Sub J7_DischargeTemp_FromTheCompressedState()
        Dim perf As clsPerfdll = Loaded("22")
        Dim cp As Double
        Dim t2 As Double = perf.T_pe(perf.P_Dew_("", 120), perf.E_tp(65, perf.P_Dew_("", 20), "") + 3000 / 600 * 3.412, "", cp)
        Dim expected As Double = t2 - (2.6564 * (t2 - 95) * 600 ^ -0.8 / cp + 1.428)
        Dim result As String = perf.CalcDischargeTemp("22", 20, 120, 65, 15, 600, 30000, 3000, "Z", "95", "", "ZR")
        Assert.InRange(CDbl(result), expected - 1, expected + 1)
        Assert.InRange(CDbl(result), 150, 250)
    End Sub

End Class
