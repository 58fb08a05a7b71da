' Shows a bonus calculation snapshot for a chosen period type, date range and optional
' salesperson, and declares one permission key the page requires. On first load it fills the
' filter controls and sets the range from the first of the current month to today; postbacks keep
' whatever the user entered. Clicking load parses the filters, asks the bonus service for the
' current calculation, fills the header and totals, binds lines and details, then fetches payments
' in a separate call with the same filters. When no calculation is returned, every grid and total
' is reset.
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Reports_BonusReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _bonusService As BonusService = New BonusService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"BONUS_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Title = "Bonus Report"

        If Not Me.IsPostBack Then
            Me.ddlPeriodType.Items.Add(New ListItem("Daily", "Daily"))
            Me.ddlPeriodType.Items.Add(New ListItem("Weekly", "Weekly"))
            Me.ddlPeriodType.Items.Add(New ListItem("Monthly", "Monthly"))
            Me.ddlPeriodType.SelectedValue = "Monthly"

            ' The empty value stands for all salesmen; ParseNullableInt turns it into Nothing, so
            ' no salesperson filter is sent.
            Me.ddlSalesPerson.Items.Add(New ListItem("All salesmen", String.Empty))
            For Each Item As LookupItemRecord In Me._bonusService.GetSalesPersonOptions(Me.CurrentUser)
                Me.ddlSalesPerson.Items.Add(New ListItem(Item.Name, Item.Id.ToString(CultureInfo.InvariantCulture)))
            Next

            ' For example, if today is the 17th, the range runs from the 1st to the 17th of this
            ' month.
            Me.txtFromDate.Text = New DateTime(DateTime.Today.Year, DateTime.Today.Month, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            Me.txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If
    End Sub

    Protected Sub btnLoad_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnLoad.Click
        Dim snapshot As BonusCalculationResultRecord = Me._bonusService.GetCurrentCalculation(Me.CurrentUser, Me.ddlPeriodType.SelectedValue, ParseDate(Me.txtFromDate.Text), ParseDate(Me.txtToDate.Text), ParseNullableInt(Me.ddlSalesPerson.SelectedValue))
        ' Binding Nothing empties the grids, so rows from an earlier load are not left showing
        ' under the message.
        If snapshot Is Nothing Then
            Me.lblMessage.Text = "No bonus calculation found for the selected filters."
            Me.gvSummary.DataSource = Nothing
            Me.gvSummary.DataBind()
            Me.gvDetails.DataSource = Nothing
            Me.gvDetails.DataBind()
            Me.gvPayments.DataSource = Nothing
            Me.gvPayments.DataBind()
            Me.litCalculationId.Text = "-"
            Me.litCalculationMeta.Text = "No current snapshot loaded"
            Me.litNetPayable.Text = "0.00"
            Me.litPaidAmount.Text = "0.00"
            Return
        End If

        Me.lblMessage.Text = String.Empty
        Me.litCalculationId.Text = snapshot.Header.CalculationId.ToString(CultureInfo.InvariantCulture)
        Me.litCalculationMeta.Text = "Created " & If(snapshot.Header.CreatedOn.HasValue, snapshot.Header.CreatedOn.Value.ToString("MM/dd/yyyy HH:mm", CultureInfo.InvariantCulture), "-") & " by " & snapshot.Header.CreatedByName

        ' Totals are summed from the lines rather than read from the header; an empty Lines
        ' collection gives 0.
        Dim netPayable As Decimal = snapshot.Lines.Sum(Function(line As BonusCalculationLineRecord) line.NetBonus)
        Dim paidAmount As Decimal = snapshot.Lines.Sum(Function(line As BonusCalculationLineRecord) line.PaidAmount)

        ' Invariant N2 adds group separators and two decimals, so 1234.5 shows as 1,234.50.
        Me.litNetPayable.Text = netPayable.ToString("N2", CultureInfo.InvariantCulture)
        Me.litPaidAmount.Text = paidAmount.ToString("N2", CultureInfo.InvariantCulture)

        Me.gvSummary.DataSource = snapshot.Lines
        Me.gvSummary.DataBind()

        Me.gvDetails.DataSource = snapshot.Details
        Me.gvDetails.DataBind()

        ' The filters are parsed again from the same control text, so the payments match the
        ' snapshot's filters.
        Me.gvPayments.DataSource = Me._bonusService.GetBonusPayments(Me.CurrentUser, Me.ddlPeriodType.SelectedValue, ParseDate(Me.txtFromDate.Text), ParseDate(Me.txtToDate.Text), ParseNullableInt(Me.ddlSalesPerson.SelectedValue))
        Me.gvPayments.DataBind()
    End Sub

    Private Shared Function ParseDate(ByVal value As String) As DateTime
        Dim dateValue As DateTime
        ' Empty or unreadable text falls back to today instead of failing, and any time part is
        ' dropped.
        If DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, dateValue) Then
            Return dateValue.Date
        End If
        Return DateTime.Today
    End Function

    Private Shared Function ParseNullableInt(ByVal value As String) As Integer?
        Dim parsed As Integer
        ' Zero, negative or non-numeric text, including the empty all-salesmen value, gives
        ' Nothing.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
