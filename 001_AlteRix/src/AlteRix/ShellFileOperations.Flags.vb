Namespace AlteRix
Partial Public Class FileOperationApiWrapper

#Region " Windows API flags "

    ''' <summary>
    ''' SHFILEOPSTRUCT.fFlags values (FOF_*), a 16-bit field; they combine with Or.
    ''' </summary>
    <Flags>
    Public Enum FILEOP_FLAGS As UShort
        FOF_SILENT = &H4
        FOF_NOCONFIRMATION = &H10
        FOF_ALLOWUNDO = &H40
        FOF_NOERRORUI = &H400
        FOF_WANTNUKEWARNING = &H4000
    End Enum

    ''' <summary>
    ''' SHFILEOPSTRUCT.wFunc values (FO_*).
    ''' </summary>
    Public Enum FileFuncFlags As UInteger
        FO_DELETE = &H3
    End Enum

#End Region

End Class
End Namespace
