''' <summary>
''' Plain holder for one permission and whether it is assigned.
''' </summary>
Public Class AppPermissionRecord
    Public Property PermissionId As Integer
    Public Property PermissionKey As String
    Public Property PermissionName As String
    Public Property IsAssigned As Boolean
End Class
