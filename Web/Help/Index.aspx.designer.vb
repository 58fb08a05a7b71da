Partial Public Class Help_IndexPage

    '''<summary>
    '''rptSections control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptSections As Global.System.Web.UI.WebControls.Repeater
End Class
