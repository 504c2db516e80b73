' Current state of a startup entry: enabled, disabled, or deleted.
Namespace AlteRix.StartupManager
Public Enum StartupItemState
    Enabled
    Disabled
    Deleted
End Enum
End Namespace
