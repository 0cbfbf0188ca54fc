Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports System.Text.RegularExpressions
Imports Npgsql
Imports Xunit

' The tests run one after another against the site that "bash run.sh start" serves, and replace its data.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestSite
    Public Const Site As String = "http://127.0.0.1:8080/"
    Public Const Page As String = "EMR/IPTreatmentSummary.aspx"

    Public Sub Sql(ByVal text As String)
        Using con As New NpgsqlConnection("Host=127.0.0.1;Database=emr;Username=emr;Password=emr")
            con.Open()
            Using cmd As New NpgsqlCommand(text, con)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ' Empties every table, then enters two doctors, one hospital and admission IP1 of patient P1 by D1.
    Public Sub Reset()
        Sql("truncate doctors, hospitals, ip_admissions, ip_visits, ip_references, inv_results, ip_vitals, vitals_range," &
            " doctor_settings, hospital_settings, patno_params, nurse_params, user_menu_rights, rounds_notes, rounds_notes_log restart identity cascade;" &
            " insert into doctors values ('D1', 'Dr', 'John Smith', 'GENERAL MEDICINE'), ('D2', 'Dr', 'Mary Jones', 'CARDIOLOGY');" &
            " insert into hospitals values ('H1', 'City Hospital');" &
            " insert into ip_admissions values ('IP1', 'P1', 'D1', '2026-12-01 10:00', 'H1');")
    End Sub

    Public Function Client() As HttpClient
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}) With {.BaseAddress = New Uri(Site)}
    End Function

    Public Function SignedIn(Optional ByVal doCode As String = "D1", Optional ByVal outlet As String = "O1") As HttpClient
        Dim c As HttpClient = Client()
        c.GetAsync("SignIn.ashx?UserCode=U1&UserName=Ann&HoCode=H1&DoCode=" & doCode & "&OutletCode=" & outlet & "&ReturnUrl=/").Wait()
        Return c
    End Function

    ' The page for a signed-in user, for the query given.
    Public Function GetPage(ByVal query As String, Optional ByVal c As HttpClient = Nothing) As String
        Dim r As HttpResponseMessage = If(c, SignedIn()).GetAsync(Page & "?" & query).Result
        Assert.Equal(HttpStatusCode.OK, r.StatusCode)
        Return r.Content.ReadAsStringAsync().Result
    End Function

    ' Calls a page method with a JSON body and answers its "d".
    Public Function PageMethod(ByVal name As String, ByVal json As String) As String
        Dim r As HttpResponseMessage = Client().PostAsync(Page & "/" & name, New StringContent(json, Encoding.UTF8, "application/json")).Result
        Return JsonDocument.Parse(r.Content.ReadAsStringAsync().Result).RootElement.GetProperty("d").GetString()
    End Function

    Public Function LogFile() As String
        Return Path.Combine(AppContext.BaseDirectory, "../../../../src/App_Data/log/error.log")
    End Function

    ' The text of the element with this id; the value of the input with this id.
    Public Function Text(ByVal html As String, ByVal id As String) As String
        Return Regex.Match(html, "id=""" & id & """[^>]*>([^<]*)").Groups(1).Value.Trim()
    End Function

    Public Function Value(ByVal html As String, ByVal id As String) As String
        Return Regex.Match(html, "id=""" & id & """[^>]*?value=""([^""]*)""").Groups(1).Value
    End Function

    Public Function Count(ByVal text As String, ByVal part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function
End Module
