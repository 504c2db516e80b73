Namespace AlteRix
''' <summary>
''' A Windows service found by an analysis or a snapshot. It is read once from its key under
''' HKEY_LOCAL_MACHINE when built; a result loaded from a snapshot keeps the values it was saved
''' with.
''' </summary>
<Serializable>
Public Class ServiceResult
    Inherits AnalyzeResult

    ''' <summary>
    ''' The service key below HKEY_LOCAL_MACHINE, e.g. "SYSTEM\CurrentControlSet\Services\FooSvc".
    ''' </summary>
    Public ReadOnly Property RegKey As String

    ''' <summary>
    ''' The command line of the service executable, as stored (not expanded).
    ''' </summary>
    Public ReadOnly Property ImagePath As String

    Public ReadOnly Property DisplayName As String

    ''' <summary>
    ''' The names of the services this one depends on, separated by null characters as in the
    ''' multi-string value.
    ''' </summary>
    Public ReadOnly Property DependOnService As String

    Public Sub New(regKeyPath As String)
        RegKey = regKeyPath
        ' Missing values read as empty strings, never Nothing.
        ImagePath = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, regKeyPath, "ImagePath", "", False)
        DisplayName = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, regKeyPath, "DisplayName", "", False)
        Description = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, regKeyPath, "Description", "", False)
        DependOnService = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, regKeyPath, "DependOnService", "", False)
    End Sub

    ''' <summary>
    ''' The service name, the last part of RegKey: "SYSTEM\...\Services\FooSvc" gives "FooSvc".
    ''' </summary>
    Public ReadOnly Property RegKeyName As String
        Get
            Return RegKey.Substring(RegKey.LastIndexOf("\", StringComparison.Ordinal) + 1)
        End Get
    End Property

    ''' <summary>
    ''' The display name, or the service name when there is none. Cleanup logs use it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return If(String.IsNullOrEmpty(DisplayName), RegKeyName, DisplayName)
    End Function

    ''' <summary>
    ''' Equal as ServiceResultComparer decides: the same service name and image path.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return New ServiceResultComparers.ServiceResultComparer().Equals(Me, TryCast(obj, ServiceResult))
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return New ServiceResultComparers.ServiceResultComparer().GetHashCode(Me)
    End Function

End Class
End Namespace
