''' <summary>
''' Holds customer counts and sales totals for one snapshot and derives the average order value from
''' them.
''' </summary>
Public Class CustomerAnalyticsSnapshotRecord
    Public Property UniqueCustomerCount As Integer
    Public Property NewCustomerCount As Integer
    Public Property RepeatCustomerCount As Integer
    Public Property TotalSalesAmount As Decimal
    Public Property InvoiceCount As Integer

    Public ReadOnly Property AverageOrderValue As Decimal
        Get
            ' With no invoices the average is 0 rather than a division error.
            If InvoiceCount <= 0 Then Return 0D
            ' For example, 100 over 3 invoices gives 33.33, and a tie such as 10.005 rounds up to
            ' 10.01.
            Return Math.Round(TotalSalesAmount / CDec(InvoiceCount), 2, MidpointRounding.AwayFromZero)
        End Get
    End Property
End Class
