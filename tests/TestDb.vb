Imports Npgsql

'Rows that the tests put into the page's database
Public Module TestDb
    Public Function NewKey(ByVal sPrefix As String) As String
        ' The prefix is followed by 12 hex digits, so NewKey("P") has 13 characters. This keeps
        ' rows from separate runs from clashing.
        Return sPrefix & Guid.NewGuid.ToString("N").Substring(0, 12)
    End Function

    Public Function NewId() As Integer
        ' A fresh seed from a new Guid is used on each call. The result lies from 1000 to
        ' Integer.MaxValue - 1.
        Return New Random(Guid.NewGuid.GetHashCode).Next(1000, Integer.MaxValue)
    End Function

    Public Function Query(ByVal sSql As String, ByVal ParamArray arrValues() As Object) As Object
        Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("OPConsult").ConnectionString)
            con.Open()
            Using cmd As New NpgsqlCommand(sSql, con)
                For i As Integer = 0 To arrValues.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, arrValues(i))
                Next
                Return cmd.ExecuteScalar
            End Using
        End Using
    End Function

    'A patient born on dtDob, with a visit in status sStatus to a new doctor; returns pt_no, visitno, docode
    Public Function AddVisit(ByVal dtDob As Date, ByVal sStatus As String) As String()
        Dim arrKeys() As String = {NewKey("P"), NewKey("V"), NewKey("D")}
        Query("INSERT INTO patient (pt_no, ptc_ptname, ptc_sex, blgroup, ptd_dob) VALUES (@p0, 'JOHN SMITH', 'M', 'O+', @p1)", arrKeys(0), dtDob)
        Query("INSERT INTO doctor (docode, salutation, docname, docqualification) VALUES (@p0, 'Dr.', 'Ann Lee', 'MBBS')", arrKeys(2))
        ' The visit is inserted last so that the patient and doctor keys it names already exist.
        ' arrKeys is returned in the order Open expects.
        Query("INSERT INTO visit (visitno, docode, pt_no, vsc_status) VALUES (@p0, @p1, @p2, @p3)", arrKeys(1), arrKeys(2), arrKeys(0), sStatus)
        Return arrKeys
    End Function
End Module
