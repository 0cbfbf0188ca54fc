Option Strict On
Option Explicit On

Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
Public Class emr_iptreatmentsummary_aspx
    Inherits Global.EMR_IPTreatmentSummary
    Implements System.Web.SessionState.IRequiresSessionState

    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/EMR/IPTreatmentSummary.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/EMR/IPTreatmentSummary.aspx"
            dependencies(1) = "~/EMR/IPTreatmentSummary.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim ctrl As New ScriptManager()
        ScriptManager1 = ctrl
        ctrl.ID = "ScriptManager1"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlspnDate() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("span")
        spnDate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "padding-left: 5px;" & vbCrLf & "                    color: white;")
        ctrl.ID = "spnDate"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlspnDoctor() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("span")
        spnDoctor = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "padding-left: 5px; color: white;")
        ctrl.ID = "spnDoctor"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlspnAdmitDate() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("span")
        spnAdmitDate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "padding-left: 5px; color: white;")
        ctrl.ID = "spnAdmitDate"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlSpnHospitalHead() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("span")
        SpnHospitalHead = ctrl
        ctrl.ID = "SpnHospitalHead"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "font-size: 12px;" & vbCrLf & "                                        color: #E0E0E0; font-weight: normal;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Hospital/Clinic:"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlSpnHospital() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("span")
        SpnHospital = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "padding-left: 5px;" & vbCrLf & "                                            color: white; font-size: 12px;")
        ctrl.ID = "SpnHospital"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnparentDocCode() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnparentDocCode = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnparentDocCode"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnPrintRights() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnPrintRights = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnPrintRights"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivViewVisitDates() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divViewVisitDates = ctrl
        ctrl.ID = "divViewVisitDates"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGShadow LGBorder")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "overflow-y: scroll;" & vbCrLf & "                position: absolute")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlAdmissionDate() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("h2")
        AdmissionDate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "DTitle")
        ctrl.ID = "AdmissionDate"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlAdmittedDoctor() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("span")
        AdmittedDoctor = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "DDTitle")
        ctrl.ID = "AdmittedDoctor"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlIPAdmissionDateSelDiv() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        IPAdmissionDateSelDiv = ctrl
        ctrl.ID = "IPAdmissionDateSelDiv"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: none")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 385, True))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlIPDateSelDiv() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        IPDateSelDiv = ctrl
        ctrl.ID = "IPDateSelDiv"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhidTreatmentFDate() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidTreatmentFDate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidTreatmentFDate"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhidTreatmentTDate() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidTreatmentTDate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidTreatmentTDate"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhidEntdate() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidEntdate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidEntdate"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhidOpnKey() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidOpnKey = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidOpnKey"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhidLoadSignficdata() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hidLoadSignficdata = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidLoadSignficdata"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnShowSignificantData() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnShowSignificantData = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnShowSignificantData"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnSignificantDataTitle() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnSignificantDataTitle = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnSignificantDataTitle"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivTreatmentPacs() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divTreatmentPacs = ctrl
        ctrl.ID = "divTreatmentPacs"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "float: right; padding-right: 3px;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlDivReferrence() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        DivReferrence = ctrl
        ctrl.ID = "DivReferrence"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 32%; color: black;")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGBorder")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivmaintitle() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divmaintitle = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "MainTitle")
        ctrl.ID = "divmaintitle"
        ctrl.Visible = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlhdnDocSelEnable() As HtmlInputHidden
        Dim ctrl As New HtmlInputHidden()
        hdnDocSelEnable = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnDocSelEnable"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlSummaryDiv() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        SummaryDiv = ctrl
        ctrl.ID = "SummaryDiv"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "border: none; width: 100%; box-sizing: border-box; padding: 0px;" & vbCrLf & "        margin-top: 45px;")
        Dim ctlSpnDate, ctlAdmittedDoctor, ctlIPAdmissionDateSelDiv, ctlIPDateSelDiv As HtmlGenericControl
        Dim ctlHidTreatmentFDate, ctlHidTreatmentTDate, ctlHidEntdate, ctlHidOpnKey, ctlHidLoadSignficdata, ctlHdnShowSignificantData, ctlHdnSignificantDataTitle As HtmlInputHidden
        Dim ctlSpnDoctor, ctlDivTreatmentPacs, ctlDivReferrence, ctlDivMainTitle As HtmlGenericControl
        Dim ctlHdnDocSelEnable As HtmlInputHidden
        Dim ctlSpnAdmitDate, ctlSpnHospitalHead, ctlSpnHospital As HtmlGenericControl
        Dim ctlHdnParentDocCode, ctlHdnPrintRights As HtmlInputHidden
        Dim ctlDivViewVisitDates, ctlAdmissionDate As HtmlGenericControl
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(385, 889, True))
        ctlSpnDate = __BuildControlspnDate()
        parser.AddParsedSubObject(ctlSpnDate)
        parser.AddParsedSubObject(New LiteralControl(" <span id=""spnDocCaption"" style=""color: #E0E0E0;" & vbCrLf & "                        font-weight: normal;"">Doctor :</span>"))
        ctlSpnDoctor = __BuildControlspnDoctor()
        parser.AddParsedSubObject(ctlSpnDoctor)
        parser.AddParsedSubObject(New LiteralControl(" <span style=""color: #E0E0E0; font-weight: normal;"">" & vbCrLf & "                                Admit Date :</span>"))
        ctlSpnAdmitDate = __BuildControlspnAdmitDate()
        parser.AddParsedSubObject(ctlSpnAdmitDate)
        parser.AddParsedSubObject(New LiteralControl(" "))
        ctlSpnHospitalHead = __BuildControlSpnHospitalHead()
        parser.AddParsedSubObject(ctlSpnHospitalHead)
        ctlSpnHospital = __BuildControlSpnHospital()
        parser.AddParsedSubObject(ctlSpnHospital)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        ctlHdnParentDocCode = __BuildControlhdnparentDocCode()
        parser.AddParsedSubObject(ctlHdnParentDocCode)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        ctlHdnPrintRights = __BuildControlhdnPrintRights()
        parser.AddParsedSubObject(ctlHdnPrintRights)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1274, 365, True))
        ctlDivViewVisitDates = __BuildControldivViewVisitDates()
        parser.AddParsedSubObject(ctlDivViewVisitDates)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1639, 857, True))
        ctlAdmissionDate = __BuildControlAdmissionDate()
        parser.AddParsedSubObject(ctlAdmissionDate)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div style=""float: left;"">" & vbCrLf & "                        "))
        ctlAdmittedDoctor = __BuildControlAdmittedDoctor()
        parser.AddParsedSubObject(ctlAdmittedDoctor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "                <div class=""Clear"">" & vbCrLf & "                </div>" & vbCrLf & "                "))
        ctlIPAdmissionDateSelDiv = __BuildControlIPAdmissionDateSelDiv()
        parser.AddParsedSubObject(ctlIPAdmissionDateSelDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        ctlIPDateSelDiv = __BuildControlIPDateSelDiv()
        parser.AddParsedSubObject(ctlIPDateSelDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            </div>" & vbCrLf & "            "))
        ctlHidTreatmentFDate = __BuildControlhidTreatmentFDate()
        parser.AddParsedSubObject(ctlHidTreatmentFDate)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ctlHidTreatmentTDate = __BuildControlhidTreatmentTDate()
        parser.AddParsedSubObject(ctlHidTreatmentTDate)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ctlHidEntdate = __BuildControlhidEntdate()
        parser.AddParsedSubObject(ctlHidEntdate)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ctlHidOpnKey = __BuildControlhidOpnKey()
        parser.AddParsedSubObject(ctlHidOpnKey)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        ctlHidLoadSignficdata = __BuildControlhidLoadSignficdata()
        parser.AddParsedSubObject(ctlHidLoadSignficdata)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        "))
        ctlHdnShowSignificantData = __BuildControlhdnShowSignificantData()
        parser.AddParsedSubObject(ctlHdnShowSignificantData)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        ctlHdnSignificantDataTitle = __BuildControlhdnSignificantDataTitle()
        parser.AddParsedSubObject(ctlHdnSignificantDataTitle)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2496, 647, True))
        ctlDivTreatmentPacs = __BuildControldivTreatmentPacs()
        parser.AddParsedSubObject(ctlDivTreatmentPacs)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        "))
        ctlDivReferrence = __BuildControlDivReferrence()
        parser.AddParsedSubObject(ctlDivReferrence)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        ctlDivMainTitle = __BuildControldivmaintitle()
        parser.AddParsedSubObject(ctlDivMainTitle)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3143, 348, True))
        ctlHdnDocSelEnable = __BuildControlhdnDocSelEnable()
        parser.AddParsedSubObject(ctlHdnDocSelEnable)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3491, 1792, True))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivPnotes() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divPnotes = ctrl
        ctrl.ID = "divPnotes"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; height: 86vh; float: left; box-sizing: border-box;" & vbCrLf & "            border: 1px solid #dedede; ")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivProgressData() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        divProgressData = ctrl
        ctrl.ID = "divProgressData"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100%; height: 75vh; float: left; box-sizing: border-box;" & vbCrLf & "            border: 1px solid #dedede;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlForm
        Dim form As New HtmlForm()
        Dim ctlScriptManager As ScriptManager
        Dim ctlSummaryDiv, ctlDivPnotes, ctlDivProgressData As HtmlGenericControl
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        ctlScriptManager = __BuildControlScriptManager1()
        parser.AddParsedSubObject(ctlScriptManager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <iframe id=""divTreatmentprintpage"" style=""display: none"" class=""LGShadow"" src=""../html/PageLoad.html"">" & vbCrLf & "    </iframe>" & vbCrLf & "   " & vbCrLf & "    "))
        ctlSummaryDiv = __BuildControlSummaryDiv()
        parser.AddParsedSubObject(ctlSummaryDiv)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <!-- End Dashboard -->" & vbCrLf & "    <div id=""divPrevData"" style=""box-sizing: border-box;display:none;"">" & vbCrLf & "        "))
        ctlDivPnotes = __BuildControldivPnotes()
        parser.AddParsedSubObject(ctlDivPnotes)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""divLoadProgressHistory"" style=""box-sizing: border-box;display:none;"">" & vbCrLf & "        "))
        ctlDivProgressData = __BuildControldivProgressData()
        parser.AddParsedSubObject(ctlDivProgressData)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
        Return form
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As emr_iptreatmentsummary_aspx)
        InitializeCulture()
        Dim form As HtmlForm = __BuildControl__control2()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(form)
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 5283, 6432, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("PopupOP")))
        __w.Write("' == ""Y"") {" & vbCrLf & "                $('#DivRightCloseButton,.TitleDisplay').hide();" & vbCrLf & "                $(""#SummaryDiv"").css(""margin-top"", ""10px"");" & vbCrLf & "            }" & vbCrLf & "            if ('")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AllData")))
        __w.Write("' == ""Y"") {" & vbCrLf & "                $(""#topbar"").hide();" & vbCrLf & "            }" & vbCrLf & "        }" & vbCrLf & vbCrLf & "        function CheckPopup() {" & vbCrLf & "            if ('")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Popup")))
        __w.Write("' == ""Y"") {" & vbCrLf & "                $('#DivRightCloseButton').show();" & vbCrLf & "            }" & vbCrLf & "            else if ('")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("cModule")))
        Me.WriteUTF8ResourceString(__w, 11715, 1369, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 13084, 1758, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OPIP")))
        __w.Write("' + ""&AdmitDate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + ""&CvSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CvSlno")))
        __w.Write("' + ""&TrSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("TrSlno")))
        __w.Write("' + ""&Oraconn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Oraconn")))
        __w.Write("' + ""&PrescCapital="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("PrescCapital")))
        __w.Write("' + ""&AlertType="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AlertType")))
        __w.Write("' + ""&CallModule="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallModule")))
        __w.Write("' + ""&AllData="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AllData")))
        Me.WriteUTF8ResourceString(__w, 14842, 1211, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 16053, 550, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&Page=Treatment&Fdate="" + $(this).attr(""data-visitdate"") + ""&Tdate="" + $(this).attr(""data-visitdate"") + ""&CallFrom=PNS&AllResult=Y"" + ""&OraConn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OraConn")))
        Me.WriteUTF8ResourceString(__w, 16603, 739, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CModule")))
        Me.WriteUTF8ResourceString(__w, 17342, 6397, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("NurseNotePopup")))
        Me.WriteUTF8ResourceString(__w, 23739, 1362, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 25101, 682, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CModule")))
        Me.WriteUTF8ResourceString(__w, 25783, 544, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&Page=Treatment&Fdate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        Me.WriteUTF8ResourceString(__w, 26327, 594, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CModule")))
        Me.WriteUTF8ResourceString(__w, 26921, 548, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&Page=Treatment&Fdate="" + $(""#hidEntdate"").val() + ""&Tdate="" + $(""#hidEntdate"").val() + ""&From=TREATMENT"" + ""&CallFrom=PNS&AllResult=Y"" + ""&OraConn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OraConn")))
        Me.WriteUTF8ResourceString(__w, 27469, 582, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CModule")))
        Me.WriteUTF8ResourceString(__w, 28051, 550, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&Page=Treatment&Fdate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + ""&Tdate="" + $(""#hidTreatmentTDate"").val() + ""&From=TREATMENT"" + ""&CallFrom=PNS&AllResult=Y"" + ""&OraConn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OraConn")))
        Me.WriteUTF8ResourceString(__w, 28601, 589, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CModule")))
        Me.WriteUTF8ResourceString(__w, 29190, 586, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&Fdate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        Me.WriteUTF8ResourceString(__w, 29776, 845, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + '&AdmitDate=' + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + '&docode=' + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("docode")))
        Me.WriteUTF8ResourceString(__w, 30621, 6754, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Cmodule")))
        __w.Write("' == 'DT') {" & vbCrLf & "                    var url = ""../EMR/PatientFileAttachment.aspx?Type=Report&Pt_No="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&CvSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CvSlno")))
        __w.Write("' + ""&TrSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("TrSlno")))
        __w.Write("' + ""&OPIP=IP&MenuId="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("MenuId")))
        __w.Write("' + ""&FromModule=DT&CallFrom=PrNotes&Popup=Y"";" & vbCrLf & "                }" & vbCrLf & "                else {" & vbCrLf & "                    var url = ""../EMR/PatientFileAttachment.aspx?Type=Report&Pt_No="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + ipno + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&CvSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CvSlno")))
        __w.Write("' + ""&TrSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("TrSlno")))
        __w.Write("' + ""&OPIP=IP&MenuId="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("MenuId")))
        __w.Write("' + ""&CallFrom=PrNotes"" + ""&Cmodule="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Cmodule")))
        Me.WriteUTF8ResourceString(__w, 37375, 2354, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Cmodule")))
        __w.Write("';" & vbCrLf & "                if (cmodule != '' && cmodule != undefined) {" & vbCrLf & vbCrLf & "                }" & vbCrLf & "                else {" & vbCrLf & "                    cmodule = '';" & vbCrLf & "                }" & vbCrLf & "                var curStatus = '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IPCCurStatus")))
        Me.WriteUTF8ResourceString(__w, 39729, 301, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Pt_NO")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&IPNo="" + ipno + ""&CallFrom=PNS"" + ""&AdmitDate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        Me.WriteUTF8ResourceString(__w, 40030, 1255, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Cmodule")))
        __w.Write("';" & vbCrLf & "                if (cmodule != '' && cmodule != undefined) {" & vbCrLf & vbCrLf & "                }" & vbCrLf & "                else {" & vbCrLf & "                    cmodule = '';" & vbCrLf & "                }" & vbCrLf & "                var curStatus = '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IPCCurStatus")))
        __w.Write("';" & vbCrLf & "                if (curStatus != '' && curStatus != undefined) {" & vbCrLf & vbCrLf & "                } else {" & vbCrLf & "                    curStatus = """";" & vbCrLf & "                }" & vbCrLf & vbCrLf & "                var url = ""../NS/NSPrintPreview.aspx?Page=BLOODSUGARCHART&PT_NO="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Pt_NO")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&IPNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&CallFrom=PNS"" + ""&AdmitDate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        Me.WriteUTF8ResourceString(__w, 41285, 9613, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CModule")))
        Me.WriteUTF8ResourceString(__w, 50898, 2928, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        Me.WriteUTF8ResourceString(__w, 53826, 3774, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 57600, 776, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&DoCode="" + $('#hdnVisitKey', '#divViewVisitDates:first').attr(""data-docode"") + ""&opn_key="" + $('#hdnVisitKey', '#divViewVisitDates:first').val() + ""&IpDate="" + $('#hidTreatmentTDate').val() + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&Mode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OPIP")))
        __w.Write("' + ""&AdmitDate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + ""&CvSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CvSlno")))
        __w.Write("' + ""&TrSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("TrSlno")))
        __w.Write("' + ""&Oraconn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Oraconn")))
        __w.Write("' + ""&PrescCapital="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("PrescCapital")))
        __w.Write("' + ""&AlertType="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AlertType")))
        __w.Write("' + ""&CallModule="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallModule")))
        __w.Write("' + ""&AllData="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AllData")))
        Me.WriteUTF8ResourceString(__w, 58376, 306, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&VisitNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("VisitNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&VisitDate="" + $('#hidTreatmentTDate').val() + ""&Page=IPTreatment"" + ""&CallFrom=PNS"" + ""&Fdate="" + '")
        __w.Write(System.DateTime.Today.AddDays(-2.0).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture))
        __w.Write("' + ""&Tdate="" + '")
        __w.Write(System.DateTime.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture))
        Me.WriteUTF8ResourceString(__w, 58682, 314, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&VisitNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("VisitNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&VisitDate="" + $('#hidTreatmentTDate').val() + ""&Page=Treatment&Fdate="" + $(""#hidTreatmentFDate"").val() + ""&Tdate="" + $(""#hidTreatmentTDate"").val() + ""&From=TREATMENT"" + ""&CallFrom=PNS&AllResult=Y"" + ""&OraConn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OraConn")))
        Me.WriteUTF8ResourceString(__w, 58996, 1225, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        Me.WriteUTF8ResourceString(__w, 60221, 287, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OPIP")))
        __w.Write("' + ""&AdmitDate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + ""&CvSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CvSlno")))
        __w.Write("' + ""&TrSlno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("TrSlno")))
        __w.Write("' + ""&Oraconn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Oraconn")))
        __w.Write("' + ""&PrescCapital="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("PrescCapital")))
        __w.Write("' + ""&AlertType="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AlertType")))
        __w.Write("' + ""&CallModule="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallModule")))
        __w.Write("' + ""&AllData="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AllData")))
        Me.WriteUTF8ResourceString(__w, 60508, 716, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 61224, 539, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&IpNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&DoCode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + ""&AdmitDate="" + $('#hidTreatmentTDate').val() + ""&Page=Treatment&Fdate="" + $(""#hidEntdate"").val() + ""&Tdate="" + $(""#hidEntdate"").val() + ""&From=TREATMENT"" + ""&CallFrom=PNS&AllResult=Y"" + ""&OraConn="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("OraConn")))
        Me.WriteUTF8ResourceString(__w, 61763, 1094, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + '&opn_key=' + $('#hidOpnKey').val() + '&DoCode=' + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        __w.Write("' + '&IpDate=' + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + '&IPNO=' + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("ipno")))
        __w.Write("' + '&PrintFrom=IP' + '&Callfrom=IPPrint' + ""&Cmodule="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("Cmodule")))
        __w.Write("' + '&Popup=Y' + ""&AdmitDate="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
        __w.Write("' + ""&AllData="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("AllData")))
        Me.WriteUTF8ResourceString(__w, 62857, 4699, True)
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("IpNo")))
        __w.Write("' + ""&ptno="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
        __w.Write("' + ""&OPIP=IP"" + ""&VisitNo="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("VisitNo")))
        __w.Write("' + ""&Docode="" + '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
        Me.WriteUTF8ResourceString(__w, 67556, 8363, True)
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -864617263
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
