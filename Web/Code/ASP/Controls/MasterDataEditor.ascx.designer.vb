Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class controls_masterdataeditor_ascx
    Inherits Global.Controls_MasterDataEditor

    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Controls/MasterDataEditor.ascx"
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
    End Sub

    Private Shared Function CreateControl(Of T As {Control, New})() As T
        Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
        If activator IsNot Nothing Then
            Return DirectCast(activator.GetService(GetType(T)), T)
        End If
        Return New T()
    End Function

    Private Function BuildLitListEyebrow() As Literal
        Dim ctrl As Literal = CreateControl(Of Literal)()
        litListEyebrow = ctrl
        ctrl.ID = "litListEyebrow"
        Return ctrl
    End Function

    Private Function BuildLitListTitle() As Literal
        Dim ctrl As Literal = CreateControl(Of Literal)()
        litListTitle = ctrl
        ctrl.ID = "litListTitle"
        Return ctrl
    End Function

    Private Function BuildBtnNew() As Button
        Dim ctrl As Button = CreateControl(Of Button)()
        btnNew = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "btnNew"
        ctrl.CssClass = "button button-primary button-inline"
        ctrl.CausesValidation = False
        Return ctrl
    End Function

    Private Function BuildNameColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "Name"
        field.HeaderText = "Name"
        field.HeaderStyle.CssClass = "setup-name-col"
        field.ItemStyle.CssClass = "master-name-cell setup-name-col"
        Return field
    End Function

    Private Function BuildAbbreviationColumn() As BoundField
        Dim field As New BoundField()
        field.DataField = "Abbreviation"
        field.HeaderText = "Abbreviation"
        field.HeaderStyle.CssClass = "setup-code-col"
        field.ItemStyle.CssClass = "setup-code-col"
        Return field
    End Function

    Private Function BuildRowSelectButton() As LinkButton
        Dim ctrl As LinkButton = CreateControl(Of LinkButton)()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "btnRowSelect"
        ctrl.CommandName = "Select"
        ctrl.CausesValidation = False
        ctrl.CssClass = "hidden-row-select"
        ctrl.TabIndex = CShort(-1)
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Return ctrl
    End Function

    Private Sub BuildRowSelectTemplate(container As Control)
        Dim parser As IParserAccessor = container
        Dim leading As New LiteralControl(vbLf & "                            ")
        leading.TemplateControl = Me
        parser.AddParsedSubObject(leading)
        parser.AddParsedSubObject(BuildRowSelectButton())
        Dim trailing As New LiteralControl(vbLf & "                        ")
        trailing.TemplateControl = Me
        parser.AddParsedSubObject(trailing)
    End Sub

    Private Function BuildSelectColumn() As TemplateField
        Dim field As New TemplateField()
        field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildRowSelectTemplate), Nothing)
        field.HeaderStyle.CssClass = "hidden-grid-select"
        field.ItemStyle.CssClass = "hidden-grid-select"
        Return field
    End Function

    Private Function BuildGvRecords() As GridView
        Dim ctrl As GridView = CreateControl(Of GridView)()
        gvRecords = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "gvRecords"
        ctrl.AutoGenerateColumns = False
        ctrl.CssClass = "data-grid compact-grid data-grid-clickable setup-master-grid"
        ctrl.GridLines = GridLines.None
        ctrl.DataKeyNames = New String() {"Id"}
        ctrl.EmptyDataText = "No records found yet."
        ctrl.Columns.Add(BuildNameColumn())
        ctrl.Columns.Add(BuildAbbreviationColumn())
        ctrl.Columns.Add(BuildSelectColumn())
        Return ctrl
    End Function

    Private Function BuildLitEditorTitle() As Literal
        Dim ctrl As Literal = CreateControl(Of Literal)()
        litEditorTitle = ctrl
        ctrl.ID = "litEditorTitle"
        Return ctrl
    End Function

    Private Function BuildValidationSummary1() As ValidationSummary
        Dim ctrl As ValidationSummary = CreateControl(Of ValidationSummary)()
        ValidationSummary1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "ValidationSummary1"
        ctrl.CssClass = "validation-summary"
        Return ctrl
    End Function

    Private Function BuildLblMessage() As Label
        Dim ctrl As Label = CreateControl(Of Label)()
        lblMessage = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "lblMessage"
        ctrl.CssClass = "status-message"
        Return ctrl
    End Function

    Private Function BuildHfRecordId() As HiddenField
        Dim ctrl As HiddenField = CreateControl(Of HiddenField)()
        hfRecordId = ctrl
        ctrl.ID = "hfRecordId"
        Return ctrl
    End Function

    Private Function BuildTxtName() As TextBox
        Dim ctrl As TextBox = CreateControl(Of TextBox)()
        txtName = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "txtName"
        ctrl.CssClass = "text-input"
        ctrl.MaxLength = 200
        Return ctrl
    End Function

    Private Function BuildRfvName() As RequiredFieldValidator
        Dim ctrl As RequiredFieldValidator = CreateControl(Of RequiredFieldValidator)()
        rfvName = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "rfvName"
        ctrl.ControlToValidate = "txtName"
        ctrl.ErrorMessage = "Name is required."
        ctrl.Display = ValidatorDisplay.Dynamic
        ctrl.CssClass = "field-error"
        Return ctrl
    End Function

    Private Function BuildTxtAbbreviation() As TextBox
        Dim ctrl As TextBox = CreateControl(Of TextBox)()
        txtAbbreviation = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "txtAbbreviation"
        ctrl.CssClass = "text-input"
        ctrl.MaxLength = 50
        Return ctrl
    End Function

    Private Function BuildPnlAbbreviation() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        pnlAbbreviation = ctrl
        ctrl.ID = "pnlAbbreviation"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbLf & "                <label for=""txtAbbreviation"">Abbreviation</label>" & vbLf & "                "))
        parser.AddParsedSubObject(BuildTxtAbbreviation())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "            "))
        Return ctrl
    End Function

    Private Function BuildBtnSave() As Button
        Dim ctrl As Button = CreateControl(Of Button)()
        btnSave = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "btnSave"
        ctrl.CssClass = "button button-primary button-inline"
        Return ctrl
    End Function

    Private Function BuildBtnClear() As Button
        Dim ctrl As Button = CreateControl(Of Button)()
        btnClear = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "btnClear"
        ctrl.Text = "Clear"
        ctrl.CssClass = "button button-secondary button-inline"
        ctrl.CausesValidation = False
        Return ctrl
    End Function

    Private Function BuildBtnDelete() As Button
        Dim ctrl As Button = CreateControl(Of Button)()
        btnDelete = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "btnDelete"
        ctrl.Text = "Delete"
        ctrl.CssClass = "button button-danger button-inline"
        ctrl.CausesValidation = False
        Return ctrl
    End Function

    Private Sub BuildControlTree(container As controls_masterdataeditor_ascx)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbLf & "<section class=""module-shell master-module-shell"">" & vbLf & "    <article class=""panel-card module-list master-module-list"">" & vbLf & "        <div class=""module-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""eyebrow"">"))
        parser.AddParsedSubObject(BuildLitListEyebrow())
        parser.AddParsedSubObject(New LiteralControl("</span>" & vbLf & "                <h2>"))
        parser.AddParsedSubObject(BuildLitListTitle())
        parser.AddParsedSubObject(New LiteralControl("</h2>" & vbLf & "            </div>" & vbLf & "            "))
        parser.AddParsedSubObject(BuildBtnNew())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        </div>" & vbLf & vbLf & "        <div class=""grid-shell"">" & vbLf & "            "))
        parser.AddParsedSubObject(BuildGvRecords())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        </div>" & vbLf & "    </article>" & vbLf & vbLf & "    <article class=""panel-card module-form master-editor-card"">" & vbLf & "        <div class=""module-header"">" & vbLf & "            <div>" & vbLf & "                <span class=""eyebrow"">Details</span>" & vbLf & "                <h2>"))
        parser.AddParsedSubObject(BuildLitEditorTitle())
        parser.AddParsedSubObject(New LiteralControl("</h2>" & vbLf & "            </div>" & vbLf & "        </div>" & vbLf & vbLf & "        "))
        parser.AddParsedSubObject(BuildValidationSummary1())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        "))
        parser.AddParsedSubObject(BuildLblMessage())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        "))
        parser.AddParsedSubObject(BuildHfRecordId())
        parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf & "        <div class=""form-grid"">" & vbLf & "            <div class=""form-span-2"">" & vbLf & "                <label for=""txtName"">Name</label>" & vbLf & "                "))
        parser.AddParsedSubObject(BuildTxtName())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "                "))
        parser.AddParsedSubObject(BuildRfvName())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "            </div>" & vbLf & vbLf & "            "))
        parser.AddParsedSubObject(BuildPnlAbbreviation())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        </div>" & vbLf & vbLf & "        <div class=""action-row"">" & vbLf & "            "))
        parser.AddParsedSubObject(BuildBtnSave())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "            "))
        parser.AddParsedSubObject(BuildBtnClear())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "            "))
        parser.AddParsedSubObject(BuildBtnDelete())
        parser.AddParsedSubObject(New LiteralControl(vbLf & "        </div>" & vbLf & "    </article>" & vbLf & "</section>" & vbLf))
    End Sub
End Class
End Namespace
