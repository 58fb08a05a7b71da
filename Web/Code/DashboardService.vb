' Defines plain records for dashboard activity, salesperson bonus lines, loyalty rules and
' customer analytics. It also defines a thin service that forwards dashboard queries to the
' dashboard repository, scoped by the caller's enterprise and branch. Among the records, only the
' customer analytics one derives a value: its average order value.
Imports System
Imports System.Collections.Generic

''' <summary>
''' One row of the recent-activity list. It is a data holder only.
''' </summary>
Public Class DashboardActivityRecord
    Public Property InvoiceId As Integer
    Public Property SerialId As Integer
    Public Property InvoiceDate As Date
    Public Property InvoiceTypeName As String
    Public Property PartyName As String
    Public Property Total As Decimal
End Class

''' <summary>
''' Holds one salesperson's bonus figures as given. Nothing here derives AdjustedSales, NetBonus or
''' PendingAmount from the other fields.
''' </summary>
Public Class BonusCalculationLineRecord
    Public Property CalculationId As Integer
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property TotalSales As Decimal
    Public Property TotalInvoices As Integer
    Public Property ReturnsAmount As Decimal
    Public Property AdjustedSales As Decimal
    Public Property TargetAmount As Decimal
    Public Property AchievedPercent As Decimal
    Public Property AppliedRule As String
    Public Property GrossBonus As Decimal
    Public Property ReturnDeduction As Decimal
    Public Property NetBonus As Decimal
    Public Property PaidAmount As Decimal
    Public Property PendingAmount As Decimal
End Class

''' <summary>
''' Loyalty program settings. Either bound of the special-bonus date range may be absent because
''' both are nullable.
''' </summary>
Public Class LoyaltyRuleRecord
    Public Property RuleId As Integer
    Public Property RuleName As String
    Public Property IsActive As Boolean
    Public Property PointsPerAmount As Decimal
    Public Property AmountPerPointStep As Decimal
    Public Property FixedPointsPerInvoice As Decimal
    Public Property MinimumInvoiceAmount As Decimal
    Public Property PointsExpiryDays As Integer
    Public Property RedemptionValuePerPoint As Decimal
    Public Property MinimumRedemptionPoints As Decimal
    Public Property MaximumRedemptionAmountPerInvoice As Decimal
    Public Property EnableTierBenefits As Boolean
    Public Property SpecialBonusPoints As Decimal
    Public Property SpecialBonusProductId As Integer
    Public Property SpecialBonusCategory As String
    Public Property SpecialBonusStartDate As Date?
    Public Property SpecialBonusEndDate As Date?
    Public Property LoginId As Integer
    Public Property EntryTime As Date
    Public Property ModifiedBy As Integer
    Public Property ModifiedTime As Date
End Class

Public Class CustomerAnalyticsCustomerRecord
    Public Property CustomerId As Integer
    Public Property CustomerName As String
    Public Property MobileNo As String
    Public Property InvoiceCount As Integer
    Public Property TotalSpending As Decimal
    Public Property FirstInvoiceDate As Date?
    Public Property LastInvoiceDate As Date?
    ''' <summary>
    ''' Computed on each read rather than stored. It returns 0 for zero or negative invoice counts
    ''' instead of dividing. For example, 100 over 3 invoices gives 33.33, and an exact midpoint
    ''' such as 0.125 rounds away from zero to 0.13.
    ''' </summary>
    Public ReadOnly Property AverageOrderValue As Decimal
        Get
            If InvoiceCount <= 0 Then
                Return 0D
            End If
            Return Math.Round(TotalSpending / InvoiceCount, 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
End Class

Public Class DashboardService

    ' Service dependencies for business rules and repository persistence.
    Private ReadOnly _repository As DashboardRepository

    ' Initialize service dependencies.
    Public Sub New()
        _repository = New DashboardRepository()
    End Sub

    ' Provide dashboard KPI snapshot data for unified dashboard.
    Public Function GetSnapshot(currentUser As UserIdentity) As DashboardSnapshotRecord
        ' The snapshot is for the server's current date. The repository call receives the user's
        ' enterprise and branch ids.
        Return _repository.GetSnapshot(currentUser.EnterpriseId, currentUser.BranchId, DateTime.Today)
    End Function

    ' List latest business activities across modules.
    Public Function ListRecentActivity(currentUser As UserIdentity) As List(Of DashboardActivityRecord)
        ' Always asks the repository for 8 items and passes the whole user rather than separate
        ' ids.
        Return _repository.ListRecentActivity(currentUser, 8)
    End Function

    ' Provide sales and return trend points for charting.
    Public Function GetSalesReturnTrend(currentUser As UserIdentity, fromDate As Date, toDate As Date) As List(Of DashboardTrendRecord)
        ' The date range goes to the repository unchanged.
        Return _repository.GetSalesReturnTrend(currentUser.EnterpriseId, currentUser.BranchId, fromDate, toDate)
    End Function

End Class
