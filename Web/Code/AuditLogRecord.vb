' Plain data holder for one audit log entry: who acted, from which address, on what entity, and
' when.
Imports System

Public Class AuditLogRecord
    Public Property AuditId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property ActionType As String
    Public Property ModuleName As String
    Public Property EntityType As String
    ''' <summary>
    ''' EntityId is a String, unlike the Integer ids above.
    ''' </summary>
    Public Property EntityId As String
    Public Property Summary As String
    Public Property Detail As String
    Public Property IpAddress As String
    Public Property EntryTime As DateTime
End Class
