Imports Xunit

''' <summary>
''' Jobs J20 to J22: template and voltage labels, amp factors and the operating envelope.
''' </summary>
Public Class TemplateTests

    ''' <summary>
    ''' Each "|" record has four ";" fields: a point number, two coordinates and a 0 or 1 flag.
    ''' Points 1 and 6, flagged 0, lie at 80. The points flagged 1 rise from 110 to 150.
    ''' </summary>
    Private Const Envelope As String = "|1;-10;80;0|2;-10;110;1|3;0;130;1|4;10;140;1|5;30;145;1|6;55;80;0|7;55;150;1|"

    <Fact>
    Public Sub J20_SelectTemplate_Discus410A_GivesTemplateAndVoltageLabel()
        Dim perf As New clsPerfdll()
        ' The pipe-delimited result carries the template name, refrigerant label, compressor
        ' family, two further fields and the voltage label twice with its code.
        Assert.Equal("|MD_410A_Discus_3P|HFC-410A|DISCUS® COMPRESSOR|Null|1|460-3-60             -TFD|TFD|460-3-60             -TFD|",
                     perf.SelectTemplate("MD", "D", "410A", "3PA3R10ME-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", ""))
        ' Given a template name as the last argument, SelectTemplateFromDB keeps that template but
        ' reports the 448A refrigerant label. An argument of "0" gives four zero fields.
        Assert.Equal("|MD_410A|HFO-448A|DISCUS® COMPRESSOR|Null|1|460-3-60             -TFD|TFD|460-3-60             -TFD|",
                     perf.SelectTemplateFromDB("MD", "D", "448A", "3PA3R10ME-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", "MD_410A"))
        Assert.Equal("|0|0|0|0|", perf.SelectTemplateFromDB("MD", "D", "410A", "3PA3R10ME-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", "0"))
        Assert.Equal("HCFC", perf.SelectRefType("22"))
        Assert.StartsWith("|HT_404A_Scroll|HFC-404A|", perf.SelectTemplate("HT", "Z", "404A", "ZB15KCE-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", ""))
        Assert.StartsWith("|LT_290_Scroll|HC-290|", perf.SelectTemplate("LT", "Z", "290", "ZB38KCU-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", ""))
        Assert.StartsWith("|HR_134a_Scroll|HFC-134A|", perf.SelectTemplate("HR", "Z", "134A", "ZH12KCE-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", ""))
        Assert.StartsWith("|AC_134a_SpecterScroll|HFC-134A|", perf.SelectTemplate("AC", "Z", "134A", "ZZ12KCE-TFD", "No", "No", "No", "No", "TFD", 3, 460, "60", "TFD", ""))
    End Sub

    <Fact>
    Public Sub J21_VoltageLabelAndAmpFactor()
        Dim perf As New clsPerfdll()
        ' The voltage label pads the voltage part to a fixed width before the "-TFD" code.
        Assert.Equal("460-3-60             -TFD", perf.DetermineVoltageValue("TFD", "60", "3", "D"))
        ' For code TFD the amp factor is the voltage over 460, so 460 gives 1 and 230 gives 0.5.
        Assert.Equal(1, perf.DetermineAmpFactor(460, 60, "TFD", 3, "D"), 6)
        Assert.Equal(0.5, perf.DetermineAmpFactor(230, 60, "TFD", 3, "D"), 6)
    End Sub

    <Fact>
    Public Sub J21_AmpFactor_KCodeDividesByItsReferenceVoltage()
        Dim perf As New clsPerfdll()
        ' When the code string carries a reference voltage, the factor is taken against it: 414 /
        ' 460 = 0.9, and 230 against 208/230 gives 1. With 999 the expected factor is 1, not 414 /
        ' 999.
        Assert.Equal(0.9, perf.DetermineAmpFactor(414, 60, "TWK    460-3-60", 3, "D"), 6)
        Assert.Equal(1, perf.DetermineAmpFactor(230, 60, "TWK    208/230-3-60", 3, "D"), 6)
        Assert.Equal(1, perf.DetermineAmpFactor(414, 60, "TWK    999-3-60", 3, "D"), 6)
    End Sub

    <Fact>
    Public Sub J22_OutsideEnvelope_AgainstBothCurves()
        Dim perf As New clsPerfdll()
        ' The expected results fit straight-line interpolation. At −5 the flag-1 points (−10, 110)
        ' and (0, 130) give 120, so 118 is inside and 122 is outside. A value of 75 is below the
        ' flag-0 line at 80, and 60 is beyond the last coordinate of 55.
        Assert.Equal(0, perf.outsideEnv(-5, 118, 0, Envelope))
        Assert.Equal(1, perf.outsideEnv(-5, 122, 0, Envelope))
        Assert.Equal(1, perf.outsideEnv(20, 75, 0, Envelope))
        Assert.Equal(1, perf.outsideEnv(60, 100, 0, Envelope))
    End Sub

End Class
