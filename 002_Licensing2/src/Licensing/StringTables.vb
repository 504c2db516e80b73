' Stand-in for the library's hidden string tables (EncodedStrings and StringResources), written from
' their callers in LicenseCodec.vb and FileLicenseProvider.*.vb. The owner forbids decoding these ids
' and putting their plain text here, so this file decodes nothing and holds no original string.
' Every id gets its own placeholder "s<id>_0000": distinct per id, a non-empty text, and - through
' its zero digits - a fixed-width number format, so the writers and readers of the library run and
' round-trip. Where the real value mattered (for example id 596, the path separator), the code now
' sees the placeholder instead.

Namespace StringProtection
    Friend NotInheritable Class EncodedStrings
        Public Shared Function GetString(ByVal id As Integer) As String
            Return "s" & id.ToString(Globalization.CultureInfo.InvariantCulture) & "_0000"
        End Function
    End Class
End Namespace

Namespace hsnLdkMtt9W3LiVovy
    ' The two tables share ids (596), so StringResources gives the same placeholders.
    Friend NotInheritable Class StringResources
        Public Shared Function GetString(ByVal id As Integer) As String
            Return StringProtection.EncodedStrings.GetString(id)
        End Function
    End Class
End Namespace
