Partial Class MenuSetup_FixedAssets
    Inherits MasterDataHostPageBase
End Class
