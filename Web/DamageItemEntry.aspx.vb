' Builds and edits one damage entry made of product lines, keeping the lines in a draft list
' stored in session state so that they survive postbacks. The product search grid adds lines to
' the draft, and the lines grid changes quantities or removes lines. Every change rebinds the
' lines grid, whose footer shows the subtotal. On the first request the draft is reset, then the
' entry named by the Id query value is loaded when that value is positive. Save and delete pass
' the hidden entry id and the draft to the service, then redirect with a status value that the
' next first-load displays.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class DamageItemEntryPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' One key per session, so two copies of this page open in the same session read and write the
    ''' same draft list.
    ''' </summary>
    Private Const DraftSessionKey As String = "DamageItemEntry.DraftLines"

    Private ReadOnly _service As New DamageItemService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"DAMAGE_VIEW"}
        End Get
    End Property

    ''' <summary>
    ''' The getter creates and stores an empty list when none exists, and hands back the stored
    ''' object itself, so in-place edits by callers already persist in session.
    ''' </summary>
    Private Property DraftLines() As List(Of DamageItemLineRecord)
        Get
            Dim lines As List(Of DamageItemLineRecord) = TryCast(Session(DraftSessionKey), List(Of DamageItemLineRecord))
            If lines Is Nothing Then
                lines = New List(Of DamageItemLineRecord)()
                Session(DraftSessionKey) = lines
            End If

            Return lines
        End Get
        Set(value As List(Of DamageItemLineRecord))
            Session(DraftSessionKey) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns 0 when the hidden field is empty or not numeric. ResetDraft empties the field, so it
    ''' stays 0 until LoadDamage sets it, and save and delete receive that 0.
    ''' </summary>
    Private ReadOnly Property CurrentDamageId() As Integer
        Get
            Dim damageId As Integer
            Integer.TryParse(hidDamageId.Value, damageId)
            Return damageId
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Damage Item Entry"

        ' ResetDraft runs first to discard any draft left from an earlier visit, and only then can
        ' LoadDamage fill the draft. A non-numeric Id such as "abc" parses to 0 and shows an empty
        ' grid.
        If Not IsPostBack Then
            ResetDraft()
            txtEntryDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)

            Dim damageId As Integer = ParseInteger(Request.QueryString("Id"))
            If damageId > 0 Then
                LoadDamage(damageId)
            Else
                BindDraftGrid()
            End If

            ' Runs after loading, so a status message from the redirect replaces any "not found"
            ' message, but only when the status value matches.
            ShowStatusFromQuery()
        End If
    End Sub

    Protected Sub btnSearchProducts_Click(sender As Object, e As EventArgs) Handles btnSearchProducts.Click

        BindSearchGrid()
    End Sub

    Protected Sub gvSearchProducts_RowCommand(sender As Object, e As GridViewCommandEventArgs)

        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        ' The argument is a row index into the search grid's current rows, checked against
        ' Rows.Count before DataKeys is read.
        Dim rowIndex As Integer = Convert.ToInt32(e.CommandArgument)

        If rowIndex < 0 OrElse rowIndex >= gvSearchProducts.Rows.Count Then
            Return
        End If

        ' The product id comes from the DataKeys set in BindSearchGrid, and the product is fetched
        ' again from the service instead of being read from the grid text.
        Dim productId As Integer = ParseInteger(gvSearchProducts.DataKeys(rowIndex).Value)
        Dim product As SalesProductRecord = _service.GetProduct(CurrentUser, productId)

        If product Is Nothing Then
            ShowMessage("The selected product could not be loaded.", True)
            Return
        End If

        Dim lines As List(Of DamageItemLineRecord) = DraftLines
        ' Adding a product already in the draft raises its quantity instead of adding a second
        ' line, so two clicks give one line with Qty 2. A new line takes the product's purchase
        ' price as its rate.
        Dim existingLine As DamageItemLineRecord = lines.FirstOrDefault(Function(item) item.ProductId = product.ProductId)

        If existingLine Is Nothing Then
            lines.Add(New DamageItemLineRecord With {
                .ProductId = product.ProductId,
                .ProductName = product.ProductName,
                .Barcode = product.Barcode,
                .Qty = 1,
                .Rate = product.PurchasePrice
                })
        Else
            existingLine.Qty += 1
        End If

        DraftLines = lines
        BindDraftGrid()
        ' An empty message resets the label, clearing any earlier error.
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvSearchProducts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvSearchProducts.RowDataBound

        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim addButton As LinkButton = TryCast(e.Row.FindControl("btnAddProduct"), LinkButton)
        If addButton Is Nothing Then
            Return
        End If

        ' The script walks from the clicked element up to the row. If it passes an input, button,
        ' link or icon element, it returns, so those controls keep their own click. Otherwise it
        ' clicks the row's add link by ClientID, which raises the AddProduct row command.
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        e.Row.Attributes("onclick") = "var t=event?event.target:null;" &
            "while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';" &
            "if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}" &
            "t=t.parentNode;}" &
            "document.getElementById('" & addButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Add damage item"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub gvDamageLines_RowCommand(sender As Object, e As GridViewCommandEventArgs)

        If Not String.Equals(e.CommandName, "RemoveLine", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim rowIndex As Integer = Convert.ToInt32(e.CommandArgument)
        Dim lines = DraftLines
        ' An out-of-range index removes nothing, but the grid is still rebound.
        If rowIndex >= 0 AndAlso rowIndex < lines.Count Then
            lines.RemoveAt(rowIndex)
        End If

        DraftLines = lines
        BindDraftGrid()
    End Sub

    Protected Sub gvDamageLines_RowDataBound(sender As Object, e As GridViewRowEventArgs)

        If e.Row.RowType <> DataControlRowType.Footer Then
            Return
        End If

        ' Sums Amount over every draft line and puts it in the first footer cell as a label plus
        ' an N2 invariant figure, so 1234.5 shows as "1,234.50". The second cell is blanked.
        Dim subtotal As Decimal = DraftLines.Sum(Function(item) item.Amount)
        e.Row.CssClass = "grid-footer-row"

        If e.Row.Cells.Count > 0 Then
            e.Row.Cells(0).Text = "<span class=""damage-footer-total"">Subtotal</span>" &
                "<span class=""damage-footer-amount"">" & subtotal.ToString("N2", CultureInfo.InvariantCulture) & "</span>"
        End If

        If e.Row.Cells.Count > 1 Then
            e.Row.Cells(1).Text = String.Empty
        End If
    End Sub

    Protected Sub txtQty_TextChanged(sender As Object, e As EventArgs)

        Dim textBox As TextBox = TryCast(sender, TextBox)
        ' The row is found through the text box's naming container. Its RowIndex matches the draft
        ' list index because the grid is bound to that same list in the same order.
        Dim row As GridViewRow = If(textBox Is Nothing, Nothing, TryCast(textBox.NamingContainer, GridViewRow))
        If row Is Nothing Then
            Return
        End If

        Dim lines = DraftLines
        If row.RowIndex < 0 OrElse row.RowIndex >= lines.Count Then
            Return
        End If

        Dim qty As Decimal = ParseDecimal(textBox.Text)
        ' Zero, negative or unparseable entries become 1: "abc" parses to 0 and becomes 1, "-3"
        ' becomes 1, and "2.5" stays 2.5.
        lines(row.RowIndex).Qty = If(qty <= 0D, 1D, qty)
        DraftLines = lines
        BindDraftGrid()
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' An unparseable date falls back to today.
        Dim entryDate As DateTime = ParseDate(txtEntryDate.Text, DateTime.Today)
        Dim savedDamageId As Integer
        Dim errorMessage As String = String.Empty

        ' On failure the service's message is shown and the draft is kept so the user can correct
        ' it.
        If Not _service.SaveDamage(CurrentUser, CurrentDamageId, entryDate, txtRemarks.Text, DraftLines, savedDamageId, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' The draft is cleared before redirecting. Passing False to Redirect and then calling
        ' CompleteRequest ends the request without aborting the thread.
        ResetDraft()
        Response.Redirect("~/DamageItemEntry.aspx?Id=" & savedDamageId.ToString(CultureInfo.InvariantCulture) & "&status=saved", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click

        Response.Redirect("~/DamageItemEntry.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Dim errorMessage As String = String.Empty

        If Not _service.DeleteDamage(CurrentUser, CurrentDamageId, txtDeleteReason.Text, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ResetDraft()
        Response.Redirect("~/DamageItems.aspx?status=deleted", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Private Sub LoadDamage(damageId As Integer)

        Dim damageRecord As DamageItemRecord = _service.GetDamage(CurrentUser, damageId)
        If damageRecord Is Nothing Then
            ShowMessage("Damage entry was not found.", True)
            BindDraftGrid()
            Return
        End If

        hidDamageId.Value = damageRecord.DamageId.ToString(CultureInfo.InvariantCulture)
        ' The heading shows SerialId, while the hidden field keeps DamageId for save and delete.
        litHeading.Text = "Edit Damage Entry #" & damageRecord.SerialId.ToString(CultureInfo.InvariantCulture)
        txtEntryDate.Text = damageRecord.EntryDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtRemarks.Text = damageRecord.Remarks

        ' A record with no Lines gives an empty draft rather than null.
        DraftLines = If(damageRecord.Lines, New List(Of DamageItemLineRecord)())
        pnlAudit.Visible = True
        ' Both audit labels use the same LoginName and differ only in their timestamp.
        lblCreatedAudit.Text = BuildAuditText(damageRecord.LoginName, damageRecord.CreatedOn)
        lblModifiedAudit.Text = BuildAuditText(damageRecord.LoginName, damageRecord.ModifiedOn)
        ' The delete panel appears only for users the branch settings service reports as
        ' administrators.
        pnlDelete.Visible = _branchSettingsService.IsAdministrator(CurrentUser)

        BindDraftGrid()
    End Sub

    Private Sub BindSearchGrid()

        Dim products As List(Of SalesProductRecord) = _service.SearchProducts(CurrentUser, txtProductSearch.Text)
        ' DataKeyNames must be set before DataBind so that the row command can read product ids
        ' from DataKeys on the next postback.
        gvSearchProducts.DataKeyNames = New String() {"ProductId"}
        gvSearchProducts.DataSource = products
        gvSearchProducts.DataBind()
    End Sub

    Private Sub BindDraftGrid()

        gvDamageLines.DataSource = DraftLines
        gvDamageLines.DataBind()
    End Sub

    Private Sub ShowStatusFromQuery()

        Dim statusValue As String = Convert.ToString(Request.QueryString("status"))
        If String.Equals(statusValue, "saved", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Damage entry saved successfully.", False)
        ElseIf String.Equals(statusValue, "deleted", StringComparison.OrdinalIgnoreCase) Then
            ShowMessage("Damage entry deleted successfully.", False)
        End If
    End Sub

    Private Sub ResetDraft()

        DraftLines = New List(Of DamageItemLineRecord)()
        hidDamageId.Value = String.Empty
        pnlAudit.Visible = False
        pnlDelete.Visible = False
        lblCreatedAudit.Text = String.Empty
        lblModifiedAudit.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Parses with the current culture, unlike the invariant yyyy-MM-dd format written to the text
    ''' box.
    ''' </summary>
    Private Function ParseDate(value As String, fallbackValue As DateTime) As DateTime

        Dim parsedValue As DateTime
        If DateTime.TryParse(value, parsedValue) Then
            Return parsedValue
        End If

        Return fallbackValue
    End Function

    Private Function ParseDecimal(value As String) As Decimal

        Dim parsedValue As Decimal
        ' Tries the invariant culture first and then the current one, and returns 0 when both
        ' fail. NumberStyles.Any accepts group separators, so "1,234.5" gives 1234.5.
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue) Then
            Return parsedValue
        End If

        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsedValue) Then
            Return parsedValue
        End If

        Return 0D
    End Function

    Private Function ParseInteger(value As Object) As Integer

        Dim parsedValue As Integer
        ' Null or non-numeric input gives 0, because TryParse leaves the value at 0 when it fails.
        Integer.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), parsedValue)
        Return parsedValue
    End Function

    Private Function BuildAuditText(loginName As String, auditTime As DateTime?) As String

        ' A missing time gives "Not available", and a blank login name is replaced with
        ' "Recorded". The time is written as month/day/year with a 12-hour clock and AM/PM.
        If Not auditTime.HasValue Then
            Return "Not available"
        End If

        Return If(String.IsNullOrWhiteSpace(loginName), "Recorded", loginName) & " on " &
            auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)

        lblMessage.Text = message
        ' A blank message leaves only the base class, which hides the success and error styling.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
