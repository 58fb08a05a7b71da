' Shows bonus calculation lines in a grid for a user holding the report permission. On the first
' request the page fills the period, salesperson and date fields with defaults. The load button
' parses those fields, asks the bonus service for the current calculation and binds its lines to
' the grid. Unreadable input falls back to defaults instead of raising errors.
Imports System
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Reports_SalesmanBonusReportPage
    Inherits AuthenticatedPage

    Private ReadOnly _bonusService As New BonusService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SALESMAN_BONUS_REPORT_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Salesman Performance Report"
        ' Defaults are filled only on the first request, so postbacks keep the user's choices.
        If Not IsPostBack Then
            ddlPeriodType.Items.Add(New ListItem("Daily", "Daily"))
            ddlPeriodType.Items.Add(New ListItem("Weekly", "Weekly"))
            ddlPeriodType.Items.Add(New ListItem("Monthly", "Monthly"))
            ddlPeriodType.SelectedValue = "Monthly"

            ' The empty value becomes Nothing in ParseNullableInt, which means no salesperson
            ' filter.
            ddlSalesPerson.Items.Add(New ListItem("All salesmen", String.Empty))
            For Each salesPerson In _bonusService.GetSalesPersonOptions(CurrentUser)
                ddlSalesPerson.Items.Add(New ListItem(salesPerson.Name, salesPerson.Id.ToString(CultureInfo.InvariantCulture)))
            Next

            ' The from date starts on the 1st of the current month and the to date is today.
            txtFromDate.Text = New Date(Date.Today.Year, Date.Today.Month, 1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        End If
    End Sub

    Protected Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Dim calculation = _bonusService.GetCurrentCalculation(CurrentUser, ddlPeriodType.SelectedValue, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), ParseNullableInt(ddlSalesPerson.SelectedValue))
        ' When no calculation is found, an empty list is bound so the grid clears instead of
        ' keeping earlier rows.
        Dim lines = If(calculation Is Nothing, New List(Of BonusCalculationLineRecord)(), calculation.Lines)
        If calculation Is Nothing Then
            lblMessage.Text = "No bonus calculation found for the selected filters."
        Else
            lblMessage.Text = String.Empty
        End If

        gvPerformance.DataSource = lines
        gvPerformance.DataBind()
    End Sub

    Private Shared Function ParseDate(value As String) As Date
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed.Date
        End If
        ' Empty or unparseable text becomes today. For example, a blank from date narrows the
        ' range to end on today.
        Return Date.Today
    End Function

    Private Shared Function ParseNullableInt(value As String) As Integer?
        Dim parsed As Integer
        ' Zero, negative and non-numeric values all give Nothing, which is the same as "All
        ' salesmen".
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, parsed) AndAlso parsed > 0 Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
