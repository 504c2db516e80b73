' Open flag, whose only member has the value 1, passed when opening a trust level.
Namespace AlteRix
Public Enum SaferOpen As UInteger
    Open = 1
End Enum
End Namespace
