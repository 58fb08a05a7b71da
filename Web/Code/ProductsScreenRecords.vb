''' <summary>
''' Plain property holders with no behaviour: one describes a loyalty tier through its sales and
''' points thresholds and its earn and redemption multipliers, the other a saleable product variant
''' with its prices, discounts, stock, unit and status fields.
''' </summary>
Public Class LoyaltyTierRecord
Public Property TierId As Integer
Public Property TierName As String
Public Property MinLifetimeSales As Decimal
Public Property MinPointsBalance As Decimal
Public Property EarnMultiplier As Decimal
Public Property RedemptionMultiplier As Decimal
Public Property IsActive As Boolean
End Class

Public Class ProductVariantRecord
Public Property ProductId As Integer
Public Property ProductFamilyId As Integer
Public Property VariantName As String
Public Property VariantCode As String
Public Property Barcode As String
''' <summary>
''' Nullable, so a variant with no tax value set is told apart from one taxed at zero.
''' </summary>
Public Property TaxPercent As Nullable(Of Decimal)
Public Property PurchasePrice As Decimal
Public Property SalePrice As Decimal
Public Property DiscountPercent As Decimal
Public Property DiscountAmount As Decimal
''' <summary>
''' Held as its own value; nothing here derives it from SalePrice and the discount fields.
''' </summary>
Public Property NetSalePrice As Decimal
Public Property MarketSalePrice As Decimal
Public Property MinimumStockLimit As Decimal
Public Property UnitOfMeasure As String
Public Property IsServiceItem As Boolean
Public Property TrackInventory As Boolean
Public Property AlternateSaleUnit As String
Public Property AlternateSaleQty As Decimal
Public Property AlternateSalePrice As Decimal
Public Property StatusId As Integer
Public Property Expirable As Boolean
Public Property IsPrimaryVariant As Boolean
Public Property VariantSortOrder As Integer
Public Property Deleted As Boolean
End Class
