' Declares SECURITY_MANAGE as the required permission and edits the sales discount policy's
' minimum margin percent and auto barcode starting number. On the first request the service's
' policy is written into the text boxes; on save the boxes are parsed into a record and passed to
' the service, which either returns an error to show or is followed by a rebind and a success
' message.
Imports System.Data.SqlClient
Imports System.Globalization

Partial Class Setup_SalesDiscountPolicy
    Inherits AuthenticatedPage

    Private ReadOnly _service As SalesDiscountPolicyService = New SalesDiscountPolicyService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Title = "Sales Discount Setup"
        ' Binding only on the first request keeps posted text box values from being overwritten
        ' before btnSave_Click reads them.
        If Not Me.IsPostBack Then
            BindPolicy()
        End If
    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim policy As New SalesDiscountPolicyRecord() With {
            .MinimumMarginPercent = ParseDecimal(txtMinimumMarginPercent.Text),
            .AutoBarcodeStartingNumber = ParseLong(txtAutoBarcodeStartingNumber.Text)
        }

        Dim errorMessage As String = String.Empty
        If Not _service.SavePolicy(policy, errorMessage) Then
            ShowMessage(errorMessage, True)
            Exit Sub
        End If

        BindPolicy()
        ShowMessage("Sales discount setup saved successfully.", False)
    End Sub

    Private Sub BindPolicy()
        Dim policy = _service.GetPolicy()
        txtMinimumMarginPercent.Text = policy.MinimumMarginPercent.ToString("0.##", CultureInfo.InvariantCulture)
        ' Values below 1 display as 1, so a stored 0 shows as "1".
        txtAutoBarcodeStartingNumber.Text = Math.Max(policy.AutoBarcodeStartingNumber, 1L).ToString(CultureInfo.InvariantCulture)
    End Sub

    Private Shared Function ParseDecimal(ByVal value As String) As Decimal
        Dim decimalValue As Decimal
        ' A result of 0, from failure or a literal zero, falls back to the current culture with
        ' thousands separators allowed; unparseable text returns 0.
        Decimal.TryParse(value, System.Globalization.NumberStyles.Any And Not System.Globalization.NumberStyles.AllowThousands, CultureInfo.InvariantCulture, decimalValue)
        If decimalValue = 0D Then
            Decimal.TryParse(value, System.Globalization.NumberStyles.Any, CultureInfo.CurrentCulture, decimalValue)
        End If
        Return decimalValue
    End Function

    Private Shared Function ParseLong(ByVal value As String) As Long
        Dim longValue As Long
        Long.TryParse(value, System.Globalization.NumberStyles.Any, CultureInfo.InvariantCulture, longValue)
        ' Zero or negative results retry with the current culture; a second failure leaves 0.
        If longValue <= 0L Then
            Long.TryParse(value, System.Globalization.NumberStyles.Any, CultureInfo.CurrentCulture, longValue)
        End If
        Return longValue
    End Function

    Private Sub ShowMessage(ByVal message As String, ByVal isError As Boolean)
        lblMessage.Text = message
        ' Blank messages get only the neutral class.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
