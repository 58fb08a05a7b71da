' Validates and saves customer accounts for the current user's enterprise and branch, with storage
' in CustomerRepository and category lookups in AccountCategoryService. Save trims the text fields
' and then runs its checks in a fixed order. It stops at the first failure and reports it through
' validationMessage; otherwise it sets the ownership fields and saves. CreateQuickCustomer reuses
' an existing customer found by mobile number, or builds a minimal record and saves it through
' Save with the category requirement relaxed. Delete asks the repository whether removal is
' allowed before removing the account.
Imports System.Collections.Generic
Imports System.Linq

Public Class CustomerService
    Private ReadOnly _repository As New CustomerRepository()
    Private ReadOnly _categoryService As New AccountCategoryService()

    Public Function GetCustomerCategories(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _categoryService.GetLookupOptions(currentUser, "CUSTOMER")
    End Function

    Public Function GetCustomers(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetCustomers(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetCustomer(currentUser As UserIdentity, accountId As Integer) As CustomerRecord
        Return _repository.GetCustomer(currentUser.EnterpriseId, currentUser.BranchId, accountId)
    End Function

    ''' <summary>
    ''' A blank mobile number returns Nothing without querying the repository.
    ''' </summary>
    Public Function GetCustomerByMobile(currentUser As UserIdentity, mobileNo As String) As CustomerRecord
        If String.IsNullOrWhiteSpace(mobileNo) Then
            Return Nothing
        End If

        Return _repository.GetCustomerByMobile(currentUser.EnterpriseId, currentUser.BranchId, SafeTrim(mobileNo))
    End Function

    ''' <summary>
    ''' Changes the passed record in place, and the trimmed values stay even when validation fails.
    ''' allowMissingCategory lets MasterCategoryId be zero or negative. On success validationMessage
    ''' is set to Nothing.
    ''' </summary>
    Public Function Save(currentUser As UserIdentity,
                         customer As CustomerRecord,
                         ByRef validationMessage As String,
                         Optional allowMissingCategory As Boolean = False) As Boolean
        ' Trimming comes first so the emptiness and duplicate checks see the stored form; a
        ' Nothing field becomes an empty string.
        customer.Name = SafeTrim(customer.Name)
        customer.UrduName = SafeTrim(customer.UrduName)
        customer.CnicNo = SafeTrim(customer.CnicNo)
        customer.PhoneNo = SafeTrim(customer.PhoneNo)
        customer.MobileNo = SafeTrim(customer.MobileNo)
        customer.EmailAddress = SafeTrim(customer.EmailAddress)
        customer.Address = SafeTrim(customer.Address)

        If String.IsNullOrWhiteSpace(customer.Name) Then
            validationMessage = "Customer name is required."
            Return False
        End If

        If Not allowMissingCategory AndAlso customer.MasterCategoryId <= 0 Then
            validationMessage = "Customer category is required."
            Return False
        End If

        ' Name uniqueness is checked across the whole enterprise, while the mobile check below is
        ' limited to the current branch.
        If _repository.NameExists(currentUser.EnterpriseId, customer.Name, customer.AccountId) Then
            validationMessage = "Customer name already exists."
            Return False
        End If

        ' An empty mobile number skips the duplicate check, so many customers may have no mobile.
        If Not String.IsNullOrWhiteSpace(customer.MobileNo) AndAlso
           _repository.MobileExists(currentUser.EnterpriseId, currentUser.BranchId, customer.MobileNo, customer.AccountId) Then
            validationMessage = "Customer mobile number already exists."
            Return False
        End If

        If Not EmailAddressValidator.IsValidOptionalEmail(customer.EmailAddress) Then
            validationMessage = "Enter a valid customer email address."
            Return False
        End If

        ' These fields are overwritten on every save, including for existing records. They are set
        ' before the category check below, so a failure there leaves them already changed.
        customer.EnterpriseId = currentUser.EnterpriseId
        customer.BranchId = currentUser.BranchId
        customer.CreatedByLoginId = currentUser.UserId
        customer.EntryTime = Date.Now

        ' The category is only looked up when its id is positive, so a quick customer saved with
        ' category 0 passes this check.
        If customer.MasterCategoryId > 0 AndAlso _categoryService.GetCategory(currentUser, customer.MasterCategoryId) Is Nothing Then
            validationMessage = "Selected customer category was not found."
            Return False
        End If

        ' New records, with AccountId 0, get their id from the repository as it saves them.
        _repository.Save(customer)
        validationMessage = Nothing
        Return True
    End Function

    Public Function CreateQuickCustomer(currentUser As UserIdentity,
                                        mobileNo As String,
                                        optionalName As String,
                                        ByRef customer As CustomerRecord,
                                        ByRef validationMessage As String) As Boolean
        Dim normalizedMobile = SafeTrim(mobileNo)
        If String.IsNullOrWhiteSpace(normalizedMobile) Then
            validationMessage = "Enter mobile number first."
            customer = Nothing
            Return False
        End If

        ' Example: mobile "  555  " is trimmed to "555". If no customer has that number and
        ' optionalName is blank, the new record is named "Customer 555".
        customer = GetCustomerByMobile(currentUser, normalizedMobile)
        If customer IsNot Nothing Then
            validationMessage = Nothing
            Return True
        End If

        Dim customerName As String = SafeTrim(optionalName)
        If String.IsNullOrWhiteSpace(customerName) Then
            customerName = "Customer " & normalizedMobile
        End If

        ' The phone number copies the mobile. The category is the first customer category offered,
        ' or 0 when there are none.
        Dim newCustomer As New CustomerRecord() With {
            .Name = customerName,
            .MobileNo = normalizedMobile,
            .PhoneNo = normalizedMobile,
            .MasterCategoryId = ResolveQuickCustomerCategoryId(currentUser),
            .BalanceSide = "Dr",
            .OpeningBalance = 0D,
            .IsInactive = False
        }

        ' The relaxed category rule stops an empty category list from blocking creation. The name
        ' and mobile duplicate checks still apply, for example when "Customer 555" already exists.
        If Not Save(currentUser, newCustomer, validationMessage, True) Then
            customer = Nothing
            Return False
        End If

        customer = newCustomer
        Return True
    End Function

    Public Function Delete(currentUser As UserIdentity, accountId As Integer, ByRef validationMessage As String) As Boolean
        If accountId <= 0 Then
            validationMessage = "Select a customer first."
            Return False
        End If

        ' CanDelete fills validationMessage itself when it refuses.
        If Not _repository.CanDelete(currentUser.EnterpriseId, currentUser.BranchId, accountId, validationMessage) Then
            Return False
        End If

        ' The delete is keyed by enterprise and account only; the branch is only used in the
        ' CanDelete check above.
        _repository.Delete(currentUser.EnterpriseId, accountId)
        validationMessage = Nothing
        Return True
    End Function

    Private Function SafeTrim(value As String) As String
        If value Is Nothing Then
            Return String.Empty
        End If

        Return value.Trim()
    End Function

    ''' <summary>
    ''' Takes the first option in the order the category service returns, or 0 when the list is
    ''' empty.
    ''' </summary>
    Private Function ResolveQuickCustomerCategoryId(currentUser As UserIdentity) As Integer
        Dim categoryOptions As List(Of LookupItemRecord) = GetCustomerCategories(currentUser)
        Dim firstCategory As LookupItemRecord = categoryOptions.FirstOrDefault()
        If firstCategory Is Nothing Then
            Return 0
        End If

        Return firstCategory.Id
    End Function
End Class
