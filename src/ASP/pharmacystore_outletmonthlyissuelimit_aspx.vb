Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class that builds the outlet monthly issue limit screen in code. It produces a head
    ''' with stylesheets, a script and an inline style block, then a form holding a ScriptManager, a
    ''' title div and an UpdatePanel. The panel contains an item search row, a fifteen-column
    ''' GridView of monthly limits per outlet, Save and Close buttons and hidden state fields. It
    ''' derives from OutletMonthlyIssueLimit and fills that class's fields as it creates each named
    ''' control, so the base class can use them once FrameworkInitialize has run.
    ''' </summary>
    Public Class pharmacystore_outletmonthlyissuelimit_aspx
        Inherits Global.OutletMonthlyIssueLimit

        ''' <summary>
        ''' Line break plus padding spaces placed between controls inside grid cells. It only shapes
        ''' whitespace in the rendered HTML, so changing it alters the page source, not the data or
        ''' the control IDs.
        ''' </summary>
        Private Const ItemIndent As String = vbCrLf & "                                    "
        ''' <summary>
        ''' Closing whitespace written after the last control of a cell template, just before the
        ''' cell ends.
        ''' </summary>
        Private Const ItemEnd As String = vbCrLf & "                                "
        ''' <summary>
        ''' Shorter indent placed after the grid and between the form-level hidden inputs; it is
        ''' purely whitespace.
        ''' </summary>
        Private Const FieldIndent As String = vbCrLf & "                "

        ''' <summary>
        ''' Shared by every instance of this page in the application. The dependency list below is
        ''' therefore built once, by the first constructor call, and later requests reuse it.
        ''' </summary>
        Private Shared pageInitialized As Boolean
        ''' <summary>
        ''' Object returned by GetWrappedFileDependencies for the page's two source paths.
        ''' FrameworkInitialize passes it to AddWrappedFileDependencies on every request, so it must
        ''' be set before the first FrameworkInitialize call, which the constructor guarantees.
        ''' </summary>
        Private Shared pageFileDependencies As Object

        ''' <summary>
        ''' Runs for every request's page instance. It always sets the app-relative path, but wraps
        ''' the dependency paths only on the first construction in the application.
        ''' </summary>
        Public Sub New()
            ' TemplateSourceDirectory and relative URL resolution derive from this path, which
            ' places the page in ~/PharmacyStore/. It is therefore set before any control is
            ' built.
            Me.AppRelativeVirtualPath = "~/PharmacyStore/OutletMonthlyIssueLimit.aspx"
            If Not pageInitialized Then
                ' In VB an upper bound of 1 makes a two-element array: slot 0 holds the page file
                ' and slot 1 its code file.
                Dim dependencies(1) As String
                dependencies(0) = "~/PharmacyStore/OutletMonthlyIssueLimit.aspx"
                dependencies(1) = "~/PharmacyStore/OutletMonthlyIssueLimit.aspx.vb"
                ' The wrapped list is stored before the flag is raised, so whenever
                ' pageInitialized is True the shared dependency field already holds a value.
                pageFileDependencies = GetWrappedFileDependencies(dependencies)
                pageInitialized = True
            End If
        End Sub

        ''' <summary>
        ''' Returning False stops ASP.NET from hooking up Page_Load-style methods by name. Page
        ''' event handlers must be attached explicitly, with Handles or AddHandler, or they never
        ''' run.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Each Build...Link helper returns a new HtmlLink with rel=stylesheet and type=text/css;
        ''' only the Href differs. A ../ path is resolved by the browser against the page URL, so
        ''' from ~/PharmacyStore/ this file comes from the css folder at the application root.
        ''' </summary>
        Private Function BuildEmrStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRStyle.css"
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        ''' <summary>
        ''' Second stylesheet in the head. When two files set the same property with equal
        ''' specificity, the later file wins, so moving these calls in BuildPageHead can change how
        ''' the page looks.
        ''' </summary>
        Private Function BuildEmrPatientRecordLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRPatientRecord.css"
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        ''' <summary>
        ''' Third stylesheet, also taken from the root css folder through the ../ prefix.
        ''' </summary>
        Private Function BuildNsStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/NSStyle.css"
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        ''' <summary>
        ''' Unlike the other links, this Href has no ../ prefix. It therefore resolves to a css
        ''' folder beside the page, inside PharmacyStore, not at the application root.
        ''' </summary>
        Private Function BuildCommonStylesLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "css/CommonStyles.css"
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        ''' <summary>
        ''' jQuery UI theme stylesheet. It is added after a whitespace literal and before Store.css,
        ''' so Store.css rules can override theme rules of equal specificity.
        ''' </summary>
        Private Function BuildJqueryUiLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        ''' <summary>
        ''' Last of the links, so its rules take precedence over all earlier files when specificity
        ''' is equal.
        ''' </summary>
        Private Function BuildStoreLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/Store.css"
            link.Attributes("rel") = "stylesheet"
            link.Attributes("type") = "text/css"
            Return link
        End Function

        ''' <summary>
        ''' Empty title element. Having an HtmlTitle inside the server head lets Page.Title be
        ''' assigned later and rendered here.
        ''' </summary>
        Private Function BuildPageTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Return title
        End Function

        ''' <summary>
        ''' Assembles the server-side head in a fixed order: four stylesheets, a whitespace literal,
        ''' two more stylesheets, the page script, the title and an inline style block. The rendered
        ''' head keeps this order, which matters for stylesheet precedence.
        ''' </summary>
        Private Function BuildPageHead() As HtmlHead
            Dim head As New HtmlHead("head")
            ' AddParsedSubObject through IParserAccessor adds each object as a child, the same
            ' route the page parser takes. This lets HtmlHead see the HtmlTitle it is handed.
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildEmrStyleLink())
            parser.AddParsedSubObject(BuildEmrPatientRecordLink())
            parser.AddParsedSubObject(BuildNsStyleLink())
            parser.AddParsedSubObject(BuildCommonStylesLink())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildJqueryUiLink())
            parser.AddParsedSubObject(BuildStoreLink())
            ' Plain literal rather than a server control, so the src is emitted exactly as
            ' written. The browser loads OutletMonthlyIssueLimit.js from the page's own folder.
            parser.AddParsedSubObject(New LiteralControl("<script src=""OutletMonthlyIssueLimit.js"" type=""text/javascript""></script>"))
            parser.AddParsedSubObject(BuildPageTitle())
            ' Defines the colours keyframes and the blink class. An element with class blink
            ' cycles its background green, transparent, green every 3 seconds with ease-out
            ' timing, so 1.5 seconds into each cycle it is transparent. No control built in this
            ' class sets that class.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "    <style type=""text/css"">" & vbCrLf &
                "        @keyframes colours" & vbCrLf &
                "        {" & vbCrLf &
                "            0%" & vbCrLf &
                "            {" & vbCrLf &
                "                background-color: green;" & vbCrLf &
                "            }" & vbCrLf &
                "            50%" & vbCrLf &
                "            {" & vbCrLf &
                "                background-color: transparent;" & vbCrLf &
                "            }" & vbCrLf &
                "            100%" & vbCrLf &
                "            {" & vbCrLf &
                "                background-color: green;" & vbCrLf &
                "            }" & vbCrLf &
                "        }" & vbCrLf &
                "        .blink" & vbCrLf &
                "        {" & vbCrLf &
                "            animation-name: colours;" & vbCrLf &
                "            animation-duration: 3s;" & vbCrLf &
                "            animation-iteration-count: infinite;" & vbCrLf &
                "            animation-direction: normal;" & vbCrLf &
                "            animation-timing-function: ease-out;" & vbCrLf &
                "        }" & vbCrLf &
                "    </style>" & vbCrLf))
            Return head
        End Function

        ''' <summary>
        ''' Creates the ScriptManager the UpdatePanel depends on. BuildForm1 adds it to the form
        ''' ahead of the panel.
        ''' </summary>
        Private Function BuildScriptmanager1() As ScriptManager
            Dim manager As New ScriptManager()
            ' The inherited field is assigned before any property is set, so the base class holds
            ' the same instance that ends up in the tree.
            Scriptmanager1 = manager
            manager.ID = "Scriptmanager1"
            Return manager
        End Function

        ''' <summary>
        ''' Title banner div whose only content is the fixed heading text, styled by the
        ''' TitleDisplay class.
        ''' </summary>
        Private Function BuildTitile() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            ' The inherited field titile receives the div, so code in the base class can change
            ' its text or attributes by that name as it stands.
            titile = div
            div.Attributes("class") = "TitleDisplay"
            div.ID = "titile"
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            Outlet Monthly Issue Limit" & vbCrLf & "          " & vbCrLf & "        "))
            Return div
        End Function

        ''' <summary>
        ''' Grey header strip above the search row. Its inline style fixes the height at 32px with
        ''' 5px of top padding and no side padding.
        ''' </summary>
        Private Function BuildDivHead() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            divHead = div
            ' TemplateControl is set to the page so relative URLs for this control resolve against
            ' this page's directory, even though the control is created inside the UpdatePanel's
            ' template.
            div.TemplateControl = Me
            div.ID = "divHead"
            div.Attributes("class") = "LGBorder"
            div.Attributes("style") = "top: 0px; left: 0px;" & vbCrLf & "                    background-color:rgb(221,221,221); width: 100%; padding-left: 0px; padding-right: 0px;" & vbCrLf & "                    padding-top: 5px; text-align: Left; height: 32px;"
            Dim parser As IParserAccessor = div
            ' Heading text is a literal font element, not a server control, so code can change it
            ' only by replacing the whole div's contents.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <font style=""color: black; font-size: 14px; line-height: normal; padding-left: 10px;" & vbCrLf & "                        font-weight: bold;"">Monthly Issue Limit</font>" & vbCrLf & "                "))
            Return div
        End Function

        ''' <summary>
        ''' Free-text item box carrying the Mandatory class. HtmlInputText raises no server event,
        ''' so its value reaches the server only as posted form data on a postback.
        ''' </summary>
        Private Function BuildTxtItem() As HtmlInputText
            Dim input As New HtmlInputText()
            txtItem = input
            input.TemplateControl = Me
            input.ID = "txtItem"
            input.Attributes("type") = "text"
            input.Attributes("style") = "width: 99%;"
            input.Attributes("class") = "Mandatory"
            Return input
        End Function

        ''' <summary>
        ''' Hidden input beside txtItem. Its Value round-trips with every postback and is reachable
        ''' from the base class through hdnItemcode.
        ''' </summary>
        Private Function BuildHdnItemcode() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdnItemcode = hdn
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnItemcode"
            Return hdn
        End Function

        ''' <summary>
        ''' Load button. A standard Button inside the UpdatePanel posts back asynchronously, so a
        ''' click refreshes the panel rather than the whole page.
        ''' </summary>
        Private Function BuildBtnLoad() As Button
            Dim btn As New Button()
            btnLoad = btn
            btn.TemplateControl = Me
            ' The skin from the page's style sheet theme is applied first, so the explicit ID,
            ' Text and CssClass set afterwards override any skin values. Every builder below keeps
            ' this order.
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btnLoad"
            btn.Text = "Load"
            btn.CssClass = "NewButton"
            Return btn
        End Function

        ' SL# column
        Private Function BuildSlnoLabel() As Label
            ' SL# label. The ID lblID repeats in every row, which is allowed because each
            ' GridViewRow is a naming container and FindControl searches within one row.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblID"
            ' DataBinding fires when the row binds, while the row's data item is on the binding
            ' stack. That is what lets Eval in the handler read SLNO.
            AddHandler lbl.DataBinding, AddressOf BindSlnoLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Eval here is the page's Eval, which reads the data item currently being bound.
        ''' Convert.ToString turns a DBNull SLNO into an empty string, so a null number shows a
        ''' blank cell instead of failing.
        ''' </summary>
        Public Sub BindSlnoLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("SLNO"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Item template builder, run once per data row to create that row's own label instance.
        ''' The two indents before the label add only whitespace.
        ''' </summary>
        Private Sub BuildSlnoItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent & ItemIndent))
            parser.AddParsedSubObject(BuildSlnoLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' The SL# footer cell holds whitespace only, so the add row has a blank first cell.
        ''' </summary>
        Private Sub BuildSlnoFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent & ItemEnd))
        End Sub

        ''' <summary>
        ''' Passing Nothing as the second argument of CompiledBindableTemplateBuilder means there is
        ''' no value-extraction delegate. The grid cannot pull two-way bound values out of these
        ''' cells, so code must find the controls and read them itself.
        ''' </summary>
        Private Function BuildSlnoField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildSlnoItemTemplate, Nothing)
            ' The footer uses the plain CompiledTemplateBuilder because nothing in it takes part
            ' in data binding.
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildSlnoFooterTemplate)
            field.HeaderText = "SL#"
            Return field
        End Function

        ' Outlet column
        Private Function BuildOutletLabel() As Label
            ' Display label for the outlet description in rows not being edited.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblOutlet"
            AddHandler lbl.DataBinding, AddressOf BindOutletLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Reads OU_DESC from the current row; a DBNull description becomes an empty label.
        ''' </summary>
        Public Sub BindOutletLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OU_DESC"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Hidden copy of the outlet code for normal rows. The edit template reuses the ID
        ''' hdnOutletCode, so FindControl on a row finds the code whichever template the row is
        ''' showing.
        ''' </summary>
        Private Function BuildOutletCodeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnOutletCode"
            AddHandler hdn.DataBinding, AddressOf BindOutletCodeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Writes OU_CODE into the hidden Value, which is posted back with the form and survives
        ''' the round trip.
        ''' </summary>
        Public Sub BindOutletCodeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = Convert.ToString(Eval("OU_CODE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Hidden field for the row's pending change type. Its value is worked out in
        ''' BindGridModeHidden from three flag columns of the data item.
        ''' </summary>
        Private Function BuildGridModeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnGrdMode"
            AddHandler hdn.DataBinding, AddressOf BindGridModeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Flags are checked in the order Delete, SaveNew, Update, and the first true one wins. A
        ''' row with Delete DBNull, SaveNew True and Update True gets SaveNew; Delete True gives
        ''' DeleteRow whatever the others hold; if no flag is True the value is empty.
        ''' </summary>
        Public Sub BindGridModeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            ' Each test checks IsDBNull before comparing, and AndAlso skips the comparison for
            ' null flags. The comparisons are late-bound because Eval returns Object, so each flag
            ' column must hold a value comparable with True, such as a Boolean.
            hdn.Value = If(Not IsDBNull(Eval("Delete")) AndAlso Eval("Delete") = True, "DeleteRow", If(Not IsDBNull(Eval("SaveNew")) AndAlso Eval("SaveNew") = True, "SaveNew", If(Not IsDBNull(Eval("Update")) AndAlso Eval("Update") = True, "Update", "")))
        End Sub

        ''' <summary>
        ''' Normal outlet cell, built as literal, label, literal, code hidden, literal, mode hidden,
        ''' literal: seven child controls. Any code that reaches these by position in Controls
        ''' depends on this exact order.
        ''' </summary>
        Private Sub BuildOutletItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOutletLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOutletCodeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildGridModeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' Edit-mode outlet box, set ReadOnly. An ASP.NET TextBox ignores posted text when
        ''' ReadOnly, so the outlet of an existing row cannot be changed from the browser, and its
        ''' Text comes back from view state.
        ''' </summary>
        Private Function BuildOutletTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtOutlet"
            txt.CssClass = "Mandatory"
            txt.ReadOnly = True
            AddHandler txt.DataBinding, AddressOf BindOutletTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Binds the same OU_DESC column as the label, so putting a row into edit mode keeps the
        ''' same outlet text on screen.
        ''' </summary>
        Public Sub BindOutletTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OU_DESC"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Edit-mode counterpart of BuildOutletCodeHidden with the same ID, bound to OU_CODE by its
        ''' own handler.
        ''' </summary>
        Private Function BuildOutletEditCodeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnOutletCode"
            AddHandler hdn.DataBinding, AddressOf BindOutletEditCodeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Fills the edit-row hidden field with OU_CODE, the same value the normal row carries.
        ''' </summary>
        Public Sub BindOutletEditCodeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = Convert.ToString(Eval("OU_CODE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' The edit cell has no hdnGrdMode field, so the grid-mode hidden value can be found only
        ''' on rows shown with the item template.
        ''' </summary>
        Private Sub BuildOutletEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOutletTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOutletEditCodeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' Footer outlet box for a new row. Unlike the edit box it is writable and has no
        ''' DataBinding handler, so it starts empty after each bind.
        ''' </summary>
        Private Function BuildOutletFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtOutletFoot"
            txt.CssClass = "Mandatory"
            Return txt
        End Function

        ''' <summary>
        ''' Hidden companion of the footer outlet box, not data-bound. It keeps whatever value was
        ''' posted or set in code, and starts empty on a fresh footer.
        ''' </summary>
        Private Function BuildOutletFootHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnOutletFoot"
            Return hdn
        End Function

        ''' <summary>
        ''' Add-row outlet cell: writable text box first, then its hidden field, with whitespace
        ''' between them.
        ''' </summary>
        Private Sub BuildOutletFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOutletFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOutletFootHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' Outlet column with three templates. The grid uses the edit template only for the row at
        ''' EditIndex, the footer template only for the footer row, and the item template for every
        ''' other data row.
        ''' </summary>
        Private Function BuildOutletField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildOutletItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildOutletEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildOutletFooterTemplate)
            field.HeaderText = "Outlet"
            ' Outlet header and cells are left-aligned, while every month column aligns right.
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            Return field
        End Function

        ' JAN column
        Private Function BuildJanLabel() As Label
            ' January display label. Each month column repeats this pattern with its own lbl, txt
            ' and txt...Foot IDs and its own OLN_ column.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblJan"
            AddHandler lbl.DataBinding, AddressOf BindJanLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Formats OLN_JAN with the current culture, so a decimal limit of 12.5 shows as 12,5 under
        ''' a culture that uses a comma for decimals. DBNull becomes an empty label.
        ''' </summary>
        Public Sub BindJanLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_JAN"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Normal January cell: one label between two whitespace literals.
        ''' </summary>
        Private Sub BuildJanItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJanLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' January edit box, 5em wide. The TextBox renders MaxLength 9 as a maxlength attribute, so
        ''' the browser stops input after nine characters, for example 999999999.
        ''' </summary>
        Private Function BuildJanTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtJan"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            ' A keypress handler that returns false cancels that key in the browser, so numOnly
            ' decides which keys reach the box. It must be defined by script loaded on the page
            ' before the user types.
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindJanTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Prefills the edit box with the stored OLN_JAN, so an edit that leaves January untouched
        ''' posts the same value back.
        ''' </summary>
        Public Sub BindJanTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_JAN"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Edit-mode January cell, created only for the row at the grid's EditIndex.
        ''' </summary>
        Private Sub BuildJanEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJanTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' Footer January box for a new row. It has the same width, key filter and nine-character
        ''' limit as the edit box, but no DataBinding handler, so it is empty after each bind.
        ''' </summary>
        Private Function BuildJanFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtJanFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        ''' <summary>
        ''' Add-row January cell holding just the unbound footer box.
        ''' </summary>
        Private Sub BuildJanFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJanFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' January column sits at index 2 of Columns, after SL# at 0 and Outlet at 1. Month n sits
        ''' at index n + 1, so March is 4 and December is 13.
        ''' </summary>
        Private Function BuildJanField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildJanItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildJanEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildJanFooterTemplate)
            field.HeaderText = "JAN"
            ' Header and cells are both right-aligned, so the numbers line up under their month
            ' heading.
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' FEB column
        Private Function BuildFebLabel() As Label
            ' February label. Like all these IDs, lblFeb is unique only within a single row.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblFeb"
            AddHandler lbl.DataBinding, AddressOf BindFebLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Reads OLN_FEB by name. If the data source lacks that column, Eval throws when the row
        ''' binds, so the query feeding the grid must supply all twelve OLN_ month columns.
        ''' </summary>
        Public Sub BindFebLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_FEB"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildFebItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildFebLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' February edit box with the same 5em width, numOnly key filter and nine-character limit
        ''' as January.
        ''' </summary>
        Private Function BuildFebTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtFeb"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindFebTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Shows the current February limit in the edit box when the row enters edit mode.
        ''' </summary>
        Public Sub BindFebTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_FEB"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildFebEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildFebTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' Unbound February footer box. Its ID follows the txt&lt;Month&gt;Foot pattern used by
        ''' every month, which code on the footer row can rely on.
        ''' </summary>
        Private Function BuildFebFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtFebFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        ''' <summary>
        ''' Add-row February cell.
        ''' </summary>
        Private Sub BuildFebFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildFebFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' February column at index 3 of the grid's Columns.
        ''' </summary>
        Private Function BuildFebField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildFebItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildFebEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildFebFooterTemplate)
            field.HeaderText = "FEB"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' MAR column
        Private Function BuildMarLabel() As Label
            ' March display label bound to OLN_MAR.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblMar"
            AddHandler lbl.DataBinding, AddressOf BindMarLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Eval resolves OLN_MAR by name at bind time, so a misspelt column shows up only when a
        ''' row is bound, never at build time.
        ''' </summary>
        Public Sub BindMarLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_MAR"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildMarItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildMarLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' March edit box. Its CssClass applies two classes at once, Mandatory and csswidth, while
        ''' the inline width of 5em still sets the rendered size.
        ''' </summary>
        Private Function BuildMarTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtMar"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindMarTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Fills the March edit box from OLN_MAR; a DBNull value leaves it empty.
        ''' </summary>
        Public Sub BindMarTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_MAR"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildMarEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildMarTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' March footer box, with the same two CSS classes and limits as the edit box.
        ''' </summary>
        Private Function BuildMarFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtMarFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildMarFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildMarFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' March column at index 4; like all month columns it has item, edit and footer variants.
        ''' </summary>
        Private Function BuildMarField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildMarItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildMarEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildMarFooterTemplate)
            field.HeaderText = "MAR"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' APR column
        Private Function BuildAprLabel() As Label
            ' April label, shown in every data row that is not being edited.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblApr"
            AddHandler lbl.DataBinding, AddressOf BindAprLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Converts OLN_APR with the current culture, as the other month labels do.
        ''' </summary>
        Public Sub BindAprLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_APR"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildAprItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildAprLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' April edit box, instantiated only when its row is at EditIndex; other rows never contain
        ''' a txtApr.
        ''' </summary>
        Private Function BuildAprTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtApr"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindAprTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Prefills txtApr from OLN_APR.
        ''' </summary>
        Public Sub BindAprTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_APR"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildAprEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildAprTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' April footer box; the footer row contains exactly one of these.
        ''' </summary>
        Private Function BuildAprFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtAprFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildAprFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildAprFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' April column at index 5.
        ''' </summary>
        Private Function BuildAprField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildAprItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildAprEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildAprFooterTemplate)
            field.HeaderText = "APR"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' MAY column
        Private Function BuildMayLabel() As Label
            ' May label bound to OLN_MAY in display rows.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblMay"
            AddHandler lbl.DataBinding, AddressOf BindMayLabel
            Return lbl
        End Function

        ''' <summary>
        ''' A null OLN_MAY shows as an empty label rather than raising an error.
        ''' </summary>
        Public Sub BindMayLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_MAY"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildMayItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildMayLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' May edit box. The 5em width scales with font size, so at a 12px font it is 60px wide.
        ''' </summary>
        Private Function BuildMayTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtMay"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindMayTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Writes OLN_MAY into the edit box so the current May limit is visible while editing.
        ''' </summary>
        Public Sub BindMayTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_MAY"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildMayEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildMayTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' Unbound May footer box for entering a new row's May limit.
        ''' </summary>
        Private Function BuildMayFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtMayFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildMayFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildMayFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' May column at index 6.
        ''' </summary>
        Private Function BuildMayField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildMayItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildMayEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildMayFooterTemplate)
            field.HeaderText = "MAY"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' JUN column
        Private Function BuildJunLabel() As Label
            ' June label bound to OLN_JUN.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblJun"
            AddHandler lbl.DataBinding, AddressOf BindJunLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Shows the stored June limit, formatted with the current culture.
        ''' </summary>
        Public Sub BindJunLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_JUN"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildJunItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJunLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' June edit box; each row in edit mode gets a fresh instance from the template builder.
        ''' </summary>
        Private Function BuildJunTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtJun"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindJunTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Prefills txtJun from OLN_JUN.
        ''' </summary>
        Public Sub BindJunTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_JUN"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildJunEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJunTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' June footer box, not data-bound.
        ''' </summary>
        Private Function BuildJunFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtJunFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildJunFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJunFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' June column at index 7.
        ''' </summary>
        Private Function BuildJunField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildJunItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildJunEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildJunFooterTemplate)
            field.HeaderText = "JUN"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' JUL column
        Private Function BuildJulLabel() As Label
            ' July label bound to OLN_JUL.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblJul"
            AddHandler lbl.DataBinding, AddressOf BindJulLabel
            Return lbl
        End Function

        ''' <summary>
        ''' A DBNull July limit becomes an empty string through Convert.ToString.
        ''' </summary>
        Public Sub BindJulLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_JUL"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildJulItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJulLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' July edit box with the shared month constraints: 5em wide, numOnly on keypress, at most
        ''' nine characters.
        ''' </summary>
        Private Function BuildJulTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtJul"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindJulTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Fills the July edit box from OLN_JUL.
        ''' </summary>
        Public Sub BindJulTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_JUL"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildJulEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJulTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' July footer box; empty after each bind because it has no DataBinding handler.
        ''' </summary>
        Private Function BuildJulFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtJulFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildJulFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildJulFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' July column at index 8.
        ''' </summary>
        Private Function BuildJulField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildJulItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildJulEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildJulFooterTemplate)
            field.HeaderText = "JUL"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' AUG column
        Private Function BuildAugLabel() As Label
            ' August label bound to OLN_AUG.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblAug"
            AddHandler lbl.DataBinding, AddressOf BindAugLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Shows OLN_AUG using the current culture's number formatting.
        ''' </summary>
        Public Sub BindAugLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_AUG"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildAugItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildAugLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' August edit box, created only for the editing row.
        ''' </summary>
        Private Function BuildAugTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtAug"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindAugTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Prefills txtAug with the stored August limit.
        ''' </summary>
        Public Sub BindAugTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_AUG"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildAugEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildAugTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' August footer box for the add row.
        ''' </summary>
        Private Function BuildAugFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtAugFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildAugFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildAugFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' August column at index 9.
        ''' </summary>
        Private Function BuildAugField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildAugItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildAugEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildAugFooterTemplate)
            field.HeaderText = "AUG"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' SEP column
        Private Function BuildSepLabel() As Label
            ' September label bound to OLN_SEP.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblSep"
            AddHandler lbl.DataBinding, AddressOf BindSepLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Reads OLN_SEP for the row being bound; missing values show blank.
        ''' </summary>
        Public Sub BindSepLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_SEP"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildSepItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildSepLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' September edit box, sharing the Mandatory csswidth classes with the other month boxes.
        ''' </summary>
        Private Function BuildSepTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtSep"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindSepTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Fills the September edit box from OLN_SEP.
        ''' </summary>
        Public Sub BindSepTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_SEP"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildSepEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildSepTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' September footer box with the same nine-character limit as the edit box.
        ''' </summary>
        Private Function BuildSepFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtSepFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildSepFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildSepFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' September column at index 10.
        ''' </summary>
        Private Function BuildSepField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildSepItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildSepEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildSepFooterTemplate)
            field.HeaderText = "SEP"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' OCT column
        Private Function BuildOctLabel() As Label
            ' October label bound to OLN_OCT.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblOct"
            AddHandler lbl.DataBinding, AddressOf BindOctLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Shows the October limit; a DBNull value leaves the cell empty.
        ''' </summary>
        Public Sub BindOctLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_OCT"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildOctItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOctLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' October edit box; keypresses pass through numOnly before reaching it.
        ''' </summary>
        Private Function BuildOctTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtOct"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindOctTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Prefills txtOct from OLN_OCT.
        ''' </summary>
        Public Sub BindOctTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_OCT"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildOctEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOctTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' October footer box, unbound, in the add row.
        ''' </summary>
        Private Function BuildOctFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtOctFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildOctFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildOctFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' October column at index 11.
        ''' </summary>
        Private Function BuildOctField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildOctItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildOctEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildOctFooterTemplate)
            field.HeaderText = "OCT"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' NOV column
        Private Function BuildNovLabel() As Label
            ' November label bound to OLN_NOV.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblNov"
            AddHandler lbl.DataBinding, AddressOf BindNovLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Converts OLN_NOV with the current culture for display.
        ''' </summary>
        Public Sub BindNovLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_NOV"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildNovItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildNovLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' November edit box, 5em wide with a nine-character cap.
        ''' </summary>
        Private Function BuildNovTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtNov"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindNovTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Fills the November edit box from OLN_NOV.
        ''' </summary>
        Public Sub BindNovTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_NOV"), CultureInfo.CurrentCulture)
        End Sub

        Private Sub BuildNovEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildNovTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' November footer box for the new row's November limit.
        ''' </summary>
        Private Function BuildNovFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtNovFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        Private Sub BuildNovFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildNovFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' November column at index 12.
        ''' </summary>
        Private Function BuildNovField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildNovItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildNovEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildNovFooterTemplate)
            field.HeaderText = "NOV"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' DEC column
        Private Function BuildDecLabel() As Label
            ' December label. The December cell also carries the row's hidden IT_CODE, MH_CODE and
            ' year values, which no other column holds.
            Dim lbl As New Label()
            lbl.TemplateControl = Me
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lblDec"
            AddHandler lbl.DataBinding, AddressOf BindDecLabel
            Return lbl
        End Function

        ''' <summary>
        ''' Shows OLN_DEC, blank when the value is DBNull.
        ''' </summary>
        Public Sub BindDecLabel(sender As Object, e As EventArgs)
            Dim lbl As Label = CType(sender, Label)
            lbl.Text = Convert.ToString(Eval("OLN_DEC"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Hidden IT_CODE for the row, with ID hdnItemCodetbl. With hdnMhCode and hdnYear it
        ''' carries row values that are never shown on screen.
        ''' </summary>
        Private Function BuildDecItemCodeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnItemCodetbl"
            AddHandler hdn.DataBinding, AddressOf BindDecItemCodeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Copies IT_CODE into the hidden Value so it posts back with the row.
        ''' </summary>
        Public Sub BindDecItemCodeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = Convert.ToString(Eval("IT_CODE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Hidden MH_CODE for the row in display mode.
        ''' </summary>
        Private Function BuildDecMhCodeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnMhCode"
            AddHandler hdn.DataBinding, AddressOf BindDecMhCodeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Writes MH_CODE as text; DBNull becomes an empty Value.
        ''' </summary>
        Public Sub BindDecMhCodeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = Convert.ToString(Eval("MH_CODE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Hidden year field for display rows, filled from OLN_YEAR as a formatted date string.
        ''' </summary>
        Private Function BuildDecYearHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnYear"
            AddHandler hdn.DataBinding, AddressOf BindDecYearHidden
            Return hdn
        End Function

        ''' <summary>
        ''' CDate throws InvalidCastException for DBNull or a value it cannot convert, so every row
        ''' bound to this grid must carry a usable OLN_YEAR. GetDateString is given the pattern
        ''' dd/MM/yyyy, day before month.
        ''' </summary>
        Public Sub BindDecYearHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = New GenFunction().GetDateString(CDate(Eval("OLN_YEAR")), "dd/MM/yyyy")
        End Sub

        ''' <summary>
        ''' Normal December cell, built as literal, label, then three hidden fields each preceded by
        ''' a literal, and a closing literal: nine child controls in all.
        ''' </summary>
        Private Sub BuildDecItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildDecLabel())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildDecItemCodeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildDecMhCodeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent & ItemIndent))
            parser.AddParsedSubObject(BuildDecYearHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' December edit box with the same constraints as the other eleven months.
        ''' </summary>
        Private Function BuildDecTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtDec"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            AddHandler txt.DataBinding, AddressOf BindDecTextBox
            Return txt
        End Function

        ''' <summary>
        ''' Prefills txtDec from OLN_DEC.
        ''' </summary>
        Public Sub BindDecTextBox(sender As Object, e As EventArgs)
            Dim txt As TextBox = CType(sender, TextBox)
            txt.Text = Convert.ToString(Eval("OLN_DEC"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Edit-mode copy of hdnItemCodetbl with the same ID. A row's identity fields can therefore
        ''' be found by the same name whether it shows the item or the edit template.
        ''' </summary>
        Private Function BuildDecEditItemCodeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnItemCodetbl"
            AddHandler hdn.DataBinding, AddressOf BindDecEditItemCodeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Binds IT_CODE for the editing row, matching the display-mode field.
        ''' </summary>
        Public Sub BindDecEditItemCodeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = Convert.ToString(Eval("IT_CODE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Edit-mode hdnMhCode, again reusing the display ID.
        ''' </summary>
        Private Function BuildDecEditMhCodeHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnMhCode"
            AddHandler hdn.DataBinding, AddressOf BindDecEditMhCodeHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Binds MH_CODE for the editing row.
        ''' </summary>
        Public Sub BindDecEditMhCodeHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = Convert.ToString(Eval("MH_CODE"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Edit-mode hdnYear, bound the same way as the display version.
        ''' </summary>
        Private Function BuildDecEditYearHidden() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnYear"
            AddHandler hdn.DataBinding, AddressOf BindDecEditYearHidden
            Return hdn
        End Function

        ''' <summary>
        ''' Same conversion as BindDecYearHidden, so OLN_YEAR must convert with CDate here too or
        ''' the edit row fails to bind.
        ''' </summary>
        Public Sub BindDecEditYearHidden(sender As Object, e As EventArgs)
            Dim hdn As HtmlInputHidden = CType(sender, HtmlInputHidden)
            hdn.Value = New GenFunction().GetDateString(CDate(Eval("OLN_YEAR")), "dd/MM/yyyy")
        End Sub

        ''' <summary>
        ''' Edit December cell: the text box first, then the same three hidden fields as the item
        ''' template, in the same order.
        ''' </summary>
        Private Sub BuildDecEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildDecTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent & ItemIndent))
            parser.AddParsedSubObject(BuildDecEditItemCodeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildDecEditMhCodeHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemIndent & ItemIndent))
            parser.AddParsedSubObject(BuildDecEditYearHidden())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' December footer box. The footer cell has no hidden identity fields, unlike data rows in
        ''' either mode.
        ''' </summary>
        Private Function BuildDecFootTextBox() As TextBox
            Dim txt As New TextBox()
            txt.TemplateControl = Me
            txt.ApplyStyleSheetSkin(Me)
            txt.ID = "txtDecFoot"
            txt.CssClass = "Mandatory csswidth"
            txt.Width = New Unit(5.0, UnitType.Em)
            txt.Attributes("onkeypress") = "return numOnly(event);"
            txt.MaxLength = 9
            Return txt
        End Function

        ''' <summary>
        ''' Add-row December cell, holding only the footer text box.
        ''' </summary>
        Private Sub BuildDecFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(ItemIndent))
            parser.AddParsedSubObject(BuildDecFootTextBox())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
        End Sub

        ''' <summary>
        ''' December is the last month column, at index 13, and the only column whose templates hold
        ''' the hidden identity fields.
        ''' </summary>
        Private Function BuildDecField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildDecItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildDecEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildDecFooterTemplate)
            field.HeaderText = "DEC"
            field.ItemStyle.HorizontalAlign = HorizontalAlign.Right
            field.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
            Return field
        End Function

        ' Action column
        Private Function BuildEditButton() As ImageButton
            ' Edit button. EditNew is not one of GridView's built-in command names, so a click
            ' raises RowCommand with this argument instead of putting the row into edit mode by
            ' itself.
            Dim btn As New ImageButton()
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_Edit"
            btn.ImageUrl = "../img/edit.png"
            btn.Attributes("Style") = "height:15px;"
            btn.CommandName = "EditNew"
            ' CausesValidation False lets this click post back without running page validation.
            ' The other action buttons keep the default and do validate.
            btn.CausesValidation = False
            btn.CssClass = "NewButton"
            btn.ToolTip = "edit item"
            AddHandler btn.DataBinding, AddressOf BindEditButton
            Return btn
        End Function

        ''' <summary>
        ''' CommandArgument carries SLNO as text, so a row with SLNO 4 sends "4", which a RowCommand
        ''' handler can parse back to a number.
        ''' </summary>
        Public Sub BindEditButton(sender As Object, e As EventArgs)
            Dim btn As ImageButton = CType(sender, ImageButton)
            btn.CommandArgument = Convert.ToString(Eval("SLNO"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Delete button with the built-in name Delete, so GridView raises RowDeleting for the row.
        ''' The row's SLNO is available from DataKeys through DataKeyNames; this button sets no
        ''' CommandArgument.
        ''' </summary>
        Private Function BuildDeleteButton() As ImageButton
            Dim btn As New ImageButton()
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_Del"
            btn.Attributes("title") = "Clear"
            btn.Attributes("Style") = "height:15px;"
            btn.CssClass = "NewButton"
            btn.ImageUrl = "../Img/Clear.png"
            btn.ToolTip = "Delete Row"
            btn.CommandName = "Delete"
            Return btn
        End Function

        ''' <summary>
        ''' Normal action cell: a one-row inner table with the edit and delete buttons side by side.
        ''' </summary>
        Private Sub BuildActionItemTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <table>" & vbCrLf & "                                        <tr>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                " & vbCrLf & "                                                "))
            parser.AddParsedSubObject(BuildEditButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </td>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                " & vbCrLf & "                                                "))
            parser.AddParsedSubObject(BuildDeleteButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </td>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                "))
        End Sub

        ''' <summary>
        ''' Update button. Its built-in name Update makes the grid raise RowUpdating for the row
        ''' being edited.
        ''' </summary>
        Private Function BuildUpdateButton() As ImageButton
            Dim btn As New ImageButton()
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_Update"
            btn.ImageUrl = "../Img/OK.png"
            btn.Attributes("Style") = " height:15px;"
            btn.CssClass = "NewButton"
            btn.ToolTip = "Update"
            btn.CommandName = "Update"
            Return btn
        End Function

        ''' <summary>
        ''' Cancel uses the built-in name, so the grid raises RowCancelingEdit, which
        ''' BuildRptIssueLimit wires to rptIssueLimit_RowCancelingEdit.
        ''' </summary>
        Private Function BuildCancelButton() As ImageButton
            Dim btn As New ImageButton()
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_Cancel"
            btn.ImageUrl = "../Img/Clear.png"
            btn.Attributes("Style") = "height:15px;"
            btn.CssClass = "NewButton"
            btn.ToolTip = "Clear"
            btn.CommandName = "Cancel"
            Return btn
        End Function

        ''' <summary>
        ''' Edit-mode action cell with Update and Cancel, present only on the row at EditIndex.
        ''' </summary>
        Private Sub BuildActionEditTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <table>" & vbCrLf & "                                        <tr>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                " & vbCrLf & "                                                "))
            parser.AddParsedSubObject(BuildUpdateButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </td>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                " & vbCrLf & "                                                "))
            parser.AddParsedSubObject(BuildCancelButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </td>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                "))
        End Sub

        ''' <summary>
        ''' Add button in the footer. Add is not a built-in command, so a click raises RowCommand
        ''' only.
        ''' </summary>
        Private Function BuildAddButton() As ImageButton
            Dim btn As New ImageButton()
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_Add"
            btn.ImageUrl = "../Img/OK.png"
            btn.Attributes("Style") = ""
            btn.CommandName = "Add"
            btn.CssClass = "NewButton"
            btn.ToolTip = "Add Item"
            AddHandler btn.DataBinding, AddressOf BindAddButton
            Return btn
        End Function

        ''' <summary>
        ''' Puts SLNO into CommandArgument, as BindEditButton does for the row edit button.
        ''' </summary>
        Public Sub BindAddButton(sender As Object, e As EventArgs)
            Dim btn As ImageButton = CType(sender, ImageButton)
            btn.CommandArgument = Convert.ToString(Eval("SLNO"), CultureInfo.CurrentCulture)
        End Sub

        ''' <summary>
        ''' Footer action cell: a single inner cell spanning two columns, holding only the add
        ''' button.
        ''' </summary>
        Private Sub BuildActionFooterTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <table>" & vbCrLf & "                                        <tr>" & vbCrLf & "                                            <td colspan=""2"">" & vbCrLf & "                                                " & vbCrLf & "                                                "))
            parser.AddParsedSubObject(BuildAddButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </td>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                "))
        End Sub

        ''' <summary>
        ''' Action column with no HeaderText, so its header cell renders blank.
        ''' </summary>
        Private Function BuildActionField() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildActionItemTemplate, Nothing)
            field.EditItemTemplate = New CompiledBindableTemplateBuilder(AddressOf BuildActionEditTemplate, Nothing)
            field.FooterTemplate = New CompiledTemplateBuilder(AddressOf BuildActionFooterTemplate)
            Return field
        End Function

        ''' <summary>
        ''' Adds fifteen columns in display order: SL# 0, Outlet 1, JAN 2 through DEC 13, Action 14.
        ''' Code that reads Cells by position relies on these indices, so inserting a column shifts
        ''' every later index.
        ''' </summary>
        Private Sub BuildGridColumns(columns As DataControlFieldCollection)
            columns.Add(BuildSlnoField())
            columns.Add(BuildOutletField())
            columns.Add(BuildJanField())
            columns.Add(BuildFebField())
            columns.Add(BuildMarField())
            columns.Add(BuildAprField())
            columns.Add(BuildMayField())
            columns.Add(BuildJunField())
            columns.Add(BuildJulField())
            columns.Add(BuildAugField())
            columns.Add(BuildSepField())
            columns.Add(BuildOctField())
            columns.Add(BuildNovField())
            columns.Add(BuildDecField())
            columns.Add(BuildActionField())
        End Sub

        ''' <summary>
        ''' Builds the limit grid with explicit columns, SLNO as the data key, a footer row for
        ''' adding, no grid lines, and two edit-related handlers.
        ''' </summary>
        Private Function BuildRptIssueLimit() As GridView
            Dim grid As New GridView()
            ' The inherited rptIssueLimit field is set first, so the base class binds and reads
            ' the same grid that receives these columns and handlers.
            rptIssueLimit = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "rptIssueLimit"
            ' Only the fifteen template columns appear, even if the data source carries extra
            ' fields such as the Delete, SaveNew and Update flags.
            grid.AutoGenerateColumns = False
            ' GridView keeps each row's SLNO in DataKeys across postbacks, so a handler can map a
            ' row index to its SLNO without reading cell text.
            grid.DataKeyNames = New String() {"SLNO"}
            ' The footer, which holds the add row, is drawn under the data rows. GridView creates
            ' it only when at least one data row is bound, so an empty source shows no add row.
            grid.ShowFooter = True
            grid.GridLines = GridLines.None
            grid.CssClass = "CommonTable"
            BuildGridColumns(grid.Columns)
            ' These handlers are methods of the base class. VB matches names case-insensitively,
            ' so rptissuelimit_rowediting binds whatever its casing in the base class.
            AddHandler grid.RowEditing, AddressOf rptissuelimit_rowediting
            AddHandler grid.RowCancelingEdit, AddressOf rptIssueLimit_RowCancelingEdit
            Return grid
        End Function

        ''' <summary>
        ''' Bordered container for the grid, 85.5% of its parent's height with overflow hidden. Rows
        ''' beyond that height are clipped, not scrolled.
        ''' </summary>
        Private Function BuildDivMedIssueList() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            div_medIssueList = div
            div.TemplateControl = Me
            div.ID = "div_medIssueList"
            div.Attributes("class") = "LGBorder"
            div.Attributes("style") = "width: 100%; box-sizing:border-box;" & vbCrLf & "                    float: left;  height: 85.5%; padding: 7px; overflow:hidden;"
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <!--using the grid-->" & vbCrLf & "                    "))
            parser.AddParsedSubObject(BuildRptIssueLimit())
            parser.AddParsedSubObject(New LiteralControl(FieldIndent))
            Return div
        End Function

        ''' <summary>
        ''' Save button. AccessKey s provides the keyboard shortcut that its caption names.
        ''' </summary>
        Private Function BuildBtSave() As Button
            Dim btn As New Button()
            btSave = btn
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btSave"
            btn.Attributes("Style") = "width: 100px; height: 30px;"
            btn.CssClass = "NewButton btnStyle"
            btn.Text = " Save[Alt+S]"
            btn.AccessKey = "s"
            btn.ToolTip = "Save"
            Return btn
        End Function

        ''' <summary>
        ''' Close button with access key o. An empty ToolTip means no title attribute is rendered.
        ''' </summary>
        Private Function BuildBtClose() As Button
            Dim btn As New Button()
            btClose = btn
            btn.TemplateControl = Me
            btn.ApplyStyleSheetSkin(Me)
            btn.AccessKey = "o"
            btn.ID = "btClose"
            btn.Attributes("Style") = "width: 100px; height: 30px;"
            btn.CssClass = "NewButton btnStyle"
            btn.Text = "Close[Alt+O]"
            btn.ToolTip = ""
            Return btn
        End Function

        ''' <summary>
        ''' The hidden inputs from here to hdnEditSlno hold page-level state in the form. Each posts
        ''' back its Value and is exposed through a base-class field of the same name.
        ''' </summary>
        Private Function BuildHdnCounter() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdnCounter = hdn
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnCounter"
            Return hdn
        End Function

        Private Function BuildHdnHocode() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdnHocode = hdn
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnHocode"
            Return hdn
        End Function

        Private Function BuildHdnUsercode() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdnUsercode = hdn
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnUsercode"
            Return hdn
        End Function

        ''' <summary>
        ''' hdnEditmode sits outside the grid, so its value survives the grid being rebound or
        ''' switched between rows.
        ''' </summary>
        Private Function BuildHdnEditmode() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdnEditmode = hdn
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnEditmode"
            Return hdn
        End Function

        ''' <summary>
        ''' hdnEditSlno is likewise outside the grid, so an SLNO stored here persists across partial
        ''' postbacks regardless of grid state.
        ''' </summary>
        Private Function BuildHdnEditSlno() As HtmlInputHidden
            Dim hdn As New HtmlInputHidden()
            hdnEditSlno = hdn
            hdn.TemplateControl = Me
            hdn.Attributes("type") = "hidden"
            hdn.ID = "hdnEditSlno"
            Return hdn
        End Function

        ''' <summary>
        ''' Builds everything inside the UpdatePanel: search header, grid container, Save and Close
        ''' footer, hidden fields and an error div. All of it is re-rendered on each partial
        ''' postback from a control inside the panel.
        ''' </summary>
        Private Sub BuildUpdatePanelContent(container As Control)
            Dim parser As IParserAccessor = container
            ' SummaryDiv is plain HTML rather than a server control, so server code cannot reach
            ' it by ID.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "               <div id=""SummaryDiv"" style=""padding: 0px; width: 100%;overflow:auto; box-sizing:border-box;padding:3px; "">" & vbCrLf & "        " & vbCrLf & "                <!--Top Header-->" & vbCrLf & "                "))
            parser.AddParsedSubObject(BuildDivHead())
            ' Search row table with fixed layout and cells of 10%, 65% and 20%, 95% in total. The
            ' browser sizes the columns from these widths, not from content.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                    <table width=""100%"" style=""table-layout: fixed;"">" & vbCrLf &
                "                        <tr style=""padding: 5px;"">" & vbCrLf &
                "                            <td style=""width: 10%;"">" & vbCrLf &
                "                                <div align=""left"">" & vbCrLf &
                "                                    <font class=""FontStyle"">Item:</font>" & vbCrLf &
                "                                </div>" & vbCrLf &
                "                            </td>" & vbCrLf &
                "                            <td style=""width: 65%;"">" & vbCrLf &
                "                                "))
            parser.AddParsedSubObject(BuildTxtItem())
            parser.AddParsedSubObject(New LiteralControl(ItemEnd))
            parser.AddParsedSubObject(BuildHdnItemcode())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                            <td style=""width: 20%;"">" & vbCrLf & "                                "))
            parser.AddParsedSubObject(BuildBtnLoad())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </td>" & vbCrLf & "                        </tr>" & vbCrLf & "                    </table>" & vbCrLf & "                </div>" & vbCrLf & "                <!--Grid-->" & vbCrLf & "                "))
            parser.AddParsedSubObject(BuildDivMedIssueList())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "                <!--Footer-->" & vbCrLf &
                "                <div style=""box-sizing:border-box;padding-top:9px; width: 100%; height: 30px; float: left; line-height: 0px;" & vbCrLf &
                "                    padding-left: 7px;"">" & vbCrLf &
                "                    <p style=""text-align: right"">" & vbCrLf &
                "                        "))
            parser.AddParsedSubObject(BuildBtSave())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                         "))
            parser.AddParsedSubObject(BuildBtClose())
            parser.AddParsedSubObject(New LiteralControl("                 " & vbCrLf & "                </div>" & vbCrLf & "                <!--Query String Parameter-->" & vbCrLf & "                "))
            parser.AddParsedSubObject(BuildHdnCounter())
            parser.AddParsedSubObject(New LiteralControl(FieldIndent))
            parser.AddParsedSubObject(BuildHdnHocode())
            parser.AddParsedSubObject(New LiteralControl(FieldIndent))
            parser.AddParsedSubObject(BuildHdnUsercode())
            parser.AddParsedSubObject(New LiteralControl(FieldIndent))
            parser.AddParsedSubObject(BuildHdnEditmode())
            parser.AddParsedSubObject(New LiteralControl(FieldIndent))
            parser.AddParsedSubObject(BuildHdnEditSlno())
            ' divErrorMessage is also plain HTML inside the panel, so anything client script
            ' writes into it is replaced whenever the panel refreshes.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div id=""divErrorMessage"">" & vbCrLf & "                </div>" & vbCrLf & "         " & vbCrLf & "        "))
        End Sub

        ''' <summary>
        ''' Wraps the panel content in a CompiledTemplateBuilder. With the ScriptManager in the same
        ''' form, postbacks from controls inside the panel update only this region.
        ''' </summary>
        Private Function BuildUpd1() As UpdatePanel
            Dim panel As New UpdatePanel()
            upd1 = panel
            panel.ContentTemplate = New CompiledTemplateBuilder(AddressOf BuildUpdatePanelContent)
            panel.ID = "upd1"
            Return panel
        End Function

        ''' <summary>
        ''' Server form holding, in order, the ScriptManager, the title div and the UpdatePanel. The
        ''' ScriptManager must be on the page for the UpdatePanel to run.
        ''' </summary>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(BuildScriptmanager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "          "))
            parser.AddParsedSubObject(BuildTitile())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(BuildUpd1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return form
        End Function

        ''' <summary>
        ''' Builds the whole page. It first turns event validation off and initializes the culture,
        ''' then adds the doctype and opening html, the head, the body with its form, and the
        ''' closing tags.
        ''' </summary>
        Private Sub BuildControlTree(target As pharmacystore_outletmonthlyissuelimit_aspx)
            ' With event validation off, ASP.NET does not check posted event arguments and list
            ' values against those registered during rendering.
            target.EnableEventValidation = False
            ' InitializeCulture runs before any control exists, so a culture it sets is already in
            ' force when the bind handlers format values with CultureInfo.CurrentCulture.
            InitializeCulture()
            Dim parser As IParserAccessor = target
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildPageHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & vbCrLf & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Framework hook that runs before Init. It completes base setup first, then builds the
        ''' control tree, then records the shared file dependencies for this request.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(pageFileDependencies)
        End Sub

        ''' <summary>
        ''' Fixed integer that ASP.NET uses as this page type's hash, for example when checking view
        ''' state. It does not vary between requests.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1325645593
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
