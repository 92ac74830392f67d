Imports System.Net
Imports System.Net.Http

'The jobs of the page, through the site that run.sh started, as a browser drives it
Public Class PageTests
    ''' <summary>
    ''' Signs a new client in at hospital H1 as the given user, or a fresh one, with the visit's
    ''' doctor from arrKeys(2), so menu rights and the doctor's visit match that user and doctor.
    ''' </summary>
    Private Shared Function SignedIn(ByVal arrKeys() As String, Optional ByVal sUserCode As String = "") As SiteClient
        Dim objSite As New SiteClient
        objSite.SignIn("H1", IIf(sUserCode = "", NewKey("U"), sUserCode), arrKeys(2))
        Return objSite
    End Function

    'A signed-in doctor's page open on a new visit in status sStatus
    Private Shared Function OpenedVisit(ByRef arrKeys() As String, Optional ByVal sStatus As String = "P") As SiteClient
        ' arrKeys is ByRef, so the caller afterwards holds this visit's keys: patient at 0, visit
        ' at 1, doctor at 2.
        arrKeys = AddVisit(Date.Today.AddYears(-50), sStatus)
        Dim objSite As SiteClient = SignedIn(arrKeys)
        objSite.Open(arrKeys, sStatus)
        Return objSite
    End Function

    <Fact>
    Public Sub Job1_AVisitorWithNoSessionSignsInAndComesBack()
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-40), "P")
        Dim objSite As New SiteClient
        Dim objResponse As HttpResponseMessage = objSite.Open(arrKeys)
        ' With no session the page answers 302 to the sign-in page instead of rendering.
        Assert.Equal(HttpStatusCode.Found, objResponse.StatusCode)
        Dim sLogin As String = objResponse.Headers.Location.OriginalString
        ' HttpUtility.UrlEncode writes lower-case hex escapes and WebUtility.UrlEncode upper-case
        ' ones, so both sides are compared in lower case.
        Assert.Equal(("/Login.aspx?ReturnUrl=" & WebUtility.UrlEncode("/" & objSite.PageUrl)).ToLower, sLogin.ToLower)
        ' Signing in with the Location as target must send the browser back to the page's own
        ' path, where the page now renders for the patient.
        objResponse = objSite.SignIn("H1", "U1", arrKeys(2), sLogin)
        Assert.Equal("/" & objSite.PageUrl, objResponse.Headers.Location.OriginalString)
        Assert.Equal(HttpStatusCode.OK, objSite.Send(objResponse.Headers.Location.OriginalString).StatusCode)
        Assert.Equal(arrKeys(0), objSite.Shows("lblid"))
    End Sub

    <Fact>
    Public Sub Job2_OpenThePageWithMenuPatientPanelAllergiesAndFlags()
        ' 30 years, 2 months and 5 days back, so the panel must show 30Y 2M 5D.
        Dim dtDob As Date = Date.Today.AddYears(-30).AddMonths(-2).AddDays(-5)
        Dim arrKeys() As String = AddVisit(dtDob, "P")
        Dim sUser As String = NewKey("U")
        Dim iMenu As Integer = NewId()
        Query("INSERT INTO menugroup VALUES (@p0, 'Orders')", iMenu)
        ' The Report URL holds @pt_no and @usercode, which the page must replace with the patient
        ' and user, and being absolute it is expected with class ExtUrl.
        Query("INSERT INTO menu VALUES (@p0, @p0, 'Lab', 'lab.aspx', 'CR'), (@p0 - 1, @p0, 'Report', 'http://reports/view?exturl=1&pt=@pt_no&by=@usercode', 'CR')", iMenu)
        Query("INSERT INTO usermenu VALUES ('H1', @p1, @p0), ('H1', @p1, @p0 - 1)", iMenu, sUser)
        Query("UPDATE patient SET ptc_mobile = '555-0101', ptc_pttype = 'VV', infectionstatus = 'CN', ptc_loadd1 = '1 HIGH ST', ptc_lopin = '4000' WHERE pt_no = @p0", arrKeys(0))
        ' The visit number doubles as a unique scheme code, and the next line points the visit's
        ' inscode at it.
        Query("INSERT INTO scheme VALUES (@p0, 'City Insurance')", arrKeys(1))
        Query("UPDATE visit SET inscode = @p0, emergency = 'Y', rsltready = 'Y' WHERE visitno = @p0", arrKeys(1))
        Query("INSERT INTO doctorsettings VALUES (@p0, 3)", arrKeys(2))
        Query("INSERT INTO allergy (pt_no, category, genericname, medicineitem, algytype, otherallergy) VALUES (@p0, 'D', 'PENICILLIN', 'AMOXIL', NULL, NULL), (@p0, 'X', NULL, NULL, 'FOOD', 'PEANUT & NUTS'), (@p0, '', NULL, NULL, NULL, 'nka')", arrKeys(0))
        Dim objSite As SiteClient = SignedIn(arrKeys, sUser)
        Assert.Equal(HttpStatusCode.OK, objSite.Open(arrKeys).StatusCode)
        ' The query the page is expected to append to every menu URL, with & written as &amp;
        ' inside the attribute.
        Dim sVisit As String = "Pt_No=" & arrKeys(0) & "&amp;VisitNo=" & arrKeys(1) & "&amp;DoCode=" & arrKeys(2) & "&amp;VisitDate=" & Date.Today.ToString("dd/MM/yyyy") & "&amp;VisitStatus=P&amp;EntryFrom=CD&amp;OPIP=OP"
        Assert.Contains("data-url='lab.aspx?" & sVisit & "' class='SMenu '>Lab<", objSite.Html)
        Assert.Contains("data-url='http://reports/view?exturl=1&amp;pt=" & arrKeys(0) & "&amp;by=" & sUser & "&amp;" & sVisit & "' class='SMenu ExtUrl'>Report<", objSite.Html)
        ' Name and address are expected in title case although stored upper case, and the age text
        ' follows the sex and blood group.
        Assert.Equal({"John Smith", "Male  O+/ 30Y 2M 5D", "Contacts : 555-0101", "1 High St, 4000", "Dr. Ann Lee, MBBS", "City Insurance", Date.Today.ToString("dd/MM/yyyy"), dtDob.ToString("dd/MM/yyyy")},
            {objSite.Shows("lblPatientName"), objSite.Shows("lblPatientAge"), objSite.Shows("lblPatientContact"), objSite.Shows("lblPatientAddress"), objSite.Shows("LblDocName"), objSite.Shows("lblInsurSchemeName"), objSite.Shows("lblVisitDate"), objSite.Shows("lblPatientDob")})
        ' Each flag set above must show its mark: VV type, CN infection, emergency, insurance
        ' rather than scheme, result ready checked, doctor setting 3 pinning both panels; the
        ' empty-category nka row shows as No Known Allergies and is not in the count of 2.
        For Each sShown As String In {"id=""imgVVIP""", "id=""btnContagious""", "id=""btnEmergency""", "id=""imgInsStat""", "id=""btnPreConsult""", "id=""trfreevisit""", "Allergies ( 2 Nos. )", "Penicillin (Amoxil)", "Food (Peanut &amp; Nuts)", "No Known Allergies",
                                      "id=""chkRsltReady"" type=""checkbox"" style=""vertical-align:-3px"" checked=""checked""", "value=""Donor"" title=""Mark as Donor""", "$('img','#DivDialogTitle').click();$('img','#divPinPatientInfo').click();"}
            Assert.Contains(sShown, objSite.Html)
        Next
        ' The counterpart marks must be absent: VIP, vulnerable, scheme status, a back date mark
        ' for today's visit and the donor label of a visit not yet marked.
        For Each sHidden As String In {"id=""imgVIP""", "id=""btnVulnerble""", "id=""imgSchStat""", "Back Date Visit", "id=""lblDonor"""}
            Assert.DoesNotContain(sHidden, objSite.Html)
        Next
    End Sub

    <Fact>
    Public Sub Job2_NoMenuRightsBackDateVisitAndAVisitPastPreConsult()
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-2), "V")
        Dim objSite As SiteClient = SignedIn(arrKeys)
        ' A visit dated yesterday in status V, past pre-consult; the user has no menu rights and
        ' the patient no allergies.
        objSite.Open(arrKeys, "V", Date.Today.AddDays(-1).ToString("dd/MM/yyyy"))
        Assert.Contains("There is no menu available for you. You have no rights !", objSite.Html)
        Assert.Contains("title=""Back Date Visit""", objSite.Html)
        ' Past status P the pre-consult button is not rendered.
        Assert.DoesNotContain("id=""btnPreConsult""", objSite.Html)
        Assert.DoesNotContain("id=""DivAlergy""", objSite.Html)
        Assert.Contains("id=""trfreevisit""", objSite.Html)
        Assert.Contains("id=""DivRemarks"" style=""width: 100%;display:none;""", objSite.Html)
    End Sub

    <Fact>
    Public Sub Job10_AnUnknownPatientIsLoggedAndThePageStillRenders()
        ' The site writes its log under its own src folder, reached four levels up from the test
        ' output.
        Dim sLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", ConfigurationManager.AppSettings("LogFile"))
        ' Patient and visit numbers are fresh and unknown; only the doctor is real.
        Dim arrKeys() As String = {NewKey("P"), NewKey("V"), AddVisit(Date.Today.AddYears(-1), "P")(2)}
        Dim objSite As SiteClient = SignedIn(arrKeys)
        Assert.Equal(HttpStatusCode.OK, objSite.Open(arrKeys).StatusCode)
        ' The missing patient row fails while loading patient info; the failure must be logged
        ' with the request path while the page still completes.
        Assert.Contains("Method : LoadPatientInfo , Exception: There is no row at position 0. Exception Path : /" & objSite.PageUrl, IO.File.ReadAllText(sLog))
        Assert.Contains("There is no menu available for you", objSite.Html)
        Assert.Contains("</html>", objSite.Html)
    End Sub
    <Fact>
    Public Sub Job3_TheEditedRemarksAreSavedAndShownAgain()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys)
        ' The save button starts hidden.
        Assert.Contains("id=""btnSaveRemarks"" type=""button"" value=""Save"" class=""NewButton"" style=""display: none;", objSite.Html)
        ' The trailing space is typed in and must not reach the database.
        objSite.PostBack("btnSaveRemarks", "txtRemarks", "needs wheelchair ")
        Assert.Equal("needs wheelchair", Query("SELECT ptalertremarks FROM patient WHERE pt_no = @p0", arrKeys(0)))
        objSite.Open(arrKeys)
        ' Shown again in title case.
        Assert.Equal("Needs Wheelchair", objSite.Shows("txtRemarks"))
    End Sub

    <Fact>
    Public Sub Job4_TheRefreshButtonsRedrawAllergiesAndThePatientPanel()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys)
        ' A new patient has no allergies, so the allergy block is absent.
        Assert.DoesNotContain("id=""DivAlergy""", objSite.Html)
        Query("INSERT INTO allergy (pt_no, category, algytype, otherallergy) VALUES (@p0, 'X', 'DUST', 'MITES')", arrKeys(0))
        Query("UPDATE patient SET ptc_ptname = 'JOHN SMYTH' WHERE pt_no = @p0", arrKeys(0))
        objSite.PostBack("btnRefreshAllergy")
        ' Refreshing allergies also redraws the patient panel, so the name changed before it shows
        ' too.
        Assert.Contains("Allergies ( 1 Nos. )", objSite.Html)
        Assert.Contains("Dust (Mites)", objSite.Html)
        Assert.Equal("John Smyth", objSite.Shows("lblPatientName"))
        Query("UPDATE patient SET ptc_ptname = 'JOHN SMITHE' WHERE pt_no = @p0", arrKeys(0))
        objSite.PostBack("btnRefreshPatientInfo")
        Assert.Equal("John Smithe", objSite.Shows("lblPatientName"))
    End Sub

    <Fact>
    Public Sub Job5_PreConsultNeedsVitalsOrAssessment()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys)
        ' No vitals or assessment note exists yet, so the status must stay P with a warning.
        objSite.PostBack("btnPreConsult")
        Assert.Contains("ShowError('Warning','Visit status cannot change before entry made to assessment or vitals ');", objSite.Html)
        Assert.Equal("P", Query("SELECT vsc_status FROM visit WHERE visitno = @p0", arrKeys(1)))
        Query("INSERT INTO nursenote (pt_no, visitno, notetype, notetext) VALUES (@p0, @p1, 'A', 'stable')", arrKeys(0), arrKeys(1))
        ' An assessment (A) note is enough; the status becomes V and the button is disabled.
        objSite.PostBack("btnPreConsult")
        Assert.Equal("V", Query("SELECT vsc_status FROM visit WHERE visitno = @p0", arrKeys(1)))
        Assert.Contains("style=""padding: 6px;"" disabled=""disabled""", objSite.Html)
        Assert.DoesNotContain("ShowError('Warning'", objSite.Html)
    End Sub

    <Fact>
    Public Sub Job5_AVisitInStatusBIsPreConsultedWithoutVitals()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys, "B")
        ' Status B is pre-consulted with no nurse note at all.
        objSite.PostBack("btnPreConsult")
        Assert.Equal("V", Query("SELECT vsc_status FROM visit WHERE visitno = @p0", arrKeys(1)))
    End Sub

    <Fact>
    Public Sub Job6_TheMedicalRecordOpensWithTheVisitsValues()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys)
        Dim objResponse As HttpResponseMessage = objSite.PostBack("BtnPatRecord")
        ' The button answers with a 302 to the medical record page carrying the visit's keys and
        ' today's date.
        Assert.Equal(HttpStatusCode.Found, objResponse.StatusCode)
        Assert.Equal("/pr/patientrecord.aspx?pt_no=" & arrKeys(0) & "&VisitNo=" & arrKeys(1) & "&DoCode=" & arrKeys(2) & "&VisitDate=" & Date.Today.ToString("dd/MM/yyyy") & "&Page=EMRSEARCHCD",
            objResponse.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub Job7_TheDonorMarkToggles()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys)
        ' Each press flips isdonor between Y and N, and the button text and donor label follow.
        objSite.PostBack("btnDonor")
        Assert.Equal("Y", Query("SELECT isdonor FROM visit WHERE visitno = @p0", arrKeys(1)))
        Assert.Contains("value=""Unmark Donor"" title=""Unmark Donor""", objSite.Html)
        Assert.Contains("id=""lblDonor""", objSite.Html)
        objSite.PostBack("btnDonor")
        Assert.Equal("N", Query("SELECT isdonor FROM visit WHERE visitno = @p0", arrKeys(1)))
        Assert.DoesNotContain("id=""lblDonor""", objSite.Html)
    End Sub

    <Fact>
    Public Sub Job8_ResultReadyAndFollowUpAreSavedByThePageMethod()
        Dim arrKeys() As String = Nothing
        Dim objSite As SiteClient = OpenedVisit(arrKeys)
        ' The page script carries this visit and doctor so the page method can be called with
        ' them.
        Assert.Contains("paramData.Visitno = '" & arrKeys(1) & "';" & vbCrLf & "            paramData.Docode = '" & arrKeys(2) & "';", objSite.Html)
        ' ASP.NET page methods take JSON named after the parameter and wrap the reply in d.
        objSite.Send("CareDesk/OPConsult.aspx/SaveRsltReady", New StringContent("{""paramData"":{""Result"":""Y"",""FreeVisit"":""Y"",""Visitno"":""" & arrKeys(1) & """,""Docode"":""" & arrKeys(2) & """}}", Text.Encoding.UTF8, "application/json"))
        Assert.Equal("{""d"":""Status updated successfully""}", objSite.Html)
        Assert.Equal("YY", Query("SELECT rsltready || freevisit FROM visit WHERE visitno = @p0", arrKeys(1)))
        objSite.Open(arrKeys)
        Assert.Contains("id=""ChkfreeVisit"" type=""checkbox"" style=""vertical-align:-3px;"" checked=""checked""", objSite.Html)
        ' An empty visit number matches no row, so the reply is Failed to update and the stored YY
        ' stays.
        objSite.Send("CareDesk/OPConsult.aspx/SaveRsltReady", New StringContent("{""paramData"":{""Result"":""N"",""FreeVisit"":""N"",""Visitno"":"""",""Docode"":""" & arrKeys(2) & """}}", Text.Encoding.UTF8, "application/json"))
        Assert.Equal("{""d"":""Failed to update""}", objSite.Html)
        Assert.Equal("YY", Query("SELECT rsltready || freevisit FROM visit WHERE visitno = @p0", arrKeys(1)))
    End Sub

    <Fact>
    Public Sub Job9_AMenuItemOpensItsPage()
        Dim arrKeys() As String = AddVisit(Date.Today.AddYears(-50), "P")
        Dim sUser As String = NewKey("U")
        Dim iMenu As Integer = NewId()
        Query("INSERT INTO menugroup VALUES (@p0, 'Records')", iMenu)
        ' A relative menu URL pointing at the sign-in page, which answers 200 to a plain GET.
        Query("INSERT INTO menu VALUES (@p0, @p0, 'Sign in', '../Login.aspx', 'CR')", iMenu)
        Query("INSERT INTO usermenu VALUES ('H1', @p1, @p0)", iMenu, sUser)
        Dim objSite As SiteClient = SignedIn(arrKeys, sUser)
        objSite.Open(arrKeys)
        ' Takes the data-url of the menu item by its id and decodes &amp; back to &.
        Dim sUrl As String = WebUtility.HtmlDecode(Text.RegularExpressions.Regex.Match(objSite.Html, "id='" & iMenu & "' data-url='([^']*)'").Groups(1).Value)
        ' The URL is resolved against the page's URL as a browser would, so ../ climbs out of
        ' CareDesk.
        Dim objResponse As HttpResponseMessage = objSite.Send(New Uri(New Uri(New Uri(SiteClient.SiteUrl), objSite.PageUrl), sUrl).AbsoluteUri)
        Assert.Equal(HttpStatusCode.OK, objResponse.StatusCode)
        ' Following it must reach /Login.aspx with the visit's query first.
        Assert.StartsWith("/Login.aspx?Pt_No=" & arrKeys(0) & "&VisitNo=" & arrKeys(1) & "&DoCode=" & arrKeys(2), objResponse.RequestMessage.RequestUri.PathAndQuery)
    End Sub
End Class
