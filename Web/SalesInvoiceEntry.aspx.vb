' Drives an invoice-entry web page where products are added by barcode or search, edited in a
' grid, priced under a discount policy and saved as a sales invoice. The working cart lives in a
' server-side draft keyed by an id that is held in a hidden field and mirrored in the URL.
' Handlers first sync the grid's typed edits into that draft, then change it, save it and rebind.
' OnPreRender rebinds the grid and totals from the stored draft on every request, after any
' handler has run. Branch settings loaded on the first visit are kept in ViewState for later
' postbacks, and each draft change is logged with before and after line counts.
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

''' <summary>
''' Session state is required because the draft event log records the session id.
''' </summary>
Public Class SalesInvoiceEntry
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' These hidden fields carry policy, tax, loyalty and permission values to the browser, written
    ''' as invariant strings such as "12.50" or as flags "1"/"0".
    ''' </summary>
    Protected WithEvents hfUserMaxDiscountPercent As HiddenField
    Protected WithEvents hfMinimumMarginPercent As HiddenField
    Protected WithEvents hfGstPercent As HiddenField
    Protected WithEvents hfLoyaltyRedeemValue As HiddenField
    Protected WithEvents hfSalesActiveTab As HiddenField
    Protected WithEvents hfAllowBonusItems As HiddenField
    ''' <summary>
    ''' Holds the draft id across postbacks. GetDraftId reads it, so EnsureDraftIdAndUrl must set it
    ''' before any draft load, save or log.
    ''' </summary>
    Protected WithEvents hfDraftId As HiddenField
    Protected WithEvents hfDraftLinesSnapshot As HiddenField
    Protected WithEvents lblInvoiceMessage As Label
    Protected WithEvents txtBarcodeEntry As TextBox
    Protected WithEvents txtProductSearch As TextBox
    Protected WithEvents btnSearchProducts As Button
    Protected WithEvents gvSearchProducts As GridView
    Protected WithEvents searchResultsShell As HtmlGenericControl
    Protected WithEvents gvInvoiceLines As GridView
    Protected WithEvents txtCustomerSearch As TextBox
    Protected WithEvents ddlCustomer As DropDownList
    Protected WithEvents ddlSalesPerson As DropDownList
    Protected WithEvents rfvSalesPerson As RequiredFieldValidator
    Protected WithEvents txtQuickCustomerMobile As TextBox
    Protected WithEvents txtQuickCustomerName As TextBox
    Protected WithEvents btnQuickAddCustomer As Button
    Protected WithEvents txtManualInvoiceNo As TextBox
    Protected WithEvents txtRemarks As TextBox
    Protected WithEvents ddlPaymentMethod As DropDownList
    Protected WithEvents lblNetPayable As Label
    Protected WithEvents litAvailablePoints As Literal
    Protected WithEvents txtRedeemPoints As TextBox
    Protected WithEvents txtCashReceived As TextBox
    Protected WithEvents lblChangeReturned As Label
    Protected WithEvents lblTotalQty As Label
    Protected WithEvents lblGrossAmount As Label
    Protected WithEvents lblLineDiscount As Label
    Protected WithEvents litGstHeader As Literal
    Protected WithEvents lblGstAmount As Label
    Protected WithEvents salesTouchGstKpi As HtmlGenericControl
    Protected WithEvents lblGrandTotal As Label
    Protected WithEvents lblLoyaltyRedemptionAmount As Label
    Protected WithEvents btnSaveInvoice As Button
    Protected WithEvents btnClearInvoice As Button

    ''' <summary>
    ''' Transaction-type key passed to every draft service call on this page.
    ''' </summary>
    Private Const DraftTxnType As String = "SALES_INVOICE"

    Private ReadOnly _serializer As New JavaScriptSerializer()
    Private ReadOnly _service As New SalesInvoiceService()
    Private ReadOnly _customerService As New CustomerService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _discountPolicyService As New SalesDiscountPolicyService()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()
    Private ReadOnly _draftService As New TransactionDraftService()
    ''' <summary>
    ''' Validation text left by the last ReadLinesFromGrid in the current request.
    ''' RecalculateDraftTotals uses it when its own policy pass reports nothing.
    ''' </summary>
    Private _gridValidationMessage As String

    ''' <summary>
    ''' The three flags below live in ViewState because BindBranchSettings sets them only on the
    ''' first load. A missing entry reads as False.
    ''' </summary>
    Private Property ShowBatchOnPrint As Boolean
        Get
            Return Me.ViewState("ShowBatchOnPrint") IsNot Nothing AndAlso Convert.ToBoolean(Me.ViewState("ShowBatchOnPrint"))
        End Get
        Set(value As Boolean)
            Me.ViewState("ShowBatchOnPrint") = value
        End Set
    End Property

    Private Property ShowExpiryOnPrint As Boolean
        Get
            Return Me.ViewState("ShowExpiryOnPrint") IsNot Nothing AndAlso Convert.ToBoolean(Me.ViewState("ShowExpiryOnPrint"))
        End Get
        Set(value As Boolean)
            Me.ViewState("ShowExpiryOnPrint") = value
        End Set
    End Property

    Private Property RestrictSalesToAvailableQty As Boolean
        Get
            Return Me.ViewState("RestrictSalesToAvailableQty") IsNot Nothing AndAlso Convert.ToBoolean(Me.ViewState("RestrictSalesToAvailableQty"))
        End Get
        Set(value As Boolean)
            Me.ViewState("RestrictSalesToAvailableQty") = value
        End Set
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Page.Title = "Sales Invoice"
        ' These headers stop the browser from caching the page, so returning to it requests
        ' current draft state instead of showing a stale copy.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        Response.Cache.SetNoStore()
        Response.Cache.SetExpires(DateTime.UtcNow.AddMinutes(-1))

        ' Returns False when there is no current user, or when a first visit is redirected to a
        ' URL carrying the draft id. The rest of the load is skipped in both cases.
        If Not EnsureDraftIdAndUrl() Then Return

        LogDraftEvent("Page_Load_Start", GetDraftLines().Count, GetDraftLines().Count, "IsPostBack=" & IsPostBack.ToString())

        ' Lists, branch settings and status handling run only on the first load.
        ' BindBranchSettings must come before HandleStatusActions because the print URL reads the
        ' batch and expiry flags it sets.
        If Not IsPostBack Then
            BindCustomers()
            BindPaymentMethods()
            BindSalesPersons()
            ClearSearchResults()
            BindBranchSettings()
            BindDraft()
            HandleStatusActions()
        End If

        ' Discount limits and barcode focus are refreshed on every request, postbacks included.
        BindDiscountPolicyValues()
        EnsureBarcodeFocus()
    End Sub

    ''' <summary>
    ''' Runs after all event handlers, so the grid shows the persisted draft, including lines a
    ''' handler just added or removed, and the totals match it.
    ''' </summary>
    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        Dim lines = GetDraftLines()
        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()
        SetBonusColumnVisibility()
        UpdateTotals(lines)
    End Sub

    ''' <summary>
    ''' An unknown barcode clears the box and leaves the draft untouched. Otherwise grid edits are
    ''' saved first, because AddProductToDraft reloads the draft from storage and would drop unsaved
    ''' values.
    ''' </summary>
    Protected Sub txtBarcodeEntry_TextChanged(sender As Object, e As EventArgs) Handles txtBarcodeEntry.TextChanged
        Dim user = _currentUserService.GetCurrentUser()
        Dim product = _service.FindProductByBarcode(user, txtBarcodeEntry.Text)
        If product Is Nothing Then
            ShowInvoiceMessage("Barcode was not found.", True)
            txtBarcodeEntry.Text = String.Empty
            Return
        End If

        SyncDraftFromGridIfPresent()
        AddProductToDraft(product)
        txtBarcodeEntry.Text = String.Empty
        txtProductSearch.Text = String.Empty
        ClearSearchResults()
    End Sub

    Protected Sub btnSearchProducts_Click(sender As Object, e As EventArgs) Handles btnSearchProducts.Click
        Dim user = _currentUserService.GetCurrentUser()
        Dim products = _service.SearchProducts(user, txtProductSearch.Text)
        gvSearchProducts.DataSource = products
        gvSearchProducts.DataBind()
        ShowInvoiceMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' The command argument is the row index of the clicked search result. It is parsed and
    ''' range-checked against DataKeys before the product id is read, and either failure shows the
    ''' same message.
    ''' </summary>
    Protected Sub gvSearchProducts_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvSearchProducts.RowCommand
        If Not String.Equals(e.CommandName, "AddProduct", StringComparison.OrdinalIgnoreCase) Then Return

        Dim rowIndex As Integer
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), rowIndex) Then
            ShowInvoiceMessage("Unable to add the selected product.", True)
            Return
        End If

        If rowIndex < 0 OrElse rowIndex >= gvSearchProducts.DataKeys.Count Then
            ShowInvoiceMessage("Unable to add the selected product.", True)
            Return
        End If

        Dim user = _currentUserService.GetCurrentUser()
        Dim productId = Convert.ToInt32(gvSearchProducts.DataKeys(rowIndex).Value, CultureInfo.InvariantCulture)
        Dim product = _service.GetProduct(user, productId)
        If product Is Nothing Then
            ShowInvoiceMessage("Selected product was not found.", True)
            Return
        End If

        ' Same save-then-add order as the barcode path, so values typed into the invoice grid are
        ' kept.
        SyncDraftFromGridIfPresent()
        AddProductToDraft(product)
    End Sub

    ''' <summary>
    ''' Makes a whole search row clickable by forwarding the click to its add button. Rows without
    ''' that button are left plain.
    ''' </summary>
    Protected Sub gvSearchProducts_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvSearchProducts.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then Return
        Dim addButton = TryCast(e.Row.FindControl("btnAddProduct"), LinkButton)
        If addButton Is Nothing Then Return
        e.Row.CssClass = (e.Row.CssClass & " clickable-grid-row").Trim()
        ' The script walks from the clicked element up to the row. If it meets an input, button,
        ' select, textarea, link or SVG element on the way, it returns so that control handles the
        ' click itself. Only a click on plain row content triggers the add button.
        e.Row.Attributes("onclick") = "var t=event?event.target:null;while(t&&t!==this){var n=t.tagName?t.tagName.toUpperCase():'';if(n==='INPUT'||n==='BUTTON'||n==='SELECT'||n==='TEXTAREA'||n==='A'||n==='SVG'||n==='PATH'){return;}t=t.parentNode;}document.getElementById('" & addButton.ClientID & "').click();"
        e.Row.Attributes("title") = "Add product"
        e.Row.Style("cursor") = "pointer"
    End Sub

    ''' <summary>
    ''' Builds each invoice line's unit selector and exposes pricing values as row attributes.
    ''' </summary>
    Protected Sub gvInvoiceLines_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles gvInvoiceLines.RowDataBound
        If e.Row.RowType <> DataControlRowType.DataRow Then Return

        Dim line = TryCast(e.Row.DataItem, SalesInvoiceLineRecord)
        If line Is Nothing Then Return

        Dim unitSelector = TryCast(e.Row.FindControl("ddlLineUnit"), DropDownList)
        Dim bonusInput = TryCast(e.Row.FindControl("txtLineBonusQty"), TextBox)
        If unitSelector IsNot Nothing Then
            unitSelector.Items.Clear()
            Dim baseUnitText As String
            ' The base option's text falls back from BaseUnitOfMeasure to SaleUnitName and then to
            ' "Unit", while its value stays "BASE". ReadLinesFromGrid compares only the value.
            If String.IsNullOrWhiteSpace(line.BaseUnitOfMeasure) Then
                baseUnitText = If(String.IsNullOrWhiteSpace(line.SaleUnitName), "Unit", line.SaleUnitName)
            Else
                baseUnitText = line.BaseUnitOfMeasure
            End If
            unitSelector.Items.Add(New ListItem(baseUnitText, "BASE"))
            ' An alternate unit is offered only when it has a name and a positive AlternateSaleQty
            ' factor, the same check ReadLinesFromGrid makes before converting quantities.
            If Not String.IsNullOrWhiteSpace(line.AlternateSaleUnit) AndAlso line.AlternateSaleQty > 0D Then
                unitSelector.Items.Add(New ListItem(line.AlternateSaleUnit, "ALT"))
            End If
            ' The alternate option is selected when the line's sale unit name equals the alternate
            ' unit name, ignoring case. In every other case the base unit is selected.
            If unitSelector.Items.Count > 1 AndAlso String.Equals(line.SaleUnitName, line.AlternateSaleUnit, StringComparison.OrdinalIgnoreCase) Then
                unitSelector.SelectedValue = "ALT"
            Else
                unitSelector.SelectedValue = "BASE"
            End If
        End If

        If bonusInput IsNot Nothing Then
            ' Bonus entry is disabled for users without bonus permission. ReadLinesFromGrid also
            ' zeroes bonus quantities for them, so a value posted anyway is discarded.
            bonusInput.Enabled = (CurrentUser IsNot Nothing AndAlso CurrentUser.AllowBonusItems)
        End If

        ' Invariant "0.00" formatting keeps a dot decimal separator in these attributes whatever
        ' the server culture.
        e.Row.Attributes("data-purchase-price") = line.PurchasePrice.ToString("0.00", CultureInfo.InvariantCulture)
        e.Row.Attributes("data-rate") = line.Rate.ToString("0.00", CultureInfo.InvariantCulture)
        e.Row.Attributes("data-default-discount-percent") = line.DefaultDiscountPercent.ToString("0.00", CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Grid edits are synced first so other rows keep their typed values. The row index then
    ''' addresses the same merged list the grid was bound from, and an out-of-range index changes
    ''' nothing.
    ''' </summary>
    Protected Sub gvInvoiceLines_RowDeleting(sender As Object, e As GridViewDeleteEventArgs) Handles gvInvoiceLines.RowDeleting
        Dim lines = SyncDraftFromGridIfPresent()
        If e.RowIndex >= 0 AndAlso e.RowIndex < lines.Count Then
            Dim beforeCount = lines.Count
            lines.RemoveAt(e.RowIndex)
            SaveDraftLines(lines)
            BindDraft()
            LogDraftEvent("RemoveItem", beforeCount, lines.Count, "RowIndex=" & e.RowIndex.ToString(CultureInfo.InvariantCulture))
            ShowInvoiceMessage("Product removed from invoice.", False)
        End If
    End Sub

    ''' <summary>
    ''' The quantity, cash, redeem and customer change handlers all funnel into
    ''' RecalculateDraftTotals, which rereads the grid, reapplies the discount policy and recomputes
    ''' totals.
    ''' </summary>
    Protected Sub InvoiceLineChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    Protected Sub CashReceivedChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    Protected Sub RedeemPointsChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    Protected Sub CustomerSelectionChanged(sender As Object, e As EventArgs)
        RecalculateDraftTotals()
    End Sub

    Protected Sub btnQuickAddCustomer_Click(sender As Object, e As EventArgs) Handles btnQuickAddCustomer.Click
        Dim user = _currentUserService.GetCurrentUser()
        ' This lookup only decides which success message is shown. The created customer and any
        ' failure message come from CreateQuickCustomer.
        Dim existingCustomer = _customerService.GetCustomerByMobile(user, txtQuickCustomerMobile.Text)
        Dim createdCustomer As CustomerRecord = Nothing
        Dim statusMessage As String = Nothing
        If Not _customerService.CreateQuickCustomer(user, txtQuickCustomerMobile.Text, txtQuickCustomerName.Text, createdCustomer, statusMessage) Then
            ShowInvoiceMessage(statusMessage, True)
            Return
        End If

        ' The customer list is rebuilt so a new account appears, then that account is selected by
        ' its id. If the id is not in the rebuilt list, the rebind's default selection stays.
        BindCustomers()
        If createdCustomer IsNot Nothing Then
            Dim item = ddlCustomer.Items.FindByValue(createdCustomer.AccountId.ToString(CultureInfo.InvariantCulture))
            If item IsNot Nothing Then
                ddlCustomer.ClearSelection()
                item.Selected = True
            End If
        End If

        txtQuickCustomerMobile.Text = String.Empty
        txtQuickCustomerName.Text = String.Empty
        RecalculateDraftTotals()
        ShowInvoiceMessage(If(existingCustomer Is Nothing, "Customer added successfully.", "Existing customer selected from mobile number."), False)
    End Sub

    ''' <summary>
    ''' Saving first persists the grid to the draft, so edits survive a failed save. On success the
    ''' draft is finalized and cleared, and the browser is redirected to a fresh page that shows a
    ''' success message and opens the print window.
    ''' </summary>
    Protected Sub btnSaveInvoice_Click(sender As Object, e As EventArgs) Handles btnSaveInvoice.Click
        Dim lines = ReadLinesFromGrid()
        SaveDraftLines(lines)

        Dim user = _currentUserService.GetCurrentUser()
        Dim savedInvoiceId As Integer = 0
        Dim statusMessage As String = Nothing
        Dim cashReceivedAmount As Decimal = ParseDecimal(txtCashReceived.Text)
        ' Unparseable or placeholder selections reach the service as 0, for example the walk-in
        ' customer or "Select sales person".
        If _service.SaveInvoice(user, ParseInteger(ddlCustomer.SelectedValue), ParseInteger(ddlPaymentMethod.SelectedValue), ParseInteger(ddlSalesPerson.SelectedValue), txtManualInvoiceNo.Text, txtRemarks.Text, cashReceivedAmount, ParseDecimal(txtRedeemPoints.Text), lines, savedInvoiceId, statusMessage) Then
            _draftService.FinalizeDraftIntoTransaction(GetDraftId(), DraftTxnType, user.UserId, Nothing, Nothing)
            LogDraftEvent("SaveTransaction", lines.Count, 0, "SavedInvoiceId=" & savedInvoiceId.ToString(CultureInfo.InvariantCulture))
            ClearDraftLines()
            ' Passing False and completing the request ends the response without aborting the
            ' thread. The target URL has no draft parameter, so EnsureDraftIdAndUrl redirects once
            ' more and keeps status and printId.
            Response.Redirect("~/SalesInvoiceEntry.aspx?status=saved&printId=" & savedInvoiceId.ToString(CultureInfo.InvariantCulture), False)
            Context.ApplicationInstance.CompleteRequest()
            Return
        End If

        ShowInvoiceMessage(statusMessage, True)
        BindDraft()
    End Sub

    Protected Sub btnClearInvoice_Click(sender As Object, e As EventArgs) Handles btnClearInvoice.Click
        ' The cancel is logged before clearing, so the before count reflects the lines being
        ' discarded.
        LogDraftEvent("CancelTransaction", GetDraftLines().Count, 0, "Clear draft requested")
        ClearDraftLines()
        txtManualInvoiceNo.Text = String.Empty
        txtRemarks.Text = String.Empty
        txtCashReceived.Text = "0.00"
        txtRedeemPoints.Text = "0.00"
        ' Index 0 of each list is its walk-in or placeholder entry with value "0".
        ddlCustomer.SelectedIndex = 0
        ' An empty payment list gets -1, meaning no selection.
        ddlPaymentMethod.SelectedIndex = If(ddlPaymentMethod.Items.Count > 0, 0, -1)
        ddlSalesPerson.SelectedIndex = 0
        txtProductSearch.Text = String.Empty
        txtBarcodeEntry.Text = String.Empty
        ClearSearchResults()
        BindDraft()
        ShowInvoiceMessage(String.Empty, False)
    End Sub

    ''' <summary>
    ''' Registered through ScriptManager on every request, so focus returns to the barcode box after
    ''' both full loads and partial-page updates.
    ''' </summary>
    Private Sub EnsureBarcodeFocus()
        Dim clientId = txtBarcodeEntry.ClientID
        ' The focus function waits 60 ms before focusing and selecting the box. A flag stored on
        ' the PageRequestManager instance keeps the end-request handler from being attached more
        ' than once.
        Dim script = "window.evoShFocusBarcode=function(){var box=document.getElementById('" & clientId & "');if(!box){return;}window.setTimeout(function(){try{box.focus();box.select&&box.select();}catch(ex){}},60);};window.evoShFocusBarcode();if(window.Sys&&Sys.WebForms&&Sys.WebForms.PageRequestManager){var prm=Sys.WebForms.PageRequestManager.getInstance();if(prm&&!prm._evoShBarcodeFocusBound){prm.add_endRequest(function(){window.evoShFocusBarcode&&window.evoShFocusBarcode();});prm._evoShBarcodeFocusBound=true;}}"
        ScriptManager.RegisterStartupScript(Me, Me.GetType(), "sales-barcode-focus", script, True)
    End Sub

    ''' <summary>
    ''' Item value "0" is the walk-in customer; ParseInteger turns it into 0, and UpdateTotals then
    ''' shows 0.00 available points. Other items read "Name | mobile" when a mobile number exists.
    ''' </summary>
    Private Sub BindCustomers()
        Dim user = _currentUserService.GetCurrentUser()
        Dim customers = _service.GetCustomers(user)
        ddlCustomer.Items.Clear()
        ddlCustomer.Items.Add(New ListItem("Walk-in customer", "0"))
        For Each customer In customers
            Dim mobilePart As String = If(String.IsNullOrWhiteSpace(customer.MobileNo), String.Empty, " | " & customer.MobileNo.Trim())
            ddlCustomer.Items.Add(New ListItem(customer.Name & mobilePart, customer.AccountId.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' Placeholder value "0" heads the list. When at least one cash account exists, the first real
    ''' one is preselected.
    ''' </summary>
    Private Sub BindPaymentMethods()
        Dim user = _currentUserService.GetCurrentUser()
        Dim paymentMethods = _service.GetCashAccounts(user)
        ddlPaymentMethod.Items.Clear()
        ddlPaymentMethod.Items.Add(New ListItem("Select payment method", "0"))
        For Each paymentMethod In paymentMethods
            ddlPaymentMethod.Items.Add(New ListItem(paymentMethod.Name, paymentMethod.AccountId.ToString(CultureInfo.InvariantCulture)))
        Next
        If ddlPaymentMethod.Items.Count > 1 Then
            ddlPaymentMethod.SelectedIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Placeholder "0" stays selected until the user picks a person.
    ''' </summary>
    Private Sub BindSalesPersons()
        Dim user = _currentUserService.GetCurrentUser()
        Dim salesPersons = _service.GetSalesPersons(user)
        ddlSalesPerson.Items.Clear()
        ddlSalesPerson.Items.Add(New ListItem("Select sales person", "0"))
        For Each salesPerson In salesPersons
            ddlSalesPerson.Items.Add(New ListItem(salesPerson.Name, salesPerson.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' Binds the stored draft directly without reading the grid, so it belongs after edits have
    ''' been saved.
    ''' </summary>
    Private Sub BindDraft()
        Dim lines = GetDraftLines()
        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()
        UpdateTotals(lines)
        LogDraftEvent("BindCart", lines.Count, lines.Count, "BindDraft")
    End Sub

    ''' <summary>
    ''' Recomputes totals after reapplying the discount policy, whose message is discarded here.
    ''' Example: net 1,000 plus tax 50 gives a grand total of 1,050. A loyalty redemption of 200
    ''' leaves 850 payable. Cash of 1,000 returns 150 change, while cash of 500 returns 0 because
    ''' change never goes negative.
    ''' </summary>
    Private Sub UpdateTotals(lines As List(Of SalesInvoiceLineRecord))
        Dim validationMessage As String = Nothing
        ApplyDiscountPolicy(lines, validationMessage)
        Dim totalQty = lines.Sum(Function(item) item.InvoiceQty)
        Dim grossAmount = lines.Sum(Function(item) item.GrossAmount)
        Dim lineDiscount = lines.Sum(Function(item) item.TotalDiscount)
        Dim netAmount = lines.Sum(Function(item) item.Amount)
        Dim taxAmount = lines.Sum(Function(item) item.TaxAmount)
        Dim grandTotal = Math.Round(netAmount + taxAmount, 2)
        ' The loyalty quote depends on the selected customer, the points typed and the lines, so
        ' it is fetched again on every recalculation.
        Dim loyaltyQuote = _service.GetLoyaltyRedemptionQuote(_currentUserService.GetCurrentUser(), ParseInteger(ddlCustomer.SelectedValue), ParseDecimal(txtRedeemPoints.Text), lines)
        Dim loyaltyRedemptionAmount = loyaltyQuote.RedemptionAmount
        Dim netPayable = Math.Max(grandTotal - loyaltyRedemptionAmount, 0D)
        Dim cashReceived = ParseDecimal(txtCashReceived.Text)
        Dim changeReturned = Math.Max(cashReceived - netPayable, 0D)
        ' The points box is rewritten to the approved amount, or reset to "0.00" when points were
        ' typed but none were approved, so it shows what the redemption actually used.
        If loyaltyQuote.ApprovedPoints > 0D Then
            txtRedeemPoints.Text = loyaltyQuote.ApprovedPoints.ToString("0.00", CultureInfo.InvariantCulture)
        ElseIf ParseDecimal(txtRedeemPoints.Text) > 0D AndAlso loyaltyQuote.ApprovedPoints <= 0D Then
            txtRedeemPoints.Text = "0.00"
        End If

        lblTotalQty.Text = totalQty.ToString("N2", CultureInfo.InvariantCulture)
        lblGrossAmount.Text = grossAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblLineDiscount.Text = lineDiscount.ToString("N2", CultureInfo.InvariantCulture)
        lblGstAmount.Text = taxAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblGrandTotal.Text = grandTotal.ToString("N2", CultureInfo.InvariantCulture)
        lblLoyaltyRedemptionAmount.Text = loyaltyRedemptionAmount.ToString("N2", CultureInfo.InvariantCulture)
        lblNetPayable.Text = netPayable.ToString("N2", CultureInfo.InvariantCulture)
        lblChangeReturned.Text = changeReturned.ToString("N2", CultureInfo.InvariantCulture)
        ' Available points appear only for a real customer; walk-in shows "0.00".
        litAvailablePoints.Text = If(ParseInteger(ddlCustomer.SelectedValue) > 0, loyaltyQuote.AvailablePoints.ToString("N2", CultureInfo.InvariantCulture), "0.00")
    End Sub

    ''' <summary>
    ''' Merges posted grid values into the stored draft lines, pairing rows and lines by index. With
    ''' no rows, the stored draft is returned unchanged, and rows beyond the draft's length are
    ''' ignored.
    ''' </summary>
    Private Function ReadLinesFromGrid() As List(Of SalesInvoiceLineRecord)
        Dim draftLines = GetDraftLines()
        If gvInvoiceLines.Rows.Count = 0 Then
            Return draftLines
        End If

        For rowIndex = 0 To gvInvoiceLines.Rows.Count - 1
            If rowIndex >= draftLines.Count Then Exit For
            Dim row = gvInvoiceLines.Rows(rowIndex)
            Dim qtyInput = DirectCast(row.FindControl("txtLineQty"), TextBox)
            Dim bonusQtyInput = TryCast(row.FindControl("txtLineBonusQty"), TextBox)
            Dim discountInput = DirectCast(row.FindControl("txtLineDiscountPercent"), TextBox)
            Dim unitSelector = TryCast(row.FindControl("ddlLineUnit"), DropDownList)
            Dim qtyValue = Math.Max(ParseDecimal(qtyInput.Text), 0D)
            Dim bonusQtyValue = Math.Max(ParseDecimal(If(bonusQtyInput Is Nothing, "0.00", bonusQtyInput.Text)), 0D)
            ' The alternate unit counts only when it is selected and the line has a positive
            ' conversion factor. Otherwise the base unit, factor 1 and base price apply.
            Dim useAlternateUnit = unitSelector IsNot Nothing AndAlso String.Equals(unitSelector.SelectedValue, "ALT", StringComparison.OrdinalIgnoreCase) AndAlso draftLines(rowIndex).AlternateSaleQty > 0D
            If useAlternateUnit Then
                draftLines(rowIndex).SaleUnitName = draftLines(rowIndex).AlternateSaleUnit
                draftLines(rowIndex).SaleUnitFactor = draftLines(rowIndex).AlternateSaleQty
                draftLines(rowIndex).Rate = draftLines(rowIndex).AlternateSalePrice
                draftLines(rowIndex).DisplayQty = qtyValue
                draftLines(rowIndex).BonusDisplayQty = bonusQtyValue
                ' Qty is kept in base units. Example: factor 12 with 2 entered gives Qty 24, with
                ' Rate set to the alternate price, while DisplayQty stays 2.
                draftLines(rowIndex).Qty = Math.Round(qtyValue * draftLines(rowIndex).SaleUnitFactor, 2)
                draftLines(rowIndex).BonusQty = Math.Round(bonusQtyValue * draftLines(rowIndex).SaleUnitFactor, 2)
            Else
                draftLines(rowIndex).SaleUnitName = If(String.IsNullOrWhiteSpace(draftLines(rowIndex).BaseUnitOfMeasure), "Unit", draftLines(rowIndex).BaseUnitOfMeasure)
                draftLines(rowIndex).SaleUnitFactor = 1D
                draftLines(rowIndex).Rate = draftLines(rowIndex).BaseSalePrice
                draftLines(rowIndex).DisplayQty = qtyValue
                draftLines(rowIndex).BonusDisplayQty = bonusQtyValue
                draftLines(rowIndex).Qty = qtyValue
                draftLines(rowIndex).BonusQty = bonusQtyValue
            End If
            ' Without bonus permission, the bonus is forced to zero both in the line and in the
            ' posted box.
            If CurrentUser Is Nothing OrElse Not CurrentUser.AllowBonusItems Then
                draftLines(rowIndex).BonusQty = 0D
                draftLines(rowIndex).BonusDisplayQty = 0D
                If bonusQtyInput IsNot Nothing Then
                    bonusQtyInput.Text = "0.00"
                End If
            End If
            ' This applies when stock is restricted and the line is tracked, has positive stock,
            ' and its TotalStockQty exceeds QtyOnHand. Qty is then capped at QtyOnHand and the
            ' bonus takes whatever stock remains. Example: with 10 on hand, Qty 12 becomes 10 with
            ' bonus 0, while Qty 8 stays 8 and the bonus becomes 2.
            If RestrictSalesToAvailableQty AndAlso draftLines(rowIndex).TrackInventory AndAlso draftLines(rowIndex).QtyOnHand > 0D AndAlso draftLines(rowIndex).TotalStockQty > draftLines(rowIndex).QtyOnHand Then
                If draftLines(rowIndex).Qty >= draftLines(rowIndex).QtyOnHand Then
                    draftLines(rowIndex).Qty = draftLines(rowIndex).QtyOnHand
                    draftLines(rowIndex).BonusQty = 0D
                Else
                    draftLines(rowIndex).BonusQty = Math.Max(draftLines(rowIndex).QtyOnHand - draftLines(rowIndex).Qty, 0D)
                End If
                ' Display quantities are converted back from base units; for example, Qty 10 with
                ' factor 12 shows 0.83. A zero factor shows the base quantity unchanged. The boxes
                ' are rewritten so the user sees the capped values.
                draftLines(rowIndex).DisplayQty = If(draftLines(rowIndex).SaleUnitFactor > 0D, Math.Round(draftLines(rowIndex).Qty / draftLines(rowIndex).SaleUnitFactor, 2), draftLines(rowIndex).Qty)
                draftLines(rowIndex).BonusDisplayQty = If(draftLines(rowIndex).SaleUnitFactor > 0D, Math.Round(draftLines(rowIndex).BonusQty / draftLines(rowIndex).SaleUnitFactor, 2), draftLines(rowIndex).BonusQty)
                qtyInput.Text = draftLines(rowIndex).DisplayQty.ToString("0.00", CultureInfo.InvariantCulture)
                If bonusQtyInput IsNot Nothing Then
                    bonusQtyInput.Text = draftLines(rowIndex).BonusDisplayQty.ToString("0.00", CultureInfo.InvariantCulture)
                End If
            End If
            ' Negative or unparseable discounts become 0 before the policy pass clamps them from
            ' above.
            draftLines(rowIndex).DiscountPercent = Math.Max(ParseDecimal(discountInput.Text), 0D)
        Next
        ' The clamp message is stored rather than shown, leaving the display decision to
        ' RecalculateDraftTotals.
        Dim validationMessage As String = Nothing
        ApplyDiscountPolicy(draftLines, validationMessage)
        _gridValidationMessage = validationMessage
        Return draftLines
    End Function

    ''' <summary>
    ''' Saves the current lines, from the grid when it has rows and from storage otherwise, and
    ''' returns them. Handlers call it before reloading the draft so typed edits are not lost.
    ''' </summary>
    Private Function SyncDraftFromGridIfPresent() As List(Of SalesInvoiceLineRecord)
        Dim lines = If(gvInvoiceLines.Rows.Count > 0, ReadLinesFromGrid(), GetDraftLines())
        SaveDraftLines(lines)
        LogDraftEvent("SyncFromGrid", lines.Count, lines.Count, "Rows=" & gvInvoiceLines.Rows.Count.ToString(CultureInfo.InvariantCulture))
        Return lines
    End Function

    ''' <summary>
    ''' Loads a new copy from the draft service on each call and merges duplicate products, so
    ''' callers see one line per product.
    ''' </summary>
    Private Function GetDraftLines() As List(Of SalesInvoiceLineRecord)
        Return MergeEquivalentLines(_draftService.LoadDraftItems(Of SalesInvoiceLineRecord)(GetDraftId()))
    End Function

    ''' <summary>
    ''' A null list is saved as empty, and lines are merged before storage, so lines saved from this
    ''' page hold one entry per product.
    ''' </summary>
    Private Sub SaveDraftLines(lines As List(Of SalesInvoiceLineRecord))
        _draftService.SaveDraftItems(GetDraftId(), DraftTxnType, CurrentUser.UserId, MergeEquivalentLines(If(lines, New List(Of SalesInvoiceLineRecord))))
    End Sub

    Private Sub ClearDraftLines()
        _draftService.ClearDraft(GetDraftId())
    End Sub

    Private Sub ClearSearchResults()
        gvSearchProducts.DataSource = Nothing
        gvSearchProducts.DataBind()
    End Sub

    ''' <summary>
    ''' Parses with the current culture; empty or invalid text yields 0.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim parsedValue As Integer
        Integer.TryParse(value, parsedValue)
        Return parsedValue
    End Function

    ''' <summary>
    ''' Tries the invariant culture first. If the result is 0, whether from a failed parse or a real
    ''' zero, it retries with the current culture, and 0 is returned when both fail.
    ''' </summary>
    Private Function ParseDecimal(value As String) As Decimal
        Dim parsedValue As Decimal
        Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, parsedValue)
        If parsedValue = 0D Then
            Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, parsedValue)
        End If
        Return parsedValue
    End Function

    ''' <summary>
    ''' With stock restriction on, a tracked product with no stock is refused. So is a product whose
    ''' draft line already uses at least the on-hand quantity, for example 5 on hand and a line with
    ''' TotalStockQty 5.
    ''' </summary>
    Private Sub AddProductToDraft(product As SalesProductRecord)
        If RestrictSalesToAvailableQty AndAlso product.TrackInventory AndAlso product.QtyOnHand <= 0D Then
            ShowInvoiceMessage("Only items with available quantity can be added to the cart.", True)
            Return
        End If

        Dim lines = GetDraftLines()
        If RestrictSalesToAvailableQty AndAlso product.TrackInventory Then
            Dim currentDraftLine = lines.FirstOrDefault(Function(item) item.ProductId = product.ProductId)
            If currentDraftLine IsNot Nothing AndAlso currentDraftLine.TotalStockQty >= product.QtyOnHand Then
                ShowInvoiceMessage("Sale quantity cannot be greater than available quantity.", True)
                Return
            End If
        End If

        Dim beforeCount = lines.Count
        ' AddOrIncrementLine changes the list passed in. The policy is applied before saving so
        ' stored discounts are within limits, and its message is not shown here.
        _service.AddOrIncrementLine(lines, product)
        Dim validationMessage As String = Nothing
        ApplyDiscountPolicy(lines, validationMessage)
        SaveDraftLines(lines)
        BindDraft()
        LogDraftEvent("AddItem", beforeCount, lines.Count, "ProductId=" & product.ProductId.ToString(CultureInfo.InvariantCulture))
        ShowInvoiceMessage("Product added to invoice.", False)
    End Sub

    ''' <summary>
    ''' Collapses lines to one per ProductId in first-seen order, regardless of batch, unit or
    ''' expiry. A null list gives an empty list, and null entries are skipped.
    ''' </summary>
    Private Function MergeEquivalentLines(lines As List(Of SalesInvoiceLineRecord)) As List(Of SalesInvoiceLineRecord)
        Dim mergedLines As New List(Of SalesInvoiceLineRecord)()
        If lines Is Nothing Then Return mergedLines

        For Each currentLine In lines
            If currentLine Is Nothing Then Continue For

            Dim normalizedBatchNo = If(currentLine.BatchNo, String.Empty).Trim()
            Dim normalizedSaleUnit = If(currentLine.SaleUnitName, String.Empty).Trim()
            If String.IsNullOrWhiteSpace(normalizedSaleUnit) Then
                normalizedSaleUnit = If(String.IsNullOrWhiteSpace(currentLine.BaseUnitOfMeasure), "Unit", currentLine.BaseUnitOfMeasure.Trim())
            End If
            ' Blank sale units fall back to the base unit or "Unit", and expiry keeps only its
            ' date part.
            Dim normalizedExpiryDate = If(currentLine.ExpiryDate.HasValue, currentLine.ExpiryDate.Value.Date, CType(Nothing, Date?))
            Dim existingLine = mergedLines.FirstOrDefault(Function(item) item.ProductId = currentLine.ProductId)
            ' The first line for a product is kept as the same object with these normalized
            ' values, so its batch, unit, rate and discount win over later duplicates.
            If existingLine Is Nothing Then
                currentLine.BatchNo = normalizedBatchNo
                currentLine.SaleUnitName = normalizedSaleUnit
                currentLine.ExpiryDate = If(currentLine.ExpiryDate.HasValue, normalizedExpiryDate, CType(Nothing, Date?))
                mergedLines.Add(currentLine)
            Else
                ' Later duplicates add quantity and bonus in both base and display terms, and keep
                ' the larger stock and returnable figures. Example: Qty 2 and Qty 3 of one product
                ' become a single line with Qty 5.
                existingLine.Qty += currentLine.Qty
                existingLine.DisplayQty += currentLine.DisplayQty
                existingLine.BonusQty += currentLine.BonusQty
                existingLine.BonusDisplayQty += currentLine.BonusDisplayQty
                existingLine.QtyOnHand = Math.Max(existingLine.QtyOnHand, currentLine.QtyOnHand)
                existingLine.ReturnableQty = Math.Max(existingLine.ReturnableQty, currentLine.ReturnableQty)
            End If
        Next

        Return mergedLines
    End Function

    ''' <summary>
    ''' The draft count is taken before syncing so the log shows the change the sync caused. The
    ''' grid is rebound and totals updated at once, and an error message appears only when a
    ''' discount was clamped.
    ''' </summary>
    Private Sub RecalculateDraftTotals()
        Dim draftCountBefore = GetDraftLines().Count
        Dim lines = SyncDraftFromGridIfPresent()
        Dim validationMessage As String = Nothing
        ApplyDiscountPolicy(lines, validationMessage)
        ' The grid read's message is used when this pass found nothing to clamp, since
        ' ReadLinesFromGrid has already clamped the values this pass sees.
        If String.IsNullOrWhiteSpace(validationMessage) Then validationMessage = _gridValidationMessage
        SaveDraftLines(lines)

        gvInvoiceLines.DataSource = lines
        gvInvoiceLines.DataBind()
        UpdateTotals(lines)
        LogDraftEvent("QtyUpdate", draftCountBefore, lines.Count, "Recalculate totals")
        If Not String.IsNullOrWhiteSpace(validationMessage) Then
            ShowInvoiceMessage(validationMessage, True)
        End If
    End Sub

    ''' <summary>
    ''' Runs on every request so the hidden limits follow the current user and policy.
    ''' </summary>
    Private Sub BindDiscountPolicyValues()
        Dim user = _currentUserService.GetCurrentUser()
        Dim policy = _discountPolicyService.GetPolicy()
        hfUserMaxDiscountPercent.Value = user.MaxSalesDiscountPercent.ToString("0.00", CultureInfo.InvariantCulture)
        hfMinimumMarginPercent.Value = policy.MinimumMarginPercent.ToString("0.00", CultureInfo.InvariantCulture)
    End Sub

    Private Sub BindBranchSettings()
        Dim user = _currentUserService.GetCurrentUser()
        Dim branchSettings = _branchSettingsService.GetCurrentBranchSettings(user)
        ' Missing branch settings mean 0 tax and all three flags off.
        Dim gstPercent = If(branchSettings Is Nothing, 0D, branchSettings.GSTPercentage)
        ShowBatchOnPrint = branchSettings IsNot Nothing AndAlso branchSettings.ShowBatchOnSalesInvoice
        ShowExpiryOnPrint = branchSettings IsNot Nothing AndAlso branchSettings.ShowExpiryOnSalesInvoice
        RestrictSalesToAvailableQty = branchSettings IsNot Nothing AndAlso branchSettings.RestrictSalesToAvailableQty
        Dim loyaltyRule = _service.GetLoyaltyRule(user)
        hfAllowBonusItems.Value = If(user IsNot Nothing AndAlso user.AllowBonusItems, "1", "0")
        hfLoyaltyRedeemValue.Value = loyaltyRule.RedemptionValuePerPoint.ToString("0.00", CultureInfo.InvariantCulture)
        hfGstPercent.Value = gstPercent.ToString("0.00", CultureInfo.InvariantCulture)
        salesTouchGstKpi.Visible = gstPercent > 0D
        ' The header drops trailing zeros, so 17.50 shows as "GST 17.5%". A zero rate hides the
        ' tax figure and shows plain "GST".
        litGstHeader.Text = If(gstPercent > 0D, "GST " & gstPercent.ToString("0.##", CultureInfo.InvariantCulture) & "%", "GST")
    End Sub

    ''' <summary>
    ''' Clamps each line's discount to the allowed percentage and recomputes its per-unit discount.
    ''' validationMessage is reset first, so it is non-empty only when some line was clamped in this
    ''' call.
    ''' </summary>
    Private Sub ApplyDiscountPolicy(lines As List(Of SalesInvoiceLineRecord), ByRef validationMessage As String)
        Dim user = _currentUserService.GetCurrentUser()
        Dim policy = _discountPolicyService.GetPolicy()

        validationMessage = Nothing

        For Each line In lines
            Dim allowedDiscountPercent = GetAllowedDiscountPercent(line, user.MaxSalesDiscountPercent, policy.MinimumMarginPercent)
            If line.DiscountPercent > allowedDiscountPercent Then
                line.DiscountPercent = allowedDiscountPercent
                validationMessage = "Discount higher than cost."
            End If
            ' Example: Rate 100 at 12% gives a per-unit discount of 12.00.
            line.DiscountPerUnit = Math.Round(line.Rate * (line.DiscountPercent / 100D), 2)
        Next
    End Sub

    ''' <summary>
    ''' The cap keeps the price at or above cost plus the minimum margin, but the line's default
    ''' discount is always allowed. Example: purchase 80 with a 10% margin gives a minimum of 88, so
    ''' rate 100 leaves 12% headroom. With a 5% default, 7% remains; a user limit of 10% allows
    ''' those 7%, giving 12%, while a user limit of 3% gives 8%.
    ''' </summary>
    Private Shared Function GetAllowedDiscountPercent(line As SalesInvoiceLineRecord, userMaxDiscountPercent As Decimal, minimumMarginPercent As Decimal) As Decimal
        ' A missing line or a non-positive rate allows no discount.
        If line Is Nothing OrElse line.Rate <= 0D Then Return 0D
        Dim minimumSellPrice = line.PurchasePrice * (1D + (minimumMarginPercent / 100D))
        Dim maxAdditionalDiscountAmount = Math.Max(line.Rate - minimumSellPrice, 0D)
        Dim maxDiscountPercent = If(line.Rate <= 0D, 0D, (maxAdditionalDiscountAmount / line.Rate) * 100D)
        ' When the default already uses all the headroom, or the rate is below the minimum price,
        ' the remaining share is 0 and only the default is returned.
        Dim remainingDiscountPercent = Math.Max(maxDiscountPercent - line.DefaultDiscountPercent, 0D)
        Dim userAllowedAdditionalDiscountPercent = Math.Max(Math.Min(userMaxDiscountPercent, remainingDiscountPercent), 0D)
        Return Math.Round(line.DefaultDiscountPercent + userAllowedAdditionalDiscountPercent, 2)
    End Function

    ''' <summary>
    ''' An empty message keeps only the base class, removing error or success styling.
    ''' </summary>
    Private Sub ShowInvoiceMessage(message As String, isError As Boolean)
        lblInvoiceMessage.Text = message
        lblInvoiceMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Column index 6 is shown only to users allowed bonus items. The count check avoids an
    ''' out-of-range error when fewer columns are defined.
    ''' </summary>
    Private Sub SetBonusColumnVisibility()
        If gvInvoiceLines.Columns.Count > 6 Then
            gvInvoiceLines.Columns(6).Visible = (CurrentUser IsNot Nothing AndAlso CurrentUser.AllowBonusItems)
        End If
    End Sub

    ''' <summary>
    ''' Reads the query values added by the post-save redirect. A positive printId opens the print
    ''' page in a new window with the batch and expiry flags taken from branch settings.
    ''' </summary>
    Private Sub HandleStatusActions()
        If String.Equals(Request.QueryString("status"), "saved", StringComparison.OrdinalIgnoreCase) Then
            ShowInvoiceMessage("Invoice saved successfully.", False)
        End If

        Dim printId As Integer
        If Integer.TryParse(Request.QueryString("printId"), printId) AndAlso printId > 0 Then
            Dim printUrl = ResolveUrl("~/printSalesInvoice.aspx?Id=" & printId.ToString(CultureInfo.InvariantCulture) & "&showBatch=" & If(ShowBatchOnPrint, "1", "0") & "&showExpiry=" & If(ShowExpiryOnPrint, "1", "0"))
            ClientScript.RegisterStartupScript(Me.GetType(), "open-print-window", "window.open('" & printUrl & "','_blank');", True)
        End If
    End Sub

    ''' <summary>
    ''' Empty until EnsureDraftIdAndUrl runs; LogDraftEvent skips logging while it is blank.
    ''' </summary>
    Private Function GetDraftId() As String
        Return hfDraftId.Value
    End Function

    ''' <summary>
    ''' On postbacks the hidden field's id takes precedence over the URL; on a first load the draft
    ''' query value is used. The id the service returns is stored in the hidden field.
    ''' </summary>
    Private Function EnsureDraftIdAndUrl() As Boolean
        If CurrentUser Is Nothing Then Return False
        Dim requestedDraftId = If(Not String.IsNullOrWhiteSpace(hfDraftId.Value), hfDraftId.Value, Request.QueryString("draft"))
        Dim draftId = _draftService.GetOrCreateDraft(DraftTxnType, CurrentUser.UserId, requestedDraftId)
        hfDraftId.Value = draftId
        ' A first load without a draft parameter redirects to the same page with the id added and
        ' returns False, so the id is carried in the URL from then on.
        If Not IsPostBack AndAlso String.IsNullOrWhiteSpace(Request.QueryString("draft")) Then
            Response.Redirect(BuildDraftUrl(draftId), False)
            Context.ApplicationInstance.CompleteRequest()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the page URL with draft first and every other non-blank query key kept and
    ''' URL-encoded; any existing draft key is dropped. Example: "?status=saved&amp;printId=42"
    ''' becomes "?draft=ID&amp;status=saved&amp;printId=42".
    ''' </summary>
    Private Function BuildDraftUrl(draftId As String) As String
        Dim queryPairs As List(Of String) = Request.QueryString.AllKeys.Where(Function(key) Not String.IsNullOrWhiteSpace(key) AndAlso Not String.Equals(key, "draft", StringComparison.OrdinalIgnoreCase)).ToList()
        Dim builder As New StringBuilder(VirtualPathUtility.ToAbsolute("~/SalesInvoiceEntry.aspx"))
        builder.Append("?draft=").Append(HttpUtility.UrlEncode(draftId))
        For Each key In queryPairs
            builder.Append("&").Append(HttpUtility.UrlEncode(key)).Append("=").Append(HttpUtility.UrlEncode(Request.QueryString(key)))
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Appends the postback's event target to the detail, for example "Recalculate totals |
    ''' Target=X". It records this with the counts, page name, session id and postback flag. Any
    ''' exception from logging is caught and ignored so the page action continues.
    ''' </summary>
    Private Sub LogDraftEvent(eventName As String, itemCountBefore As Integer, itemCountAfter As Integer, extraInfo As String)
        If CurrentUser Is Nothing OrElse String.IsNullOrWhiteSpace(GetDraftId()) Then Return
        Try
            Dim eventTarget = Convert.ToString(Request("__EVENTTARGET"), CultureInfo.InvariantCulture)
            Dim detail = extraInfo
            If Not String.IsNullOrWhiteSpace(eventTarget) Then
                detail &= If(String.IsNullOrWhiteSpace(detail), String.Empty, " | ") & "Target=" & eventTarget
            End If
            _draftService.LogDraftEvent(GetDraftId(), DraftTxnType, CurrentUser.UserId, eventName, itemCountBefore, itemCountAfter, detail, "SalesInvoiceEntry.aspx", Session.SessionID, IsPostBack)
        Catch
        End Try
    End Sub

End Class
