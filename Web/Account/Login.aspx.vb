''' <summary>
''' Sign-in page. The user name and password go to AuthService.SignIn; a signed-in user goes on to
''' the ReturnUrl, or to ~/Dashboard/Home.aspx when none is given.
''' </summary>
Partial Class Account_Login
    Inherits BasePage

    Private ReadOnly _authService As New AuthService()

    Protected Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        If Not Page.IsValid Then
            Return
        End If

        If Not _authService.SignIn(txtUserName.Text.Trim(), txtPassword.Text, chkRememberMe.Checked) Then
            lblMessage.Text = "Invalid username or password."
            Return
        End If

        ' Only a path on this site is followed; anything else goes to the dashboard.
        Dim returnUrl As String = Request.QueryString("ReturnUrl")
        If String.IsNullOrWhiteSpace(returnUrl) OrElse Not returnUrl.StartsWith("/", StringComparison.Ordinal) OrElse returnUrl.StartsWith("//", StringComparison.Ordinal) Then
            returnUrl = "~/Dashboard/Home.aspx"
        End If

        Response.Redirect(returnUrl, False)
        Context.ApplicationInstance.CompleteRequest()
    End Sub
End Class
