Imports System.IO
Imports System.Net
Imports Xunit

''' <summary>
''' Checks the sign-in redirect and the error log.
''' </summary>
Public Class SessionTests
    <Fact>
    Public Sub WithoutASignedInUserThePageSendsToSignIn()
        Reset()
        Sql("insert into ip_visits (ip_no, pt_no, do_code, vsd_date) values ('IP1', 'P1', 'D1', '2026-12-02 09:30')")
        ' Client() neither signs in nor follows redirects, so the 302 itself can be checked.
        Dim r = Client().GetAsync(Page & "?Pt_No=P1&IpNo=IP1&DoCode=D1").Result
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Assert.StartsWith("/SignIn.ashx?ReturnUrl=", r.Headers.Location.ToString())
        ' The redirect ends the response, so none of the page's data reaches the body.
        Assert.DoesNotContain("John Smith", r.Content.ReadAsStringAsync().Result)
        Assert.Equal("Dr. John Smith", Text(GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1"), "spnDoctor"))
    End Sub

    <Fact>
    Public Sub AFailureIsLoggedWithItsMethod()
        Reset()
        ' The log is deleted first, so the text found afterwards comes only from this request.
        If File.Exists(LogFile()) Then File.Delete(LogFile())
        ' Only CvSlno is given, with no patient or admission. The failure is expected to be logged
        ' naming the method that loads the reference.
        GetPage("CvSlno=1")
        Assert.Contains("Method : LoadReferrenceTransferDet", File.ReadAllText(LogFile()))
    End Sub
End Class
