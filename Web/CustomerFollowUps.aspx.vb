' Lists invoice follow-ups for a date range and keyword, for users holding the follow-up view
' permission. The first load fills in the last 30 days and binds the grid, and each search click
' rebinds it from the current text boxes. BindGrid parses both dates with fallbacks and clears the
' grid if the range is inverted; otherwise it queries the service for the current user.
Imports System.Web.SessionState

Partial Public Class CustomerFollowUpsPage
    Inherits AuthenticatedPage
    Implements IRequiresSessionState

    Private ReadOnly _service As New CustomerFollowUpService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {
                "FOLLOWUP_VIEW"
            }
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Customer Follow Up"

        If Not IsPostBack Then
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' Unparseable text falls back silently, so "abc" as the from date becomes today minus 30
        ' days with no message.
        Dim fromDate = ParseDate(txtFromDate.Text, DateTime.Today.AddDays(-30))
        Dim toDate = ParseDate(txtToDate.Text, DateTime.Today)

        ' Equal dates pass, so a single-day range is allowed.
        If toDate < fromDate Then
            ShowMessage("To date must be greater than or equal to from date.", True)
            ' Clearing the source keeps an earlier search's rows from showing beside the error.
            gvInvoices.DataSource = Nothing
            gvInvoices.DataBind()
            Exit Sub
        End If

        gvInvoices.DataSource = _service.GetInvoiceFollowUps(CurrentUser, fromDate, toDate, txtKeyword.Text)
        gvInvoices.DataBind()
        ' An empty message resets the label to the base style, hiding any earlier error.
        ShowMessage(String.Empty, False)
    End Sub

    Private Function ParseDate(value As String, fallbackValue As Date) As Date
        Dim parsedDate As Date

        If Date.TryParse(value, parsedDate) Then
            Return parsedDate
        End If

        Return fallbackValue
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
