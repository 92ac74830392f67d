' Builds the server control tree and the rendered HTML for the outpatient consultation page at
' ~/CareDesk/OPConsult.aspx, whose behaviour comes from EMR_OPConsult. FrameworkInitialize points
' the page at a shared string resource, then BuildControlTree builds one form, and each
' BuildControl function creates a control, stores it in the page field of the same name and sets
' its attributes. Static markup between controls comes from inline literals or from slices of the
' shared string resource. Those slices are read in strictly increasing, back-to-back offsets:
' literal controls cover characters 0 to 3431 and RenderPage writes the rest. RenderPage writes
' the page shell, injects encoded request values into script text, renders the form and closes the
' document.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    Partial Public Class caredesk_opconsult_aspx
        Inherits EMR_OPConsult
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of this page type, so the resource read and the dependency list
        ''' below happen only for the first instance constructed; later instances reuse both.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource after the first construction. FrameworkInitialize hands
        ''' it to SetStringResourcePointer, and every CreateResourceBasedLiteralControl and
        ''' WriteUTF8ResourceString call reads from it by offset.
        ''' </summary>
        Private Shared stringResource As Object
        ''' <summary>
        ''' Declared Shadows, so this shared value hides any inherited member called
        ''' fileDependencies. It holds the wrapped form of the two paths listed in the constructor,
        ''' built once and passed to AddWrappedFileDependencies on every request.
        ''' </summary>
        Private Shared Shadows fileDependencies As Object

        ''' <summary>
        ''' AppRelativeVirtualPath is set on every instance before anything else, because relative
        ''' URLs such as "../Img/..." in the child controls resolve against this page's directory.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/CareDesk/OPConsult.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' In VB, Dim dependencies(1) gives an upper bound of 1, so the array has exactly
                ' two slots: the markup file and its code file.
                Dim dependencies(1) As String
                dependencies(0) = "~/CareDesk/OPConsult.aspx"
                dependencies(1) = "~/CareDesk/OPConsult.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Runs on every construction, outside the initialized check, so each request gets this
            ' timeout value and not just the first one.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off automatic name-based wiring of page events such as Page_Load.
        ''' Any handlers in EMR_OPConsult run only if they are attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Builds the ScriptManager that the UpdatePanel and UpdateProgress on this form depend on.
        ''' BuildControlOpConsult adds it ahead of both, because ASP.NET AJAX requires the
        ''' ScriptManager to appear before any control that needs it.
        ''' </summary>
        Private Function BuildControlScriptManager1() As ScriptManager
            Dim control As New ScriptManager()
            ScriptManager1 = control
            control.ID = "ScriptManager1"
            Return control
        End Function

        ''' <summary>
        ''' A section element with the ac-container class that holds only whitespace when built.
        ''' Whatever it shows has to be added to it later by server code or client script.
        ''' </summary>
        Private Function BuildControlmenuContainer() As HtmlGenericControl
            Dim control As New HtmlGenericControl("section")
            menuContainer = control
            CType(control, IAttributeAccessor).SetAttribute("class", "ac-container")
            control.ID = "menuContainer"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbCrLf & vbTab & "        "))
            Return control
        End Function

        ''' <summary>
        ''' Template body for updateProgress1. It is run into the template container each time the
        ''' progress template is instantiated, and only adds a static "Working...Please Wait..."
        ''' div.
        ''' </summary>
        Private Sub BuildProgressTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div class=""divLoadStatus"" style=""top: 40px"">" & vbCrLf & "                    Working...Please Wait...</div>" & vbCrLf & "            "))
        End Sub

        ''' <summary>
        ''' With no AssociatedUpdatePanelID set, this progress indicator shows during any
        ''' asynchronous postback on the page, not only those from UpdPanelAllergy.
        ''' </summary>
        Private Function BuildControlupdateProgress1() As UpdateProgress
            Dim control As New UpdateProgress()
            updateProgress1 = control
            ' The template is stored as a builder wrapping BuildProgressTemplate, so that markup
            ' is created when UpdateProgress instantiates the template, not here.
            control.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildProgressTemplate))
            control.ID = "updateProgress1"
            Return control
        End Function

        ''' <summary>
        ''' Starts with the placeholder image nophoto.png. TemplateControl is set to this page so
        ''' the relative "../Img" path resolves against ~/CareDesk/, even though the image sits
        ''' inside the UpdatePanel template container.
        ''' </summary>
        Private Function BuildControlimgPhoto() As HtmlImage
            Dim control As New HtmlImage()
            imgPhoto = control
            control.TemplateControl = Me
            control.Src = "../Img/nophoto.png"
            control.ID = "imgPhoto"
            CType(control, IAttributeAccessor).SetAttribute("class", "LGShadow LGBorder")
            CType(control, IAttributeAccessor).SetAttribute("style", "padding: 4px; border-color: rgb(168, 168, 168); width: 43%;")
            Return control
        End Function

        ''' <summary>
        ''' Rendered only when server code sets Visible to True. While hidden the img tag is not
        ''' emitted at all, so client script cannot find btnContagious by id.
        ''' </summary>
        Private Function BuildControlbtnContagious() As HtmlImage
            Dim control As New HtmlImage()
            btnContagious = control
            control.TemplateControl = Me
            control.Src = "../img/Diseases.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "Contagious")
            CType(control, IAttributeAccessor).SetAttribute("class", "Vulnerable Contagious InfectionFlag")
            control.Visible = False
            control.ID = "btnContagious"
            CType(control, IAttributeAccessor).SetAttribute("style", "margin-top: -2px;width:auto;cursor:pointer;")
            Return control
        End Function

        ''' <summary>
        ''' Shares the Vulnerable and InfectionFlag classes with btnContagious, so a selector on
        ''' either class matches both images. Only btnContagious also carries the Contagious class.
        ''' </summary>
        Private Function BuildControlbtnVulnerble() As HtmlImage
            Dim control As New HtmlImage()
            btnVulnerble = control
            control.TemplateControl = Me
            control.Src = "../img/Diseases.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "Vulnerable")
            CType(control, IAttributeAccessor).SetAttribute("class", "Vulnerable  InfectionFlag")
            control.Visible = False
            control.ID = "btnVulnerble"
            CType(control, IAttributeAccessor).SetAttribute("style", "margin-top: -2px;width:auto;cursor:pointer;")
            Return control
        End Function

        ''' <summary>
        ''' Hidden by default like the other status images. Unlike btnContagious and btnVulnerble it
        ''' has no class attribute, so class-based selectors on InfectionFlag do not reach it.
        ''' </summary>
        Private Function BuildControlbtnEmergency() As HtmlImage
            Dim control As New HtmlImage()
            btnEmergency = control
            control.TemplateControl = Me
            control.Src = "../Img/Emergency.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "Emergency")
            control.Visible = False
            control.ID = "btnEmergency"
            CType(control, IAttributeAccessor).SetAttribute("style", "width:auto;")
            Return control
        End Function

        ''' <summary>
        ''' imgVIP and imgVVIP below are built the same way and both start invisible. Which one, if
        ''' either, appears depends on code that sets Visible at run time.
        ''' </summary>
        Private Function BuildControlimgVIP() As HtmlImage
            Dim control As New HtmlImage()
            imgVIP = control
            control.TemplateControl = Me
            control.Src = "../Img/vip.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "VIP Patient")
            control.Visible = False
            control.ID = "imgVIP"
            CType(control, IAttributeAccessor).SetAttribute("style", "padding-top: 5px;width:auto;")
            Return control
        End Function

        Private Function BuildControlimgVVIP() As HtmlImage
            Dim control As New HtmlImage()
            imgVVIP = control
            control.TemplateControl = Me
            control.Src = "../Img/vvip.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "VVIP Patient")
            control.Visible = False
            control.ID = "imgVVIP"
            CType(control, IAttributeAccessor).SetAttribute("style", "padding-top: 5px;width:auto;")
            Return control
        End Function

        ''' <summary>
        ''' The in-panel donor badge. Its text is fixed at "Donor", so only its Visible flag changes
        ''' what the user sees; lblTitleDonor outside the panel is a separate control with the same
        ''' text.
        ''' </summary>
        Private Function BuildControllblDonor() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblDonor = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "blueOvalBox")
            control.ID = "lblDonor"
            control.Visible = False
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            Donor" & vbCrLf & "                        "))
            Return control
        End Function

        ''' <summary>
        ''' Like the other patient detail divs that follow, this starts with nothing but a
        ''' whitespace literal. Anything it displays has to be written into it after the tree is
        ''' built.
        ''' </summary>
        Private Function BuildControllblPatientId() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientId = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "BlueRTCurveBox")
            control.ID = "lblPatientId"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblPatientName() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientName = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "RedRBCurveBox")
            control.ID = "lblPatientName"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblPatientAge() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientAge = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "lblPatientAge"
            ' The inline style value contains CR/LF and indentation from the markup. Browsers
            ' treat that whitespace inside a style attribute as insignificant, so the declarations
            ' still apply.
            CType(control, IAttributeAccessor).SetAttribute("style", "text-align: right; font-weight: bold;" & vbCrLf & "                        font-size: 14px; color: black; line-height: 21px; border-bottom: 1px solid gray;" & vbCrLf & "                        margin-bottom: 5px;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblPatientDob() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientDob = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "lblPatientDob"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblPatientContact() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientContact = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "lblPatientContact"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblpatientInsurance() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblpatientInsurance = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "lblpatientInsurance"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblPatientAddress() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientAddress = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "lblPatientAddress"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControllblPatientOccupation() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblPatientOccupation = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "lblPatientOccupation"
            CType(control, IAttributeAccessor).SetAttribute("style", "background-color: rgba(57, 153, 19, 0.16);" & vbCrLf & "                        color: rgb(27, 25, 27); font-weight: bold; padding: 5px;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        Private Function BuildControlLblDocName() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            LblDocName = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "PSub")
            control.ID = "LblDocName"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Return control
        End Function

        ''' <summary>
        ''' No TemplateControl is set here or on the two images below. They reach the page through
        ''' their parent lblInsuranceSchemeStat once it is added to the tree.
        ''' </summary>
        Private Function BuildControllblInsurSchemeName() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lblInsurSchemeName = control
            control.ID = "lblInsurSchemeName"
            Return control
        End Function

        ''' <summary>
        ''' imgInsStat and imgSchStat are both floated right. They are added after
        ''' lblInsurSchemeName, so each later one floats further left, and the scheme icon ends up
        ''' to the left of the insured icon.
        ''' </summary>
        Private Function BuildControlimgInsStat() As HtmlImage
            Dim control As New HtmlImage()
            imgInsStat = control
            control.Src = "../Img/umbrella.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "Insured")
            CType(control, IAttributeAccessor).SetAttribute("style", "position: relative; margin-top: 3px; float: right;")
            control.ID = "imgInsStat"
            Return control
        End Function

        Private Function BuildControlimgSchStat() As HtmlImage
            Dim control As New HtmlImage()
            imgSchStat = control
            control.Src = "../Img/Scheme.png"
            CType(control, IAttributeAccessor).SetAttribute("title", "Scheme")
            CType(control, IAttributeAccessor).SetAttribute("style", "position: relative; margin-top: 3px; float: right;")
            control.ID = "imgSchStat"
            Return control
        End Function

        ''' <summary>
        ''' Parent of the scheme name label and the two status icons. The order of the
        ''' AddParsedSubObject calls below is their order in the DOM, with whitespace literals
        ''' between them.
        ''' </summary>
        Private Function BuildControllblInsuranceSchemeStat() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            lblInsuranceSchemeStat = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("class", "RedRBCurveBox")
            control.ID = "lblInsuranceSchemeStat"
            CType(control, IAttributeAccessor).SetAttribute("style", "    background-color: rgb(109, 109, 109);font-weight: normal;line-height: 20px;margin-top: 2px;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControllblInsurSchemeName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlimgInsStat())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlimgSchStat())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                     "))
            Return control
        End Function

        ''' <summary>
        ''' A label styled as a green badge. The literal text around it at its call site wraps it in
        ''' a divVisitInfo div titled "Visit Date".
        ''' </summary>
        Private Function BuildControllblVisitDate() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lblVisitDate = control
            control.TemplateControl = Me
            control.ID = "lblVisitDate"
            CType(control, IAttributeAccessor).SetAttribute("style", "background-color: #8BC34A;padding:5px;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            Return control
        End Function

        ''' <summary>
        ''' The maxlength attribute of 2000 is only rendered into the HTML for the browser to apply.
        ''' The placeholder and max-height are presentation only.
        ''' </summary>
        Private Function BuildControltxtRemarks() As HtmlTextArea
            Dim control As New HtmlTextArea()
            txtRemarks = control
            CType(control, IAttributeAccessor).SetAttribute("placeholder", "Enter Remarks")
            control.ID = "txtRemarks"
            CType(control, IAttributeAccessor).SetAttribute("maxlength", "2000")
            CType(control, IAttributeAccessor).SetAttribute("style", "max-height: 300px;")
            Return control
        End Function

        ''' <summary>
        ''' Rendered with display:none and type "button", so it stays hidden until client script
        ''' changes its style. Clicking it does not submit the form the way a submit button would.
        ''' </summary>
        Private Function BuildControlbtnSaveRemarks() As HtmlInputButton
            Dim control As New HtmlInputButton()
            btnSaveRemarks = control
            CType(control, IAttributeAccessor).SetAttribute("type", "button")
            control.ID = "btnSaveRemarks"
            control.Value = "Save"
            CType(control, IAttributeAccessor).SetAttribute("class", "NewButton")
            CType(control, IAttributeAccessor).SetAttribute("style", "display: none;margin-left:185px;")
            Return control
        End Function

        ''' <summary>
        ''' The image inside this div is a raw literal, not a server control, so server code cannot
        ''' reach it. Only txtRemarks and btnSaveRemarks are exposed as fields.
        ''' </summary>
        Private Function BuildControlDivRemarks() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            DivRemarks = control
            control.TemplateControl = Me
            control.ID = "DivRemarks"
            CType(control, IAttributeAccessor).SetAttribute("style", "width: 100%;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <img src=""../img/DocComments.png"" style=""position: fixed; margin-top: 15px; margin-left: 3px;"" />" & vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildControltxtRemarks())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildControlbtnSaveRemarks())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        ''' <summary>
        ''' This button and btnRefreshPatientInfo below are rendered but hidden with display:none.
        ''' They exist in the DOM with a known id, unlike controls whose Visible is False.
        ''' </summary>
        Private Function BuildControlbtnRefreshAllergy() As HtmlInputButton
            Dim control As New HtmlInputButton()
            btnRefreshAllergy = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("type", "button")
            control.ID = "btnRefreshAllergy"
            control.Value = "refresh"
            CType(control, IAttributeAccessor).SetAttribute("style", "display: none")
            Return control
        End Function

        Private Function BuildControlbtnRefreshPatientInfo() As HtmlInputButton
            Dim control As New HtmlInputButton()
            btnRefreshPatientInfo = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("type", "button")
            control.ID = "btnRefreshPatientInfo"
            control.Value = "refresh"
            CType(control, IAttributeAccessor).SetAttribute("style", "display: none")
            Return control
        End Function

        ''' <summary>
        ''' BtnPatRecord, btnPreConsult and btnDonor are all plain type="button" inputs sharing the
        ''' NewButton class, and all are placed together in the padded div opened in the literal
        ''' before them.
        ''' </summary>
        Private Function BuildControlBtnPatRecord() As HtmlInputButton
            Dim control As New HtmlInputButton()
            BtnPatRecord = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("type", "button")
            CType(control, IAttributeAccessor).SetAttribute("class", "NewButton")
            control.ID = "BtnPatRecord"
            CType(control, IAttributeAccessor).SetAttribute("title", "View medical record")
            control.Value = "Medical Record"
            CType(control, IAttributeAccessor).SetAttribute("style", "padding: 6px;margin-top: 4px;")
            Return control
        End Function

        Private Function BuildControlbtnPreConsult() As HtmlInputButton
            Dim control As New HtmlInputButton()
            btnPreConsult = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("type", "button")
            control.ID = "btnPreConsult"
            CType(control, IAttributeAccessor).SetAttribute("class", "NewButton")
            CType(control, IAttributeAccessor).SetAttribute("title", "Marsk as pre-consulted")
            control.Value = "Pre-Consult"
            CType(control, IAttributeAccessor).SetAttribute("style", "padding: 6px;")
            Return control
        End Function

        Private Function BuildControlbtnDonor() As HtmlInputButton
            Dim control As New HtmlInputButton()
            btnDonor = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("type", "button")
            CType(control, IAttributeAccessor).SetAttribute("class", "NewButton")
            control.ID = "btnDonor"
            control.Value = "Mark as donor"
            CType(control, IAttributeAccessor).SetAttribute("title", "Mark as donor")
            CType(control, IAttributeAccessor).SetAttribute("style", "padding: 6px; margin-top: 4px;")
            Return control
        End Function

        ''' <summary>
        ''' Setting Name here is followed by ChkfreeVisit being given the same Name value. Code that
        ''' looks up either box should go by its ID, which differs between the two.
        ''' </summary>
        Private Function BuildControlchkRsltReady() As HtmlInputCheckBox
            Dim control As New HtmlInputCheckBox()
            chkRsltReady = control
            control.TemplateControl = Me
            CType(control, IAttributeAccessor).SetAttribute("type", "checkbox")
            control.ID = "chkRsltReady"
            control.Name = "Result Ready"
            CType(control, IAttributeAccessor).SetAttribute("style", "vertical-align:-3px")
            Return control
        End Function

        ''' <summary>
        ''' Unlike chkRsltReady it has no TemplateControl assignment. It inherits one through the
        ''' table cell and row it is placed in.
        ''' </summary>
        Private Function BuildControlChkfreeVisit() As HtmlInputCheckBox
            Dim control As New HtmlInputCheckBox()
            ChkfreeVisit = control
            CType(control, IAttributeAccessor).SetAttribute("type", "checkbox")
            control.ID = "ChkfreeVisit"
            control.Name = "Result Ready"
            CType(control, IAttributeAccessor).SetAttribute("style", "vertical-align:-3px;")
            Return control
        End Function

        ''' <summary>
        ''' Each table cell is built as an HtmlTableCell, because HtmlTableRow only accepts cell
        ''' children. That is why the checkbox is wrapped in this cell and not added to the row
        ''' directly.
        ''' </summary>
        Private Function BuildFreeVisitCheckCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            CType(cell, IAttributeAccessor).SetAttribute("style", "width: 10%;")
            Dim parser As IParserAccessor = cell
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                   "))
            parser.AddParsedSubObject(BuildControlChkfreeVisit())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
            Return cell
        End Function

        Private Function BuildFreeVisitLabelCell() As HtmlTableCell
            Dim cell As New HtmlTableCell("td")
            Dim parser As IParserAccessor = cell
            ' The label is raw literal HTML pointing at "ChkfreeVisit". Clicking "FollowUp"
            ' toggles the box only while the rendered checkbox id stays exactly ChkfreeVisit.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <label for=""ChkfreeVisit"" id=""lblFreevisit"" style=""font-weight: bold; cursor: pointer;"">" & vbCrLf & "                                        FollowUp</label>" & vbCrLf & "                                "))
            Return cell
        End Function

        ''' <summary>
        ''' Cells are added through Cells.Add, not the parser interface. The checkbox cell must be
        ''' added first so it renders to the left of the FollowUp label cell.
        ''' </summary>
        Private Sub BuildFreeVisitCells(cells As HtmlTableCellCollection)
            cells.Add(BuildFreeVisitCheckCell())
            cells.Add(BuildFreeVisitLabelCell())
        End Sub

        ''' <summary>
        ''' The row's server parent is the UpdatePanel template container, not a server-side table.
        ''' Its HTML table is formed only by the literal text emitted around it.
        ''' </summary>
        Private Function BuildControltrfreevisit() As HtmlTableRow
            Dim row As New HtmlTableRow()
            trfreevisit = row
            row.TemplateControl = Me
            row.ID = "trfreevisit"
            BuildFreeVisitCells(row.Cells)
            Return row
        End Function

        ''' <summary>
        ''' Built empty apart from whitespace and capped at 125px high, so any allergy content
        ''' placed in it is limited to that height by the max-height rule.
        ''' </summary>
        Private Function BuildControlDivAlergy() As HtmlGenericControl
            Dim control As New HtmlGenericControl("div")
            DivAlergy = control
            control.TemplateControl = Me
            control.ID = "DivAlergy"
            CType(control, IAttributeAccessor).SetAttribute("class", "Alergy LGShadow LGBorder")
            CType(control, IAttributeAccessor).SetAttribute("style", "max-height:125px;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            Return control
        End Function

        ''' <summary>
        ''' Body of UpdPanelAllergy's content template, run once per template instantiation. Every
        ''' field it assigns, from imgPhoto to DivAlergy, stays Nothing until UpdatePanel
        ''' instantiates the template. Controls and literal chunks alternate in the exact order
        ''' needed for the emitted HTML to balance.
        ''' </summary>
        Private Sub BuildAllergyPanelContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControlimgPhoto())
            ' Reads resource characters 0 to 575 (offset 0, length 576). The next resource literal
            ' in this method starts at 576, and the one after at 576 + 257 = 833.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 576, True))
            parser.AddParsedSubObject(BuildControlbtnContagious())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlbtnVulnerble())
            parser.AddParsedSubObject(New LiteralControl("                                                        " & vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlbtnEmergency())
            parser.AddParsedSubObject(New LiteralControl("                            " & vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlimgVIP())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlimgVVIP())
            ' The closing div tags here and in the next literal close elements opened in earlier
            ' literal text, not server controls. The surrounding images and labels are server
            ' siblings, and only the emitted markup nests them.
            parser.AddParsedSubObject(New LiteralControl("                          " & vbCrLf & "                        </div>" & vbCrLf & "                         "))
            parser.AddParsedSubObject(BuildControllblDonor())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    " & vbCrLf & "                    <!--Patient #<br>-->" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientId())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div id=""DivPatDisesList"" class=""LGShadow LGBorder"" style=""position:absolute;width: 500px; display: none;z-index:150"">" & vbCrLf & "                    </div>" & vbCrLf & "                    <!-- Name <br>-->" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <!--Gender/ Age <br>-->" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientAge())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <!--DOB<br>-->" & vbCrLf & "                    " & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientDob())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientContact())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblpatientInsurance())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""PSub"" id=""lblpatientInsuranceInfo"">" & vbCrLf & "                    </div>" & vbCrLf & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientAddress())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblPatientOccupation())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControlLblDocName())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControllblInsuranceSchemeStat())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div id=""divVisitInfo"" title=""Visit Date"" style="";font-weight: bold; color: white;"">                        " & vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildControllblVisitDate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>                    " & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControlDivRemarks())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControlbtnRefreshAllergy())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControlbtnRefreshPatientInfo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div style=""padding-top: 2px;padding-bottom: 4px;"">" & vbCrLf & "                        "))
            parser.AddParsedSubObject(BuildControlBtnPatRecord())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(BuildControlbtnPreConsult())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                          "))
            parser.AddParsedSubObject(BuildControlbtnDonor())
            ' Resource slice from 576 with length 257, ending at 833, the exact offset where the
            ' following slice begins. Offsets must stay contiguous with the slices on either side.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(576, 257, True))
            parser.AddParsedSubObject(BuildControlchkRsltReady())
            ' Slice from 833 with length 588, ending at 1421. BuildControlOpConsult continues the
            ' sequence from 1421, so the resource is consumed in order across both methods.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(833, 588, True))
            parser.AddParsedSubObject(BuildControltrfreevisit())
            ' The only table markup written directly in this method is this closing tag. Moving
            ' trfreevisit or the resource literals around it would leave the row outside its table
            ' in the output.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </table>" & vbCrLf & "                    </div>" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildControlDivAlergy())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        End Sub

        ''' <summary>
        ''' Everything inside this panel is re-rendered on asynchronous postbacks handled by the
        ''' page's ScriptManager. Controls built outside it, such as lblid and lblname, are not
        ''' refreshed by those partial updates.
        ''' </summary>
        Private Function BuildControlUpdPanelAllergy() As UpdatePanel
            Dim control As New UpdatePanel()
            UpdPanelAllergy = control
            ' The builder defers BuildAllergyPanelContent until the panel creates its contents, so
            ' the patient detail fields are not available right after this method returns.
            control.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildAllergyPanelContent))
            control.ID = "UpdPanelAllergy"
            Return control
        End Function

        ''' <summary>
        ''' A second donor badge placed in the form outside UpdPanelAllergy. Being outside the
        ''' panel, a Visible change made during an asynchronous postback does not reach the browser
        ''' until a full page load.
        ''' </summary>
        Private Function BuildControllblTitleDonor() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lblTitleDonor = control
            control.ID = "lblTitleDonor"
            control.Visible = False
            CType(control, IAttributeAccessor).SetAttribute("class", "blueOvalBox")
            CType(control, IAttributeAccessor).SetAttribute("style", "padding: 3px;")
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                Donor" & vbCrLf & "            "))
            Return control
        End Function

        ''' <summary>
        ''' lblid, lblname, lbldob and lblAge form a summary strip outside the UpdatePanel,
        ''' separated by literal non-breaking spaces. They duplicate data also shown in the panel's
        ''' patient fields.
        ''' </summary>
        Private Function BuildControllblid() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lblid = control
            control.ID = "lblid"
            CType(control, IAttributeAccessor).SetAttribute("class", "BlueRoundBox")
            Return control
        End Function

        Private Function BuildControllblname() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lblname = control
            control.ID = "lblname"
            CType(control, IAttributeAccessor).SetAttribute("class", "RedRoundBox")
            Return control
        End Function

        Private Function BuildControllbldob() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lbldob = control
            control.ID = "lbldob"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return control
        End Function

        Private Function BuildControllblAge() As HtmlGenericControl
            Dim control As New HtmlGenericControl("label")
            lblAge = control
            control.ID = "lblAge"
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return control
        End Function

        ''' <summary>
        ''' Builds the single form that holds every server control on the page. Its children are
        ''' added in the order ScriptManager, menu, progress indicator, UpdatePanel, then the
        ''' summary labels, with literal chunks in between.
        ''' </summary>
        Private Function BuildControlOpConsult() As HtmlForm
            Dim form As New HtmlForm()
            OpConsult = form
            form.ID = "OpConsult"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildControlScriptManager1())
            ' Continues the resource sequence at 1421 with length 392, ending at 1813. The next
            ' slice is 1813 with length 1336, ending at 3149.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1421, 392, True))
            parser.AddParsedSubObject(BuildControlmenuContainer())
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1813, 1336, True))
            parser.AddParsedSubObject(BuildControlupdateProgress1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""DivPatientInfo"" style=""margin-top: 32px;"">" & vbCrLf & "            "))
            parser.AddParsedSubObject(BuildControlUpdPanelAllergy())
            ' Slice from 3149 with length 282, ending at 3431. That is where RenderPage's first
            ' WriteUTF8ResourceString picks up.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3149, 282, True))
            parser.AddParsedSubObject(BuildControllblTitleDonor())
            parser.AddParsedSubObject(New LiteralControl("   &nbsp;" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControllblid())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        &nbsp;" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControllblname())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        &nbsp;" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControllbldob())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        &nbsp;" & vbCrLf & "        "))
            parser.AddParsedSubObject(BuildControllblAge())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>      " & vbCrLf & "    "))
            Return form
        End Function

        ''' <summary>
        ''' Calls InitializeCulture before any control is built, so culture settings apply to the
        ''' whole tree. The container receives exactly one parsed child, the form.
        ''' </summary>
        Private Sub BuildControlTree(container As caredesk_opconsult_aspx)
            InitializeCulture()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(BuildControlOpConsult())
            ' Replacing the render method means the page renders through RenderPage, not through
            ' its default child rendering. Only what RenderPage writes reaches the response.
            container.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderPage))
        End Sub

        ''' <summary>
        ''' Writes the page shell and the inline script text around the form. Request values are
        ''' placed between resource slices: pt_no twice, Docode twice, and VisitNo once. The slices
        ''' read are 3431+6874=10305, 10305+1782=12087, 12087+1081=13168, 13168+2067=15235, and
        ''' 15235+7317=22552.
        ''' </summary>
        Private Sub RenderPage(writer As HtmlTextWriter, parameterContainer As Control)
            Me.WriteUTF8ResourceString(writer, 3431, 6874, False)
            ' Request("pt_no") searches QueryString, Form, Cookies and ServerVariables in that
            ' order. JavaScriptStringEncode escapes quotes, backslashes and control characters so
            ' the value stays inside the JavaScript string literal it is written into.
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            Me.WriteUTF8ResourceString(writer, 10305, 1782, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            Me.WriteUTF8ResourceString(writer, 12087, 1081, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("Docode")))
            Me.WriteUTF8ResourceString(writer, 13168, 2067, True)
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("VisitNo")))
            ' This literal closes the quoted VisitNo value, ends the statement, and opens a new
            ' quoted string for paramData.Docode. The encoded Docode written next lands inside
            ' those quotes.
            writer.Write("';" & vbCrLf & "            paramData.Docode = '")
            writer.Write(HttpUtility.JavaScriptStringEncode(Request("Docode")))
            Me.WriteUTF8ResourceString(writer, 15235, 7317, True)
            ' Controls(0) is the form, the only child BuildControlTree added. Any control later
            ' added directly to the page beyond index 0 would never be rendered by this method.
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Sub

        ''' <summary>
        ''' The call order matters. The resource pointer must be set before BuildControlTree,
        ''' because building the tree creates resource-based literals that read from it.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            ' Registers the markup and code file paths as dependencies of the response, so a
            ' cached copy of this output depends on those two files.
            AddWrappedFileDependencies(fileDependencies)
            ' Marks the request collections for validation. Values such as pt_no, Docode and
            ' VisitNo are checked when RenderPage reads them, and a value with markup-like content
            ' raises an exception at that point.
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed value. ASP.NET mixes this page type hash into view state validation, so
        ''' the value must stay stable between the request that renders the page and the postback
        ''' that returns its view state.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1267995705
        End Function

        ''' <summary>
        ''' Adds no behaviour of its own and hands the whole request pipeline to the base Page
        ''' implementation.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
