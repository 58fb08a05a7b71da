Namespace ASP
Partial Public Class error_aspx

    '''<summary>
    '''litReferenceCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents litReferenceCode As Global.System.Web.UI.WebControls.Literal
End Class
End Namespace
