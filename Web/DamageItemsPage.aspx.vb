' Shows the damage item history for a date range and a keyword in a grid, with a subtotal footer.
' On first load the range defaults to the last 30 days and the grid is bound. The search button
' rebinds using the current inputs. BindGrid parses the dates, rejects an inverted range, fetches
' rows from the service, then fills the footer and resets the status label.
Imports System
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Linq

Partial Public Class DamageItemsPage
    Inherits AuthenticatedPage

    Private ReadOnly _service As New DamageItemService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"DAMAGE_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Damage Items"

        If Not IsPostBack Then
            ' Dates are written in invariant yyyy-MM-dd form and read back by ParseDate on every
            ' bind.
            txtFromDate.Text = DateTime.Today.AddDays(-30).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            txtToDate.Text = DateTime.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            BindGrid()
        End If
    End Sub

    Protected Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        BindGrid()
    End Sub

    Private Sub BindGrid()
        ' Unparsable or blank text falls back to the same defaults as the first load.
        Dim fromDate = ParseDate(txtFromDate.Text, DateTime.Today.AddDays(-30))
        Dim toDate = ParseDate(txtToDate.Text, DateTime.Today)

        ' Equal dates pass. An inverted range binds Nothing to clear the grid and skips the query.
        If toDate < fromDate Then
            ShowMessage("To date must be greater than or equal to from date.", True)
            gvDamageItems.DataSource = Nothing
            gvDamageItems.DataBind()
            Return
        End If

        Dim rows = _service.GetHistory(CurrentUser, fromDate, toDate, txtKeyword.Text)
        gvDamageItems.DataSource = rows
        gvDamageItems.DataBind()
        ' The footer is filled after DataBind because FooterRow is only available once the grid
        ' has been bound.
        PopulateFooter(rows)
        ' An empty message resets the label to the plain style, which clears any earlier error.
        ShowMessage(String.Empty, False)
    End Sub

    Private Sub PopulateFooter(rows As List(Of DamageItemRecord))
        If gvDamageItems.FooterRow Is Nothing Then
            Return
        End If

        ' The sum covers every returned row. An empty list gives 0, shown as 0.00.
        Dim total = rows.Sum(Function(item) item.TotalAmount)
        gvDamageItems.FooterRow.CssClass = "grid-footer-row"
        gvDamageItems.FooterRow.Cells(0).Text = "Subtotal"
        ' Cell 0 spans three columns and cells 1 and 2 are hidden under it, so the total lands in
        ' cell 3. This assumes at least six cells.
        gvDamageItems.FooterRow.Cells(0).ColumnSpan = 3
        gvDamageItems.FooterRow.Cells(1).Visible = False
        gvDamageItems.FooterRow.Cells(2).Visible = False
        gvDamageItems.FooterRow.Cells(3).Text = total.ToString("N2", CultureInfo.InvariantCulture)
        gvDamageItems.FooterRow.Cells(4).Text = String.Empty
        gvDamageItems.FooterRow.Cells(5).Text = String.Empty
    End Sub

    Private Function ParseDate(value As String, fallbackValue As DateTime) As DateTime
        Dim parsedValue As DateTime
        ' TryParse uses the current culture. When parsing fails, the fallback is returned instead
        ' of an error.
        If DateTime.TryParse(value, parsedValue) Then
            Return parsedValue
        End If

        Return fallbackValue
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblDamageMessage.Text = message
        ' A blank message gets only the base class. Otherwise the error or success class is added.
        lblDamageMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
