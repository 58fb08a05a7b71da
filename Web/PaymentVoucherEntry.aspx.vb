' Backs the payment voucher form: on the first request it fills the lookup lists, resets the form
' and, when the query string holds an Id, loads that voucher for editing. The voucher being edited
' is kept in the hidden field behind CurrentVoucherId, so the id survives postbacks. Each category
' drop-down decides which accounts its account list offers, and the bank panel appears only for
' the BankAccounts source category. A successful save or delete redirects, and a status value in
' the URL becomes the success banner. BindCategories must run before ClearForm and LoadVoucher,
' because both select values in those lists.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web

Partial Public Class PaymentVoucherEntryPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New PaymentVoucherService()
    Private ReadOnly _currentUserService As New CurrentUserService()

    Protected Overloads ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Overloads ReadOnly Property ApplicationInstance() As ASP._global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP._global_asax)
        End Get
    End Property

    ''' <summary>
    ''' A missing or non-numeric Id leaves TryParse's zero, so "?Id=abc" is treated as a new
    ''' voucher.
    ''' </summary>
    Private ReadOnly Property RequestedVoucherId() As Integer
        Get
            Dim resolvedVoucherId As Integer
            Integer.TryParse(Request.QueryString("Id"), resolvedVoucherId)
            Return resolvedVoucherId
        End Get
    End Property

    ''' <summary>
    ''' Zero, including an empty hidden field, means an unsaved voucher; any positive value is the
    ''' voucher being edited.
    ''' </summary>
    Private Property CurrentVoucherId() As Integer
        Get
            Dim resolvedValue As Integer
            Integer.TryParse(hidVoucherId.Value, resolvedValue)
            Return resolvedValue
        End Get
        Set(value As Integer)
            hidVoucherId.Value = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Payment Voucher"
        ' The headers make the browser fetch the form again, with an expiry one minute in the
        ' past, instead of showing a cached copy.
        Response.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(System.DateTime.UtcNow.AddMinutes(-1))

        ' On postbacks, view state keeps the control values, so this setup runs only on the first
        ' request.
        If Not IsPostBack Then
            BindCategories()

            ' With no Id in the URL and a referrer that is not this page, the hidden id is
            ' emptied.
            If RequestedVoucherId <= 0 AndAlso ShouldResetOnInitialLoad("~/PaymentVoucherEntry.aspx") Then
                hidVoucherId.Value = String.Empty
            End If

            ' ClearForm sets CurrentVoucherId to zero, so the requested id has to be assigned
            ' after it.
            ClearForm()
            CurrentVoucherId = RequestedVoucherId

            ' LoadVoucher sets the id back to zero if the service returns no voucher.
            If CurrentVoucherId > 0 Then
                LoadVoucher()
            End If

            ' Runs after the id is final, because delete visibility depends on it.
            ConfigureAdminActions()
            ShowStatusMessage()
        End If
    End Sub

    Protected Sub ddlPaidToCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlPaidToCategory.SelectedIndexChanged
        BindPaidTo()
    End Sub

    ''' <summary>
    ''' Changing the source category rebinds the source accounts and shows or hides the bank panel.
    ''' </summary>
    Protected Sub ddlPaidFromCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlPaidFromCategory.SelectedIndexChanged
        BindPaidFrom()
        ToggleBankFields()
    End Sub

    Protected Sub btnSaveVoucher_Click(sender As Object, e As EventArgs) Handles btnSaveVoucher.Click
        ' Unparsable input becomes zero, today's date or Nothing. Cheque dates and status are kept
        ' only for bank payments; otherwise they are Nothing and 0. The instrument number is
        ' passed for every category.
        Dim voucher As New PaymentVoucherRecord With {
            .VoucherId = CurrentVoucherId,
            .VoucherDate = ParseDate(txtVoucherDate.Text, System.DateTime.Today),
            .PaidToCategoryKey = ddlPaidToCategory.SelectedValue,
            .PaidToAccountId = ParseInteger(ddlPaidTo.SelectedValue),
            .PaidFromCategoryKey = ddlPaidFromCategory.SelectedValue,
            .PaidFromAccountId = ParseInteger(ddlPaidFrom.SelectedValue),
            .Amount = ParseDecimal(txtAmount.Text),
            .ChequeDate = If(IsBankPayment(), ParseNullableDate(txtChequeDate.Text), Nothing),
            .InstrumentNo = txtInstrumentNo.Text,
            .ChequeStatus = If(IsBankPayment(), ParseInteger(ddlChequeStatus.SelectedValue), 0),
            .ChequeStatusDate = If(IsBankPayment(), ParseNullableDate(txtChequeStatusDate.Text), Nothing),
            .Remarks = txtRemarks.Text
        }

        Dim savedVoucherId As Integer = 0
        Dim errorMessage As String = Nothing
        ' On failure the service's message is shown and the form keeps its values. On success
        ' savedVoucherId becomes the Id in the redirect.
        If Not _service.Save(_currentUserService.GetCurrentUser(), voucher, savedVoucherId, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' Read before the redirect: editing voucher 15 gives "?Id=15&status=updated", and a new
        ' voucher gives "created".
        Dim statusValue As String = If(CurrentVoucherId > 0, "updated", "created")
        ' Passing False skips the thread abort, and CompleteRequest then skips the remaining
        ' pipeline events.
        Response.Redirect("~/PaymentVoucherEntry.aspx?Id=" & savedVoucherId.ToString(CultureInfo.InvariantCulture) & "&status=" & statusValue, False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Protected Sub btnClearVoucher_Click(sender As Object, e As EventArgs) Handles btnClearVoucher.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' The id and the role are checked again here, because a hidden delete panel alone does not
    ''' stop a posted click.
    ''' </summary>
    Protected Sub btnDeleteVoucher_Click(sender As Object, e As EventArgs) Handles btnDeleteVoucher.Click
        If CurrentVoucherId <= 0 Then
            ShowMessage("Payment voucher was not found.", True)
            Return
        End If

        If Not CurrentUserIsAdministrator() Then
            ShowMessage("Only administrators can delete payment vouchers.", True)
            Return
        End If

        Dim errorMessage As String = Nothing
        If Not _service.DeleteVoucher(_currentUserService.GetCurrentUser(), CurrentVoucherId, txtDeleteReason.Text, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        Response.Redirect("~/PaymentVouchers.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Only the paid-to list has a placeholder, with an empty value. The paid-from list starts on
    ''' CashAccounts.
    ''' </summary>
    Private Sub BindCategories()
        ddlPaidToCategory.Items.Clear()
        ddlPaidToCategory.Items.Add(New System.Web.UI.WebControls.ListItem("Select paid to category", String.Empty))
        For Each item In _service.GetPaidToCategories()
            ddlPaidToCategory.Items.Add(New System.Web.UI.WebControls.ListItem(item.Text, item.Value))
        Next

        ddlPaidFromCategory.Items.Clear()
        For Each item In _service.GetPaidFromCategories()
            ddlPaidFromCategory.Items.Add(New System.Web.UI.WebControls.ListItem(item.Text, item.Value))
        Next

        ddlChequeStatus.Items.Clear()
        For Each item In _service.GetChequeStatuses()
            ddlChequeStatus.Items.Add(New System.Web.UI.WebControls.ListItem(item.Text, item.Value))
        Next

        If ddlPaidFromCategory.Items.Count > 0 Then
            ddlPaidFromCategory.SelectedValue = "CashAccounts"
        End If
    End Sub

    ''' <summary>
    ''' Each category is selected before its account list is rebound, and the account is selected
    ''' after. If an account is missing from the list, SetDropDownValue leaves the placeholder
    ''' selected.
    ''' </summary>
    Private Sub LoadVoucher()
        Dim voucher = _service.GetVoucherById(_currentUserService.GetCurrentUser(), CurrentVoucherId)
        If voucher Is Nothing Then
            CurrentVoucherId = 0
            ShowMessage("Payment voucher was not found.", True)
            Return
        End If

        ' Takes the id the service returned.
        CurrentVoucherId = voucher.VoucherId
        litVoucherHeading.Text = "Edit Payment Voucher"
        litVoucherSubheading.Text = "Update payment voucher details and save the changes."
        btnSaveVoucher.Text = "Update Payment Voucher"

        txtVoucherDate.Text = voucher.VoucherDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        SetDropDownValue(ddlPaidToCategory, voucher.PaidToCategoryKey)
        BindPaidTo()
        SetDropDownValue(ddlPaidTo, voucher.PaidToAccountId.ToString(CultureInfo.InvariantCulture))
        SetDropDownValue(ddlPaidFromCategory, voucher.PaidFromCategoryKey)
        BindPaidFrom()
        SetDropDownValue(ddlPaidFrom, voucher.PaidFromAccountId.ToString(CultureInfo.InvariantCulture))
        ' Written in the current culture, which ParseDecimal tries first, so 1234.5 comes back as
        ' "1234.50" and reads back as the same value.
        txtAmount.Text = voucher.Amount.ToString("0.00", CultureInfo.CurrentCulture)
        txtChequeDate.Text = If(voucher.ChequeDate.HasValue, voucher.ChequeDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtInstrumentNo.Text = voucher.InstrumentNo
        SetDropDownValue(ddlChequeStatus, voucher.ChequeStatus.ToString(CultureInfo.InvariantCulture))
        txtChequeStatusDate.Text = If(voucher.ChequeStatusDate.HasValue, voucher.ChequeStatusDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtRemarks.Text = voucher.Remarks
        lblCreatedAudit.Text = BuildAuditText(voucher.CreatedByName, voucher.CreatedOn, voucher.CreatedByLoginId)
        lblModifiedAudit.Text = BuildAuditText(voucher.ModifiedByName, voucher.ModifiedOn, voucher.ModifiedByLoginId)
        pnlVoucherAudit.Visible = True
        ' Both calls run after the categories and id are set, so panel visibility matches the
        ' loaded voucher.
        ConfigureAdminActions()
        ToggleBankFields()
    End Sub

    ''' <summary>
    ''' The "0" placeholder parses to account id 0, which stands for no account chosen.
    ''' </summary>
    Private Sub BindPaidTo()
        ddlPaidTo.Items.Clear()
        ddlPaidTo.Items.Add(New System.Web.UI.WebControls.ListItem("Select account", "0"))

        For Each item In _service.GetPaidToOptions(_currentUserService.GetCurrentUser(), ddlPaidToCategory.SelectedValue)
            ddlPaidTo.Items.Add(New System.Web.UI.WebControls.ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindPaidFrom()
        ddlPaidFrom.Items.Clear()
        ddlPaidFrom.Items.Add(New System.Web.UI.WebControls.ListItem("Select source account", "0"))

        For Each item In _service.GetPaidFromOptions(_currentUserService.GetCurrentUser(), ddlPaidFromCategory.SelectedValue)
            ddlPaidFrom.Items.Add(New System.Web.UI.WebControls.ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub ToggleBankFields()
        pnlBankFields.Visible = IsBankPayment()
    End Sub

    ''' <summary>
    ''' Case-insensitive, so "bankaccounts" also counts as a bank payment.
    ''' </summary>
    Private Function IsBankPayment() As Boolean
        Return String.Equals(ddlPaidFromCategory.SelectedValue, "BankAccounts", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Puts the form back into new-voucher state. Index 0 is the paid-to placeholder, and the
    ''' cheque status list needs an item with value "0".
    ''' </summary>
    Private Sub ClearForm()
        CurrentVoucherId = 0
        litVoucherHeading.Text = "New Payment Voucher"
        litVoucherSubheading.Text = "Create payment vouchers with paid-to category mapping and optional bank instrument details."
        btnSaveVoucher.Text = "Save Payment Voucher"
        pnlVoucherAudit.Visible = False
        lblCreatedAudit.Text = String.Empty
        lblModifiedAudit.Text = String.Empty
        txtDeleteReason.Text = String.Empty
        txtVoucherDate.Text = System.DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ddlPaidToCategory.SelectedIndex = 0
        BindPaidTo()

        If ddlPaidFromCategory.Items.FindByValue("CashAccounts") IsNot Nothing Then
            ddlPaidFromCategory.SelectedValue = "CashAccounts"
        End If

        BindPaidFrom()
        txtAmount.Text = "0.00"
        txtChequeDate.Text = String.Empty
        txtInstrumentNo.Text = String.Empty
        ddlChequeStatus.SelectedValue = "0"
        ' The cheque status date defaults to today while the cheque date stays empty.
        txtChequeStatusDate.Text = System.DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtRemarks.Text = String.Empty
        ConfigureAdminActions()
        ToggleBankFields()
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblVoucherMessage.Text = message
        ' An empty or blank message keeps only the base class, so no success or error styling
        ' shows.
        lblVoucherMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Empty or non-numeric text gives 0.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim resolvedValue As Integer
        Integer.TryParse(value, resolvedValue)
        Return resolvedValue
    End Function

    Private Function ParseDecimal(value As String) As Decimal
        Dim resolvedValue As Decimal
        ' The current culture is tried first, so the user's own decimal separator is honoured. The
        ' invariant culture is the fallback. NumberStyles.Any also accepts currency symbols, thousands
        ' separators and parentheses. If both attempts fail, TryParse leaves zero.
        If Decimal.TryParse(value, System.Globalization.NumberStyles.Any, CultureInfo.CurrentCulture, resolvedValue) Then
            Return resolvedValue
        End If

        Decimal.TryParse(value, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, resolvedValue)
        Return resolvedValue
    End Function

    ''' <summary>
    ''' Parsed with the current culture; unparsable text gives the fallback, which the save passes
    ''' as today.
    ''' </summary>
    Private Function ParseDate(value As String, fallbackValue As Date) As Date
        Dim resolvedValue As Date
        If Date.TryParse(value, resolvedValue) Then
            Return resolvedValue
        End If

        Return fallbackValue
    End Function

    ''' <summary>
    ''' Blank or unparsable text gives Nothing instead of a default date.
    ''' </summary>
    Private Function ParseNullableDate(value As String) As Date?
        Dim resolvedValue As Date
        If Date.TryParse(value, resolvedValue) Then
            Return resolvedValue
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' A value not in the list leaves the current selection unchanged, so stale ids never throw.
    ''' </summary>
    Private Sub SetDropDownValue(control As DropDownList, value As String)
        Dim listItem = control.Items.FindByValue(value)
        If listItem Is Nothing Then
            Return
        End If

        control.ClearSelection()
        listItem.Selected = True
    End Sub

    ''' <summary>
    ''' The delete panel appears only for a saved voucher viewed by an administrator.
    ''' </summary>
    Private Sub ConfigureAdminActions()
        pnlDeleteVoucher.Visible = CurrentVoucherId > 0 AndAlso CurrentUserIsAdministrator()
    End Sub

    ''' <summary>
    ''' No user means false. A null role is treated as empty, and four role names are matched
    ''' case-insensitively.
    ''' </summary>
    Private Function CurrentUserIsAdministrator() As Boolean
        Dim currentUser = _currentUserService.GetCurrentUser()
        If currentUser Is Nothing Then
            Return False
        End If

        Dim currentRole As String = If(currentUser.RoleName, String.Empty)
        Return String.Equals(currentRole, "Admin", StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(currentRole, "Administrator", StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(currentRole, "CEO", StringComparison.OrdinalIgnoreCase) OrElse
            String.Equals(currentRole, "Q_SOL", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' With no name, no positive id and no time, the result is "Not available". With ("", a time,
    ''' 7) it is "Login #7 on " plus a 12-hour month/day/year timestamp. With ("ops", no time, 3) it
    ''' is just "ops".
    ''' </summary>
    Private Function BuildAuditText(loginName As String, auditTime As Date?, loginId As Integer) As String
        If String.IsNullOrWhiteSpace(loginName) AndAlso loginId <= 0 AndAlso Not auditTime.HasValue Then
            Return "Not available"
        End If

        Dim displayName As String = If(String.IsNullOrWhiteSpace(loginName), "Login #" & loginId.ToString(CultureInfo.InvariantCulture), loginName)
        If auditTime.HasValue Then
            Return displayName & " on " & auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
        End If

        Return displayName
    End Function

    ''' <summary>
    ''' The banner shows only when the redirect's status matches and a voucher id is loaded.
    ''' </summary>
    Private Sub ShowStatusMessage()
        Dim statusValue As String = Request.QueryString("status")
        If String.Equals(statusValue, "created", StringComparison.OrdinalIgnoreCase) AndAlso CurrentVoucherId > 0 Then
            ShowMessage("Payment voucher saved successfully. Voucher #" & CurrentVoucherId.ToString(CultureInfo.InvariantCulture), False)
        ElseIf String.Equals(statusValue, "updated", StringComparison.OrdinalIgnoreCase) AndAlso CurrentVoucherId > 0 Then
            ShowMessage("Payment voucher updated successfully. Voucher #" & CurrentVoucherId.ToString(CultureInfo.InvariantCulture), False)
        End If
    End Sub

    ''' <summary>
    ''' Returns true with no referrer, or when the referrer's path differs from this page's path.
    ''' The comparison ignores case and the query string, so arriving from PaymentVouchers.aspx
    ''' returns true.
    ''' </summary>
    Private Function ShouldResetOnInitialLoad(currentPageVirtualPath As String) As Boolean
        Dim referrerUri As Uri = Request.UrlReferrer
        If referrerUri Is Nothing Then
            Return True
        End If

        Dim currentPageAbsolutePath As String = VirtualPathUtility.ToAbsolute(currentPageVirtualPath)
        Return Not String.Equals(currentPageAbsolutePath, referrerUri.AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
