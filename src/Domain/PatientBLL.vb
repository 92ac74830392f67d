Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL
        'The patient's details, with the age today in years, months and days
        Public Function GetPatientById(ByVal sPtNo As String, ByVal sName As String, ByVal sMobile As String, ByVal sHoCode As String, ByVal sUserCode As String) As DataTable
            ' Ages come from PostgreSQL age(current_date, dob), split into years, months and days;
            ' a birth date 30 years, 2 months and 5 days back gives 30, 2 and 5. An unknown
            ' patient gives an empty table.
            Return DBHelper.GetDataTable("SELECT pt_no, ptc_ptname, ptc_sex, blgroup," &
                " date_part('year', age(current_date, ptd_dob))::int AS ptn_yearage, date_part('month', age(current_date, ptd_dob))::int AS ptn_monthage," &
                " date_part('day', age(current_date, ptd_dob))::int AS ptn_dayage, ptc_mobile, ptc_insurancecompany, ptc_loadd1, ptc_loadd2, ptc_loadd3, ptc_loadd4," &
                " ptc_lopin, ptd_dob, ptalertremarks, occupation, patientphoto, ptc_pttype FROM patient WHERE pt_no = @p0", sPtNo)
        End Function

        Public Function SavePatientRemarks(ByVal sPtNo As String, ByVal sRemarks As String, ByVal sHoCode As String, ByVal sUserCode As String, ByVal sUserName As String, ByVal sMachine As String, ByVal sModule As String) As Boolean
            ' False when no patient has that number, since no row changes; the remarks are stored
            ' exactly as passed.
            Return DBHelper.Execute("UPDATE patient SET ptalertremarks = @p1 WHERE pt_no = @p0", sPtNo, sRemarks)
        End Function
    End Class
End Namespace
