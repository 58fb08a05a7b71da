' Shows per-user performance figures for a date range and an optional user, with a footer of
' column totals. On the first request it fills the user filter, defaults the range to the last 30
' days and binds the grid. The load button rebinds with the current filters, and clear empties
' them before rebinding. Filter text is turned into nullable values, so blank or unparseable input
' reaches the reporting service as Nothing.
Partial Class Reports_StaffPerformancePage
    Inherits AuthenticatedPage

    Private ReadOnly _reportingService As New ReportingService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"CASHIER_PERFORMANCE_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Cashier Performance Report"

        ' The user list is built only once, and later postbacks keep it through view state.
        If Not IsPostBack Then
            BindFilters()
            ' Uses the invariant yyyy-MM-dd format so that ParseDate, which also uses the
            ' invariant culture, can read the value back.
            txtFromDate.Text = System.DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
            txtToDate.Text = System.DateTime.Today.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        ' Index 0 is the "All users" item from BindFilters, whose empty value becomes Nothing in
        ' ParseInt.
        ddlUser.SelectedIndex = 0
        BindGrid()
    End Sub

    Private Sub BindFilters()
        ddlUser.Items.Clear()
        ddlUser.Items.Add(New System.Web.UI.WebControls.ListItem("All users", String.Empty))
        For Each userItem As LookupItemRecord In _reportingService.GetSalesUserOptions(CurrentUser)
            ddlUser.Items.Add(New System.Web.UI.WebControls.ListItem(userItem.Name, userItem.Id.ToString(System.Globalization.CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindGrid()
        Dim performance As List(Of StaffPerformanceRecord) = _reportingService.GetStaffPerformance(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ParseInt(ddlUser.SelectedValue))
        gvStaff.DataSource = performance
        gvStaff.DataBind()

        ' FooterRow can be Nothing, so totals are written only when the grid created a footer.
        If gvStaff.FooterRow IsNot Nothing Then
            gvStaff.FooterRow.CssClass = "grid-footer-row"
            ' Footer cells are addressed by position, so reordering the grid's columns means
            ' updating these indexes.
            gvStaff.FooterRow.Cells(0).Text = String.Empty
            gvStaff.FooterRow.Cells(1).Text = "Subtotal"
            ' N0 in the invariant culture adds thousands separators, so 1234 becomes "1,234".
            gvStaff.FooterRow.Cells(2).Text = performance.Sum(Function(item) item.InvoiceCount).ToString("N0", System.Globalization.CultureInfo.InvariantCulture)
            gvStaff.FooterRow.Cells(3).Text = performance.Sum(Function(item) item.SalesAmount).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
            gvStaff.FooterRow.Cells(4).Text = String.Empty
            gvStaff.FooterRow.Cells(5).Text = performance.Sum(Function(item) item.DiscountAmount).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
            gvStaff.FooterRow.Cells(6).Text = performance.Sum(Function(item) item.ReturnAmount).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsedDate As Date

        If Date.TryParse(value, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, parsedDate) Then
            Return parsedDate
        End If

        Return Nothing
    End Function

    Private Shared Function ParseInt(value As String) As Integer?
        Dim parsedValue As Integer

        ' Zero and negative numbers also become Nothing. For example, "0" gives Nothing and "12"
        ' gives 12.
        If Integer.TryParse(value, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, parsedValue) AndAlso parsedValue > 0 Then
            Return parsedValue
        End If

        Return Nothing
    End Function
End Class
