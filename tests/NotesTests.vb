Imports Xunit

''' <summary>
''' Tests the rounds notes shown on the page and their edit history returned by a page method.
''' </summary>
Public Class NotesTests
    ''' <summary>
    ''' Three visits and one note of each type A, C and P; only the A note has a care plan, and the
    ''' C note is by D2. The log rows hold earlier texts of the C and P notes.
    ''' </summary>
    Private Const Notes As String = "insert into ip_visits (ip_no, pt_no, do_code, vsd_date) values ('IP1', 'P1', 'D1', '2026-12-02 09:30')," &
        " ('IP1', 'P1', 'D2', '2026-12-05 11:00'), ('IP1', 'P1', 'D1', '2026-12-10 08:15');" &
        " insert into rounds_notes (opn_key, ip_no, pt_no, do_code, irc_notetype, ird_roundsdate, irc_remarks, irn_painscore, irc_careplan) values" &
        " (1, 'IP1', 'P1', 'D1', 'A', '2026-12-02 10:00', 'Admitted with fever', 11, 'Antibiotics')," &
        " (2, 'IP1', 'P1', 'D2', 'C', '2026-12-05 11:30', 'Cardiology review', 0, null)," &
        " (3, 'IP1', 'P1', 'D1', 'P', '2026-12-10 08:30', 'Improving, urine <500 ml', 0, null);" &
        " insert into rounds_notes_log (ird_id, opn_key, ip_no, pt_no, do_code, irc_notetype, ird_roundsdate, irc_remarks, irn_painscore, ird_logdate, username) values" &
        " (2, 2, 'IP1', 'P1', 'D2', 'C', '2026-12-05 11:30', 'Cardiology first review', 0, '2026-12-05 12:00', 'Bob')," &
        " (3, 3, 'IP1', 'P1', 'D1', 'P', '2026-12-10 08:30', 'Improving slowly, urine <400 ml', 0, '2026-12-10 09:00', 'Ann')"

    <Fact>
    Public Sub ThePageShowsTheNotesOfEachType()
        Reset()
        Sql(Notes)
        ' D2's consultation note is expected even for DoCode D1, because GetNotes filters by no
        ' doctor.
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1")
        For Each heading In {"Admission Notes : Doctor", "Consultation Notes : Doctor", "Progress Notes : Doctor", "Care Plan</h4>", "Admitted with fever", "Cardiology review", "Improving"}
            Assert.Contains(heading, html)
        Next
        Assert.Contains("<td class='TableData'>" & vbLf & "NA" & vbLf & "</td>", html)
        ' The '<' in a remark must come out HTML-encoded.
        Assert.Contains("Improving, urine &lt;500 ml", html)
    End Sub

    <Fact>
    Public Sub ANoteTypeWithoutNotesIsLeftOut()
        Reset()
        ' Deleting the A and C notes also removes the only care plan, so its heading is expected
        ' to disappear too.
        Sql(Notes & "; delete from rounds_notes where irc_notetype <> 'P'")
        Dim html = GetPage("Pt_No=P1&IpNo=IP1&DoCode=D1")
        Assert.Contains("Progress Notes : Doctor", html)
        Assert.DoesNotContain("Admission Notes : Doctor", html)
        Assert.DoesNotContain("Consultation Notes : Doctor", html)
        Assert.DoesNotContain("Care Plan</h4>", html)
    End Sub

    <Fact>
    Public Sub TheEditHistoryByTypeOrByVisit()
        Reset()
        Sql(Notes)
        ' With type P and opnkey "0", the P log entry is expected even though no note has key 0.
        ' The C entry is excluded by its type.
        Dim html = PageMethod("LoadProgressNotesHistory", "{""ptno"": ""P1"", ""ipno"": ""IP1"", ""type"": ""P"", ""opnkey"": ""0""}")
        Assert.Contains("<h4>Progress Notes : Doctor</h4>", html)
        Assert.Contains("Improving slowly, urine &lt;400 ml", html)
        Assert.Contains("<td>10/12/2026 09:00:00 AM</td>" & vbLf & "<td>Ann</td>", html)
        Assert.DoesNotContain("Cardiology first review", html)
        ' Type C with key 2 selects the C log entry only.
        html = PageMethod("LoadProgressNotesHistory", "{""ptno"": ""P1"", ""ipno"": ""IP1"", ""type"": ""C"", ""opnkey"": ""2""}")
        Assert.Contains("Cardiology first review", html)
        Assert.DoesNotContain("Improving slowly", html)
        ' The log holds no A entries, so the not-found message is expected.
        Assert.Contains("Edited Data Not found", PageMethod("LoadProgressNotesHistory", "{""ptno"": ""P1"", ""ipno"": ""IP1"", ""type"": ""A"", ""opnkey"": ""0""}"))
    End Sub
End Class
