Imports Xunit

Public Class TemplateTests

    <Fact>
    Public Sub SelectTemplate_Discus410A_GivesTemplateAndVoltageLabel()
        Dim perf As New clsPerfdll()
        Assert.Equal("|MD_410A_Discus_3P|HFC-410A|DISCUS® COMPRESSOR|Null|1|460-3-60             -TFD|TFD|460-3-60             -TFD|",
                     perf.SelectTemplate("MD", "D", "410A", "3PA3R10ME-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", ""))
    End Sub

End Class
