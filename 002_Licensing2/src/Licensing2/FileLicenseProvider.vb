' Manages licensing through the registry and a license codec. A recursive copy clones a registry
' key tree into HKEY_CURRENT_USER, while export and import move a key's values to and from the
' codec as one pipe-delimited string of name and value pairs. GetLicense hands off to DusZeJ6mvO.
' ActiveLicense and _licenseState are Shared, so every provider instance sees the same values.
Imports System.ComponentModel
Imports Microsoft.Win32
Namespace Licensing2
Partial Friend Class FileLicenseProvider
    Inherits LicenseProvider

    Friend Shared ActiveLicense As Licensing.LicenseCodec.LicenseData
    Private _primaryTimer As System.Threading.Timer
    Private _secondaryTimer As System.Threading.Timer
    Private _providerType As Type
    Private Shared _licenseState As FileLicenseProvider.PeriodicRefresher

    <Runtime.InteropServices.DllImportAttribute("Kernel32.dll", EntryPoint:="TerminateProcess", CharSet:=Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Friend Shared Function TerminateProcess( _
                ByVal hProcess As IntPtr, ByVal exitCode As Integer) As Boolean
    End Function
    <Runtime.InteropServices.DllImportAttribute("Kernel32.dll", EntryPoint:="GetCurrentProcess", CharSet:=Runtime.InteropServices.CharSet.Ansi, SetLastError:=True)> Friend Shared Function GetCurrentProcess() As IntPtr
    End Function

    ''' <summary>
    ''' Creates or opens pNewKey under HKEY_CURRENT_USER and copies pRefKey into it. The result is
    ''' always True, because a failure surfaces as an exception rather than as False.
    ''' </summary>
    Private Function CopyKeyToCurrentUser(ByVal pRefKey As RegistryKey, ByVal pNewKey As String) As Boolean
        Dim oldKey As RegistryKey
        oldKey = Registry.CurrentUser.CreateSubKey(pNewKey)
        CopyRegistryKey(pRefKey, oldKey)
        oldKey.Close()
        Return True
    End Function
    ''' <summary>
    ''' Copies depth-first: first the values of the current key, then each subkey in turn. SetValue
    ''' overwrites any destination value that has the same name.
    ''' </summary>
    Private Sub CopyRegistryKey(ByVal pOldKey As RegistryKey, ByVal pNewKey As RegistryKey)
        Dim Key As String
        Dim value2 As Object
        For Each Key In pOldKey.GetValueNames
            value2 = pOldKey.GetValue(Key)
            pNewKey.SetValue(Key, value2)
        Next Key
        Dim oldKey As RegistryKey
        Dim newKey As RegistryKey
        For Each Key In pOldKey.GetSubKeyNames
            oldKey = pOldKey.OpenSubKey(Key, False)
            newKey = pNewKey.CreateSubKey(Key)
            CopyRegistryKey(oldKey, newKey)
        Next Key
        Return
    End Sub
    ''' <summary>
    ''' Builds name|value pairs joined by "|", so values A=1 and B=2 give "A|1|B|2". A key with no
    ''' values gives an empty string.
    ''' </summary>
    Private Sub ExportRegistryValues(ByVal pRefKey As RegistryKey, ByVal pNewKey As String)
        Dim objCashMemos As Licensing.LicenseCodec
        Dim Key As String
        Dim value2 As String
        Dim sVal As String = ""
        For Each Key In pRefKey.GetValueNames
            value2 = pRefKey.GetValue(Key).ToString
            If sVal.Length > 0 Then
                sVal = sVal & "|"
            End If
            sVal = sVal & Key & "|" & value2
        Next Key
        objCashMemos = New Licensing.LicenseCodec
        objCashMemos.VNBtDnVEAU(sVal, pNewKey)
        Return
    End Sub
    Private Sub ImportRegistryValues(ByVal pStr As String, ByVal pKName As String)
        Dim objCashMemos As New Licensing.LicenseCodec
        Dim str As String = objCashMemos.hTDtShosUa(pStr)
        Dim values As String() = str.Split(New Char() {"|"c})
        Dim pNewKey As RegistryKey = Registry.CurrentUser.CreateSubKey(pKName)
        Dim i As Integer

        ' Even indexes are names and odd indexes are values, so "A|1|B|2" runs the loop twice.
        ' With five items, 5\2 gives 2, so the trailing item is ignored. Every value is written
        ' back as a string.
        While (i < (values.Length \ 2))
            pNewKey.SetValue(values(i * 2), values(((i * 2) + 1)))
            i += 1
        End While
        pNewKey.Close()
        Return
    End Sub
    ''' <summary>
    ''' context, type, instance and allowExceptions are not used here; the result is whatever
    ''' DusZeJ6mvO returns for an empty byte array.
    ''' </summary>
    Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License
        Return DusZeJ6mvO(New Byte() {})
    End Function
End Class
End Namespace
