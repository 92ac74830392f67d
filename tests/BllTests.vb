Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

Public Class BllTests
    <Fact>
    Public Sub MenuHoldsOnlyTheUsersRightsInTheModuleByGroup()
        Dim sUser As String = NewKey("U")
        Dim iGroup As Integer = NewId()
        Query("INSERT INTO menugroup VALUES (@p0, 'Orders'), (@p0 - 1, 'Notes')", iGroup)
        Query("INSERT INTO menu VALUES (@p0, @p0, 'Lab', 'lab.aspx', 'CR'), (@p0 - 1, @p0 - 1, 'Note', 'note.aspx', 'CR'), (@p0 - 2, @p0, 'Billing', 'bill.aspx', 'BL'), (@p0 - 3, @p0, 'Xray', 'xray.aspx', 'CR')", iGroup)
        Query("INSERT INTO usermenu VALUES ('H1', @p1, @p0), ('H1', @p1, @p0 - 1), ('H1', @p1, @p0 - 2), ('H2', @p1, @p0 - 3)", iGroup, sUser)
        ' The user's rights cover Lab, Note and Billing under H1 and Xray under H2, so the CR
        ' query for H1 drops Billing by module and Xray by hospital.
        Dim dtMenu As DataTable = New MenuBLL().GetUserMenuData("H1", sUser, "", "CR", "E", "")
        ' Note's group is iGroup - 1, lower than Lab's, so ordering by group puts Note first; the
        ' DataRow lookup by name matches the column without regard to case.
        Assert.Equal({"Note", "Lab"}, dtMenu.Rows.Cast(Of DataRow).Select(Function(r) r("MenuName").ToString))
        Assert.Equal(iGroup - 1, dtMenu.Rows(0)("MenuGroupId"))
        ' A fresh user code has no rights, so no menu comes back.
        Assert.Equal(0, New MenuBLL().GetUserMenuData("H1", NewKey("U"), "", "CR", "E", "").Rows.Count)
    End Sub

    <Fact>
    Public Sub PatientAgeIsTodaysAndRemarksSaveOnlyForAKnownPatient()
        ' The birth date is taken back 30 years, 2 months and 5 days from today, so the age parts
        ' must read 30, 2 and 5.
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-30).AddMonths(-2).AddDays(-5), "P")
        Dim drw As DataRow = New PatientBLL().GetPatientById(arrKeys(0), "", "", "", "").Rows(0)
        Assert.Equal({30, 2, 5}, {drw("PTN_YEARAGE"), drw("PTN_MONTHAGE"), drw("PTN_DAYAGE")})
        Assert.True(New PatientBLL().SavePatientRemarks(arrKeys(0), "fall risk", "", "", "", "", ""))
        Assert.Equal("fall risk", New PatientBLL().GetPatientById(arrKeys(0), "", "", "", "").Rows(0)("PtAlertRemarks"))
        ' An unknown patient number changes no row, so the save reports False.
        Assert.False(New PatientBLL().SavePatientRemarks(NewKey("P"), "x", "", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub DoctorAndSettingsComeFromTheirRows()
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-1), "P")
        Dim objCriteria As New Criteria
        objCriteria.Add("DoCode", "=", NewKey("D"), "")
        ' Clear empties both lists, so the next Add starts again at @p0 with no AND, giving '
        ' WHERE DoCode = @p0' bound to this visit's doctor.
        objCriteria.Clear()
        objCriteria.Add("DoCode", "=", arrKeys(2), "")
        Dim lstDoctors As List(Of DoctorDto) = New DoctorBLL().Retrieve(objCriteria)
        ' Single fails unless exactly one doctor matches the criteria.
        Assert.Equal("Dr. Ann Lee MBBS", lstDoctors.Single.Salutation & " " & lstDoctors(0).DocName & " " & lstDoctors(0).DocQualification)
        ' Before any doctorsettings row exists the default 0 applies; the insert below then makes
        ' it 3.
        Assert.Equal(0, New SettingsBLL().GetDoctorSettings(arrKeys(2)).FixedConsultPanel)
        Query("INSERT INTO doctorsettings VALUES (@p0, 3)", arrKeys(2))
        Assert.Equal(3, New SettingsBLL().GetDoctorSettings(arrKeys(2)).FixedConsultPanel)
    End Sub

    <Fact>
    Public Sub SchemeInfectionAndEmergencyFlags()
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-1), "P")
        Dim sScheme As String = NewKey("S")
        Query("INSERT INTO scheme VALUES (@p0, 'Staff scheme')", sScheme)
        ' Only inscode is set, so schemecode stays null and the COALESCE in the join finds the
        ' scheme through inscode.
        Query("UPDATE visit SET inscode = @p1, emergency = 'Y' WHERE visitno = @p0", arrKeys(1), sScheme)
        Query("UPDATE patient SET infectionstatus = 'VL' WHERE pt_no = @p0", arrKeys(0))
        Dim drw As DataRow = New OutPatientBLL().GetPtInsuranceScheme(arrKeys(0), arrKeys(1)).Rows(0)
        Assert.True(IsDBNull(drw("schemeCode")))
        Assert.Equal({sScheme, "Staff scheme"}, {drw("InsCode"), drw("SchemeDesc")})
        Assert.Equal("VL", New ReferenceBLL().CheckInfectionStatus(arrKeys(0)))
        Assert.True(New ReferenceBLL().CheckEmergency(arrKeys(1)))
        ' A fresh visit number matches no row.
        Assert.False(New ReferenceBLL().CheckEmergency(NewKey("V")))
    End Sub

    <Fact>
    Public Sub AllergiesAreReadByTypeUpToTheLimit()
        Dim sPtNo As String = AddVisit(Date.Today.AddYears(-1), "P")(0)
        ' 51 medicine rows exceed the limit of 50 passed below, so the LIMIT must cut one.
        Query("INSERT INTO allergy (pt_no, category, genericname, medicineitem) SELECT @p0, 'D', 'Drug ' || n, NULL FROM generate_series(1, 51) n", sPtNo)
        Query("INSERT INTO allergy (pt_no, category, algytype, otherallergy) VALUES (@p0, 'X', 'Food', 'Peanut'), (@p0, '', NULL, 'NKA')", sPtNo)
        Dim objBll As New AllergiesBLL
        Assert.Equal(50, objBll.RetrieveAsDt(sPtNo, 50, "D").Rows.Count)
        ' Drug 1 is inserted first and is expected first under ORDER BY allergyid.
        Assert.Equal("Drug 1", objBll.RetrieveAsDt(sPtNo, 50, "D").Rows(0)("GenericName"))
        ' Skip(2) drops genericname and medicineitem, leaving algytype and otherallergy joined as
        ' 'Food Peanut'.
        Assert.Equal("Food Peanut", String.Join(" ", objBll.RetrieveAsDt(sPtNo, 50, "X").Rows(0).ItemArray.Skip(2)))
        ' The empty category selects only the overall note row.
        Assert.Equal("NKA", objBll.RetrieveAsDt(sPtNo, 50, "").Rows.Cast(Of DataRow).Single()("OTHERALLERGY"))
    End Sub

    <Fact>
    Public Sub VisitStatusFlagsAndDonorAreSavedForTheDoctorsVisit()
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-1), "P")
        Dim objBll As New CareDeskBLL
        ' No note yet, then exactly one after the insert.
        Assert.Equal(0, objBll.GetNurseNotes(arrKeys(0), arrKeys(1), "").Rows.Count)
        Query("INSERT INTO nursenote (pt_no, visitno, notetype, notetext) VALUES (@p0, @p1, 'V', 'BP 120/80')", arrKeys(0), arrKeys(1))
        Assert.Equal(1, objBll.GetNurseNotes(arrKeys(0), arrKeys(1), "").Rows.Count)
        Assert.True(objBll.UpdateVisitStatus(arrKeys(1), arrKeys(2)))
        Assert.Equal("V", objBll.GetVisitStatus(arrKeys(1), arrKeys(2)).Rows(0)("VSC_STATUS"))
        Assert.True(objBll.UpdateRsltReadyStatus(arrKeys(1), arrKeys(2), "Y", "N"))
        Assert.Equal({"Y", "N", "Y"}, {objBll.LoadRsltReadyStatus(arrKeys(1), arrKeys(2)), objBll.LoadFreeVisitStatus(arrKeys(1), arrKeys(2)), objBll.LoadVisitStatus(arrKeys(1), arrKeys(2))})
        ' Another doctor's code matches no row, so nothing changes and the call gives False;
        ' LoadVisitStatus then falls back to N.
        Assert.False(objBll.UpdateRsltReadyStatus(arrKeys(1), NewKey("D"), "Y", "Y"))
        Assert.Equal("N", objBll.LoadVisitStatus(arrKeys(1), NewKey("D")))

        Dim objVisitBll As New VisitBLL
        ' A new visit is not a donor until SetPatientAsDonor stores Y.
        Assert.False(objVisitBll.GetVisit(arrKeys(1), arrKeys(0), arrKeys(2), "").IsDonor)
        Assert.True(objVisitBll.SetPatientAsDonor(arrKeys(1), arrKeys(2), "Y"))
        Assert.True(objVisitBll.GetVisit(arrKeys(1), arrKeys(0), arrKeys(2), "").IsDonor)
        ' The right visit and doctor with another patient number give Nothing.
        Assert.Null(objVisitBll.GetVisit(arrKeys(1), NewKey("P"), arrKeys(2), ""))
    End Sub

    <Fact>
    Public Sub LogFileGetsEachMessageAppended()
        Dim sPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("LogFile"))
        Dim sMessage As String = NewKey("M")
        Dim oGenFun As New GenFunction
        oGenFun.AddToLogFile(sMessage, New InvalidOperationException("boom"), "", "")
        oGenFun.AddToLogFile(sMessage, New InvalidOperationException("boom"), "", "")
        ' Each call appends a line that starts with the time and ends with the message, followed
        ' by the exception text, so exactly two lines end with the unique message.
        Assert.Equal(2, IO.File.ReadAllLines(sPath).Count(Function(l) l.EndsWith(sMessage)))
        ' The invariant culture keeps the / separators as written in the format.
        Assert.Equal("05/03/2026", oGenFun.GetDateString(New Date(2026, 3, 5), "dd/MM/yyyy"))
    End Sub
End Class
