Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
Public Class reports_audittrail_aspx
    Inherits Global.Reports_AuditTrailPage
    Implements System.Web.SessionState.IRequiresSessionState

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Reports/AuditTrail.aspx"
        Me.Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Private Shared Function CreateControl(Of T As {Control, New})() As T
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        If activator IsNot Nothing Then
            Return CType(activator.GetService(GetType(T)), T)
        End If
        Return New T()
    End Function

    Private Function CreateLiteral(text As String) As LiteralControl
        Dim literal As New LiteralControl(text)
        literal.TemplateControl = Me
        Return literal
    End Function

    Private Sub BuildTitleContent(container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(CreateLiteral(vbLf & "    Audit Trail" & vbLf))
    End Sub

    Private Function BuildFromDateTextBox() As TextBox
        Dim box As TextBox = CreateControl(Of TextBox)()
        txtFromDate = box
        box.TemplateControl = Me
        box.ApplyStyleSheetSkin(Me)
        box.ID = "txtFromDate"
        box.TextMode = TextBoxMode.Date
        box.CssClass = "text-input"
        Return box
    End Function

    Private Function BuildToDateTextBox() As TextBox
        Dim box As TextBox = CreateControl(Of TextBox)()
        txtToDate = box
        box.TemplateControl = Me
        box.ApplyStyleSheetSkin(Me)
        box.ID = "txtToDate"
        box.TextMode = TextBoxMode.Date
        box.CssClass = "text-input"
        Return box
    End Function

    Private Function BuildUserDropDown() As DropDownList
        Dim list As DropDownList = CreateControl(Of DropDownList)()
        ddlUser = list
        list.TemplateControl = Me
        list.ApplyStyleSheetSkin(Me)
        list.ID = "ddlUser"
        list.CssClass = "text-input"
        Return list
    End Function

    Private Function BuildKeywordTextBox() As TextBox
        Dim box As TextBox = CreateControl(Of TextBox)()
        txtKeyword = box
        box.TemplateControl = Me
        box.ApplyStyleSheetSkin(Me)
        box.ID = "txtKeyword"
        box.CssClass = "text-input"
        CType(box, IAttributeAccessor).SetAttribute("placeholder", "Action, module, entity, summary")
        Return box
    End Function

    Private Function BuildLoadButton() As Button
        Dim button As Button = CreateControl(Of Button)()
        btnLoad = button
        button.TemplateControl = Me
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnLoad"
        button.Text = "Load"
        button.CssClass = "button button-primary button-inline"
        Return button
    End Function

    Private Function BuildClearButton() As Button
        Dim button As Button = CreateControl(Of Button)()
        btnClear = button
        button.TemplateControl = Me
        button.ApplyStyleSheetSkin(Me)
        button.ID = "btnClear"
        button.Text = "Clear"
        button.CssClass = "button button-secondary button-inline"
        button.CausesValidation = False
        Return button
    End Function

    Private Function BuildMessageLabel() As Label
        Dim label As Label = CreateControl(Of Label)()
        lblMessage = label
        label.TemplateControl = Me
        label.ApplyStyleSheetSkin(Me)
        label.ID = "lblMessage"
        label.CssClass = "status-message"
        Return label
    End Function

    Private Shared Function CreateBoundField(dataField As String, headerText As String) As BoundField
        Dim field As New BoundField()
        field.DataField = dataField
        field.HeaderText = headerText
        Return field
    End Function

    Private Sub BuildAuditTrailColumns(columns As DataControlFieldCollection)
        Dim entryTimeField As BoundField = CreateBoundField("EntryTime", "Date / Time")
        entryTimeField.DataFormatString = "{0:MM/dd/yyyy hh:mm tt}"
        columns.Add(entryTimeField)
        columns.Add(CreateBoundField("LoginName", "User"))
        columns.Add(CreateBoundField("ActionType", "Action"))
        columns.Add(CreateBoundField("ModuleName", "Module"))
        columns.Add(CreateBoundField("EntityType", "Entity"))
        columns.Add(CreateBoundField("EntityId", "Record"))
        columns.Add(CreateBoundField("Summary", "Summary"))
        columns.Add(CreateBoundField("Detail", "Detail"))
        columns.Add(CreateBoundField("IpAddress", "IP"))
    End Sub

    Private Function BuildAuditTrailGrid() As GridView
        Dim grid As GridView = CreateControl(Of GridView)()
        gvAuditTrail = grid
        grid.TemplateControl = Me
        grid.ApplyStyleSheetSkin(Me)
        grid.ID = "gvAuditTrail"
        grid.AutoGenerateColumns = False
        grid.CssClass = "data-grid history-grid"
        grid.GridLines = GridLines.None
        grid.EmptyDataText = "No audit records found for the selected criteria."
        BuildAuditTrailColumns(grid.Columns)
        Return grid
    End Function

    Private Sub BuildMainContent(container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "    <section class=""panel-card history-shell"">" & vbLf &
            "        <div class=""panel-card-header"">" & vbLf &
            "            <div>" & vbLf &
            "                <span class=""section-kicker"">Reports</span>" & vbLf &
            "                <h2>Audit Trail</h2>" & vbLf &
            "                <p>Review who changed what, when it happened, and from which module.</p>" & vbLf &
            "            </div>" & vbLf &
            "        </div>" & vbLf &
            vbLf &
            "        <div class=""transactions-filter-grid"">" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""txtFromDate"">From date</label>" & vbLf &
            "                "))
        parser.AddParsedSubObject(BuildFromDateTextBox())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "            </div>" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""txtToDate"">To date</label>" & vbLf &
            "                "))
        parser.AddParsedSubObject(BuildToDateTextBox())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "            </div>" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""ddlUser"">User</label>" & vbLf &
            "                "))
        parser.AddParsedSubObject(BuildUserDropDown())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "            </div>" & vbLf &
            "            <div>" & vbLf &
            "                <label for=""txtKeyword"">Search</label>" & vbLf &
            "                "))
        parser.AddParsedSubObject(BuildKeywordTextBox())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "            </div>" & vbLf &
            "            <div class=""align-end report-filter-actions"">" & vbLf &
            "                "))
        parser.AddParsedSubObject(BuildLoadButton())
        parser.AddParsedSubObject(CreateLiteral(vbLf & "                "))
        parser.AddParsedSubObject(BuildClearButton())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "            </div>" & vbLf &
            "        </div>" & vbLf &
            vbLf &
            "        "))
        parser.AddParsedSubObject(BuildMessageLabel())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            vbLf &
            "        <div class=""history-grid-shell"">" & vbLf &
            "            "))
        parser.AddParsedSubObject(BuildAuditTrailGrid())
        parser.AddParsedSubObject(CreateLiteral(vbLf &
            "        </div>" & vbLf &
            "    </section>" & vbLf))
    End Sub

    Private Sub BuildControlTree(page As reports_audittrail_aspx)
        page.Title = "Audit Trail"
        page.MasterPageFile = "~/MasterPages/Site.master"
        page.MaintainScrollPositionOnPostBack = True
        Me.InitializeCulture()
        Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(AddressOf BuildTitleContent))
        Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(AddressOf BuildMainContent))
        Dim parser As IParserAccessor = page
        parser.AddParsedSubObject(New LiteralControl(vbLf))
        parser.AddParsedSubObject(New LiteralControl(vbLf))
    End Sub

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
        Me.Request.ValidateInput()
    End Sub

    Public Overrides Function GetTypeHashCode() As Integer
        Return -2134282866
    End Function
End Class
End Namespace
