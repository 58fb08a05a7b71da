''' <summary>
''' Plain row for an expense report: voucher identifiers and date, category and expense names,
''' payment source, amount, remarks and creator.
''' </summary>
Public Class ExpenseReportRecord
    Public Property VoucherId As Integer
    Public Property SerialId As Integer
    Public Property VoucherDate As Date
    Public Property ExpenseCategoryName As String
    Public Property ExpenseName As String
    Public Property PaidFromName As String
    Public Property Amount As Decimal
    Public Property Remarks As String
    Public Property CreatedBy As String
End Class
