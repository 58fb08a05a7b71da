Partial Public Class Account_Login

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected WithEvents ValidationSummary1 As Global.System.Web.UI.WebControls.ValidationSummary

    Protected WithEvents txtUserName As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents rfvUserName As Global.System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents rfvPassword As Global.System.Web.UI.WebControls.RequiredFieldValidator

    Protected WithEvents chkRememberMe As Global.System.Web.UI.WebControls.CheckBox

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    Protected WithEvents btnLogin As Global.System.Web.UI.WebControls.Button
End Class
