' Shows the system error log to users who hold the SYSTEM_ERROR_LOG_VIEW permission. The first
' load fills the date boxes with a window from seven days ago through today and binds the grid.
' Each search click rebinds the grid with the current date and keyword values.
Imports System.Globalization

Public Class Reports_SystemErrorsPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Private ReadOnly _service As New SystemErrorLogService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            ' This is the only permission key the page requires from AuthenticatedPage.
            Return {"SYSTEM_ERROR_LOG_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "System Errors"
        If IsPostBack Then
            Return
        End If
        ' The invariant yyyy-MM-dd format keeps these defaults readable by ParseDate on postback.
        txtFromDate.Text = DateTime.Today.AddDays(-7).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        BindGrid()
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        Dim rows = _service.GetLogs(CurrentUser, ParseDate(txtFromDate.Text), ParseDate(txtToDate.Text), txtKeyword.Text)
        gvErrors.DataSource = rows
        gvErrors.DataBind()
        lblMessage.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Text that fails to parse, such as an empty box, becomes Nothing, so GetLogs gets no value
    ''' for that bound.
    ''' </summary>
    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        If Date.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then
            Return parsed
        End If
        Return Nothing
    End Function
End Class
