Imports Xunit

''' <summary>
''' Each test empties the database, adds rows, then reads the page as user D1 and checks ids or
''' snippets in the HTML.
''' </summary>
Public Class AdmissionTests
    ''' <summary>
    ''' The three visits to IP1 are inserted out of date order: D1's earliest, D2's latest, then
    ''' D1's middle one. The assertions rely on the page listing them newest first.
    ''' </summary>
    Private Const Visits As String = "insert into ip_visits (ip_no, pt_no, do_code, vsd_date) values ('IP1', 'P1', 'D1', '2026-12-02 09:30')," &
        " ('IP1', 'P1', 'D2', '2026-12-10 08:15'), ('IP1', 'P1', 'D1', '2026-12-05 11:00')"

    <Fact>
    Public Sub TheSummaryShowsTheNewestVisitAndTheVisits()
        Reset()
        ' A second hospital is added because the hospital span is expected only when more than one
        ' hospital exists. The empty DoCode means any doctor, so all three visits are listed and
        ' D2's newest visit heads the summary.
        Sql(Visits & "; insert into hospitals values ('H2', 'North Clinic')")
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=")
        Assert.Equal("Dr. Mary Jones", Text(html, "spnDoctor"))
        Assert.Equal("10 Dec 2026", Text(html, "spnDate"))
        Assert.Equal("01 Dec 2026", Text(html, "spnAdmitDate"))
        Assert.Equal("Dr. John Smith", Text(html, "AdmittedDoctor"))
        Assert.Equal("City Hospital", Text(html, "SpnHospital"))
        Assert.Contains("<li class='MenuActive'  data-visitdate=10/12/2026", html)
        Assert.Equal(3, Count(html, "data-visitdate="))
        Assert.Equal(3, Count(html, "id='hdnVisitKey'"))
        ' The expected treatment range runs from the second newest visit to the newest one.
        Assert.Equal("10/12/2026", Value(html, "hidTreatmentTDate"))
        Assert.Equal("05/12/2026", Value(html, "hidTreatmentFDate"))
    End Sub

    <Fact>
    Public Sub OneHospitalIsNotShownAndADoctorSeesOnlyHisVisits()
        Reset()
        Sql(Visits)
        ' With DoCode D1, the @p2 filter drops D2's visit. That leaves two visits, and the newer
        ' of D1's two heads the summary.
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1")
        Assert.DoesNotContain("id=""SpnHospital", html)
        Assert.Equal(2, Count(html, "data-visitdate="))
        Assert.Equal("05 Dec 2026", Text(html, "spnDate"))
    End Sub

    <Fact>
    Public Sub TheAdmissionsChooserMarksTheCurrentAdmission()
        Reset()
        ' IP0 is an earlier admission of P1, by D2 at H2. Only IP1, the admission asked for, is
        ' expected to carry the active class.
        Sql(Visits & "; insert into hospitals values ('H2', 'North Clinic'); insert into ip_admissions values ('IP0', 'P1', 'D2', '2026-06-01 09:00', 'H2')")
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=")
        Assert.Contains("<li class='IPMenuActive'  data-ipno=IP1 data-docode=D1 data-admdate=01/12/2026", html)
        Assert.Contains("<li  data-ipno=IP0 data-docode=D2 data-admdate=01/06/2026", html)
        Assert.Contains("Dr. Mary Jones</span><div><div style='float: left;'><span class='MHClass'>Hospital/Clinic : North Clinic", html)
    End Sub

    <Fact>
    Public Sub WithoutVisitsTheBubbleCountsTheDoctorsAbnormalResultsOfToday()
        Reset()
        ' Only two of the six results pass every filter of GetResults with resultType 5: D1,
        ' Billed, today and abnormal. The other four each fail one filter: a normal result, the
        ' other doctor, yesterday, or Ordered. So the bubble should read 2.
        Sql("insert into inv_results (pt_no, do_code, test_name, status, result_date, abnormal) values" &
            " ('P1', 'D1', 'Hb', 'Billed', current_date, true), ('P1', 'D1', 'WBC', 'Billed', current_date, true)," &
            " ('P1', 'D1', 'RBS', 'Billed', current_date, false), ('P1', 'D2', 'ESR', 'Billed', current_date, true)," &
            " ('P1', 'D1', 'Na', 'Billed', current_date - 1, true), ('P1', 'D1', 'K', 'Ordered', current_date, true)")
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1")
        Assert.Contains("$('#topbar,#divTools1').hide();", html)
        Assert.Contains("<div class='NotifyBubble pulse'>2</div>", html)
        ' With CModule LR, no bubble is expected at all.
        Assert.DoesNotContain("NotifyBubble pulse", GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CModule=LR"))
    End Sub

    <Fact>
    Public Sub TheReferenceOrTransferPanel()
        Reset()
        ' Reset restarts identities, so the CV row gets sl_no 1 and the TR row gets sl_no 2.
        Sql(Visits & "; insert into ip_references (kind, do_code, ref_date) values ('CV', 'D2', '2026-12-03'), ('TR', 'D1', '2026-12-04')")
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CvSlno=1")
        Assert.Contains("Reference as IP from Dr. Mary Jones   [Cardiology]", html)
        Assert.Contains("Reference On : 03/12/2026", html)
        ' Although D2 made only one visit, all three visits are expected with a transfer number,
        ' and the number appears five times in the page.
        html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D2&TrSlno=2")
        Assert.Contains("Transferred To Dr.  John Smith   [General Medicine]", html)
        Assert.Equal(5, Count(html, """&TrSlno="" + '2'"))
        Assert.Equal(3, Count(html, "data-visitdate="))
        ' Number 2 belongs to the TR row, so asking for it as CV matches nothing and no reference
        ' panel is expected.
        Assert.DoesNotContain("id=""DivReferrence""", GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CvSlno=2"))
    End Sub
End Class
