''' <summary>
''' Plain data records hold sales report rows, loyalty invoice rows, sales trend points, staff
''' performance rows and employee details, with EmployeeRecord extending CustomerRecord.
''' UserIdentity describes the signed-in user. Its HasRole and HasPermission checks read only its
''' own Roles, RoleName and PermissionKeys. Its EnterpriseId scopes the enterprise profile cache and
''' saves in EnterpriseProfileService. Only UserIdentity carries behaviour; every other type is
''' properties alone.
''' </summary>
Public Class SalesReportRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As DateTime
    Public Property CustomerName As String
    Public Property ManualInvoiceNo As String
    Public Property GrossAmount As Decimal
    Public Property DiscountAmount As Decimal
    Public Property TotalAmount As Decimal
    Public Property PaymentAmount As Decimal
    Public Property BalanceAmount As Decimal
    Public Property LoginName As String
End Class

Public Class LoyaltyInvoiceProcessRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As DateTime
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property NetAmount As Decimal
    Public Property LoyaltyPointsEarned As Decimal
    Public Property LoyaltyPointsRedeemed As Decimal
    Public Property LoyaltyRedemptionAmount As Decimal
    Public Property Deleted As Boolean
End Class

Public Class SalesTrendPointRecord
    Public Property PeriodStart As DateTime
    Public Property PeriodLabel As String
    Public Property InvoiceCount As Integer
    Public Property GrossSalesAmount As Decimal
    Public Property DiscountAmount As Decimal
    Public Property NetSalesAmount As Decimal
    Public Property TaxAmount As Decimal
End Class

Public Class UserIdentity
    Public Property UserId As Integer
    Public Property UserName As String
    Public Property DisplayName As String
    Public Property RoleName As String
    ''' <summary>
    ''' EnterpriseProfileService builds its session cache key from this value and copies it onto
    ''' every saved profile, so it decides which enterprise a user reads and writes.
    ''' </summary>
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property AccountId As Integer
    Public Property RequiresOtp As Boolean
    Public Property LegacyCategoryId As Integer
    Public Property StatusId As Integer
    Public Property MaxSalesDiscountPercent As Decimal
    Public Property AllowBonusItems As Boolean
    ''' <summary>
    ''' These three lists start empty rather than Nothing, so HasRole and HasPermission can
    ''' enumerate them on a freshly built identity; assigning Nothing to Roles or PermissionKeys
    ''' would make those checks throw.
    ''' </summary>
    Public Property Roles As New List(Of AppRoleRecord)()
    Public Property PermissionKeys As New List(Of String)()
    Public Property AccessibleBranches As New List(Of BranchAccessRecord)()
    Public Property CurrentBranchName As String
    Public Property SessionToken As String

    ''' <summary>
    ''' Matches case-insensitively against both the Roles list and the single RoleName, so a role
    ''' held in either place counts.
    ''' </summary>
    Public Function HasRole(ByVal requestedRoleName As String) As Boolean
        ' A blank role name never matches.
        If String.IsNullOrWhiteSpace(requestedRoleName) Then
            Return False
        End If

        ' Any stops at the first matching role. For example, with Roles holding only Manager and
        ' RoleName set to Cashier, HasRole("cashier") fails on the list but returns True through
        ' RoleName. A role entry whose RoleName is Nothing simply fails to match.
        Return Roles.Any(Function(roleItem) String.Equals(roleItem.RoleName, requestedRoleName, StringComparison.OrdinalIgnoreCase)) OrElse
               String.Equals(RoleName, requestedRoleName, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Keys are compared ignoring case, so "Sales.View" and "sales.view" are the same permission. A
    ''' blank key always returns False.
    ''' </summary>
    Public Function HasPermission(ByVal permissionKey As String) As Boolean
        If String.IsNullOrWhiteSpace(permissionKey) Then
            Return False
        End If

        ' The comparison is ordinal with case folded, not culture-aware. An empty PermissionKeys
        ' list denies every key, so AuthenticatedPage refuses any page that lists a required
        ' permission.
        Return PermissionKeys.Any(Function(item) String.Equals(item, permissionKey, StringComparison.OrdinalIgnoreCase))
    End Function
End Class

Public Class StaffPerformanceRecord
    Public Property LoginId As Integer
    Public Property LoginName As String
    Public Property InvoiceCount As Integer
    Public Property SalesAmount As Decimal
    Public Property ReturnAmount As Decimal
    Public Property DiscountAmount As Decimal
    Public Property AverageBillAmount As Decimal
    Public Property RankNo As Integer
End Class

''' <summary>
''' Inherits every CustomerRecord property and adds the employee-only fields below.
''' </summary>
Public Class EmployeeRecord
    Inherits CustomerRecord

    Public Property EmployeeCategory As String
    Public Property ContactPerson As String
    Public Property ContactNo As String
    Public Property BasicSalary As Decimal
    Public Property FuelAllowance As Decimal
    Public Property MobileAllowance As Decimal
End Class
