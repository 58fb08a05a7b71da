' Shows a web page that lists sales invoices filtered by a date range and search text, and lets
' users with the void permission soft-delete them. On the first request, Page_Load fills in a
' 30-day default window. Every filter, clear or delete action then goes through BindInvoices,
' which queries the invoice service, rebinds the grid, shows or hides the admin columns and writes
' a subtotal into the footer. CanDeleteInvoice asks the current-user service again each time it is
' called. A successful delete is logged to the audit trail and followed by a rebind.
Imports System
Imports System.Globalization
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class SalesHistory
    Inherits AuthenticatedPage
    Implements IRequiresSessionState

    Private ReadOnly _service As New SalesInvoiceService()
    Private ReadOnly _currentUserService As New CurrentUserService()
    Private ReadOnly _auditService As New AuditTrailService()

    ''' <summary>
    ''' Gives the base page the single key needed to view this page; deleting also needs SALES_VOID,
    ''' which CanDeleteInvoice checks.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SALES_HISTORY_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Sales History"
        ' On postback the boxes keep their posted values, so the defaults (From = today minus 30
        ' days, To = today, both yyyy-MM-dd) apply only on first load.
        If IsPostBack Then
            Return
        End If

        txtFromDate.Text = Date.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        txtToDate.Text = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        BindInvoices()
    End Sub

    Protected Sub btnApplyFilters_Click(sender As Object, e As EventArgs)
        BindInvoices()
    End Sub

    ''' <summary>
    ''' Empty boxes parse to Nothing in ParseDate, so clearing removes both date bounds from the
    ''' query.
    ''' </summary>
    Protected Sub btnClearFilters_Click(sender As Object, e As EventArgs)
        txtFromDate.Text = String.Empty
        txtToDate.Text = String.Empty
        txtSearch.Text = String.Empty
        BindInvoices()
    End Sub

    ''' <summary>
    ''' Other commands are ignored. The checks run in order (permission, id, row, reason), and any
    ''' failure shows an error and stops before the service is called.
    ''' </summary>
    Protected Sub gvInvoices_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles gvInvoices.RowCommand
        If Not String.Equals(e.CommandName, "DeleteInvoice", StringComparison.OrdinalIgnoreCase) Then
            Return
        End If

        If Not CanDeleteInvoice() Then
            ShowMessage("You do not have permission to delete invoices.", True)
            Return
        End If

        Dim salesInvoiceId As Integer
        If Not Integer.TryParse(Convert.ToString(e.CommandArgument, CultureInfo.InvariantCulture), salesInvoiceId) Then
            ShowMessage("Invalid invoice selected.", True)
            Return
        End If

        ' The reason text box sits in the same grid row as the clicked button, so that row is
        ' reached through the button's naming container.
        Dim row = TryCast(TryCast(e.CommandSource, Control).NamingContainer, GridViewRow)
        If row Is Nothing Then
            ShowMessage("Unable to read delete reason.", True)
            Return
        End If

        Dim deleteReasonTextBox = TryCast(row.FindControl("txtDeleteReason"), TextBox)
        Dim deleteReason = If(deleteReasonTextBox Is Nothing, String.Empty, deleteReasonTextBox.Text)
        If String.IsNullOrWhiteSpace(deleteReason) Then
            ShowMessage("Delete reason is required.", True)
            Return
        End If

        Dim currentUser = _currentUserService.GetCurrentUser()
        ' The audit entry and the rebind happen only when the soft delete reports success; a
        ' failure leaves the grid as it was.
        If _service.SoftDeleteInvoice(currentUser, salesInvoiceId, deleteReason, True) Then
            _auditService.Log(
                currentUser,
                "Delete",
                "Sales History",
                "Sales Invoice",
                salesInvoiceId.ToString(CultureInfo.InvariantCulture),
                "Sales invoice deleted.",
                "Sales invoice #" & salesInvoiceId.ToString(CultureInfo.InvariantCulture) & " was deleted. Reason: " & deleteReason)
            ShowMessage("Invoice deleted successfully.", False)
            BindInvoices()
        Else
            ShowMessage("Unable to delete the invoice.", True)
        End If
    End Sub

    ''' <summary>
    ''' The delete-permission flag is passed to the history query as well as being used to toggle
    ''' columns.
    ''' </summary>
    Private Sub BindInvoices()
        Dim currentUser = _currentUserService.GetCurrentUser()
        Dim invoices = _service.GetInvoiceHistory(
            currentUser,
            CanDeleteInvoice(),
            ParseDate(txtFromDate.Text),
            ParseDate(txtToDate.Text),
            txtSearch.Text)

        gvInvoices.DataSource = invoices
        gvInvoices.DataBind()
        ToggleAdminColumns()
        PopulateFooter(invoices)
    End Sub

    ''' <summary>
    ''' Indexes 5 and 7 must match the grid markup; PopulateFooter also clears footer cells 5 and 7.
    ''' </summary>
    Private Sub ToggleAdminColumns()
        Dim canVoidInvoices = CanDeleteInvoice()
        gvInvoices.Columns(5).Visible = canVoidInvoices
        gvInvoices.Columns(7).Visible = canVoidInvoices
    End Sub

    Private Function CanDeleteInvoice() As Boolean
        Dim currentUser = _currentUserService.GetCurrentUser()
        Return currentUser IsNot Nothing AndAlso currentUser.HasPermission("SALES_VOID")
    End Function

    ''' <summary>
    ''' Any text that TryParse rejects, including empty text, becomes Nothing instead of raising an
    ''' error.
    ''' </summary>
    Private Shared Function ParseDate(value As String) As Date?
        Dim parsed As Date
        Return If(Date.TryParse(value, parsed), CType(parsed, Date?), Nothing)
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblHistoryMessage.Text = message
        lblHistoryMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub

    ''' <summary>
    ''' Each row's Total property is read by reflection, so every item must expose a Total
    ''' convertible to Decimal; totals 10.5 and 4.25 give a subtotal of 14.75.
    ''' </summary>
    Private Sub PopulateFooter(rows As IEnumerable(Of Object))
        If gvInvoices.FooterRow Is Nothing Then
            Return
        End If

        Dim subtotal = rows.Cast(Of Object)().Sum(Function(item) Convert.ToDecimal(item.GetType().GetProperty("Total").GetValue(item, Nothing), CultureInfo.InvariantCulture))
        gvInvoices.FooterRow.CssClass = "grid-footer-row"
        gvInvoices.FooterRow.Cells(0).Text = "Subtotal"
        ' Cell 0 spans four columns, so cells 1–3 are hidden to keep the footer aligned; cell 4
        ' gets the N2 subtotal, for example 1234.5 becomes "1,234.50".
        gvInvoices.FooterRow.Cells(0).ColumnSpan = 4
        For i As Integer = 1 To 3
            gvInvoices.FooterRow.Cells(i).Visible = False
        Next
        gvInvoices.FooterRow.Cells(4).Text = subtotal.ToString("N2", CultureInfo.InvariantCulture)
        gvInvoices.FooterRow.Cells(5).Text = String.Empty
        gvInvoices.FooterRow.Cells(6).Text = String.Empty
        gvInvoices.FooterRow.Cells(7).Text = String.Empty
    End Sub
End Class
