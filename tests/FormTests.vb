Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Job J0: the test window's Button1 runs the sample. The message boxes it shows are read and
''' closed by a timer, which ticks inside their modal loops. Runs under Xvfb where there is no
''' display.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub J0_Button1_ShowsTPeAndQualityOfTheSample()
        Dim shown As New List(Of String)
        Using form As New Form1(), closer As New Timer() With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form).ToList()
                                            shown.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                            box.Close()
                                        Next
                                    End Sub
            form.Show()
            closer.Start()
            CType(form.Controls("Button1"), Button).PerformClick()
        End Using
        Dim perf As New clsPerfdll()
        perf.InitializeRefProps()
        Assert.Equal({CStr(perf.T_pe(63.04107938582891, 41.89495146834604, "", 0)), CStr(perf.Quality(64.2973557, 45.09553, ""))}, shown)
        Assert.InRange(CDbl(shown(1)), 0, 1)
    End Sub

End Class
