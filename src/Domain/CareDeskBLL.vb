Namespace Cylaza.Mediware.CAS.Domain
    Public Class CareDeskBLL
        'The vitals (V) and assessment (A) entries of the visit
        Public Function GetNurseNotes(ByVal sPtNo As String, ByVal sVisitNo As String, ByVal sNoteType As String) As DataTable
            ' Rows come back in noteid order; an empty table means the visit has no note yet,
            ' which the page treats as no vitals or assessment entered.
            Return DBHelper.GetDataTable("SELECT noteid, notetype, notetext FROM nursenote WHERE pt_no = @p0 AND visitno = @p1 ORDER BY noteid", sPtNo, sVisitNo)
        End Function

        Public Function GetVisitStatus(ByVal sVisitNo As String, ByVal sDoCode As String) As DataTable
            ' An empty table when the visit belongs to another doctor or does not exist.
            Return DBHelper.GetDataTable("SELECT vsc_status FROM visit WHERE visitno = @p0 AND docode = @p1", sVisitNo, sDoCode)
        End Function

        'Marks the visit pre-consulted (V)
        Public Function UpdateVisitStatus(ByVal sVisitNo As String, ByVal sDoCode As String) As Boolean
            ' True only when a row of this doctor's visit changed; no match, or a database error
            ' that DBHelper logs, gives False.
            Return DBHelper.Execute("UPDATE visit SET vsc_status = 'V' WHERE visitno = @p0 AND docode = @p1", sVisitNo, sDoCode)
        End Function

        Public Function UpdateRsltReadyStatus(ByVal sVisitNo As String, ByVal sDoCode As String, ByVal sResult As String, ByVal sFreeVisit As String) As Boolean
            ' Values bind by position to @p0..@p3, so visit and doctor come first; e.g. ('V1',
            ' 'D1', 'Y', 'N') sets rsltready Y and freevisit N on that visit.
            Return DBHelper.Execute("UPDATE visit SET rsltready = @p2, freevisit = @p3 WHERE visitno = @p0 AND docode = @p1", sVisitNo, sDoCode, sResult, sFreeVisit)
        End Function

        Public Function LoadRsltReadyStatus(ByVal sVisitNo As String, ByVal sDoCode As String) As String
            ' N when no row matches or the column is null; any other value comes back trimmed.
            Return DBHelper.GetString("SELECT rsltready FROM visit WHERE visitno = @p0 AND docode = @p1", "N", sVisitNo, sDoCode)
        End Function

        Public Function LoadFreeVisitStatus(ByVal sVisitNo As String, ByVal sDoCode As String) As String
            Return DBHelper.GetString("SELECT freevisit FROM visit WHERE visitno = @p0 AND docode = @p1", "N", sVisitNo, sDoCode)
        End Function

        'N where the doctor has no such visit, so the follow-up row does not apply
        Public Function LoadVisitStatus(ByVal sVisitNo As String, ByVal sDoCode As String) As String
            ' Selects the literal Y, so any matching row answers Y whatever its columns hold.
            Return DBHelper.GetString("SELECT 'Y' FROM visit WHERE visitno = @p0 AND docode = @p1", "N", sVisitNo, sDoCode)
        End Function
    End Class
End Namespace
