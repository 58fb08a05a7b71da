' Code-behind for a page that records, edits, deletes and lists customer investments. On the first
' request it fills the dropdowns, sets the date boxes to today (the filter range to the last 30
' days) and binds the grid. Save and delete read the form into a CustomerInvestmentRecord or an id
' and pass it, with CurrentUser, to one service instance; on success they reset the form and
' rebind the grid. Clicking a grid row's edit command loads a record back into the form. The
' parsing helpers turn blank or bad text into 0, Nothing or today instead of throwing.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class CustomerInvestmentsPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' One service per page instance; every data call below passes CurrentUser along with its other
    ''' arguments.
    ''' </summary>
    Private ReadOnly _service As New CustomerInvestmentService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"CUSTOMER_INVESTMENT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Page.Title = "Customer Investments"

        ' Setup runs only on the first request, because BindFilters clears and refills the lists
        ' and would lose the user's selections before click handlers read them.
        If Not IsPostBack Then
            BindFilters()
            txtInvestmentDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtPeriodStartDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtPeriodEndDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            ' The filter range defaults to 30 days before today through today.
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            ' Index 0 of the type list is the empty prompt, so this disables and empties the
            ' custom type box at start.
            ToggleCustomType()
            BindGrid()
        End If
    End Sub

    Protected Sub ddlInvestmentType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ddlInvestmentType.SelectedIndexChanged
        ToggleCustomType()
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim errorMessage As String = Nothing
        Dim newId As Integer
        ' Nothing is validated on this page: an empty hidden id or blank amount becomes 0, a bad
        ' investment date becomes today, and bad period dates become Nothing.
        Dim record As New CustomerInvestmentRecord With {
            .InvestmentId = ParseInt(hfInvestmentId.Value),
            .AccountId = ParseInt(ddlCustomer.SelectedValue),
            .InvestmentDate = ParseDateValue(txtInvestmentDate.Text),
            .PeriodStartDate = ParseNullableDate(txtPeriodStartDate.Text),
            .PeriodEndDate = ParseNullableDate(txtPeriodEndDate.Text),
            .InvestmentTypeKey = ddlInvestmentType.SelectedValue,
            .CustomTypeName = txtCustomType.Text.Trim(),
            .BenchmarkId = ParseInt(ddlBenchmark.SelectedValue),
            .InvestedAmount = ParseDecimal(txtAmount.Text),
            .ReferenceNo = txtReferenceNo.Text.Trim(),
            .Remarks = txtRemarks.Text.Trim()
            }

        ' On success ClearForm also empties the hidden id, so the next save starts without the
        ' previous record's id.
        If _service.SaveInvestment(CurrentUser, record, newId, errorMessage) Then
            lblMessage.CssClass = "status-message status-success"
            lblMessage.Text = "Customer investment saved successfully."
            ClearForm()
            BindGrid()
        Else
            lblMessage.CssClass = "status-message status-error"
            lblMessage.Text = errorMessage
        End If
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ClearForm()
    End Sub

    Protected Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        Dim errorMessage As String = Nothing
        ' With no row loaded the id is 0; the reason text is passed untrimmed, unlike the saved
        ' text fields.
        If _service.DeleteInvestment(CurrentUser, ParseInt(hfInvestmentId.Value), txtDeleteReason.Text, errorMessage) Then
            lblMessage.CssClass = "status-message status-success"
            lblMessage.Text = "Customer investment deleted successfully."
            ClearForm()
            BindGrid()
        Else
            lblMessage.CssClass = "status-message status-error"
            lblMessage.Text = errorMessage
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub gvInvestments_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvInvestments.RowCommand
        ' Any other grid command is ignored; the name match is case-insensitive.
        If Not String.Equals(e.CommandName, "EditInvestment", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        Dim investmentId = ParseInt(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture))
        Dim record = _service.GetInvestmentById(CurrentUser, investmentId)
        ' An id the service does not return leaves the form as it was, with no message.
        If record Is Nothing Then
            Return
        End If

        hfInvestmentId.Value = record.InvestmentId.ToString(CultureInfo.InvariantCulture)
        ddlCustomer.SelectedValue = record.AccountId.ToString(CultureInfo.InvariantCulture)
        txtInvestmentDate.Text = record.InvestmentDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ' A record without period dates shows the investment date in both boxes, so saving it
        ' again sends that date rather than Nothing.
        txtPeriodStartDate.Text = record.PeriodStartDate.GetValueOrDefault(record.InvestmentDate).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtPeriodEndDate.Text = record.PeriodEndDate.GetValueOrDefault(record.InvestmentDate).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ddlInvestmentType.SelectedValue = record.InvestmentTypeKey
        txtCustomType.Text = record.CustomTypeName

        ' Setting SelectedValue to a value absent from the list raises an exception, so an id of 0
        ' or one no longer offered falls back to the prompt item.
        If record.BenchmarkId > 0 AndAlso ddlBenchmark.Items.FindByValue(record.BenchmarkId.ToString(CultureInfo.InvariantCulture)) IsNot Nothing Then
            ddlBenchmark.SelectedValue = record.BenchmarkId.ToString(CultureInfo.InvariantCulture)
        Else
            ddlBenchmark.SelectedIndex = 0
        End If

        ' Written with two decimals in the invariant culture, e.g. 1234.5 shows as "1234.50",
        ' which ParseDecimal's first attempt reads back.
        txtAmount.Text = record.InvestedAmount.ToString("0.00", CultureInfo.InvariantCulture)
        txtReferenceNo.Text = record.ReferenceNo
        txtRemarks.Text = record.Remarks
        ' This runs after the custom name is filled in, so a record whose type is not CUSTOM has
        ' that name cleared from the box.
        ToggleCustomType()
    End Sub

    Private Sub BindFilters()
        ' Each list starts with an empty-valued prompt, which ClearForm selects through index 0.
        BindLookup(ddlCustomer, _service.GetCustomerOptions(CurrentUser), "Select customer")
        BindLookup(ddlFilterCustomer, _service.GetCustomerOptions(CurrentUser), "All customers")
        BindLookup(ddlBenchmark, _service.GetBenchmarkOptions(CurrentUser, False), "Use customer/default benchmark")

        ddlInvestmentType.Items.Clear()
        ddlInvestmentType.Items.Add(New ListItem("Select type", String.Empty))
        ddlFilterType.Items.Clear()
        ddlFilterType.Items.Add(New ListItem("All types", String.Empty))
        ' Both type dropdowns get the same items after their own prompt.
        For Each item In _service.GetInvestmentTypes()
            ddlInvestmentType.Items.Add(New ListItem(item.Text, item.Value))
            ddlFilterType.Items.Add(New ListItem(item.Text, item.Value))
        Next
    End Sub

    Private Sub BindGrid()
        ' Blank or bad filter dates become Nothing, the "All customers" prompt becomes Nothing
        ' through ParseNullableInt, and the "All types" prompt passes an empty string.
        gvInvestments.DataSource = _service.GetInvestments(
            CurrentUser,
            ParseNullableDate(txtFromDate.Text),
            ParseNullableDate(txtToDate.Text),
            ParseNullableInt(ddlFilterCustomer.SelectedValue),
            ddlFilterType.SelectedValue)
        gvInvestments.DataBind()
    End Sub

    Private Sub ToggleCustomType()
        ' The CUSTOM match ignores case; clearing the text when disabled stops a stale custom name
        ' being saved with another type.
        txtCustomType.Enabled = String.Equals(ddlInvestmentType.SelectedValue, "CUSTOM", StringComparison.OrdinalIgnoreCase)
        If Not txtCustomType.Enabled Then
            txtCustomType.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Restores the form to its first-load defaults but leaves the filter fields and grid
    ''' untouched.
    ''' </summary>
    Private Sub ClearForm()
        hfInvestmentId.Value = String.Empty
        ddlCustomer.SelectedIndex = 0
        txtInvestmentDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtPeriodStartDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtPeriodEndDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        ddlInvestmentType.SelectedIndex = 0
        txtCustomType.Text = String.Empty
        ddlBenchmark.SelectedIndex = 0
        txtAmount.Text = "0.00"
        txtReferenceNo.Text = String.Empty
        txtRemarks.Text = String.Empty
        txtDeleteReason.Text = String.Empty
        ToggleCustomType()
    End Sub

    ''' <summary>
    ''' Ids are written with the invariant culture so ParseInt can read the selected value back.
    ''' </summary>
    Private Shared Sub BindLookup(ByVal dropdown As DropDownList, ByVal items As IEnumerable(Of LookupItemRecord), ByVal prompt As String)
        dropdown.Items.Clear()
        dropdown.Items.Add(New ListItem(prompt, String.Empty))
        For Each item In items
            dropdown.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    ''' <summary>
    ''' The invariant culture without group separators is tried first, then the current culture,
    ''' then the invariant culture with group separators, e.g. "1,234.50" gives 1234.50. Text none
    ''' of these can parse becomes 0.
    ''' </summary>
    Private Shared Function ParseDecimal(ByVal value As String) As Decimal
        Dim result As Decimal
        If Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, result) Then Return result
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, result) Then Return result
        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.InvariantCulture, result) Then Return result
        Return 0D
    End Function

    Private Shared Function ParseInt(ByVal value As String) As Integer
        Dim result As Integer
        ' NumberStyles.Integer allows surrounding spaces and a sign but no group separators, so
        ' "1,000" and out-of-range values both give 0.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, result) Then
            Return result
        End If
        Return 0
    End Function

    Private Shared Function ParseNullableInt(ByVal value As String) As Integer?
        Dim parsed = ParseInt(value)
        ' Zero and negatives both mean no value, e.g. "" gives 0 and then Nothing, and "-3" also
        ' gives Nothing.
        If parsed > 0 Then Return parsed
        Return Nothing
    End Function

    Private Shared Function ParseNullableDate(ByVal value As String) As Date?
        Dim result As Date
        ' The yyyy-MM-dd text this page writes parses back here; empty or unreadable text gives
        ' Nothing.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
            Return result
        End If
        Return Nothing
    End Function

    Private Shared Function ParseDateValue(ByVal value As String) As Date
        ' Falls back to today's date when the text cannot be parsed.
        Return ParseNullableDate(value).GetValueOrDefault(Date.Today)
    End Function
End Class
