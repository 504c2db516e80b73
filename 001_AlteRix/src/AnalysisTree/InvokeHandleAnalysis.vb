' Turns analysis results into deduplicated path nodes, each carrying its own cumulative address,
' its parent's address, its result and an optional DevComponents AdvTree cell.
' CreateSmartyAddresses splits each result's path on backslashes and makes one node per segment.
' The first segment's parent is the root marker for its result type, and each later segment's
' parent is the address built so far. A node is created only when no node with the same parent and
' address pair is already in the shared list, and new nodes are appended both to that list and to
' the returned list. GetImage later picks an icon from the root marker or from the result type.
Imports SmartyApp.SmartyCore.BarOptions
Imports AlteRix

Namespace AnalysisTree
Class InvokeHandleAnalysis
    ''' <summary>
    ''' Holds the cumulative path, such as "C:\Temp", or one of the root markers tested in GetImage;
    ''' together with _displayAddress it is the key used for deduplication.
    ''' </summary>
    Private _smartyAddress As String
    ''' <summary>
    ''' Holds the parent node's address rather than text to display, since the constructor fills it
    ''' from parentAddress.
    ''' </summary>
    Private _displayAddress As String
    Private _text As String
    Private _analyzeResult As AnalyzeResult
    ''' <summary>
    ''' Stays Nothing unless the node was built with showAllImages and its result is a FileResult,
    ''' or a RegistryResult not marked DeleteEntireFolder.
    ''' </summary>
    Private ReadOnly _cell As DevComponents.AdvTree.Cell
    ''' <summary>
    ''' These shared images are loaded once by the shared constructor and reused by every instance.
    ''' </summary>
    Private Shared _folderImage As Image
    Private Shared _regFolderImage As Image
    Private Shared _regImage As Image
    Private Shared _fileSystemFolder As Image
    Private Shared _serviceImage As Image
    Private Shared _fileFolderImage As Image
    Private Shared _fileImage As Image
    Private Shared _driveImage As Image
    Private _deleteAllImages As Boolean

    Public Property DisplayAddress As String
        Get
            Return _displayAddress
        End Get
        Set(ByVal value As String)
            _displayAddress = value
        End Set
    End Property

    Public Property SmartyAddress As String
        Get
            Return _smartyAddress
        End Get
        Set(ByVal value As String)
            _smartyAddress = value
        End Set
    End Property

    Public Property Text As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Property AnalyzeResult As AnalyzeResult
        Get
            Return _analyzeResult
        End Get
        Set(ByVal value As AnalyzeResult)
            _analyzeResult = value
        End Set
    End Property

    Public ReadOnly Property Cell As DevComponents.AdvTree.Cell
        Get
            Return _cell
        End Get
    End Property

    Public Property DeleteAllImages As Boolean
        Get
            Return _deleteAllImages
        End Get
        Set(ByVal value As Boolean)
            _deleteAllImages = value
        End Set
    End Property

    ''' <summary>
    ''' The four root markers are checked first, so AnalyzeResult must be non-null only for nodes
    ''' whose address is not a root marker.
    ''' </summary>
    Public Function GetImage() As Image
        If SmartyAddress.Equals("smartyROOT") Then
            Return _folderImage
        ElseIf SmartyAddress.Equals("smartySRV") Then
            Return _serviceImage
        ElseIf SmartyAddress.Equals("smartyFSYS") Then
            Return _fileSystemFolder
        ElseIf SmartyAddress.Equals("smartyREG") Then
            Return _regImage
        End If

        Dim resultType As Type = Me.AnalyzeResult.GetType
        ' A file segment ending in ":" is treated as a drive, so for "C:\Temp" the first node "C:"
        ' gets the drive image.
        If resultType Is GetType(FileResult) AndAlso SmartyAddress.EndsWith(":") Then
            Return _driveImage
        ElseIf resultType Is GetType(ServiceResult) Then
            Return _serviceImage
        ElseIf DeleteAllImages Then
            If Me.AnalyzeResult.DeleteEntireFolder Then
                Return _fileFolderImage
            Else
                Return _fileImage
            End If
        Else
            Return _regFolderImage
        End If
    End Function

    Sub New(ByVal itemAddress As String, ByVal parentAddress As String, ByVal itemText As String, ByVal result As AnalyzeResult, ByVal showAllImages As Boolean)
        Me.SmartyAddress = itemAddress
        Me.DisplayAddress = parentAddress
        Me.Text = itemText
        Me.AnalyzeResult = result
        Me.DeleteAllImages = showAllImages

        ' The size cell is left empty when Size has no value.
        If showAllImages Then
            If result.GetType Is GetType(FileResult) Then
                Dim fileItem As FileResult = CType(result, FileResult)
                Dim sizeUnit As String = ""
                Dim sizeText As String = If(fileItem.Size.HasValue, FormatSize(fileItem.Size.Value, sizeUnit), String.Empty)
                _cell = New DevComponents.AdvTree.Cell(sizeText)
            ElseIf result.GetType Is GetType(RegistryResult) Then
                Dim regResult As RegistryResult = CType(result, RegistryResult)
                ' A registry leaf shows ValueValue only when the result does not delete the whole
                ' key.
                If Not regResult.DeleteEntireFolder Then _cell = New DevComponents.AdvTree.Cell(regResult.ValueValue, String.Empty)
            End If
        End If
    End Sub

    Public Overrides Function ToString() As String
        ' For the node "C:\Temp\a.txt" under "C:\Temp", this returns "C:\Temp\C:\Temp\a.txt".
        Return DisplayAddress & "\" & SmartyAddress
    End Function

    Shared Sub New()
        _folderImage = "computer".ToImage(ImageSize.Size16)
        _regImage = "tools_reg_backup".ToImage(ImageSize.Size16)
        _fileSystemFolder = "file_system".ToImage(ImageSize.Size16)
        _serviceImage = "analyze_services".ToImage(ImageSize.Size16)
        _regFolderImage = "analyze_folder".ToImage(ImageSize.Size16)
        _fileFolderImage = "analyze_folder_detected".ToImage(ImageSize.Size16)
        _fileImage = "analyze_file_detected".ToImage(ImageSize.Size16)
        _driveImage = "drive".ToImage(ImageSize.Size16)
    End Sub

    ''' <summary>
    ''' listB is both read and extended, so a segment that two results share, or that an earlier
    ''' call already added, is created only once.
    ''' </summary>
    Friend Shared Function CreateSmartyAddresses(ByVal listA As IEnumerable(Of AnalyzeResult), ByVal listB As List(Of InvokeHandleAnalysis)) As List(Of InvokeHandleAnalysis)
        Try
            Dim newList As New List(Of InvokeHandleAnalysis)
            For Each result As AnalyzeResult In listA
                Dim address As String
                Dim resultType As Type = result.GetType
                Dim path, name, rootAddress As String
                path = String.Empty
                name = String.Empty
                rootAddress = String.Empty
                If resultType Is GetType(FileResult) Then
                    path = CType(result, FileResult).PathToFile
                    rootAddress = "smartyFSYS"
                ElseIf resultType Is GetType(RegistryResult) Then
                    Dim r As RegistryResult = CType(result, RegistryResult)
                    path = r.RootKeyAndSubKey
                    rootAddress = "smartyREG"
                    name = r.ValueName
                ElseIf resultType Is GetType(ServiceResult) Then
                    path = CType(result, ServiceResult).DisplayName
                    rootAddress = "smartySRV"
                End If
                ' For a registry path "HKLM\Software" with value name "X", this yields nodes
                ' "HKLM" and "HKLM\Software", and then "HKLM\Software, X" under "HKLM\Software".
                Dim pathElements As String() = path.Split("\"c)
                address = ""

                'each folder in path
                For i As Integer = 0 To pathElements.Length - 1
                    Dim parentAddress As String

                    Dim pathElement As String = pathElements(i)
                    Dim isLastElement As Boolean = i = pathElements.Length - 1
                    parentAddress = If(i = 0, rootAddress, address)
                    address &= If(i > 0, "\" & pathElement, pathElement)
                    ' SingleOrDefault throws when two entries match, which lands in the Catch;
                    ' adding only unmatched nodes keeps each pair unique.
                    Dim updatedListContainsAddress As InvokeHandleAnalysis = listB.SingleOrDefault(Function(t) t.DisplayAddress.Equals(parentAddress) AndAlso t.SmartyAddress.Equals(address))
                    If updatedListContainsAddress Is Nothing Then
                        ' A segment counts as a leaf only when it is last and there is no value
                        ' name; otherwise the separate value entry below is the leaf.
                        Dim newItem As New InvokeHandleAnalysis(address, parentAddress, pathElement, result, isLastElement AndAlso String.IsNullOrEmpty(name))
                        newList.Add(newItem)
                        listB.Add(newItem)
                    End If
                    'add reg Name as its own entry
                    If isLastElement AndAlso Not String.IsNullOrEmpty(name) AndAlso resultType Is GetType(RegistryResult) Then
                        Dim valueAddress As String
                        valueAddress = address & ", " & name
                        Dim newUpdatedListContainsAddress As InvokeHandleAnalysis = listB.SingleOrDefault(Function(t) t.DisplayAddress.Equals(address) AndAlso t.SmartyAddress.Equals(valueAddress))
                        If newUpdatedListContainsAddress Is Nothing Then
                            Dim newItem As New InvokeHandleAnalysis(valueAddress, address, name, result, True)
                            newList.Add(newItem)
                            listB.Add(newItem)
                        End If
                    End If
                Next
            Next

            Return newList
        Catch ex As Exception
            ex.Handle
        End Try

        Return Nothing
    End Function

End Class
End Namespace
