' Prefills and sends an email about one sales invoice, sales return, payment voucher or customer
' receipt. On first load it reads kind and id from the query string and chooses a lookup by kind.
' The lookup reads the record, scoped to the current user's enterprise and branch, and fills the
' recipient, subject and body boxes. The send button passes whatever those boxes hold to the email
' service and reports the result through the status label. The permission keys are chosen from the
' same normalized kind, so access and lookup agree on the document type.
Imports System
Imports System.Data.SqlClient
Imports System.Globalization

Public Class EmailSendPage
    Inherits AuthenticatedPage

    Private ReadOnly _emailService As New EmailEnterpriseService()

    ''' <summary>
    ''' Carries the three values copied into the text boxes. A Nothing in its place means an unknown
    ''' kind or no matching row.
    ''' </summary>
    Private NotInheritable Class EmailPayload
        Public Property ToEmail As String
        Public Property Subject As String
        Public Property Body As String
    End Class

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            ' Normalized the same way as in GetPayload (trimmed, upper invariant), so
            ' "salesInvoice " matches. A missing or unknown kind falls through to DASHBOARD_VIEW.
            Dim kind = If(Request.QueryString("kind"), String.Empty).Trim().ToUpperInvariant()
            If kind = "SALESINVOICE" Then Return {"SALES_HISTORY_VIEW"}
            If kind = "SALESRETURN" Then Return {"SALES_RETURN_VIEW"}
            If kind = "PAYMENTVOUCHER" OrElse kind = "CUSTOMERRECEIPT" Then Return {"PAYMENT_VOUCHER_VIEW"}
            Return {"DASHBOARD_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Returning on postback keeps the user's edits in the boxes from being overwritten by the
        ' stored values before the send handler runs.
        If IsPostBack Then
            Return
        End If

        Dim returnUrl = Request.QueryString("returnUrl")
        ' The back link uses returnUrl only when IsLocalUrl accepts it. Otherwise it points to the
        ' dashboard.
        lnkBack.NavigateUrl = If(IsLocalUrl(returnUrl), returnUrl, "~/Dashboard/Home.aspx")

        Dim transactionId As Integer
        ' A missing, non-numeric, zero or negative id stops here and leaves the boxes empty.
        If Not Integer.TryParse(Request.QueryString("id"), transactionId) OrElse transactionId <= 0 Then
            ShowStatus("Transaction was not found.", True)
            Return
        End If

        Dim payload = GetPayload(If(Request.QueryString("kind"), String.Empty), transactionId)
        If payload Is Nothing Then
            ShowStatus("Email details were not found for this transaction.", True)
            Return
        End If

        txtToEmail.Text = payload.ToEmail
        txtSubject.Text = payload.Subject
        txtBody.Text = payload.Body
    End Sub

    Protected Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        Dim errorMessage As String = Nothing
        ' Sends the current box contents, not the stored record, so edits are what go out. On
        ' failure, the status shows errorMessage as it stands after the call.
        If _emailService.SendEmail(CurrentUser, txtToEmail.Text, txtSubject.Text, txtBody.Text, errorMessage) Then
            ShowStatus("Email sent successfully.", False)
        Else
            ShowStatus(errorMessage, True)
        End If
    End Sub

    Private Function GetPayload(kind As String, transactionId As Integer) As EmailPayload
        ' Any kind not listed returns Nothing, which Page_Load reports as details not found.
        Select Case kind.Trim().ToUpperInvariant()
            Case "SALESINVOICE"
                Return GetInvoicePayload(transactionId, Enums.InvoiceType.SalesInvoice, "Sales Invoice")
            Case "SALESRETURN"
                Return GetInvoicePayload(transactionId, Enums.InvoiceType.SalesReturn, "Sales Return")
            Case "PAYMENTVOUCHER"
                Return GetVoucherPayload(transactionId, Enums.VoucherType.PaymentVoucher, "Payment Voucher")
            Case "CUSTOMERRECEIPT"
                Return GetVoucherPayload(transactionId, Enums.VoucherType.CustomerPaymentReceipt, "Customer Payment Receipt")
            Case Else
                Return Nothing
        End Select
    End Function

    Private Function GetInvoicePayload(invoiceId As Integer, invoiceType As Integer, label As String) As EmailPayload
        Using conn = DatabaseFactory.CreateConnection()
            ' The LEFT JOIN keeps invoices that have no matching account; such rows get an empty
            ' email address. The name falls back from the invoice's own name (when null or blank)
            ' to the account name, then to 'Customer'. A null Deleted counts as not deleted.
            Using cmd = New SqlCommand("SELECT TOP 1 i.SerialId, i.[Date], ISNULL(NULLIF(i.CustomerName, ''), ISNULL(a.Name, 'Customer')) AS CustomerName, ISNULL(a.EmailAddress, '') AS EmailAddress, i.Total FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @Id AND i.InvoiceType = @InvoiceType AND ISNULL(i.Deleted, 0) = 0", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                cmd.Parameters.AddWithValue("@Id", invoiceId)
                cmd.Parameters.AddWithValue("@InvoiceType", invoiceType)

                conn.Open()
                Using dr = cmd.ExecuteReader()
                    ' No matching row, including a wrong type or a soft-deleted record, yields
                    ' Nothing.
                    If Not dr.Read() Then
                        Return Nothing
                    End If

                    Dim customerName = Convert.ToString(dr("CustomerName"))
                    Dim serial = Convert.ToString(dr("SerialId"))
                    Dim dateValue = Convert.ToDateTime(dr("Date"))
                    Dim totalValue = Convert.ToDecimal(dr("Total"))

                    ' With label "Sales Invoice", serial 42 and total 1234.5, the subject is
                    ' "Sales Invoice #42" and the body says "sales invoice #42 … total is
                    ' 1,234.50". Invariant culture fixes the separators and the English month
                    ' abbreviation whatever the server culture is.
                    Return New EmailPayload() With {
                        .ToEmail = Convert.ToString(dr("EmailAddress")),
                        .Subject = label & " #" & serial,
                        .Body = "Dear " & customerName & "," & Environment.NewLine & Environment.NewLine &
                                "Your " & label.ToLowerInvariant() & " #" & serial & " dated " & dateValue.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture) &
                                " total is " & totalValue.ToString("N2", CultureInfo.InvariantCulture) & "." & Environment.NewLine & Environment.NewLine &
                                "Thank you for your business."
                    }
                End Using
            End Using
        End Using
    End Function

    Private Function GetVoucherPayload(voucherId As Integer, voucherType As Integer, label As String) As EmailPayload
        Using conn = DatabaseFactory.CreateConnection()
            ' Both subqueries use the same CASE, so name and email come from one account. That is
            ' the debit account when @VoucherType is 1 and the credit account otherwise. A missing
            ' account gives 'Customer' and an empty email.
            Using cmd = New SqlCommand("SELECT TOP 1 v.SerialId, v.[Date], v.Amount, ISNULL((SELECT TOP 1 a.Name FROM Accounts a WHERE a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = CASE WHEN @VoucherType = 1 THEN v.DrAccountId ELSE v.CrAccountId END), 'Customer') AS PartyName, ISNULL((SELECT TOP 1 a.EmailAddress FROM Accounts a WHERE a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = CASE WHEN @VoucherType = 1 THEN v.DrAccountId ELSE v.CrAccountId END), '') AS EmailAddress FROM Vouchers v WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.Id = @Id AND v.VoucherType = @VoucherType AND ISNULL(v.Deleted, 0) = 0", conn)
                cmd.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                cmd.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                cmd.Parameters.AddWithValue("@Id", voucherId)
                cmd.Parameters.AddWithValue("@VoucherType", voucherType)

                conn.Open()
                Using dr = cmd.ExecuteReader()
                    If Not dr.Read() Then
                        Return Nothing
                    End If

                    Dim partyName = Convert.ToString(dr("PartyName"))
                    Dim serial = Convert.ToString(dr("SerialId"))
                    Dim dateValue = Convert.ToDateTime(dr("Date"))
                    Dim amount = Convert.ToDecimal(dr("Amount"))

                    ' Same layout as the invoice message, but it reports "amount" from the Amount
                    ' column and closes with "Thank you."
                    Return New EmailPayload() With {
                        .ToEmail = Convert.ToString(dr("EmailAddress")),
                        .Subject = label & " #" & serial,
                        .Body = "Dear " & partyName & "," & Environment.NewLine & Environment.NewLine &
                                "Your " & label.ToLowerInvariant() & " #" & serial & " dated " & dateValue.ToString("dd-MMM-yyyy", CultureInfo.InvariantCulture) &
                                " amount is " & amount.ToString("N2", CultureInfo.InvariantCulture) & "." & Environment.NewLine & Environment.NewLine &
                                "Thank you."
                    }
                End Using
            End Using
        End Using
    End Function

    Private Shared Function IsLocalUrl(url As String) As Boolean
        If String.IsNullOrWhiteSpace(url) Then
            Return False
        End If
        If url.StartsWith("~/", StringComparison.Ordinal) Then
            Return True
        End If
        If url.StartsWith("//", StringComparison.Ordinal) OrElse url.StartsWith("/\", StringComparison.Ordinal) OrElse url.StartsWith("\", StringComparison.Ordinal) Then
            Return False
        End If
        Dim delimiterIndex = url.IndexOfAny({":"c, "/"c, "?"c, "#"c})
        Return Not (delimiterIndex >= 0 AndAlso url(delimiterIndex) = ":"c)
    End Function

    Private Sub ShowStatus(message As String, isError As Boolean)
        lblStatus.Text = message
        ' Always keeps the base class and adds exactly one of the error or success classes.
        lblStatus.CssClass = "status-message " & If(isError, "status-error", "status-success")
    End Sub
End Class
