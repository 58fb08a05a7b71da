' Shows a filterable grid of payroll records to users holding REPORTS_VIEW, with a footer subtotal
' of net amounts. On first load the date boxes default to the last 30 days. Search and clear both
' go through BindGrid, which parses the dates and asks PayrollService for history scoped by the
' current user and by admin-type role. BindGrid then rewrites the footer.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Reports_PayrollRegistersPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New PayrollService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"REPORTS_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Payroll Registers"
        ' Runs on every request, postbacks included, so the schema check always precedes the
        ' history query.
        _service.EnsureSchema()

        If Not IsPostBack Then
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Protected Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' Cleared boxes parse to Nothing, so both date arguments reach GetPayrollHistory as
        ' Nothing.
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim fromDate = ParseDate(txtFromDate.Text)
        Dim toDate = ParseDate(txtToDate.Text)
        Dim records = _service.GetPayrollHistory(CurrentUser, CanAdminister(), fromDate, toDate, txtSearch.Text)
        gvPayrolls.DataSource = records
        gvPayrolls.DataBind()

        If gvPayrolls.FooterRow IsNot Nothing Then
            gvPayrolls.FooterRow.CssClass = "grid-footer-row"
            gvPayrolls.FooterRow.Cells(0).Text = "Subtotal"
            ' Cell 0 spans eight columns, so cells 1 to 7 are hidden to keep the row width,
            ' leaving cell 8 under the net column.
            gvPayrolls.FooterRow.Cells(0).ColumnSpan = 8
            For i As Integer = 1 To 7
                gvPayrolls.FooterRow.Cells(i).Visible = False
            Next
            ' Net amounts of 1200.5 and 300 show as "1,500.50". An empty list sums to "0.00".
            gvPayrolls.FooterRow.Cells(8).Text = records.Sum(Function(item) item.NetAmount).ToString("N2", CultureInfo.InvariantCulture)
            gvPayrolls.FooterRow.Cells(9).Text = String.Empty
            gvPayrolls.FooterRow.Cells(10).Text = String.Empty
        End If
    End Sub

    Private Function CanAdminister() As Boolean
        ' False when no user is signed in.
        Return CurrentUser IsNot Nothing AndAlso (
            CurrentUser.HasRole("Admin") OrElse
            CurrentUser.HasRole("Administrator") OrElse
            CurrentUser.HasRole("CEO"))
    End Function

    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        ' Accepts the yyyy-MM-dd text written on first load. Blank or unparseable input returns
        ' Nothing instead of throwing.
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
