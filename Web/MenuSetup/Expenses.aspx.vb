' Expenses setup page where the current user lists, selects, edits, saves and deletes expense
' records, each tied to a category picked from a dropdown. On first load it fills the categories,
' then the grid, then resets the form. Between postbacks the hidden field hfExpenseId holds the id
' being edited, with 0 for a new record. Save and delete pass the current user to the service. On
' failure they show the text returned through the message argument; on success they rebind the
' grid and clear the form.
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Partial Class MenuSetup_Expenses
    Inherits MasterDataHostPageBase

    Private ReadOnly _service As New ExpenseService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Expenses"

        ' Categories must be bound before ClearForm, which selects index 0 of the dropdown.
        If Not IsPostBack Then
            BindExpenseCategories()
            BindExpenses()
            ClearForm()
        End If
    End Sub

    Protected Sub gvExpenses_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvExpenses.SelectedIndexChanged
        Dim expenseId As Integer = Convert.ToInt32(gvExpenses.SelectedDataKey.Value, CultureInfo.InvariantCulture)
        Dim expense As ExpenseRecord = _service.GetExpense(_currentUserService.GetCurrentUser(), expenseId)

        If expense Is Nothing Then
            ShowMessage("Expense record was not found.", True)
            Exit Sub
        End If

        hfExpenseId.Value = expense.Id.ToString(CultureInfo.InvariantCulture)
        txtName.Text = expense.Name

        ' Assigns the category only when a matching item exists, so SelectedValue is never set to
        ' a value absent from the list; otherwise the earlier selection stays.
        If ddlExpenseCategory.Items.FindByValue(expense.ExpenseCategoryId.ToString(CultureInfo.InvariantCulture)) IsNot Nothing Then
            ddlExpenseCategory.SelectedValue = expense.ExpenseCategoryId.ToString(CultureInfo.InvariantCulture)
        End If

        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If Not Page.IsValid Then Exit Sub

        Dim message As String = Nothing
        ' A blank or unparsable hidden id gives 0, and the placeholder category also yields 0; the
        ' service decides what those mean.
        Dim expense As New ExpenseRecord With {
            .Id = ParseInteger(hfExpenseId.Value),
            .Name = txtName.Text,
            .ExpenseCategoryId = ParseInteger(ddlExpenseCategory.SelectedValue)
        }

        If Not _service.Save(_currentUserService.GetCurrentUser(), expense, message) Then
            ShowMessage(message, True)
            Exit Sub
        End If

        BindExpenses()
        ClearForm()
        ShowMessage("Expense saved successfully.", False)
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim message As String = Nothing

        ' With no row selected, the hidden field holds "0", so the service receives id 0.
        If Not _service.Delete(_currentUserService.GetCurrentUser(), ParseInteger(hfExpenseId.Value), message) Then
            ShowMessage(message, True)
            Exit Sub
        End If

        BindExpenses()
        ClearForm()
        ShowMessage("Expense deleted successfully.", False)
    End Sub

    ''' <summary>
    ''' Both the Clear and New buttons reset the form to a new, unsaved record.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click, btnNew.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Private Sub BindExpenses()
        gvExpenses.DataSource = _service.GetExpenses(_currentUserService.GetCurrentUser())
        gvExpenses.DataBind()
    End Sub

    Protected Sub gvExpenses_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvExpenses.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        Dim selectButton As LinkButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)

        If selectButton Is Nothing Then
            Return
        End If

        ' Trim drops the leading space when the row had no class, so "" becomes
        ' "clickable-grid-row".
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' A click anywhere on the row clicks the row's select LinkButton, which posts back and
        ' raises SelectedIndexChanged.
        e.Row.Attributes("onclick") = "document.getElementById('" & selectButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit expense"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Private Sub BindExpenseCategories()
        ddlExpenseCategory.Items.Clear()
        ' The placeholder must stay first with value "0", because ClearForm picks index 0.
        ddlExpenseCategory.Items.Add(New ListItem("Select expense category", "0"))

        For Each item As LookupItemRecord In _service.GetExpenseCategories(_currentUserService.GetCurrentUser())
            ddlExpenseCategory.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub ClearForm()
        hfExpenseId.Value = "0"
        txtName.Text = String.Empty
        ddlExpenseCategory.SelectedIndex = 0
        gvExpenses.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' An empty or whitespace message gets only the base class, with neither the error nor the
        ' success style.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message",
                                 If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    Private Function ParseInteger(value As String) As Integer
        Dim result As Integer

        ' The TryParse result is ignored: on failure result stays 0, so "abc" or "" returns 0.
        Integer.TryParse(value, result)

        Return result
    End Function
End Class
