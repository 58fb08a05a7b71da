' Holds one account category as plain settable properties: its enterprise and branch scope, its
' name, the party kinds it applies to, salesperson and inactive flags, and the creating login with
' an optional entry time.
Option Strict On
Option Explicit On


Public Class AccountCategoryRecord
    Public Property CategoryId As Integer
    Public Property EnterpriseId As Integer
    Public Property BranchId As Integer
    Public Property CategoryName As String
    Public Property AppliesToCustomer As Boolean
    Public Property AppliesToSupplier As Boolean
    Public Property AppliesToEmployee As Boolean
    Public Property IsSalesPerson As Boolean
    Public Property IsInactive As Boolean
    Public Property CreatedByLoginId As Integer
    Public Property EntryTime As Date?
End Class
