' Token options, each a distinct bit, so they can be combined with Or.
Namespace AlteRix
Public Enum SaferTokenBehaviour As UInteger
    [Default] = &H0
    NullIfEqual = &H1
    CompareOnly = &H2
    MakeInert = &H4
    WantFlags = &H8
End Enum
End Namespace
