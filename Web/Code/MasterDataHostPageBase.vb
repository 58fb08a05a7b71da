''' <summary>
''' Gives every page derived from it one required permission key, SECURITY_MANAGE, through the
''' authenticated page base it inherits.
''' </summary>
Public Class MasterDataHostPageBase
    Inherits AuthenticatedPage

    Protected Overrides ReadOnly Property RequiredPermissionKeys As IEnumerable(Of String)
        Get
            Return New String() {"SECURITY_MANAGE"}
        End Get
    End Property
End Class
