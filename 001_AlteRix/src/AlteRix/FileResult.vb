Namespace AlteRix
''' <summary>
''' Represents an individual analysis result.
''' </summary>
<Serializable>
Partial Friend Class FileResult
    Inherits AnalyzeResult

    ''' <summary>
    ''' Size is not serialized, so a deserialized result always has no size until it is set again.
    ''' </summary>
    <NonSerialized>
    Private _targetSize As Long?
    ''' <summary>
    ''' Both paths start empty, so the parameterless constructor never yields Nothing. New(path) and
    ''' the setters can still store Nothing.
    ''' </summary>
    Private sPathToTarget As String = ""
    Private sPathToFile As String = ""

    ''' <summary>
    ''' Creates a new instance of the FileResult class.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new instance of the FileResult class.
    ''' </summary>
    ''' <param name="path">Path to the file.</param>
    Public Sub New(path As String)
        Me.sPathToFile = path
    End Sub

    ''' <summary>
    ''' Gets or sets the size of the target (in bytes).
    ''' </summary>
    Public Property Size As Long?
        Get
            Return _targetSize
        End Get
        Set(value As Long?)
            _targetSize = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the path to the file.
    ''' </summary>
    Public Property PathToFile As String
        Get
            Return sPathToFile
        End Get
        Set(value As String)
            sPathToFile = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the path to the target file represented by a shortcut.
    ''' </summary>
    Public Property PathToTarget As String
        Get
            Return sPathToTarget
        End Get
        Set(value As String)
            sPathToTarget = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the path to the file, which allows the class to be used in ListBoxes etc.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return PathToFile
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As FileResult = TryCast(obj, FileResult)
        If other Is Nothing Then Return False
        ' Paths match regardless of case. Two results for the same path still differ if only one
        ' deletes the entire folder.
        Return String.Equals(other.PathToFile, PathToFile, StringComparison.InvariantCultureIgnoreCase) And other.DeleteEntireFolder = DeleteEntireFolder
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' The hash uses the same case-insensitive comparer and flag as Equals, so equal results
        ' hash alike. A Nothing path hashes as empty.
        Dim s As String = If(PathToFile, String.Empty)
        Return StringComparer.InvariantCultureIgnoreCase.GetHashCode(s) Xor DeleteEntireFolder.GetHashCode
    End Function

End Class

End Namespace
