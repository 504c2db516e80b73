Imports System.IO
Imports System.IO.Compression
Imports Microsoft.Win32

Namespace Licensing
Partial Friend NotInheritable Class LicenseCodec

    ''' <summary>
    ''' The bytes the writer put into the stream; with encode True they are deflated. The content
    ''' documents pass True, the outer wrapper of the data file passes False.
    ''' </summary>
    Public Function EncodeStream(ByVal ms As MemoryStream, ByVal encode As Boolean) As Byte()
        Dim bytes As Byte() = ms.ToArray()
        If Not encode Then Return bytes
        Using output As New MemoryStream()
            Using deflate As New DeflateStream(output, CompressionMode.Compress)
                deflate.Write(bytes, 0, bytes.Length)
            End Using
            Return output.ToArray()
        End Using
    End Function

    ''' <summary>The reading counterpart of EncodeStream, with the same flag.</summary>
    Public Function DecodeStream(ByVal bytes As Byte(), ByVal encoded As Boolean) As Byte()
        If Not encoded Then Return bytes
        Using output As New MemoryStream()
            Using deflate As New DeflateStream(New MemoryStream(bytes), CompressionMode.Decompress)
                deflate.CopyTo(output)
            End Using
            Return output.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Encodes the exported "name|value|..." text, stores it as the default value of
    ''' HKCU\target and returns it; hTDtShosUa turns it back into the text.
    ''' </summary>
    Public Function VNBtDnVEAU(ByVal plain As String, ByVal target As String) As String
        Dim ms As New MemoryStream(Text.Encoding.UTF8.GetBytes(plain))
        Dim encoded As String = Convert.ToBase64String(EncodeStream(ms, True))
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(target)
            key.SetValue("", encoded)
        End Using
        Return encoded
    End Function

    Public Function hTDtShosUa(ByVal encoded As String) As String
        Return Text.Encoding.UTF8.GetString(DecodeStream(Convert.FromBase64String(encoded), True))
    End Function

    ''' <summary>
    ''' Describes this machine, the same on every call on one machine. A hardware-locked license
    ''' carries such a document, compared value by value with this one.
    ''' </summary>
    Public Shared Function BuildMachineDocument() As LicenseDocument
        Dim doc As New LicenseDocument()
        Dim machine As New LicenseElement("machine")
        machine.SetValue("name", Environment.MachineName, "")
        machine.SetValue("processors", Environment.ProcessorCount.ToString(), "")
        machine.SetValue("platform", Environment.OSVersion.Platform.ToString(), "")
        machine.SetValue("os64", Environment.Is64BitOperatingSystem.ToString(), "")
        doc.GetRoot().AddElement(machine)
        Return doc
    End Function

    Public Shared Function GetHardwareDocument() As LicenseDocument
        Return BuildMachineDocument()
    End Function

    Friend NotInheritable Class License
        ''' <summary>The kind of license a data file records; the member name is what the file holds.</summary>
        Public Enum EvaluationType
            Trial
            Standard
            Lifetime
        End Enum
    End Class

    ''' <summary>
    ''' Key bytes: New() makes 32 fresh random bytes, New(bytes) holds given ones (a key read back
    ''' from a file, or none). GetPublicKeyToken and GetBytes are the names the validation uses.
    ''' </summary>
    Friend NotInheritable Class KeyProvider
        Private ReadOnly _keyBytes As Byte()

        Public Sub New()
            _keyBytes = New Byte(31) {}
            Using rng As Security.Cryptography.RandomNumberGenerator = Security.Cryptography.RandomNumberGenerator.Create()
                rng.GetBytes(_keyBytes)
            End Using
        End Sub

        Public Sub New(ByVal keyBytes As Byte())
            _keyBytes = keyBytes
        End Sub

        Public Function GetKeyBytes() As Byte()
            Return _keyBytes
        End Function

        Public Function GetPublicKeyToken() As Byte()
            Return _keyBytes
        End Function

        Public Function GetBytes() As Byte()
            Return _keyBytes
        End Function
    End Class

    ''' <summary>
    ''' The keys FileLicenseProvider compares with a hardware-locked license's key (MachineId, also
    ''' named LicenseKey). The maker's key algorithm is not known, so they compute nothing that any
    ''' license key can equal: parts 1-8 are empty texts, which the provider refuses as a key; part 9
    ''' is the "unavailable" value, which the callers replace by part 7; MatchesMachineId is False.
    ''' The license's four options are taken because the callers pass them; nothing is derived from
    ''' them or from this machine. The F3 names (GetBaseKey, ComputeKey1-7, GetAlternateKey,
    ''' VerifyKey) forward to these and give the same.
    ''' </summary>
    Friend NotInheritable Class ValueCodec
        Public Shared Function GetIdentityPart1() As String
            Return ""
        End Function

        Public Shared Function GetIdentityPart2(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        Public Shared Function GetIdentityPart3(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        Public Shared Function GetIdentityPart4(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        Public Shared Function GetIdentityPart5(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        Public Shared Function GetCompanyName(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        Public Shared Function GetIdentityPart7(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        Public Shared Function GetIdentityPart8(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return ""
        End Function

        ''' <summary>
        ''' No alternate identity is read here, so this is always the "unavailable" value
        ''' (resource 2184), which the callers replace by part 7.
        ''' </summary>
        Public Shared Function GetIdentityPart9() As String
            Return hsnLdkMtt9W3LiVovy.StringResources.GetString(2184)
        End Function

        Public Shared Function MatchesMachineId(ByVal id As String, ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As Boolean
            Return False
        End Function

        Public Shared Function GetBaseKey() As String
            Return GetIdentityPart1()
        End Function

        Public Shared Function ComputeKey1(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetIdentityPart2(o1, o2, o3, o4)
        End Function

        Public Shared Function ComputeKey2(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetIdentityPart3(o1, o2, o3, o4)
        End Function

        Public Shared Function ComputeKey3(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetIdentityPart4(o1, o2, o3, o4)
        End Function

        Public Shared Function ComputeKey4(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetIdentityPart5(o1, o2, o3, o4)
        End Function

        Public Shared Function ComputeKey5(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetCompanyName(o1, o2, o3, o4)
        End Function

        Public Shared Function ComputeKey6(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetIdentityPart7(o1, o2, o3, o4)
        End Function

        Public Shared Function ComputeKey7(ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As String
            Return GetIdentityPart8(o1, o2, o3, o4)
        End Function

        Public Shared Function GetAlternateKey() As String
            Return GetIdentityPart9()
        End Function

        Public Shared Function VerifyKey(ByVal id As String, ByVal o1 As Object, ByVal o2 As Object, ByVal o3 As Object, ByVal o4 As Object) As Boolean
            Return MatchesMachineId(id, o1, o2, o3, o4)
        End Function
    End Class

End Class
End Namespace
