Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain
    Public Class DoctorBLL
        Public Function Retrieve(ByVal objCriteria As Criteria) As List(Of DoctorDto)
            Dim lstDoctors As New List(Of DoctorDto)
            ' The criteria give both the WHERE text with @p0, @p1 placeholders and their values in
            ' the same order; with no criteria every doctor comes back, ordered by docode.
            Dim dtDoctors As DataTable = DBHelper.GetDataTable("SELECT salutation, docname, docqualification FROM doctor" & objCriteria.WhereClause & " ORDER BY docode", objCriteria.Values)
            For Each drw As DataRow In dtDoctors.Rows
                Dim objDto As New DoctorDto
                ' A null column becomes an empty string through DBNull's ToString.
                objDto.Salutation = drw("salutation").ToString
                objDto.DocName = drw("docname").ToString
                objDto.DocQualification = drw("docqualification").ToString
                lstDoctors.Add(objDto)
            Next
            Return lstDoctors
        End Function
    End Class
End Namespace
