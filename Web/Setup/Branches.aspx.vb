Imports System.Globalization
Imports System.IO
Imports System.Web.UI.WebControls

''' <summary>
''' Code-behind for the branch setup page. It lists branches in a grid and edits one branch at a
''' time in a form, with the branch id kept in hidBranchId across postbacks. Saves and clears
''' redirect back to the page, so each finished action ends in a fresh GET that rebuilds the grid
''' and editor from the service.
''' </summary>
Public Class Setup_BranchesPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents gvBranches As GridView
    Protected WithEvents hidBranchId As HiddenField
    Protected WithEvents litEditorHeading As Literal
    Protected WithEvents lblMessage As Label
    Protected WithEvents txtBranchName As TextBox
    Protected WithEvents txtGstPercentage As TextBox
    Protected WithEvents txtContactNumber As TextBox
    Protected WithEvents txtEmailAddress As TextBox
    Protected WithEvents revEmailAddress As RegularExpressionValidator
    Protected WithEvents txtLogoUrl As TextBox
    Protected WithEvents fuBranchLogo As FileUpload
    Protected WithEvents btnUploadLogo As Button
    Protected WithEvents imgBranchLogo As Image
    Protected WithEvents lnkBranchLogo As HyperLink
    Protected WithEvents btnDeleteLogo As Button
    Protected WithEvents pnlLogoPreview As Panel
    Protected WithEvents txtAddress As TextBox
    Protected WithEvents txtSalesInvoiceTerms1 As TextBox
    Protected WithEvents txtSalesInvoiceTerms2 As TextBox
    Protected WithEvents txtSalesReturnDaysLimit As TextBox
    Protected WithEvents txtInvoiceDeleteDaysLimit As TextBox
    Protected WithEvents txtBackEntryDaysLimit As TextBox
    Protected WithEvents chkIncludeGstOnSalesReturnAmount As CheckBox
    Protected WithEvents chkShowBatchOnSalesInvoice As CheckBox
    Protected WithEvents chkShowExpiryOnSalesInvoice As CheckBox
    Protected WithEvents chkRestrictSalesToAvailableQty As CheckBox
    Protected WithEvents btnSave As Button
    Protected WithEvents btnClear As Button

    ''' <summary>
    ''' Both services are created once per page instance, so every request gets new instances; they
    ''' hold no state between requests.
    ''' </summary>
    Private ReadOnly _service As New BranchSettingsService()
    Private ReadOnly _auditService As New AuditTrailService()

    ''' <summary>
    ''' Typed view of the request's profile, cast to the default profile type.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Declares the single permission key SECURITY_MANAGE to the AuthenticatedPage base for this
    ''' page.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property

    ''' <summary>
    ''' Reads the Id query value; a missing, empty or non-numeric value leaves branchId at 0, which
    ''' callers treat as no branch requested.
    ''' </summary>
    Private ReadOnly Property RequestedBranchId As Integer
        Get
            Dim branchId As Integer
            Integer.TryParse(Request.QueryString("Id"), branchId)
            Return branchId
        End Get
    End Property

    ''' <summary>
    ''' The branch being edited lives in a hidden field so it survives postbacks; 0 (also the result
    ''' for an empty or unparsable value) means a new, unsaved branch.
    ''' </summary>
    Private Property CurrentBranchId As Integer
        Get
            Dim branchId As Integer
            Integer.TryParse(hidBranchId.Value, branchId)
            Return branchId
        End Get
        Set(value As Integer)
            hidBranchId.Value = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    ''' <summary>
    ''' Field limits are applied before the postback check, so they are set on every request. The
    ''' grid, editor and optional branch load happen only on the first GET.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Branches"
        ApplyFieldLimits()

        If IsPostBack Then
            Return
        End If

        BindGrid()
        ' The editor is reset before LoadBranch, so an unknown Id such as ?Id=999 leaves a blank
        ' "Branch Editor" form carrying only the not-found message.
        ClearEditor()

        If RequestedBranchId > 0 Then
            LoadBranch(RequestedBranchId)
        End If
    End Sub

    Private Sub ApplyFieldLimits()
        ApplyFieldLimit(txtBranchName, 200, "Branch name")
        ApplyFieldLimit(txtContactNumber, 100, "Contact number")
        ApplyFieldLimit(txtEmailAddress, 200, "Email address")
        ApplyFieldLimit(txtLogoUrl, 500, "Logo URL")
        ApplyFieldLimit(txtAddress, 500, "Address")
        ApplyFieldLimit(txtSalesInvoiceTerms1, 500, "Sales invoice terms 1")
        ApplyFieldLimit(txtSalesInvoiceTerms2, 500, "Sales invoice terms 2")
    End Sub

    ''' <summary>
    ''' Writes a client-side maxlength plus a label attribute for page script; a missing control is
    ''' skipped rather than failing the page.
    ''' </summary>
    Private Shared Sub ApplyFieldLimit(textBox As TextBox, maxLength As Integer, fieldLabel As String)
        If textBox Is Nothing Then
            Return
        End If

        textBox.Attributes("maxlength") = maxLength.ToString(CultureInfo.InvariantCulture)
        textBox.Attributes("data-maxlength-label") = fieldLabel
    End Sub

    ''' <summary>
    ''' Builds the record straight from the form. Blank or bad numbers become 0 through ParseDecimal
    ''' and ParseInteger, and negative day limits are raised to 0 before the service sees them.
    ''' </summary>
    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim errorMessage As String = Nothing
        Dim branch = New BranchSettingsRecord() With {
            .BranchId = CurrentBranchId,
            .BranchName = txtBranchName.Text,
            .GSTPercentage = ParseDecimal(txtGstPercentage.Text),
            .ContactNumber = txtContactNumber.Text,
            .EmailAddress = txtEmailAddress.Text,
            .LogoUrl = txtLogoUrl.Text,
            .Address = txtAddress.Text,
            .SalesInvoiceTerms1 = txtSalesInvoiceTerms1.Text,
            .SalesInvoiceTerms2 = txtSalesInvoiceTerms2.Text,
            .SalesReturnDaysLimit = ParseInteger(txtSalesReturnDaysLimit.Text),
            .InvoiceDeleteDaysLimit = ParseInteger(txtInvoiceDeleteDaysLimit.Text),
            .BackEntryDaysLimit = ParseInteger(txtBackEntryDaysLimit.Text),
            .IncludeGstOnSalesReturnAmount = chkIncludeGstOnSalesReturnAmount.Checked,
            .ShowBatchOnSalesInvoice = chkShowBatchOnSalesInvoice.Checked,
            .ShowExpiryOnSalesInvoice = chkShowExpiryOnSalesInvoice.Checked,
            .RestrictSalesToAvailableQty = chkRestrictSalesToAvailableQty.Checked
        }
        ' isNew is fixed before SaveBranch, so the audit action follows the id as submitted. The
        ' audit key and the redirect read branch.BranchId after the call.
        Dim isNew = branch.BranchId <= 0

        ' On failure the service's message is shown, and the form keeps the user's input because
        ' there is no redirect.
        If Not _service.SaveBranch(CurrentUser, branch, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        _auditService.Log(CurrentUser, If(isNew, "Create", "Update"), "Setup", "Branch", branch.BranchId.ToString(CultureInfo.InvariantCulture), If(isNew, "Branch created.", "Branch updated."), $"Branch '{branch.BranchName}' was {(If(isNew, "created", "updated"))}.")
        ' Post-redirect-get. The redirect carries Id and status=saved, and LoadBranch turns these
        ' into the success message. Passing False and then calling CompleteRequest ends the
        ' request without aborting the thread.
        Response.Redirect($"~/Setup/Branches.aspx?Id={branch.BranchId.ToString(CultureInfo.InvariantCulture)}&status=saved", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Clearing is done by redirecting to the bare page, so Page_Load rebuilds an empty editor
    ''' instead of the form being reset field by field.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Response.Redirect("~/Setup/Branches.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Checks run in order: a file must be present, its extension must be on the list, and an SVG
    ''' must pass IsScriptFreeSvg. Only then is the file written.
    ''' </summary>
    Protected Sub btnUploadLogo_Click(sender As Object, e As EventArgs) Handles btnUploadLogo.Click
        If Not fuBranchLogo.HasFile Then
            ShowMessage("Choose a logo file first.", True)
            Return
        End If

        Dim extension = Path.GetExtension(fuBranchLogo.FileName)
        Dim allowedExtensions = New String() {".png", ".jpg", ".jpeg", ".gif", ".svg", ".webp"}
        ' The extension check ignores case, so ".PNG" and ".Jpeg" pass.
        If Not allowedExtensions.Contains(extension, StringComparer.OrdinalIgnoreCase) Then
            ShowMessage("Allowed logo types are PNG, JPG, GIF, SVG, and WEBP.", True)
            Return
        End If

        If String.Equals(extension, ".svg", StringComparison.OrdinalIgnoreCase) AndAlso Not IsScriptFreeSvg(fuBranchLogo.FileBytes) Then
            ShowMessage("An SVG logo must be a well-formed image without scripts.", True)
            Return
        End If

        ' Uses the editor's id first and falls back to the query Id. Anything not positive becomes
        ' 0, so uploads for a branch that is not yet saved are named branch-0-....
        Dim branchIdForFile = If(CurrentBranchId > 0, CurrentBranchId, RequestedBranchId)
        If branchIdForFile <= 0 Then
            branchIdForFile = 0
        End If

        Dim uploadFolder = Server.MapPath("~/Content/branch-logos")
        If Not Directory.Exists(uploadFolder) Then
            Directory.CreateDirectory(uploadFolder)
        End If

        ' The name joins the branch id, a millisecond timestamp and the lowercased extension.
        ' Branch 7 uploading "Logo.PNG" gets branch-7-<17 digits>.png, so repeat uploads for a
        ' branch get distinct names rather than overwriting each other.
        Dim fileName = String.Format(CultureInfo.InvariantCulture, "branch-{0}-{1:yyyyMMddHHmmssfff}{2}", Math.Max(branchIdForFile, 0), DateTime.Now, extension.ToLowerInvariant())
        Dim savePath = Path.Combine(uploadFolder, fileName)
        fuBranchLogo.SaveAs(savePath)

        ' Only the form field changes here. The new URL reaches the branch record when Save is
        ' clicked, or when a logo delete re-saves the branch.
        txtLogoUrl.Text = ResolveUrl("~/Content/branch-logos/" & fileName)
        BindLogoPreview()
        ShowMessage("Branch logo uploaded successfully.", False)
    End Sub

    ''' <summary>
    ''' For a saved branch, the record is written with an empty LogoUrl first. The other fields come
    ''' from the current form, so any unsaved edits in it are saved too. If that save fails, the
    ''' file is kept.
    ''' </summary>
    Protected Sub btnDeleteLogo_Click(sender As Object, e As EventArgs) Handles btnDeleteLogo.Click
        If CurrentBranchId > 0 Then
            Dim errorMessage As String = Nothing
            Dim branch = New BranchSettingsRecord() With {
                .BranchId = CurrentBranchId,
                .BranchName = txtBranchName.Text,
                .GSTPercentage = ParseDecimal(txtGstPercentage.Text),
                .ContactNumber = txtContactNumber.Text,
                .EmailAddress = txtEmailAddress.Text,
                .LogoUrl = String.Empty,
                .Address = txtAddress.Text,
                .SalesInvoiceTerms1 = txtSalesInvoiceTerms1.Text,
                .SalesInvoiceTerms2 = txtSalesInvoiceTerms2.Text,
                .SalesReturnDaysLimit = ParseInteger(txtSalesReturnDaysLimit.Text),
                .InvoiceDeleteDaysLimit = ParseInteger(txtInvoiceDeleteDaysLimit.Text),
                .BackEntryDaysLimit = ParseInteger(txtBackEntryDaysLimit.Text),
                .IncludeGstOnSalesReturnAmount = chkIncludeGstOnSalesReturnAmount.Checked,
                .ShowBatchOnSalesInvoice = chkShowBatchOnSalesInvoice.Checked,
                .ShowExpiryOnSalesInvoice = chkShowExpiryOnSalesInvoice.Checked,
                .RestrictSalesToAvailableQty = chkRestrictSalesToAvailableQty.Checked
            }

            If Not _service.SaveBranch(CurrentUser, branch, errorMessage) Then
                ShowMessage(errorMessage, True)
                Return
            End If
            _auditService.Log(CurrentUser, "Update", "Setup", "Branch", CurrentBranchId.ToString(CultureInfo.InvariantCulture), "Branch logo deleted.", $"Logo was removed from branch '{txtBranchName.Text}'.")
        End If

        ' The file is removed after the database no longer points to it. For an unsaved branch (id
        ' 0) only the uploaded file and the field are cleared.
        DeleteCurrentLogoFile(txtLogoUrl.Text)
        txtLogoUrl.Text = String.Empty
        BindLogoPreview()
        ShowMessage("Branch logo deleted.", False)
    End Sub

    Private Sub BindGrid()
        gvBranches.DataSource = _service.GetBranches(CurrentUser)
        gvBranches.DataBind()
    End Sub

    ''' <summary>
    ''' Copies every stored field into the editor and marks it as editing. A null result leaves the
    ''' cleared form from Page_Load with an error.
    ''' </summary>
    Private Sub LoadBranch(branchId As Integer)
        Dim branch = _service.GetBranch(CurrentUser, branchId)
        If branch Is Nothing Then
            ShowMessage("Branch was not found.", True)
            Return
        End If

        CurrentBranchId = branch.BranchId
        litEditorHeading.Text = "Edit Branch"
        txtBranchName.Text = branch.BranchName
        ' Invariant format "0.##" drops trailing zeros, so 18.50 shows as "18.5" and 18 as "18".
        ' ParseDecimal's invariant pass reads the value back unchanged.
        txtGstPercentage.Text = branch.GSTPercentage.ToString("0.##", CultureInfo.InvariantCulture)
        txtContactNumber.Text = branch.ContactNumber
        txtEmailAddress.Text = branch.EmailAddress
        txtLogoUrl.Text = branch.LogoUrl
        txtAddress.Text = branch.Address
        txtSalesInvoiceTerms1.Text = branch.SalesInvoiceTerms1
        txtSalesInvoiceTerms2.Text = branch.SalesInvoiceTerms2
        txtSalesReturnDaysLimit.Text = branch.SalesReturnDaysLimit.ToString(CultureInfo.InvariantCulture)
        txtInvoiceDeleteDaysLimit.Text = branch.InvoiceDeleteDaysLimit.ToString(CultureInfo.InvariantCulture)
        txtBackEntryDaysLimit.Text = branch.BackEntryDaysLimit.ToString(CultureInfo.InvariantCulture)
        chkIncludeGstOnSalesReturnAmount.Checked = branch.IncludeGstOnSalesReturnAmount
        chkShowBatchOnSalesInvoice.Checked = branch.ShowBatchOnSalesInvoice
        chkShowExpiryOnSalesInvoice.Checked = branch.ShowExpiryOnSalesInvoice
        chkRestrictSalesToAvailableQty.Checked = branch.RestrictSalesToAvailableQty
        BindLogoPreview()

        If String.Equals(Request.QueryString("status"), "saved", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Branch saved successfully.", False)
        End If
    End Sub

    ''' <summary>
    ''' Sets the defaults of a new branch: id 0, GST "0.00", day limits "0" and all options off. It
    ''' also empties the message label.
    ''' </summary>
    Private Sub ClearEditor()
        CurrentBranchId = 0
        litEditorHeading.Text = "Branch Editor"
        txtBranchName.Text = String.Empty
        txtGstPercentage.Text = "0.00"
        txtContactNumber.Text = String.Empty
        txtEmailAddress.Text = String.Empty
        txtLogoUrl.Text = String.Empty
        txtAddress.Text = String.Empty
        txtSalesInvoiceTerms1.Text = String.Empty
        txtSalesInvoiceTerms2.Text = String.Empty
        txtSalesReturnDaysLimit.Text = "0"
        txtInvoiceDeleteDaysLimit.Text = "0"
        txtBackEntryDaysLimit.Text = "0"
        chkIncludeGstOnSalesReturnAmount.Checked = False
        chkShowBatchOnSalesInvoice.Checked = False
        chkShowExpiryOnSalesInvoice.Checked = False
        chkRestrictSalesToAvailableQty.Checked = False
        BindLogoPreview()
        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Uses the trimmed field value, so a whitespace-only URL hides the preview panel and blanks
    ''' the image and link.
    ''' </summary>
    Private Sub BindLogoPreview()
        Dim logoUrl = txtLogoUrl.Text.Trim()
        pnlLogoPreview.Visible = Not String.IsNullOrWhiteSpace(logoUrl)

        If pnlLogoPreview.Visible Then
            imgBranchLogo.ImageUrl = logoUrl
            lnkBranchLogo.NavigateUrl = logoUrl
        Else
            imgBranchLogo.ImageUrl = String.Empty
            lnkBranchLogo.NavigateUrl = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Deletes a logo file only when the URL points inside Content/branch-logos. Empty values and
    ''' absolute http/https URLs are ignored, and "~/" or one leading "/" is stripped first.
    ''' </summary>
    Private Sub DeleteCurrentLogoFile(logoUrl As String)
        If String.IsNullOrWhiteSpace(logoUrl) Then
            Return
        End If

        Dim normalizedPath = logoUrl.Trim()
        If normalizedPath.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse normalizedPath.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        If normalizedPath.StartsWith("~/", StringComparison.Ordinal) Then
            normalizedPath = normalizedPath.Substring(2)
        ElseIf normalizedPath.StartsWith("/", StringComparison.Ordinal) Then
            normalizedPath = normalizedPath.Substring(1)
        End If

        If Not normalizedPath.StartsWith("Content/branch-logos/", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        ' The trailing separator makes the prefix test match only paths inside the folder, so a
        ' sibling folder such as branch-logos-old does not pass.
        Dim logoFolder = Path.GetFullPath(Server.MapPath("~/Content/branch-logos"))
        If Not logoFolder.EndsWith(Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal) Then
            logoFolder &= Path.DirectorySeparatorChar
        End If

        ' GetFullPath resolves ".." segments, so "Content/branch-logos/../web.config" becomes a
        ' path outside the logo folder and is rejected below.
        Dim physicalPath = Path.GetFullPath(Server.MapPath("~/" & normalizedPath))
        If Not physicalPath.StartsWith(logoFolder, StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        If File.Exists(physicalPath) Then
            File.Delete(physicalPath)
        End If
    End Sub

    ''' <summary>
    ''' The logo is served from the site's own folder, where script in an SVG would run in the
    ''' viewer's session, so an SVG is taken only as well-formed XML with no script, foreignObject or
    ''' XHTML element, no style sheet instruction, no event attribute and no javascript: value.
    ''' </summary>
    Private Shared Function IsScriptFreeSvg(content As Byte()) As Boolean
        ' With no resolver, DTD parsing can expand only internal entities. The 1,000,000-character
        ' cap makes larger expansions throw XmlException, which rejects the file.
        Dim document As New System.Xml.XmlDocument() With {.XmlResolver = Nothing}
        Dim settings As New System.Xml.XmlReaderSettings() With {.DtdProcessing = System.Xml.DtdProcessing.Parse, .XmlResolver = Nothing, .MaxCharactersFromEntities = 1000000}
        Try
            Using reader = System.Xml.XmlReader.Create(New MemoryStream(content), settings)
                document.Load(reader)
            End Using
        Catch ex As System.Xml.XmlException
            Return False
        End Try

        If document.SelectSingleNode("//processing-instruction('xml-stylesheet')") IsNot Nothing Then
            Return False
        End If

        ' "*" returns every element in the document, however deeply nested.
        For Each element As System.Xml.XmlElement In document.GetElementsByTagName("*")
            If String.Equals(element.LocalName, "script", StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(element.LocalName, "foreignObject", StringComparison.OrdinalIgnoreCase) OrElse
               element.NamespaceURI = "http://www.w3.org/1999/xhtml" Then
                Return False
            End If

            For Each attribute As System.Xml.XmlAttribute In element.Attributes
                ' Whitespace and control characters are removed before the search, so a value
                ' written as "java script:" or split by a tab or newline still matches
                ' "javascript:". Character references are already decoded by the parser.
                Dim compactValue = New String(attribute.Value.Where(Function(ch) Not Char.IsWhiteSpace(ch) AndAlso Not Char.IsControl(ch)).ToArray())
                ' Any attribute whose local name begins with "on" is rejected, whatever its value.
                If attribute.LocalName.StartsWith("on", StringComparison.OrdinalIgnoreCase) OrElse
                   compactValue.IndexOf("javascript:", StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Return False
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Tries the invariant culture first with thousands separators disallowed, so "18.5" is read as
    ''' 18.5. A value like "18,5" fails that pass and is retried with the current culture. If both
    ''' passes fail, the result is 0.
    ''' </summary>
    Private Function ParseDecimal(value As String) As Decimal
        Dim parsedValue As Decimal
        If Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, parsedValue) Then
            Return parsedValue
        End If

        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsedValue)
        Return parsedValue
    End Function

    ''' <summary>
    ''' Bad or empty input gives 0, and negatives are raised to 0, so "-3" becomes 0.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim parsedValue As Integer
        Integer.TryParse(value, parsedValue)
        Return Math.Max(parsedValue, 0)
    End Function

    ''' <summary>
    ''' An empty message resets the label to the base class; otherwise the error or success class is
    ''' added.
    ''' </summary>
    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
