' An ASP.NET page for listing, filtering, editing, creating and deleting investor records,
' requiring the SECURITY_MANAGE permission key. Every service call passes the user returned by
' CurrentUserService. Selecting a grid row loads that record into the form, and the hidden field
' hfInvestorId carries its id across postbacks, which ClearForm resets to "0". Save and Delete
' rebind the grid and reset the form only when the service returns True; otherwise they show the
' service's error text and keep the form as it is.
Imports System.Web.UI.WebControls

Public Class MenuSetup_Investors
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private ReadOnly _service As New InvestorService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Investors"

        ' Binding only on the first request keeps postbacks from refilling the grid and form,
        ' which would overwrite the user's edits before the button handlers read them.
        If Not Page.IsPostBack Then
            BindInvestors()
            ClearForm()
        End If
    End Sub

    Protected Sub gvInvestors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gvInvestors.SelectedIndexChanged
        ' The selected row's data key is read as the investor id; Convert.ToInt32 throws if it is
        ' not numeric.
        Dim investorId As Integer = Convert.ToInt32(gvInvestors.SelectedDataKey.Value)
        Dim record As InvestorRecord = _service.GetInvestor(_currentUserService.GetCurrentUser(), investorId)

        If record Is Nothing Then
            ShowMessage("Investor was not found.", True)
            Return
        End If

        ' The id is written with the invariant culture so that ParseInteger later reads back the
        ' same number.
        hfInvestorId.Value = record.AccountId.ToString(System.Globalization.CultureInfo.InvariantCulture)
        txtName.Text = record.Name
        txtPhone.Text = record.PhoneNo
        txtMobile.Text = record.MobileNo
        txtAddress.Text = record.Address
        ' Two decimals with the invariant culture match ParseDecimal's invariant parsing; for
        ' example, 1500.5 shows as "1500.50".
        txtInvestmentAmount.Text = record.InvestmentAmount.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture)
        ' The stored balance side must match one of the radio list's item values.
        rblBalanceSide.SelectedValue = record.BalanceSide
        chkInactive.Checked = record.IsInactive
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Failed validators leave the form as entered, without calling the service.
        If Not Page.IsValid Then
            Return
        End If

        Dim errorMessage As String = Nothing
        ' Save reports failure through its Boolean result and fills errorMessage by reference.
        If Not _service.Save(_currentUserService.GetCurrentUser(), BuildRecordFromForm(), errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        BindInvestors()
        ClearForm()
        ShowMessage("Investor saved successfully.", False)
    End Sub

    Protected Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim errorMessage As String = Nothing
        ' With no row selected, hfInvestorId holds "0", so Delete receives 0.
        If Not _service.Delete(_currentUserService.GetCurrentUser(), ParseInteger(hfInvestorId.Value), errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        BindInvestors()
        ClearForm()
        ShowMessage("Investor deleted successfully.", False)
    End Sub

    ''' <summary>
    ''' New and Clear share this handler, so both simply reset the form.
    ''' </summary>
    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnNew.Click, btnClear.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub txtInvestorSearch_TextChanged(sender As Object, e As EventArgs) Handles txtInvestorSearch.TextChanged
        BindInvestors()
    End Sub

    Private Sub BindInvestors()
        Dim records = _service.GetInvestors(_currentUserService.GetCurrentUser())
        ' A null Text is treated as empty, and trimming means a search of only spaces lists every
        ' investor.
        Dim searchText = (If(txtInvestorSearch.Text, String.Empty)).Trim()
        If searchText.Length > 0 Then
            ' Case-insensitive substring match on name or mobile number; for example, "ali"
            ' matches "Khalid".
            records = records.FindAll(Function(item) item.Name.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0 OrElse item.MobileNo.IndexOf(searchText, StringComparison.OrdinalIgnoreCase) >= 0)
        End If

        gvInvestors.DataSource = records
        gvInvestors.DataBind()
    End Sub

    Protected Sub gvInvestors_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvInvestors.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then
            Return
        End If

        ' Rows without the select link button are left unchanged.
        Dim selectButton = TryCast(e.Row.FindControl("btnRowSelect"), LinkButton)
        If selectButton Is Nothing Then
            Return
        End If

        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' A click anywhere on the row is forwarded to the row's select button, so the whole row
        ' acts as the select link.
        e.Row.Attributes("onclick") = "document.getElementById('" & selectButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Edit investor"
        e.Row.Style("cursor") = "pointer"
    End Sub

    ''' <summary>
    ''' An id or amount that cannot be parsed becomes 0 through the parse helpers.
    ''' </summary>
    Private Function BuildRecordFromForm() As InvestorRecord
        Return New InvestorRecord With {
            .AccountId = ParseInteger(hfInvestorId.Value),
            .Name = txtName.Text,
            .PhoneNo = txtPhone.Text,
            .MobileNo = txtMobile.Text,
            .Address = txtAddress.Text,
            .InvestmentAmount = ParseDecimal(txtInvestmentAmount.Text),
            .BalanceSide = rblBalanceSide.SelectedValue,
            .IsInactive = chkInactive.Checked
        }
    End Function

    Private Sub ClearForm()
        hfInvestorId.Value = "0"
        txtName.Text = String.Empty
        txtPhone.Text = String.Empty
        txtMobile.Text = String.Empty
        txtAddress.Text = String.Empty
        txtInvestmentAmount.Text = "0.00"
        rblBalanceSide.SelectedValue = "Dr"
        chkInactive.Checked = False
        ' A value of -1 clears the grid selection, so no row stays selected after a reset.
        gvInvestors.SelectedIndex = -1
    End Sub

    Private Function ParseInteger(value As String) As Integer
        Dim parsedValue As Integer = 0
        ' The TryParse result is ignored, so a failed parse leaves 0; for example, "" or "abc"
        ' gives 0.
        Integer.TryParse(value, parsedValue)
        Return parsedValue
    End Function

    Private Function ParseDecimal(value As String) As Decimal
        Dim parsedValue As Decimal = 0D
        ' NumberStyles.Any accepts thousands separators and signs, so "1,250.75" gives 1250.75;
        ' unparsable text gives 0.
        Decimal.TryParse(value, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, parsedValue)
        Return parsedValue
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' An empty or whitespace message gets only the base class; otherwise the error or success
        ' class is added.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
