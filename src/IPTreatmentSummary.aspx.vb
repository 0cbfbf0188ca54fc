Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.Services
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.SqlDataLayer

Public Class EMR_IPTreatmentSummary
    Inherits System.Web.UI.Page

    Protected WithEvents ScriptManager1 As ScriptManager
    Protected WithEvents spnDate As HtmlGenericControl
    Protected WithEvents spnDoctor As HtmlGenericControl
    Protected WithEvents spnAdmitDate As HtmlGenericControl
    Protected WithEvents SpnHospitalHead As HtmlGenericControl
    Protected WithEvents SpnHospital As HtmlGenericControl
    Protected WithEvents hdnparentDocCode As HtmlInputHidden
    ''' <summary>
    ''' Holds "0" or "1" for the client. Page_Load resets it to 0 for CModule DT requests, and
    ''' LoadSpecificRights raises it to 1 only when the user's menu data contains the print entry.
    ''' </summary>
    Protected WithEvents hdnPrintRights As HtmlInputHidden
    ''' <summary>
    ''' Receives the visit-date table that LoadPreviousAdmissions builds. Each row of that table
    ''' carries hidden inputs with the visit key, doctor code, IP number and the visit date as
    ''' dd/MM/yyyy.
    ''' </summary>
    Protected WithEvents divViewVisitDates As HtmlGenericControl
    Protected WithEvents AdmissionDate As HtmlGenericControl
    Protected WithEvents AdmittedDoctor As HtmlGenericControl
    ''' <summary>
    ''' Receives the "Choose IP Admission" list built from GetPatientAdmissonsIPTreatment. The
    ''' admission matching the current visit's IP number gets the IPMenuActive class.
    ''' </summary>
    Protected WithEvents IPAdmissionDateSelDiv As HtmlGenericControl
    ''' <summary>
    ''' Receives the clickable list of visits from EMR_IPAdmitList. The first list item is marked
    ''' MenuActive.
    ''' </summary>
    Protected WithEvents IPDateSelDiv As HtmlGenericControl
    ''' <summary>
    ''' Filled with the second visit row's date as dd/MM/yyyy. When only one visit row exists, the
    ''' first row's date is used instead, so it then equals hidTreatmentTDate.
    ''' </summary>
    Protected WithEvents hidTreatmentFDate As HtmlInputHidden
    ''' <summary>
    ''' Filled with the first visit row's date as dd/MM/yyyy. Together with hidTreatmentFDate it
    ''' gives client script a default date range.
    ''' </summary>
    Protected WithEvents hidTreatmentTDate As HtmlInputHidden
    Protected WithEvents hidEntdate As HtmlInputHidden
    Protected WithEvents hidOpnKey As HtmlInputHidden
    Protected WithEvents hidLoadSignficdata As HtmlInputHidden
    ''' <summary>
    ''' Set to "T" by ShowPatientSignificantData when the nurse-station or doctor setting allows it.
    ''' Otherwise it keeps whatever value the markup gives it.
    ''' </summary>
    Protected WithEvents hdnShowSignificantData As HtmlInputHidden
    ''' <summary>
    ''' Filled with "Significant Data" for the nurse-station module and "Alert" otherwise, and only
    ''' when hdnShowSignificantData is set.
    ''' </summary>
    Protected WithEvents hdnSignificantDataTitle As HtmlInputHidden
    ''' <summary>
    ''' Gets a single PACS link button from CallPacsLink, or is hidden when the hospital setting
    ''' disables the PACS button.
    ''' </summary>
    Protected WithEvents divTreatmentPacs As HtmlGenericControl
    ''' <summary>
    ''' Shows the reference or transfer panel built by LoadReferrenceTransferDet. It is hidden when
    ''' neither CvSlno nor TrSlno yields a row.
    ''' </summary>
    Protected WithEvents DivReferrence As HtmlGenericControl
    Protected WithEvents divmaintitle As HtmlGenericControl
    ''' <summary>
    ''' "Y" when the doctor's EnableTextSelection setting is on and "N" otherwise, so client script
    ''' can read the setting after load.
    ''' </summary>
    Protected WithEvents hdnDocSelEnable As HtmlInputHidden
    Protected WithEvents SummaryDiv As HtmlGenericControl
    ''' <summary>
    ''' Receives the whole notes dashboard HTML (admission, consultation, progress and care plan
    ''' sections) assembled by LoadProgressNotes.
    ''' </summary>
    Protected WithEvents divPnotes As HtmlGenericControl
    Protected WithEvents divProgressData As HtmlGenericControl

    ''' <summary>
    ''' Everything inside the IsPostBack test builds the page once, on first load. The rights check
    ''' and the allergy script sit outside that test, so they run again on every postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim objGen As New GenFunction
            objGen.CheckSession()
            LoadPreviousAdmissions()
            CallPacsLink()
            LoadProgressNotes()
            ' Request returns Nothing for a missing key, and VB string comparison treats Nothing
            ' as equal to "". A missing TrSlno or CvSlno therefore counts as empty, and the panel
            ' is built when either one has a value.
            If Request("TrSlno") <> "" Or Request("CvSlno") <> "" Then
                LoadReferrenceTransferDet()
            Else
                DivReferrence.Visible = False
            End If
            ' Re-enables the elements with class tprchk once the document is ready. They are
            ' re-enabled on first load only.
            objGen.RunScript(Me, "$('.tprchk').removeAttr('disabled');", True)
            Dim objset As Cylaza.Mediware.CAS.Domain.SettingsBLL = New Cylaza.Mediware.CAS.Domain.SettingsBLL
            Dim objDoctorsetting As DoctorSettingsDto
            ' Settings are looked up by the DoCode query value. EnableTextSelection drives both
            ' the client call and the hidden flag, and LoadProgressNotes reads the same setting
            ' again to pick its CSS class.
            objDoctorsetting = objset.GetDoctorSettings(Request("DoCode"))
            If objDoctorsetting.EnableTextSelection = True Then
                objGen.RunScript(Me, "AddSelectClass();", True)
                hdnDocSelEnable.Value = "Y"
            Else
                hdnDocSelEnable.Value = "N"
            End If
            ' Runs last in the first-load block, so the significant-data hidden fields are set
            ' after all the content loaders have filled their divs.
            ShowPatientSignificantData()
        End If

        ' Because this check sits outside the postback test, print rights are worked out afresh on
        ' each request. The field is reset to 0 before LoadSpecificRights may raise it.
        If Request("CModule") = "DT" Then
            hdnPrintRights.Value = 0
            LoadSpecificRights()
        End If

        ' Registered through the local RunScript with the ready wrapper. Each call gets its own
        ' script key, so this block does not collide with the other scripts registered in the same
        ' request.
        RunScript("CheckforPatientAllergyAndAlertRemark();", True)

    End Sub

    ''' <summary>
    ''' Two queries feed this method. EMR_IPAdmitList drives the header spans, the visit list, the
    ''' visit-date table and the two date hidden fields. GetPatientAdmissonsIPTreatment then drives
    ''' the admission chooser, with CurIPNo carrying the current IP number from the first query to
    ''' the second. Any exception is logged, and the controls keep whatever had been set before it.
    ''' </summary>
    Private Sub LoadPreviousAdmissions()
        Dim objAdmissions As New IPConsultBLL
        Dim AdminI As New InPatientBLL
        Dim dtadmissions As New DataTable
        Dim TempAdmDate As DateTime
        Dim j As Integer
        Dim objGeneralFunctions As New GenFunction

        Dim adate As String = ""
        Dim ddate As String = ""
        Dim htmlData As String = ""
        Dim tblData As String = ""
        Dim lidata As String = ""
        Dim CurIPNo As String = ""
        Dim dtResults As New DataTable
        Dim objInvestigation As New InvestigationBLL

        Dim objhospbll As New HospitalBLL
        Dim hospDt As New DataTable()

        Try
            ' Without TrSlno the visit list is limited to the requesting doctor. With TrSlno an
            ' empty doctor code is passed, so the list is not narrowed by doctor.
            If Request("TrSlno") = "" Then
                dtadmissions = objAdmissions.EMR_IPAdmitList(Request("IpNo"), Request("DoCode"), Request("Pt_No"), 0)
            Else
                dtadmissions = objAdmissions.EMR_IPAdmitList(Request("IpNo"), "", Request("Pt_No"), 0)
            End If

            ' No visit rows: the toolbars are hidden and an abnormal-result counter bubble may be
            ' written out instead of the header and lists.
            If dtadmissions.Rows.Count = 0 Then
                RunScript("$('#topbar,#divTools1').hide();", True)
                ' Today's date is formatted as dd/MM/yyyy and converted back, and TempAdmDate is
                ' then passed as both date bounds of the results query, limiting it to a single
                ' day.
                objGeneralFunctions.ConvertToDate(Date.Today.ToString("dd/MM/yyyy"), TempAdmDate, "dd/MM/yyyy")
                ' Only the row count of this result set is used, as the number shown in the
                ' bubble. Its columns are not read.
                dtResults = objInvestigation.GetResults(Request("Docode"), Request("Pt_No"), "", "Billed", TempAdmDate, TempAdmDate, 5, "", "", Nothing, "", Nothing, "ALL", "")
                If dtResults.Rows.Count > 0 Then
                    ' For the LR module the bubble markup is skipped, yet Response.Write still
                    ' runs, with an empty string.
                    If Request("CModule") <> "LR" Then
                        ' Each query value is URL-encoded separately, and the whole URL is
                        ' attribute-encoded below, because it ends up inside a data-url attribute
                        ' for client script to open.
                        Dim abnormalUrl As String = "InvestigationStatusView.aspx?From=NS&Pt_No=" & HttpUtility.UrlEncode(Request("Pt_no")) & "&IpNo=" & HttpUtility.UrlEncode(Request("Ipno")) & "&DoCode=" & HttpUtility.UrlEncode(Request("Docode")) & "&AdmitDate=" & HttpUtility.UrlEncode(Request("AdmitDate")) & "&CvSlno=" & HttpUtility.UrlEncode(Request("CvSlno")) & "&TrSlno=" & HttpUtility.UrlEncode(Request("TrSlno")) & "&OPIP=IP&Type=ABNORMAL"
                        htmlData &= "<div id='ClsAbnormal' data-url='" & HttpUtility.HtmlAttributeEncode(abnormalUrl) & "' title='Abnormal Result' style='float: left;padding-right: 10px;cursor:pointer;padding-left: 10px;margin-top:-16px;'>"
                        htmlData &= "<div class='NotifyBubble pulse'>" & dtResults.Rows.Count & "</div></div>"
                    End If
                    ' Response.Write during Page_Load puts the bubble markup into the output at
                    ' that point, ahead of the page's rendered markup.
                    Response.Write(htmlData)
                End If
            Else
                ' The header spans describe the first visit row. SalAlias and DOC_NAME here are
                ' the visiting doctor, while SalAli and AdmitDName below are the admitting doctor.
                spnDoctor.InnerText = dtadmissions.Rows(0).Item("SalAlias") & ". " & dtadmissions.Rows(0).Item("DOC_NAME")
                ' j has not been assigned yet and an Integer starts at 0, so Rows(j) here is the
                ' first row, the same row used for the doctor name.
                spnDate.InnerText = objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("VSD_DATE"), "dd MMM yyyy")
                spnAdmitDate.InnerText = objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("AdmitDate"), "dd MMM yyyy")
                ' Remembered so that the admission chooser built later can mark the admission this
                ' visit belongs to.
                CurIPNo = dtadmissions.Rows(j).Item("VSC_SLNO")
                AdmissionDate.InnerText = objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("AdmitDate"), "dd MMM yyyy")
                AdmittedDoctor.InnerText = dtadmissions.Rows(0).Item("SalAli") & ". " & dtadmissions.Rows(0).Item("AdmitDName")

                ' Hospital names are shown only when more than one hospital row exists. With a
                ' single hospital both the label and the value are hidden; with several, only a
                ' null MHC_DESC hides the label.
                hospDt = objhospbll.RetrieveAsDt
                If hospDt.Rows.Count > 1 Then
                    If Not IsDBNull(dtadmissions.Rows(0).Item("MHC_DESC")) Then
                        SpnHospital.InnerText = dtadmissions.Rows(0).Item("MHC_DESC")
                    Else
                        SpnHospitalHead.Visible = False
                    End If
                Else
                    SpnHospitalHead.Visible = False
                    SpnHospital.Visible = False
                End If

                htmlData = "<ul style='padding: 0px;margin-top: 0px;margin-bottom: 0px;'>"
                ' Builds one list item per visit row. The visit date, OPN_KEY, doctor code,
                ' patient number and IP number go into data-* attributes for client script to
                ' read, and IIf turns DBNull columns into empty strings.
                For j = 0 To dtadmissions.Rows.Count - 1
                    lidata = ""
                    lidata += " data-visitdate=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("VSD_DATE")), "", objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("VSD_DATE"), "dd/MM/yyyy"))
                    lidata += " data-opnkey=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("OPN_KEY")), "", dtadmissions.Rows(j).Item("OPN_KEY"))
                    lidata += " data-docode=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("DO_CODE")), "", dtadmissions.Rows(j).Item("DO_CODE"))
                    lidata += " data-ptno=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("PT_NO")), "", dtadmissions.Rows(j).Item("PT_NO"))
                    lidata += " data-ipno=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("VSC_SLNO")), "", dtadmissions.Rows(j).Item("VSC_SLNO"))

                    ' Only the first row starts out active. The client side is left to move
                    ' MenuActive when another visit is picked.
                    If j = 0 Then
                        htmlData += " <li class='MenuActive' " & lidata & ">"
                    Else
                        htmlData += " <li " & lidata & ">"
                    End If
                    If Not IsDBNull(dtadmissions.Rows(j).Item("VSD_DATE")) Then
                        adate = objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("VSD_DATE"), "dd MMM yyyy")
                    Else
                        adate = ""
                    End If

                    If Not IsDBNull(dtadmissions.Rows(j).Item("AdmitDate")) Then
                        ddate = objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("AdmitDate"), "dd MMM yyyy")
                    Else
                        ddate = ""
                    End If

                    ' Both dates are written for each row: the visit date is shown (DClass) and
                    ' the admission date is hidden (AdmClass), so script can switch between them
                    ' without another request.
                    htmlData += "<span class='DClass' style='width: 100px; display: inline-block;'>" & adate & "</span><span class='AdmClass' style='width: 100px; display: none;'>" & ddate & "</span> "
                    ' A null SalAlias or DOC_NAME still leaves the ". " separator in place. The
                    ' hidden input repeats the row's DO_CODE next to the name.
                    htmlData += "<span class='DDClass' style='width: 40%; display: inline-block;'>" & IIf(IsDBNull(dtadmissions.Rows(j).Item("SalAlias")), "", dtadmissions.Rows(j).Item("SalAlias")) & ". " & IIf(IsDBNull(dtadmissions.Rows(j).Item("DOC_NAME")), "", dtadmissions.Rows(j).Item("DOC_NAME")) & "</span> <input type='hidden' id='hdnIPVisitDoCode' value='" & dtadmissions.Rows(j).Item("DO_CODE") & "'/>"

                    If Not IsDBNull(dtadmissions.Rows(j).Item("MHC_DESC")) Then
                        htmlData += "<span >Hospital/Clinic :</span><span  class='MHClass'> " & IIf(IsDBNull(dtadmissions.Rows(j).Item("MHC_DESC")), "", dtadmissions.Rows(j).Item("MHC_DESC")) & "</span> "
                    Else
                        htmlData += "<span class='MHClass'></span> "
                    End If
                    htmlData += "</li>"
                Next

                ' A second, tabular rendering of the same visit rows, placed in divViewVisitDates
                ' and independent of the list above.
                tblData = "<table style='width:100%; border:none;' cellpadding='5'>"
                For j = 0 To dtadmissions.Rows.Count - 1
                    tblData += "<tr>"
                    ' The hidden input's value is OPN_KEY, with the doctor code and IP number as
                    ' data attributes. hdnEDate holds the visit date as dd/MM/yyyy for the row.
                    tblData &= "<td>" & objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("VSD_DATE"), "dd MMM yyyy") & "<input type='hidden' id='hdnVisitKey' data-docode='" & dtadmissions.Rows(j).Item("DO_CODE") & "' data-ipno='" & dtadmissions.Rows(j).Item("vsc_slno").ToString() & "' value='" & dtadmissions.Rows(j).Item("OPN_KEY") & "'/><input type='hidden' id='hdnEDate' value='" & objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("VSD_DATE"), "dd/MM/yyyy") & "'/> </td>"
                    tblData &= "<td>" & dtadmissions.Rows(j).Item("DOC_NAME") & "</td>"
                    ' The hospital cell is written only when MHC_DESC is non-null, so rows in this
                    ' table can have two or three cells.
                    If Not IsDBNull(dtadmissions.Rows(j).Item("MHC_DESC")) Then
                        tblData &= "<td>" & dtadmissions.Rows(j).Item("MHC_DESC") & "</td>"
                    End If
                    tblData &= "</tr>"
                Next
                ' Example: with visit rows dated 12/03 and 10/03 in that order, the To date
                ' becomes 12/03 and the From date 10/03. With only one row, both fields get that
                ' row's date.
                If dtadmissions.Rows.Count > 0 Then
                    hidTreatmentTDate.Value = objGeneralFunctions.GetDateString(dtadmissions.Rows(0).Item("VSD_DATE"), "dd/MM/yyyy")
                    If dtadmissions.Rows.Count > 1 Then
                        hidTreatmentFDate.Value = objGeneralFunctions.GetDateString(dtadmissions.Rows(1).Item("VSD_DATE"), "dd/MM/yyyy")
                    Else
                        hidTreatmentFDate.Value = objGeneralFunctions.GetDateString(dtadmissions.Rows(0).Item("VSD_DATE"), "dd/MM/yyyy")
                    End If
                End If
                tblData &= "</table>"
                divViewVisitDates.InnerHtml = tblData

                htmlData += "</ul>"
                IPDateSelDiv.InnerHtml = htmlData
            End If

            ' The admission chooser covers all of the patient's admissions, looked up by Pt_No
            ' alone. It runs whether or not the visit query returned rows.
            dtadmissions = AdminI.GetPatientAdmissonsIPTreatment(Request("Pt_No"))

            ' With no admissions the method exits early, leaving IPAdmissionDateSelDiv with its
            ' markup contents.
            If dtadmissions.Rows.Count = 0 Then
                Exit Sub
            End If

            If Not IsDBNull(dtadmissions.Rows(0).Item("AdmissionDate")) Then
                ddate = objGeneralFunctions.GetDateString(dtadmissions.Rows(0).Item("AdmissionDate"), "dd MMM yyyy")
            Else
                ddate = ""
            End If
            ' The heading holds a close image (btnCloseIPAdmission), and the list below scrolls
            ' once it passes 300px.
            htmlData = "<h2 style='margin: 0px; padding: 5px; color: white; font-size: 18px; background-color: rgb(88, 88, 88);border-bottom: 1px solid;'>"
            htmlData &= "Choose IP Admission"
            htmlData &= "<img id='btnCloseIPAdmission' src='../Img/whiteclose.png' style='cursor: pointer;"
            htmlData &= "float: right; background-color:  rgb(211, 71, 27);;' /></h2>"
            htmlData &= "<div style='overflow-y:auto;max-height: 300px;'> "
            htmlData &= "<ul style='padding: 0px; margin-top: 0px;'>"
            For j = 0 To dtadmissions.Rows.Count - 1
                lidata = ""
                ' Each item carries the IP number, doctor code and admission date (dd/MM/yyyy) in
                ' unquoted data-* attributes for the selection script.
                lidata += " data-ipno=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("IP_NO")), "", dtadmissions.Rows(j).Item("IP_NO"))
                lidata += " data-docode=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("DoCode")), "", dtadmissions.Rows(j).Item("DoCode"))
                lidata += " data-admdate=" & IIf(IsDBNull(dtadmissions.Rows(j).Item("AdmissionDate")), "", objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("AdmissionDate"), "dd/MM/yyyy"))
                ' CurIPNo is still empty when the visit query returned no rows, so in that case no
                ' item gets IPMenuActive unless an IP_NO equals the empty string.
                If CurIPNo = dtadmissions.Rows(j).Item("IP_NO") Then
                    htmlData += " <li class='IPMenuActive' " & lidata & " style='height: 40px;'>"
                Else
                    htmlData += " <li " & lidata & "  style='height: 40px;'>"
                End If

                If Not IsDBNull(dtadmissions.Rows(j).Item("AdmissionDate")) Then
                    ddate = objGeneralFunctions.GetDateString(dtadmissions.Rows(j).Item("AdmissionDate"), "dd MMM yyyy")
                Else
                    ddate = ""
                End If
                htmlData += "<div style='float: left; padding: 9px;box-sizing: border-box;width: 100px;'>"
                htmlData += "<span class='DClass' style='line-height: 20px;'>" & ddate & "</span></div> "
                htmlData += "<div style='float: left;float: left;  margin-left: 5px; border-left: 1px solid;padding: 5px;'>"
                htmlData += "<span class='DDClass'>" & IIf(IsDBNull(dtadmissions.Rows(j).Item("SalAlias")), "", dtadmissions.Rows(j).Item("SalAlias")) & ". " & IIf(IsDBNull(dtadmissions.Rows(j).Item("DoctorName")), "", dtadmissions.Rows(j).Item("DoctorName")) & "</span><div>"
                htmlData += "<div style='float: left;'>"
                If Not IsDBNull(dtadmissions.Rows(j).Item("MHC_DESC")) Then
                    htmlData += "<span class='MHClass'>Hospital/Clinic : " & IIf(IsDBNull(dtadmissions.Rows(j).Item("MHC_DESC")), "", dtadmissions.Rows(j).Item("MHC_DESC")) & "</span> "
                Else
                    htmlData += "<span class='MHClass'></span> "
                End If

                htmlData += "</div></li>"
            Next
            htmlData += "</ul>"
            htmlData += "</div>"
            IPAdmissionDateSelDiv.InnerHtml = htmlData

        Catch ex As Exception
            Dim objGen As New GenFunction
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub


    ''' <summary>
    ''' Registers a client script block for this page. With addScriptTag set, the code is wrapped in
    ''' a jQuery document-ready handler rather than wrapped in a script tag.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            ' Wrapping in document-ready lets scripts that touch page elements run after the DOM
            ' exists, even though RegisterClientScriptBlock emits them near the top of the form.
            Script = "$(document).ready(function() {   " & Script & "});"
        End If

        ' RegisterClientScriptBlock ignores a second block with the same type and key. A key made
        ' only of yyyyMMddHHmmss would repeat within one second, so Rnd's next random value is
        ' appended to keep every call's key distinct.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    ''' <summary>
    ''' Fills DivReferrence from the first matching reference or transfer row. It returns True when
    ''' no exception occurs and False after logging one; Page_Load ignores the result.
    ''' </summary>
    Private Function LoadReferrenceTransferDet() As Boolean


        Dim ObjIpBll As New IPConsultBLL
        Dim dtDetails As New DataTable
        Dim sb As New System.Text.StringBuilder()

        Try
            Dim PtNo As String
            PtNo = Request("pt_no")
            ' If pt_no is absent, Request returns Nothing and Length throws. The catch then logs
            ' the error and returns False, and the panel's visibility is not changed.
            If PtNo.Length > 0 Then

                ' CvSlno is checked first, so when both CvSlno and TrSlno are supplied only the
                ' reference panel is built.
                If Request("CvSlno") <> "" Then
                    ' The second argument ("CV" here, "TR" below) selects the kind of record. Only
                    ' row 0 of the result is rendered.
                    dtDetails = ObjIpBll.GetReferrenceTransferDetails(Request("CvSlno"), "CV")
                    If dtDetails.Rows.Count > 0 Then
                        sb.Append("<h1 class='ReferenceTitle' style='background-color: rgb(121, 185, 121);margin: 1px;'>Reference as IP</h1>")
                        sb.Append("<div  style='max-height:190px;overflow:auto;margin-top:5px'>")
                        sb.Append("<table style='width:100%'>")
                        sb.Append("<tr>")
                        sb.Append("<td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230)'>")
                        ' StrConv ProperCase capitalises each word, so a SpecialityName of
                        ' "GENERAL MEDICINE" is shown as "General Medicine".
                        sb.Append("Reference as IP from Dr. " & dtDetails.Rows(0)("Doctor") & "   [" & StrConv(dtDetails.Rows(0)("SpecialityName"), VbStrConv.ProperCase) & "]")
                        sb.Append("</td></tr>")
                        sb.Append("<tr><td>")
                        ' The invariant culture keeps "/" as the separator in dd/MM/yyyy whatever
                        ' the server culture is, for example 05/11/2023 rather than a
                        ' culture-specific form.
                        sb.Append("Reference On : " & CDate(dtDetails.Rows(0)("CDate")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture))
                        sb.Append("</td></tr>")
                        sb.Append("</table>")
                        sb.Append("</div>")
                        DivReferrence.InnerHtml = sb.ToString
                        DivReferrence.Visible = True
                    Else
                        DivReferrence.Visible = False
                    End If
                Else
                    If Request("TrSlno") <> "" Then
                        ' The transfer panel uses the same layout as the reference panel, with a
                        ' different header colour and wording.
                        dtDetails = ObjIpBll.GetReferrenceTransferDetails(Request("TrSlno"), "TR")
                        If dtDetails.Rows.Count > 0 Then
                            sb.Append("<h1 class='ReferenceTitle' style='background-color: rgb(255, 142, 129);margin: 1px;'>Transferred</h1>")
                            sb.Append("<div  style='max-height:190px;overflow:auto;margin-top:5px'>")
                            sb.Append("<table style='width:100%'>")
                            sb.Append("<tr>")
                            sb.Append("<td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);'>")
                            sb.Append("Transferred To Dr.  " & dtDetails.Rows(0)("Doctor") & "   [" & StrConv(dtDetails.Rows(0)("SpecialityName"), VbStrConv.ProperCase) & "]")
                            sb.Append("</td></tr>")
                            sb.Append("<tr><td>")
                            sb.Append("Transferred On : " & CDate(dtDetails.Rows(0)("CDate")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture))
                            sb.Append("</td></tr>")
                            sb.Append("</table>")
                            sb.Append("</div>")
                            DivReferrence.InnerHtml = sb.ToString
                            DivReferrence.Visible = True
                        Else
                            DivReferrence.Visible = False
                        End If
                    Else
                        DivReferrence.Visible = False
                    End If
                End If


            End If

            Return True
        Catch ex As Exception
            Dim objGen As GenFunction = New GenFunction
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the PACS button from hospital settings. Under the PatNoValueinPACS flag or the OPC_*
    ''' parameters, the patient number may first be reshaped into the form PACS expects. The method
    ''' returns True unless an exception is logged.
    ''' </summary>
    Private Function CallPacsLink() As Boolean
        Dim objSett As New SettingsBLL
        Dim objHosp As New HospitalSettingsDto
        Dim pacslink As String = ""
        Dim dtparam As New DataTable
        Try
            objHosp = objSett.GetHospitalSettings()
            ' When the PACS button is disabled the div is hidden. When it is enabled but the link
            ' is blank, the div stays visible with its markup contents.
            If objHosp.EnablePACSButton = True Then
                Dim objAppSettings As AppSettings = New AppSettings()

                ' On a public network the public link replaces PacsLink on the settings object,
                ' and everything below uses that replacement.
                If objAppSettings.IsPublicNetwork = True Then
                    objHosp.PacsLink = objHosp.PacsLinkPublic
                End If

                dtparam = objSett.GetParamDetailsForPACS()
                Dim pt_no As String
                ' Request("pt_no") must be present, because ToString on Nothing throws and the
                ' method then logs the error and returns False.
                pt_no = Request("pt_no").ToString.Trim()
                If objHosp.PacsLink.Trim.Length > 0 Then

                    ' Reshaping happens only when parameter rows exist; otherwise pt_no keeps the
                    ' trimmed request value.
                    If Not (dtparam Is Nothing) Then
                        If dtparam.Rows.Count > 0 Then
                            ' Val reads the leading digits as a number, which drops leading zeros.
                            ' Assigning the result back to a String turns it into its digit text.
                            If objHosp.PatNoValueinPACS = True Then
                                ' "00012345" starts with "00", so the whole value becomes 12345.
                                If Left(pt_no, 2) = "00" Then
                                    pt_no = Val(pt_no)
                                Else
                                    ' "AB00123" keeps its two-character prefix, and Val("00123")
                                    ' gives 123, so the result is "AB123".
                                    pt_no = (Left(pt_no, 2) & Trim(Val(Mid(Trim(pt_no), 3))))
                                End If
                            ElseIf Not IsDBNull(dtparam.Rows(0).Item("OPC_CHAR")) AndAlso dtparam.Rows(0).Item("OPC_CHAR") = "Y" Then
                                If Not IsDBNull(dtparam.Rows(0).Item("OPC_PATNOGENMODE")) Then
                                    Dim Opcpatnogenmode As String
                                    Opcpatnogenmode = dtparam.Rows(0).Item("OPC_PATNOGENMODE")
                                    ' Mode A keeps the first character and the numeric value of
                                    ' the last nine: "P000004567" becomes "P4567".
                                    If Opcpatnogenmode = "A" Then
                                        pt_no = Left(pt_no, 1) & Val(Microsoft.VisualBasic.Right(pt_no, 9))
                                    ElseIf Opcpatnogenmode = "D" Or Opcpatnogenmode = "S" Then
                                        If Not IsDBNull(dtparam.Rows(0).Item("OPC_FIRST")) Then
                                            Dim OpcFirst As String
                                            OpcFirst = dtparam.Rows(0).Item("OPC_FIRST")
                                            If OpcFirst.Length = 1 Then
                                                pt_no = Left(pt_no, 1) & Val(Microsoft.VisualBasic.Right(pt_no, 9))
                                            ElseIf OpcFirst.Length = 2 Then
                                                ' A two-character prefix uses the last eight
                                                ' characters: "PA00004567" becomes "PA4567".
                                                pt_no = Left(pt_no, 2) & Val(Microsoft.VisualBasic.Right(pt_no, 8))
                                            End If
                                        Else
                                            ' A null OPC_FIRST falls back to the two-character
                                            ' rule.
                                            pt_no = Left(pt_no, 2) & Val(Microsoft.VisualBasic.Right(pt_no, 8))
                                        End If
                                    Else
                                        pt_no = Val(pt_no)
                                    End If

                                Else
                                    pt_no = Val(pt_no)
                                End If
                            Else
                                pt_no = Val(pt_no)
                            End If

                        End If
                    End If

                    ' Only Format-4 uses the reshaped pt_no. It appends PatientID, Username and
                    ' Password query parameters taken from the hospital settings.
                    If objHosp.PacsLinkFormat = "Format-4" Then
                        pacslink = objHosp.PacsLink & "PatientID=" & pt_no & "&Username=" & objHosp.PacsUserName & "&Password=" & objHosp.PacsPassword
                        ' The href is attribute-encoded. target='_blank' is added only when the
                        ' link starts with "http" in any case, which also covers "https".
                        divTreatmentPacs.InnerHtml = "<a href='" & HttpUtility.HtmlAttributeEncode(pacslink) & "' " & IIf(Left(pacslink, 4).ToLower = "http", " target='_blank' ", "") & " class='NewButton' style='color: black;text-decoration: none;padding: 4px;'>PACS Result View</a>"
                    Else
                        ' Formats other than Format-4 append the trimmed request pt_no as it
                        ' arrived, without the reshaping done above.
                        pacslink = objHosp.PacsLink & Request("pt_no").ToString.Trim()
                        divTreatmentPacs.InnerHtml = "<a href='" & HttpUtility.HtmlAttributeEncode(pacslink) & "' " & IIf(Left(pacslink, 4).ToLower = "http", " target='_blank' ", "") & " class='NewButton' style='color: black;text-decoration: none;padding: 4px;'>PACS Result View</a>"
                    End If
                End If
            Else
                divTreatmentPacs.Visible = False
            End If
            Return True
        Catch ex As Exception
            Dim objGen As New GenFunction
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Page method for script calls. It uses no page instance state, so everything comes from
    ''' paramData and the settings. It has no try/catch, so a missing key such as "IpNO" or "count"
    ''' makes the exception reach the caller.
    ''' </summary>
    <WebMethod()>
    Public Shared Function TprChart(ByVal paramData As Dictionary(Of String, String)) As String
        Dim ObjIpBll As New IPVitalSignsBLL
        Dim dv As New DataTable
        Dim sb As New System.Text.StringBuilder()

        Dim objgen As New GenFunction
        Dim objVitals As New Cylaza.Mediware.CAS.Domain.VitalsBLL
        Dim dsRange As New DataTable
        Dim datasetTemp As String = ""
        Dim datasetPulse As String = ""
        Dim datasetResp As String = ""
        Dim datasetSBP As String = ""
        Dim datasetDBP As String = ""
        Dim datasetSPO2 As String = ""
        Dim datasetPCO2 As String = ""
        Dim datasetETCO2 As String = ""
        Dim datasetHCO3 As String = ""
        Dim datasetCVP As String = ""
        Dim datasetPH As String = ""
        Dim datasetFHS As String = ""
        Dim datasetRBS As String = ""

        Dim count As Integer
        Dim objSettings As New Cylaza.Mediware.CAS.Domain.SettingsBLL
        Dim objHospitalsettings As HospitalSettingsDto
        count = 1
        objHospitalsettings = objSettings.GetHospitalSettings

        ' Normal ranges for the admission. Only row 0 is read, and only for the trend zones.
        dsRange = objVitals.GetVitalsRange(paramData("IpNO"), "", "", "", "IP")
        ' Date.MinValue is passed as the date argument with empty filters. The rows read here must
        ' have the VTD_DATE column and the vital columns used below.
        dv = ObjIpBll.GetIPPatientVitals(paramData("IpNO"), Date.MinValue, "", "")

        ' Rows where every vital is zero are left out. If no row has any non-zero vital, nothing
        ' is appended and the method returns an empty string.
        If dv.Select("Temperature<>0 or Pulse<>0 or Respiration<>0 or SBP<>0  or DBP<>0 or SPO2<>0 or PCO2<>0 or ETCO2<>0 or HCO3<>0 or CVP<>0 or Ph<>0 or FHS<>0 or RBS<>0 ").Length > 0 Then
            sb.Append("<chart palette='2'  hovercapbg='FFCCFF' toolTipBorder='FFFF99' divLineColor='FFFFFF' divLineAlpha='80' bgcolor='FFFFFF' showShadow='2' showValues='1' canvasBgColor='FFFFFF' canvasBorderColor='FFFFFF' canvasBorderThickness='1' canvasBaseColor='FFFFFF' zeroPlaneColor='FFFFFF' canvasBaseAlpha='50' divLineIsDashed='0' divLineDashLen='0' divLineDashGap='0' numberPrefix='' numberSuffix='' chartTopMargin='30' chartBottomMargin='40'  chartLeftMargin='40'  chartRightMargin='40' useRoundEdges='2' legendBorderAlpha='1' >")

            ' Each series is opened only when its flag is exactly "True". Under the default binary
            ' comparison, "true" does not match.
            If paramData("Temp") = "True" Then
                If objHospitalsettings.DefaultUnitOfTemp = "C" Then
                    datasetTemp = "<dataset seriesName='Temperature(C)' color='66FF33'>"
                Else
                    datasetTemp = "<dataset seriesName='Temperature(F)' color='66FF33'>"
                End If
            End If
            If paramData("Pulse") = "True" Then
                datasetPulse = "<dataset seriesName='Pulse(/min)' color='CC0000'>"
            End If
            If paramData("Resp") = "True" Then
                datasetResp = "<dataset seriesName='Respiration(/min)' color='0099FF'>"
            End If
            If paramData("SBP") = "True" Then
                datasetSBP = "<dataset seriesName='SBP(mmHg)' color='FF33FF'>"
            End If
            If paramData("DBP") = "True" Then
                datasetDBP = "<dataset seriesName='DBP(mmHg)' color='CC9900'>"
            End If
            If paramData("Spo2") = "True" Then
                datasetSPO2 = "<dataset seriesName='SPO2(%)' color='999999'>"
            End If
            If paramData("PCO2") = "True" Then
                datasetPCO2 = "<dataset seriesName='PCO2(%)' color='993300'>"
            End If
            If paramData("ETCO2") = "True" Then
                datasetETCO2 = "<dataset seriesName='ETCO2(%)' color='003300'>"
            End If
            ' The HCO3 series is switched on by the paramData key "HCO2", both here and when its
            ' sets and closing tag are added.
            If paramData("HCO2") = "True" Then
                datasetHCO3 = "<dataset seriesName='HCO3(%)' color='FFCC66'>"
            End If
            If paramData("CVP") = "True" Then
                datasetCVP = "<dataset seriesName='CVP(mm/H2O)' color='0033FF'>"
            End If
            If paramData("Ph") = "True" Then
                datasetPH = "<dataset seriesName='pH(mol/L)' color='00FFFF'>"
            End If
            If paramData("FHS") = "True" Then
                datasetFHS = "<dataset seriesName='FHS(bpm)' color='FF33CC'>"
            End If
            If paramData("RBS") = "True" Then
                datasetRBS = "<dataset seriesName='RBS(mg/dL)' color='8A2BE2'>"
            End If
            sb.Append("<categories>")
            ' Categories and sets are appended in the same pass, so the nth set of every series
            ' lines up with the nth category. Rows are newest first.
            For Each dr As DataRow In dv.Select("Temperature<>0 or Pulse<>0 or Respiration<>0 or SBP<>0  or DBP<>0 or SPO2<>0 or PCO2<>0 or ETCO2<>0 or HCO3<>0 or CVP<>0 or Ph<>0 or FHS<>0 or RBS<>0 ", "VTD_DATE desc")
                ' Labels use a 12-hour clock with AM/PM under the invariant culture, for example
                ' "05/11/2023 02:30:00 PM".
                sb.Append("<category Label='" & CDate(dr("VTD_DATE")).ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture) & "'/>")
                If paramData("Temp") = "True" Then
                    ' For temperature, pulse and respiration, a value of 0 or less becomes an
                    ' empty set, which leaves a gap in the line. The temperature test reads
                    ' TEMPERATURE even when the Fahrenheit column is plotted.
                    If Val(dr("TEMPERATURE")) > 0 Then
                        If objHospitalsettings.DefaultUnitOfTemp = "C" Then
                            ' "C" plots the TEMPERATURE column. Any other unit setting plots
                            ' FARENHEAT, matching the series label chosen above.
                            datasetTemp = datasetTemp & "<set value='" & dr("TEMPERATURE") & "' /> "
                        Else
                            datasetTemp = datasetTemp & "<set value='" & dr("FARENHEAT") & "' /> "
                        End If
                    Else
                        datasetTemp = datasetTemp & "<set value='' /> "
                    End If

                End If
                If paramData("Pulse") = "True" Then
                    If Val(dr("PULSE")) > 0 Then
                        datasetPulse = datasetPulse & "<set value='" & dr("PULSE") & "' /> "
                    Else
                        datasetPulse = datasetPulse & "<set value='' /> "
                    End If

                End If
                If paramData("Resp") = "True" Then
                    If Val(dr("RESPIRATION")) > 0 Then
                        datasetResp = datasetResp & "<set value='" & dr("RESPIRATION") & "' /> "
                    Else
                        datasetResp = datasetResp & "<set value='' /> "
                    End If

                End If
                If paramData("SBP") = "True" Then
                    ' From SBP onward the raw column value is written without a test, so zeros
                    ' from rows kept for other vitals are plotted as 0.
                    datasetSBP = datasetSBP & "<set value='" & dr("SBP") & "' /> "
                End If
                If paramData("DBP") = "True" Then
                    datasetDBP = datasetDBP & "<set value='" & dr("DBP") & "' /> "
                End If
                If paramData("Spo2") = "True" Then
                    datasetSPO2 = datasetSPO2 & "<set value='" & dr("SPO2") & "' /> "
                End If
                If paramData("PCO2") = "True" Then
                    datasetPCO2 = datasetPCO2 & "<set value='" & dr("PCO2") & "' /> "
                End If
                If paramData("ETCO2") = "True" Then
                    datasetETCO2 = datasetETCO2 & "<set value='" & dr("ETCO2") & "' /> "
                End If
                If paramData("HCO2") = "True" Then
                    datasetHCO3 = datasetHCO3 & "<set value='" & dr("HCO3") & "' /> "
                End If
                If paramData("CVP") = "True" Then
                    datasetCVP = datasetCVP & "<set value='" & dr("CVP") & "' /> "
                End If
                If paramData("Ph") = "True" Then
                    datasetPH = datasetPH & "<set value='" & dr("PH") & "' /> "
                End If
                If paramData("FHS") = "True" Then
                    datasetFHS = datasetFHS & "<set value='" & dr("FHS") & "' /> "
                End If
                If paramData("RBS") = "True" Then
                    datasetRBS = datasetRBS & "<set value='" & dr("RBS") & "' /> "
                End If

                ' count starts at 1 and is increased after each row. With "min", it reaches 6
                ' after the fifth row and the loop stops, so at most the five newest readings are
                ' charted.
                count = count + 1

                If paramData("count") = "min" And count > 5 Then
                    Exit For
                End If
            Next

            sb.Append("</categories>")

            ' A temperature trend zone is added only when the range row exists and both
            ' TEMP_NORM_MIN and TEMP_NORM_MAX are non-null.
            If paramData("Temp") = "True" Then
                datasetTemp = datasetTemp & "</dataset>"
                If Not (dsRange Is Nothing) AndAlso dsRange.Rows.Count > 0 AndAlso Not IsDBNull(dsRange.Rows(0).Item("TEMP_NORM_MIN")) AndAlso Not IsDBNull(dsRange.Rows(0).Item("TEMP_NORM_MAX")) Then
                    datasetTemp = datasetTemp & "<trendlines>"
                    datasetTemp = datasetTemp & "<line startValue='" & dsRange.Rows(0).Item("TEMP_NORM_MIN") & "' endValue='" & dsRange.Rows(0).Item("TEMP_NORM_MAX") & "' color='33CC99' displayValue='NormalRange'  isTrendZone='1'/>" & vbCrLf
                    datasetTemp = datasetTemp & "</trendlines>"
                End If
            End If

            If paramData("Pulse") = "True" Then
                datasetPulse = datasetPulse & "</dataset>"
                If Not (dsRange Is Nothing) AndAlso dsRange.Rows.Count > 0 AndAlso Not IsDBNull(dsRange.Rows(0).Item("PULSE_NORM_MIN")) AndAlso Not IsDBNull(dsRange.Rows(0).Item("PULSE_NORM_MAX")) Then
                    datasetTemp = datasetTemp & "<trendlines>"
                    datasetTemp = datasetTemp & "<line startValue='" & dsRange.Rows(0).Item("PULSE_NORM_MIN") & "' endValue='" & dsRange.Rows(0).Item("PULSE_NORM_MAX") & "' color='33CC99' displayValue='NormalRange'  isTrendZone='1'/>" & vbCrLf
                    datasetTemp = datasetTemp & "</trendlines>"
                End If
            End If

            If paramData("Resp") = "True" Then
                datasetResp = datasetResp & "</dataset>"
                If Not (dsRange Is Nothing) AndAlso dsRange.Rows.Count > 0 AndAlso Not IsDBNull(dsRange.Rows(0).Item("RESP_NORM_MIN")) AndAlso Not IsDBNull(dsRange.Rows(0).Item("RESP_NORM_MAX")) Then
                    datasetTemp = datasetTemp & "<trendlines>"
                    datasetTemp = datasetTemp & "<line startValue='" & dsRange.Rows(0).Item("RESP_NORM_MIN") & "' endValue='" & dsRange.Rows(0).Item("RESP_NORM_MAX") & "' color='33CC99' displayValue='NormalRange'  isTrendZone='1'/>" & vbCrLf
                    datasetTemp = datasetTemp & "</trendlines>"
                End If
            End If
            If paramData("SBP") = "True" Then
                datasetSBP = datasetSBP & "</dataset>"
                If Not (dsRange Is Nothing) AndAlso dsRange.Rows.Count > 0 AndAlso Not IsDBNull(dsRange.Rows(0).Item("SBP_NORM_MIN")) AndAlso Not IsDBNull(dsRange.Rows(0).Item("SBP_NORM_MAX")) Then
                    datasetTemp = datasetTemp & "<trendlines>"
                    datasetTemp = datasetTemp & "<line startValue='" & dsRange.Rows(0).Item("SBP_NORM_MIN") & "' endValue='" & dsRange.Rows(0).Item("SBP_NORM_MAX") & "' color='33CC99' displayValue='NormalRange'  isTrendZone='1'/>" & vbCrLf
                    datasetTemp = datasetTemp & "</trendlines>"
                End If
            End If

            If paramData("DBP") = "True" Then
                datasetDBP = datasetDBP & "</dataset>"
                If Not (dsRange Is Nothing) AndAlso dsRange.Rows.Count > 0 AndAlso Not IsDBNull(dsRange.Rows(0).Item("DBP_NORM_MIN")) AndAlso Not IsDBNull(dsRange.Rows(0).Item("DBP_NORM_MAX")) Then
                    datasetTemp = datasetTemp & "<trendlines>"
                    datasetTemp = datasetTemp & "<line startValue='" & dsRange.Rows(0).Item("DBP_NORM_MIN") & "' endValue='" & dsRange.Rows(0).Item("DBP_NORM_MAX") & "' color='33CC99' displayValue='NormalRange'  isTrendZone='1'/>" & vbCrLf
                    datasetTemp = datasetTemp & "</trendlines>"
                End If
            End If
            If paramData("Spo2") = "True" Then
                datasetSPO2 = datasetSPO2 & "</dataset>"
                If Not (dsRange Is Nothing) AndAlso dsRange.Rows.Count > 0 AndAlso Not IsDBNull(dsRange.Rows(0).Item("SPO2_NORM_MIN")) AndAlso Not IsDBNull(dsRange.Rows(0).Item("SPO2_NORM_MAX")) Then
                    datasetTemp = datasetTemp & "<trendlines>"
                    datasetTemp = datasetTemp & "<line startValue='" & dsRange.Rows(0).Item("SPO2_NORM_MIN") & "' endValue='" & dsRange.Rows(0).Item("SPO2_NORM_MAX") & "' color='33CC99' displayValue='NormalRange'  isTrendZone='1'/>" & vbCrLf
                    datasetTemp = datasetTemp & "</trendlines>"
                End If
            End If
            ' PCO2, ETCO2, HCO3, CVP, pH, FHS and RBS are closed without any normal-range zone.
            If paramData("PCO2") = "True" Then
                datasetPCO2 = datasetPCO2 & "</dataset>"
            End If
            If paramData("ETCO2") = "True" Then
                datasetETCO2 = datasetETCO2 & "</dataset>"
            End If
            If paramData("HCO2") = "True" Then
                datasetHCO3 = datasetHCO3 & "</dataset>"
            End If

            If paramData("CVP") = "True" Then
                datasetCVP = datasetCVP & "</dataset>"
            End If
            If paramData("Ph") = "True" Then
                datasetPH = datasetPH & "</dataset>"
            End If

            If paramData("FHS") = "True" Then
                datasetFHS = datasetFHS & "</dataset>"
            End If
            If paramData("RBS") = "True" Then
                datasetRBS = datasetRBS & "</dataset>"
            End If

            ' Series are emitted in this fixed order. Series that were not requested are empty
            ' strings and add nothing.
            sb.Append(datasetTemp & datasetPulse & datasetResp & datasetSBP & datasetDBP & datasetSPO2 & datasetPCO2 & datasetETCO2 & datasetHCO3 & datasetCVP & datasetPH & datasetFHS & datasetRBS & "</chart>")


        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Sets the two significant-data hidden fields from either nurse-station or doctor settings,
    ''' depending on cModule. When the setting is off, the fields keep their markup values.
    ''' </summary>
    Private Sub ShowPatientSignificantData()
        Dim objGen As New GenFunction
        Dim objDoctorsetting As DoctorSettingsDto
        Dim objsetBLL As Cylaza.Mediware.CAS.Domain.SettingsBLL

        Try
            ' A missing cModule falls to the doctor-settings branch, the same as any module other
            ' than NS.
            If Not IsNothing(Request("cModule")) Then
                If Request("cModule") = "NS" Then
                    Dim objNurse As Cylaza.Mediware.CAS.Core.NurseStationDto
                    Dim objNSBll As New Cylaza.Mediware.CAS.Domain.NurseStationBLL
                    ' Nurse-station parameters are looked up by the session's OutletCode, not by a
                    ' query value.
                    objNurse = objNSBll.GetNurseParam(Session("OutletCode"))
                    If objNurse.SHOWSIGNIFICANTDATA = True Then
                        hdnShowSignificantData.Value = "T"
                        hdnSignificantDataTitle.Value = "Significant Data"
                    End If
                Else
                    objsetBLL = New Cylaza.Mediware.CAS.Domain.SettingsBLL

                    ' Uses the session's doctor code, while Page_Load's text-selection lookup uses
                    ' the DoCode query value.
                    objDoctorsetting = objsetBLL.GetDoctorSettings(Session("DoCode"))
                    If objDoctorsetting.ShowSignificantData = True Then
                        hdnShowSignificantData.Value = "T"
                        hdnSignificantDataTitle.Value = "Alert"
                    End If
                End If

            Else
                objsetBLL = New Cylaza.Mediware.CAS.Domain.SettingsBLL

                objDoctorsetting = objsetBLL.GetDoctorSettings(Session("DoCode"))
                If objDoctorsetting.ShowSignificantData = True Then
                    hdnShowSignificantData.Value = "T"
                    hdnSignificantDataTitle.Value = "Alert"
                End If
            End If
        Catch ex As Exception
            ' Errors are logged and the hidden fields keep whatever had been set before the
            ' failure.
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Used only for CModule DT requests. It hides the print toolbar, then shows it again and sets
    ''' print rights to 1 if the user's DT menu data contains the print entry. It returns False only
    ''' after logging an exception.
    ''' </summary>
    Private Function LoadSpecificRights() As Boolean
        Dim objMenu As New MenuBLL
        Dim dtAccess As New DataTable
        Dim objGen As New GenFunction

        Try
            ' Hidden first so that users without the menu entry never see the toolbar.
            RunScript("$('#divTools1').css('display', 'none');", True)
            hdnPrintRights.Value = 0

            ' The menu data is looked up by the session's HoCode, UserCode and UserName for module
            ' "DT" with "S".
            dtAccess = objMenu.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "DT", "S", "")
            If dtAccess.Rows.Count > 0 Then
                For Each dr As DataRow In dtAccess.Select()
                    ' IIf turns a DBNull CMENU_UNIQUEID into "" before comparing. The loop does
                    ' not stop at a match, and a repeat match only repeats the same effect.
                    If IIf(IsDBNull(dr("CMENU_UNIQUEID")), "", dr("CMENU_UNIQUEID")) = "DTIPPROGNTPRINT" Then
                        ' This block is registered after the hide script, so on the client it runs
                        ' later and its display:block wins.
                        RunScript("$('#divTools1').css('display', 'block');", True)
                        hdnPrintRights.Value = 1
                    End If
                Next
            End If

            Return True
        Catch ex As Exception
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Assembles four dashboard sections into divPnotes: admission notes for this IP number,
    ''' consultation and progress notes split from one patient-wide fetch, and a care-plan table
    ''' from a fresh fetch. On error it logs and leaves divPnotes unchanged.
    ''' </summary>
    Function LoadProgressNotes() As String
        Dim objIpRoundsBll As New Cylaza.Mediware.CAS.Domain.IpPatientRoundsBLL
        Dim dtRoundsdata As New DataTable
        Dim sb As New System.Text.StringBuilder()
        Dim objset As DoctorSettingsDto
        Dim objGen As New GenFunction

        Try
            ' Only EnableTextSelection is used from these settings, to add the selectdashBoard
            ' class to each section body.
            objset = New Cylaza.Mediware.CAS.Domain.SettingsBLL().GetDoctorSettings(Request("DoCode"))
            ' "A" together with ipno limits the first section to admission notes of the current
            ' admission.
            dtRoundsdata = objIpRoundsBll.GetRoundsofDoctor("", Request("pt_no"), 0, "A", Request("ipno"), "", "", "N")
            If Not (dtRoundsdata Is Nothing) Then
                If (dtRoundsdata.Rows.Count > 0) Then
                    sb.AppendLine("<div class='TSDashBoard LGBorder W98'>")
                    sb.AppendLine("<h4>" & "Admission Notes : Doctor " & "</h4>")

                    If objset.EnableTextSelection = True Then
                        sb.AppendLine("<div class='DashContent selectdashBoard' style='margin-bottom: 0px;' >")
                    Else
                        sb.AppendLine("<div class='DashContent' style='margin-bottom: 0px;' >")
                    End If
                    sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'>")
                    sb.AppendLine("<tr>")
                    sb.AppendLine("<td class='TableHead' style='width:12%;'>Date</td>")
                    sb.AppendLine("<td class='TableHead' style='width:12%;'> Rounds Visit Time</td>")
                    sb.AppendLine("<td class='TableHead' style='width:31%;'>Notes</td>")
                    sb.AppendLine("<td class='TableHead' style='width:25%;'>Remarks</td>")
                    sb.AppendLine("<td class='TableHead' style='width:20%;'>Prepared By</td>")
                    sb.AppendLine("</tr>")
                    For Each dr As DataRow In dtRoundsdata.Rows()

                        sb.AppendLine("<tr>")
                        '------------------------ Date---------------------------
                        sb.AppendLine("<td class='TableData'>")
                        ' The date cell prefers IRD_ROUNDSDATE and falls back to VSD_DATE. When
                        ' both are null, the cell is left empty.
                        If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "dd/MM/yyyy"))
                        ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "dd/MM/yyyy"))
                        End If
                        sb.AppendLine("</td>")
                        '------------------------Time------------------------
                        sb.AppendLine("<td class='TableData'>")
                        If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                            ' The time cell uses the same date column as the date cell, formatted
                            ' on a 12-hour clock with AM/PM.
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "hh:mm:ss tt"))
                        ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "hh:mm:ss tt"))
                        End If
                        sb.AppendLine("</td>")
                        '------------------------IRC_REMARKS------------------------
                        sb.AppendLine("<td class='TableData'  style='word-break: break-word;'>")
                        If Not IsDBNull(dr.Item("IRC_REMARKS")) Then
                            ' Free-text columns are HTML-encoded before being inserted into the
                            ' table.
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_REMARKS")))
                        End If
                        sb.AppendLine("</td>")
                        '------------------------Others------------------------

                        sb.AppendLine("<td class='TableData'>")
                        If Not IsDBNull(dr.Item("IRC_PAIN")) Then
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_PAIN")) & ",")
                        End If
                        If Not IsDBNull(dr.Item("IRC_SLEEP")) Then
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_SLEEP")) & ",")
                        End If
                        If Not IsDBNull(dr.Item("IRC_MOTION")) Then
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_MOTION")) & ",")
                        End If
                        If Not IsDBNull(dr.Item("IRC_URINE")) Then
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_URINE")) & ",")
                        End If
                        If Not IsDBNull(dr.Item("IRC_DRAINAGE")) Then
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRAINAGE")) & ",")
                        End If
                        ' Drainage volume: a null value appends a lone ",", 0 or less appends
                        ' nothing, and 150 appends " - 150 ML,".
                        If Not IsDBNull(dr.Item("IRN_DRAINAGEVOL")) Then
                            If dr.Item("IRN_DRAINAGEVOL") > 0 Then
                                sb.AppendLine(" - " & dr.Item("IRN_DRAINAGEVOL") & " ML,")
                            End If
                        Else
                            sb.AppendLine(",")
                        End If
                        If Not IsDBNull(dr.Item("IRC_DRESSING")) Then
                            sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRESSING")) & "")
                        End If
                        sb.AppendLine("</b> ")
                        sb.AppendLine("</td>")
                        '------------------------Prepared by------------------------
                        sb.AppendLine("<td class='TableData'>")
                        If Not IsDBNull(dr.Item("DOC_NAME")) Then
                            sb.AppendLine(dr.Item("DOC_NAME"))
                        End If
                        sb.AppendLine("</td>")
                        '------------------------END------------------------
                        sb.AppendLine("</tr>")

                    Next

                    sb.AppendLine("</table>")
                End If
            End If

            ' The two closing divs are written only when rows existed, matching the conditions
            ' under which the section was opened.
            If dtRoundsdata.Rows.Count > 0 Then

                sb.AppendLine("</div>")
                sb.AppendLine("</div>")
            End If

            dtRoundsdata.Clear()

            ' One patient-wide "S" fetch without an IP number feeds both the consultation (C) and
            ' progress (P) sections.
            dtRoundsdata = objIpRoundsBll.GetRoundsofDoctor("", Request("pt_no"), 0, "S", "", "", "", "N")

            Dim dtConsult As New DataTable
            If Not (dtRoundsdata Is Nothing) Then
                If (dtRoundsdata.Rows.Count > 0) Then
                    ' The Length check comes first because CopyToDataTable throws on an empty row
                    ' array.
                    If dtRoundsdata.Select("IRC_NOTETYPE in ('C')", "").Length > 0 Then
                        ' Sorted by VSD_DATE, then by IRD_ROUNDSDATE, both newest first.
                        dtConsult = dtRoundsdata.Select("IRC_NOTETYPE in ('C')", "VSD_DATE DESC,IRD_ROUNDSDATE DESC").CopyToDataTable
                    Else
                        dtConsult.Clear()
                    End If
                    If Not dtConsult Is Nothing Then
                        If dtConsult.Rows.Count > 0 Then
                            sb.AppendLine("<div class='TSDashBoard LGBorder W98'>")
                            sb.AppendLine("<h4>" & "Consultation Notes : Doctor" & "</h4>")

                            If objset.EnableTextSelection = True Then
                                sb.AppendLine("<div class='DashContent selectdashBoard' style='margin-bottom: 0px;' >")
                            Else
                                sb.AppendLine("<div class='DashContent' style='margin-bottom: 0px;' >")
                            End If
                            sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'>")
                            sb.AppendLine("<tr>")
                            sb.AppendLine("<td class='TableHead' style='width:12%;'>Date</td>")
                            sb.AppendLine("<td class='TableHead' style='width:12%;'> Rounds Visit Time</td>")
                            sb.AppendLine("<td class='TableHead' style='width:31%;'>Notes</td>")
                            sb.AppendLine("<td class='TableHead' style='width:25%;'>Remarks</td>")
                            sb.AppendLine("<td class='TableHead' style='width:20%;'>Prepared By</td>")
                            sb.AppendLine("</tr>")
                            For Each dr As DataRow In dtConsult.Rows()

                                sb.AppendLine("<tr>")
                                '------------------------ Date---------------------------
                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "dd/MM/yyyy"))
                                ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "dd/MM/yyyy"))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------Time------------------------
                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "hh:mm:ss tt"))
                                ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "hh:mm:ss tt"))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------IRC_REMARKS------------------------
                                sb.AppendLine("<td class='TableData'  style='word-break: break-word;'>")
                                If Not IsDBNull(dr.Item("IRC_REMARKS")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_REMARKS")))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------Others------------------------

                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("IRC_PAIN")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_PAIN")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_SLEEP")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_SLEEP")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_MOTION")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_MOTION")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_URINE")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_URINE")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_DRAINAGE")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRAINAGE")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRN_DRAINAGEVOL")) Then
                                    If dr.Item("IRN_DRAINAGEVOL") > 0 Then
                                        sb.AppendLine(" - " & dr.Item("IRN_DRAINAGEVOL") & " ML,")
                                    End If
                                Else
                                    sb.AppendLine(",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_DRESSING")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRESSING")) & "")
                                End If
                                sb.AppendLine("</b> ")
                                sb.AppendLine("</td>")
                                '------------------------Prepared by------------------------
                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("DOC_NAME")) Then
                                    sb.AppendLine(dr.Item("DOC_NAME"))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------END------------------------
                                sb.AppendLine("</tr>")

                            Next

                            sb.AppendLine("</table>")
                        End If
                    End If
                End If
            End If

            ' dtConsult starts as an empty table, so when no consultation rows exist Rows.Count is
            ' 0 and no closing divs are written.
            If dtConsult.Rows.Count > 0 Then

                sb.AppendLine("</div>")
                sb.AppendLine("</div>")
            End If

            Dim dtProgressNotes As New DataTable
            If Not (dtRoundsdata Is Nothing) Then
                If (dtRoundsdata.Rows.Count > 0) Then
                    If dtRoundsdata.Select("IRC_NOTETYPE in ('P')", "").Length > 0 Then
                        dtProgressNotes = dtRoundsdata.Select("IRC_NOTETYPE in ('P')", "VSD_DATE DESC,IRD_ROUNDSDATE DESC").CopyToDataTable
                    Else
                        dtProgressNotes.Clear()
                    End If
                    If Not dtProgressNotes Is Nothing Then
                        If dtProgressNotes.Rows.Count > 0 Then
                            sb.AppendLine("<div class='TSDashBoard LGBorder W98'>")
                            sb.AppendLine("<h4>" & "Progress Notes : Doctor " & "</h4>")

                            If objset.EnableTextSelection = True Then
                                sb.AppendLine("<div class='DashContent selectdashBoard' style='margin-bottom: 0px;' >")
                            Else
                                sb.AppendLine("<div class='DashContent' style='margin-bottom: 0px;' >")
                            End If
                            sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'>")
                            sb.AppendLine("<tr>")
                            sb.AppendLine("<td class='TableHead' style='width:12%;'>Date</td>")
                            sb.AppendLine("<td class='TableHead' style='width:12%;'> Rounds Visit Time</td>")
                            sb.AppendLine("<td class='TableHead' style='width:31%;'>Notes</td>")
                            sb.AppendLine("<td class='TableHead' style='width:25%;'>Remarks</td>")
                            sb.AppendLine("<td class='TableHead' style='width:20%;'>Prepared By</td>")
                            sb.AppendLine("</tr>")
                            ' Progress rows match the other sections except in the remarks cell.
                            ' There ToString turns DBNull into an empty string, and pre-wrap keeps
                            ' the line breaks in the text.
                            For Each dr As DataRow In dtProgressNotes.Rows()

                                sb.AppendLine("<tr>")
                                '------------------------ Date---------------------------
                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "dd/MM/yyyy"))
                                ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "dd/MM/yyyy"))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------Time------------------------
                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "hh:mm:ss tt"))
                                ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                    sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "hh:mm:ss tt"))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------IRC_REMARKS------------------------
                                sb.AppendLine("<td class='TableData'  style='word-break: break-word;white-space:pre-wrap;'>" & HttpUtility.HtmlEncode(dr.Item("IRC_REMARKS").ToString) & "</td>")
                                '------------------------Others------------------------

                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("IRC_PAIN")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_PAIN")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_SLEEP")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_SLEEP")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_MOTION")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_MOTION")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_URINE")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_URINE")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_DRAINAGE")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRAINAGE")) & ",")
                                End If
                                If Not IsDBNull(dr.Item("IRN_DRAINAGEVOL")) Then
                                    If dr.Item("IRN_DRAINAGEVOL") > 0 Then
                                        sb.AppendLine(" - " & dr.Item("IRN_DRAINAGEVOL") & " ML,")
                                    End If
                                Else
                                    sb.AppendLine(",")
                                End If
                                If Not IsDBNull(dr.Item("IRC_DRESSING")) Then
                                    sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRESSING")) & "")
                                End If
                                sb.AppendLine("</b> ")
                                sb.AppendLine("</td>")
                                '------------------------Prepared by------------------------
                                sb.AppendLine("<td class='TableData'>")
                                If Not IsDBNull(dr.Item("DOC_NAME")) Then
                                    sb.AppendLine(dr.Item("DOC_NAME"))
                                End If
                                sb.AppendLine("</td>")
                                '------------------------END------------------------
                                sb.AppendLine("</tr>")

                            Next

                            sb.AppendLine("</table>")
                        End If
                    End If
                End If
            End If

            If dtProgressNotes.Rows.Count > 0 Then

                sb.AppendLine("</div>")
                sb.AppendLine("</div>")
            End If

            ' The care-plan section uses a fresh fetch with the same arguments as the
            ' consultation/progress fetch.
            dtRoundsdata = objIpRoundsBll.GetRoundsofDoctor("", Request("pt_no"), 0, "S", "", "", "", "N")
            If Not (dtRoundsdata Is Nothing) Then
                If (dtRoundsdata.Rows.Count > 0) Then
                    ' The table header is written only when at least one row has diet, a non-zero
                    ' pain score, nutrition, posted-for, desired-outcome or care-plan data.
                    If dtRoundsdata.Select("IRC_DIET is not null or irn_painscore<>0 or irc_nutrition  is not null or irc_posted  is not null or irc_desired  is not null or IRC_CAREPLAN  is not null", "").Length > 0 Then
                        sb.AppendLine("<div class='TSDashBoard LGBorder W98'>")
                        sb.AppendLine("<h4>" & "Care Plan" & "</h4>")
                        If objset.EnableTextSelection = True Then
                            sb.AppendLine("<div class='DashContent selectdashBoard' style='margin-bottom: 0px;' >")
                        Else
                            sb.AppendLine("<div class='DashContent' style='margin-bottom: 0px;' >")
                        End If
                        sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'>")
                        sb.AppendLine("<tr>")
                        sb.AppendLine("<td class='TableHead'>Date</td>")
                        sb.AppendLine("<td class='TableHead'>Rounds Visit Time</td>")
                        sb.AppendLine("<td class='TableHead'>Care Plan</td>")
                        sb.AppendLine("<td class='TableHead'>Diet</td>")
                        sb.AppendLine("<td class='TableHead'>Pain Score</td>")
                        sb.AppendLine("<td class='TableHead'>Nutrition</td>")
                        sb.AppendLine("<td class='TableHead'>Posted For</td>")
                        sb.AppendLine("<td class='TableHead'>Desired Outcome</td>")
                        sb.AppendLine("<td class='TableHead'>Prepared By</td>")
                        sb.AppendLine("</tr>")
                    End If

                    For Each dr As DataRow In dtRoundsdata.Rows()
                        ' The same test as the header filter is applied per row, so only rows with
                        ' some care-plan data become table rows.
                        If (Not IsDBNull(dr.Item("IRC_DIET")) Or Val(dr.Item("irn_painscore")) <> 0 Or Not IsDBNull(dr.Item("irc_nutrition")) Or Not IsDBNull(dr.Item("irc_posted")) Or Not IsDBNull(dr.Item("irc_desired")) Or Not IsDBNull(dr.Item("IRC_CAREPLAN"))) Then
                            sb.AppendLine("<tr>")
                            '------------------------ Date---------------------------
                            sb.AppendLine("<td class='TableData' >")
                            If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "dd/MM/yyyy"))
                            ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "dd/MM/yyyy"))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------Time------------------------
                            sb.AppendLine("<td class='TableData' >")
                            If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "hh:mm:ss tt"))
                            ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "hh:mm:ss tt"))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------CarePlan------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("IRC_CAREPLAN")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_CAREPLAN")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------DIET------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("IRC_DIET")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DIET")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------PainScore------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irn_painscore")) Then
                                ' A pain score of 0 prints nothing, 11 prints "NA", and any other
                                ' value is printed as it stands.
                                If dr.Item("irn_painscore") = 0 Then
                                    sb.AppendLine("")
                                ElseIf dr.Item("irn_painscore") = 11 Then
                                    sb.AppendLine("NA")
                                Else
                                    sb.AppendLine(dr.Item("irn_painscore"))
                                End If

                            End If
                            sb.AppendLine("</td>")
                            '------------------------Nutrition------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irc_nutrition")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("irc_nutrition")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------Posted------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irc_posted")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("irc_posted")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------Irc_desired------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irc_desired")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("irc_desired")))
                            End If
                            sb.AppendLine("</td>")

                            '------------------------Prepared by------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("DOC_NAME")) Then
                                sb.AppendLine(dr.Item("DOC_NAME"))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------END------------------------
                            sb.AppendLine("</tr>")
                        End If
                    Next

                    sb.AppendLine("</table>")
                End If
            End If

            If dtRoundsdata.Rows.Count > 0 Then
                sb.AppendLine("</div>")
                sb.AppendLine("</div>")
            End If

            ' The built HTML is applied only after every section has succeeded. An exception
            ' before this line leaves divPnotes untouched.
            divPnotes.InnerHtml = sb.ToString()

        Catch ex As Exception
            objGen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Page method that returns the edit-history HTML for one note type (P, A or anything else for
    ''' consultation), followed by a struck-through care-plan history. It returns an "Edited Data
    ''' Not found" table when no rows match, and "" on any exception.
    ''' </summary>
    <WebMethod()>
    Public Shared Function LoadProgressNotesHistory(ptno As String, ipno As String, type As String, opnkey As String) As String
        Dim objIpRoundsBll As New Cylaza.Mediware.CAS.Domain.IpPatientRoundsBLL
        Dim dtRoundsdata As New DataTable
        Dim sb As New System.Text.StringBuilder()
        Dim objset As DoctorSettingsDto = New DoctorSettingsDto
        Dim strHTML As String = ""
        Dim objGen As New GenFunction
        Dim heading As String = ""
        Dim objIpConsult As New Cylaza.Mediware.CAS.Core.IPConsultDto()
        Dim objIpbll As New Cylaza.Mediware.CAS.Domain.IPConsultBLL()
        Try
            ' A positive opnkey, such as "12", loads that consultation and fetches its history by
            ' OpnKey and PatientNo. An empty or "0" opnkey fetches by ptno, type and ipno instead.
            If Val(opnkey) > 0 Then

                objIpConsult = objIpbll.GetIPConsultation(Val(opnkey))
                dtRoundsdata = objIpRoundsBll.GetRoundsNotesHistory(objIpConsult.OpnKey, objIpConsult.PatientNo, 0, "", "", "", "", "N")
            Else
                dtRoundsdata = objIpRoundsBll.GetRoundsNotesHistory("", ptno, 0, type, ipno, "", "", "N")
            End If
            Dim notedate As Date
            Dim prevNoteDate As Date
            ' Any type other than "P" or "A" gets the consultation heading.
            If type = "P" Then
                heading = "Progress Notes : Doctor"
            ElseIf type = "A" Then
                ' For admission notes the rows are fetched again by patient, type and IP number.
                ' This replaces any rows fetched by opnkey.
                dtRoundsdata = objIpRoundsBll.GetRoundsNotesHistory("", ptno, 0, type, ipno, "", "", "N")
                heading = "Admission Notes : Doctor"
            Else
                heading = "Consultation Notes : Doctor"
            End If
            If Not (dtRoundsdata Is Nothing) AndAlso (dtRoundsdata.Rows.Count > 0) Then

                ' Single quotes in type are doubled for the DataTable filter literal, so "P" gives
                ' IRC_NOTETYPE='P' and a value like a'b gives 'a''b'.
                If dtRoundsdata.Select("IRC_NOTETYPE='" & Replace(type, "'", "''") & "'").Length > 0 Then
                    dtRoundsdata = dtRoundsdata.Select("IRC_NOTETYPE='" & Replace(type, "'", "''") & "'").CopyToDataTable
                Else
                    dtRoundsdata.Clear()
                    strHTML = "<table class='TableData FS11 TableDataHover' style='width: 100%;'><tr><td>Edited Data Not found</td></tr></table>"
                    ' This early return skips the care-plan history entirely.
                    Return strHTML
                End If

                sb.AppendLine("<div class='TSDashBoard LGBorder W98'>")
                sb.AppendLine("<h4>" & heading & "</h4>")

                If objset.EnableTextSelection = True Then
                    sb.AppendLine("<div class='DashContent selectdashBoard' style='margin-bottom: 0px;' >")
                Else
                    sb.AppendLine("<div class='DashContent' style='margin-bottom: 0px;' >")
                End If
                sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'>")
                sb.AppendLine("<tr>")
                ' Compared with LoadProgressNotes, two columns are added: the edit time and the
                ' user who edited.
                sb.AppendLine("<td class='TableHead' style='width:8%;'>Date</td>")
                sb.AppendLine("<td class='TableHead' style='width:8%;'> Rounds Visit Time</td>")
                sb.AppendLine("<td class='TableHead' style='width:31%;'>Notes</td>")
                sb.AppendLine("<td class='TableHead' style='width:20%;'>Remarks</td>")
                sb.AppendLine("<td class='TableHead' style='width:15%;'>Prepared By</td>")
                sb.AppendLine("<td class='TableHead' style='width:8%;'>Edited Date</td>")
                sb.AppendLine("<td class='TableHead' style='width:10%;'>Edited By</td>")
                sb.AppendLine("</tr>")
                ' Rows are grouped visually: the date and time cells are filled only when a row's
                ' note date differs from the previous row's note date. Otherwise both cells are
                ' left blank.
                For Each dr As DataRow In dtRoundsdata.Rows()

                    sb.AppendLine("<tr >")
                    '------------------------- Date---------------------------

                    If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                        notedate = dr.Item("IRD_ROUNDSDATE")
                    ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                        notedate = dr.Item("VSD_DATE")
                    End If
                    ' prevNoteDate starts at Date.MinValue, so the first row shows its date unless
                    ' both date columns are null. The comparison includes the time, so two notes
                    ' on the same day at different times both show.
                    If Not (notedate = prevNoteDate) Then
                        sb.AppendLine("<td class='TableData'>")
                        If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "dd/MM/yyyy"))
                            notedate = CDate(dr.Item("IRD_ROUNDSDATE"))
                        ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "dd/MM/yyyy"))
                            notedate = CDate(dr.Item("VSD_DATE"))
                        End If
                        sb.AppendLine("</td>")
                        '------------------------Time------------------------
                        sb.AppendLine("<td class='TableData'>")
                        If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "hh:mm:ss tt"))
                        ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                            sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "hh:mm:ss tt"))
                        End If
                        sb.AppendLine("</td>")
                    Else
                        sb.AppendLine("<td class='TableData'>")
                        sb.AppendLine("</td>")
                        sb.AppendLine("<td class='TableData'>")
                        sb.AppendLine("</td>")
                    End If
                    '------------------------IRC_REMARKS------------------------
                    sb.AppendLine("<td class='TableData'  style='word-break: break-word;text-decoration: line-through;'>")
                    ' The remarks and notes cells are struck through to mark these rows as edit
                    ' history.
                    If Not IsDBNull(dr.Item("IRC_REMARKS")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_REMARKS")))
                    End If
                    sb.AppendLine("</td>")
                    '------------------------Others------------------------

                    sb.AppendLine("<td class='TableData' style='word-break: break-word;text-decoration: line-through;'>")
                    If Not IsDBNull(dr.Item("IRC_PAIN")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_PAIN")) & ",")
                    End If
                    If Not IsDBNull(dr.Item("IRC_SLEEP")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_SLEEP")) & ",")
                    End If
                    If Not IsDBNull(dr.Item("IRC_MOTION")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_MOTION")) & ",")
                    End If
                    If Not IsDBNull(dr.Item("IRC_URINE")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_URINE")) & ",")
                    End If
                    If Not IsDBNull(dr.Item("IRC_DRAINAGE")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRAINAGE")) & ",")
                    End If
                    If Not IsDBNull(dr.Item("IRN_DRAINAGEVOL")) Then
                        If dr.Item("IRN_DRAINAGEVOL") > 0 Then
                            sb.AppendLine(" - " & dr.Item("IRN_DRAINAGEVOL") & " ML,")
                        End If
                    Else
                        sb.AppendLine(",")
                    End If
                    If Not IsDBNull(dr.Item("IRC_DRESSING")) Then
                        sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DRESSING")) & "")
                    End If
                    sb.AppendLine("</b> ")
                    sb.AppendLine("</td>")
                    '------------------------Prepared by------------------------
                    sb.AppendLine("<td class='TableData'>")
                    If Not IsDBNull(dr.Item("DOC_NAME")) Then
                        sb.AppendLine(dr.Item("DOC_NAME"))
                    End If
                    sb.AppendLine("</td>")
                    '------------------------Edited date------------------------
                    If Not IsDBNull(dr.Item("IRD_LOGDATE")) Then
                        ' The edit time comes from IRD_LOGDATE with date and 12-hour time; a null
                        ' gives an empty cell.
                        sb.AppendLine("<td>" & objGen.GetDateString(CDate(dr.Item("IRD_LOGDATE")), "dd/MM/yyyy hh:mm:ss tt") & "</td>")
                    Else
                        sb.AppendLine("<td></td>")
                    End If

                    '------------------------Edited User------------------------
                    sb.AppendLine("<td>" & dr("UserName").ToString & "</td>")
                    sb.AppendLine("</tr>")
                    ' When both date columns are null, notedate keeps the previous row's value, so
                    ' that row is treated as having the same date and its cells stay blank.
                    prevNoteDate = notedate

                Next

                sb.AppendLine("</table>")
            Else
                ' No history rows at all produces the same "Edited Data Not found" table, but here
                ' processing continues to the care-plan part.
                sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'><tr><td>Edited Data Not found</td></tr></table>")
            End If
            If dtRoundsdata.Rows.Count > 0 Then

                sb.AppendLine("</div>")
                sb.AppendLine("</div>")
            End If

            ' The care-plan history is fetched by the consultation's OpnKey and PatientNo held in
            ' objIpConsult, whatever type was requested.
            dtRoundsdata = objIpRoundsBll.GetRoundsNotesHistory(objIpConsult.OpnKey, objIpConsult.PatientNo, 0, "", "", "", "", "N")
            If Not (dtRoundsdata Is Nothing) Then
                If (dtRoundsdata.Rows.Count > 0) Then
                    If dtRoundsdata.Select("IRC_DIET is not null or irn_painscore<>0 or irc_nutrition  is not null or irc_posted  is not null or irc_desired  is not null or IRC_CAREPLAN  is not null", "").Length > 0 Then
                        sb.AppendLine("<div class='TSDashBoard LGBorder W98'>")
                        sb.AppendLine("<h4>" & "Care Plan" & "</h4>")
                        If objset.EnableTextSelection = True Then
                            sb.AppendLine("<div class='DashContent selectdashBoard' style='margin-bottom: 0px;' >")
                        Else
                            sb.AppendLine("<div class='DashContent' style='margin-bottom: 0px;' >")
                        End If
                        sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width: 100%;'>")
                        sb.AppendLine("<tr>")
                        sb.AppendLine("<td class='TableHead'>Date</td>")
                        sb.AppendLine("<td class='TableHead'>Rounds Visit Time</td>")
                        sb.AppendLine("<td class='TableHead'>Care Plan</td>")
                        sb.AppendLine("<td class='TableHead'>Diet</td>")
                        sb.AppendLine("<td class='TableHead'>Pain Score</td>")
                        sb.AppendLine("<td class='TableHead'>Nutrition</td>")
                        sb.AppendLine("<td class='TableHead'>Posted For</td>")
                        sb.AppendLine("<td class='TableHead'>Desired Outcome</td>")
                        sb.AppendLine("<td class='TableHead'>Prepared By</td>")
                        sb.AppendLine("</tr>")
                    End If

                    For Each dr As DataRow In dtRoundsdata.Rows()
                        If (Not IsDBNull(dr.Item("IRC_DIET")) Or Val(dr.Item("irn_painscore")) <> 0 Or Not IsDBNull(dr.Item("irc_nutrition")) Or Not IsDBNull(dr.Item("irc_posted")) Or Not IsDBNull(dr.Item("irc_desired")) Or Not IsDBNull(dr.Item("IRC_CAREPLAN"))) Then
                            ' Every care-plan history row gets the ClsItemStrike class, so styling
                            ' can mark it as a past version.
                            sb.AppendLine("<tr class='ClsItemStrike'>")
                            '------------------------ Date---------------------------
                            sb.AppendLine("<td class='TableData' >")
                            If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "dd/MM/yyyy"))
                            ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "dd/MM/yyyy"))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------Time------------------------
                            sb.AppendLine("<td class='TableData' >")
                            If Not IsDBNull(dr.Item("IRD_ROUNDSDATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("IRD_ROUNDSDATE")), "hh:mm:ss tt"))
                            ElseIf Not IsDBNull(dr.Item("VSD_DATE")) Then
                                sb.AppendLine(objGen.GetDateString(CDate(dr.Item("VSD_DATE")), "hh:mm:ss tt"))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------CarePlan------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("IRC_CAREPLAN")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_CAREPLAN")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------DIET------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("IRC_DIET")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("IRC_DIET")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------PainScore------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irn_painscore")) Then
                                If dr.Item("irn_painscore") = 0 Then
                                    sb.AppendLine("")
                                ElseIf dr.Item("irn_painscore") = 11 Then
                                    sb.AppendLine("NA")
                                Else
                                    sb.AppendLine(dr.Item("irn_painscore"))
                                End If

                            End If
                            sb.AppendLine("</td>")
                            '------------------------Nutrition------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irc_nutrition")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("irc_nutrition")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------Posted------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irc_posted")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("irc_posted")))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------Irc_desired------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("irc_desired")) Then
                                sb.AppendLine(HttpUtility.HtmlEncode(dr.Item("irc_desired")))
                            End If
                            sb.AppendLine("</td>")

                            '------------------------Prepared by------------------------
                            sb.AppendLine("<td class='TableData'>")
                            If Not IsDBNull(dr.Item("DOC_NAME")) Then
                                sb.AppendLine(dr.Item("DOC_NAME"))
                            End If
                            sb.AppendLine("</td>")
                            '------------------------END------------------------
                            sb.AppendLine("</tr>")
                        End If
                    Next

                    sb.AppendLine("</table>")
                End If
            End If
            If dtRoundsdata.Rows.Count > 0 Then

                sb.AppendLine("</div>")
                sb.AppendLine("</div>")
            End If
            strHTML = sb.ToString()

        Catch ex As Exception
            Dim objGenLog As New GenFunction
            objGenLog.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            ' On any exception the caller receives an empty string rather than partial HTML.
            strHTML = ""
        End Try
        Return strHTML
    End Function

End Class
