Namespace Cylaza.Mediware.CAS.Domain
    Public Class AllergiesBLL
        'sType D: medicine allergies, X: other allergies, empty: the overall note such as NKA
        Public Function RetrieveAsDt(ByVal sPtNo As String, ByVal iMaxRows As Integer, ByVal sType As String) As DataTable
            Return DBHelper.GetDataTable("SELECT genericname, medicineitem, algytype, otherallergy FROM allergy WHERE pt_no = @p0 AND category = @p1 ORDER BY allergyid LIMIT @p2", sPtNo, sType, iMaxRows)
        End Function
    End Class
End Namespace
