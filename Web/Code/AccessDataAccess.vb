' Defines data carriers for login accounts: a short header with the login's names, category,
' status and role names, and a fuller record that adds account links, limits, flags, role Ids and
' branch assignments. The AccessDataAccess class declares no members.
Imports System.Data.SqlClient

Public Class LoginAccessHeader
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property DisplayName As String
    Public Property CategoryName As String
    Public Property StatusName As String
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so callers can add role names or loop over them
    ''' without a null check.
    ''' </summary>
    Public Property RoleNames As List(Of String) = New List(Of String)()
End Class

Public Class ManagedLoginRecord
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property Password As String
    Public Property DisplayName As String
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property AccountId As Integer
    Public Property LoginCategoryId As Integer
    Public Property LoginCategoryName As String
    Public Property StatusId As Integer
    Public Property StatusName As String
    Public Property RequiresOtp As Boolean
    Public Property MaxSalesDiscountPercent As Decimal
    Public Property AllowBonusItems As Boolean
    Public Property Deleted As Boolean
    ''' <summary>
    ''' RoleIds, RoleNames and BranchAssignments each start as empty lists, so a new record can be
    ''' filled item by item.
    ''' </summary>
    Public Property RoleIds As List(Of Integer) = New List(Of Integer)()
    Public Property RoleNames As List(Of String) = New List(Of String)()
    Public Property BranchAssignments As List(Of BranchAccessRecord) = New List(Of BranchAccessRecord)()
End Class

Public Class AccessDataAccess
End Class
