' Code-behind for a page that maintains account categories. A grid lists the categories, filtered
' by a name search, and clicking a row loads that record into an edit form. Save and Delete send
' the form back through AccountCategoryService and write an audit entry when the call succeeds.
' The hidden field hfCategoryId carries the record being edited across postbacks, and "0" means a
' new record. After a successful save or delete, the grid is rebound and the form is cleared so
' the two match again.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Setup_AccountCategories
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents btnNew As Global.System.Web.UI.WebControls.Button
    Protected WithEvents txtCategorySearch As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents gvCategories As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents ValidationSummary1 As Global.System.Web.UI.WebControls.ValidationSummary
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents hfCategoryId As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents txtCategoryName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents rfvCategoryName As Global.System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents chkCustomer As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSupplier As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkEmployee As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkSalesPerson As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents chkInactive As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnClear As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btnDelete As Global.System.Web.UI.WebControls.Button

    ''' <summary>
    ''' Each field is built once per page instance, and ASP.NET creates a new page object for every
    ''' request, so these services never outlive one request.
    ''' </summary>
    Private ReadOnly _service As New AccountCategoryService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _auditService As New AuditTrailService()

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
    ''' Only the view key is listed here, and the Save and Delete handlers below check no key of
    ''' their own; they pass the current user to the service instead.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"ACCOUNT_CATEGORY_SETUP_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Account Categories"

        ' Binding and clearing run only on the first request, because postbacks restore the grid
        ' and form from view state and rebinding here would drop the selection before the event
        ' handlers run.
        If Not IsPostBack Then
            BindGrid()
            ClearForm()
        End If
    End Sub

    Protected Sub gvCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gvCategories.SelectedIndexChanged
        ' The id comes from the grid's data key, and the service then reloads the record, so the
        ' form shows stored values rather than the grid's cells.
        Dim categoryId = Convert.ToInt32(gvCategories.SelectedDataKey.Value, CultureInfo.InvariantCulture)
        Dim category = _service.GetCategory(_currentUserService.GetCurrentUser(), categoryId)

        ' When the lookup returns Nothing, the form keeps whatever it showed before.
        If category Is Nothing Then
            ShowMessage("Category record was not found.", True)
            Return
        End If

        ' Storing a positive id here makes the next Save an update instead of a create.
        hfCategoryId.Value = category.CategoryId.ToString(CultureInfo.InvariantCulture)
        txtCategoryName.Text = category.CategoryName
        chkCustomer.Checked = category.AppliesToCustomer
        chkSupplier.Checked = category.AppliesToSupplier
        chkEmployee.Checked = category.AppliesToEmployee
        chkSalesPerson.Checked = category.IsSalesPerson
        chkInactive.Checked = category.IsInactive
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub gvCategories_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles gvCategories.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        ' A row without the btnRowSelect link keeps the default grid styling and behaviour.
        Dim selectButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If selectButton Is Nothing Then
            Return
        End If

        ' Trim drops the leading space when CssClass was empty, so "" becomes "clickable-grid-row"
        ' rather than " clickable-grid-row".
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' Clicking anywhere on the row clicks the link button in the browser, which posts back and
        ' raises SelectedIndexChanged. ClientID is needed because the rendered id differs from the
        ' server id.
        e.Row.Attributes("onclick") = "document.getElementById('" & selectButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit category"
        e.Row.Style("cursor") = "pointer"
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Stops here when a validator such as rfvCategoryName has failed.
        If Not Page.IsValid Then
            Return
        End If

        ' ParseInteger turns the hidden value "0", or any unparsable text, into 0, which marks the
        ' record as new.
        Dim category = New AccountCategoryRecord With {
            .CategoryId = ParseInteger(hfCategoryId.Value),
            .CategoryName = txtCategoryName.Text,
            .AppliesToCustomer = chkCustomer.Checked,
            .AppliesToSupplier = chkSupplier.Checked,
            .AppliesToEmployee = chkEmployee.Checked,
            .IsSalesPerson = chkSalesPerson.Checked,
            .IsInactive = chkInactive.Checked
        }

        ' isNew is read before Save is called, so the Create/Update choice reflects the id that
        ' the form submitted.
        Dim isNew = category.CategoryId <= 0
        Dim errorMessage As String = Nothing
        Dim actor = _currentUserService.GetCurrentUser()
        ' When Save fails, the service's errorMessage is shown as an error and the form keeps the
        ' user's input for correction.
        If _service.Save(actor, category, errorMessage) Then
            _auditService.Log(
                actor,
                If(isNew, "Create", "Update"),
                "Setup",
                "Account Categories",
                category.CategoryId.ToString(CultureInfo.InvariantCulture),
                If(isNew, "Account category created.", "Account category updated."),
                "Account category '" & category.CategoryName & "' was " & If(isNew, "created", "updated") & ".")
            BindGrid()
            ClearForm()
            ShowMessage("Account category saved successfully.", False)
            Return
        End If

        ShowMessage(errorMessage, True)
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        ' The id comes only from the hidden field, so Delete acts on the record last loaded by
        ' clicking a row.
        Dim categoryId = ParseInteger(hfCategoryId.Value)
        Dim errorMessage As String = Nothing
        Dim actor = _currentUserService.GetCurrentUser()
        If _service.Delete(actor, categoryId, errorMessage) Then
            _auditService.Log(
                actor,
                "Delete",
                "Setup",
                "Account Categories",
                categoryId.ToString(CultureInfo.InvariantCulture),
                "Account category deleted.",
                "Account category was marked deleted.")
            BindGrid()
            ClearForm()
            ShowMessage("Account category deleted successfully.", False)
            Return
        End If

        ShowMessage(errorMessage, True)
    End Sub

    ''' <summary>
    ''' The New and Clear buttons share this handler.
    ''' </summary>
    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub txtCategorySearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCategorySearch.TextChanged
        ' Rebinding reapplies the search filter, but the grid's SelectedIndex is left as it is.
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' Every category is fetched first, and the search filter is applied in memory afterwards.
        Dim categories = _service.GetCategories(_currentUserService.GetCurrentUser(), True, Nothing)
        Dim searchText = If(txtCategorySearch.Text, String.Empty).Trim()
        If searchText.Length > 0 Then
            ' Nothing items are skipped, and names match by case-insensitive substring, so "sup"
            ' matches "Suppliers".
            categories = categories.FindAll(Function(item) item IsNot Nothing AndAlso item.CategoryName.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0)
        End If

        gvCategories.DataSource = categories
        gvCategories.DataBind()
    End Sub

    Private Sub ClearForm()
        ' "0" is the new-record marker that ParseInteger reads back in Save and Delete.
        hfCategoryId.Value = "0"
        txtCategoryName.Text = String.Empty
        chkCustomer.Checked = False
        chkSupplier.Checked = False
        chkEmployee.Checked = False
        chkSalesPerson.Checked = False
        chkInactive.Checked = False
        ' -1 removes the grid's selected-row highlight.
        gvCategories.SelectedIndex = -1
    End Sub

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblMessage.Text = message
        ' An empty or whitespace message gets only the base class, so no error or success style
        ' shows.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' TryParse leaves result at 0 when it fails, so Nothing, "" or "abc" all give 0.
    ''' </summary>
    Private Shared Function ParseInteger(ByVal value As String) As Integer
        Dim result As Integer
        Integer.TryParse(value, result)
        Return result
    End Function
End Class
