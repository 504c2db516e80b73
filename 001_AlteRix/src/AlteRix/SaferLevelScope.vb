' Whether a trust level applies machine-wide (1) or per user (2).
Namespace AlteRix
Public Enum SaferLevelScope As UInteger
    Machine = 1
    User = 2
End Enum
End Namespace
