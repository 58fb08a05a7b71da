''' <summary>
''' Holds small record types, an optional email check and MasterDataService, which serves setup
''' lists through one shared table of definitions. Each MasterDataService call resolves its key to a
''' MasterDataDefinition through GetDefinition, which throws on an unknown key. It then passes that
''' definition, together with the current user's EnterpriseId and BranchId, to MasterDataRepository.
''' Save and Delete report refusals through a ByRef validationMessage and return False; on success
''' they return True with the message cleared to Nothing.
''' </summary>
Public Class AppRoleRecord
    Public Property RoleId As Integer
    Public Property RoleName As String
    Public Property IsActive As Boolean
End Class

Public Class LoyaltyRedemptionQuoteRecord
    Public Property RequestedPoints As Decimal
    Public Property ApprovedPoints As Decimal
    Public Property RedemptionAmount As Decimal
    Public Property AvailablePoints As Decimal
    Public Property MinimumRedemptionPoints As Decimal
    Public Property MaximumAmountPerInvoice As Decimal
    Public Property ValidationMessage As String
End Class

Public NotInheritable Class EmailAddressValidator
    ''' <summary>
    ''' The private constructor stops instances from being created, so the class is used only
    ''' through its shared function.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Nothing, an empty string or whitespace counts as valid because the address is optional. Any
    ''' other value must parse as a MailAddress and must equal the parsed address, ignoring case.
    ''' </summary>
    Public Shared Function IsValidOptionalEmail(value As String) As Boolean
        Dim emailValue As String = If(value, String.Empty).Trim()
        If emailValue.Length = 0 Then Return True

        Try
            Dim address As New Net.Mail.MailAddress(emailValue)
            Return String.Equals(address.Address, emailValue, StringComparison.OrdinalIgnoreCase)
        Catch
            ' Any parse exception means the address is invalid.
            Return False
        End Try
    End Function
End Class

Public Class MasterDataService
    ''' <summary>
    ''' Built once by the shared constructor and only read afterwards. Keys are compared with
    ''' OrdinalIgnoreCase, so "productgroups" finds the ProductGroups entry.
    ''' </summary>
    Private Shared ReadOnly _definitions As Dictionary(Of String, MasterDataDefinition)

    Private ReadOnly _repository As MasterDataRepository

    Shared Sub New()
        ' HasBranchScope is False for the first three entries (ProductGroups, ProductSubGroups,
        ' Companies) and True for the rest. HasAbbreviation is True only for ProductGroups.
        _definitions = New Dictionary(Of String, MasterDataDefinition)(StringComparer.OrdinalIgnoreCase) From {
            {"ProductGroups", New MasterDataDefinition With {.Key = "ProductGroups", .TableName = "ProductGroups", .DisplayPlural = "Product groups", .DisplaySingular = "product group", .Eyebrow = "Menu setup", .HasBranchScope = False, .HasAbbreviation = True, .PageUrl = "~/MenuSetup/ProductGroups.aspx"}},
            {"ProductSubGroups", New MasterDataDefinition With {.Key = "ProductSubGroups", .TableName = "ProductSubGroups", .DisplayPlural = "Product sub groups", .DisplaySingular = "product sub group", .Eyebrow = "Menu setup", .HasBranchScope = False, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/ProductSubGroups.aspx"}},
            {"Companies", New MasterDataDefinition With {.Key = "Companies", .TableName = "Companies", .DisplayPlural = "Companies", .DisplaySingular = "company", .Eyebrow = "Menu setup", .HasBranchScope = False, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/Companies.aspx"}},
            {"Expenses", New MasterDataDefinition With {.Key = "Expenses", .TableName = "Expenses", .DisplayPlural = "Expenses", .DisplaySingular = "expense", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/Expenses.aspx"}},
            {"ExpenseCategories", New MasterDataDefinition With {.Key = "ExpenseCategories", .TableName = "ExpenseCategories", .DisplayPlural = "Expense categories", .DisplaySingular = "expense category", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/ExpenseCategories.aspx"}},
            {"CashAccounts", New MasterDataDefinition With {.Key = "CashAccounts", .TableName = "CashAccounts", .DisplayPlural = "Cash accounts", .DisplaySingular = "cash account", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/CashAccounts.aspx"}},
            {"PLAccounts", New MasterDataDefinition With {.Key = "PLAccounts", .TableName = "PLAccounts", .DisplayPlural = "P/L accounts", .DisplaySingular = "P/L account", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/PLAccounts.aspx"}},
            {"BankAccounts", New MasterDataDefinition With {.Key = "BankAccounts", .TableName = "BankAccounts", .DisplayPlural = "Bank accounts", .DisplaySingular = "bank account", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/BankAccounts.aspx"}},
            {"FixedAssets", New MasterDataDefinition With {.Key = "FixedAssets", .TableName = "FixedAssets", .DisplayPlural = "Fixed assets", .DisplaySingular = "fixed asset", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/FixedAssets.aspx"}},
            {"MiscellaneousCategories", New MasterDataDefinition With {.Key = "MiscellaneousCategories", .TableName = "MiscellaneousCategories", .DisplayPlural = "Miscellaneous categories", .DisplaySingular = "miscellaneous category", .Eyebrow = "Menu setup", .HasBranchScope = True, .HasAbbreviation = False, .PageUrl = "~/MenuSetup/MiscellaneousCategories.aspx"}}
        }
    End Sub

    Public Sub New()
        _repository = New MasterDataRepository()
    End Sub

    Public Shared Function GetDefinition(key As String) As MasterDataDefinition
        ' A blank key is refused before the lookup, so a Nothing key raises this ArgumentException
        ' instead of the dictionary's own null-key error.
        If String.IsNullOrWhiteSpace(key) OrElse Not _definitions.ContainsKey(key) Then
            Throw New ArgumentException("Unknown master-data definition key.", NameOf(key))
        End If

        Return _definitions(key)
    End Function

    Public Function GetRecords(currentUser As UserIdentity, key As String) As List(Of MasterDataRecord)
        Dim definition As MasterDataDefinition = GetDefinition(key)
        Return _repository.GetRecords(definition, currentUser.EnterpriseId, currentUser.BranchId)
    End Function

    Public Function GetRecord(currentUser As UserIdentity, key As String, id As Integer) As MasterDataRecord
        Dim definition As MasterDataDefinition = GetDefinition(key)
        Return _repository.GetRecord(definition, currentUser.EnterpriseId, currentUser.BranchId, id)
    End Function

    ''' <summary>
    ''' The definition is resolved before any check, so an unknown key throws even when the record
    ''' is missing.
    ''' </summary>
    Public Function Save(currentUser As UserIdentity, key As String, record As MasterDataRecord, ByRef validationMessage As String) As Boolean
        Dim definition As MasterDataDefinition = GetDefinition(key)

        If record Is Nothing Then
            validationMessage = "Record details are missing."
            Return False
        End If

        If String.IsNullOrWhiteSpace(record.Name) Then
            validationMessage = "Name is required."
            Return False
        End If

        ' The duplicate check receives the record's own Id. For a new record that Id is still zero
        ' or less here, because a new Id is assigned only after this check passes.
        If _repository.NameExists(definition, currentUser.EnterpriseId, currentUser.BranchId, record.Name, record.Id) Then
            validationMessage = "A record with the same name already exists."
            Return False
        End If

        ' Enterprise and branch always come from the current user, replacing any values the caller
        ' set on the record.
        record.EnterpriseId = currentUser.EnterpriseId
        record.BranchId = currentUser.BranchId

        ' A record with Id 0 or below is new and receives its Id from GetNextId before the save. A
        ' positive Id is saved under that same Id.
        If record.Id <= 0 Then
            record.Id = _repository.GetNextId(definition, currentUser.EnterpriseId, currentUser.BranchId)
        End If

        _repository.Save(definition, record)
        validationMessage = Nothing
        Return True
    End Function

    Public Function Delete(currentUser As UserIdentity, key As String, id As Integer, ByRef validationMessage As String) As Boolean
        ' The id is checked before the key is resolved, so an id of 0 with an unknown key returns
        ' False without throwing.
        If id <= 0 Then
            validationMessage = "Select a record before deleting."
            Return False
        End If

        Dim definition As MasterDataDefinition = GetDefinition(key)
        ' validationMessage is passed to CanDelete. When CanDelete refuses, this method returns
        ' False without writing a message of its own.
        If Not _repository.CanDelete(definition, currentUser.EnterpriseId, currentUser.BranchId, id, validationMessage) Then
            Return False
        End If

        _repository.Delete(definition, currentUser.EnterpriseId, currentUser.BranchId, id)
        validationMessage = Nothing
        Return True
    End Function

End Class
