' Imports kernel32 SetErrorMode, which returns the previous mode so callers can restore it.
Imports Microsoft.Win32
Namespace NativeMethods
Partial Module NativeMethods2
    Public Declare Ansi Function SetErrorMode Lib "kernel32" (ByVal uMode As ErrorModeFlags) As ErrorModeFlags

End Module
End Namespace
