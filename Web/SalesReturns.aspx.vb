' Shows a filtered history of sales return invoices to users who hold the return-view permission.
' On first load the date range defaults to the last 30 days and the grid is bound. The filter
' button rebinds using the current text boxes. Each bind fetches rows from the invoice service,
' then writes a summed Total into the grid footer.
Option Strict On
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq
Imports System.Web.UI.WebControls

Public Class SalesReturnsPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblHistoryMessage As Global.System.Web.UI.WebControls.Label
    Protected WithEvents txtFromDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtToDate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents txtSearch As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btnApplyFilters As Global.System.Web.UI.WebControls.Button
    Protected WithEvents gvReturns As Global.System.Web.UI.WebControls.GridView

    Private ReadOnly _service As New SalesInvoiceService()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"SALES_RETURN_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Title = "Sales Returns"

        If Not IsPostBack Then
            ' The invariant culture keeps the yyyy-MM-dd text fixed whatever the server culture
            ' is, so ParseDate can read it back on postback.
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindReturns()
        End If
    End Sub

    Protected Sub btnApplyFilters_Click(sender As Object, e As EventArgs) Handles btnApplyFilters.Click
        BindReturns()
    End Sub

    Private Sub BindReturns()
        ' The second argument is whether the user may void sales; dates that fail to parse are
        ' passed as Nothing.
        Dim returns = _service.GetReturnInvoiceHistory(
            CurrentUser,
            CanDeleteReturn(),
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            txtSearch.Text)

        gvReturns.DataSource = returns
        gvReturns.DataBind()
        PopulateFooter(returns)
    End Sub

    Private Sub PopulateFooter(rows As IEnumerable(Of Object))
        ' With no footer row there is nothing to fill, so the subtotal is skipped.
        If gvReturns.FooterRow Is Nothing Then
            Return
        End If

        ' Each row must expose a public Total property that converts to Decimal; it is read by
        ' reflection, so rows with Totals 10.50 and 4.25 give 14.75.
        Dim totalAmount = rows.Cast(Of Object)().Sum(
            Function(item) Convert.ToDecimal(item.GetType().GetProperty("Total").GetValue(item, Nothing), CultureInfo.InvariantCulture))

        gvReturns.FooterRow.CssClass = "grid-footer-row"
        gvReturns.FooterRow.Cells(0).Text = "Subtotal"
        ' The label cell spans four columns, so cells 1 to 3 are hidden to keep the total under
        ' column 4; this needs at least eight footer cells.
        gvReturns.FooterRow.Cells(0).ColumnSpan = 4

        For index As Integer = 1 To 3
            gvReturns.FooterRow.Cells(index).Visible = False
        Next

        gvReturns.FooterRow.Cells(4).Text = totalAmount.ToString("N2", CultureInfo.InvariantCulture)
        gvReturns.FooterRow.Cells(5).Text = String.Empty
        gvReturns.FooterRow.Cells(6).Text = String.Empty
        gvReturns.FooterRow.Cells(7).Text = String.Empty
    End Sub

    Private Function CanDeleteReturn() As Boolean
        Return CurrentUser IsNot Nothing AndAlso CurrentUser.HasPermission("SALES_VOID")
    End Function

    Private Shared Function ParseDate(value As String) As DateTime?
        Dim parsed As DateTime
        ' TryParse uses the current culture; empty or invalid text gives Nothing rather than an
        ' error.
        If DateTime.TryParse(value, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function
End Class
