' Code-behind for a page where a user with the bonus-view permission runs a bonus calculation or
' loads the current one for a period type, date range and optional salesperson. It shows the
' result in summary and detail grids and keeps a history grid alongside. The first request fills
' the drop-downs, sets the dates to the first of the current month through today and binds
' history. Postbacks skip that setup, so the user's filter choices are still in place when a
' button handler reads them. Both buttons read the same filters through ParseDate and
' ParseNullableInt, pass them with CurrentUser to the bonus service, then hand the returned record
' or Nothing to BindResult and rebind history.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI.WebControls

Partial Public Class BonusCalculationPage
    Inherits AuthenticatedPage

    Private ReadOnly _bonusService As New BonusService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"BONUS_CALCULATION_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Bonus Calculation"
        ' Rebinding on postback would reset the drop-downs and dates to their defaults before the
        ' click handlers read them.
        If IsPostBack Then
            Return
        End If

        BindFilters()
        ' The range always starts on day 1 of today's month, written as yyyy-MM-dd so that
        ' ParseDate can read it back under the invariant culture.
        txtFromDate.Text = New Date(Date.Today.Year, Date.Today.Month, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        BindHistory()
    End Sub

    Protected Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim errorMessage As String = Nothing
        Dim result = _bonusService.RunCalculation(CurrentUser, ddlPeriodType.SelectedValue, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ParseNullableInt(ddlSalesPerson.SelectedValue), txtRemarks.Text, errorMessage)

        ' When the run returns Nothing, the text that errorMessage holds after the call is shown
        ' as the reason.
        If result Is Nothing Then
            lblMessage.Text = errorMessage
            ' Binding Nothing clears the totals and grid rows left over from any earlier result.
            BindResult(Nothing)
            Return
        End If

        lblMessage.Text = "Bonus calculation completed."
        BindResult(result)
        ' History is rebound only after a successful run, so that the new calculation shows in the
        ' history grid.
        BindHistory()
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Dim result = _bonusService.GetCurrentCalculation(CurrentUser, ddlPeriodType.SelectedValue, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ParseNullableInt(ddlSalesPerson.SelectedValue))
        If result Is Nothing Then
            lblMessage.Text = "No current calculation was found for the selected filters."
        Else
            lblMessage.Text = String.Empty
        End If
        BindResult(result)
        BindHistory()
    End Sub

    Private Sub BindFilters()
        ddlPeriodType.Items.Clear()
        ' Choosing this entry sends an empty string as the period type to the service.
        ddlPeriodType.Items.Add(New ListItem("Select period", String.Empty))
        For Each item In _bonusService.GetPeriodTypes()
            ddlPeriodType.Items.Add(New ListItem(item.Name, item.Name))
        Next
        ' This requires GetPeriodTypes to return an item named Monthly, because ListControl throws
        ' when SelectedValue names a value that is not in its Items.
        ddlPeriodType.SelectedValue = "Monthly"

        ddlSalesPerson.Items.Clear()
        ' The empty value becomes Nothing in ParseNullableInt, so the service receives no
        ' salesperson filter.
        ddlSalesPerson.Items.Add(New ListItem("All salesmen", String.Empty))
        For Each item In _bonusService.GetSalesPersonOptions(CurrentUser)
            ddlSalesPerson.Items.Add(New ListItem(item.Name, item.Id.ToString(CultureInfo.InvariantCulture)))
        Next
    End Sub

    Private Sub BindResult(result As BonusCalculationResultRecord)
        ' Empty lists stand in for a missing result, so each Sum below yields 0 and the grids bind
        ' with no rows.
        Dim lines = If(result Is Nothing, New List(Of BonusCalculationLineRecord)(), result.Lines)
        Dim details = If(result Is Nothing, New List(Of BonusCalculationDetailRecord)(), result.Details)

        ' A result can exist without a Header, so both checks show the placeholder text.
        litCalculationId.Text = If(result Is Nothing OrElse result.Header Is Nothing, "-", result.Header.CalculationId.ToString(CultureInfo.InvariantCulture))
        litCalculationMeta.Text = If(result Is Nothing OrElse result.Header Is Nothing,
            "No current snapshot loaded",
            "Created " & If(result.Header.CreatedOn.HasValue, result.Header.CreatedOn.Value.ToString("MM/dd/yyyy HH:mm", CultureInfo.InvariantCulture), "-") & " by " & result.Header.CreatedByName)
        litSalesmanCount.Text = lines.Count.ToString("N0", CultureInfo.InvariantCulture)
        litNetBonusTotal.Text = lines.Sum(Function(item) item.NetBonus).ToString("N2", CultureInfo.InvariantCulture)

        gvSummary.DataSource = lines
        gvSummary.DataBind()
        ' FooterRow can be Nothing, for example when the grid has no footer, so totals are written
        ' only when a footer exists. Cell indexes follow the grid's column order, and cells 5 to 7
        ' are left blank.
        If gvSummary.FooterRow IsNot Nothing Then
            gvSummary.FooterRow.CssClass = "grid-footer-row"
            gvSummary.FooterRow.Cells(0).Text = "Subtotal"
            gvSummary.FooterRow.Cells(1).Text = lines.Sum(Function(item) item.TotalSales).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(2).Text = lines.Sum(Function(item) item.TotalInvoices).ToString("N0", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(3).Text = lines.Sum(Function(item) item.ReturnsAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(4).Text = lines.Sum(Function(item) item.AdjustedSales).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(5).Text = String.Empty
            gvSummary.FooterRow.Cells(6).Text = String.Empty
            gvSummary.FooterRow.Cells(7).Text = String.Empty
            gvSummary.FooterRow.Cells(8).Text = lines.Sum(Function(item) item.GrossBonus).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(9).Text = lines.Sum(Function(item) item.ReturnDeduction).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(10).Text = lines.Sum(Function(item) item.NetBonus).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(11).Text = lines.Sum(Function(item) item.PaidAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvSummary.FooterRow.Cells(12).Text = lines.Sum(Function(item) item.PendingAmount).ToString("N2", CultureInfo.InvariantCulture)
        End If

        gvDetails.DataSource = details
        gvDetails.DataBind()
        ' The detail footer follows the same pattern, with cells 1 and 2 blank and sums from cell
        ' 3 onward.
        If gvDetails.FooterRow IsNot Nothing Then
            gvDetails.FooterRow.CssClass = "grid-footer-row"
            gvDetails.FooterRow.Cells(0).Text = "Subtotal"
            gvDetails.FooterRow.Cells(1).Text = String.Empty
            gvDetails.FooterRow.Cells(2).Text = String.Empty
            gvDetails.FooterRow.Cells(3).Text = details.Sum(Function(item) item.SourceAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvDetails.FooterRow.Cells(4).Text = details.Sum(Function(item) item.BonusAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvDetails.FooterRow.Cells(5).Text = details.Sum(Function(item) item.ReturnDeductionAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvDetails.FooterRow.Cells(6).Text = details.Sum(Function(item) item.NetAmount).ToString("N2", CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Sub BindHistory()
        gvHistory.DataSource = _bonusService.GetCalculationHistory(CurrentUser)
        gvHistory.DataBind()
    End Sub

    Private Shared Function ParseDate(value As String) As Date
        Dim parsed As Date
        ' Parsing uses the invariant culture and keeps only the date part. An empty or unparseable
        ' field silently falls back to today.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed.Date
        End If
        Return Date.Today
    End Function

    Private Shared Function ParseNullableInt(value As String) As Integer?
        Dim parsed As Integer
        ' Only positive integers count as a filter, so "", "0" and "-3" all return Nothing, which
        ' means all salesmen.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
