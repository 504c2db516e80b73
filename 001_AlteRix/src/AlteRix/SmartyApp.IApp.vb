Namespace AlteRix
Partial Public Class SmartyApp
    Implements Models.IApp

    ''' <summary>
    ''' An installed app has no uninstall date; it stays Date.MinValue. Not stored in the app list
    ''' cache.
    ''' </summary>
    <NonSerialized()>
    Private _uninstallDate As Date

    Private Property AppUninstallDate As Date Implements Models.IApp.UninstallDate
        Get
            Return _uninstallDate
        End Get
        Set(value As Date)
            _uninstallDate = value
        End Set
    End Property

    ''' <summary>
    ''' The key is the app's identity, given when the app is built; it cannot be set.
    ''' </summary>
    Private Property AppKey As String Implements Models.IApp.Key
        Get
            Return Key
        End Get
        Set(value As String)
            Throw New NotSupportedException()
        End Set
    End Property

    Private Property AppName As String Implements Models.IApp.Name
        Get
            Return Name
        End Get
        Set(value As String)
            Name = value
        End Set
    End Property

    Private Property AppPublisher As String Implements Models.IApp.Publisher
        Get
            Return Publisher
        End Get
        Set(value As String)
            Publisher = value
        End Set
    End Property

    Private Property AppVersion As String Implements Models.IApp.Version
        Get
            Return Version
        End Get
        Set(value As String)
            Version = value
        End Set
    End Property

    Private Property AppInstalledDate As Date? Implements Models.IApp.InstalledDate
        Get
            Return InstalledDate
        End Get
        Set(value As Date?)
            InstalledDate = value
        End Set
    End Property

    Private Property AppInstallLocation As String Implements Models.IApp.InstallLocation
        Get
            Return InstallLocation
        End Get
        Set(value As String)
            InstallLocation = value
        End Set
    End Property

    Private Property AppWebInformationLink As String Implements Models.IApp.WebInformationLink
        Get
            Return WebInformationLink
        End Get
        Set(value As String)
            WebInformationLink = value
        End Set
    End Property

    Private Property AppUninstallCommand As String Implements Models.IApp.UninstallCommand
        Get
            Return UninstallCommand
        End Get
        Set(value As String)
            UninstallCommand = value
        End Set
    End Property

    Private Property AppIcon16 As Image Implements Models.IApp.Icon16
        Get
            Return Icon16
        End Get
        Set(value As Image)
            Icon16 = value
        End Set
    End Property

    Private Property AppIcon32 As Image Implements Models.IApp.Icon32
        Get
            Return Icon32
        End Get
        Set(value As Image)
            Icon32 = value
        End Set
    End Property

End Class
End Namespace
