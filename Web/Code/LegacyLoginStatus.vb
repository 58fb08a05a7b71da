''' <summary>
''' Two login states numbered from 1, leaving zero without a named member.
''' </summary>
Public Enum LegacyLoginStatus
    Active = 1
    Blocked = 2
End Enum
