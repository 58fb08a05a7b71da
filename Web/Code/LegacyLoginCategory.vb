''' <summary>
''' Login categories numbered from 1, so the enum's default value zero has no named member.
''' </summary>
Public Enum LegacyLoginCategory
    TormeVio = 1
    Ceo = 2
    GeneralManager = 3
    DataEntryManager = 4
    Cashier = 5
End Enum
