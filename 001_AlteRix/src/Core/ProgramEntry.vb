Namespace Core
''' <summary>
''' Represents a program entry shown in a list view
''' </summary>
Friend Class ProgramEntry

    ''' <summary>
    ''' Id is set only through the constructor argument and is not checked for uniqueness.
    ''' </summary>
    Public Property Id As Integer

    ''' <summary>
    ''' Name
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Publisher
    ''' </summary>
    Public Property Publisher As String

    ''' <summary>
    ''' Version
    ''' </summary>
    Public Property Version As String

    ''' <summary>
    ''' Install Location
    ''' </summary>
    Public Property InstallLocation As String

    ''' <summary>
    ''' Size (In MB)
    ''' </summary>
    Public Property SizeInMb As Integer

    ''' <summary>
    ''' Installation Date
    ''' </summary>
    Public Property InstallDate As Date?

    ''' <summary>
    ''' Last Used Date
    ''' </summary>
    Public Property LastUsedDate As Date?

    Public Sub New(entryId As Integer,
                   entryName As String)

        ' Text fields start empty rather than Nothing. Name is stored exactly as passed and may be
        ' Nothing.
        Publisher = String.Empty
        Version = String.Empty
        InstallLocation = String.Empty
        Id = entryId
        Name = entryName
    End Sub
End Class
End Namespace
