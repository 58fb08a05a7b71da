' Runs a customer maintenance page: a searchable grid of customers plus an edit form that creates,
' updates and deletes records through CustomerService. The first request loads the category list,
' binds the grid and resets the form; later postbacks keep control state and react to events
' instead. Selecting a grid row copies that record into the form and stores its id in
' hfCustomerId, which Save and Delete read back. Successful saves and deletes are written to the
' audit trail, then the grid is rebound and the form cleared.
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class Customers_Index
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' A fresh page instance is built per request, so these services are created again for every
    ''' postback.
    ''' </summary>
    Private ReadOnly _customerService As New CustomerService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _auditService As New AuditTrailService()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Customers"

        If IsPostBack Then
            Return
        End If

        ' Categories must be bound before ClearForm, because ClearForm selects index 0, which is
        ' the blank item added by BindCategories.
        BindCategories()
        BindCustomers()
        ClearForm()
    End Sub

    Protected Sub gvCustomers_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvCustomers.SelectedIndexChanged
        ' The row's data key is the customer id; storing it in hfCustomerId below is what makes a
        ' later Save an update and lets Delete target this record.
        Dim customerId As Integer = Convert.ToInt32(gvCustomers.SelectedDataKey.Value)
        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        Dim customer As CustomerRecord = _customerService.GetCustomer(user, customerId)

        If customer Is Nothing Then
            ShowMessage("Customer record was not found.", True)
            Return
        End If

        hfCustomerId.Value = customer.AccountId.ToString(CultureInfo.InvariantCulture)
        txtName.Text = customer.Name
        txtUrduName.Text = customer.UrduName
        txtCnic.Text = customer.CnicNo
        txtPhone.Text = customer.PhoneNo
        txtMobile.Text = customer.MobileNo
        txtEmailAddress.Text = customer.EmailAddress
        txtAddress.Text = customer.Address
        SetDropDownValue(ddlCustomerCategory, customer.MasterCategoryId)
        ' Formatted with the invariant culture so ParseDecimal reads it back unchanged, e.g. 1500
        ' becomes "1500.00" and parses to 1500.
        txtOpeningBalance.Text = customer.OpeningBalance.ToString("0.00", CultureInfo.InvariantCulture)
        rblBalanceSide.SelectedValue = customer.BalanceSide
        chkInactive.Checked = customer.IsInactive
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvCustomers_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvCustomers.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        ' Rows without the btnRowSelect button are left as plain rows.
        Dim editButton As LinkButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If editButton Is Nothing Then
            Return
        End If

        ' Trim drops the leading space when the row had no class yet, e.g. "" becomes
        ' "clickable-grid-row".
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' The script clicks the row's own select button, so a click anywhere on the row acts like
        ' that button.
        e.Row.Attributes("onclick") = "document.getElementById('" & editButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit customer"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        If Not Page.IsValid Then
            Return
        End If

        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        Dim customer As CustomerRecord = BuildCustomerFromForm()
        ' Decided before Save runs: hfCustomerId holds "0" after ClearForm, and ParseInteger turns
        ' a blank or bad value into 0, so both cases count as a new customer.
        Dim isNew As Boolean = customer.AccountId <= 0
        Dim errorMessage As String = Nothing

        If Not _customerService.Save(user, customer, errorMessage, False) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' The id is read from the record after Save returns, and the action and messages follow
        ' the isNew flag taken before the save.
        _auditService.Log(user,
                          If(isNew, "Create", "Update"),
                          "Customers",
                          "Customer",
                          customer.AccountId.ToString(CultureInfo.InvariantCulture),
                          If(isNew, "Customer created.", "Customer updated."),
                          "Customer '" & customer.Name & "' was " & If(isNew, "created", "updated") & ".")

        BindCustomers()
        ClearForm()
        ShowMessage("Customer saved successfully.", False)
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        Dim errorMessage As String = Nothing
        ' With no row selected this is 0 from ClearForm; CustomerService.Delete decides the
        ' outcome and its error text is shown on failure.
        Dim customerId As Integer = ParseInteger(hfCustomerId.Value)

        If Not _customerService.Delete(user, customerId, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        _auditService.Log(user, "Delete", "Customers", "Customer", customerId.ToString(CultureInfo.InvariantCulture), "Customer deleted.", "Customer account #" & customerId.ToString(CultureInfo.InvariantCulture) & " was marked deleted.")
        BindCustomers()
        ClearForm()
        ShowMessage("Customer deleted successfully.", False)
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub txtCustomerSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCustomerSearch.TextChanged
        BindCustomers()
    End Sub

    Private Sub BindCustomers()
        Dim user As UserIdentity = _currentUserService.GetCurrentUser()
        Dim items As List(Of CustomerRecord) = _customerService.GetCustomers(user)
        ' A Nothing Text is treated as empty, so no filter is applied.
        Dim searchText As String = If(txtCustomerSearch.Text, String.Empty).Trim()

        ' Filtering happens in memory after every customer has been loaded: a case-insensitive
        ' substring match on Name or MobileNo, so "ali" matches "Ali Khan". Null items and null
        ' fields never match.
        If searchText.Length > 0 Then
            items = items.FindAll(Function(item)
                                      Return item IsNot Nothing AndAlso
                                             ((item.Name IsNot Nothing AndAlso item.Name.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0) OrElse
                                              (item.MobileNo IsNot Nothing AndAlso item.MobileNo.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0))
                                  End Function)
        End If

        gvCustomers.DataSource = items
        gvCustomers.DataBind()
    End Sub

    Private Function BuildCustomerFromForm() As CustomerRecord
        Return New CustomerRecord() With {
            .AccountId = ParseInteger(hfCustomerId.Value),
            .Name = txtName.Text,
            .UrduName = txtUrduName.Text,
            .CnicNo = txtCnic.Text,
            .PhoneNo = txtPhone.Text,
            .MobileNo = txtMobile.Text,
            .EmailAddress = txtEmailAddress.Text,
            .Address = txtAddress.Text,
            .MasterCategoryId = ParseInteger(ddlCustomerCategory.SelectedValue),
            .OpeningBalance = ParseDecimal(txtOpeningBalance.Text),
            .BalanceSide = rblBalanceSide.SelectedValue,
            .IsInactive = chkInactive.Checked
        }
    End Function

    Private Sub ClearForm()
        ' "0" marks the form as holding a new customer for the next save.
        hfCustomerId.Value = "0"
        txtName.Text = String.Empty
        txtUrduName.Text = String.Empty
        txtCnic.Text = String.Empty
        txtPhone.Text = String.Empty
        txtMobile.Text = String.Empty
        txtEmailAddress.Text = String.Empty
        txtAddress.Text = String.Empty
        ddlCustomerCategory.SelectedIndex = 0
        txtOpeningBalance.Text = "0.00"
        rblBalanceSide.SelectedValue = "Dr"
        chkInactive.Checked = False
        gvCustomers.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblMessage.Text = message
        ' An empty or whitespace message keeps only the base class, so no success or error styling
        ' is shown.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Returns 0 when parsing fails, e.g. for "" or "abc", because TryParse leaves the result at
    ''' its default.
    ''' </summary>
    Private Function ParseInteger(ByVal value As String) As Integer
        Dim parsed As Integer
        Integer.TryParse(value, parsed)
        Return parsed
    End Function

    Private Function ParseDecimal(ByVal value As String) As Decimal
        Dim parsed As Decimal
        ' NumberStyles.Any with the invariant culture accepts group separators and signs, so
        ' "1,234.50" gives 1234.50. Unparseable text gives 0.
        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsed)
        Return parsed
    End Function

    Private Sub BindCategories()
        ddlCustomerCategory.Items.Clear()
        ' The blank first item is what an empty category parses to (0 through ParseInteger), and
        ' what ClearForm selects.
        ddlCustomerCategory.Items.Add(New ListItem(String.Empty, String.Empty))

        For Each item As LookupItemRecord In _customerService.GetCustomerCategories(_currentUserService.GetCurrentUser())
            ddlCustomerCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub SetDropDownValue(ByVal control As DropDownList, ByVal value As Integer)
        ' If the customer's category is not in the list, the method returns early and the current
        ' selection is left unchanged.
        Dim item As ListItem = control.Items.FindByValue(value.ToString(CultureInfo.InvariantCulture))
        If item Is Nothing Then
            Return
        End If

        ' Clearing first is needed because a DropDownList may have only one selected item.
        control.ClearSelection()
        item.Selected = True
    End Sub
End Class
