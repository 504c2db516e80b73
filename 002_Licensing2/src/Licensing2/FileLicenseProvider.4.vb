Imports System.ComponentModel
Imports Licensing

Namespace Licensing2
Partial Friend Class FileLicenseProvider
    Inherits LicenseProvider

    ''' <summary>
    ''' What GetLicense returns. ActiveLicense is the template a license must match; without one
    ''' there is nothing to validate against and no license. Given bytes are validated as a license
    ''' (ValidateLicense(template, bytes)); no bytes (GetLicense) look for the license file the
    ''' template names (ValidateLicense(template)). A ProviderLicense comes back only when that
    ''' validation passes; its key is the accepted license's bytes.
    ''' </summary>
    Friend Function DusZeJ6mvO(ByVal licenseBytes As Byte()) As License
        If ActiveLicense Is Nothing Then Return Nothing
        Dim accepted As Boolean
        If licenseBytes.Length > 0 Then
            accepted = ValidateLicense(ActiveLicense, licenseBytes)
        Else
            accepted = ValidateLicense(ActiveLicense)
        End If
        If Not accepted Then Return Nothing
        Return New ProviderLicense(Me, Convert.ToBase64String(_licenseBytes))
    End Function

    ''' <summary>The license the last passing validation of this provider accepted.</summary>
    Friend ReadOnly Property AcceptedLicense As LicenseCodec.LicenseData
        Get
            Return _currentLicense
        End Get
    End Property

End Class
End Namespace
