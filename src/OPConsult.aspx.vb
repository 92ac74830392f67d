Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Web.Services

Partial Class EMR_OPConsult
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Builds the doctor's side menu as accordion HTML. Each run of rows that share a MenuGroupId
    ''' becomes one group block, and each row becomes a clickable div whose data-url carries the
    ''' current visit's context. The result goes into menuContainer. Returns True when the markup
    ''' was built, or False after logging an exception, in which case the container keeps whatever
    ''' it held before.
    ''' </summary>
    Private Function LoadDoctorsMenu() As Boolean
        Dim objBll As New MenuBLL
        Dim oGenFun As GenFunction
        Dim DtMenu As New DataTable
        Dim bRet As Boolean
        Dim GroupId As Integer
        Dim sbHtml As New System.Text.StringBuilder
        Dim sUrl As String = ""
        Try
            ' Groups are detected only by a change in MenuGroupId from one row to the next, so
            ' grouping depends on the returned rows being ordered by group. A group id that shows
            ' up again after another group starts a second block for it.
            DtMenu = objBll.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "CR", "E", "")
            ' Zero stands for "no group open yet", so closing tags are written only after a real
            ' group has been opened. Group ids are therefore expected to be positive.
            GroupId = 0
            For Each drw As DataRow In DtMenu.Select()
                ' Example: rows with group ids 3, 3, 5. Row one opens group 3. Row two only adds
                ' an item to it. Row three closes group 3 and opens group 5. The check after the
                ' loop closes group 5.
                If GroupId <> drw("MenuGroupId") Then
                    If GroupId > 0 Then
                        sbHtml.AppendLine("</article>")
                        sbHtml.AppendLine("</div>")
                    End If
                    sbHtml.AppendLine("<div class='divMenuGroup'>")
                    ' Every group radio shares the name 'accordion', so the browser keeps at most
                    ' one group checked. The label's for attribute links each title to its radio
                    ' through the id ac-<group id>.
                    sbHtml.AppendLine("<input id='ac-" & drw("MenuGroupId") & "' name='accordion' type='radio' />")
                    sbHtml.AppendLine("<label class='GroupTitle' for='ac-" & drw("MenuGroupId") & "'>" & drw("MenuGroup") & "</label>")
                    sbHtml.AppendLine("<article class='ac-medium'>")
                End If
                ' A null URL becomes an empty string so the string calls below do not fail. An
                ' empty URL still receives the context query string, which then begins with
                ' "?Pt_No=".
                If Not IsDBNull(drw("MenuUrl")) Then
                    sUrl = drw("MenuUrl")
                Else
                    sUrl = ""
                End If
                ' Picks the separator for the patient number. "page.aspx" becomes
                ' "page.aspx?Pt_No=…", while "page.aspx?x=1" becomes "page.aspx?x=1&Pt_No=…".
                ' Every later parameter is then added with "&".
                If sUrl.IndexOf("?") > -1 Then
                    ' Placeholder substitution happens only for URLs that already contain "?" and
                    ' contain "exturl" after the first character, because the test is > 0.
                    ' String.Replace is case-sensitive, so the tokens must be stored in lower
                    ' case, such as @pt_no, to be replaced.
                    If sUrl.ToLower.IndexOf("exturl") > 0 Then
                        sUrl = sUrl.Replace("@visitdate", Request.Item("VisitDate"))
                        sUrl = sUrl.Replace("@pt_no", Request.Item("pt_no"))
                        sUrl = sUrl.Replace("@docode", Request.Item("DoCode"))
                        sUrl = sUrl.Replace("@visitno", Request.Item("VisitNo"))
                        sUrl = sUrl.Replace("@usercode", Session("UserCode"))
                    End If
                    sUrl += "&Pt_No=" & Request.Item("pt_no")
                Else
                    sUrl += "?Pt_No=" & Request.Item("pt_no")
                End If
                sUrl += "&VisitNo=" & Request.Item("VisitNo")
                sUrl += "&DoCode=" & Request.Item("DoCode")
                sUrl += "&VisitDate=" & Request.Item("VisitDate")
                sUrl += "&VisitStatus=" & Request.Item("VisitStatus")
                ' These two fixed parameters are appended to every menu link, whatever its group
                ' or type.
                sUrl += "&EntryFrom=CD"
                sUrl += "&OPIP=OP"
                ' HtmlEncode turns each "&" into "&amp;" inside the attribute, and the browser
                ' decodes it back when script reads data-url. The ExtUrl class uses the same
                ' "exturl" > 0 test as the substitution above, so client script can tell external
                ' links apart.
                sbHtml.AppendLine("<div id='" & drw("MenuId") & "' data-url='" & System.Web.HttpUtility.HtmlEncode(sUrl) & "' class='SMenu " & IIf(sUrl.ToLower.IndexOf("exturl") > 0, "ExtUrl", "") & "'>" & drw("MenuName") & "</div>")
                ' Stores this row's group so the next row can tell whether a new group starts.
                GroupId = drw("MenuGroupId")
            Next
            ' Closes the last open group. This is skipped when no rows came back, because GroupId
            ' is still zero.
            If GroupId > 0 Then
                sbHtml.AppendLine("</article>")
                sbHtml.AppendLine("</div>")
            End If
            ' An empty result shows a fixed message instead of leaving an empty container.
            If DtMenu.Rows.Count > 0 Then
                menuContainer.InnerHtml = sbHtml.ToString
            Else
                menuContainer.InnerHtml = "<div style='margin-top:10px;padding-left:10px;font-size:12px;'>There is no menu available for you. You have no rights !<div>"
            End If
            bRet = True
        Catch ex As Exception
            oGenFun = New GenFunction
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Fills the patient banner for the patient in the pt_no request value: ID, name, treating
    ''' doctor, date of birth, visit date, sex, blood group and age, contact, address, alert
    ''' remarks, occupation, photo, insurance or scheme icons and VIP icons. After that it sets the
    ''' infection and emergency buttons, which happens even when pt_no is empty. Any exception is
    ''' logged, and the remaining steps are skipped.
    ''' </summary>
    Private Function LoadPatientInfo() As Boolean
        Dim objBll As New PatientBLL
        Dim DtPatients As New DataTable
        Dim oGenFun As New GenFunction
        Dim bRet As Boolean
        Dim sTmp As String
        Dim objSettingsBll As New Cylaza.Mediware.CAS.Domain.SettingsBLL
        Dim objAdoCriteria As New Cylaza.Mediware.CAS.Core.Criteria
        Dim objAdoDto As New Cylaza.Mediware.CAS.Core.DoctorDto
        Dim objAdoBll As New Cylaza.Mediware.CAS.Domain.DoctorBLL
        Dim sDoctorName As String = ""

        Dim hsDto As New Cylaza.Mediware.CAS.Core.HospitalSettingsDto

        Try
            hsDto = objSettingsBll.GetHospitalSettings()
            Dim sPtNo As String = Request("pt_no")
            ' Patient details load only for a non-empty pt_no. An empty value skips straight to
            ' the infection and emergency checks.
            If sPtNo.Length > 0 Then
                ' Only the first returned row is read. An empty table makes Rows(0) throw, and the
                ' catch block logs it.
                DtPatients = objBll.GetPatientById(sPtNo.Trim, "", "", "", "")
                lblPatientId.InnerText = DtPatients.Rows(0)("PT_NO")
                lblid.InnerText = DtPatients.Rows(0)("PT_NO")
                ' ProperCase capitalises the first letter of each word, so "JOHN SMITH" is shown
                ' as "John Smith".
                lblPatientName.InnerText = StrConv(DtPatients.Rows(0)("PTC_PTNAME"), VbStrConv.ProperCase)
                lblname.InnerText = StrConv(DtPatients.Rows(0)("PTC_PTNAME"), VbStrConv.ProperCase)
                ' The doctor comes from the DoCode request value, and only the first matching
                ' record is used. The name is built as "Salutation Name" and gets ",
                ' Qualification" appended only when the qualification is non-empty.
                objAdoCriteria.Clear()
                objAdoCriteria.Add("DoCode", "=", Request("DoCode"), "")
                objAdoDto = objAdoBll.Retrieve(objAdoCriteria)(0)
                sDoctorName = objAdoDto.Salutation & " " & objAdoDto.DocName
                If objAdoDto.DocQualification <> "" Then
                    sDoctorName = sDoctorName & ", " & objAdoDto.DocQualification
                End If
                LblDocName.InnerText = sDoctorName

                ' The date of birth is formatted once as dd/MM/yyyy and reused for both DOB
                ' labels.
                sTmp = oGenFun.GetDateString(DtPatients.Rows(0)("PTD_DOB"), "dd/MM/yyyy")
                lblPatientDob.InnerText = sTmp
                lblVisitDate.InnerText = Request("VisitDate")
                ' The comparison is between strings. A visit date passed in any format other than
                ' dd/MM/yyyy, even for today, is treated as back-dated and shown on a red
                ' background.
                If Request("VisitDate") <> oGenFun.GetDateString(DateTime.Today, "dd/MM/yyyy") Then
                    lblVisitDate.Style("background-color") = "rgb(223, 11, 28)"
                    lblVisitDate.Attributes("title") = "Back Date Visit"
                End If
                lbldob.InnerText = sTmp
                sTmp = ""
                ' Only the codes M, F, T and O are mapped to words. Any other code leaves the sex
                ' part blank.
                If DtPatients.Rows(0)("PTC_SEX") = "M" Then
                    sTmp = "Male"
                ElseIf DtPatients.Rows(0)("PTC_SEX") = "F" Then
                    sTmp = "Female"
                ElseIf DtPatients.Rows(0)("PTC_SEX") = "T" Then
                    sTmp = "Transgender"
                ElseIf DtPatients.Rows(0)("PTC_SEX") = "O" Then
                    sTmp = "Other"
                End If
                ' Worked example: sex "M", blood group "B+" and age 34 years, 2 months, 0 days
                ' build "Male  B+/ 34Y 2M". The day part is dropped because it is zero. With no
                ' sex and no blood group the same age gives just "34Y", because no slash is added.
                If sTmp <> "" Then sTmp = sTmp & "  "
                sTmp = sTmp & IIf(IsDBNull(DtPatients.Rows(0)("BLGROUP")), "", DtPatients.Rows(0)("BLGROUP"))
                If sTmp <> "" Then sTmp = sTmp & "/ "
                If DtPatients.Rows(0)("PTN_YEARAGE") > 0 Then
                    sTmp = sTmp & DtPatients.Rows(0)("PTN_YEARAGE") & "Y"
                End If
                If DtPatients.Rows(0)("PTN_MONTHAGE") > 0 Then
                    If sTmp <> "" Then sTmp = sTmp & " "
                    sTmp = sTmp & DtPatients.Rows(0)("PTN_MONTHAGE") & "M"
                End If
                If DtPatients.Rows(0)("PTN_DAYAGE") > 0 Then
                    If sTmp <> "" Then sTmp = sTmp & " "
                    sTmp = sTmp & DtPatients.Rows(0)("PTN_DAYAGE") & "D"
                End If
                lblPatientAge.InnerText = sTmp
                lblAge.InnerText = sTmp
                ' The "Contacts :" prefix appears only when a mobile number exists. Otherwise the
                ' label is cleared.
                lblPatientContact.InnerText = IIf(IsDBNull(DtPatients.Rows(0)("PTC_MOBILE")), "", "Contacts : " & DtPatients.Rows(0)("PTC_MOBILE"))
                lblpatientInsurance.InnerText = IIf(IsDBNull(DtPatients.Rows(0)("PTC_INSURANCECOMPANY")), "", DtPatients.Rows(0)("PTC_INSURANCECOMPANY"))
                sTmp = ""
                ' Each address part that is present is followed by ", ". Trim removes the final
                ' space and Substring removes the final comma, so "12 MAIN ST, " plus "TOWN, "
                ' becomes "12 Main St, Town". The length check prevents Substring(0, -1) when
                ' every part is null.
                If Not IsDBNull(DtPatients.Rows(0)("PTC_LOADD1")) Then sTmp = DtPatients.Rows(0)("PTC_LOADD1") & ", "
                If Not IsDBNull(DtPatients.Rows(0)("PTC_LOADD2")) Then sTmp = sTmp & DtPatients.Rows(0)("PTC_LOADD2") & ", "
                If Not IsDBNull(DtPatients.Rows(0)("PTC_LOADD3")) Then sTmp = sTmp & DtPatients.Rows(0)("PTC_LOADD3") & ", "
                If Not IsDBNull(DtPatients.Rows(0)("PTC_LOADD4")) Then sTmp = sTmp & DtPatients.Rows(0)("PTC_LOADD4") & ", "
                If Not IsDBNull(DtPatients.Rows(0)("PTC_LOPIN")) Then sTmp = sTmp & DtPatients.Rows(0)("PTC_LOPIN") & ", "

                sTmp = sTmp.Trim
                If sTmp.Length > 0 Then
                    sTmp = StrConv(sTmp.Substring(0, sTmp.Length - 1), VbStrConv.ProperCase)
                End If
                lblPatientAddress.InnerText = sTmp
                ' The remarks panel starts hidden and is shown only when alert remarks are stored.
                DivRemarks.Style("display") = "none"
                If Not IsDBNull(DtPatients.Rows(0)("PtAlertRemarks")) Then
                    txtRemarks.InnerText = StrConv(DtPatients.Rows(0)("PtAlertRemarks"), VbStrConv.ProperCase)
                    DivRemarks.Style("display") = "block"
                Else
                    txtRemarks.InnerText = ""
                    DivRemarks.Style("display") = "none"
                End If
                If Not IsDBNull(DtPatients.Rows(0)("OCCUPATION")) Then
                    lblPatientOccupation.Visible = True
                    lblPatientOccupation.InnerText = StrConv(DtPatients.Rows(0)("OCCUPATION"), VbStrConv.ProperCase)
                Else
                    ' A null occupation hides the label, so no empty line is left in the banner.
                    lblPatientOccupation.InnerText = " "
                    lblPatientOccupation.Visible = False
                End If
                If Not IsDBNull(DtPatients.Rows(0)("PatientPhoto")) Then
                    ' The photo path joins the hospital's WebImagePath, a "\PatientPhoto\" folder
                    ' and the stored file name. A null photo leaves the image's existing source
                    ' unchanged.
                    imgPhoto.Src = hsDto.WebImagePath & "\PatientPhoto\" & DtPatients.Rows(0)("PatientPhoto")
                End If
                Dim dtPtScheme As New DataTable
                Dim objBllPt As New Cylaza.Mediware.CAS.Domain.OutPatientBLL
                ' This call uses the key "Pt_no" while the rest of the page uses "pt_no". Request
                ' lookups ignore case, so both keys read the same value.
                dtPtScheme = objBllPt.GetPtInsuranceScheme(Request("Pt_no"), Request("VisitNo"))
                ' With no scheme row, the insurance controls keep their markup defaults. When both
                ' schemeCode and InsCode are set, the InsCode block runs second, so the insurance
                ' icon is shown and the scheme icon is hidden. The description falls back to "-".
                If (dtPtScheme.Rows.Count > 0) Then
                    'Insurance and company
                    If (Not IsDBNull(dtPtScheme.Rows(0)("schemeCode")) Or Not IsDBNull(dtPtScheme.Rows(0)("InsCode"))) Then
                        Me.lblInsuranceSchemeStat.Visible = True
                        If (Not IsDBNull(dtPtScheme.Rows(0)("schemeCode"))) Then
                            Me.imgInsStat.Visible = False
                            Me.imgSchStat.Visible = True
                        End If
                        If (Not IsDBNull(dtPtScheme.Rows(0)("InsCode"))) Then
                            Me.imgInsStat.Visible = True
                            Me.imgSchStat.Visible = False
                        End If
                        If (Not IsDBNull(dtPtScheme.Rows(0)("SchemeDesc"))) Then
                            Me.lblInsurSchemeName.InnerText = dtPtScheme.Rows(0)("SchemeDesc")
                        Else
                            Me.lblInsurSchemeName.InnerText = "-"
                        End If
                    Else
                        Me.imgInsStat.Visible = False
                        Me.imgSchStat.Visible = False
                        Me.lblInsuranceSchemeStat.Visible = False
                    End If
                End If
                ' The VIP and VVIP icons are only ever switched on here, never hidden, so their
                ' default visibility comes from the markup.
                If Not IsDBNull(DtPatients.Rows(0)("PTC_PTTYPE")) Then
                    If DtPatients.Rows(0)("PTC_PTTYPE") = "VI" Then
                        imgVIP.Visible = True
                    ElseIf DtPatients.Rows(0)("PTC_PTTYPE") = "VV" Then
                        imgVVIP.Visible = True
                    End If
                End If
            End If

            'Added for cautionary icons..
            Dim objBll1 As New Cylaza.Mediware.CAS.Domain.ReferenceBLL
            Dim result As String
            ' "CN" shows the contagious button and "VL" shows the vulnerable button. Any other
            ' result leaves both buttons as they were.
            result = objBll1.CheckInfectionStatus(Request("Pt_no"))
            If (result = "CN") Then
                btnContagious.Visible = True
                btnVulnerble.Visible = False
            ElseIf (result = "VL") Then
                btnVulnerble.Visible = True
                btnContagious.Visible = False
            End If

            ' The emergency button follows the visit's emergency flag on every call, so a refresh
            ' can also hide it again.
            Dim bEmergency As Boolean = objBll1.CheckEmergency(Request("VisitNo"))
            If bEmergency Then
                btnEmergency.Visible = True
            Else
                btnEmergency.Visible = False
            End If

        Catch ex As Exception
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

        Return bRet
    End Function
    ''' <summary>
    ''' Pins consult panels on load according to the logged-in doctor's settings. The doctor is read
    ''' from Session("DoCode"), not from the visit's DoCode request value. Values 1, 2 and 3 queue
    ''' script that clicks the pin image of the menu, the demographic panel, or both. Any other
    ''' value queues nothing. The script is wrapped in document-ready, so the clicks run after the
    ''' elements exist.
    ''' </summary>
    Private Sub FixPanels()
        Dim doctorSettings As New Cylaza.Mediware.CAS.Core.DoctorSettingsDto
        Dim objBll As New Cylaza.Mediware.CAS.Domain.SettingsBLL
        doctorSettings = objBll.GetDoctorSettings(Session("DoCode"))
        Select Case doctorSettings.FixedConsultPanel
            Case 1  'Fixed menu
                RunScript("$('img','#DivDialogTitle').click();", True)
            Case 2  'Fixed Demographic
                RunScript("$('img','#divPinPatientInfo').click();", True)
            Case 3  'Fixed Both
                RunScript("$('img','#DivDialogTitle').click();$('img','#divPinPatientInfo').click();", True)
        End Select
    End Sub
    ''' <summary>
    ''' Renders the allergy panel from three lookups of up to 50 rows. Rows of type "D" show
    ''' GenericName with an optional MedicineItem. Rows of type "X" show ALGYTYPE with OTHERALLERGY.
    ''' The untyped lookup contributes one summary line. Numbering in i runs on across the first two
    ''' lists. The panel is shown only when at least one line was written.
    ''' </summary>
    Private Function LoadAllergies() As Boolean
        Dim objBll As New AllergiesBLL
        Dim dtAllergies As DataTable = New DataTable
        Dim dtNonMedicines As DataTable
        Dim bRet As Boolean
        Dim sRemarks As String = ""
        Dim sbHtml As New System.Text.StringBuilder
        Dim i As Integer = 0
        Dim dtOverAll As New DataTable
        Try
            Dim sPtCode As String = Request("pt_no")
            If sPtCode.Length > 0 Then
                dtAllergies = objBll.RetrieveAsDt(sPtCode, 50, "D")
                dtNonMedicines = objBll.RetrieveAsDt(sPtCode, 50, "X")
                dtOverAll = objBll.RetrieveAsDt(sPtCode, 50, "")
                ' In VB, + binds tighter than &, so the two counts are added before the text is
                ' joined. Two drug rows and one other row give "Allergies ( 3 Nos. )". The summary
                ' line is not included in this count.
                sbHtml.Append("<h1 class='AllergyTitle'>Allergies ( " & dtAllergies.Rows.Count + dtNonMedicines.Rows.Count & " Nos. )</h1>")
                sbHtml.Append("<div  style='max-height:90px;overflow:auto;margin-top:5px'>")
                sbHtml.Append("<table style='width:100%'>")
                For Each drw As DataRow In dtAllergies.Select
                    If sRemarks.Length > 0 Then
                        sRemarks = sRemarks & "<br/>"
                    End If
                    i = i + 1
                    sbHtml.Append("<tr>")
                    sbHtml.Append("<td style='padding-right:8px;vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);color:gray'>" + i.ToString + ".")
                    sbHtml.Append("</td><td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230)'>")
                    ' Casing is applied before encoding. "PARACETAMOL" with item "TAB 500" becomes
                    ' "Paracetamol (Tab 500) ".
                    sbHtml.Append(System.Web.HttpUtility.HtmlEncode(StrConv(drw("GenericName") & IIf(IsDBNull(drw("MedicineItem")), "", " (" & drw("MedicineItem") & ") "), VbStrConv.ProperCase)))
                    sbHtml.Append("</td></tr>")
                Next
                For Each drw As DataRow In dtNonMedicines.Select
                    If sRemarks.Length > 0 Then
                        sRemarks = sRemarks & "<br/>"
                    End If
                    i = i + 1
                    sbHtml.Append("<tr>")
                    sbHtml.Append("<td style='padding-right:8px;vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);color:gray'>" + i.ToString + ".")
                    sbHtml.Append("</td><td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230)'>")
                    sbHtml.Append(System.Web.HttpUtility.HtmlEncode(StrConv(drw("ALGYTYPE") & " (" & drw("OTHERALLERGY") & ") ", VbStrConv.ProperCase)))
                    sbHtml.Append("</td></tr>")
                Next
                'added for nka,esrd
                If Not dtOverAll Is Nothing Then
                    If dtOverAll.Rows.Count > 0 Then
                        sbHtml.Append("<tr>")
                        ' The summary line also increments i, so the panel becomes visible even
                        ' when only a summary entry such as NKA is recorded. Only the first row's
                        ' OTHERALLERGY is used, and "NKA" in any letter case is shown as "No Known
                        ' Allergies".
                        i = i + 1
                        sbHtml.Append("<td style='vertical-align:top;border-bottom:1px solid rgb(230, 230, 230);font-weight: bold;'>")
                        If dtOverAll.Rows(0)("OTHERALLERGY").ToString.ToUpper = "NKA" Then
                            sbHtml.Append("No Known Allergies")
                        Else
                            sbHtml.Append(System.Web.HttpUtility.HtmlEncode(dtOverAll.Rows(0)("OTHERALLERGY").ToString))
                        End If
                        sbHtml.Append("</td></tr>")
                    End If
                End If

                sbHtml.Append("</table>")
                sbHtml.Append("</div>")
                DivAlergy.InnerHtml = sbHtml.ToString
                ' i counts every row written above, so zero means there is nothing to show and the
                ' panel is hidden.
                If i > 0 Then
                    DivAlergy.Visible = True
                Else
                    DivAlergy.Visible = False
                End If
            End If
        Catch ex As Exception
            ' The exception is logged, and the panel keeps whatever markup and visibility it had
            ' before the call.
            Dim oGenFun As New GenFunction
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            bRet = False
        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' All loading runs only on the first request. On postbacks the controls keep their state
    ''' through view state, and each button handler reloads only what it changes. CheckSession runs
    ''' before any loader. The pre-consult button is offered only when the VisitStatus request value
    ''' is "P" or "B".
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim oGeneric As New GenFunction
            oGeneric.CheckSession()
            LoadDoctorsMenu()
            LoadPatientInfo()
            FixPanels()
            LoadAllergies()
            LoadRsltReadyStatus()
            LoadFreeVisitStatus()
            If Request("VisitStatus") = "P" Or Request("VisitStatus") = "B" Then
                btnPreConsult.Visible = True
            Else
                btnPreConsult.Visible = False
            End If
            LoadDonordetails()
        End If
    End Sub
    ''' <summary>
    ''' Saves the trimmed remarks text for the patient in pt_no. On success it hides the save button
    ''' and shows the remarks panel. When the save reports failure, the save button stays visible so
    ''' the user can try again.
    ''' </summary>
    Private Function SavePatientRemarks() As Boolean
        Dim bRet As Boolean
        Dim obj As New PatientBLL
        Try
            Dim sPatient As String = Request("pt_no")
            If sPatient.Length > 0 Then
                If obj.SavePatientRemarks(sPatient, txtRemarks.Value.Trim(), "", "", "", "", "") Then
                    btnSaveRemarks.Style("display") = "none"
                    DivRemarks.Style("display") = "block"
                Else
                    btnSaveRemarks.Style("display") = "block"
                End If
            End If
        Catch ex As Exception
            Dim oGenFun As New GenFunction
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' A refresh here reloads both the allergy panel and the patient banner.
    ''' </summary>
    Protected Sub btnRefreshAllergy_ServerClick(sender As Object, e As EventArgs) Handles btnRefreshAllergy.ServerClick
        LoadAllergies()
        LoadPatientInfo()
    End Sub

    Protected Sub btnRefreshPatientInfo_ServerClick(sender As Object, e As EventArgs) Handles btnRefreshPatientInfo.ServerClick
        LoadPatientInfo()
    End Sub

    Protected Sub btnSaveRemarks_ServerClick(sender As Object, e As EventArgs) Handles btnSaveRemarks.ServerClick
        SavePatientRemarks()
    End Sub
    'Run jQuery scripts at client
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        ' When addScriptTag is set, the script is wrapped in a jQuery document-ready handler. The
        ' True passed to RegisterClientScriptBlock separately makes the ScriptManager emit the
        ' script tags.
        If addScriptTag = True Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key combines the current time to the second with a random number from Rnd. Several
        ' scripts registered in the same request therefore get distinct keys, because a block
        ' whose key is already registered would be dropped.
        System.Web.UI.ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub
    ''' <summary>
    ''' Moves a visit past the pre-consult stage. This is allowed only when nurse notes exist for
    ''' the visit or the stored status is already "B". Within that, the update is called only for
    ''' status "P" or "B". Otherwise a warning is shown. Example: notes exist and the status is "P",
    ''' so the update runs. No notes and status "P" gives the warning. When the update succeeds, the
    ''' button is disabled.
    ''' </summary>
    Protected Sub btnPreConsult_ServerClick(sender As Object, e As EventArgs) Handles btnPreConsult.ServerClick
        Dim objBll As New CareDeskBLL
        Dim sstatus As String = ""
        Dim dtpatientvitals As DataTable = objBll.GetNurseNotes(Request("pt_no").ToString.Trim, Request("VisitNo").ToString.Trim, "")
        Dim dterlyvisitstaus As DataTable = objBll.GetVisitStatus(Request("VisitNo").ToString.Trim, Request("DoCode").ToString.Trim)
        Dim result As Boolean = False
        If dterlyvisitstaus.Rows.Count > 0 Then
            ' With no status row, sstatus stays empty. The visit then passes the first check only
            ' when notes exist, and the update is skipped.
            sstatus = dterlyvisitstaus.Rows(0)("VSC_STATUS")
        End If
        If (dtpatientvitals IsNot Nothing AndAlso dtpatientvitals.Rows.Count > 0) Or sstatus = "B" Then
            If (sstatus = "P" Or sstatus = "B") Then
                result = objBll.UpdateVisitStatus(Request("VisitNo").ToString.Trim, Request("DoCode").ToString.Trim)
            End If
        Else
            RunScript("ShowError('Warning','Visit status cannot change before entry made to assessment or vitals ');", False)
        End If

        If result = True Then
            btnPreConsult.Disabled = True
        End If
    End Sub

    Protected Sub BtnPatRecord_ServerClick(sender As Object, e As EventArgs) Handles BtnPatRecord.ServerClick
        ' Redirects to the patient record page with the current visit context and
        ' Page=EMRSEARCHCD. Response.Redirect ends the current response at this point.
        Response.Redirect("../pr/patientrecord.aspx?pt_no=" & Request("pt_no") & "&VisitNo=" & Request("VisitNo") & "&DoCode=" & Request("DoCode") & "&VisitDate=" & Request("VisitDate") + "&Page=EMRSEARCHCD")
    End Sub
    ''' <summary>
    ''' Page method called from client script with a dictionary that must contain the keys Result,
    ''' Visitno, Docode and FreeVisit. A missing key throws, and the method returns "Failed to
    ''' update". An empty FreeVisit is sent as "N". An update is attempted only when Result, Visitno
    ''' and Docode are all non-empty.
    ''' </summary>
    <WebMethod()>
    Public Shared Function SaveRsltReady(ByVal paramData As Dictionary(Of String, String)) As String

        Dim objBll As New CareDeskBLL
        Dim rsltReady As String = ""
        Dim visitno As String = ""
        Dim docode As String = ""
        Dim freevisit As String = ""

        Try
            rsltReady = paramData("Result").ToString.Trim
            visitno = paramData("Visitno").ToString.Trim
            docode = paramData("Docode").ToString.Trim
            If (paramData("FreeVisit").ToString.Trim.Length > 0) Then
                freevisit = paramData("FreeVisit").ToString.Trim
            Else
                freevisit = "N"
            End If
            If rsltReady <> "" And visitno <> "" And docode <> "" Then
                If objBll.UpdateRsltReadyStatus(visitno, docode, rsltReady, freevisit) Then
                    Return "Status updated successfully"
                Else
                    Return "Failed to update"
                End If
            End If
            Return "Failed to update"
        Catch ex As Exception
            Dim oGenFun As New GenFunction
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "Failed to update"
        End Try
    End Function
    ''' <summary>
    ''' Ticks the result-ready box only when the stored value is exactly "Y". On any exception the
    ''' checkbox keeps its markup default.
    ''' </summary>
    Private Sub LoadRsltReadyStatus()

        Dim objBll As New CareDeskBLL
        Dim rsltReady As String = "N"

        Try
            rsltReady = objBll.LoadRsltReadyStatus(Request("VisitNo").ToString.Trim, Request("DoCode").ToString.Trim)
            chkRsltReady.Checked = IIf(rsltReady = "Y", True, False)
        Catch ex As Exception
            Dim oGenFun As New GenFunction
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the free-visit row only when LoadVisitStatus returns a value other than "N" and the
    ''' visit's vsc_status is "V", "P" or "B". For example, a non-"N" result with any other status
    ''' still hides the row. The checkbox is then ticked only when the stored free-visit value is
    ''' "Y".
    ''' </summary>
    Private Sub LoadFreeVisitStatus()

        Dim objBll As New CareDeskBLL
        Dim freeVisit As String = "N"

        Dim vstatus As String
        Dim visitstatus As String = ""
        Dim dtVstatus As New DataTable
        vstatus = "N"
        Try
            vstatus = objBll.LoadVisitStatus(Request("VisitNo").ToString.Trim, Request("DoCode").ToString.Trim)
            If vstatus = "N" Then
                trfreevisit.Visible = False
            Else
                dtVstatus = objBll.GetVisitStatus(Request("VisitNo").ToString.Trim, Request("DoCode").ToString.Trim)
                If dtVstatus.Rows.Count > 0 Then
                    visitstatus = dtVstatus.Rows(0)("vsc_status")
                End If
                If (visitstatus = "V" OrElse visitstatus = "P" OrElse visitstatus = "B") Then
                    trfreevisit.Visible = True

                Else

                    trfreevisit.Visible = False

                End If
            End If
            freeVisit = objBll.LoadFreeVisitStatus(Request("VisitNo").ToString.Trim, Request("DoCode").ToString.Trim)
            ChkfreeVisit.Checked = IIf(freeVisit = "Y", True, False)
        Catch ex As Exception
            Dim oGenFun As New GenFunction
            oGenFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name &
                " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Sub
    ''' <summary>
    ''' Sets the donor controls from the visit record. The button caption doubles as the state that
    ''' btnDonor_ServerClick reads: "Unmark Donor" means the visit is marked as a donor. When no
    ''' visit is found, the controls keep their markup defaults.
    ''' </summary>
    Public Sub LoadDonordetails()

        Dim objBll As New Cylaza.Mediware.CAS.Domain.VisitBLL
        Dim visit As New Cylaza.Mediware.CAS.Core.VisitDto
        visit = objBll.GetVisit(Request("VisitNo"), Request("pt_no"), Request("DoCode"), "")
        If visit IsNot Nothing Then
            If visit.IsDonor Then
                lblDonor.Visible = True
                btnDonor.Visible = True
                btnDonor.Value = "Unmark Donor"
                btnDonor.Attributes.Add("title", "Unmark Donor")
                lblTitleDonor.Visible = True

            Else
                lblDonor.Visible = False
                btnDonor.Visible = True
                lblTitleDonor.Visible = False
                btnDonor.Value = "Donor"
                btnDonor.Attributes.Add("title", "Mark as Donor")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the donor mark based on the button caption. A successful mark flips the caption to
    ''' "Unmark Donor", and a successful unmark restores "Donor" and hides both donor labels. A
    ''' failed mark resets the controls to the unmarked look, while a failed unmark changes nothing.
    ''' </summary>
    Protected Sub btnDonor_ServerClick(sender As Object, e As EventArgs) Handles btnDonor.ServerClick
        Dim objBll As New Cylaza.Mediware.CAS.Domain.VisitBLL
        Dim donorStatus As String = ""
        If btnDonor.Value = "Unmark Donor" Then
            donorStatus = "N"
        Else
            donorStatus = "Y"
        End If

        If objBll.SetPatientAsDonor(Request("VisitNo"), Request("DoCode"), donorStatus) Then
            btnDonor.Visible = True
            lblDonor.Visible = True
            If donorStatus = "Y" Then
                btnDonor.Value = "Unmark Donor"
                btnDonor.Attributes.Add("title", "Unmark Donor")
            Else
                btnDonor.Value = "Donor"
                btnDonor.Attributes.Add("title", "Mark as Donor")
                lblDonor.Visible = False
                lblTitleDonor.Visible = False
            End If
        ElseIf donorStatus = "Y" Then
            lblDonor.Visible = False
            btnDonor.Visible = True
            btnDonor.Value = "Donor"
            btnDonor.Attributes.Add("title", "Mark as Donor")
        End If

    End Sub
End Class
