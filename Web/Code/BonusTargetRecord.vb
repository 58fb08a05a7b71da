' Holds one sales bonus target: the amount to reach, a percentage and a fixed bonus, an optional
' date range, and audit fields for its creator and last editor.
Imports System

Public Class BonusTargetRecord
    Public Property TargetId As Integer
    Public Property TargetName As String
    Public Property PeriodType As String
    Public Property SalesPersonId As Integer
    Public Property SalesPersonName As String
    Public Property ApplyToAllSalesPersons As Boolean
    Public Property TargetAmount As Decimal
    Public Property BonusPercent As Decimal
    Public Property FixedBonusAmount As Decimal
    Public Property IsActive As Boolean
    ''' <summary>
    ''' Both dates are nullable, so a target may have no start or end date.
    ''' </summary>
    Public Property StartDate As Nullable(Of DateTime)
    Public Property EndDate As Nullable(Of DateTime)
    Public Property CreatedByLoginId As Integer
    Public Property CreatedOn As Nullable(Of DateTime)
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedOn As Nullable(Of DateTime)
End Class
