''' <summary>
''' Adds no members, so purchase invoice lines have exactly the shape of SalesInvoiceLineRecord.
''' </summary>
Public Class PurchaseInvoiceLineRecord
    Inherits SalesInvoiceLineRecord
End Class
