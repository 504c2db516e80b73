' Exposes the Win32 SetErrorMode call from kernel32, with the mode typed as
' InstanceWrapperProperty.
Namespace AlteRix.Common
Partial Friend Module Writer

    Public Declare Ansi Function SetErrorMode Lib "kernel32" (uMode As Writer.InstanceWrapperProperty) As Writer.InstanceWrapperProperty

End Module
End Namespace
