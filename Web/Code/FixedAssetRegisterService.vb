''' <summary>
''' Thin layer over FixedAssetRegisterRepository for the fixed asset register, passing the current
''' user along with each asset read, save and delete. EnsureSchema is forwarded as is. Only Save
''' adds logic: a missing record or blank asset name returns 0 with a message, and otherwise it
''' returns whatever the repository's Save returns.
''' </summary>
Public Class FixedAssetRegisterService
    Private ReadOnly _repository As New FixedAssetRegisterRepository()

    Public Sub EnsureSchema()
        _repository.EnsureSchema()
    End Sub

    Public Function GetAssets(ByVal currentUser As UserIdentity) As List(Of FixedAssetRegisterRecord)
        Return _repository.GetAssets(currentUser)
    End Function

    Public Function GetAsset(ByVal currentUser As UserIdentity, ByVal assetId As Integer) As FixedAssetRegisterRecord
        Return _repository.GetAsset(currentUser, assetId)
    End Function

    Public Function Save(ByVal currentUser As UserIdentity, ByVal record As FixedAssetRegisterRecord, ByRef validationMessage As String) As Integer
        validationMessage = String.Empty

        If record Is Nothing Then
            validationMessage = "Fixed asset details are missing."
            Return 0
        End If

        If String.IsNullOrWhiteSpace(record.Name) Then
            validationMessage = "Asset name is required."
            Return 0
        End If

        Return _repository.Save(currentUser, record)
    End Function

    Public Sub Delete(ByVal currentUser As UserIdentity, ByVal assetId As Integer)
        _repository.Delete(currentUser, assetId)
    End Sub
End Class
