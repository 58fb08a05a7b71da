''' <summary>
''' Validates supplier operations for the current user before passing them to a supplier repository,
''' and uses the account category service for supplier categories. Reads and deletes are scoped to
''' the user's enterprise and branch. Save and Delete report failure through a ByRef message and a
''' False return, and they reach the repository only after every check passes.
''' </summary>
Public Class SupplierService
    Private ReadOnly _repository As New SupplierRepository()
    Private ReadOnly _categoryService As New AccountCategoryService()

    Public Function GetSupplierCategories(currentUser As UserIdentity) As List(Of LookupItemRecord)
        ' Supplier categories come from the shared account category service, keyed by SUPPLIER.
        Return _categoryService.GetLookupOptions(currentUser, "SUPPLIER")
    End Function

    Public Function GetSuppliers(currentUser As UserIdentity) As List(Of CustomerRecord)
        Return _repository.GetSuppliers(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetSupplier(currentUser As UserIdentity, accountId As Integer) As CustomerRecord
        Return _repository.GetSupplier(currentUser.EnterpriseId, currentUser.BranchId, accountId)
    End Function

    ''' <summary>
    ''' Checks run in order, and the first failing one sets the message and returns False; only when
    ''' all pass is the record saved and the message cleared.
    ''' </summary>
    Public Function Save(currentUser As UserIdentity, supplier As CustomerRecord, ByRef validationMessage As String) As Boolean
        If String.IsNullOrWhiteSpace(supplier.Name) Then
            validationMessage = "Supplier name is required."
            Return False
        End If

        If supplier.MasterCategoryId <= 0 Then
            validationMessage = "Supplier category is required."
            Return False
        End If

        ' Ownership and entry time come from the current user and clock, overwriting caller
        ' values, and they stay on the passed record even if a later check fails.
        supplier.EnterpriseId = currentUser.EnterpriseId
        supplier.BranchId = currentUser.BranchId
        supplier.CreatedByLoginId = currentUser.UserId
        supplier.EntryTime = DateTime.Now

        ' Zero or below means new; the repository sets the id as it saves, so the name check
        ' excludes no account for a new supplier.
        ' Duplicate names are checked per enterprise, not per branch, using the trimmed name.
        If _repository.NameExists(currentUser.EnterpriseId, supplier.Name.Trim(), supplier.AccountId) Then
            validationMessage = "Another account with this name already exists."
            Return False
        End If

        ' Trimming happens after the name check, which already compared the trimmed name; optional
        ' fields that are Nothing become empty strings.
        supplier.Name = supplier.Name.Trim()
        supplier.UrduName = If(supplier.UrduName, String.Empty).Trim()
        supplier.CnicNo = If(supplier.CnicNo, String.Empty).Trim()
        supplier.PhoneNo = If(supplier.PhoneNo, String.Empty).Trim()
        supplier.MobileNo = If(supplier.MobileNo, String.Empty).Trim()
        supplier.EmailAddress = If(supplier.EmailAddress, String.Empty).Trim()
        supplier.Address = If(supplier.Address, String.Empty).Trim()

        ' Beyond being positive, the category must resolve for this user.
        If _categoryService.GetCategory(currentUser, supplier.MasterCategoryId) Is Nothing Then
            validationMessage = "Selected supplier category was not found."
            Return False
        End If

        ' Checked after trimming, so surrounding spaces do not fail the email.
        If Not EmailAddressValidator.IsValidOptionalEmail(supplier.EmailAddress) Then
            validationMessage = "Enter a valid supplier email address."
            Return False
        End If

        _repository.Save(supplier)
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Same contract as Save: False comes with the reason in validationMessage.
    ''' </summary>
    Public Function Delete(currentUser As UserIdentity, accountId As Integer, ByRef validationMessage As String) As Boolean
        If accountId <= 0 Then
            validationMessage = "Select a supplier first."
            Return False
        End If

        ' A supplier not visible in the user's branch is reported as not found and left undeleted.
        If _repository.GetSupplier(currentUser.EnterpriseId, currentUser.BranchId, accountId) Is Nothing Then
            validationMessage = "Selected supplier was not found."
            Return False
        End If

        ' Keyed by enterprise and id only; the branch is checked by the lookup above.
        _repository.Delete(currentUser.EnterpriseId, accountId)
        validationMessage = Nothing
        Return True
    End Function

End Class
