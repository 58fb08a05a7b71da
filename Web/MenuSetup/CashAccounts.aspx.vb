' Maintains cash accounts with a grid on one side and an edit form on the other. The grid lists
' the current user's accounts from CashAccountService, optionally filtered by the search box.
' Selecting a row loads that account into the form, and its id is kept in hfCashAccountId across
' postbacks, where "0" means a new record. Save and Delete pass the form's data, with the user
' from CurrentUserService, to the service. On success they rebind the grid and reset the form; on
' failure they show the service's message and leave the form untouched.
Imports System
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI.WebControls

Public Class MenuSetup_CashAccounts
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents btnNew As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtCashAccountSearch As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents gvCashAccounts As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents ValidationSummary1 As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents hfCashAccountId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents txtName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtPhone As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtMobile As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtAddress As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtOpeningBalance As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rblBalanceSide As Global.System.Web.UI.WebControls.RadioButtonList
    Protected WithEvents chkInactive As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkCashCounterAccount As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Both services are created per page instance, and every handler asks for the current user
    ''' again instead of caching it.
    ''' </summary>
    Private ReadOnly _cashAccountService As New CashAccountService()
    Private ReadOnly _currentUserService As New CurrentUserService()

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
    ''' The grid and form are filled only on the first request. On postbacks their state comes from
    ''' view state, and only the handlers that change data or the filter rebind the grid.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Cash Accounts"

        If Not IsPostBack Then
            BindCashAccounts()
            ClearForm()
        End If
    End Sub

    ''' <summary>
    ''' The id comes from the selected row's data key. If the service returns Nothing for this user
    ''' and id, the form keeps whatever it showed before.
    ''' </summary>
    Protected Sub gvCashAccounts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvCashAccounts.SelectedIndexChanged
        Dim cashAccountId = Convert.ToInt32(gvCashAccounts.SelectedDataKey.Value)
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim cashAccount = _cashAccountService.GetCashAccount(currentUser, cashAccountId)

        If cashAccount Is Nothing Then
            ShowMessage("Cash account was not found.", True)
            Return
        End If

        hfCashAccountId.Value = cashAccount.AccountId.ToString(CultureInfo.InvariantCulture)
        txtName.Text = cashAccount.Name
        txtPhone.Text = cashAccount.PhoneNo
        txtMobile.Text = cashAccount.MobileNo
        txtAddress.Text = cashAccount.Address
        ' Formats with two decimals in invariant culture (1234.5 becomes "1234.50"), which is the
        ' same culture ParseDecimal reads back on save.
        txtOpeningBalance.Text = cashAccount.OpeningBalance.ToString("0.00", CultureInfo.InvariantCulture)
        ' Setting SelectedValue to a value that is not one of the list's item values throws, so
        ' BalanceSide must be one of those values.
        rblBalanceSide.SelectedValue = cashAccount.BalanceSide
        chkInactive.Checked = cashAccount.IsInactive
        chkCashCounterAccount.Checked = cashAccount.IsCashCounterAccount

        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Page.IsValid reflects validators such as rfvName. Save reports a rejection by returning
    ''' False and setting validationMessage through its ByRef argument.
    ''' </summary>
    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If Not Page.IsValid Then
            Return
        End If

        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim record = BuildRecordFromForm()
        Dim validationMessage As String = Nothing
        If Not _cashAccountService.Save(currentUser, record, validationMessage) Then
            ShowMessage(validationMessage, True)
            Return
        End If

        BindCashAccounts()
        ClearForm()
        ShowMessage("Cash account saved successfully.", False)
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim currentUser = _currentUserService.GetCurrentUser()

        ' After ClearForm the hidden field holds "0", so deleting with no row selected sends id 0,
        ' and the service decides the outcome.
        Dim cashAccountId = ParseInteger(hfCashAccountId.Value)
        Dim validationMessage As String = Nothing
        If Not _cashAccountService.Delete(currentUser, cashAccountId, validationMessage) Then
            ShowMessage(validationMessage, True)
            Return
        End If

        BindCashAccounts()
        ClearForm()
        ShowMessage("Cash account deleted successfully.", False)
    End Sub

    ''' <summary>
    ''' Handles both the New and the Clear button, because starting a new record and clearing the
    ''' form reset the same state.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub txtCashAccountSearch_TextChanged(sender As Object, e As EventArgs) Handles txtCashAccountSearch.TextChanged
        BindCashAccounts()
    End Sub

    ''' <summary>
    ''' A search of " cash " is trimmed to "cash" and matches, ignoring case, any account whose Name
    ''' or MobileNo contains it, such as "Petty Cash". A blank or Nothing search leaves the full
    ''' list.
    ''' </summary>
    Private Sub BindCashAccounts()
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim accounts = _cashAccountService.GetCashAccounts(currentUser)
        Dim searchText = If(txtCashAccountSearch.Text, String.Empty).Trim()

        If searchText.Length > 0 Then
            accounts = accounts.FindAll(Function(item) item IsNot Nothing AndAlso
                                                     (item.Name.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                                                      item.MobileNo.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0))
        End If

        gvCashAccounts.DataSource = accounts
        gvCashAccounts.DataBind()
    End Sub

    ''' <summary>
    ''' Makes the whole data row clickable by having client script click the row's btnRowSelect
    ''' link, whose postback selects the row. Header and footer rows are skipped, and rows without
    ''' that button are left unchanged.
    ''' </summary>
    Protected Sub gvCashAccounts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvCashAccounts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim rowButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If rowButton Is Nothing Then
            Return
        End If

        ' Trim removes the leading space when the row had no class, so "" becomes
        ' "clickable-grid-row".
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        e.Row.Attributes("onclick") = "document.getElementById('" & rowButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit cash account"
        e.Row.Style("cursor") = "pointer"
    End Sub

    ''' <summary>
    ''' The form maps onto CustomerRecord. An id of 0 stands for a new account, and an opening
    ''' balance that cannot be parsed becomes 0.
    ''' </summary>
    Private Function BuildRecordFromForm() As CustomerRecord
        Return New CustomerRecord With {
            .AccountId = ParseInteger(hfCashAccountId.Value),
            .Name = txtName.Text,
            .PhoneNo = txtPhone.Text,
            .MobileNo = txtMobile.Text,
            .Address = txtAddress.Text,
            .OpeningBalance = ParseDecimal(txtOpeningBalance.Text),
            .BalanceSide = rblBalanceSide.SelectedValue,
            .IsInactive = chkInactive.Checked,
            .IsCashCounterAccount = chkCashCounterAccount.Checked
        }
    End Function

    ''' <summary>
    ''' Restores the new-record state. "Dr" must be one of the list's item values, and an index of
    ''' -1 removes the grid's selection highlight.
    ''' </summary>
    Private Sub ClearForm()
        hfCashAccountId.Value = "0"
        txtName.Text = String.Empty
        txtPhone.Text = String.Empty
        txtMobile.Text = String.Empty
        txtAddress.Text = String.Empty
        txtOpeningBalance.Text = "0.00"
        rblBalanceSide.SelectedValue = "Dr"
        chkInactive.Checked = False
        chkCashCounterAccount.Checked = False
        gvCashAccounts.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' A blank message gives just "status-message"; otherwise "status-error" or
        ' "status-success" is appended according to isError.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message),
                                 "status-message",
                                 If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' TryParse leaves result at 0 on failure, so both "" and "abc" give 0. Parsing uses the
    ''' current culture.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim result As Integer
        Integer.TryParse(value, result)
        Return result
    End Function

    Private Function ParseDecimal(value As String) As Decimal
        Dim result As Decimal
        ' NumberStyles.Any accepts group separators, signs and parentheses, so "1,250.75" gives
        ' 1250.75 and "(5)" gives -5. Any failure leaves 0.
        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, result)
        Return result
    End Function

End Class
