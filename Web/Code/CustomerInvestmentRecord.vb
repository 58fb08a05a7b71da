' Holds one customer investment entry: its enterprise, branch and account, the amount, the type
' and benchmark, an optional period, and audit fields for who entered and changed it.
Imports System

Public Class CustomerInvestmentRecord
    Public Property InvestmentId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property AccountId As Integer
    Public Property CustomerName As String
    Public Property InvestmentDate As Date
    ''' <summary>
    ''' Both period dates are nullable, so a record may carry no period, while InvestmentDate always
    ''' holds a value.
    ''' </summary>
    Public Property PeriodStartDate As Date?
    Public Property PeriodEndDate As Date?
    Public Property InvestmentTypeKey As String
    Public Property CustomTypeName As String
    Public Property InvestmentTypeName As String
    Public Property BenchmarkId As Integer
    Public Property BenchmarkName As String
    Public Property InvestedAmount As Decimal
    Public Property ReferenceNo As String
    Public Property Remarks As String
    ''' <summary>
    ''' Creator and last modifier are stored as login ids, and only the creator also has a display
    ''' name.
    ''' </summary>
    Public Property CreatedByLoginId As Integer
    Public Property CreatedByName As String
    Public Property EntryTime As Date?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedTime As Date?
    Public Property Deleted As Boolean
End Class
