Option Strict On
Option Explicit On


Partial Public Class MenuSetup_Companies

    '''<summary>
    '''editor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents editor As Global.ASP.controls_masterdataeditor_ascx
End Class
