Namespace NativeMethods
Partial Module NativeMethods2
    ''' <summary>
    ''' SetErrorMode flags (SEM_*); they combine with Or.
    ''' </summary>
    <Flags>
    Public Enum ErrorModeFlags As UInteger
        FailCriticalErrors = &H1
        NoOpenFileErrorBox = &H8000
    End Enum

End Module
End Namespace
