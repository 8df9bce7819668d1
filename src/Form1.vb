Partial Public Class Form1
    ''' <summary>
    ''' One instance lives with the form. Button1_Click clears MetricUnits before its imperial
    ''' calls, so each click gives the same results.
    ''' </summary>
    Dim objperf As New clsPerfdll()

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sTemplate As String
        Dim refprop As String = "R407A"
        Dim dblTe, dblMassflow, volF As Double

        sTemplate = objperf.SelectTemplate("MD", "D", "410A", "3PA3R10ME-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", "")
        objperf.InitializeRefProps()
        objperf.MetricUnits = False

        MessageBox.Show(objperf.T_pe(63.04107938582891, 41.89495146834604, refprop, 0))
        MessageBox.Show(objperf.Quality(64.2973557, 45.09553, refprop))
        objperf.ThermalQty(refprop, 266.75, 1, volF, dblMassflow, dblTe)
        objperf.MetricUnits = True
        objperf.ThermalQty(refprop, 11.86, 2, volF, dblMassflow, dblTe)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

    End Sub
End Class
