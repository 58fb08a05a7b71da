' Builds a WhatsApp message for one sales invoice, sales return, payment voucher or customer
' receipt, chosen by the "kind" and "id" query values. It then either sends the message or hands
' the user off to WhatsApp. Page_Load validates the inputs and asks GetPayload for the phone
' number and text, which the invoice or voucher reader loads from the database. The shared service
' decides the route. If the enterprise API is enabled, the message is sent on the server and the
' result shown in lblStatus. Otherwise the browser is redirected to a URL the service builds.
Imports System.Data.SqlClient
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Public Partial Class WhatsAppSendPage
    Inherits AuthenticatedPage
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lblStatus As Label
    Protected WithEvents lnkBack As HyperLink
    Protected WithEvents form1 As HtmlForm

    ''' <summary>
    ''' One service instance serves the whole request: the enabled check, the direct send and the
    ''' manual URL builder.
    ''' </summary>
    Private ReadOnly _whatsAppService As New WhatsAppEnterpriseService()

    ''' <summary>
    ''' Shadows the base members only to return them under their concrete types.
    ''' </summary>
    Protected Shadows ReadOnly Property Profile As Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance As Global.ASP._global_asax
        Get
            Return CType(Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Kind is trimmed and upper-cased the same way GetPayload does, so " salesInvoice " needs
    ''' SALES_HISTORY_VIEW. A missing or unknown kind only needs DASHBOARD_VIEW, but GetPayload then
    ''' returns Nothing, so such a request ends at the not-found message.
    ''' </summary>
    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Dim kind As String = (If(Request.QueryString("kind"), String.Empty)).Trim().ToUpperInvariant()
            If kind = "SALESINVOICE" Then Return New String() {"SALES_HISTORY_VIEW"}
            If kind = "SALESRETURN" Then Return New String() {"SALES_RETURN_VIEW"}
            If kind = "PAYMENTVOUCHER" OrElse kind = "CUSTOMERRECEIPT" Then Return New String() {"PAYMENT_VOUCHER_VIEW"}
            Return New String() {"DASHBOARD_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' All work happens on the first request; a postback leaves the label and link as they
        ' were.
        If IsPostBack Then Return

        Dim returnUrl As String = Request.QueryString("returnUrl")
        ' Any returnUrl that fails the local check is replaced, so the back link cannot point
        ' off-site.
        If Not IsLocalUrl(returnUrl) Then returnUrl = "~/Dashboard/Home.aspx"
        lnkBack.NavigateUrl = returnUrl

        Dim transactionId As Integer
        ' Blank, non-numeric, zero and negative ids all stop here before any database call.
        If Not Integer.TryParse(Request.QueryString("id"), transactionId) OrElse transactionId <= 0 Then
            ShowStatus("Transaction was not found.", True)
            Return
        End If

        Dim payload As WhatsAppPayload = GetPayload(If(Request.QueryString("kind"), String.Empty), transactionId)
        If payload Is Nothing Then
            ShowStatus("WhatsApp details were not found for this transaction.", True)
            Return
        End If

        ' On the API route the page always returns after showing the outcome, whether or not the
        ' send succeeded. The error text comes from the service.
        If _whatsAppService.IsEnterpriseApiEnabled(CurrentUser) Then
            Dim errorMessage As String = Nothing
            If _whatsAppService.SendTextMessage(CurrentUser, payload.MobileNo, payload.MessageBody, errorMessage) Then
                ShowStatus("WhatsApp message sent successfully using the enterprise API.", False)
            Else
                ShowStatus(errorMessage, True)
            End If
            Return
        End If

        ' A blank URL from the service is treated as having no usable mobile number.
        Dim waUrl As String = _whatsAppService.BuildManualUrl(CurrentUser, payload.MobileNo, payload.MessageBody)
        If String.IsNullOrWhiteSpace(waUrl) Then
            ShowStatus("A valid mobile number was not found.", True)
            Return
        End If

        ' Passing False and then calling CompleteRequest ends the request without aborting the
        ' thread. Later pipeline steps are skipped.
        Response.Redirect(waUrl, False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub

    Private Function GetPayload(kind As String, transactionId As Integer) As WhatsAppPayload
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

    ''' <summary>
    ''' The query is limited to the current user's enterprise and branch and skips deleted rows. The
    ''' LEFT JOIN still returns invoices with no matching account. The name comes from the invoice,
    ''' then the account, then "Customer". The number comes from the invoice mobile, then the
    ''' account mobile, then the account phone, else an empty string.
    ''' </summary>
    Private Function GetInvoicePayload(invoiceId As Integer, invoiceType As Integer, label As String) As WhatsAppPayload
        Using connection = DatabaseFactory.CreateConnection()
            Using command As New SqlCommand("SELECT TOP 1 i.SerialId, i.[Date], ISNULL(NULLIF(i.CustomerName, ''), ISNULL(a.Name, 'Customer')) AS CustomerName, ISNULL(NULLIF(i.MobileNo, ''), ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, ''))) AS MobileNo, i.Total FROM Invoice01 i LEFT JOIN Accounts a ON a.EnterpriseId = i.EnterpriseId AND a.BranchId = i.BranchId AND a.Id = i.AccountId WHERE i.EnterpriseId = @EnterpriseId AND i.BranchId = @BranchId AND i.Id = @Id AND i.InvoiceType = @InvoiceType AND ISNULL(i.Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                command.Parameters.AddWithValue("@Id", invoiceId)
                command.Parameters.AddWithValue("@InvoiceType", invoiceType)
                connection.Open()

                Using reader = command.ExecuteReader()
                    ' A missing row yields Nothing, which Page_Load reports as details not found.
                    If Not reader.Read() Then Return Nothing
                    Dim customerName As String = Convert.ToString(reader("CustomerName"))
                    ' The invariant culture keeps the text stable across server locales.
                    ' "dd-MMM-yyyy" gives an English three-letter month, and "N2" turns 1250.5
                    ' into "1,250.50".
                    Return New WhatsAppPayload() With {
                        .MobileNo = Convert.ToString(reader("MobileNo")),
                        .MessageBody = "Dear " & customerName & "," & Environment.NewLine &
                                        "Your " & label & " #" & Convert.ToString(reader("SerialId")) &
                                        " dated " & Convert.ToDateTime(reader("Date")).ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture) &
                                        " total is " & Convert.ToDecimal(reader("Total")).ToString("N2", Globalization.CultureInfo.InvariantCulture) & "." & Environment.NewLine &
                                        "Thank you for your business."
                    }
                End Using
            End Using
        End Using
    End Function

    Private Function GetVoucherPayload(voucherId As Integer, voucherType As Integer, label As String) As WhatsAppPayload
        Using connection = DatabaseFactory.CreateConnection()
            ' The party is read from DrAccountId when the voucher type parameter equals 1,
            ' otherwise from CrAccountId. The correlated subqueries mean a missing account still
            ' returns the row, with "Customer" and an empty number.
            Using command As New SqlCommand("SELECT TOP 1 v.SerialId, v.[Date], v.Amount, ISNULL((SELECT TOP 1 a.Name FROM Accounts a WHERE a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = CASE WHEN @VoucherType = 1 THEN v.DrAccountId ELSE v.CrAccountId END), 'Customer') AS PartyName, ISNULL((SELECT TOP 1 ISNULL(NULLIF(a.MobileNo, ''), ISNULL(a.PhoneNo, '')) FROM Accounts a WHERE a.EnterpriseId = v.EnterpriseId AND a.BranchId = v.BranchId AND a.Id = CASE WHEN @VoucherType = 1 THEN v.DrAccountId ELSE v.CrAccountId END), '') AS MobileNo FROM Vouchers v WHERE v.EnterpriseId = @EnterpriseId AND v.BranchId = @BranchId AND v.Id = @Id AND v.VoucherType = @VoucherType AND ISNULL(v.Deleted, 0) = 0", connection)
                command.Parameters.AddWithValue("@EnterpriseId", CurrentUser.EnterpriseId)
                command.Parameters.AddWithValue("@BranchId", CurrentUser.BranchId)
                command.Parameters.AddWithValue("@Id", voucherId)
                command.Parameters.AddWithValue("@VoucherType", voucherType)
                connection.Open()

                Using reader = command.ExecuteReader()
                    ' As with invoices, no matching voucher in this enterprise and branch gives
                    ' Nothing.
                    If Not reader.Read() Then Return Nothing
                    Dim partyName As String = Convert.ToString(reader("PartyName"))
                    Return New WhatsAppPayload() With {
                        .MobileNo = Convert.ToString(reader("MobileNo")),
                        .MessageBody = "Dear " & partyName & "," & Environment.NewLine &
                                        "Your " & label & " #" & Convert.ToString(reader("SerialId")) &
                                        " dated " & Convert.ToDateTime(reader("Date")).ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture) &
                                        " amount is " & Convert.ToDecimal(reader("Amount")).ToString("N2", Globalization.CultureInfo.InvariantCulture) & "." & Environment.NewLine &
                                        "Thank you."
                    }
                End Using
            End Using
        End Using
    End Function

    Private Shared Function IsLocalUrl(url As String) As Boolean
        If String.IsNullOrWhiteSpace(url) Then Return False
        For Each ch As Char In url
            ' Backslashes are refused because browsers may read "/\host" like "//host". Control
            ' and whitespace characters are refused so they cannot be used to hide a scheme.
            If Char.IsControl(ch) OrElse Char.IsWhiteSpace(ch) OrElse ch = "\"c Then Return False
        Next
        If url.StartsWith("~/", StringComparison.Ordinal) Then url = url.Substring(1)
        If url.StartsWith("/", StringComparison.Ordinal) Then
            ' A lone "/" is allowed; a second leading slash would make it protocol-relative.
            Return url.Length = 1 OrElse url(1) <> "/"c
        End If
        Dim pathEnd As Integer = url.IndexOfAny(New Char() {"/"c, "?"c, "#"c})
        Dim firstSegment As String = If(pathEnd >= 0, url.Substring(0, pathEnd), url)
        ' Only the text before the first "/", "?" or "#" is checked. "List.aspx?t=a:b" passes,
        ' while "javascript:x" does not.
        Return firstSegment.IndexOf(":"c) < 0
    End Function

    ''' <summary>
    ''' The error flag only adds a CSS class; the message text is shown either way.
    ''' </summary>
    Private Sub ShowStatus(message As String, isError As Boolean)
        lblStatus.Text = message
        lblStatus.CssClass = If(isError, "status-message status-error", "status-message")
    End Sub

    ''' <summary>
    ''' Carries the number and text from the reader methods to the send or redirect step; either
    ''' value may be empty.
    ''' </summary>
    Private NotInheritable Class WhatsAppPayload
        Public Property MobileNo As String
        Public Property MessageBody As String
    End Class
End Class
