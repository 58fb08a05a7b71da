Public Partial Class MenuSetup_BankAccounts
    Inherits MasterDataHostPageBase

End Class
