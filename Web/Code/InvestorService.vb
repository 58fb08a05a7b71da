''' <summary>
''' Checks and completes investor records before handing them to InvestorRepository, using the
''' signed-in user's enterprise and branch for every repository call. Save and Delete report
''' problems through the ByRef message and return False as soon as one check fails; on success they
''' set the message to Nothing and return True.
''' </summary>
Public Class InvestorService

    Private ReadOnly _repository As InvestorRepository

    Public Sub New()
        _repository = New InvestorRepository()
    End Sub

    Public Function GetInvestors(ByVal currentUser As UserIdentity) As List(Of InvestorRecord)
        Return _repository.GetInvestors(currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetInvestor(ByVal currentUser As UserIdentity, ByVal accountId As Integer) As InvestorRecord
        ' A non-positive id never reaches the database.
        If accountId <= 0 Then
            Return Nothing
        End If

        Return _repository.GetInvestor(currentUser.EnterpriseId, currentUser.BranchId, accountId)
    End Function

    Public Function Save(ByVal currentUser As UserIdentity, ByVal record As InvestorRecord, ByRef validationMessage As String) As Boolean
        validationMessage = String.Empty

        If currentUser Is Nothing Then
            validationMessage = "Your session expired. Please sign in again."
            Return False
        End If

        If record Is Nothing Then
            validationMessage = "Investor details are required."
            Return False
        End If

        If String.IsNullOrWhiteSpace(record.Name) Then
            validationMessage = "Investor name is required."
            Return False
        End If

        ' The record's own id is passed so an edit that keeps its name is not counted as a
        ' duplicate.
        If _repository.NameExists(currentUser.EnterpriseId, currentUser.BranchId, record.Name, record.AccountId) Then
            validationMessage = "This investor name already exists."
            Return False
        End If

        ' These values always come from the session, overwriting whatever the caller set.
        record.EnterpriseId = currentUser.EnterpriseId
        record.BranchId = currentUser.BranchId
        record.CreatedByLoginId = currentUser.UserId
        record.EntryTime = Date.Now

        ' An id of 0 or less marks a new investor, which gets the next id as it is saved.
        _repository.Save(record)
        ' On success the message is Nothing rather than empty text, so callers should test the
        ' return value.
        validationMessage = Nothing
        Return True
    End Function

    Public Function Delete(ByVal currentUser As UserIdentity, ByVal accountId As Integer, ByRef validationMessage As String) As Boolean
        validationMessage = String.Empty

        If accountId <= 0 Then
            validationMessage = "Select an investor first."
            Return False
        End If

        ' CanDelete may fill validationMessage through the ByRef argument, which is then returned
        ' unchanged.
        If Not _repository.CanDelete(currentUser.EnterpriseId, currentUser.BranchId, accountId, validationMessage) Then
            Return False
        End If

        _repository.Delete(currentUser.EnterpriseId, currentUser.BranchId, accountId)
        validationMessage = Nothing
        Return True
    End Function

End Class
