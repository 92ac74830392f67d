Namespace Cylaza.Mediware.CAS.Domain
    Public Class ReferenceBLL
        'CN for contagious, VL for vulnerable
        Public Function CheckInfectionStatus(ByVal sPtNo As String) As String
            ' Empty string when the patient is unknown or has no status; a found value is trimmed.
            Return DBHelper.GetString("SELECT infectionstatus FROM patient WHERE pt_no = @p0", "", sPtNo)
        End Function

        Public Function CheckEmergency(ByVal sVisitNo As String) As Boolean
            ' An unknown visit, or one not flagged Y, gives False.
            Return DBHelper.GetDataTable("SELECT 1 FROM visit WHERE visitno = @p0 AND emergency = 'Y'", sVisitNo).Rows.Count > 0
        End Function
    End Class
End Namespace
