''' <summary>
''' Data holder for one menu entry: key, title, URL, permission key, enabled flag and sort order.
''' </summary>
Public Class AppMenuConfigurationRecord
    Public Property MenuKey As String
    Public Property MenuTitle As String
    Public Property MenuUrl As String
    Public Property PermissionKey As String
    Public Property IsEnabled As Boolean
    Public Property SortOrder As Integer
End Class
