Namespace Cylaza.Mediware.CAS.Domain
    Public Class OutPatientBLL
        'The visit's scheme or insurance company, with its description
        Public Function GetPtInsuranceScheme(ByVal sPtNo As String, ByVal sVisitNo As String) As DataTable
            ' The scheme is matched on schemecode, or on inscode when schemecode is null; the LEFT
            ' JOIN keeps the visit row, with a null description, when no scheme matches.
            Return DBHelper.GetDataTable("SELECT v.schemecode, v.inscode, s.schemedesc FROM visit v" &
                " LEFT JOIN scheme s ON s.schemecode = COALESCE(v.schemecode, v.inscode) WHERE v.pt_no = @p0 AND v.visitno = @p1", sPtNo, sVisitNo)
        End Function
    End Class
End Namespace
