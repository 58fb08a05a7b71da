' Renders a printable view of one inventory transfer on the first request, and declares the
' transfer view permission key for the base page. The transfer id comes from the query string. A
' missing, non-numeric or non-positive id, or a transfer the service does not return for the
' current user, ends the response with a 404 text message. Header fields go into labels, and each
' line is copied into a private row type that is bound to the grid.
Partial Class printInventoryTransfer
    Inherits AuthenticatedPage

    Private ReadOnly _service As New InventoryTransferService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"INVENTORY_TRANSFER_VIEW"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Loading happens only on the initial request, and postbacks return straight away.
        If Page.IsPostBack Then Return

        Dim transferId As Integer
        If Not Integer.TryParse(Request.QueryString("Id"), transferId) OrElse transferId <= 0 Then
            Response.StatusCode = 404
            Response.Write("Inventory transfer not found.")
            Response.End()
            Return
        End If

        Dim record = _service.GetTransferPrintRecord(CurrentUser, transferId)
        If record Is Nothing Then
            Response.StatusCode = 404
            Response.Write("Inventory transfer not found.")
            Response.End()
            Return
        End If

        lblSerialId.Text = record.SerialId.ToString(Globalization.CultureInfo.InvariantCulture)
        lblTransferDate.Text = record.TransferDate.ToString("dd-MMM-yyyy", Globalization.CultureInfo.InvariantCulture)
        lblFromBranch.Text = Server.HtmlEncode(record.FromBranchName)
        lblToBranch.Text = Server.HtmlEncode(record.ToBranchName)
        lblRemarks.Text = Server.HtmlEncode(record.Remarks)
        ' Invariant N2 formatting always uses comma grouping and two decimals, so 1234.5 shows as
        ' "1,234.50".
        lblGrandTotal.Text = record.TotalAmount.ToString("N2", Globalization.CultureInfo.InvariantCulture)

        ' A line with no expiry date gets an empty ExpiryText. Its date uses a numeric month-first
        ' format, unlike the header's abbreviated month name.
        Dim lines = record.Lines.Select(Function(item) New PrintLine With {
            .ProductName = item.ProductName,
            .Barcode = item.Barcode,
            .BatchNo = item.BatchNo,
            .ExpiryText = If(item.ExpiryDate.HasValue, item.ExpiryDate.Value.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture), String.Empty),
            .Qty = item.Qty,
            .Rate = item.Rate,
            .Amount = item.Amount
        }).ToList()

        gvPrintLines.DataSource = lines
        gvPrintLines.DataBind()
    End Sub

    Private NotInheritable Class PrintLine
        Public Property ProductName As String
        Public Property Barcode As String
        Public Property BatchNo As String
        Public Property ExpiryText As String
        Public Property Qty As Decimal
        Public Property Rate As Decimal
        Public Property Amount As Decimal
    End Class
End Class
