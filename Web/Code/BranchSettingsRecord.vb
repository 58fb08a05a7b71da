Imports Microsoft.VisualBasic

''' <summary>
''' Holds values only, with no validation or logic; any property left unset keeps its type's
''' default: 0, Nothing for strings, False for flags.
''' </summary>
Public Class BranchSettingsRecord

    Public Property EnterpriseId() As Integer


    Public Property BranchId() As Integer


    Public Property BranchName() As String


    ''' <summary>
    ''' Decimal keeps this value exact in base ten, and no range is enforced here.
    ''' </summary>
    Public Property GSTPercentage() As Decimal


    Public Property IncludeGstOnSalesReturnAmount() As Boolean


    Public Property LogoUrl() As String


    Public Property ContactNumber() As String


    Public Property EmailAddress() As String


    Public Property Address() As String


    Public Property SalesInvoiceTerms1() As String


    Public Property SalesInvoiceTerms2() As String


    ''' <summary>
    ''' These day limits accept zero or negative values unchanged.
    ''' </summary>
    Public Property SalesReturnDaysLimit() As Integer


    Public Property InvoiceDeleteDaysLimit() As Integer


    Public Property BackEntryDaysLimit() As Integer


    Public Property ShowBatchOnSalesInvoice() As Boolean


    Public Property ShowExpiryOnSalesInvoice() As Boolean


    Public Property RestrictSalesToAvailableQty() As Boolean
End Class
