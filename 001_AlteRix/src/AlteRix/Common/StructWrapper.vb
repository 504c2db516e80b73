' Models one node of an analysis-result tree shown in a DevComponents AdvTree: a full-path Id, a
' ParentId, display text, the source result and an optional value cell. GetNodeTuples turns
' results into nodes by splitting each result's path on backslashes. It uses the accumulated path
' as the Id and the previous accumulated path, or a fixed root Id, as the parent. The static
' constructor loads the shared icons once, and GetImage picks one per node from its Id, result
' type and leaf flag.
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports TreeCell = DevComponents.AdvTree.Cell

Namespace AlteRix.Common
    Class StructWrapper

#Region "Static things"
        Private Shared rootImage As Image
        Private Shared registryImage As Image
        Private Shared fileSystemImage As Image
        Private Shared servicesImage As Image
        Private Shared folderDetectedImage As Image
        Private Shared folderImage As Image
        Private Shared fileDetectedImage As Image
        Private Shared driveImage As Image
        Shared Sub New()
            RequestSingletonConsumer.SetPublisher()
            InitNodeImages()
        End Sub
        ''' <summary>
        ''' The Nothing check on rootImage stops repeat calls from reloading. All eight images are
        ''' set together, so rootImage stands for the whole set.
        ''' </summary>
        Private Shared Sub InitNodeImages()
            If rootImage Is Nothing Then
                rootImage = ThreadDeSerializer.GetImage("computer", OLECMDEXECOPT.i16)
                registryImage = ThreadDeSerializer.GetImage("tools_reg_backup", OLECMDEXECOPT.i16)
                fileSystemImage = ThreadDeSerializer.GetImage("file_system", OLECMDEXECOPT.i16)
                servicesImage = ThreadDeSerializer.GetImage("analyze_services", OLECMDEXECOPT.i16)
                folderImage = ThreadDeSerializer.GetImage("analyze_folder", OLECMDEXECOPT.i16)
                folderDetectedImage = ThreadDeSerializer.GetImage("analyze_folder_detected", OLECMDEXECOPT.i16)
                fileDetectedImage = ThreadDeSerializer.GetImage("analyze_file_detected", OLECMDEXECOPT.i16)
                driveImage = ThreadDeSerializer.GetImage("drive", OLECMDEXECOPT.i16)
            End If
        End Sub
#End Region

        Public Property Id As String
        Public Property ParentId As String
        Public Property Text As String
        Public Property Result As AnalyzeResult
        Public Property LastChildNode As Boolean

        Public ReadOnly Property ValueCell As TreeCell

        Public Function GetImage() As Image
            Dim nodeImage As Image
            ' The four fixed root Ids are tested first, so Result is not read for those nodes.
            If Id.Equals("smartyROOT") Then
                nodeImage = rootImage
            ElseIf Id.Equals("smartySRV") Then
                nodeImage = servicesImage
            ElseIf Id.Equals("smartyFSYS") Then
                nodeImage = fileSystemImage
            ElseIf Id.Equals("smartyREG") Then
                nodeImage = registryImage
            Else
                ' Type checks are exact, so subclasses fall through to the leaf/folder branches. A
                ' FileResult node with Id "C:" gets the drive icon. A leaf FileResult node with Id
                ' "C:\Temp" gets the folder-detected icon when DeleteEntireFolder is True, and the
                ' file-detected icon otherwise.
                Dim resultType = Result.GetType()
                If resultType Is GetType(FileResult) AndAlso Id.EndsWith(":") Then
                    ' It's a drive node
                    nodeImage = driveImage
                ElseIf resultType Is GetType(ServiceResult) Then
                    nodeImage = servicesImage
                ElseIf LastChildNode Then
                    nodeImage = If(Result.DeleteEntireFolder, folderDetectedImage, fileDetectedImage)
                Else
                    nodeImage = folderImage
                End If
            End If
            Return nodeImage
        End Function

        Public Sub New(id As String, parentId As String, text As String, result As AnalyzeResult, isLast As Boolean)
            RequestSingletonConsumer.SetPublisher()
            Me.Id = id
            Me.ParentId = parentId
            Me.Text = text
            Me.Result = result
            LastChildNode = isLast
            ' Only leaf nodes get a value cell. A file leaf shows its formatted size, or empty
            ' text when Size is Nothing. A registry leaf shows ValueValue unless the whole key is
            ' to be deleted. All other nodes leave ValueCell as Nothing.
            If isLast AndAlso result.GetType() Is GetType(FileResult) Then

                Dim item = DirectCast(result, FileResult)
                Dim size = If(item.Size Is Nothing, String.Empty, ListenerSingletonConsumer.FormatByteSize(item.Size.Value, ""))
                ValueCell = New TreeCell(size)
            ElseIf isLast AndAlso result.GetType() Is GetType(RegistryResult) Then
                Dim registryResult = DirectCast(result, RegistryResult)

                If Not registryResult.DeleteEntireFolder Then
                    ValueCell = New TreeCell(registryResult.ValueValue, String.Empty)
                End If
            End If
        End Sub

        Public Overrides Function ToString() As String
            ' Id already holds the full accumulated path, so the parent part repeats: Id "A\B"
            ' with ParentId "A" gives "A\A\B".
            Return ParentId & "\" & Id
        End Function

        ''' <summary>
        ''' Returns only the nodes created by this call, and also appends them to the caller's nodes
        ''' list, so one list can pass through several calls without duplicates. On any exception
        ''' the error goes to AlgoSingletonProducer.Handle and Nothing is returned.
        ''' </summary>
        Friend Shared Function GetNodeTuples(results As IEnumerable(Of AnalyzeResult), nodes As List(Of StructWrapper)) As List(Of StructWrapper)
            Try

                Dim newNodes As New List(Of StructWrapper)
                For Each currentResult In results
                    Dim resultType = currentResult.GetType()
                    Dim path = String.Empty
                    Dim valueName = String.Empty
                    Dim parentRoot = String.Empty
                    If resultType Is GetType(FileResult) Then
                        path = DirectCast(currentResult, FileResult).PathToFile
                        parentRoot = "smartyFSYS"
                    ElseIf resultType Is GetType(RegistryResult) Then
                        Dim registryResult = DirectCast(currentResult, RegistryResult)
                        path = registryResult.RootKeyAndSubKey
                        parentRoot = "smartyREG"
                        valueName = registryResult.ValueName

                    ElseIf resultType Is GetType(ServiceResult) Then
                        path = DirectCast(currentResult, ServiceResult).DisplayName
                        parentRoot = "smartySRV"
                    End If

                    ' Take a RegistryResult with RootKeyAndSubKey "HKLM\Software\Foo" and
                    ' ValueName "Bar". The parts are HKLM, Software and Foo, which give node HKLM
                    ' under smartyREG, HKLM\Software under HKLM, and HKLM\Software\Foo under
                    ' HKLM\Software. None is marked as a leaf, because a value name exists.
                    Dim parts = path.Split("\"c)
                    Dim parent = ""

                    For partIndex As Int32 = 0 To parts.Length - 1
                        Dim part = parts(partIndex)
                        Dim isLast = (partIndex = parts.Length - 1)
                        Dim parentId = If(partIndex = 0, parentRoot, parent)
                        ' parent now holds the accumulated path including this part and becomes
                        ' this node's Id, while parentId keeps the path before it.
                        parent = parent & If(partIndex > 0, "\" & part, part)

                        ' Nodes are matched on both ParentId and Id. An intermediate node shared
                        ' by several results keeps the result of whichever one created it first.
                        If nodes.SingleOrDefault(Function(t) t.ParentId.Equals(parentId) AndAlso t.Id.Equals(parent)) Is Nothing Then
                            Dim model = New StructWrapper(parent, parentId, part, currentResult, isLast AndAlso String.IsNullOrEmpty(valueName))
                            newNodes.Add(model)
                            nodes.Add(model) ' make sure next iterations not repeating new entries
                        End If

                        '末尾，写注册表项值，排除目录结构
                        If isLast AndAlso Not String.IsNullOrEmpty(valueName) AndAlso currentResult.GetType() Is GetType(RegistryResult) Then
                            ' Continuing the example, the value becomes its own leaf,
                            ' "HKLM\Software\Foo, Bar", under the key node, so the constructor can
                            ' attach its value cell.
                            Dim valueParentFullPath = parent & ", " & valueName
                            If nodes.SingleOrDefault(Function(t) t.ParentId.Equals(parent) AndAlso t.Id.Equals(valueParentFullPath)) Is Nothing Then
                                Dim model = New StructWrapper(valueParentFullPath, parent, valueName, currentResult, True)
                                newNodes.Add(model)
                                nodes.Add(model) ' make sure next iterations not repeating new entries
                            End If
                        End If
                    Next
                Next
                Return newNodes
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Event data for a registry change, carrying the subkey path that the watcher passes in.
    ''' </summary>
    Public Class DispatcherWrapper
        Inherits EventArgs

        Public Property RegKeyPath As String

        Public Sub New(subKey As String)
            RequestSingletonConsumer.SetPublisher()
            RegKeyPath = subKey
        End Sub
    End Class
End Namespace
