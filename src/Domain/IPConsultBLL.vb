Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.SqlDataLayer

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Read-only queries about an admission's visits and references. Each call opens its own
    ''' connection through GetDataTable.
    ''' </summary>
    Public Class IPConsultBLL
        ' The visits of an IP admission, newest first; doCode "" = any doctor.
        Public Function EMR_IPAdmitList(ByVal ipNo As String, ByVal doCode As String, ByVal ptNo As String, ByVal mode As Integer) As DataTable
            ' Values bind in the order ipNo, ptNo, doCode, which is not the argument order; doCode
            ' is bound once as @p2 but tested twice. coalesce makes Nothing and "" both mean any
            ' doctor, while mode is not used. The inner join on doctors drops a visit whose doctor
            ' has no row, whereas the left joins keep visits whose admitting doctor or hospital is
            ' missing. ip_no is returned under the name vsc_slno.
            Return New ClassDbFunctions().GetDataTable("select d.salalias, d.doc_name, v.vsd_date, a.admission_date as admitdate, a.ip_no as vsc_slno," &
                " ad.salalias as salali, ad.doc_name as admitdname, h.mhc_desc, v.opn_key, v.do_code, v.pt_no" &
                " from ip_visits v join ip_admissions a on a.ip_no = v.ip_no join doctors d on d.do_code = v.do_code" &
                " left join doctors ad on ad.do_code = a.do_code left join hospitals h on h.mhc_code = a.mhc_code" &
                " where v.ip_no = @p0 and v.pt_no = @p1 and (coalesce(@p2, '') = '' or v.do_code = @p2) order by v.vsd_date desc", ipNo, ptNo, doCode)
        End Function

        ' kind: CV reference as IP, TR transfer.
        Public Function GetReferrenceTransferDetails(ByVal slNo As String, ByVal kind As String) As DataTable
            ' sl_no is cast to text, so the string slNo is compared as text, and a value that is
            ' not a number simply matches nothing. The kind must match too. For example, number 2
            ' asked as "CV" gives no row when row 2 is a "TR".
            Return New ClassDbFunctions().GetDataTable("select d.doc_name as doctor, d.speciality as specialityname, r.ref_date as cdate" &
                " from ip_references r join doctors d on d.do_code = r.do_code where r.sl_no::text = @p0 and r.kind = @p1", slNo, kind)
        End Function

        Public Function GetIPConsultation(ByVal opnKey As Integer) As IPConsultDto
            Dim dto As New IPConsultDto
            ' Only the first row is read; with no row the dto keeps its defaults.
            Dim dt As DataTable = New ClassDbFunctions().GetDataTable("select opn_key, pt_no from ip_visits where opn_key = @p0", opnKey)
            If dt.Rows.Count > 0 Then
                dto.OpnKey = dt.Rows(0)("opn_key")
                ' Appending "" turns a database null into "".
                dto.PatientNo = dt.Rows(0)("pt_no") & ""
            End If
            Return dto
        End Function
    End Class

    ''' <summary>
    ''' Lists a patient's admissions newest first. The left joins keep an admission whose doctor or
    ''' hospital has no row.
    ''' </summary>
    Public Class InPatientBLL
        Public Function GetPatientAdmissonsIPTreatment(ByVal ptNo As String) As DataTable
            Return New ClassDbFunctions().GetDataTable("select a.ip_no, a.do_code as docode, a.admission_date as admissiondate, d.salalias," &
                " d.doc_name as doctorname, h.mhc_desc from ip_admissions a left join doctors d on d.do_code = a.do_code" &
                " left join hospitals h on h.mhc_code = a.mhc_code where a.pt_no = @p0 order by a.admission_date desc", ptNo)
        End Function
    End Class

    Public Class HospitalBLL
        ' The hospitals and clinics.
        Public Function RetrieveAsDt() As DataTable
            ' Returns every hospital row with every column and no filter; the caller decides what
            ' the row count means.
            Return New ClassDbFunctions().GetDataTable("select * from hospitals")
        End Function
    End Class

    Public Class InvestigationBLL
        ' A patient's results of a status between two dates; doCode "" = any doctor, resultType 5 = abnormal results only.
        Public Function GetResults(ByVal doCode As String, ByVal ptNo As String, ByVal ipNo As String, ByVal status As String, ByVal fromDate As Date, ByVal toDate As Date, ByVal resultType As Integer, ByVal ParamArray others() As Object) As DataTable
            ' The date range is inclusive at both ends. resultType 5 appends a fixed "and
            ' abnormal" to the SQL text, and any other value adds no filter. ipNo and others are
            ' not used. Values bind as ptNo, doCode, status, fromDate, toDate.
            Return New ClassDbFunctions().GetDataTable("select * from inv_results where pt_no = @p0 and (coalesce(@p1, '') = '' or do_code = @p1)" &
                " and status = @p2 and result_date between @p3 and @p4" & If(resultType = 5, " and abnormal", ""), ptNo, doCode, status, fromDate, toDate)
        End Function
    End Class
End Namespace
