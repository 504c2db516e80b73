Namespace AlteRix
Public Module Smarty64bit
    Public Property Is64BitWindows As Boolean = False

    Sub New()
        Is64BitWindows = Is64BitSystem()
    End Sub

    Private Function Is64BitSystem() As Boolean
        ' True on 64-bit Windows, whether this process is 32-bit or 64-bit.
        Return Environment.Is64BitOperatingSystem
    End Function
End Module
End Namespace
