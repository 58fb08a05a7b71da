''' <summary>
''' Reads and saves employee accounts for the current user, with reads scoped to that user's
''' enterprise and branch. Save validates name and category, stamps the record with the user's
''' enterprise, branch, login and the server time, rejects a duplicate name, trims the text fields,
''' sets EmployeeCategory from the stored category record, checks the optional email, and only then
''' hands the record to the repository. Each failed check returns False with its message in
''' validationMessage, which is cleared on success. Delete checks only that an id was given and
''' scopes the removal by enterprise alone.
''' </summary>
Public Class EmployeeService
    Private ReadOnly _repository As New EmployeeRepository()
    Private ReadOnly _categoryService As New AccountCategoryService()

    Public Function GetEmployeeCategories(currentUser As UserIdentity) As List(Of LookupItemRecord)
        ' The same fixed "EMPLOYEE" key is passed for every user, so the options always come from
        ' that one category group.
        Return _categoryService.GetLookupOptions(currentUser, "EMPLOYEE")
    End Function

    Public Function GetEmployees(currentUser As UserIdentity) As List(Of EmployeeRecord)
        Return _repository.GetEmployees(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetSalesPersons(currentUser As UserIdentity) As List(Of LookupItemRecord)
        Return _repository.GetSalesPersons(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetEmployee(currentUser As UserIdentity, accountId As Integer) As EmployeeRecord
        Return _repository.GetEmployee(currentUser.EnterpriseId, currentUser.BranchId, accountId)
    End Function

    Public Function Save(currentUser As UserIdentity, employee As EmployeeRecord, ByRef validationMessage As String) As Boolean
        If String.IsNullOrWhiteSpace(employee.Name) Then
            validationMessage = "Employee name is required."
            Return False
        End If

        If employee.MasterCategoryId <= 0 Then
            validationMessage = "Employee category is required."
            Return False
        End If

        ' These overwrite whatever the caller set, so a saved employee always carries the current
        ' user's enterprise, branch and login, and the time comes from the server clock.
        employee.EnterpriseId = currentUser.EnterpriseId
        employee.BranchId = currentUser.BranchId
        employee.CreatedByLoginId = currentUser.UserId
        employee.EntryTime = DateTime.Now
        ' A new employee, with an AccountId of 0 or less, gets its id from the repository as it is
        ' saved, so the duplicate check below excludes no account for it.
        ' The duplicate check uses the trimmed name and takes no branch. The name must therefore
        ' be unique across the whole enterprise.
        If _repository.NameExists(currentUser.EnterpriseId, employee.Name.Trim(), employee.AccountId) Then
            validationMessage = "Another account with this name already exists."
            Return False
        End If

        ' Trimming here matches the trimmed name used in the duplicate check, so " Driver " and
        ' "Driver" collide and the stored name has no outer spaces.
        employee.Name = employee.Name.Trim()
        ' A missing optional field becomes an empty string, so the repository never receives
        ' Nothing for these fields.
        employee.ContactPerson = If(employee.ContactPerson, String.Empty).Trim()
        employee.ContactNo = If(employee.ContactNo, String.Empty).Trim()
        employee.CnicNo = If(employee.CnicNo, String.Empty).Trim()
        employee.PhoneNo = If(employee.PhoneNo, String.Empty).Trim()
        employee.MobileNo = If(employee.MobileNo, String.Empty).Trim()
        employee.EmailAddress = If(employee.EmailAddress, String.Empty).Trim()
        employee.Address = If(employee.Address, String.Empty).Trim()
        employee.EmployeeCategory = If(employee.EmployeeCategory, String.Empty).Trim()
        If employee.MasterCategoryId > 0 Then
            ' The category is fetched by id within the current user's scope; an id that no longer
            ' resolves fails the save instead of storing a dangling link.
            Dim selectedCategory As AccountCategoryRecord = _categoryService.GetCategory(currentUser, employee.MasterCategoryId)
            If selectedCategory Is Nothing Then
                validationMessage = "Selected employee category was not found."
                Return False
            End If

            ' The shown category text always comes from the category record, so it matches the
            ' chosen id whatever text the caller sent.
            employee.EmployeeCategory = selectedCategory.CategoryName
        Else
            employee.EmployeeCategory = String.Empty
        End If

        ' The check runs on the trimmed address, so surrounding spaces alone never make it fail.
        If Not EmailAddressValidator.IsValidOptionalEmail(employee.EmailAddress) Then
            validationMessage = "Enter a valid employee email address."
            Return False
        End If

        _repository.Save(employee)
        validationMessage = Nothing
        Return True
    End Function

    Public Function Delete(currentUser As UserIdentity, accountId As Integer, ByRef validationMessage As String) As Boolean
        If accountId <= 0 Then
            validationMessage = "Select an employee first."
            Return False
        End If

        ' Only the enterprise id and account id are passed; no branch is given for the delete.
        _repository.Delete(currentUser.EnterpriseId, accountId)
        validationMessage = Nothing
        Return True
    End Function
End Class
