' Sends every request to the dashboard when authenticated, and to the login page otherwise.
Imports System.Web.UI


Partial Class _Default
  Inherits BasePage

  Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
    If (Request.IsAuthenticated) Then
      Response.Redirect("~/Dashboard/Home.aspx", False)
    Else
      Response.Redirect("~/Account/Login.aspx", False)
    End If

    ' Passing False above means the redirect doesn't abort the thread. This call skips the rest of
    ' the pipeline instead.
    Context.ApplicationInstance.CompleteRequest()
  End Sub


End Class
