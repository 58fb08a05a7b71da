' Plain data holder for a named expected sales multiple per enterprise and branch, with default
' and active flags, creator details and an optional entry time.
Imports System

Public Class CustomerInvestmentBenchmarkRecord

    Public Property BenchmarkId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property BenchmarkName As String
    Public Property ExpectedSalesMultiple As Decimal
    Public Property IsDefault As Boolean
    Public Property IsActive As Boolean
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property EntryTime As Nullable(Of DateTime)

End Class
