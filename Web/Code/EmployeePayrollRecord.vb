''' <summary>
''' Plain data holder for one employee payroll voucher: pay period, payee, source account, salary
''' components, cheque details and audit fields.
''' </summary>
Public Class EmployeePayrollRecord
    Public Property VoucherId As Integer
    Public Property SerialId As Integer
    Public Property PayrollDate As Date
    Public Property PayrollMonth As Date
    Public Property EmployeeId As Integer
    Public Property EmployeeName As String
    Public Property PaidFromCategoryKey As String
    Public Property PaidFromAccountId As Integer
    Public Property PaidFromName As String
    Public Property BasicSalary As Decimal
    Public Property FuelAllowance As Decimal
    Public Property MobileAllowance As Decimal
    Public Property Bonus As Decimal
    Public Property Deductions As Decimal
    ''' <summary>
    ''' Stored as assigned; nothing here derives it from the salary, allowance, bonus and deduction
    ''' fields.
    ''' </summary>
    Public Property NetAmount As Decimal
    Public Property InstrumentNo As String
    ''' <summary>
    ''' Nullable, so cheque dates may be absent, unlike ChequeStatus, which defaults to 0.
    ''' </summary>
    Public Property ChequeDate As Date?
    Public Property ChequeStatus As Integer
    Public Property ChequeStatusDate As Date?
    Public Property Remarks As String
    Public Property CreatedByName As String
    Public Property CreatedOn As Date?
    Public Property ModifiedByName As String
    Public Property ModifiedOn As Date?
End Class
