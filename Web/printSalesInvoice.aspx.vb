Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web.UI

Partial Public Class printSalesInvoice
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each service builds the send-page URL for its own channel, and ConfigureSendLinks uses all
    ''' three.
    ''' </summary>
    Private ReadOnly _emailService As New EmailEnterpriseService()
    Private ReadOnly _smsService As New SmsEnterpriseService()
    Private ReadOnly _whatsAppService As New WhatsAppEnterpriseService()

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only the first request loads the invoice, and postbacks leave the rendered page as it
        ' is.
        If IsPostBack Then Exit Sub

        Dim invoiceId As Integer
        ' A missing, non-numeric, zero or negative Id gets the 404 text without touching the
        ' database.
        If Not Integer.TryParse(Request.QueryString("Id"), invoiceId) OrElse invoiceId <= 0 Then
            Response.StatusCode = 404
            Response.Write("Invoice not found.")
            Response.End()
        Else
            LoadInvoice(invoiceId)
        End If
    End Sub

    Private Sub LoadInvoice(invoiceId As Integer)
        ' A query-string value of exactly 1 forces a column on. Any other value leaves the choice
        ' to the branch setting read later, so the query string can add the batch or expiry column
        ' but never hide one the branch turns on.
        Dim showBatch As Boolean = String.Equals(Request.QueryString("showBatch"), "1", StringComparison.OrdinalIgnoreCase)
        Dim showExpiry As Boolean = String.Equals(Request.QueryString("showExpiry"), "1", StringComparison.OrdinalIgnoreCase)

        ' One connection serves both the header read and the line read. The header reader is
        ' closed before the line command runs, because SqlClient allows only one open reader per
        ' connection unless MARS is enabled.
        Using con = DatabaseFactory.CreateConnection()
            con.Open()
            ' Left joins keep the invoice row even when it has no account, branch settings or
            ' branch record. The customer name falls back from the invoice's own text to the
            ' account name and then to Walk-in Customer. The mobile falls back from the invoice to
            ' the account's mobile and then to its phone, with empty strings counted as missing.
            ' Rows are limited to the user's enterprise and branch and to InvoiceType 4.
            Using cmd As New SqlCommand("SELECT TOP 1 i.SerialId, i.Date, ISNULL(NULLIF(i.CustomerName, ''), ISNULL(a.Name, 'Walk-in Customer')) AS CustomerName, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, ISNULL(i.AccountId, 0) AS AccountId, i.GrossAmountTotal, i.ProductWiseDiscountTotal, i.Total, i.CashReceived, i.ChangeReturned, i.Balance, i.EnterpriseId, i.BranchId, ISNULL(v.GSTPercentage, 0) AS GSTPercentage, ISNULL(v.SalesInvoiceTerms1, '') AS SalesInvoiceTerms1, ISNULL(v.SalesInvoiceTerms2, '') AS SalesInvoiceTerms2, ISNULL(v.LogoUrl, '') AS LogoUrl, ISNULL(v.ContactNumber, '') AS ContactNumber, ISNULL(v.EmailAddress, '') AS BranchEmail, ISNULL(v.Address, '') AS BranchAddress, ISNULL(b.BranchName, '') AS BranchName, ISNULL(v.ShowBatchOnSalesInvoice, 0) AS ShowBatchOnSalesInvoice, ISNULL(v.ShowExpiryOnSalesInvoice, 0) AS ShowExpiryOnSalesInvoice FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId LEFT JOIN Vitals v ON v.EnterpriseId = i.EnterpriseId AND v.BranchId = i.BranchId AND ISNULL(v.Deleted, 0) = 0 LEFT JOIN AppBranches b ON b.EnterpriseId = i.EnterpriseId AND b.BranchId = i.BranchId AND ISNULL(b.Deleted, 0) = 0 WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @InvoiceId AND i.InvoiceType = 4", con)
                cmd.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                cmd.Parameters.AddWithValue("@InvoiceId", invoiceId)

                Using rd = cmd.ExecuteReader()
                    ' No row means the Id is outside the user's enterprise and branch, has another
                    ' type or does not exist, and every one of these cases gets the same 404.
                    If Not rd.Read() Then
                        Response.StatusCode = 404
                        Response.Write("Invoice not found.")
                        Response.End()
                        Return
                    End If

                    lblSerialId.Text = Convert.ToString(rd("SerialId"))
                    lblInvoiceDate.Text = Convert.ToDateTime(rd("Date")).ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture)
                    lblCustomer.Text = Server.HtmlEncode(Convert.ToString(rd("CustomerName")))
                    lblMobile.Text = Server.HtmlEncode(Convert.ToString(rd("MobileNo")))
                    lblGrossTotal.Text = Convert.ToDecimal(rd("GrossAmountTotal")).ToString("N2", CultureInfo.InvariantCulture)
                    lblDiscountTotal.Text = Convert.ToDecimal(rd("ProductWiseDiscountTotal")).ToString("N2", CultureInfo.InvariantCulture)
                    Dim totalAmount As Decimal = Convert.ToDecimal(rd("Total"))
                    Dim cashReceived As Decimal = Convert.ToDecimal(rd("CashReceived"))
                    Dim changeReturned As Decimal = Convert.ToDecimal(rd("ChangeReturned"))
                    Dim balance As Decimal = Convert.ToDecimal(rd("Balance"))
                    Dim accountId As Integer = Convert.ToInt32(rd("AccountId"))
                    lblGrandTotal.Text = totalAmount.ToString("N2", CultureInfo.InvariantCulture)
                    lblCashReceived.Text = cashReceived.ToString("N2", CultureInfo.InvariantCulture)
                    ' A positive balance is shown as the amount still owed, and otherwise the
                    ' change given back is shown. For a total of 500 with 400 received and a
                    ' balance of 100, the row reads Remaining 100.00.
                    If balance > 0 Then
                        lblBalanceCaption.Text = "Remaining"
                        lblChangeReturned.Text = balance.ToString("N2", CultureInfo.InvariantCulture)
                    Else
                        lblBalanceCaption.Text = "Change"
                        lblChangeReturned.Text = changeReturned.ToString("N2", CultureInfo.InvariantCulture)
                    End If

                    Dim gstPercent As Decimal = Convert.ToDecimal(rd("GSTPercentage"))
                    Dim grossAmount As Decimal = Convert.ToDecimal(rd("GrossAmountTotal"))
                    Dim discountAmount As Decimal = Convert.ToDecimal(rd("ProductWiseDiscountTotal"))
                    ' GST is worked out here from gross minus discount, with each step rounded to
                    ' two places. Gross 1000, discount 50 and 17% give a taxable amount of 950 and
                    ' GST of 161.50. The row is hidden at 0%, and 0.## trims the title to GST 17%
                    ' or GST 7.5%.
                    Dim gstTaxableAmount As Decimal = Math.Round(grossAmount - discountAmount, 2)
                    Dim gstAmount As Decimal = Math.Round(gstTaxableAmount * (gstPercent / 100D), 2)
                    gstTotalRow.Visible = gstPercent > 0D
                    lblGstTitle.Text = "GST " & gstPercent.ToString("0.##", CultureInfo.InvariantCulture) & "%"
                    lblGstTotal.Text = gstAmount.ToString("N2", CultureInfo.InvariantCulture)

                    lblBranchName.Text = Convert.ToString(rd("BranchName"))
                    lblBranchAddress.Text = Convert.ToString(rd("BranchAddress"))
                    lblBranchEmail.Text = Convert.ToString(rd("BranchEmail"))
                    lblBranchContact.Text = Convert.ToString(rd("ContactNumber"))
                    lblSalesTerms1.Text = Convert.ToString(rd("SalesInvoiceTerms1"))
                    lblSalesTerms2.Text = Convert.ToString(rd("SalesInvoiceTerms2"))
                    ' The raw mobile number, read before any HTML encoding, decides which send
                    ' links appear.
                    ConfigureSendLinks(
                        Convert.ToString(rd("MobileNo")),
                        Convert.ToString(rd("CustomerName")),
                        Convert.ToString(rd("SerialId")),
                        Convert.ToDateTime(rd("Date")),
                        Convert.ToDecimal(rd("Total")))

                    Dim logoUrl As String = Convert.ToString(rd("LogoUrl"))
                    If Not showBatch Then
                        showBatch = Convert.ToBoolean(rd("ShowBatchOnSalesInvoice"))
                    End If
                    If Not showExpiry Then
                        showExpiry = Convert.ToBoolean(rd("ShowExpiryOnSalesInvoice"))
                    End If

                    imgLogo.ImageUrl = logoUrl
                    imgLogo.Visible = Not String.IsNullOrWhiteSpace(logoUrl)
                    ' The brand panel appears when there is a logo or any branch detail. It reads
                    ' the label text set just above, so this must stay after those assignments.
                    pnlCompanyBrand.Visible = imgLogo.Visible _
                        OrElse Not String.IsNullOrWhiteSpace(lblBranchName.Text) _
                        OrElse Not String.IsNullOrWhiteSpace(lblBranchAddress.Text) _
                        OrElse Not String.IsNullOrWhiteSpace(lblBranchEmail.Text) _
                        OrElse Not String.IsNullOrWhiteSpace(lblBranchContact.Text)
                End Using
            End Using

            ' Deleted lines are excluded and the rest keep SrNo order. DisplayQty falls back to
            ' Qty when it is zero or null, the sale unit factor falls back to 1, and the unit name
            ' falls back to the product's unit of measure and then to Unit.
            Using lineCmd As New SqlCommand("SELECT p.Name AS ProductName, p.Barcode, ISNULL(i.BatchNo, '') AS BatchNo, i.ExpiryDate, i.Qty, ISNULL(i.BonusQty, 0) AS BonusQty, ISNULL(NULLIF(i.DisplayQty, 0), i.Qty) AS DisplayQty, ISNULL(NULLIF(i.SaleUnitName, ''), ISNULL(p.UnitOfMeasure, 'Unit')) AS SaleUnitName, ISNULL(NULLIF(i.SaleUnitFactor, 0), 1) AS SaleUnitFactor, i.Rate, i.DiscountPerUnit, i.Amount FROM Invoice11 i INNER JOIN Products p ON p.EnterpriseId = i.EnterpriseId AND p.Id = i.ProductId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @InvoiceId AND i.Deleted = 0 ORDER BY i.SrNo", con)
                lineCmd.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                lineCmd.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                lineCmd.Parameters.AddWithValue("@InvoiceId", invoiceId)

                Dim lines As New List(Of PrintLine)()
                Dim hasVisibleBonus As Boolean = False
                Using rd = lineCmd.ExecuteReader()
                    While rd.Read()
                        Dim saleUnitName As String = Convert.ToString(rd("SaleUnitName"))
                        Dim factor As Decimal = Convert.ToDecimal(rd("SaleUnitFactor"))
                        ' A zero or negative factor is treated as 1, so the division below cannot
                        ' fail.
                        If factor <= 0D Then factor = 1D
                        Dim bonusQty As Decimal = Convert.ToDecimal(rd("BonusQty"))
                        ' Bonus is divided by the factor to show it in the sale unit, so a bonus
                        ' of 24 with a factor of 12 shows as 2.00.
                        Dim bonusDisplayQty As Decimal = bonusQty / factor
                        ' Once any line has a positive bonus, the flag stays True for the rest of
                        ' the loop, so one bonus line is enough to show the bonus column.
                        If Not hasVisibleBonus AndAlso bonusDisplayQty <= 0D Then
                            hasVisibleBonus = False
                        Else
                            hasVisibleBonus = True
                        End If
                        lines.Add(New PrintLine() With {
                            .ProductName = Convert.ToString(rd("ProductName")),
                            .Barcode = Convert.ToString(rd("Barcode")),
                            .BatchNo = Convert.ToString(rd("BatchNo")),
                            .ExpiryDateText = If(rd("ExpiryDate") IsNot DBNull.Value AndAlso Convert.ToDateTime(rd("ExpiryDate")).Year > 1900,
                                Convert.ToDateTime(rd("ExpiryDate")).ToString("MM/dd/yyyy", CultureInfo.InvariantCulture),
                                String.Empty),
                            .QtyText = FormatQuantityWithUnit(Convert.ToDecimal(rd("DisplayQty")), saleUnitName),
                            .BonusQtyText = If(bonusDisplayQty > 0D, FormatQuantityWithUnit(bonusDisplayQty, saleUnitName), "-"),
                            .Rate = Convert.ToDecimal(rd("Rate")),
                            .DiscountPerUnit = Convert.ToDecimal(rd("DiscountPerUnit")),
                            .Amount = Convert.ToDecimal(rd("Amount"))
                        })
                    End While
                End Using

                gvPrintLines.DataSource = lines
                gvPrintLines.DataBind()
                ' Column indexes 1, 2 and 4 must match the grid's column order. The count check
                ' skips these toggles when the grid has fewer than 8 columns.
                If gvPrintLines.Columns.Count >= 8 Then
                    gvPrintLines.Columns(1).Visible = showBatch
                    gvPrintLines.Columns(2).Visible = showExpiry
                    gvPrintLines.Columns(4).Visible = hasVisibleBonus
                End If
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Email is always offered. SMS and WhatsApp get URLs only when the mobile number has at least
    ''' one digit, and WhatsApp is hidden otherwise.
    ''' </summary>
    Private Sub ConfigureSendLinks(mobileNo As String, customerName As String, serialId As String, invoiceDate As Date, totalAmount As Decimal)
        Dim digitsOnly As String = New String((If(mobileNo, String.Empty)).Where(Function(ch) Char.IsDigit(ch)).ToArray())
        Dim invoiceId As Integer
        ' The Id is parsed again from the query string, and Page_Load has already checked that it
        ' is positive before this runs.
        Integer.TryParse(Request.QueryString("Id"), invoiceId)

        lnkEmail.NavigateUrl = ResolveUrl(_emailService.BuildSendUrl("SalesInvoice", invoiceId, Request.RawUrl))
        lnkEmail.ToolTip = "Send invoice by email"
        lnkEmail.Visible = True

        If String.IsNullOrWhiteSpace(digitsOnly) Then
            lnkWhatsApp.Visible = False
            Exit Sub
        End If

        lnkSms.NavigateUrl = ResolveUrl(_smsService.BuildSendUrl("SalesInvoice", invoiceId, Request.RawUrl))
        lnkSms.ToolTip = "Send invoice by SMS"
        lnkSms.Visible = True

        lnkWhatsApp.NavigateUrl = ResolveUrl(_whatsAppService.BuildSendUrl("SalesInvoice", invoiceId, Request.RawUrl))
        lnkWhatsApp.ToolTip = "Send invoice on WhatsApp"
        lnkWhatsApp.Visible = True
    End Sub

    ''' <summary>
    ''' A blank unit, or one that parses as a number, is left off. For example, 2.5 with Box gives
    ''' 2.50 Box, while 2.5 with 12 gives just 2.50.
    ''' </summary>
    Private Shared Function FormatQuantityWithUnit(quantity As Decimal, unitName As String) As String
        Dim cleanUnit As String = If(unitName, String.Empty).Trim()
        Dim unitAsNumber As Decimal
        If String.IsNullOrWhiteSpace(cleanUnit) OrElse Decimal.TryParse(cleanUnit, NumberStyles.Any, CultureInfo.InvariantCulture, unitAsNumber) Then
            Return quantity.ToString("N2", CultureInfo.InvariantCulture)
        End If
        Return quantity.ToString("N2", CultureInfo.InvariantCulture) & " " & cleanUnit
    End Function

    ''' <summary>
    ''' Row shape for gvPrintLines, with quantities held as preformatted text. The grid reads these
    ''' properties by name.
    ''' </summary>
    Private NotInheritable Class PrintLine
        Public Property ProductName As String
        Public Property Barcode As String
        Public Property BatchNo As String
        Public Property ExpiryDateText As String
        Public Property QtyText As String
        Public Property BonusQtyText As String
        Public Property Rate As Decimal
        Public Property DiscountPerUnit As Decimal
        Public Property Amount As Decimal
    End Class
End Class
