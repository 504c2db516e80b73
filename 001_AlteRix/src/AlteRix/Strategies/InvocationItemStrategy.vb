' Declares a callback with an event-handler signature: a sender and a StructItemStrategy argument.
Namespace AlteRix.Strategies
Public Delegate Sub InvocationItemStrategy(sender As Object, e As StructItemStrategy)
End Namespace
