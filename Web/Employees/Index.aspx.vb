' Code-behind for an employee maintenance page. It lists employees in a grid with a text filter,
' loads the clicked row into an edit form, and saves or deletes through EmployeeService. Each
' successful change is recorded through AuditTrailService. The hidden field hfEmployeeId carries
' the record being edited across postbacks, and "0" means a new record, so ClearForm decides
' whether the next save creates or updates. Every service call passes the user from
' CurrentUserService.
Imports System.Globalization
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Employees_Index
    Inherits AuthenticatedPage
    Implements IRequiresSessionState

    Private ReadOnly _service As New EmployeeService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _auditService As New AuditTrailService()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Employees"

        ' Binding only on the first request keeps the user's edits on postback. Categories are
        ' bound before ClearForm because ClearForm selects index 0, the blank item that
        ' BindEmployeeCategories adds.
        If Not IsPostBack Then
            BindEmployeeCategories()
            BindEmployees()
            ClearForm()
        End If
    End Sub

    Protected Sub gvEmployees_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvEmployees.SelectedIndexChanged
        ' The grid's data key for the clicked row is taken as the account id to load.
        Dim accountId As Integer = Convert.ToInt32(gvEmployees.SelectedDataKey.Value)
        Dim record = _service.GetEmployee(_currentUserService.GetCurrentUser(), accountId)

        If record Is Nothing Then
            ShowMessage("Employee record was not found.", True)
            Return
        End If

        hfEmployeeId.Value = record.AccountId.ToString(CultureInfo.InvariantCulture)
        txtName.Text = record.Name
        txtContactPerson.Text = record.ContactPerson
        txtContactNo.Text = record.ContactNo
        txtCnic.Text = record.CnicNo
        txtPhone.Text = record.PhoneNo
        txtMobile.Text = record.MobileNo
        txtEmailAddress.Text = record.EmailAddress
        ' If the stored category id is not in the list, the dropdown keeps its current selection.
        SetDropDownValue(ddlEmployeeCategory, record.MasterCategoryId)
        txtAddress.Text = record.Address
        ' Invariant "0.00" formatting pairs with the invariant parsing in ParseDecimal, so 1500
        ' shows as "1500.00" and reads back as 1500.
        txtOpeningBalance.Text = record.OpeningBalance.ToString("0.00", CultureInfo.InvariantCulture)
        ' BalanceSide must equal one of the list's item values, such as "Dr", or the list control
        ' rejects it.
        rblBalanceSide.SelectedValue = record.BalanceSide
        txtBasicSalary.Text = record.BasicSalary.ToString("0.00", CultureInfo.InvariantCulture)
        txtFuelAllowance.Text = record.FuelAllowance.ToString("0.00", CultureInfo.InvariantCulture)
        txtMobileAllowance.Text = record.MobileAllowance.ToString("0.00", CultureInfo.InvariantCulture)
        chkInactive.Checked = record.IsInactive
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvEmployees_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvEmployees.RowDataBound
        ' Header, footer and pager rows are skipped.
        If e.Row.RowType <> DataControlRowType.DataRow Then Return

        Dim selectButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        ' Rows without the select button stay non-clickable.
        If selectButton Is Nothing Then Return

        ' Trim drops the leading space when the row had no class before.
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' A click anywhere on the row fires the select button's client click. That posts back and
        ' raises SelectedIndexChanged. ClientID is used because the rendered id includes the
        ' naming containers.
        e.Row.Attributes("onclick") = "document.getElementById('" & selectButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit employee"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Stops when any validator on the page failed.
        If Not Page.IsValid Then Return

        ' An unparseable or missing hidden id becomes 0, which is treated as a new employee.
        Dim record As New EmployeeRecord With {
            .AccountId = ParseInteger(hfEmployeeId.Value),
            .Name = txtName.Text,
            .ContactPerson = txtContactPerson.Text,
            .ContactNo = txtContactNo.Text,
            .CnicNo = txtCnic.Text,
            .PhoneNo = txtPhone.Text,
            .MobileNo = txtMobile.Text,
            .EmailAddress = txtEmailAddress.Text,
            .MasterCategoryId = ParseInteger(ddlEmployeeCategory.SelectedValue),
            .Address = txtAddress.Text,
            .OpeningBalance = ParseDecimal(txtOpeningBalance.Text),
            .BalanceSide = rblBalanceSide.SelectedValue,
            .BasicSalary = ParseDecimal(txtBasicSalary.Text),
            .FuelAllowance = ParseDecimal(txtFuelAllowance.Text),
            .MobileAllowance = ParseDecimal(txtMobileAllowance.Text),
            .IsInactive = chkInactive.Checked
        }
        ' isCreate is fixed before Save, so the audit action reflects this request whatever
        ' record.AccountId holds afterward.
        Dim isCreate As Boolean = record.AccountId <= 0

        Dim errorMessage As String = Nothing
        ' On failure the service's message is shown, nothing is audited, and the form keeps its
        ' entries.
        If Not _service.Save(_currentUserService.GetCurrentUser(), record, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        _auditService.Log(_currentUserService.GetCurrentUser(), If(isCreate, "Create", "Update"), "Employees", "Employee", record.AccountId.ToString(CultureInfo.InvariantCulture), If(isCreate, "Employee created.", "Employee updated."), "Employee '" & record.Name & "' was " & If(isCreate, "created", "updated") & ".")

        BindEmployees()
        ClearForm()
        ShowMessage("Employee saved successfully.", False)
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim errorMessage As String = Nothing
        ' With no row selected, the id sent is 0, and the outcome rests on the service's result.
        If Not _service.Delete(_currentUserService.GetCurrentUser(), ParseInteger(hfEmployeeId.Value), errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' The audit reads the id again from the hidden field, which holds it until ClearForm below
        ' resets it to "0".
        _auditService.Log(_currentUserService.GetCurrentUser(), "Delete", "Employees", "Employee", ParseInteger(hfEmployeeId.Value).ToString(CultureInfo.InvariantCulture), "Employee deleted.", "Employee account was marked deleted.")
        BindEmployees()
        ClearForm()
        ShowMessage("Employee deleted successfully.", False)
    End Sub

    ''' <summary>
    ''' Handles both the New and Clear buttons.
    ''' </summary>
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub txtEmployeeSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtEmployeeSearch.TextChanged
        BindEmployees()
    End Sub

    Private Sub BindEmployees()
        Dim records = _service.GetEmployees(_currentUserService.GetCurrentUser())
        ' A null search text is treated as empty, which shows all employees.
        Dim search As String = If(txtEmployeeSearch.Text, String.Empty).Trim()
        If search.Length > 0 Then
            ' Case-insensitive substring match on name, mobile number or contact person. For
            ' example, "0300" matches mobile "0300-1234567".
            records = records.FindAll(Function(item) item IsNot Nothing AndAlso (item.Name.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0 OrElse item.MobileNo.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0 OrElse item.ContactPerson.IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0))
        End If
        gvEmployees.DataSource = records
        gvEmployees.DataBind()
    End Sub

    Private Sub BindEmployeeCategories()
        ddlEmployeeCategory.Items.Clear()
        ' A blank first item lets the form show no category. Its empty value parses to 0 on save.
        ddlEmployeeCategory.Items.Add(New ListItem(String.Empty, String.Empty))
        For Each item In _service.GetEmployeeCategories(_currentUserService.GetCurrentUser())
            ddlEmployeeCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub ClearForm()
        ' "0" marks the form as a new record for btnSave_Click.
        hfEmployeeId.Value = "0"
        txtName.Text = String.Empty
        txtContactPerson.Text = String.Empty
        txtContactNo.Text = String.Empty
        txtCnic.Text = String.Empty
        txtPhone.Text = String.Empty
        txtMobile.Text = String.Empty
        txtEmailAddress.Text = String.Empty
        ddlEmployeeCategory.SelectedIndex = 0
        txtAddress.Text = String.Empty
        txtOpeningBalance.Text = "0.00"
        rblBalanceSide.SelectedValue = "Dr"
        txtBasicSalary.Text = "0.00"
        txtFuelAllowance.Text = "0.00"
        txtMobileAllowance.Text = "0.00"
        chkInactive.Checked = False
        ' Clears the grid's row highlight so no row appears selected.
        gvEmployees.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblMessage.Text = message
        ' An empty message keeps only the base class, so no success or error styling shows.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Function ParseInteger(ByVal value As String) As Integer
        Dim parsedValue As Integer
        ' A failed parse leaves the default 0, so "" and "abc" both give 0.
        Integer.TryParse(value, parsedValue)
        Return parsedValue
    End Function

    Private Function ParseDecimal(ByVal value As String) As Decimal
        Dim parsedValue As Decimal
        ' NumberStyles.Any accepts thousands separators, currency symbols and parentheses, so
        ' "1,250.50" gives 1250.50. A failed parse gives 0.
        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue)
        Return parsedValue
    End Function

    Private Sub SetDropDownValue(ByVal control As DropDownList, ByVal value As Integer)
        Dim item = control.Items.FindByValue(value.ToString(CultureInfo.InvariantCulture))
        ' An unknown value leaves the existing selection untouched instead of clearing it.
        If item Is Nothing Then Return
        control.ClearSelection()
        item.Selected = True
    End Sub
End Class
