Imports Cylaza.Mediware.CAS.SqlDataLayer

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Both public methods go through GetNotes and differ only in the table read and in an extra
    ''' sort key.
    ''' </summary>
    Public Class IpPatientRoundsBLL
        ' A patient's rounds notes; opnKey and ipNo "" = any, noteType A, C or P, "S" = all types.
        Public Function GetRoundsofDoctor(ByVal opnKey As String, ByVal ptNo As String, ByVal mode As Integer, ByVal noteType As String, ByVal ipNo As String, ByVal ParamArray others() As Object) As DataTable
            ' mode and others are not used; the empty order text leaves the rounds date as the
            ' only sort key.
            Return GetNotes("rounds_notes", "", opnKey, ptNo, noteType, ipNo)
        End Function

        ' The versions that edits replaced, with when (IRD_LOGDATE) and by whom (UserName); noteType "" = all types.
        Public Function GetRoundsNotesHistory(ByVal opnKey As String, ByVal ptNo As String, ByVal mode As Integer, ByVal noteType As String, ByVal ipNo As String, ByVal ParamArray others() As Object) As DataTable
            ' The order text starts with a comma, so it becomes a second sort key after the rounds
            ' date. The newest logged version of a note therefore comes first.
            Return GetNotes("rounds_notes_log", ", n.ird_logdate desc", opnKey, ptNo, noteType, ipNo)
        End Function

        ''' <summary>
        ''' table and order are spliced into the SQL text, unlike the values, so only the fixed text
        ''' from the two callers belongs there.
        ''' </summary>
        Private Function GetNotes(ByVal table As String, ByVal order As String, ByVal opnKey As String, ByVal ptNo As String, ByVal noteType As String, ByVal ipNo As String) As DataTable
            ' Values bind as ptNo, opnKey, noteType, ipNo. In both tables, noteType "" and "S"
            ' each keep every type, while "P" keeps only P rows. opn_key is cast to text so it can
            ' be compared with the string key.
            Return New ClassDbFunctions().GetDataTable("select n.*, v.vsd_date, d.doc_name from " & table & " n left join ip_visits v on v.opn_key = n.opn_key" &
                " left join doctors d on d.do_code = n.do_code where n.pt_no = @p0 and (coalesce(@p1, '') = '' or n.opn_key::text = @p1)" &
                " and (coalesce(@p2, '') in ('', 'S') or n.irc_notetype = @p2) and (coalesce(@p3, '') = '' or n.ip_no = @p3)" &
                " order by n.ird_roundsdate desc" & order, ptNo, opnKey, noteType, ipNo)
        End Function
    End Class
End Namespace
