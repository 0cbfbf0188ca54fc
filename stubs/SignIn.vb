' Stand-in for the hospital record's sign-in, which is not part of this page. Asked without a UserCode it shows a
' form for the session keys that the page reads; given them, it stores them in the session and returns to ReturnUrl.
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.SessionState

Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Private Shared ReadOnly Keys() As String = {"UserCode", "UserName", "HoCode", "DoCode", "OutletCode"}

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim query As NameValueCollection = context.Request.QueryString
        If query("UserCode") & "" = "" Then
            context.Response.Write("<form>" & String.Join("", Keys.Select(Function(k) k & " <input name='" & k & "'><br>")) &
                "<input type='hidden' name='ReturnUrl' value='" & HttpUtility.HtmlAttributeEncode(query("ReturnUrl")) & "'><button>Sign in</button></form>")
            Return
        End If
        For Each key As String In Keys
            context.Session(key) = query(key)
        Next
        context.Response.Redirect(query("ReturnUrl"))
    End Sub
End Class
