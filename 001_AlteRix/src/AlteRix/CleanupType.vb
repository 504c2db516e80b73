' Kinds of leftovers a cleanup pass handles: shortcuts, files, services, registry.
Namespace AlteRix
Public Enum CleanupType
    Shortcuts
    Files
    Services
    Registry
End Enum
End Namespace
