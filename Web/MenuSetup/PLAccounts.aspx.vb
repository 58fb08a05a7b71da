Public Partial Class MenuSetup_PLAccounts
    Inherits MasterDataHostPageBase

End Class
