' Contract for an installed-application record that App implements. InstalledDate is nullable, so
' an unknown install date can stay Nothing. JsonIgnore marks the two icon images to be skipped by
' Newtonsoft.Json.
Imports System.Drawing
Imports Newtonsoft.Json

Namespace AlteRix.Models

    Public Interface IApp

        Property Key As String
        Property Name As String
        Property Publisher As String
        Property Version As String
        Property InstalledDate As Date?
        Property InstallLocation As String
        Property WebInformationLink As String
        Property UninstallCommand As String
        Property UninstallDate As Date
        <JsonIgnore>
        Property Icon16 As Image
        <JsonIgnore>
        Property Icon32 As Image


    End Interface

End Namespace
