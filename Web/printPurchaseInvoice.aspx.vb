Imports System.Data.SqlClient

''' <summary>
''' Shows a printable view of one type-2 invoice, chosen by the "Id" query-string value and limited
''' to the signed-in user's enterprise and branch. On the first request it checks the id. It then
''' reads the invoice header into the labels. Next it reads the undeleted line items into PrintLine
''' objects and binds them to the grid. Both queries share one open connection and the same three
''' parameter values. A bad id, or a header that can't be found, ends the response with 404 before
''' any lines are read.
''' </summary>
Public Class printPurchaseInvoice
    Inherits AuthenticatedPage

    Protected WithEvents lblSerialId As System.Web.UI.WebControls.Label
    Protected WithEvents lblInvoiceDate As System.Web.UI.WebControls.Label
    Protected WithEvents lblCustomer As System.Web.UI.WebControls.Label
    Protected WithEvents lblMobile As System.Web.UI.WebControls.Label
    Protected WithEvents lblGrossTotal As System.Web.UI.WebControls.Label
    Protected WithEvents lblDiscountTotal As System.Web.UI.WebControls.Label
    Protected WithEvents lblGrandTotal As System.Web.UI.WebControls.Label
    Protected WithEvents lblPayment As System.Web.UI.WebControls.Label
    Protected WithEvents lblBalance As System.Web.UI.WebControls.Label
    Protected WithEvents gvPrintLines As System.Web.UI.WebControls.GridView
    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Holds one grid row. GridView binds its columns to these public properties by name, so
    ''' renaming a property breaks the matching column in the markup.
    ''' </summary>
    Private NotInheritable Class PrintLine
        Public Property ProductName As String
        Public Property Barcode As String
        Public Property Qty As Decimal
        Public Property Rate As Decimal
        Public Property DiscountPerUnit As Decimal
        Public Property Amount As Decimal
    End Class

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Data loads only on the first request, and postbacks skip both queries.
        If IsPostBack Then
            Return
        End If

        Dim invoiceId As Integer
        ' A missing or non-numeric value makes TryParse return False. Zero and negative ids are
        ' rejected here as well, so "abc", "0" and "-5" all get the same 404.
        If Not Integer.TryParse(Request.QueryString("Id"), invoiceId) OrElse invoiceId <= 0 Then
            Response.StatusCode = 404
            Response.Write("Invoice not found.")
            Response.End()
            Return
        End If

        Using conn As SqlConnection = DatabaseFactory.CreateConnection()
            conn.Open()

            ' The enterprise and branch filters mean an id that exists under another branch
            ' returns no row. The caller then gets the same 404 as for an id that doesn't exist.
            Using cmdInvoice As New SqlCommand("SELECT TOP 1 SerialId, Date, CustomerName, MobileNo, GrossAmountTotal, ProductWiseDiscountTotal, Total, Payment, Balance FROM Invoice01 WHERE EnterpriseId = @EnterpriseId AND BranchId = @BranchId AND Id = @InvoiceId AND InvoiceType = 2", conn)
                cmdInvoice.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                cmdInvoice.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                cmdInvoice.Parameters.AddWithValue("@InvoiceId", invoiceId)
                Using r As SqlDataReader = cmdInvoice.ExecuteReader()
                    If Not r.Read() Then
                        Response.StatusCode = 404
                        Response.Write("Invoice not found.")
                        Response.End()
                        Return
                    End If

                    lblSerialId.Text = Convert.ToString(r("SerialId"))
                    ' The invariant culture keeps the month abbreviation in English whatever the
                    ' server's culture is, giving day-month-year with a three-letter month.
                    lblInvoiceDate.Text = Convert.ToDateTime(r("Date")).ToString("dd-MMM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    lblCustomer.Text = Convert.ToString(r("CustomerName"))
                    lblMobile.Text = Convert.ToString(r("MobileNo"))
                    ' "N2" with the invariant culture gives two decimals and comma grouping, so
                    ' 1234.5 shows as "1,234.50". The four totals below use the same format.
                    lblGrossTotal.Text = Convert.ToDecimal(r("GrossAmountTotal")).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
                    lblDiscountTotal.Text = Convert.ToDecimal(r("ProductWiseDiscountTotal")).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
                    lblGrandTotal.Text = Convert.ToDecimal(r("Total")).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
                    lblPayment.Text = Convert.ToDecimal(r("Payment")).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
                    lblBalance.Text = Convert.ToDecimal(r("Balance")).ToString("N2", System.Globalization.CultureInfo.InvariantCulture)
                End Using
            End Using

            ' The product join also matches EnterpriseId, so a product id is only resolved within
            ' the invoice's own enterprise. Deleted lines are left out, and SrNo keeps the lines
            ' in entry order.
            Using cmdLines As New SqlCommand("SELECT p.Name AS ProductName, p.Barcode, i.Qty, i.Rate, i.DiscountPerUnit, i.Amount FROM Invoice11 i INNER JOIN Products p ON p.EnterpriseId = i.EnterpriseId AND p.Id = i.ProductId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @InvoiceId AND i.InvoiceType = 2 AND i.Deleted = 0 ORDER BY i.SrNo", conn)
                cmdLines.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                cmdLines.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                cmdLines.Parameters.AddWithValue("@InvoiceId", invoiceId)
                Dim lines As New List(Of PrintLine)()
                Using r As SqlDataReader = cmdLines.ExecuteReader()
                    While r.Read()
                        lines.Add(New PrintLine() With {
                            .ProductName = Convert.ToString(r("ProductName")),
                            .Barcode = Convert.ToString(r("Barcode")),
                            .Qty = Convert.ToDecimal(r("Qty")),
                            .Rate = Convert.ToDecimal(r("Rate")),
                            .DiscountPerUnit = Convert.ToDecimal(r("DiscountPerUnit")),
                            .Amount = Convert.ToDecimal(r("Amount"))
                        })
                    End While
                End Using
                ' If every line is deleted, the list is empty and the grid shows no rows, while
                ' the header labels still show.
                gvPrintLines.DataSource = lines
                gvPrintLines.DataBind()
            End Using
        End Using
    End Sub

End Class
