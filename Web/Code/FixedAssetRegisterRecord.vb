''' <summary>
''' Plain data holder for one fixed asset: identity, purchase details, remarks and creation and
''' modification audit fields.
''' </summary>
Public Class FixedAssetRegisterRecord
    Public Property Id As Integer
    Public Property AssetCode As String
    Public Property Name As String
    ''' <summary>
    ''' Nullable, so the purchase date may be absent.
    ''' </summary>
    Public Property PurchaseDate As Date?
    Public Property Cost As Decimal
    Public Property Remarks As String
    Public Property CreatedByLoginId As Integer
    Public Property CreatedOn As Date?
    Public Property ModifiedByLoginId As Integer
    Public Property ModifiedOn As Date?
End Class
