' Trust levels, rising in value from Disallowed at zero to FullyTrusted.
Namespace AlteRix
Public Enum SaferLevel As UInteger
    Disallowed = &H0
    Untrusted = &H1000
    Constrained = &H10000
    NormalUser = &H20000
    FullyTrusted = &H40000
End Enum
End Namespace
