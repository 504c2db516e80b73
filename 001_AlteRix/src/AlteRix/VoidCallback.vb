Namespace AlteRix
Public Delegate Sub VoidCallback()
End Namespace
