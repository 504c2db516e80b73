' Concrete installed-application record behind the IApp contract. Members marked DataMember take
' part in data-contract serialization. The two icon images have no DataMember, so they stay out of
' serialized output and must be set again after deserializing.
Imports System.Drawing
Imports System.Runtime.Serialization

Namespace AlteRix.Models
    <DataContract>
    Public Class App
        Implements IApp


        <DataMember> Public Property Key As String Implements IApp.Key
        <DataMember> Public Property Name As String Implements IApp.Name
        <DataMember> Public Property Publisher As String Implements IApp.Publisher
        <DataMember> Public Property Version As String Implements IApp.Version
        <DataMember> Public Property InstallLocation As String Implements IApp.InstallLocation
        <DataMember> Public Property WebInformationLink As String Implements IApp.WebInformationLink
        <DataMember> Public Property UninstallCommand As String Implements IApp.UninstallCommand
        <DataMember> Public Property InstalledDate As Date? Implements IApp.InstalledDate
        ''' <summary>
        ''' A plain Date rather than a nullable one, so when unset it holds Date.MinValue instead of
        ''' Nothing, unlike InstalledDate.
        ''' </summary>
        <DataMember> Public Property UninstallDate As Date Implements IApp.UninstallDate

        Public Property Icon16 As Image Implements IApp.Icon16
        Public Property Icon32 As Image Implements IApp.Icon32

    End Class
End Namespace
