''' <summary>
''' Runs the product catalog rules for families and their variants on top of
''' ProductCatalogRepository, scoping every repository call by the caller's EnterpriseId. The save
''' and delete methods report failure through a ByRef validation message and return False at the
''' first rule broken. Before a failed check they may already have changed the passed records, for
''' example by trimming text. A family must be saved first, since SaveVariant rejects a family
''' without a positive FamilyId. GetVariantDefaults and GetNextBarcode pre-fill a new variant from
''' the family's latest variant, branch settings and the discount policy's barcode starting number.
''' </summary>
Public Class ProductCatalogService
    ''' <summary>
    ''' Each service instance builds its own repositories; nothing is injected or shared between
    ''' instances.
    ''' </summary>
    Private ReadOnly _repository As New ProductCatalogRepository()
    ''' <summary>
    ''' Used here only to read the auto-barcode starting number.
    ''' </summary>
    Private ReadOnly _settingsRepository As New SalesDiscountPolicyRepository()
    ''' <summary>
    ''' Used only to supply the default tax rate when a family has no variants yet.
    ''' </summary>
    Private ReadOnly _branchSettingsService As New BranchSettingsService()

    ''' <summary>
    ''' Like the other lookups below, this passes straight through with the caller's EnterpriseId;
    ''' currentUser is dereferenced without a check, so it must not be Nothing.
    ''' </summary>
    Public Function GetFamilies(ByVal currentUser As UserIdentity, ByVal searchTerm As String) As List(Of ProductFamilyRecord)
        Return _repository.GetFamilies(currentUser.EnterpriseId, searchTerm)
    End Function

    Public Function GetFamily(ByVal currentUser As UserIdentity, ByVal familyId As Integer) As ProductFamilyRecord
        Return _repository.GetFamily(currentUser.EnterpriseId, familyId)
    End Function

    Public Function GetVariants(ByVal currentUser As UserIdentity, ByVal familyId As Integer) As List(Of ProductVariantRecord)
        Return _repository.GetVariants(currentUser.EnterpriseId, familyId)
    End Function

    Public Function GetVariant(ByVal currentUser As UserIdentity, ByVal productId As Integer) As ProductVariantRecord
        Return _repository.GetVariant(currentUser.EnterpriseId, productId)
    End Function

    ''' <summary>
    ''' Builds an unsaved template for a new variant: it copies pricing, unit and stock settings
    ''' from the family's latest variant when there is one, and otherwise falls back to branch
    ''' defaults.
    ''' </summary>
    Public Function GetVariantDefaults(ByVal currentUser As UserIdentity, ByVal familyId As Integer) As ProductVariantRecord
        Dim latestVariant = _repository.GetLastVariantForFamily(currentUser.EnterpriseId, familyId)
        ' With no earlier variant, tax comes from the branch GST percentage, or 0 when branch
        ' settings are missing, and sort order starts at 1.
        If latestVariant Is Nothing Then
            Dim branchSettings = _branchSettingsService.GetCurrentBranchSettings(currentUser)
            Return New ProductVariantRecord() With {
                .TaxPercent = If(branchSettings Is Nothing, 0D, branchSettings.GSTPercentage),
                .StatusId = 1,
                .VariantSortOrder = 1,
                .TrackInventory = False
            }
        End If

        ' Name, code and barcode are not copied, so the user must enter them. TaxPercent is
        ' nullable and is coalesced to 0. Sort order follows the latest variant, so a last order
        ' of 3 gives 4, while a last order of -5 gives Max(-4, 1) = 1.
        Return New ProductVariantRecord() With {
            .ProductFamilyId = familyId,
            .TaxPercent = If(latestVariant.TaxPercent, 0D),
            .PurchasePrice = latestVariant.PurchasePrice,
            .SalePrice = latestVariant.SalePrice,
            .DiscountPercent = latestVariant.DiscountPercent,
            .MarketSalePrice = latestVariant.MarketSalePrice,
            .MinimumStockLimit = latestVariant.MinimumStockLimit,
            .UnitOfMeasure = latestVariant.UnitOfMeasure,
            .IsServiceItem = latestVariant.IsServiceItem,
            .TrackInventory = latestVariant.TrackInventory,
            .AlternateSaleUnit = latestVariant.AlternateSaleUnit,
            .AlternateSaleQty = latestVariant.AlternateSaleQty,
            .AlternateSalePrice = latestVariant.AlternateSalePrice,
            .StatusId = latestVariant.StatusId,
            .Expirable = latestVariant.Expirable,
            .IsPrimaryVariant = False,
            .VariantSortOrder = Math.Max(latestVariant.VariantSortOrder + 1, 1)
        }
    End Function

    Public Function GetGroups(ByVal currentUser As UserIdentity) As List(Of LookupOption)
        Return _repository.GetGroups(currentUser.EnterpriseId)
    End Function

    Public Function GetSubGroups(ByVal currentUser As UserIdentity) As List(Of LookupOption)
        Return _repository.GetSubGroups(currentUser.EnterpriseId)
    End Function

    Public Function GetCompanies(ByVal currentUser As UserIdentity) As List(Of LookupOption)
        Return _repository.GetCompanies(currentUser.EnterpriseId)
    End Function

    ''' <summary>
    ''' Formats the next auto barcode. For example, with a next number of 57 and a width of 6,
    ''' PadLeft gives "000057". A number already as long as the width, such as 1234567, is returned
    ''' unchanged. GetPolicy's result is used without a Nothing check.
    ''' </summary>
    Public Function GetNextBarcode(ByVal currentUser As UserIdentity) As String
        Dim policy = _settingsRepository.GetPolicy()
        ' A starting number of zero or less in the policy is raised to 1 before both repository
        ' calls.
        Dim startingNumber = Math.Max(policy.AutoBarcodeStartingNumber, 1L)
        Dim nextNumber = _repository.GetNextBarcodeNumber(currentUser.EnterpriseId, startingNumber)
        Dim barcodeWidth = _repository.GetAutoBarcodeWidth(currentUser.EnterpriseId, startingNumber)
        Dim barcode = nextNumber.ToString()
        If barcodeWidth > barcode.Length Then
            barcode = barcode.PadLeft(barcodeWidth, "0"c)
        End If
        Return barcode
    End Function

    ''' <summary>
    ''' Normalises and validates a family, gives a new one an id, stamps ownership, then persists
    ''' it; on success validationMessage is cleared.
    ''' </summary>
    Public Function SaveFamily(ByVal currentUser As UserIdentity, ByVal productFamily As ProductFamilyRecord, ByRef validationMessage As String) As Boolean
        ' SafeTrim turns Nothing into an empty string, so the whitespace check below catches
        ' missing names as well as blank ones.
        productFamily.FamilyName = SafeTrim(productFamily.FamilyName)
        productFamily.Description = SafeTrim(productFamily.Description)

        If String.IsNullOrWhiteSpace(productFamily.FamilyName) Then
            validationMessage = "Family name is required."
            Return False
        End If

        ' All three classification ids must be positive; any one at zero or less rejects the save.
        If productFamily.GroupId <= 0 OrElse productFamily.SubGroupId <= 0 OrElse productFamily.CompanyId <= 0 Then
            validationMessage = "Select group, sub group, and company for the product family."
            Return False
        End If

        ' Kept so that a duplicate-name rejection can restore the caller's record and not leave it
        ' holding an id that was never saved.
        Dim originalFamilyId = productFamily.FamilyId
        If productFamily.FamilyId = 0 Then
            ' A new family gets its id before the name check, and that id is passed into the
            ' check.
            productFamily.FamilyId = _repository.GetNextFamilyId(currentUser.EnterpriseId)
        End If

        If _repository.FamilyNameExists(currentUser.EnterpriseId, productFamily.FamilyName, productFamily.FamilyId) Then
            validationMessage = "Family name already exists."
            productFamily.FamilyId = originalFamilyId
            Return False
        End If

        ' Ownership and timestamp fields are set here, overwriting any caller values. EntryTime is
        ' local server time.
        productFamily.EnterpriseId = currentUser.EnterpriseId
        productFamily.CreatedByLoginId = currentUser.UserId
        productFamily.EntryTime = DateTime.Now

        _repository.SaveFamily(productFamily)
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' The steps run in order: check the family, normalise the text fields, apply the service-item
    ''' rules, validate, check the barcode is unique, assign an id, link the variant to the family,
    ''' then persist.
    ''' </summary>
    Public Function SaveVariant(ByVal currentUser As UserIdentity, ByVal productFamily As ProductFamilyRecord, ByVal productVariant As ProductVariantRecord, ByRef validationMessage As String) As Boolean
        If productFamily Is Nothing OrElse productFamily.FamilyId <= 0 Then
            validationMessage = "Save the product family before adding variants."
            Return False
        End If

        productVariant.VariantName = SafeTrim(productVariant.VariantName)
        productVariant.VariantCode = SafeTrim(productVariant.VariantCode)
        productVariant.Barcode = SafeTrim(productVariant.Barcode)
        productVariant.UnitOfMeasure = SafeTrim(productVariant.UnitOfMeasure)
        productVariant.AlternateSaleUnit = SafeTrim(productVariant.AlternateSaleUnit)
        ' Negative tax is clamped to zero, so -5 becomes 0. A Nothing rate stays Nothing.
        If productVariant.TaxPercent IsNot Nothing Then
            productVariant.TaxPercent = Math.Max(productVariant.TaxPercent.Value, 0D)
        End If
        ' Service items carry no stock. They are forced to untracked, non-expiring and a zero
        ' minimum stock, and a negative purchase price is raised to 0.
        If productVariant.IsServiceItem Then
            productVariant.TrackInventory = False
            productVariant.MinimumStockLimit = 0D
            productVariant.Expirable = False
            productVariant.PurchasePrice = Math.Max(productVariant.PurchasePrice, 0D)
        End If

        If String.IsNullOrWhiteSpace(productVariant.VariantName) Then
            validationMessage = "Variant name is required."
            Return False
        End If

        If String.IsNullOrWhiteSpace(productVariant.Barcode) Then
            validationMessage = "Barcode is required for each variant."
            Return False
        End If

        ' Applies only to stock items and needs a strictly higher sale price, so 100 against 100
        ' is rejected. Service items skip this check.
        If Not productVariant.IsServiceItem AndAlso productVariant.SalePrice <= productVariant.PurchasePrice Then
            validationMessage = "Sale price must be greater than purchase price."
            Return False
        End If

        If String.IsNullOrWhiteSpace(productVariant.UnitOfMeasure) Then
            validationMessage = "Unit of measure is required."
            Return False
        End If

        ' If an alternate unit is given, its qty and price must both be positive. Without one,
        ' both are zeroed so old values are not saved.
        If Not String.IsNullOrWhiteSpace(productVariant.AlternateSaleUnit) Then
            If productVariant.AlternateSaleQty <= 0D Then
                validationMessage = "Alternate sale qty must be greater than zero."
                Return False
            End If
            If productVariant.AlternateSalePrice <= 0D Then
                validationMessage = "Alternate sale price must be greater than zero."
                Return False
            End If
        Else
            productVariant.AlternateSaleQty = 0D
            productVariant.AlternateSalePrice = 0D
        End If

        ' Runs before any id is assigned, so a new variant is checked with ProductId 0.
        If _repository.BarcodeExists(currentUser.EnterpriseId, productVariant.Barcode, productVariant.ProductId) Then
            validationMessage = "Barcode already exists."
            Return False
        End If

        ' A new id is drawn only after every check has passed, so rejected saves never take an id.
        If productVariant.ProductId = 0 Then
            productVariant.ProductId = _repository.GetNextProductId(currentUser.EnterpriseId)
        End If

        ' The variant is always tied to the passed family, whatever ProductFamilyId it carried.
        productVariant.ProductFamilyId = productFamily.FamilyId

        ' A sort order of zero or less is stored as 1.
        If productVariant.VariantSortOrder <= 0 Then
            productVariant.VariantSortOrder = 1
        End If

        _repository.SaveVariant(currentUser.EnterpriseId, productFamily, productVariant)
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' The repository decides whether the variant can go and fills in the reason when it cannot.
    ''' Deletion itself is a soft delete.
    ''' </summary>
    Public Function DeleteVariant(ByVal currentUser As UserIdentity, ByVal productId As Integer, ByRef validationMessage As String) As Boolean
        If productId <= 0 Then
            validationMessage = "Select a variant first."
            Return False
        End If

        ' CanDeleteVariant writes validationMessage directly through the ByRef argument, so this
        ' method passes the repository's reason on unchanged.
        If Not _repository.CanDeleteVariant(currentUser.EnterpriseId, productId, validationMessage) Then
            Return False
        End If

        _repository.SoftDeleteVariant(currentUser.EnterpriseId, productId)
        validationMessage = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Nothing becomes an empty string before trimming, so callers never get Nothing back.
    ''' </summary>
    Private Function SafeTrim(ByVal value As String) As String
        Return If(value, String.Empty).Trim()
    End Function

End Class
