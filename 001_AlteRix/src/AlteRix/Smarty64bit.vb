Namespace AlteRix
Public Module Smarty64bit
    Public Property Is64BitWindows As Boolean = False

    Sub New()
        Is64BitWindows = Is64BitSystem()
    End Sub

    Private Function Is64BitSystem() As Boolean
        ' True only in a 64-bit process; a 32-bit process on 64-bit Windows gives False.
        Return IntPtr.Size = 8
    End Function
End Module
End Namespace
