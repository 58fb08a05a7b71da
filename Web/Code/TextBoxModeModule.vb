''' <summary>
''' Mono's TextBox renders the HTML5 modes (TextMode Date, Month, Number, …) with neither a type nor a
''' value, so a date box shows empty and posts back empty. Registered in web.config, this module gives
''' such boxes their type and value attributes just before each page renders.
''' </summary>
Public Class TextBoxModeModule
    Implements System.Web.IHttpModule

    Public Sub Init(application As System.Web.HttpApplication) Implements System.Web.IHttpModule.Init
        AddHandler application.PreRequestHandlerExecute,
            Sub(sender, e)
                Dim page = TryCast(DirectCast(sender, System.Web.HttpApplication).Context.Handler, System.Web.UI.Page)
                If page IsNot Nothing Then AddHandler page.PreRenderComplete, Sub(s, a) SetModeAttributes(page)
            End Sub
    End Sub

    Private Shared Sub SetModeAttributes(parent As System.Web.UI.Control)
        For Each child As System.Web.UI.Control In parent.Controls
            Dim box = TryCast(child, System.Web.UI.WebControls.TextBox)
            If box IsNot Nothing AndAlso box.TextMode <> TextBoxMode.SingleLine AndAlso box.TextMode <> TextBoxMode.MultiLine AndAlso box.TextMode <> TextBoxMode.Password Then
                box.Attributes("type") = If(box.TextMode = TextBoxMode.DateTimeLocal, "datetime-local", box.TextMode.ToString().ToLowerInvariant())
                box.Attributes("value") = box.Text
            End If
            SetModeAttributes(child)
        Next
    End Sub

    Public Sub Dispose() Implements System.Web.IHttpModule.Dispose
    End Sub
End Class
