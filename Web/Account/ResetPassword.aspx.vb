''' <summary>
''' Change-password page linked from the master page (sidebar and top bar): the signed-in user
''' changes their own password through SecurityService.ChangeOwnPassword.
''' </summary>
Partial Class Account_ResetPassword
    Inherits AuthenticatedPage

    Private ReadOnly _securityService As New SecurityService()

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return {"PASSWORD_RESET"}
        End Get
    End Property

    Protected Sub btnChangePassword_Click(sender As Object, e As EventArgs) Handles btnChangePassword.Click
        Dim validationMessage As String = String.Empty
        If Not _securityService.ChangeOwnPassword(CurrentUser, txtCurrentPassword.Text, txtNewPassword.Text, txtConfirmPassword.Text, validationMessage) Then
            lblMessage.Text = validationMessage
            lblMessage.CssClass = "status-message status-error"
            Return
        End If

        lblMessage.Text = "Password changed successfully."
        lblMessage.CssClass = "status-message status-success"
    End Sub
End Class
