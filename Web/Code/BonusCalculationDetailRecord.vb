''' <summary>
''' Property holder for one row in a salesperson's bonus calculation detail. It carries source
''' invoice references, source, bonus, return-deduction and net amounts, and rule text. It contains
''' no logic.
''' </summary>
Public Class BonusCalculationDetailRecord
    Public Property CalculationId As Integer
    Public Property SalesPersonId As Integer
    Public Property RowNo As Integer
    Public Property EntryType As String
    Public Property SourceInvoiceId As Integer
    Public Property SourceSerialId As Integer
    Public Property EntryDate As Date
    Public Property SourceAmount As Decimal
    Public Property BonusAmount As Decimal
    Public Property ReturnDeductionAmount As Decimal
    Public Property NetAmount As Decimal
    Public Property RuleName As String
    Public Property DetailText As String
End Class
