' Lets holders of the SECURITY_MANAGE permission view and change the default number of days before
' a customer follow up is due. The first load fills the text box from CustomerFollowUpService. On
' save, the text is parsed, SaveAutoDays accepts it or returns an error that is shown, and after a
' successful save the stored value is read back and displayed.
Partial Public Class Setup_CustomerFollowUpPolicy
    Inherits AuthenticatedPage

    Private ReadOnly _service As New CustomerFollowUpService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys() As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Title = "Customer Follow Up Setup"

        If Not IsPostBack Then
            txtAutoDays.Text = _service.GetAutoDays().ToString(Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub

    Protected Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim errorMessage As String = String.Empty

        If Not _service.SaveAutoDays(ParseInteger(txtAutoDays.Text), errorMessage) Then
            ShowMessage(errorMessage, True)
            Return
        End If

        txtAutoDays.Text = _service.GetAutoDays().ToString(Globalization.CultureInfo.InvariantCulture)
        ShowMessage("Customer follow up setup saved successfully.", False)
    End Sub

    ''' <summary>
    ''' The text is tried with the invariant culture first and, if that yields 0, again with the
    ''' current culture. Text that fails both, such as "abc", returns 0, which SaveAutoDays must
    ''' accept or reject.
    ''' </summary>
    Private Function ParseInteger(value As String) As Integer
        Dim result As Integer
        Integer.TryParse(value, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, result)

        If result = 0 Then
            Integer.TryParse(value, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, result)
        End If

        Return result
    End Function

    Private Sub ShowMessage(message As String, isError As Boolean)
        lblMessage.Text = message
        ' Blank text resets the label to the neutral style; otherwise the label gets the error or
        ' success style.
        lblMessage.CssClass = If(String.IsNullOrWhiteSpace(message), "status-message", If(isError, "status-message status-error", "status-message status-success"))
    End Sub
End Class
