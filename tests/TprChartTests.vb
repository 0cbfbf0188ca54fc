Imports Xunit

''' <summary>
''' Tests the XML of the TPR chart page method.
''' </summary>
Public Class TprChartTests
    ''' <summary>
    ''' Only the Temp and Pulse series are set to True; count is passed through as "all" or "min".
    ''' </summary>
    Private Shared Function Chart(ipNo As String, count As String) As String
        Return PageMethod("TprChart", "{""paramData"": {""IpNO"": """ & ipNo & """, ""Temp"": ""True"", ""Pulse"": ""True"", ""Resp"": ""False"", ""SBP"": ""False"", ""DBP"": ""False""," &
            " ""Spo2"": ""False"", ""PCO2"": ""False"", ""ETCO2"": ""False"", ""HCO2"": ""False"", ""CVP"": ""False"", ""Ph"": ""False"", ""FHS"": ""False"", ""RBS"": ""False"", ""count"": """ & count & """}}")
    End Function

    <Fact>
    Public Sub TheChartHasTheReadingsOfTheSeriesChosen()
        Reset()
        ' Six hourly readings for n = 1 to 6 give temperatures 36.6 to 37.1 and pulses 71 to 76.
        ' One more row holds no readings at all.
        Sql("insert into ip_vitals (ip_no, vtd_date, temperature, pulse) select 'IP1', timestamp '2026-12-01 08:00' + n * interval '1 hour', round(36.5 + n / 10.0, 1), 70 + n" &
            " from generate_series(1, 6) n; insert into ip_vitals (ip_no, vtd_date) values ('IP1', '2026-12-02 08:00');" &
            " insert into vitals_range (temp_norm_min, temp_norm_max) values (36.5, 37.5); insert into hospital_settings (default_unit_of_temp) values ('C')")
        Dim xml = Chart("IP1", "all")
        ' The row with no readings is not expected as a category, so six remain.
        Assert.Equal(6, Count(xml, "<category "))
        ' The newest reading (n = 6) is expected first, so the first values are 37.1 and 76.
        Assert.StartsWith("<category Label='01/12/2026 02:00:00 PM'/>", xml.Substring(xml.IndexOf("<category ")))
        Assert.Contains("<dataset seriesName='Temperature(C)' color='66FF33'><set value='37.1' />", xml)
        Assert.Contains("<dataset seriesName='Pulse(/min)' color='CC0000'><set value='76' />", xml)
        Assert.DoesNotContain("Respiration", xml)
        ' The one stored range gives one trend line, from 36.5 to 37.5.
        Assert.Equal(1, Count(xml, "<line startValue='36.5' endValue='37.5'"))
        ' "min" is expected to give one category fewer than "all".
        Assert.Equal(5, Count(Chart("IP1", "min"), "<category "))
        Sql("update hospital_settings set default_unit_of_temp = 'F'")
        ' In Fahrenheit, 37.1 × 9 / 5 + 32 = 98.78, which rounds to 98.8.
        Assert.Contains("<dataset seriesName='Temperature(F)' color='66FF33'><set value='98.8' />", Chart("IP1", "all"))
        Sql("delete from vitals_range")
        xml = Chart("IP1", "all")
        Assert.Contains("<dataset seriesName='Pulse(/min)' color='CC0000'><set value='76' />", xml)
        ' With no range row, no trend lines are expected, while the series stay the same.
        Assert.DoesNotContain("<trendlines>", xml)
        ' An admission with no vitals is expected to give an empty answer.
        Assert.Equal("", Chart("IP2", "all"))
    End Sub
End Class
