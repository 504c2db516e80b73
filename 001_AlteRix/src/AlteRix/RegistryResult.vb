Namespace AlteRix
''' <summary>
''' A registry key or value found by an analysis or a snapshot. With DeleteEntireFolder the whole
''' key SubKey is meant; otherwise only the value ValueName under it.
''' </summary>
<Serializable>
Public Class RegistryResult
    Inherits AnalyzeResult

    Public Property Hkey As RegistryClasses

    ''' <summary>
    ''' The full path of the key below its hive, e.g. "SOFTWARE\Foo\Bar".
    ''' </summary>
    Public Property SubKey As String = ""

    ''' <summary>
    ''' The key's own name as the scanner passed it, usually the last part of SubKey ("Bar"). It
    ''' may be empty or Nothing.
    ''' </summary>
    Public Property Key As String

    Public Property ValueName As String = ""

    Public Property ValueValue As String = ""

    ''' <summary>
    ''' True for the class key of a file extension (e.g. "HKEY_CLASSES_ROOT\Foo.Document").
    ''' </summary>
    Public Property IsFileExtensionClass As Boolean

    ''' <summary>
    ''' The AppID named by a CLSID key, or empty.
    ''' </summary>
    Public Property AppId As String = ""

    Public Sub New()

    End Sub

    Public Sub New(hkey As RegistryClasses, subKey As String, key As String, valueName As String, valueValue As String, isFileExtensionClass As Boolean, appId As String)
        Me.Hkey = hkey
        Me.SubKey = subKey
        Me.Key = key
        Me.ValueName = valueName
        Me.ValueValue = valueValue
        Me.IsFileExtensionClass = isFileExtensionClass
        Me.AppId = appId
    End Sub

    ''' <summary>
    ''' The key with the full name of its hive, e.g. "HKEY_LOCAL_MACHINE\SOFTWARE\Foo", the form
    ''' that SmartyRegistry.GetHKEYFromString and the result tree read back. A hive alone gives just
    ''' its name.
    ''' </summary>
    Public ReadOnly Property RootKeyAndSubKey As String
        Get
            Dim hive As String = SmartyRegistry.GetStringHKEYFromInt(Hkey)
            Return If(String.IsNullOrEmpty(SubKey), hive, hive & "\" & SubKey)
        End Get
    End Property

    ''' <summary>
    ''' The key path without the hive, as Uninstall key paths are written.
    ''' </summary>
    Public ReadOnly Property PathToKey As String
        Get
            Return SubKey
        End Get
    End Property

    ''' <summary>
    ''' The key, or the key followed by the value name for a value result. Cleanup logs use it.
    ''' </summary>
    Public Overrides Function ToString() As String
        If DeleteEntireFolder OrElse String.IsNullOrEmpty(ValueName) Then Return RootKeyAndSubKey
        Return RootKeyAndSubKey & "\" & ValueName
    End Function

    ''' <summary>
    ''' Equal as RegistryResultComparer decides, so a result set or dictionary keeps one entry per
    ''' key or value.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return New RegistryResultComparers.RegistryResultComparer().Equals(Me, TryCast(obj, RegistryResult))
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return New RegistryResultComparers.RegistryResultComparer().GetHashCode(Me)
    End Function

End Class
End Namespace
