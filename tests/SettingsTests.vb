Imports Xunit

''' <summary>
''' Tests that the PACS link, text selection, significant data and print rights follow the stored
''' settings.
''' </summary>
Public Class SettingsTests
    ''' <summary>
    ''' {0} fills patno_value_in_pacs and {1} fills pacs_link_format through String.Format.
    ''' </summary>
    Private Const Pacs As String = "insert into hospital_settings (enable_pacs_button, pacs_link, pacs_link_public, patno_value_in_pacs, pacs_link_format," &
        " pacs_user_name, pacs_password) values (true, 'http://pacs/view?', 'http://public/view?', {0}, '{1}', 'usr', 'pwd')"

    <Fact>
    Public Sub ThePacsLinkFollowsTheHospitalSettings()
        Reset()
        Sql(String.Format(Pacs, "false", "Format-4"))
        ' Format-4 appends the patient, user name and password as query values; the '&' between
        ' them appears as &amp; in the HTML.
        Assert.Contains("<a href='http://pacs/view?PatientID=P1&amp;Username=usr&amp;Password=pwd'  target='_blank'  class='NewButton'", GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1"))
        ' Format-1 appends the patient number straight after the link.
        Sql("update hospital_settings set pacs_link_format = 'Format-1'")
        Assert.Contains("<a href='http://pacs/view?P1' ", GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1"))
        ' With the button disabled, the whole PACS block is expected to be absent.
        Sql("update hospital_settings set enable_pacs_button = false")
        Assert.DoesNotContain("id=""divTreatmentPacs""", GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1"))
    End Sub

    ''' <summary>
    ''' Each row gives patno_value_in_pacs, OPC_CHAR, the generation mode, OPC_FIRST, the patient
    ''' number and the expected PACS id. In every row the zeros between the leading letters and the
    ''' digits are dropped, so "AB00000123" becomes "AB123".
    ''' </summary>
    <Theory>
    <InlineData("true", "", "", "", "00123", "123")>
    <InlineData("true", "", "", "", "AB00123", "AB123")>
    <InlineData("false", "Y", "A", "", "A000000123", "A123")>
    <InlineData("false", "Y", "D", "A", "A000000123", "A123")>
    <InlineData("false", "Y", "S", "AB", "AB00000123", "AB123")>
    <InlineData("false", "N", "", "", "000123", "123")>
    Public Sub ThePacsPatientNumberTakesTheFormTheSettingsChoose(patNoValue As String, opcChar As String, mode As String, first As String, ptNo As String, expected As String)
        Reset()
        ' nullif stores an empty setting as SQL null rather than as "".
        Sql(String.Format(Pacs, patNoValue, "Format-4") & "; insert into patno_params values (nullif('" & opcChar & "', ''), nullif('" & mode & "', ''), nullif('" & first & "', ''))")
        Assert.Contains("PatientID=" & expected & "&amp;Username", GetPage("Pt_No=" & ptNo & "&IpNo=IP1&DoCode=D1"))
    End Sub

    <Fact>
    Public Sub TheDoctorsTextSelectionSetting()
        Reset()
        ' The columns are do_code, enable_text_selection and show_significant_data, in that order.
        Sql("insert into doctor_settings values ('D1', true, false)")
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1")
        Assert.Equal("Y", Value(html, "hdnDocSelEnable"))
        Assert.Contains("AddSelectClass();", html)
        ' The session's doctor stays D1 here. D2 from the query has no row, so the defaults give
        ' "N", which shows the setting follows the query's DoCode.
        html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D2")
        Assert.Equal("N", Value(html, "hdnDocSelEnable"))
        Assert.DoesNotContain("AddSelectClass();", html)
    End Sub

    <Fact>
    Public Sub SignificantDataFromTheNurseStationOrTheSignedInDoctor()
        Reset()
        Sql("insert into nurse_params values ('O1', true); insert into doctor_settings values ('D2', false, true)")
        ' With CModule NS, the nurse-station flag of the session's outlet O1 decides, and the
        ' title is "Significant Data".
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CModule=NS", SignedIn("D1", "O1"))
        Assert.Equal("T", Value(html, "hdnShowSignificantData"))
        Assert.Equal("Significant Data", Value(html, "hdnSignificantDataTitle"))
        ' Outlet O2 has no row, so the value is empty.
        Assert.Equal("", Value(GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CModule=NS", SignedIn("D1", "O2")), "hdnShowSignificantData"))
        ' Without CModule, the signed-in doctor D2's own flag applies, and the title is "Alert".
        html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1", SignedIn("D2"))
        Assert.Equal("T", Value(html, "hdnShowSignificantData"))
        Assert.Equal("Alert", Value(html, "hdnSignificantDataTitle"))
        ' The query names D2, but the session doctor D1 has no row, so the value is empty; the
        ' flag follows the session, not the query.
        Assert.Equal("", Value(GetPage("Pt_No=P1&IpNo=IP1&DoCode=D2", SignedIn("D1")), "hdnShowSignificantData"))
    End Sub

    <Fact>
    Public Sub PrintRightsFromTheUsersMenuRights()
        Reset()
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CModule=DT")
        Assert.Equal("0", Value(html, "hdnPrintRights"))
        ' The row matches H1 and U1 from SignedIn and module DT, giving the print right.
        Sql("insert into user_menu_rights values ('H1', 'U1', 'DT', 'DTIPPROGNTPRINT')")
        html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1&CModule=DT")
        Assert.Equal("1", Value(html, "hdnPrintRights"))
        Assert.Contains("$('#divTools1').css('display', 'block');", html)
    End Sub
End Class
