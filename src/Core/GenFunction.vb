Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Page helpers that keep no state of their own: a session check, startup scripts, date parsing
    ''' and formatting, and error logging. Each call reads the current request or the web.config
    ''' settings when it runs.
    ''' </summary>
    Public Class GenFunction
        ' A request whose session holds no signed-in user goes to the sign-in page (SignInUrl of web.config) and ends there.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            ' Appending "" turns a missing key (Nothing) into "", so a missing UserCode and an
            ' empty one both lead to the sign-in page.
            If context.Session("UserCode") & "" = "" Then
                ' Passing True ends the response, so nothing after this call runs and no page
                ' output is sent. The raw URL is URL-encoded so its own query string survives as
                ' the single ReturnUrl value.
                context.Response.Redirect(ConfigurationManager.AppSettings("SignInUrl") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
            End If
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTag As Boolean)
            ' A new Guid key is used on every call. Two registrations of the same script on one
            ' page therefore both run, instead of the second being dropped as a duplicate type and
            ' key.
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, addScriptTag)
        End Sub

        Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
            ' The text must match the format exactly under the invariant culture. On failure the
            ' result is False and value is left at Date.MinValue, so callers must check the result
            ' before using value.
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Function

        Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
            ' Both Nothing and a database null give "", which keeps CDate from ever seeing them.
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            ' The invariant culture keeps month names and separators the same whatever the
            ' server's culture is.
            Return CDate(value).ToString(format, CultureInfo.InvariantCulture)
        End Function

        ' Appends to the log file (LogFile of web.config, under the site's folder).
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal source As String, ByVal details As String)
            ' The LogFile setting is resolved against the site's root folder. If the setting is an
            ' absolute path, Path.Combine returns that path unchanged.
            Dim logFile As String = Path.Combine(HttpRuntime.AppDomainAppPath, ConfigurationManager.AppSettings("LogFile"))
            ' This does nothing when the folder already exists. It lets the first write succeed on
            ' a site where the log folder is absent.
            Directory.CreateDirectory(Path.GetDirectoryName(logFile))
            ' ex is dereferenced, so callers must pass an exception. Its ToString adds the
            ' exception type, message and stack trace on the lines after the message.
            File.AppendAllText(logFile, Date.Now.ToString("yyyy-MM-dd HH:mm:ss ") & message & " " & source & " " & details & vbCrLf & ex.ToString() & vbCrLf)
        End Sub
    End Class

    Public Class AppSettings
        ''' <summary>
        ''' The setting is read once, when the instance is built. Only the exact lowercase text
        ''' "true" gives True; a missing setting, or "True", gives False.
        ''' </summary>
        Public ReadOnly Property IsPublicNetwork As Boolean = ConfigurationManager.AppSettings("IsPublicNetwork") = "true"
    End Class

    ''' <summary>
    ''' Both flags stay False when GetDoctorSettings finds no row for the doctor.
    ''' </summary>
    Public Class DoctorSettingsDto
        Public Property EnableTextSelection As Boolean
        Public Property ShowSignificantData As Boolean
    End Class

    ''' <summary>
    ''' The string properties start as "", so a hospital with no settings row gives empty strings
    ''' rather than Nothing.
    ''' </summary>
    Public Class HospitalSettingsDto
        Public Property EnablePACSButton As Boolean
        Public Property PacsLink As String = ""
        Public Property PacsLinkPublic As String = ""
        Public Property PatNoValueinPACS As Boolean
        Public Property PacsLinkFormat As String = ""
        Public Property PacsUserName As String = ""
        Public Property PacsPassword As String = ""
        Public Property DefaultUnitOfTemp As String = ""
    End Class

    ''' <summary>
    ''' The flag stays False when the outlet has no nurse-station row.
    ''' </summary>
    Public Class NurseStationDto
        Public Property SHOWSIGNIFICANTDATA As Boolean
    End Class

    ''' <summary>
    ''' When GetIPConsultation finds no visit, OpnKey stays 0 and PatientNo stays Nothing.
    ''' </summary>
    Public Class IPConsultDto
        Public Property OpnKey As Integer
        Public Property PatientNo As String
    End Class
End Namespace
