' Describes one program entry by key, name, publisher, version, install and uninstall details, and
' two icon sizes.
Imports Newtonsoft.Json

Namespace AlteRix.Common
Public Interface StatusWrapper

    Property Key As String
    Property Name As String
    Property Publisher As String
    Property Version As String
    Property InstalledDate As Date?
    Property InstallLocation As String
    Property WebInformationLink As String
    Property UninstallCommand As String
    Property UninstallDate As Date

    ''' <summary>
    ''' Both icons are skipped when Newtonsoft.Json serializes an implementer.
    ''' </summary>
    <JsonIgnore>
    Property Icon16 As Image

    <JsonIgnore>
    Property Icon32 As Image

End Interface
End Namespace
