' Code-behind for a page where users list customer investment benchmarks, load one into a form for
' editing and save it. The grid is bound on first load and again after each successful save. The
' edit grid command copies a record into the form, keeping its id in a hidden field. Save rebuilds
' a record from the form and passes it to the service. An empty hidden field parses to id 0.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Globalization
Imports System.Web.UI.WebControls

Partial Public Class Setup_CustomerInvestmentBenchmarkPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' One service instance per page object, shared by every handler below.
    ''' </summary>
    Private ReadOnly _service As New CustomerInvestmentService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"CUSTOMER_INVESTMENT_BENCHMARK_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Title = "Customer Investment Benchmark"

        ' Postbacks skip binding here, because save rebinds itself after a successful write.
        If Not IsPostBack Then
            BindGrid()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Unparseable text becomes 0 rather than an error: an empty id gives 0, and a bad multiple
        ' gives 0D.
        Dim record As New CustomerInvestmentBenchmarkRecord() With {
            .BenchmarkId = ParseInt(hfBenchmarkId.Value),
            .BenchmarkName = txtBenchmarkName.Text.Trim(),
            .ExpectedSalesMultiple = ParseDecimal(txtExpectedMultiple.Text),
            .IsDefault = chkIsDefault.Checked,
            .IsActive = chkIsActive.Checked
        }

        Dim newId As Integer
        Dim errorMessage As String = Nothing

        ' On failure the form keeps the user's input, and the service's message is shown
        ' unchanged.
        If _service.SaveBenchmark(CurrentUser, record, newId, errorMessage) Then
            ' ClearForm blanks the message label, so the success text must be set after this call.
            ClearForm()
            lblMessage.CssClass = "status-message status-success"
            lblMessage.Text = "Customer investment benchmark saved successfully."
            BindGrid()
        Else
            lblMessage.CssClass = "status-message status-error"
            lblMessage.Text = errorMessage
        End If
    End Sub

    Protected Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        ClearForm()
    End Sub

    Protected Sub gvBenchmarks_RowCommand(ByVal sender As Object, ByVal e As GridViewCommandEventArgs) Handles gvBenchmarks.RowCommand
        ' Any other grid command is ignored.
        If Not String.Equals(e.CommandName, "EditBenchmark", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        ' A non-numeric argument becomes id 0. If the service returns Nothing, the form is left
        ' untouched.
        Dim record As CustomerInvestmentBenchmarkRecord = _service.GetBenchmarkById(CurrentUser, ParseInt(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture)))
        If record Is Nothing Then
            Return
        End If

        ' Storing the id here ties the next save to this record until the form is cleared.
        hfBenchmarkId.Value = record.BenchmarkId.ToString(CultureInfo.InvariantCulture)
        txtBenchmarkName.Text = record.BenchmarkName
        ' Invariant "0.####" keeps the four decimals stored and drops trailing zeros, so 2.50 shows
        ' as "2.5", 2.00 as "2" and 1.125 as "1.125".
        txtExpectedMultiple.Text = record.ExpectedSalesMultiple.ToString("0.####", CultureInfo.InvariantCulture)
        chkIsDefault.Checked = record.IsDefault
        chkIsActive.Checked = record.IsActive
    End Sub

    Private Sub BindGrid()
        gvBenchmarks.DataSource = _service.GetBenchmarks(CurrentUser, True)
        gvBenchmarks.DataBind()
    End Sub

    Private Sub ClearForm()
        hfBenchmarkId.Value = String.Empty
        txtBenchmarkName.Text = String.Empty
        ' "2.00" reads back through the invariant parse as 2.
        txtExpectedMultiple.Text = "2.00"
        chkIsDefault.Checked = False
        ' New entries start as active and not default.
        chkIsActive.Checked = True
        lblMessage.Text = String.Empty
        lblMessage.CssClass = "status-message"
    End Sub

    Private Shared Function ParseDecimal(ByVal value As String) As Decimal
        Dim result As Decimal
        ' The invariant culture, without thousands separators, is tried first so the "0.####" text
        ' written on edit always reads back, e.g. "2.5" gives 2.5; only then is the user's culture
        ' tried. Input neither accepts becomes 0 and is still passed to the service.
        If Decimal.TryParse(value, NumberStyles.Any And Not NumberStyles.AllowThousands, CultureInfo.InvariantCulture, result) Then
            Return result
        End If

        If Decimal.TryParse(value, NumberStyles.Any, CultureInfo.CurrentCulture, result) Then
            Return result
        End If

        Return 0D
    End Function

    Private Shared Function ParseInt(ByVal value As String) As Integer
        Dim result As Integer
        ' NumberStyles.Integer allows surrounding whitespace and a leading sign. Empty,
        ' non-numeric or overflowing text such as "99999999999" falls through to 0.
        If Integer.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, result) Then
            Return result
        End If

        Return 0
    End Function

End Class
