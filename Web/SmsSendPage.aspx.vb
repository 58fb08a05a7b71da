' Prepares and sends an SMS about one sales invoice, sales return, payment voucher or customer
' receipt. The "kind" query value picks the permission needed to open the page and the query that
' builds the default message. The "id" value selects the record within the signed-in user's
' enterprise and branch. On first load the mobile number and body are filled into editable text
' boxes, and the send button passes whatever is in those boxes to the SMS service. The back link
' goes to the caller's returnUrl only when that value passes the local-URL check.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Web.UI

Partial Public Class SmsSendPage
    Inherits AuthenticatedPage

    ''' <summary>
    ''' Created with each page instance, so it lives for a single request.
    ''' </summary>
    Private ReadOnly _smsService As New SmsEnterpriseService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' Normalized the same way as in GetPayload, so " salesInvoice " needs
            ' SALES_HISTORY_VIEW here and gets the invoice query there. A missing or unknown kind
            ' needs only DASHBOARD_VIEW, and GetPayload then returns Nothing.
            Select Case (If(Request.QueryString("kind"), String.Empty)).Trim().ToUpperInvariant()
                Case "SALESINVOICE"
                    Return New String() {"SALES_HISTORY_VIEW"}

                Case "SALESRETURN"
                    Return New String() {"SALES_RETURN_VIEW"}

                Case "PAYMENTVOUCHER", "CUSTOMERRECEIPT"
                    Return New String() {"PAYMENT_VOUCHER_VIEW"}

                Case Else
                    Return New String() {"DASHBOARD_VIEW"}
            End Select
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Fields are filled once. On postback the boxes keep the user's edits, which the send
        ' handler reads.
        If IsPostBack Then
            Return
        End If

        Dim returnUrl = Request.QueryString("returnUrl")
        ' Any value IsLocalUrl rejects, including a missing one, falls back to the dashboard.
        lnkBack.NavigateUrl = If(IsLocalUrl(returnUrl), returnUrl, "~/Dashboard/Home.aspx")

        Dim transactionId As Integer
        ' Non-numeric, zero or negative ids stop here and leave the boxes empty.
        If Not Integer.TryParse(Request.QueryString("id"), transactionId) OrElse transactionId <= 0 Then
            ShowStatus("Transaction was not found.", True)
            Return
        End If

        Dim payload = GetPayload(If(Request.QueryString("kind"), String.Empty), transactionId)
        If payload Is Nothing Then
            ShowStatus("SMS details were not found for this transaction.", True)
            Return
        End If

        txtMobileNo.Text = payload.MobileNo
        txtBody.Text = payload.Body
    End Sub

    Protected Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim errorMessage As String = Nothing
        ' On failure, the status shows whatever errorMessage holds after the call.
        If _smsService.SendSms(CurrentUser, txtMobileNo.Text, txtBody.Text, errorMessage) Then
            ShowStatus("SMS sent successfully.", False)
        Else
            ShowStatus(errorMessage, True)
        End If
    End Sub

    Private Function GetPayload(kind As String, transactionId As Integer) As SmsPayload
        Select Case kind.Trim().ToUpperInvariant()
            Case "SALESINVOICE"
                Return GetInvoicePayload(transactionId, Enums.InvoiceType.SalesInvoice, "invoice")

            Case "SALESRETURN"
                Return GetInvoicePayload(transactionId, Enums.InvoiceType.SalesReturn, "sales return")

            Case "PAYMENTVOUCHER"
                Return GetVoucherPayload(transactionId, Enums.VoucherType.PaymentVoucher, "payment voucher")

            Case "CUSTOMERRECEIPT"
                Return GetVoucherPayload(transactionId, Enums.VoucherType.CustomerPaymentReceipt, "payment receipt")

            Case Else
                Return Nothing
        End Select
    End Function

    Private Function GetInvoicePayload(invoiceId As Integer, invoiceType As Integer, label As String) As SmsPayload
        Using connection = DatabaseFactory.CreateConnection()
            ' The mobile number falls back in this order: the invoice's own number if it is
            ' non-empty, then the account's mobile, then its phone, then an empty string. The LEFT
            ' JOIN keeps invoices that have no matching account. Deleted rows are excluded, and so
            ' are rows from another enterprise or branch, with a null Deleted counted as not
            ' deleted.
            Using command = New SqlCommand("SELECT TOP 1 i.SerialId, i.[Date], ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, i.Total FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @Id AND i.InvoiceType = @InvoiceType AND ISNULL(i.Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                command.Parameters.AddWithValue("@Id", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)

                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        ' Returning inside the Using blocks still disposes the reader, the command
                        ' and the connection.
                        Return Nothing
                    End If

                    ' Invariant culture fixes the text whatever the server culture. A total of
                    ' 1234.5 reads "1,234.50", and the date shows as a two-digit day, an
                    ' abbreviated English month and a four-digit year.
                    Return New SmsPayload With {
                        .MobileNo = Convert.ToString(reader("MobileNo")),
                        .Body = "Your " & label & " #" & Convert.ToString(reader("SerialId")) & " dated " & Convert.ToDateTime(reader("Date")).ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture) & " total is " & Convert.ToDecimal(reader("Total")).ToString("N2", CultureInfo.InvariantCulture) & "."
                    }
                End Using
            End Using
        End Using
    End Function

    Private Function GetVoucherPayload(voucherId As Integer, voucherType As Integer, label As String) As SmsPayload
        Using connection = DatabaseFactory.CreateConnection()
            ' The number comes from the debit account when the voucher type value is 1 and from
            ' the credit account otherwise. When no account matches, the outer ISNULL yields an
            ' empty string.
            Using command = New SqlCommand("SELECT TOP 1 v.SerialId, v.[Date], v.Amount, ISNULL((SELECT TOP 1 ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, '')) FROM Accounts a WHERE a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = CASE WHEN @VoucherType = 1 THEN v.DrAccountId ELSE v.CrAccountId END), '') AS MobileNo FROM Vouchers v WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.Id = @Id AND v.VoucherType = @VoucherType AND ISNULL(v.Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", voucherType)

                connection.Open()
                Using reader = command.ExecuteReader()
                    If Not reader.Read() Then
                        Return Nothing
                    End If

                    ' Same formatting as the invoice message, but it uses the voucher's Amount and
                    ' the wording "amount is".
                    Return New SmsPayload With {
                        .MobileNo = Convert.ToString(reader("MobileNo")),
                        .Body = "Your " & label & " #" & Convert.ToString(reader("SerialId")) & " dated " & Convert.ToDateTime(reader("Date")).ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture) & " amount is " & Convert.ToDecimal(reader("Amount")).ToString("N2", CultureInfo.InvariantCulture) & "."
                    }
                End Using
            End Using
        End Using
    End Function

    Private Shared Function IsLocalUrl(url As String) As Boolean
        ' Backslashes are refused outright because browsers may treat them like forward slashes.
        If String.IsNullOrEmpty(url) OrElse url.IndexOf("\"c) >= 0 Then
            Return False
        End If

        For Each ch As Char In url
            If Char.IsControl(ch) Then
                Return False
            End If
        Next

        If url.StartsWith("~/", StringComparison.Ordinal) Then
            Return True
        End If

        ' Checked before the single-slash test, since "//host/path" also starts with "/" but names
        ' another host.
        If url.StartsWith("//", StringComparison.Ordinal) Then
            Return False
        End If

        If url.StartsWith("/", StringComparison.Ordinal) Then
            Return True
        End If

        Dim colonIndex = url.IndexOf(":"c)
        ' Rejects a leading whitespace character. It also rejects any colon that appears before
        ' the first "/", "?" or "#", which is where a scheme such as "http:" would sit. For
        ' example, "page.aspx?t=1:2" passes because its colon comes after "?".
        If Char.IsWhiteSpace(url(0)) OrElse (colonIndex >= 0 AndAlso (url.IndexOfAny(New Char() {"/"c, "?"c, "#"c}) < 0 OrElse colonIndex < url.IndexOfAny(New Char() {"/"c, "?"c, "#"c}))) Then
            Return False
        End If

        Dim parsed As Uri = Nothing
        ' Whatever remains must still parse as a relative URI.
        Return Uri.TryCreate(url, UriKind.Relative, parsed)
    End Function

    Private Sub ShowStatus(message As String, isError As Boolean)
        lblStatus.Text = message
        ' Replaces the whole CssClass, so styling from an earlier status message does not build
        ' up.
        lblStatus.CssClass = "status-message " & If(isError, "status-error", "status-success")
    End Sub

    ''' <summary>
    ''' Carries the prefilled number and body from the lookup functions to Page_Load.
    ''' </summary>
    Private NotInheritable Class SmsPayload
        Public Property MobileNo As String
        Public Property Body As String
    End Class
End Class
