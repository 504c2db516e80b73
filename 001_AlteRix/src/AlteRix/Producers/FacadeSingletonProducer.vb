Imports AlteRix.Consumers

Namespace AlteRix.Producers
Friend Class FacadeSingletonProducer

    Friend Shared factoryIndexer As System.Reflection.Module

    Friend Delegate Sub ParameterSingletonConsumer(ByVal o As Object)

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub

    Shared Sub New()
        RequestSingletonConsumer.SetPublisher()
        ' Caches the assembly's manifest module so that ClonePublisher can resolve metadata tokens
        ' against it; the shared constructor sets it before any shared member runs.
        FacadeSingletonProducer.factoryIndexer = GetType(FacadeSingletonProducer).Assembly.ManifestModule
    End Sub

    Friend Shared Sub ClonePublisher(ByVal typemdt As Integer)
        ' 0x02000000 is the TypeDef table prefix, so typemdt is a row number; for example, 5 gives
        ' token 0x02000005.
        Dim t = factoryIndexer.ResolveType(&H2000000 + typemdt)
        For Each f In t.GetFields()
            ' Each field's own metadata token, added to the MethodDef prefix 0x06000000, selects
            ' the method that gets bound into that field.
            Dim mi = CType(factoryIndexer.ResolveMethod(&H6000000 + f.MetadataToken), System.Reflection.MethodInfo)
            f.SetValue(Nothing, [Delegate].CreateDelegate(t, mi))
        Next
    End Sub

End Class
End Namespace
