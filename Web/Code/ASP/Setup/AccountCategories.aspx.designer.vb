Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope>
    Public Class setup_accountcategories_aspx
        Inherits Global.Setup_AccountCategories

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode>
        Public Sub New()
            AppRelativeVirtualPath = "~/Setup/AccountCategories.aspx"
            If Not initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Setup/AccountCategories.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Setup/AccountCategories.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function CreateLiteral(text As String) As LiteralControl
            Dim literal As New LiteralControl(text)
            literal.TemplateControl = Me
            Return literal
        End Function

        Private Function CreateControl(Of T As {Control, New})() As T
            Dim activator As IServiceProvider = HttpRuntime.WebObjectActivator
            Dim created As T
            If activator IsNot Nothing Then
                created = CType(HttpRuntime.WebObjectActivator.GetService(GetType(T)), T)
            Else
                created = New T()
            End If
            created.TemplateControl = Me
            Return created
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildTitleContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf & "    Account Categories" & vbLf))
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildNewButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnNew = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnNew"
            button.Text = "New category"
            button.CssClass = "button button-primary button-inline"
            button.CausesValidation = False
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCategorySearchTextBox() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            txtCategorySearch = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtCategorySearch"
            textBox.CssClass = "text-input"
            textBox.AutoPostBack = True
            Return textBox
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCategoryNameColumn() As BoundField
            Dim field As New BoundField()
            field.DataField = "CategoryName"
            field.HeaderText = "Category"
            field.HeaderStyle.CssClass = "master-name-col"
            field.ItemStyle.CssClass = "master-name-cell master-name-col"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildFlagColumn(dataField As String, headerText As String) As CheckBoxField
            Dim field As New CheckBoxField()
            field.DataField = dataField
            field.HeaderText = headerText
            field.HeaderStyle.CssClass = "inactive-col"
            field.ItemStyle.CssClass = "inactive-col"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Function BuildRowSelectButton() As LinkButton
            Dim link As LinkButton = CreateControl(Of LinkButton)()
            link.ApplyStyleSheetSkin(Me)
            link.ID = "btnRowSelect"
            link.CommandName = "Select"
            link.CausesValidation = False
            link.CssClass = "hidden-row-select"
            link.TabIndex = CShort(-1)
            DirectCast(link, IAttributeAccessor).SetAttribute("aria-hidden", "true")
            Return link
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildRowSelectTemplate(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                                "))
            parser.AddParsedSubObject(BuildRowSelectButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                            "))
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildRowSelectColumn() As TemplateField
            Dim field As New TemplateField()
            field.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildRowSelectTemplate), Nothing)
            field.HeaderStyle.CssClass = "hidden-grid-select"
            field.ItemStyle.CssClass = "hidden-grid-select"
            Return field
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildCategoryColumns(columns As DataControlFieldCollection)
            columns.Add(BuildCategoryNameColumn())
            columns.Add(BuildFlagColumn("AppliesToCustomer", "Customer"))
            columns.Add(BuildFlagColumn("AppliesToSupplier", "Supplier"))
            columns.Add(BuildFlagColumn("AppliesToEmployee", "Employee"))
            columns.Add(BuildFlagColumn("IsSalesPerson", "Salesman"))
            columns.Add(BuildFlagColumn("IsInactive", "Inactive"))
            columns.Add(BuildRowSelectColumn())
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildCategoriesGrid() As GridView
            Dim grid As GridView = CreateControl(Of GridView)()
            gvCategories = grid
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "gvCategories"
            grid.AutoGenerateColumns = False
            grid.CssClass = "data-grid compact-grid master-data-grid data-grid-clickable"
            grid.GridLines = GridLines.None
            grid.DataKeyNames = New String() {"CategoryId"}
            grid.EmptyDataText = "No account categories found."
            BuildCategoryColumns(grid.Columns)
            Return grid
        End Function

        <DebuggerNonUserCode>
        Private Function BuildValidationSummary() As ValidationSummary
            Dim summary As ValidationSummary = CreateControl(Of ValidationSummary)()
            ValidationSummary1 = summary
            summary.ApplyStyleSheetSkin(Me)
            summary.ID = "ValidationSummary1"
            summary.CssClass = "validation-summary"
            Return summary
        End Function

        <DebuggerNonUserCode>
        Private Function BuildMessageLabel() As Label
            Dim label As Label = CreateControl(Of Label)()
            lblMessage = label
            label.ApplyStyleSheetSkin(Me)
            label.ID = "lblMessage"
            label.CssClass = "status-message"
            Return label
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCategoryIdField() As HiddenField
            Dim hidden As HiddenField = CreateControl(Of HiddenField)()
            hfCategoryId = hidden
            hidden.ID = "hfCategoryId"
            Return hidden
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCategoryNameTextBox() As TextBox
            Dim textBox As TextBox = CreateControl(Of TextBox)()
            txtCategoryName = textBox
            textBox.ApplyStyleSheetSkin(Me)
            textBox.ID = "txtCategoryName"
            textBox.CssClass = "text-input"
            textBox.MaxLength = 100
            Return textBox
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCategoryNameValidator() As RequiredFieldValidator
            Dim validator As RequiredFieldValidator = CreateControl(Of RequiredFieldValidator)()
            rfvCategoryName = validator
            validator.ApplyStyleSheetSkin(Me)
            validator.ID = "rfvCategoryName"
            validator.ControlToValidate = "txtCategoryName"
            validator.ErrorMessage = "Category name is required."
            validator.Display = ValidatorDisplay.Dynamic
            validator.CssClass = "field-error"
            Return validator
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCheckBox(id As String) As CheckBox
            Dim box As CheckBox = CreateControl(Of CheckBox)()
            box.ApplyStyleSheetSkin(Me)
            box.ID = id
            Return box
        End Function

        <DebuggerNonUserCode>
        Private Function BuildSaveButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnSave = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnSave"
            button.Text = "Save category"
            button.CssClass = "button button-primary button-inline"
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function BuildClearButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnClear = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnClear"
            button.Text = "Clear"
            button.CssClass = "button button-secondary button-inline"
            button.CausesValidation = False
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Function BuildDeleteButton() As Button
            Dim button As Button = CreateControl(Of Button)()
            btnDelete = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btnDelete"
            button.Text = "Delete"
            button.CssClass = "button button-danger button-inline"
            button.CausesValidation = False
            Return button
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildMainContent(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(CreateLiteral(vbLf & "    <section class=""module-shell master-module-shell"">" & vbLf & "        <article class=""panel-card module-list master-module-list"">" & vbLf & "            <div class=""module-header"">" & vbLf & "                <div><h2>Existing account categories</h2></div>" & vbLf & "                "))
            parser.AddParsedSubObject(BuildNewButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            </div>" & vbLf & "            <div class=""master-search-row"">" & vbLf & "                <div class=""master-search-field"">" & vbLf & "                    <label for=""txtCategorySearch"">Search category</label>" & vbLf & "                    "))
            parser.AddParsedSubObject(BuildCategorySearchTextBox())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                </div>" & vbLf & "            </div>" & vbLf & "            <div class=""grid-shell"">" & vbLf & "                "))
            parser.AddParsedSubObject(BuildCategoriesGrid())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            </div>" & vbLf & "        </article>" & vbLf & "        <article class=""panel-card module-form customer-editor-card master-editor-card"">" & vbLf & "            <div class=""module-header""><div><h2>Category details</h2></div></div>" & vbLf & "            "))
            parser.AddParsedSubObject(BuildValidationSummary())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            "))
            parser.AddParsedSubObject(BuildMessageLabel())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            "))
            parser.AddParsedSubObject(BuildCategoryIdField())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            <div class=""master-editor-sections"">" & vbLf & "                <section class=""master-editor-section"">" & vbLf & "                    <div class=""master-editor-section-title"">" & vbLf & "                        <span class=""eyebrow"">Identity</span>" & vbLf & "                        <h3>Shared account category</h3>" & vbLf & "                    </div>" & vbLf & "                    <div class=""form-grid master-editor-grid master-editor-grid-wide"">" & vbLf & "                        <div class=""form-span-2""><label for=""txtCategoryName"">Category name</label>"))
            parser.AddParsedSubObject(BuildCategoryNameTextBox())
            parser.AddParsedSubObject(BuildCategoryNameValidator())
            parser.AddParsedSubObject(CreateLiteral("</div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & "                <section class=""master-editor-section"">" & vbLf & "                    <div class=""master-editor-section-title"">" & vbLf & "                        <span class=""eyebrow"">Applies To</span>" & vbLf & "                        <h3>Area selection</h3>" & vbLf & "                    </div>" & vbLf & "                    <div class=""form-grid master-editor-grid"">" & vbLf & "                        <div><label class=""checkbox-row"">"))
            chkCustomer = BuildCheckBox("chkCustomer")
            parser.AddParsedSubObject(chkCustomer)
            parser.AddParsedSubObject(CreateLiteral("<span>Customer</span></label></div>" & vbLf & "                        <div><label class=""checkbox-row"">"))
            chkSupplier = BuildCheckBox("chkSupplier")
            parser.AddParsedSubObject(chkSupplier)
            parser.AddParsedSubObject(CreateLiteral("<span>Supplier</span></label></div>" & vbLf & "                        <div><label class=""checkbox-row"">"))
            chkEmployee = BuildCheckBox("chkEmployee")
            parser.AddParsedSubObject(chkEmployee)
            parser.AddParsedSubObject(CreateLiteral("<span>Employee</span></label></div>" & vbLf & "                        <div><label class=""checkbox-row"">"))
            chkSalesPerson = BuildCheckBox("chkSalesPerson")
            parser.AddParsedSubObject(chkSalesPerson)
            parser.AddParsedSubObject(CreateLiteral("<span>Sales person category</span></label></div>" & vbLf & "                        <div><label class=""checkbox-row"">"))
            chkInactive = BuildCheckBox("chkInactive")
            parser.AddParsedSubObject(chkInactive)
            parser.AddParsedSubObject(CreateLiteral("<span>Mark this category inactive</span></label></div>" & vbLf & "                    </div>" & vbLf & "                </section>" & vbLf & "            </div>" & vbLf & "            <div class=""action-row"">" & vbLf & "                "))
            parser.AddParsedSubObject(BuildSaveButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                "))
            parser.AddParsedSubObject(BuildClearButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "                "))
            parser.AddParsedSubObject(BuildDeleteButton())
            parser.AddParsedSubObject(CreateLiteral(vbLf & "            </div>" & vbLf & "        </article>" & vbLf & "    </section>" & vbLf))
        End Sub

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(page As setup_accountcategories_aspx)
            page.MasterPageFile = "~/MasterPages/Site.master"
            InitializeCulture()
            AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTitleContent)))
            AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildMainContent)))
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbLf & vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1550337906
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
