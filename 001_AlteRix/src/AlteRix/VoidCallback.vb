' The delegate the forms pass to BeginInvoke, written from its callers (it was missing).
Namespace AlteRix
Public Delegate Sub VoidCallback()
End Namespace
