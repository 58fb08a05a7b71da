Imports System.Web.Profile

''' <summary>
''' Hosts the shared editor under key MiscellaneousCategories. The editor field must match the
''' control ID in the markup, so rename both together.
''' </summary>
Public Class MenuSetup_MiscellaneousCategories
    Inherits MasterDataHostPageBase
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''editor control.
    '''</summary>
    Protected WithEvents editor As Global.ASP.controls_masterdataeditor_ascx

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As DefaultProfile
        Get
            ' The cast throws if the current profile is not a DefaultProfile.
            Return CType(Me.Context.Profile, DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP._global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP._global_asax)
        End Get
    End Property
End Class
