' Describes one bonus rule: its type and period, percentage or fixed amount, threshold and target,
' the salesperson it covers, active flag, date window and audit stamps.
Imports System

Public Class BonusRuleRecord
    Public Property RuleId As Integer
    Public Property RuleName As String
    Public Property RuleType As String
    Public Property PeriodType As String
    Public Property BonusPercent As Decimal
    Public Property FixedBonusAmount As Decimal
    Public Property ThresholdAmount As Decimal
    Public Property TargetAmount As Decimal
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property ApplyToAllSalesPersons As Boolean
    Public Property IsActive As Boolean
    ''' <summary>
    ''' StartDate and EndDate are nullable, so either may hold Nothing.
    ''' </summary>
    Public Property StartDate As Date?
    Public Property EndDate As Date?
    Public Property CreatedByLoginId As Integer
    Public Property CreatedOn As Date?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedOn As Date?
End Class
