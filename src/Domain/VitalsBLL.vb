Imports Cylaza.Mediware.CAS.SqlDataLayer

Namespace Cylaza.Mediware.CAS.Domain
    Public Class IPVitalSignsBLL
        ' The vital signs of an admission taken from fromDate on; temperature in C, and in F as FARENHEAT.
        Public Function GetIPPatientVitals(ByVal ipNo As String, ByVal fromDate As Date, ByVal ParamArray others() As Object) As DataTable
            Return New ClassDbFunctions().GetDataTable("select vtd_date, temperature, round(temperature * 9 / 5 + 32, 1) as farenheat, pulse, respiration," &
                " sbp, dbp, spo2, pco2, etco2, hco3, cvp, ph, fhs, rbs from ip_vitals where ip_no = @p0 and vtd_date >= @p1", ipNo, fromDate)
        End Function
    End Class

    Public Class VitalsBLL
        ' The normal ranges: one row, or none where no range is set.
        Public Function GetVitalsRange(ByVal ipNo As String, ByVal ParamArray others() As Object) As DataTable
            Return New ClassDbFunctions().GetDataTable("select * from vitals_range limit 1")
        End Function
    End Class
End Namespace
