Partial Class Setup_CustomerFollowUpPolicy

    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    Protected WithEvents txtAutoDays As Global.System.Web.UI.WebControls.TextBox

    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
