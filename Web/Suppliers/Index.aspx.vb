' Drives a supplier maintenance page in which a grid lists suppliers and a form below it creates,
' edits or deletes one supplier at a time. Clicking a grid row loads that supplier into the form
' and stores its id in a hidden field. Save and Delete read that hidden id, so an id of 0 means
' the form holds a new supplier. After each successful change the page writes an audit entry,
' rebinds the grid and resets the form. A search box filters the grid on the server.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Suppliers_Index
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Each page instance creates its own service objects, and every call passes the current user
    ''' fetched at that moment.
    ''' </summary>
    Private ReadOnly _service As SupplierService = New SupplierService()
    Private ReadOnly _currentUserService As CurrentUserService = New CurrentUserService()
    Private ReadOnly _auditService As AuditTrailService = New AuditTrailService()

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Suppliers"
        ' On postbacks, view state keeps the dropdown items, the grid and the form values, so they
        ' are bound only on the first request.
        If IsPostBack = True Then
            Return
        End If

        ' Categories must be bound before ClearForm, because ClearForm selects index 0 of the
        ' dropdown.
        BindCategories()
        BindSuppliers()
        ClearForm()
    End Sub

    Protected Sub gvSuppliers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvSuppliers.SelectedIndexChanged
        Dim rowId As Integer = Convert.ToInt32(gvSuppliers.SelectedDataKey.Value)
        Dim record As CustomerRecord = _service.GetSupplier(_currentUserService.GetCurrentUser(), rowId)
        If record Is Nothing Then
            ShowMessage("Supplier record was not found.", True)
            Return
        End If

        ' The hidden field carries the id across postbacks, and Save and Delete later read it to
        ' choose their target.
        hfSupplierId.Value = record.AccountId.ToString(CultureInfo.InvariantCulture)
        txtName.Text = record.Name
        txtUrduName.Text = record.UrduName
        txtCnic.Text = record.CnicNo
        txtPhone.Text = record.PhoneNo
        txtMobile.Text = record.MobileNo
        txtEmailAddress.Text = record.EmailAddress
        txtAddress.Text = record.Address
        ' If the category is not in the list, the blank entry stays selected.
        ddlSupplierCategory.SelectedIndex = 0
        SetDropDownValue(ddlSupplierCategory, record.MasterCategoryId)
        txtOpeningBalance.Text = record.OpeningBalance.ToString("0.00", CultureInfo.InvariantCulture)
        rblBalanceSide.SelectedValue = record.BalanceSide
        chkInactive.Checked = record.IsInactive
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvSuppliers_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvSuppliers.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim selectButton As LinkButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If selectButton Is Nothing Then
            Return
        End If

        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' Clicking anywhere in a data row fires the row's select link in the browser, which posts
        ' back into gvSuppliers_SelectedIndexChanged.
        e.Row.Attributes("onclick") = "document.getElementById('" & selectButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit supplier"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If Page.IsValid = False Then
            Return
        End If

        Dim record As CustomerRecord = New CustomerRecord()
        record.AccountId = ParseInteger(hfSupplierId.Value)
        record.Name = txtName.Text
        record.UrduName = txtUrduName.Text
        record.CnicNo = txtCnic.Text
        record.PhoneNo = txtPhone.Text
        record.MobileNo = txtMobile.Text
        record.EmailAddress = txtEmailAddress.Text
        record.Address = txtAddress.Text
        record.MasterCategoryId = ParseInteger(ddlSupplierCategory.SelectedValue)
        record.OpeningBalance = ParseDecimal(txtOpeningBalance.Text)
        record.BalanceSide = rblBalanceSide.SelectedValue
        record.IsInactive = chkInactive.Checked

        ' This is evaluated before Save, so the audit action reflects the form's state regardless
        ' of what Save changes on the record. An id of 0 from ClearForm, or an unparsable id,
        ' counts as new.
        Dim isNew As Boolean = record.AccountId <= 0
        Dim errorText As String = Nothing
        If _service.Save(_currentUserService.GetCurrentUser(), record, errorText) = False Then
            ShowMessage(errorText, True)
            Return
        End If

        ' Here the log uses record.AccountId as it stands after Save returns.
        _auditService.Log(_currentUserService.GetCurrentUser(), If(isNew, "Create", "Update"), "Suppliers", "Supplier", record.AccountId.ToString(CultureInfo.InvariantCulture), If(isNew, "Supplier created.", "Supplier updated."), "Supplier '" & record.Name & "' was " & If(isNew, "created", "updated") & ".")

        BindSuppliers()
        ClearForm()
        ShowMessage("Supplier saved successfully.", False)
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim errorText As String = Nothing
        ' The service decides the outcome and the error text, and a failure leaves the form
        ' unchanged.
        If _service.Delete(_currentUserService.GetCurrentUser(), ParseInteger(hfSupplierId.Value), errorText) = False Then
            ShowMessage(errorText, True)
            Return
        End If

        _auditService.Log(_currentUserService.GetCurrentUser(), "Delete", "Suppliers", "Supplier", ParseInteger(hfSupplierId.Value).ToString(CultureInfo.InvariantCulture), "Supplier deleted.", "Supplier account was marked deleted.")
        BindSuppliers()
        ClearForm()
        ShowMessage("Supplier deleted successfully.", False)
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub txtSupplierSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSupplierSearch.TextChanged
        BindSuppliers()
    End Sub

    Private Sub BindSuppliers()
        Dim items As List(Of CustomerRecord) = _service.GetSuppliers(_currentUserService.GetCurrentUser())
        Dim searchText As String = If(txtSupplierSearch.Text, String.Empty).Trim()
        If searchText.Length > 0 Then
            ' This is a case-insensitive substring match on name or mobile number, so "ali"
            ' matches a supplier named "Khalid".
            items = items.FindAll(Function(item) item IsNot Nothing AndAlso (item.Name.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0 OrElse item.MobileNo.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0))
        End If

        gvSuppliers.DataSource = items
        gvSuppliers.DataBind()
    End Sub

    Private Sub ClearForm()
        ' Resetting the id to "0" makes the next save create a supplier instead of updating the
        ' last one edited.
        hfSupplierId.Value = "0"
        txtName.Text = String.Empty
        txtUrduName.Text = String.Empty
        txtCnic.Text = String.Empty
        txtPhone.Text = String.Empty
        txtMobile.Text = String.Empty
        txtEmailAddress.Text = String.Empty
        txtAddress.Text = String.Empty
        ddlSupplierCategory.SelectedIndex = 0
        txtOpeningBalance.Text = "0.00"
        rblBalanceSide.SelectedValue = "Dr"
        chkInactive.Checked = False
        ' This clears the grid highlight so it no longer points at a supplier the form has
        ' dropped.
        gvSuppliers.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' An empty message gets only the base class, which drops any earlier success or error
        ' styling.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Function ParseInteger(value As String) As Integer
        Dim parsed As Integer
        ' On failure TryParse leaves parsed at 0, so "" or "abc" becomes 0, the value the page
        ' treats as new or as no category.
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    Private Function ParseDecimal(value As String) As Decimal
        Dim parsed As Decimal
        ' With NumberStyles.Any and invariant culture, "1,250.50" parses to 1250.50, while any
        ' unparsable text gives 0.
        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsed)
        Return parsed
    End Function

    Private Sub BindCategories()
        ddlSupplierCategory.Items.Clear()
        ' The blank first item has an empty value, so a save with no category chosen stores
        ' MasterCategoryId 0 through ParseInteger.
        ddlSupplierCategory.Items.Add(New ListItem(String.Empty, String.Empty))
        For Each item As LookupItemRecord In _service.GetSupplierCategories(_currentUserService.GetCurrentUser())
            ddlSupplierCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub SetDropDownValue(control As DropDownList, value As Integer)
        Dim item As ListItem = control.Items.FindByValue(value.ToString(CultureInfo.InvariantCulture))
        If item Is Nothing Then
            Return
        End If

        ' The old selection is cleared first because a DropDownList throws at render time if more
        ' than one item is selected.
        control.ClearSelection()
        item.Selected = True
    End Sub
End Class
