''' <summary>
''' Holds one ledger line as plain settable properties: its date, source and document references,
''' description, debit and credit amounts, and a running balance value.
''' </summary>
Public Class LedgerEntryRecord
    Public Property EntryDate As Date
    Public Property SourceType As String
    Public Property InvoiceId As Integer
    Public Property MobileNo As String
    Public Property DocumentNo As String
    Public Property ReferenceNo As String
    Public Property Description As String
    Public Property DebitAmount As Decimal
    Public Property CreditAmount As Decimal
    Public Property RunningBalance As Decimal
End Class
