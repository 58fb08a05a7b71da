' Shows a loyalty report for a date range, and declares the permission key the page requires. On
' the first load it fills the range with the last month up to today and binds at once; later binds
' run only when the load button is clicked, using whatever dates are in the boxes. BindReport
' parses both boxes, then fills four summary literals and two grids from the service.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI.WebControls

Partial Class Reports_LoyaltyReportsPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New LoyaltyService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"LOYALTY_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Loyalty Reports"

        If Not IsPostBack Then
            ' The invariant yyyy-MM-dd text is read back by ParseDate with the same culture, so
            ' the defaults round-trip.
            txtFromDate.Text = DateTime.Today.AddMonths(-1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindReport()
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        BindReport()
    End Sub

    Private Sub BindReport()
        ' An empty or unreadable box gives Nothing, which is passed on to the service unchanged.
        Dim fromDate = ParseDate(txtFromDate.Text)
        Dim toDate = ParseDate(txtToDate.Text)
        Dim summary = _service.GetActivitySummary(CurrentUser, fromDate, toDate)
        litCustomers.Text = summary.TotalCustomersWithPoints.ToString("N0", CultureInfo.InvariantCulture)
        litEarned.Text = summary.TotalPointsEarned.ToString("N2", CultureInfo.InvariantCulture)
        litRedeemed.Text = summary.TotalPointsRedeemed.ToString("N2", CultureInfo.InvariantCulture)
        litLiability.Text = summary.OutstandingLiabilityAmount.ToString("N2", CultureInfo.InvariantCulture)

        ' This grid ignores the date range, and only the first 20 rows come back in whatever order
        ' GetBalances returns.
        gvTopCustomers.DataSource = _service.GetBalances(CurrentUser, Nothing).Take(20).ToList()
        gvTopCustomers.DataBind()

        ' At most 200 ledger rows are shown, however many fall in the range.
        gvActivity.DataSource = _service.GetLedger(CurrentUser, fromDate, toDate, Nothing, Nothing).Take(200).ToList()
        gvActivity.DataBind()
    End Sub

    Private Shared Function ParseDate(value As String) As DateTime?
        Dim parsed As DateTime
        If DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        ' Because the return type is nullable, this yields no value rather than DateTime.MinValue.
        Return Nothing
    End Function
End Class
