' Handler signature raised when a startup entry's state changes, with event arguments.
Namespace AlteRix.StartupManager
Public Delegate Sub StartupItemStateChanged(sender As Object, e As StartupItemStateChangedEventArgs)
End Namespace
