' Fills each static field of a type chosen by metadata token with a delegate to a method resolved
' from that field's own token, all within this assembly's manifest module.
Namespace ProxyDelegates

    Friend Class ProxyDelegateLoader

        Friend Delegate Sub ProxyCallback(ByVal o As Object)

        Friend Shared TargetModule As System.Reflection.Module

        Friend Shared Sub InitializeDelegates(ByVal typemdt As Integer)
            Dim resolvedType As Type = TargetModule.ResolveType(&H2000000 + typemdt)
            Dim method As System.Reflection.MethodInfo
            For Each field As System.Reflection.FieldInfo In resolvedType.GetFields
                ' Adding 0x06000000 to a field token (table 0x04) gives a MemberRef token (table
                ' 0x0A) with the same row number.
                method = CType(TargetModule.ResolveMethod(field.MetadataToken + &H6000000), System.Reflection.MethodInfo)
                field.SetValue(Nothing, [Delegate].CreateDelegate(resolvedType, method))
            Next
        End Sub

        Public Sub New()
            HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.RuntimeInit.Instance.Initialize()
        End Sub

        Shared Sub New()
            HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.RuntimeInit.Instance.Initialize()
            TargetModule = GetType(ProxyDelegateLoader).Assembly.ManifestModule
        End Sub
    End Class
End Namespace
