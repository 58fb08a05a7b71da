Partial Public Class Account_ResetPassword

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtCurrentPassword As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents txtNewPassword As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents txtConfirmPassword As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents btnChangePassword As Global.System.Web.UI.WebControls.Button
End Class
