' Checks damaged-item entries before handing them to DamageItemRepository, which does all the
' reading and writing. Branch settings decide two things: whether the user counts as an
' administrator, which is passed to history, lookup and delete, and whether the entry date may be
' posted or deleted.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web

Public Class DamageItemService
    Private ReadOnly _repository As New DamageItemRepository()
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    Public Function SearchProducts(currentUser As UserIdentity, keyword As String) As List(Of SalesProductRecord)
        ' A blank or whitespace-only keyword returns an empty list without querying the
        ' repository.
        If String.IsNullOrWhiteSpace(keyword) Then Return New List(Of SalesProductRecord)()
        Return _repository.SearchProducts(currentUser, keyword)
    End Function

    Public Function GetProduct(currentUser As UserIdentity, productId As Integer) As SalesProductRecord
        ' Zero or negative ids return Nothing without querying.
        If productId <= 0 Then Return Nothing
        Return _repository.GetProduct(currentUser, productId)
    End Function

    Public Function GetHistory(currentUser As UserIdentity, fromDate As Date?, toDate As Date?, searchText As String) As List(Of DamageItemRecord)
        Return _repository.GetHistory(currentUser, _branchSettingsService.IsAdministrator(currentUser), fromDate, toDate, searchText)
    End Function

    Public Function GetDamage(currentUser As UserIdentity, damageId As Integer) As DamageItemRecord
        Return _repository.GetDamage(currentUser, damageId, _branchSettingsService.IsAdministrator(currentUser))
    End Function

    Public Function SaveDamage(currentUser As UserIdentity, damageId As Integer, entryDate As Date, remarks As String, lines As List(Of DamageItemLineRecord), ByRef savedId As Integer, ByRef validationMessage As String) As Boolean
        ' The checks run in order and stop at the first failure, so the message names only that
        ' one. On any failure nothing is written and savedId keeps its prior value.
        validationMessage = Nothing
        If lines Is Nothing OrElse lines.Count = 0 Then
            validationMessage = "Add at least one damaged item."
            Return False
        End If

        If Not _branchSettingsService.CanPostTransactionDate(currentUser, entryDate, validationMessage) Then Return False

        ' A single line with a Qty of 0 or below rejects the whole save, even when every other
        ' line is valid.
        For Each line In lines
            If line.Qty <= 0D Then
                validationMessage = "Damage quantity must be greater than zero."
                Return False
            End If
        Next

        savedId = _repository.SaveDamage(currentUser, damageId, entryDate, remarks, lines)
        Return True
    End Function

    Public Function DeleteDamage(currentUser As UserIdentity, damageId As Integer, deleteReason As String, ByRef validationMessage As String) As Boolean
        If damageId <= 0 Then
            validationMessage = "Damage entry was not found."
            Return False
        End If

        If String.IsNullOrWhiteSpace(deleteReason) Then
            validationMessage = "Delete reason is required."
            Return False
        End If

        ' The lookup passes True for the administrator flag, so the entry is found whatever the
        ' user's role. The real role reaches only SoftDeleteDamage.
        Dim existing As DamageItemRecord = _repository.GetDamage(currentUser, damageId, True)
        If existing Is Nothing Then
            validationMessage = "Damage entry was not found."
            Return False
        End If

        ' The date rule is checked against the stored entry date, not against anything the caller
        ' supplies.
        If Not _branchSettingsService.CanDeleteTransactionDate(currentUser, existing.EntryDate, validationMessage) Then Return False

        Return _repository.SoftDeleteDamage(currentUser, damageId, deleteReason, _branchSettingsService.IsAdministrator(currentUser))
    End Function
End Class
