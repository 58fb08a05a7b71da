Imports System
Imports System.Data.SqlClient

Public Class BonusCalculationHeaderRecord
    Public Property CalculationId As Integer
    Public Property PeriodType As String
    Public Property PeriodStart As DateTime
    Public Property PeriodEnd As DateTime
    Public Property RequestedSalesPersonId As Integer
    Public Property RequestedSalesPersonName As String
    Public Property IsCurrent As Boolean
    Public Property Remarks As String
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property CreatedOn As DateTime?
End Class

Public Class BonusVoucherCandidateRecord
    Public Property CalculationId As Integer
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property GrossBonus As Decimal
    Public Property ReturnDeduction As Decimal
    Public Property NetBonus As Decimal
    Public Property PaidAmount As Decimal
    Public Property PendingAmount As Decimal
End Class

Public Class InvestorRecord
    Public Property AccountId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property Name As String
    Public Property PhoneNo As String
    Public Property MobileNo As String
    Public Property Address As String
    Public Property InvestmentAmount As Decimal
    Public Property BalanceSide As String
    Public Property IsInactive As Boolean
    Public Property CreatedByLoginId As Integer
    Public Property EntryTime As DateTime
    Public Property SharePercent As Decimal
End Class

Public Class CategoryBrandPerformanceRecord
    Public Property DimensionName As String
    Public Property InvoiceCount As Integer
    Public Property QuantitySold As Decimal
    Public Property SalesAmount As Decimal
    Public Property ProfitAmount As Decimal
    Public Property ContributionPercent As Decimal
End Class
