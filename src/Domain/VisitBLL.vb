Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain
    Public Class VisitBLL
        'Nothing when the doctor has no such visit of the patient
        Public Function GetVisit(ByVal sVisitNo As String, ByVal sPtNo As String, ByVal sDoCode As String, ByVal sHoCode As String) As VisitDto
            Dim dtVisit As DataTable = DBHelper.GetDataTable("SELECT isdonor FROM visit WHERE visitno = @p0 AND pt_no = @p1 AND docode = @p2", sVisitNo, sPtNo, sDoCode)
            ' The patient number also filters, so a known visit number paired with another patient
            ' gives Nothing.
            If dtVisit.Rows.Count = 0 Then Return Nothing
            Dim visit As New VisitDto
            ' Only the exact text Y counts as donor; N, null or anything else gives False.
            visit.IsDonor = (dtVisit.Rows(0)("isdonor").ToString = "Y")
            Return visit
        End Function

        Public Function SetPatientAsDonor(ByVal sVisitNo As String, ByVal sDoCode As String, ByVal sDonorStatus As String) As Boolean
            ' The status is stored as given; a visit of another doctor changes no row and gives
            ' False.
            Return DBHelper.Execute("UPDATE visit SET isdonor = @p2 WHERE visitno = @p0 AND docode = @p1", sVisitNo, sDoCode, sDonorStatus)
        End Function
    End Class
End Namespace
