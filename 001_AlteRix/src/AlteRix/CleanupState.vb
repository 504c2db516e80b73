' Progress of a cleanup run: cancelled, finished, or still in progress.
Namespace AlteRix
Public Enum CleanupState
    Cancelled
    Finished
    InProgress
End Enum
End Namespace
