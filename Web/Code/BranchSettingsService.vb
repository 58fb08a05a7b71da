''' <summary>
''' Applies per-branch settings of the signed-in user's enterprise: reading branches, checking
''' whether a transaction date may be posted or deleted, and saving branch details. Lookups and
''' saves go through one repository and use the user's enterprise id, not one supplied by the
''' caller. Both date checks let administrator roles through first. They then compare the
''' transaction's age in days with a limit from the user's own branch, and a missing branch or a
''' limit of zero or less means no restriction. Failures return False and put the reason in a ByRef
''' message.
''' </summary>
Public Class BranchSettingsService

    ''' <summary>
    ''' Each service instance builds its own repository, and every member below uses it.
    ''' </summary>
    Private ReadOnly _repository As New BranchSettingsRepository()

    Public Function GetBranches(currentUser As UserIdentity) As List(Of BranchSettingsRecord)
        Return _repository.GetBranches(currentUser.EnterpriseId)
    End Function

    Public Function GetBranch(currentUser As UserIdentity, branchId As Integer) As BranchSettingsRecord
        Return _repository.GetBranch(currentUser.EnterpriseId, branchId)
    End Function

    Public Function GetCurrentBranchSettings(currentUser As UserIdentity) As BranchSettingsRecord
        If currentUser Is Nothing Then
            Return Nothing
        End If

        ' Uses the user's own BranchId. Without a session it returns Nothing, which the date
        ' checks treat as having no limit.
        Return _repository.GetBranch(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function IsAdministrator(currentUser As UserIdentity) As Boolean
        If currentUser Is Nothing Then
            Return False
        End If

        ' Any one of these four exact role names is enough, and it skips every day limit in the
        ' two date checks.
        Return currentUser.HasRole("Admin") _
            OrElse currentUser.HasRole("Administrator") _
            OrElse currentUser.HasRole("CEO") _
            OrElse currentUser.HasRole("Q_SOL")
    End Function

    Public Function CanPostTransactionDate(currentUser As UserIdentity, _
                                           transactionDate As Date, _
                                           ByRef validationMessage As String) As Boolean

        ' Cleared first, so a True result always leaves the message as Nothing.
        validationMessage = Nothing

        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        If IsAdministrator(currentUser) Then
            Return True
        End If

        Dim branchSettings As BranchSettingsRecord = GetCurrentBranchSettings(currentUser)
        ' Zero or a negative limit turns the check off, as does having no settings row.
        If branchSettings Is Nothing OrElse branchSettings.BackEntryDaysLimit <= 0 Then
            Return True
        End If

        ' Both sides are midnight dates, so the age is a whole number of days. With a limit of 3
        ' and today the 10th, the 7th gives 3 and is allowed, while the 6th gives 4 and is
        ' rejected. Future dates give a negative age and always pass.
        Dim ageInDays As Double = (Date.Today - transactionDate.Date).TotalDays
        If ageInDays > branchSettings.BackEntryDaysLimit Then
            validationMessage = "Back-date entry is only allowed within " & branchSettings.BackEntryDaysLimit.ToString() & " day(s) for your branch."
            Return False
        End If

        Return True
    End Function

    Public Function CanDeleteTransactionDate(currentUser As UserIdentity, _
                                             transactionDate As Date?, _
                                             ByRef validationMessage As String) As Boolean

        validationMessage = Nothing

        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        ' Administrators pass before the date is looked at, so for them a missing date is still
        ' allowed.
        If IsAdministrator(currentUser) Then
            Return True
        End If

        If Not transactionDate.HasValue Then
            validationMessage = "The transaction date could not be determined."
            Return False
        End If

        Dim branchSettings As BranchSettingsRecord = GetCurrentBranchSettings(currentUser)
        If branchSettings Is Nothing OrElse branchSettings.InvoiceDeleteDaysLimit <= 0 Then
            Return True
        End If

        ' Uses the same age rule as posting, but checks against the delete limit.
        Dim ageInDays As Double = (Date.Today - transactionDate.Value.Date).TotalDays
        If ageInDays > branchSettings.InvoiceDeleteDaysLimit Then
            validationMessage = "Delete is only allowed within " & branchSettings.InvoiceDeleteDaysLimit.ToString() & " day(s) for your branch."
            Return False
        End If

        Return True
    End Function

    Public Function SaveBranch(currentUser As UserIdentity, record As BranchSettingsRecord, ByRef validationMessage As String) As Boolean
        If currentUser Is Nothing Then
            validationMessage = "User session was not found."
            Return False
        End If

        ' The checks run in a fixed order and stop at the first failure, so the user sees one
        ' message at a time.
        If String.IsNullOrWhiteSpace(record.BranchName) Then
            validationMessage = "Branch name is required."
            Return False
        End If

        If record.GSTPercentage < 0D Then
            validationMessage = "GST percentage cannot be negative."
            Return False
        End If

        If record.SalesReturnDaysLimit < 0 OrElse record.InvoiceDeleteDaysLimit < 0 OrElse record.BackEntryDaysLimit < 0 Then
            validationMessage = "Day-limit settings cannot be negative."
            Return False
        End If

        ' Lengths are measured after trimming. A 198-character name with two trailing spaces
        ' therefore passes the 200 limit.
        If record.BranchName IsNot Nothing AndAlso record.BranchName.Trim().Length > 200 Then
            validationMessage = "Branch name cannot exceed 200 characters."
            Return False
        End If

        If record.ContactNumber IsNot Nothing AndAlso record.ContactNumber.Trim().Length > 100 Then
            validationMessage = "Contact number cannot exceed 100 characters."
            Return False
        End If

        If record.EmailAddress IsNot Nothing AndAlso record.EmailAddress.Trim().Length > 200 Then
            validationMessage = "Email address cannot exceed 200 characters."
            Return False
        End If

        If Not EmailAddressValidator.IsValidOptionalEmail(record.EmailAddress) Then
            validationMessage = "Enter a valid branch email address."
            Return False
        End If

        If record.LogoUrl IsNot Nothing AndAlso record.LogoUrl.Trim().Length > 500 Then
            validationMessage = "Logo URL cannot exceed 500 characters."
            Return False
        End If

        If record.Address IsNot Nothing AndAlso record.Address.Trim().Length > 500 Then
            validationMessage = "Address cannot exceed 500 characters."
            Return False
        End If

        If record.SalesInvoiceTerms1 IsNot Nothing AndAlso record.SalesInvoiceTerms1.Trim().Length > 500 Then
            validationMessage = "Sales invoice terms 1 cannot exceed 500 characters."
            Return False
        End If

        If record.SalesInvoiceTerms2 IsNot Nothing AndAlso record.SalesInvoiceTerms2.Trim().Length > 500 Then
            validationMessage = "Sales invoice terms 2 cannot exceed 500 characters."
            Return False
        End If

        ' The enterprise is always replaced with the user's own, whatever the record held.
        record.EnterpriseId = currentUser.EnterpriseId

        ' An id of zero or less marks a new branch, which gets the next id before the name check.
        ' The record keeps that id even if the name check then fails.
        If record.BranchId <= 0 Then
            record.BranchId = _repository.GetNextBranchId(currentUser.EnterpriseId)
        End If

        ' The duplicate-name lookup is given the branch id, which at this point is always filled
        ' in.
        If _repository.BranchNameExists(currentUser.EnterpriseId, record.BranchName, record.BranchId) Then
            validationMessage = "A branch with the same name already exists."
            Return False
        End If

        _repository.SaveBranch(currentUser, record)
        ' Set to Nothing on success, so a message left over from an earlier call does not remain.
        validationMessage = Nothing
        Return True
    End Function

End Class
