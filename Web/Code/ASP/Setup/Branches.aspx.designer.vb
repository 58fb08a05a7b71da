Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class setup_branches_aspx
        Inherits Global.Setup_BranchesPage

        Private Shared __initialized As Boolean

        Private Shared __fileDependencies As Object

        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Setup/Branches.aspx"
            If Not __initialized Then
                Dim dependencies(3) As String
                dependencies(0) = "~/Setup/Branches.aspx"
                dependencies(1) = "~/MasterPages/Site.master"
                dependencies(2) = "~/MasterPages/Site.master.vb"
                dependencies(3) = "~/Setup/Branches.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl("Branches")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 258, 8, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=17.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters() As Object)
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlBranchesTitleContent(ByVal __ctrl As Control)
            Dim literal As LiteralControl = Me.__BuildControl__control2()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "    <section class=""module-shell"">" & vbLf &
                "        <article class=""panel-card module-list-pane"">" & vbLf &
                "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">Setup</span>" & vbLf &
                "                    <h2>Existing branches</h2>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            <div class=""history-grid-shell"">" & vbLf &
                "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 369, 357, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As BoundField
            Dim field As New BoundField()
            field.DataField = "BranchId"
            field.HeaderText = "Branch #"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As BoundField
            Dim field As New BoundField()
            field.DataField = "BranchName"
            field.HeaderText = "Branch name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As BoundField
            Dim field As New BoundField()
            field.DataField = "GSTPercentage"
            field.HeaderText = "GST %"
            field.DataFormatString = "{0:N2}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As BoundField
            Dim field As New BoundField()
            field.DataField = "ContactNumber"
            field.HeaderText = "Contact"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As HyperLinkField
            Dim field As New HyperLinkField()
            field.HeaderText = "Edit"
            field.Text = "Edit"
            field.DataNavigateUrlFields = New String() {"BranchId"}
            field.DataNavigateUrlFormatString = "~/Setup/Branches.aspx?Id={0}"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(ByVal __ctrl As DataControlFieldCollection)
            Dim branchIdField As BoundField = Me.__BuildControl__control5()
            __ctrl.Add(branchIdField)
            Dim branchNameField As BoundField = Me.__BuildControl__control6()
            __ctrl.Add(branchNameField)
            Dim gstField As BoundField = Me.__BuildControl__control7()
            __ctrl.Add(gstField)
            Dim contactField As BoundField = Me.__BuildControl__control8()
            __ctrl.Add(contactField)
            Dim editField As HyperLinkField = Me.__BuildControl__control9()
            __ctrl.Add(editField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgvBranches() As GridView
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As GridView
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(GridView)), GridView)
            Else
                control = New GridView()
            End If
            Me.gvBranches = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "gvBranches"
            control.AutoGenerateColumns = False
            control.CssClass = "data-grid history-grid"
            control.GridLines = GridLines.None
            control.EmptyDataText = "No branches found."
            Me.__BuildControl__control4(control.Columns)
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 726, 802, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf &
                "        </article>" & vbLf &
                vbLf &
                "        <article class=""panel-card module-form-pane"">" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1528, 106, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhidBranchId() As HiddenField
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As HiddenField
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(HiddenField)), HiddenField)
            Else
                control = New HiddenField()
            End If
            Me.hidBranchId = control
            control.TemplateControl = Me
            control.ID = "hidBranchId"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1634, 51, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            <div class=""module-header"">" & vbLf &
                "                <div>" & vbLf &
                "                    <span class=""eyebrow"">Setup</span>" & vbLf &
                "                    <h2>")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1685, 142, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllitEditorHeading() As Literal
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Literal
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Literal)), Literal)
            Else
                control = New Literal()
            End If
            Me.litEditorHeading = control
            control.TemplateControl = Me
            control.ID = "litEditorHeading"
            control.Text = "Branch Editor"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1827, 73, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl("</h2>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1900, 60, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblMessage() As Label
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Label
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Label)), Label)
            Else
                control = New Label()
            End If
            Me.lblMessage = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lblMessage"
            control.CssClass = "status-message"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 1960, 70, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtBranchName"">Branch name</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2030, 181, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtBranchName() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtBranchName = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtBranchName"
            control.CssClass = "text-input"
            control.MaxLength = 200
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2211, 87, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtGstPercentage"">GST percentage</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2298, 139, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtGstPercentage() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtGstPercentage = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtGstPercentage"
            control.CssClass = "text-input"
            control.Text = "0.00"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2437, 86, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtContactNumber"">Contact number</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2523, 139, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtContactNumber() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtContactNumber = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtContactNumber"
            control.CssClass = "text-input"
            control.MaxLength = 100
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2662, 90, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtEmailAddress"">Email address</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2752, 137, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtEmailAddress() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtEmailAddress = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtEmailAddress"
            control.CssClass = "text-input"
            control.MaxLength = 200
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2889, 89, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2978, 21, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlrevEmailAddress() As RegularExpressionValidator
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As RegularExpressionValidator
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(RegularExpressionValidator)), RegularExpressionValidator)
            Else
                control = New RegularExpressionValidator()
            End If
            Me.revEmailAddress = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "revEmailAddress"
            control.ControlToValidate = "txtEmailAddress"
            control.ValidationExpression = "^$|^[^@\s]+@[^@\s]+\.[^@\s]+$"
            control.ErrorMessage = "Enter a valid email address."
            control.Display = ValidatorDisplay.Dynamic
            control.CssClass = "field-validation-error"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 2999, 255, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtLogoUrl"">Logo URL</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3254, 127, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtLogoUrl() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtLogoUrl = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtLogoUrl"
            control.CssClass = "text-input"
            control.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 3381, 84, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""fuBranchLogo"">Upload logo</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3465, 222, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlfuBranchLogo() As FileUpload
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As FileUpload
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(FileUpload)), FileUpload)
            Else
                control = New FileUpload()
            End If
            Me.fuBranchLogo = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "fuBranchLogo"
            control.CssClass = "text-input"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 3687, 73, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div class=""align-end"">" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3760, 84, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnUploadLogo() As Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnUploadLogo = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnUploadLogo"
            control.Text = "Upload logo"
            control.CssClass = "button button-secondary"
            control.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 3844, 127, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3971, 56, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                <div class=""section-heading section-heading-inline"">" & vbLf &
                "                    <div>" & vbLf &
                "                        <h3>Current Logo</h3>" & vbLf &
                "                        <p>Delete the branch logo if you want to replace it.</p>" & vbLf &
                "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "                <div class=""branch-logo-preview-card"">" & vbLf &
                "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4104, 348, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlimgBranchLogo() As Image
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Image
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Image)), Image)
            Else
                control = New Image()
            End If
            Me.imgBranchLogo = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "imgBranchLogo"
            control.CssClass = "branch-logo-preview-image"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 4452, 84, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    <div class=""branch-logo-preview-actions"">" & vbLf &
                "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4536, 87, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As New LiteralControl("Open logo")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4736, 9, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllnkBranchLogo() As HyperLink
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As HyperLink
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(HyperLink)), HyperLink)
            Else
                control = New HyperLink()
            End If
            Me.lnkBranchLogo = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "lnkBranchLogo"
            control.Target = "_blank"
            control.CssClass = "button button-secondary button-small"
            Dim literal As LiteralControl = Me.__BuildControl__control24()
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(literal)
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 4623, 138, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4761, 25, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnDeleteLogo() As Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnDeleteLogo = control
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnDeleteLogo"
            control.Text = "Delete logo"
            control.CssClass = "button button-secondary button-small"
            control.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 4786, 140, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                    </div>" & vbLf &
                "                </div>" & vbLf &
                "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4926, 63, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpnlLogoPreview() As Panel
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Panel
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Panel)), Panel)
            Else
                control = New Panel()
            End If
            Me.pnlLogoPreview = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "pnlLogoPreview"
            control.CssClass = "branch-logo-preview"
            Dim headingLiteral As LiteralControl = Me.__BuildControl__control22()
            Dim logoImage As Image
            Dim actionsLiteral As LiteralControl
            Dim logoLink As HyperLink
            Dim spacerLiteral As LiteralControl
            Dim deleteButton As Button
            Dim closingLiteral As LiteralControl
            Dim parser As IParserAccessor = control
            parser.AddParsedSubObject(headingLiteral)
            logoImage = Me.__BuildControlimgBranchLogo()
            parser.AddParsedSubObject(logoImage)
            actionsLiteral = Me.__BuildControl__control23()
            parser.AddParsedSubObject(actionsLiteral)
            logoLink = Me.__BuildControllnkBranchLogo()
            parser.AddParsedSubObject(logoLink)
            spacerLiteral = Me.__BuildControl__control25()
            parser.AddParsedSubObject(spacerLiteral)
            deleteButton = Me.__BuildControlbtnDeleteLogo()
            parser.AddParsedSubObject(deleteButton)
            closingLiteral = Me.__BuildControl__control26()
            parser.AddParsedSubObject(closingLiteral)
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 4027, 974, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim literal As New LiteralControl(vbLf & vbLf &
                "            <div class=""security-form-grid"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtAddress"">Address</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5001, 149, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtAddress() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtAddress = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtAddress"
            control.CssClass = "text-input"
            control.TextMode = TextBoxMode.MultiLine
            control.Rows = 3
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 5150, 98, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""security-form-grid"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSalesInvoiceTerms1"">Sales invoice terms 1</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5248, 216, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSalesInvoiceTerms1() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtSalesInvoiceTerms1 = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtSalesInvoiceTerms1"
            control.CssClass = "text-input"
            control.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 5464, 95, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSalesInvoiceTerms2"">Sales invoice terms 2</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5559, 151, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSalesInvoiceTerms2() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtSalesInvoiceTerms2 = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtSalesInvoiceTerms2"
            control.CssClass = "text-input"
            control.MaxLength = 500
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 5710, 95, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""security-form-grid security-form-grid-three"">" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtSalesReturnDaysLimit"">Sales return days limit</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5805, 245, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtSalesReturnDaysLimit() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtSalesReturnDaysLimit = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtSalesReturnDaysLimit"
            control.CssClass = "text-input"
            control.Text = "0"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 6050, 90, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtInvoiceDeleteDaysLimit"">Invoice delete days limit</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6140, 159, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtInvoiceDeleteDaysLimit() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtInvoiceDeleteDaysLimit = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtInvoiceDeleteDaysLimit"
            control.CssClass = "text-input"
            control.Text = "0"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 6299, 92, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "                <div>" & vbLf &
                "                    <label for=""txtBackEntryDaysLimit"">Back entry days limit</label>" & vbLf &
                "                    ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6391, 151, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltxtBackEntryDaysLimit() As TextBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As TextBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(TextBox)), TextBox)
            Else
                control = New TextBox()
            End If
            Me.txtBackEntryDaysLimit = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "txtBackEntryDaysLimit"
            control.CssClass = "text-input"
            control.Text = "0"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 6542, 88, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""security-form-grid"">" & vbLf &
                "                <div class=""form-span-2"">" & vbLf &
                "                    <label class=""checkbox-row"">" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6630, 204, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkIncludeGstOnSalesReturnAmount() As CheckBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As CheckBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                control = New CheckBox()
            End If
            Me.chkIncludeGstOnSalesReturnAmount = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "chkIncludeGstOnSalesReturnAmount"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 6834, 69, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        <span>Include branch GST in sales return amount</span>" & vbLf &
                "                    </label>" & vbLf &
                "                    <label class=""checkbox-row"">" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 6903, 182, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkShowBatchOnSalesInvoice() As CheckBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As CheckBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                control = New CheckBox()
            End If
            Me.chkShowBatchOnSalesInvoice = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "chkShowBatchOnSalesInvoice"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 7085, 63, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        <span>Show batch number on sales invoice print</span>" & vbLf &
                "                    </label>" & vbLf &
                "                    <label class=""checkbox-row"">" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7148, 181, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkShowExpiryOnSalesInvoice() As CheckBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As CheckBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                control = New CheckBox()
            End If
            Me.chkShowExpiryOnSalesInvoice = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "chkShowExpiryOnSalesInvoice"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 7329, 64, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        <span>Show expiry date on sales invoice print</span>" & vbLf &
                "                    </label>" & vbLf &
                "                    <label class=""checkbox-row"">" & vbLf &
                "                        ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7393, 180, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchkRestrictSalesToAvailableQty() As CheckBox
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As CheckBox
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(CheckBox)), CheckBox)
            Else
                control = New CheckBox()
            End If
            Me.chkRestrictSalesToAvailableQty = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "chkRestrictSalesToAvailableQty"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 7573, 67, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                        <span>Link sales with available quantity</span>" & vbLf &
                "                    </label>" & vbLf &
                "                </div>" & vbLf &
                "            </div>" & vbLf &
                vbLf &
                "            <div class=""security-actions"">" & vbLf &
                "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7640, 204, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnSave() As Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnSave = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnSave"
            control.Text = "Save branch"
            control.CssClass = "button button-primary"
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 7844, 94, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "                ")
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 7938, 17, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtnClear() As Button
            Dim activator As System.IServiceProvider = System.Web.HttpRuntime.WebObjectActivator
            Dim control As Button
            If activator IsNot Nothing Then
                control = CType(System.Web.HttpRuntime.WebObjectActivator.GetService(GetType(Button)), Button)
            Else
                control = New Button()
            End If
            Me.btnClear = control
            control.TemplateControl = Me
            control.ApplyStyleSheetSkin(Me)
            control.ID = "btnClear"
            control.Text = "New branch"
            control.CssClass = "button button-secondary"
            control.CausesValidation = False
            Me.__PageInspector_SetTraceData(New Object() {control, Nothing, 7955, 121, False})
            Return control
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As LiteralControl
            Dim literal As New LiteralControl(vbLf & "            </div>" & vbLf &
                "        </article>" & vbLf &
                "    </section>" & vbLf)
            literal.TemplateControl = Me
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 8076, 54, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlBranchesMainContent(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            parser.AddParsedSubObject(Me.__BuildControlgvBranches())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControlhidBranchId())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControllitEditorHeading())
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControllblMessage())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControltxtBranchName())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            parser.AddParsedSubObject(Me.__BuildControltxtGstPercentage())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControltxtContactNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControltxtEmailAddress())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControlrevEmailAddress())
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControltxtLogoUrl())
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            parser.AddParsedSubObject(Me.__BuildControlfuBranchLogo())
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            parser.AddParsedSubObject(Me.__BuildControlbtnUploadLogo())
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControlpnlLogoPreview())
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            parser.AddParsedSubObject(Me.__BuildControltxtAddress())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            parser.AddParsedSubObject(Me.__BuildControltxtSalesInvoiceTerms1())
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            parser.AddParsedSubObject(Me.__BuildControltxtSalesInvoiceTerms2())
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            parser.AddParsedSubObject(Me.__BuildControltxtSalesReturnDaysLimit())
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            parser.AddParsedSubObject(Me.__BuildControltxtInvoiceDeleteDaysLimit())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
            parser.AddParsedSubObject(Me.__BuildControltxtBackEntryDaysLimit())
            parser.AddParsedSubObject(Me.__BuildControl__control33())
            parser.AddParsedSubObject(Me.__BuildControlchkIncludeGstOnSalesReturnAmount())
            parser.AddParsedSubObject(Me.__BuildControl__control34())
            parser.AddParsedSubObject(Me.__BuildControlchkShowBatchOnSalesInvoice())
            parser.AddParsedSubObject(Me.__BuildControl__control35())
            parser.AddParsedSubObject(Me.__BuildControlchkShowExpiryOnSalesInvoice())
            parser.AddParsedSubObject(Me.__BuildControl__control36())
            parser.AddParsedSubObject(Me.__BuildControlchkRestrictSalesToAvailableQty())
            parser.AddParsedSubObject(Me.__BuildControl__control37())
            parser.AddParsedSubObject(Me.__BuildControlbtnSave())
            parser.AddParsedSubObject(Me.__BuildControl__control38())
            parser.AddParsedSubObject(Me.__BuildControlbtnClear())
            parser.AddParsedSubObject(Me.__BuildControl__control39())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As setup_branches_aspx)
            __ctrl.Title = "Branches"
            __ctrl.MasterPageFile = "~/MasterPages/Site.master"
            Me.InitializeCulture()
            Me.AddContentTemplate("TitleContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlBranchesTitleContent)))
            Me.AddContentTemplate("MainContent", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlBranchesMainContent)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbLf))
            parser.AddParsedSubObject(New LiteralControl(vbLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -39226255
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
