' Backs a web form that enters, edits and deletes customer payment receipts, stored as payment
' voucher records whose paid-to category is always Customer. The receipt being edited is held in a
' hidden field so it survives postbacks, and zero means a new receipt. On first load the page
' binds the lookups, resets the form, then loads the receipt named by the Id query value. Saving
' redirects back here with that Id and a status value, which the next first load turns into a
' message. The account list depends on the selected category, so the category must be set before
' BindReceiptFrom runs, and cheque fields are shown and saved only for BankAccounts.
Imports System
Imports System.Globalization
Imports System.Web.UI.WebControls

Public Class CustomerPaymentReceiptEntryPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New CustomerPaymentReceiptService()
    ''' <summary>
    ''' Every service call and the administrator check ask this for the current user afresh rather
    ''' than caching it.
    ''' </summary>
    Private ReadOnly _currentUserService As New CurrentUserService()

    ''' <summary>
    ''' Missing or non-numeric query text leaves 0, which the page treats as no receipt requested.
    ''' </summary>
    Private ReadOnly Property RequestedReceiptId As Integer
        Get
            Dim parsedValue As Integer
            Integer.TryParse(Me.Request.QueryString("Id"), parsedValue)
            Return parsedValue
        End Get
    End Property

    ''' <summary>
    ''' Kept in a hidden field so it round-trips through postbacks; empty or unparsable text reads
    ''' as 0. The setter writes invariant digits so the getter parses the same value back.
    ''' </summary>
    Private Property CurrentReceiptId As Integer
        Get
            Dim parsedValue As Integer
            Integer.TryParse(hidReceiptId.Value, parsedValue)
            Return parsedValue
        End Get
        Set(value As Integer)
            hidReceiptId.Value = value.ToString(CultureInfo.InvariantCulture)
        End Set
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Customer Payment Receipt"
        ' No-cache, no-store and a past expiry make the browser fetch the page again instead of
        ' showing a stale copy, for example after the save redirect or the back button.
        Me.Response.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)
        Me.Response.Cache.SetNoStore()
        Me.Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        ' Postbacks restore control state from view state, so binding and loading run only on the
        ' first request; rebinding on a postback would discard the user's edits.
        If Not IsPostBack Then
            BindLookups()
            ' With no Id and a referrer other than this page, the hidden id is blanked before the
            ' form is cleared.
            If RequestedReceiptId <= 0 AndAlso ShouldResetOnInitialLoad("~/CustomerPaymentReceiptEntry.aspx") Then
                hidReceiptId.Value = String.Empty
            End If
            ClearForm()
            ' ClearForm sets the id to 0, so the requested id is applied after it; LoadReceipt
            ' resets it to 0 again if no receipt comes back.
            CurrentReceiptId = RequestedReceiptId
            If CurrentReceiptId > 0 Then
                LoadReceipt()
            End If
            ' Runs after loading so the delete panel reflects the final id; ShowStatusMessage also
            ' needs that id to be positive.
            ConfigureAdminActions()
            ShowStatusMessage()
        End If
    End Sub

    ''' <summary>
    ''' Changing the category rebuilds the account list for that category and shows or hides the
    ''' bank panel.
    ''' </summary>
    Protected Sub ddlReceiptFromCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ddlReceiptFromCategory.SelectedIndexChanged
        BindReceiptFrom()
        ToggleBankFields()
    End Sub

    Protected Sub btnSaveReceipt_Click(sender As Object, e As EventArgs) Handles btnSaveReceipt.Click
        Dim savedReceiptId As Integer = 0
        Dim errorMessage As String = Nothing
        ' Cheque date, status and status date are taken only for bank receipts; for cash they are
        ' saved as null or 0. Unparsable numbers become 0 and an unparsable receipt date becomes
        ' today.
        Dim record = New PaymentVoucherRecord() With {
            .VoucherId = CurrentReceiptId,
            .VoucherDate = ParseDate(txtReceiptDate.Text, DateTime.Today),
            .PaidToCategoryKey = "Customer",
            .PaidToAccountId = ParseInteger(ddlCustomer.SelectedValue),
            .PaidFromCategoryKey = ddlReceiptFromCategory.SelectedValue,
            .PaidFromAccountId = ParseInteger(ddlReceiptFrom.SelectedValue),
            .Amount = ParseDecimal(txtAmount.Text),
            .ChequeDate = If(IsBankReceipt(), ParseNullableDate(txtChequeDate.Text), Nothing),
            .InstrumentNo = txtInstrumentNo.Text,
            .ChequeStatus = If(IsBankReceipt(), ParseInteger(ddlChequeStatus.SelectedValue), 0),
            .ChequeStatusDate = If(IsBankReceipt(), ParseNullableDate(txtChequeStatusDate.Text), Nothing),
            .Remarks = txtRemarks.Text
        }

        ' Save reports failure through its return value and errorMessage, and the new or existing
        ' id through savedReceiptId; on failure the form keeps what the user entered.
        If Not _service.Save(_currentUserService.GetCurrentUser(), record, savedReceiptId, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' Decided from the id held before saving: a positive id means an existing receipt was
        ' updated.
        Dim action As String = If(CurrentReceiptId > 0, "updated", "created")
        ' Passing False and then calling CompleteRequest ends the request without the thread abort
        ' a plain Response.Redirect raises.
        Response.Redirect($"~/CustomerPaymentReceiptEntry.aspx?Id={savedReceiptId.ToString(CultureInfo.InvariantCulture)}&status={action}", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Clearing sets the id to 0, so the next save creates a new receipt instead of updating the
    ''' one that was loaded.
    ''' </summary>
    Protected Sub btnClearReceipt_Click(sender As Object, e As EventArgs) Handles btnClearReceipt.Click
        ClearForm()
        ShowMessage(String.Empty, False)
    End Sub

    Protected Sub btnDeleteReceipt_Click(sender As Object, e As EventArgs) Handles btnDeleteReceipt.Click
        If CurrentReceiptId <= 0 Then
            ShowMessage("Payment receipt was not found.", True)
            Return
        End If

        ' The role is checked again here because hiding the delete panel does not by itself stop a
        ' posted click.
        If Not CurrentUserIsAdministrator() Then
            ShowMessage("Only administrators can delete customer payment receipts.", True)
            Return
        End If

        Dim errorMessage As String = Nothing
        If Not _service.DeleteReceipt(_currentUserService.GetCurrentUser(), CurrentReceiptId, txtDeleteReason.Text, errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        ' The deleted receipt can no longer be loaded, so control goes to the list page rather
        ' than back to this form.
        Response.Redirect("~/CustomerPaymentReceipts.aspx", False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    ''' <summary>
    ''' Customers get a leading placeholder with value "0", which a save passes on as account 0. The
    ''' category defaults to CashAccounts whenever any category was returned.
    ''' </summary>
    Private Sub BindLookups()
        ddlCustomer.Items.Clear()
        ddlCustomer.Items.Add(New ListItem("Select customer", "0"))
        For Each item In _service.GetCustomerOptions(_currentUserService.GetCurrentUser())
            ddlCustomer.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next

        ddlReceiptFromCategory.Items.Clear()
        For Each item In _service.GetReceiptFromCategories()
            ddlReceiptFromCategory.Items.Add(New ListItem(item.Text, item.Value))
        Next

        ddlChequeStatus.Items.Clear()
        For Each item In _service.GetChequeStatuses()
            ddlChequeStatus.Items.Add(New ListItem(item.Text, item.Value))
        Next

        If ddlReceiptFromCategory.Items.Count > 0 Then
            ddlReceiptFromCategory.SelectedValue = "CashAccounts"
        End If
    End Sub

    ''' <summary>
    ''' If the service returns no record for the current user, the id is reset to 0 so the form
    ''' stays in new-receipt mode.
    ''' </summary>
    Private Sub LoadReceipt()
        Dim record = _service.GetReceiptById(_currentUserService.GetCurrentUser(), CurrentReceiptId)
        If record Is Nothing Then
            CurrentReceiptId = 0
            ShowMessage("Payment receipt was not found.", True)
            Return
        End If

        CurrentReceiptId = record.VoucherId
        litReceiptHeading.Text = "Edit Customer Payment Receipt"
        litReceiptSubheading.Text = "Update customer payment receipt details and save the changes."
        btnSaveReceipt.Text = "Update Payment Receipt"

        txtReceiptDate.Text = record.VoucherDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' SetDropDownValue ignores values that are not in the list, so an unknown customer leaves
        ' the placeholder selected.
        SetDropDownValue(ddlCustomer, record.PaidToAccountId.ToString(CultureInfo.InvariantCulture))
        ' The category is selected and the account list rebuilt before the account is chosen,
        ' because the saved account appears only in the list for its own category.
        SetDropDownValue(ddlReceiptFromCategory, record.PaidFromCategoryKey)
        BindReceiptFrom()
        SetDropDownValue(ddlReceiptFrom, record.PaidFromAccountId.ToString(CultureInfo.InvariantCulture))
        txtAmount.Text = record.Amount.ToString("0.00", CultureInfo.InvariantCulture)
        txtChequeDate.Text = If(record.ChequeDate.HasValue, record.ChequeDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtInstrumentNo.Text = record.InstrumentNo
        SetDropDownValue(ddlChequeStatus, record.ChequeStatus.ToString(CultureInfo.InvariantCulture))
        txtChequeStatusDate.Text = If(record.ChequeStatusDate.HasValue, record.ChequeStatusDate.Value.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture), String.Empty)
        txtRemarks.Text = record.Remarks
        lblCreatedAudit.Text = BuildAuditText(record.CreatedByName, record.CreatedOn, record.CreatedByLoginId)
        lblModifiedAudit.Text = BuildAuditText(record.ModifiedByName, record.ModifiedOn, record.ModifiedByLoginId)
        pnlReceiptAudit.Visible = True
        ConfigureAdminActions()
        ToggleBankFields()
    End Sub

    ''' <summary>
    ''' The list is rebuilt from scratch each time, so any earlier account selection is lost;
    ''' callers that need a selection set it afterwards.
    ''' </summary>
    Private Sub BindReceiptFrom()
        ddlReceiptFrom.Items.Clear()
        ddlReceiptFrom.Items.Add(New ListItem("Select receipt account", "0"))
        For Each item In _service.GetReceiptAccountOptions(_currentUserService.GetCurrentUser(), ddlReceiptFromCategory.SelectedValue)
            ddlReceiptFrom.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub ToggleBankFields()
        pnlBankFields.Visible = IsBankReceipt()
    End Sub

    ''' <summary>
    ''' Case-insensitive match on the category value; it decides both panel visibility and whether
    ''' the cheque fields are saved.
    ''' </summary>
    Private Function IsBankReceipt() As Boolean
        Return String.Equals(ddlReceiptFromCategory.SelectedValue, "BankAccounts", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Resets every field to new-receipt defaults: today's date, the CashAccounts category when
    ''' present, a zero amount, cheque status "0" and a status date of today.
    ''' </summary>
    Private Sub ClearForm()
        CurrentReceiptId = 0
        litReceiptHeading.Text = "New Customer Payment Receipt"
        litReceiptSubheading.Text = "Capture customer receipts received in cash or bank accounts with optional cheque details."
        btnSaveReceipt.Text = "Save Payment Receipt"
        pnlReceiptAudit.Visible = False
        lblCreatedAudit.Text = String.Empty
        lblModifiedAudit.Text = String.Empty
        txtDeleteReason.Text = String.Empty
        txtReceiptDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        If ddlCustomer.Items.Count > 0 Then
            ddlCustomer.SelectedValue = "0"
        End If
        If ddlReceiptFromCategory.Items.FindByValue("CashAccounts") IsNot Nothing Then
            ddlReceiptFromCategory.SelectedValue = "CashAccounts"
        End If
        BindReceiptFrom()
        txtAmount.Text = "0.00"
        txtChequeDate.Text = String.Empty
        txtInstrumentNo.Text = String.Empty
        ddlChequeStatus.SelectedValue = "0"
        txtChequeStatusDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtRemarks.Text = String.Empty
        ConfigureAdminActions()
        ToggleBankFields()
    End Sub

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblReceiptMessage.Text = message
        ' A blank message gets only the base class, so clearing the label also drops any error or
        ' success styling.
        lblReceiptMessage.CssClass = If(String.IsNullOrWhiteSpace(message),
            "status-message",
            If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' TryParse leaves 0 on failure, so empty, non-numeric or overflowing text all become 0, the
    ''' same value as the placeholder items.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim parsedValue As Integer
        Integer.TryParse(value, parsedValue)
        Return parsedValue
    End Function

    ''' <summary>
    ''' The invariant culture is tried first so the yyyy-MM-dd style "1234.50" written by this page
    ''' reads the same under any server culture. The current culture is the fallback. If both fail
    ''' the result is 0. The invariant attempt accepts no thousands separators, so "12,50" falls to
    ''' the current culture, which also accepts its own thousands separators.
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
    ''' Parses with the server's current culture; text it cannot read yields fallbackValue.
    ''' </summary>
    Private Function ParseDate(value As String, fallbackValue As DateTime) As Date
        Dim parsedValue As Date
        If Date.TryParse(value, parsedValue) Then
            Return parsedValue
        End If
        Return fallbackValue
    End Function

    ''' <summary>
    ''' Empty or unparsable text yields Nothing, so an optional cheque date is stored as null rather
    ''' than as a default date.
    ''' </summary>
    Private Function ParseNullableDate(value As String) As Nullable(Of Date)
        Dim parsedValue As Date
        If Date.TryParse(value, parsedValue) Then
            Return parsedValue
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' ClearSelection runs first because a DropDownList rejects more than one selected item; a
    ''' value not in the list returns early and keeps the current selection.
    ''' </summary>
    Private Sub SetDropDownValue(control As DropDownList, value As String)
        Dim item = control.Items.FindByValue(value)
        If item Is Nothing Then Return
        control.ClearSelection()
        item.Selected = True
    End Sub

    ''' <summary>
    ''' Delete is offered only when an existing receipt is loaded and the user passes the
    ''' administrator check.
    ''' </summary>
    Private Sub ConfigureAdminActions()
        pnlDeleteReceipt.Visible = CurrentReceiptId > 0 AndAlso CurrentUserIsAdministrator()
    End Sub

    ''' <summary>
    ''' A missing user or a null role counts as not an administrator; any one of the four role names
    ''' below, in any letter case, qualifies.
    ''' </summary>
    Private Function CurrentUserIsAdministrator() As Boolean
        Dim currentUser = _currentUserService.GetCurrentUser()
        If currentUser Is Nothing Then
            Return False
        End If

        Dim roleName = If(currentUser.RoleName, String.Empty)
        Return String.Equals(roleName, "Admin", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(roleName, "Administrator", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(roleName, "CEO", StringComparison.OrdinalIgnoreCase) _
            OrElse String.Equals(roleName, "Q_SOL", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' With no name, no positive id and no time the result is "Not available". A blank name falls
    ''' back to the login id, so name empty, id 42 and no time gives "Login #42"; a time appends "
    ''' on " plus the time in MM/dd/yyyy hh:mm tt form.
    ''' </summary>
    Private Function BuildAuditText(loginName As String, auditTime As Nullable(Of DateTime), loginId As Integer) As String
        If String.IsNullOrWhiteSpace(loginName) AndAlso loginId <= 0 AndAlso Not auditTime.HasValue Then
            Return "Not available"
        End If

        Dim displayValue = If(String.IsNullOrWhiteSpace(loginName), "Login #" & loginId.ToString(CultureInfo.InvariantCulture), loginName)
        If auditTime.HasValue Then
            Return displayValue & " on " & auditTime.Value.ToString("MM/dd/yyyy hh:mm tt", CultureInfo.InvariantCulture)
        End If
        Return displayValue
    End Function

    ''' <summary>
    ''' A message appears only when the status matches and a receipt id is set, so an unknown status
    ''' or a receipt that was not found shows nothing here.
    ''' </summary>
    Private Sub ShowStatusMessage()
        Dim statusMessage As String = Me.Request.QueryString("status")
        If String.Equals(statusMessage, "created", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReceiptId > 0 Then
            ShowMessage("Customer payment receipt saved successfully. Receipt #" & CurrentReceiptId.ToString(CultureInfo.InvariantCulture), False)
        ElseIf String.Equals(statusMessage, "updated", StringComparison.OrdinalIgnoreCase) AndAlso CurrentReceiptId > 0 Then
            ShowMessage("Customer payment receipt updated successfully. Receipt #" & CurrentReceiptId.ToString(CultureInfo.InvariantCulture), False)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when there is no referrer or it points to another page. Only paths are
    ''' compared, so a referrer from this page with a different query string still returns False.
    ''' </summary>
    Private Function ShouldResetOnInitialLoad(currentPageVirtualPath As String) As Boolean
        Dim referrer As Uri = Me.Request.UrlReferrer
        If referrer Is Nothing Then
            Return True
        End If

        Dim currentPagePath As String = System.Web.VirtualPathUtility.ToAbsolute(currentPageVirtualPath)
        Return Not String.Equals(currentPagePath, referrer.AbsolutePath, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
