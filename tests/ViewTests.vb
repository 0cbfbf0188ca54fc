Imports Xunit

Public Class ViewTests
    <Fact>
    Public Sub ThePageHasTheTprBoxesAndCallsBothPageMethods()
        Reset()
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1")
        ' Each of the thirteen series names must appear as the value of an element with class
        ' tprchk, so a missing or renamed series fails here.
        For Each series In {"Temp", "Pulse", "Resp", "SBP", "DBP", "Spo2", "PCO2", "ETCO2", "HCO2", "CVP", "Ph", "FHS", "RBS"}
            Assert.Contains("class=""tprchk"" value=""" & series & """", html)
        Next
        ' The page's script must remove the disabled attribute from the tprchk elements.
        Assert.Contains("$('.tprchk').removeAttr('disabled');", html)
        Assert.Contains("CallPageMethod('TprChart'", html)
        Assert.Contains("CallPageMethod('LoadProgressNotesHistory'", html)
    End Sub
End Class
