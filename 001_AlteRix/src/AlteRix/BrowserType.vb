' Selects whether a browser works on the file system or the registry.
Namespace AlteRix
Public Enum BrowserType
    File
    Registry
End Enum
End Namespace
