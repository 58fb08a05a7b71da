Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web.UI

Partial Class printSalesReturn
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Holds one returned item row for the grid, with values copied unchanged from the line query
    ''' below.
    ''' </summary>
    Private NotInheritable Class PrintLine
        Public Property ProductName As String
        Public Property Barcode As String
        Public Property Qty As Decimal
        Public Property Rate As Decimal
        Public Property DiscountPerUnit As Decimal
        Public Property Amount As Decimal
    End Class

    ''' <summary>
    ''' Each service is created with the page and is used only to build the send URLs in
    ''' ConfigureSendLinks.
    ''' </summary>
    Private ReadOnly _emailService As New EmailEnterpriseService()
    Private ReadOnly _smsService As New SmsEnterpriseService()
    Private ReadOnly _whatsAppService As New WhatsAppEnterpriseService()

    ''' <summary>
    ''' Data loads only on the first request; on postbacks this handler does nothing.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim invoiceId As Integer
            ' A missing, non-numeric, zero or negative Id gives a 404 before any database work,
            ' and Return stops the method there.
            If Not Integer.TryParse(Request.QueryString("Id"), invoiceId) OrElse invoiceId <= 0 Then
                Response.StatusCode = 404
                Response.Write("Invoice not found.")
                Response.End()
                Return
            End If

            Using cn As SqlConnection = DatabaseFactory.CreateConnection()
                cn.Open()

                ' Scoped to the current user's enterprise and branch and to InvoiceType 5, so an
                ' Id from another branch or of another type also ends in 404. The customer name
                ' falls back from the invoice's own name to the account name to 'Walk-in
                ' Customer'. The mobile falls back from the invoice mobile to the account mobile
                ' to the account phone to an empty string.
                Using cmd As New SqlCommand("SELECT TOP 1 i.SerialId, i.Date, ISNULL(NULLIF(i.CustomerName, ''), ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, i.GrossAmountTotal, i.ProductWiseDiscountTotal, i.Total, ISNULL(v.GSTPercentage, 0) AS GSTPercentage, ISNULL(v.IncludeGstOnSalesReturnAmount, 0) AS IncludeGstOnSalesReturnAmount FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId LEFT JOIN Vitals v ON v.EnterpriseId = i.EnterpriseId AND v.BranchId = i.BranchId AND ISNULL(v.Deleted, 0) = 0 WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @InvoiceId AND i.InvoiceType = 5", cn)
                    cmd.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                    cmd.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                    cmd.Parameters.AddWithValue("@InvoiceId", invoiceId)

                    Using dr As SqlDataReader = cmd.ExecuteReader()
                        If Not dr.Read() Then
                            Response.StatusCode = 404
                            Response.Write("Invoice not found.")
                            Response.End()
                            Return
                        End If

                        lblSerialId.Text = Convert.ToString(dr("SerialId"))
                        ' The date is formatted with the invariant culture, so the month
                        ' abbreviation is English whatever the server culture is.
                        Dim returnDate As DateTime = Convert.ToDateTime(dr("Date"))
                        Dim customerName As String = Convert.ToString(dr("CustomerName"))
                        Dim mobileNo As String = Convert.ToString(dr("MobileNo"))
                        lblInvoiceDate.Text = returnDate.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
                        ' Labels render their text as is, so customer-entered name and mobile are
                        ' HTML-encoded first.
                        lblCustomer.Text = Server.HtmlEncode(customerName)
                        lblMobile.Text = Server.HtmlEncode(mobileNo)

                        Dim grossTotal As Decimal = Convert.ToDecimal(dr("GrossAmountTotal"))
                        Dim discountTotal As Decimal = Convert.ToDecimal(dr("ProductWiseDiscountTotal"))
                        Dim grandTotal As Decimal = Convert.ToDecimal(dr("Total"))
                        ' The GST rate is shown only when the Vitals flag is set; otherwise it is
                        ' treated as 0 and the GST row stays hidden.
                        Dim gstPercent As Decimal = If(Convert.ToBoolean(dr("IncludeGstOnSalesReturnAmount")), Convert.ToDecimal(dr("GSTPercentage")), 0D)
                        ' GST is not computed from the rate but taken as whatever the total
                        ' exceeds the net of gross minus discount. For example, gross 1000,
                        ' discount 100 and total 1062 give 1062 - 900 = 162, while a total of 880
                        ' gives -20, which is clamped to 0.
                        Dim gstTotal As Decimal = Math.Max(grandTotal - (grossTotal - discountTotal), 0D)

                        lblGrossTotal.Text = grossTotal.ToString("N2", CultureInfo.InvariantCulture)
                        lblDiscountTotal.Text = discountTotal.ToString("N2", CultureInfo.InvariantCulture)
                        ' "0.##" drops trailing zeros, so 18 prints as "18" and 12.5 as "12.5".
                        lblGstTitle.Text = "GST " & gstPercent.ToString("0.##", CultureInfo.InvariantCulture) & "%"
                        lblGstTotal.Text = gstTotal.ToString("N2", CultureInfo.InvariantCulture)
                        gstRow.Visible = gstPercent > 0 AndAlso gstTotal > 0
                        lblGrandTotal.Text = grandTotal.ToString("N2", CultureInfo.InvariantCulture)

                        ' This is called while the header reader is still open, and it gets the
                        ' raw mobile, which may be empty.
                        ConfigureSendLinks(mobileNo, customerName, Convert.ToString(dr("SerialId")), returnDate, grandTotal)
                    End Using
                End Using

                ' Deleted lines are excluded and lines print in SrNo order. The inner join drops
                ' any line whose product has no row in the same enterprise.
                Using cmd As New SqlCommand("SELECT p.Name AS ProductName, p.Barcode, i.Qty, i.Rate, i.DiscountPerUnit, i.Amount FROM Invoice11 i INNER JOIN Products p ON p.EnterpriseId = i.EnterpriseId AND p.Id = i.ProductId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @InvoiceId AND i.InvoiceType = 5 AND i.Deleted = 0 ORDER BY i.SrNo", cn)
                    cmd.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                    cmd.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                    cmd.Parameters.AddWithValue("@InvoiceId", invoiceId)

                    Dim items As New List(Of PrintLine)()

                    Using dr As SqlDataReader = cmd.ExecuteReader()
                        While dr.Read()
                            items.Add(New PrintLine() With {
                                .ProductName = Convert.ToString(dr("ProductName")),
                                .Barcode = Convert.ToString(dr("Barcode")),
                                .Qty = Convert.ToDecimal(dr("Qty")),
                                .Rate = Convert.ToDecimal(dr("Rate")),
                                .DiscountPerUnit = Convert.ToDecimal(dr("DiscountPerUnit")),
                                .Amount = Convert.ToDecimal(dr("Amount"))
                            })
                        End While
                    End Using

                    ' If no lines match, an empty list is bound and the grid renders with no rows.
                    gvPrintLines.DataSource = items
                    gvPrintLines.DataBind()
                End Using
            End Using
        End If
    End Sub

    Private Sub ConfigureSendLinks(mobileNo As String, customerName As String, serialId As String, invoiceDate As DateTime, totalAmount As Decimal)
        ' Only digits are kept, so "(555) 12-34" becomes "5551234", and a null mobile becomes
        ' empty.
        Dim normalizedMobile = New String((If(mobileNo, String.Empty)).Where(AddressOf Char.IsDigit).ToArray())

        Dim invoiceId As Integer
        ' The parse result is ignored; this method runs only after Page_Load has checked Id, so
        ' invoiceId holds the same positive value.
        Integer.TryParse(Request.QueryString("Id"), invoiceId)
        ' The email link is set up even when there is no mobile number. ResolveUrl turns any
        ' app-relative path from the service into a client URL.
        lnkEmail.NavigateUrl = ResolveUrl(_emailService.BuildSendUrl("SalesReturn", invoiceId, Request.RawUrl))
        lnkEmail.ToolTip = "Send sales return by email"
        lnkEmail.Visible = True

        ' With no digits the method returns before the SMS and WhatsApp links are set up. Only
        ' WhatsApp is hidden explicitly, so SMS keeps the visibility the markup gives it.
        If String.IsNullOrWhiteSpace(normalizedMobile) Then
            lnkWhatsApp.Visible = False
            Return
        End If

        ' SMS and WhatsApp links get the same document kind, id and current raw URL as the email
        ' link.
        lnkSms.NavigateUrl = ResolveUrl(_smsService.BuildSendUrl("SalesReturn", invoiceId, Request.RawUrl))
        lnkSms.ToolTip = "Send sales return by SMS"
        lnkSms.Visible = True

        lnkWhatsApp.NavigateUrl = ResolveUrl(_whatsAppService.BuildSendUrl("SalesReturn", invoiceId, Request.RawUrl))
        lnkWhatsApp.ToolTip = "Send sales return on WhatsApp"
        lnkWhatsApp.Visible = True
    End Sub
End Class
