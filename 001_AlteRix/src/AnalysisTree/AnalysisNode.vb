' Turns analysis results into a flat list of tree nodes keyed by cumulative path. GetNodeTuples
' splits each file path, registry key or service name at backslashes and emits one node per
' prefix, each linked to its parent by Id. Under registry keys that name a value, it adds a value
' node, and it skips any node already in the supplied list. Each node picks its icon from fixed
' category ids or from its result's type. Leaf file nodes and leaf registry-value nodes also carry
' a Cell holding a size or value data.
#Region " Imports "

Imports System.Collections.Generic

Imports AlteRix
Imports AlteRix.UI
Imports DisplayHelpers
Imports ErrorHandling

#End Region


Namespace AnalysisTree


    Class AnalysisNode


#Region " Properties "

        ''' <summary>
        ''' Id of parent entry
        ''' </summary>
        Public Property ParentId As String

        ''' <summary>
        ''' Unique id for this node. 
        ''' Must also contain ID of parent to be unique
        ''' </summary>
        Public Property Id As String

        ''' <summary>
        ''' intended text for node
        ''' </summary>
        Public Property Text As String

        ''' <summary>
        ''' result attached to this node
        ''' </summary>
        Public Property Result As AnalyzeResult

        ''' <summary>
        ''' Shared by all nodes and loaded once, at the Tiny_16 size, by the shared constructor.
        ''' </summary>
        Private Shared Icon_Computer As Image
        Private Shared Icon_Registry As Image
        Private Shared Icon_FileSystem As Image
        Private Shared Icon_Services As Image
        Private Shared Icon_Folder_Deteced As Image
        Private Shared Icon_Folder As Image
        Private Shared Icon_File_Deteced As Image
        Private Shared Icon_Drive As Image

        Shared Sub New()
            InitNodeImages()
        End Sub

        Private Shared Sub InitNodeImages()
            ' Icon_Computer doubles as the loaded flag because all eight icons are set together.
            If Icon_Computer IsNot Nothing Then Return

            Icon_Computer = DpiScaler.GetImage("computer", UiImageSize.Tiny_16)
            Icon_Registry = DpiScaler.GetImage("tools_reg_backup", UiImageSize.Tiny_16)
            Icon_FileSystem = DpiScaler.GetImage("file_system", UiImageSize.Tiny_16)
            Icon_Services = DpiScaler.GetImage("analyze_services", UiImageSize.Tiny_16)
            Icon_Folder = DpiScaler.GetImage("analyze_folder", UiImageSize.Tiny_16)
            Icon_Folder_Deteced = DpiScaler.GetImage("analyze_folder_detected", UiImageSize.Tiny_16)
            Icon_File_Deteced = DpiScaler.GetImage("analyze_file_detected", UiImageSize.Tiny_16)
            Icon_Drive = DpiScaler.GetImage("drive", UiImageSize.Tiny_16)
        End Sub

        ''' <summary>
        ''' Extra column data, set by the constructor only for leaf file nodes and leaf registry
        ''' nodes that are not whole-key deletions; Nothing otherwise.
        ''' </summary>
        Public ReadOnly Property Cell As DevComponents.AdvTree.Cell

        Public Property IsLastElement As Boolean


        Public Function GetImage() As Image
            ' Category roots are matched by Id first, so they need no Result; any other node
            ' reaches Result.GetType and needs a non-Nothing Result.
            If Id.Equals("smartyROOT") Then    ' base node
                Return Icon_Computer

            ElseIf Id.Equals("smartySRV") Then
                Return Icon_Services

            ElseIf Id.Equals("smartyFSYS") Then
                Return Icon_FileSystem

            ElseIf Id.Equals("smartyREG") Then
                Return Icon_Registry

            End If

            ' determine node image by the type of result that attached to this node
            Dim t As Type = Result.GetType()

            ' A first path segment such as "C:" ends with a colon, so it shows as a drive.
            If t Is GetType(FileResult) AndAlso Id.EndsWith(":") Then Return Icon_Drive
            If t Is GetType(ServiceResult) Then Return Icon_Services

            If IsLastElement Then
                ' Leaf nodes show the detected-folder icon for whole-folder deletions and the
                ' detected-file icon otherwise; inner path segments show a plain folder.
                Return If(Result.DeleteEntireFolder, Icon_Folder_Deteced, Icon_File_Deteced)
            Else
                Return Icon_Folder
            End If
        End Function

        Public Sub New(id As String, parentId As String, text As String, result As AnalyzeResult, isLast As Boolean)
            Me.Id = id
            Me.ParentId = parentId
            Me.Text = text
            Me.Result = result
            Me.IsLastElement = isLast

            If isLast AndAlso result.GetType() Is GetType(FileResult) Then
                Dim fr = CType(result, FileResult)
                ' A Size without a value shows "..." in place of a formatted byte count.
                Dim fileSize = If(fr.Size.HasValue,
                    SmartyFiles.FormatByteSize(fr.Size.Value, ""),
                    "...")
                _Cell = New DevComponents.AdvTree.Cell(fileSize)
            ElseIf isLast AndAlso result.GetType() Is GetType(RegistryResult) Then
                Dim rr = CType(result, RegistryResult)
                ' A whole-key deletion shows no value data, so its Cell stays Nothing.
                If Not rr.DeleteEntireFolder Then
                    _Cell = New DevComponents.AdvTree.Cell(rr.ValueValue, String.Empty)
                End If
            End If
        End Sub


        Public Overrides Function ToString() As String
            Return ParentId & "\" & Id
        End Function

        ''' <summary>
        ''' Appends every node it creates to nodes and returns only those created in this call. It
        ''' logs and returns Nothing if anything throws, including SingleOrDefault finding more than
        ''' one match.
        ''' </summary>
        Friend Shared Function GetNodeTuples(results As IEnumerable(Of AnalyzeResult), nodes As List(Of AnalysisNode)) As List(Of AnalysisNode)
            Try

                Dim newNodes As New List(Of AnalysisNode)

                For Each res In results
                    Dim resType = res.GetType()
                    Dim rootPath As String = String.Empty
                    Dim valueName As String = String.Empty
                    Dim startId As String = String.Empty

                    ' determine root element where to add childs
                    If resType Is GetType(FileResult) Then
                        ' Types other than these three leave rootPath and startId empty, which
                        ' yields one node with empty Id and ParentId.
                        rootPath = CType(res, FileResult).PathToFile
                        startId = "smartyFSYS"
                    ElseIf resType Is GetType(RegistryResult) Then
                        Dim rr = CType(res, RegistryResult)
                        rootPath = rr.RootKeyAndSubKey
                        startId = "smartyREG"
                        valueName = rr.ValueName
                    ElseIf resType Is GetType(ServiceResult) Then
                        rootPath = CType(res, ServiceResult).DisplayName
                        startId = "smartySRV"
                    End If

                    ' build tuple for every single element
                    ' like
                    ' [HKEYLM, Software] -> [HKEYLM, Software\Microsoft]
                    ' -> [HKEYLM, Software\Microsoft\Windows]
                    Dim arr = rootPath.Split("\"c)
                    Dim crrId = ""

                    For i As Integer = 0 To arr.Length - 1
                        Dim crrTxt = arr(i)
                        Dim isLast = (i = arr.Length - 1)
                        ' Example: HKLM\Software\Foo yields Ids HKLM, HKLM\Software and
                        ' HKLM\Software\Foo, with parents smartyREG, HKLM and HKLM\Software.
                        Dim parentId = If(i = 0, startId, crrId)

                        ' Id is the path so far, so it embeds the parent's path and stays unique.
                        crrId += If(i > 0, "\" & crrTxt, crrTxt)

                        ' Check if there is already node 
                        ' with same parent and Id
                        If nodes.SingleOrDefault(Function(t) t.ParentId.Equals(parentId) AndAlso t.Id.Equals(crrId)) Is Nothing Then
                            ' A key that has a value below it is not a leaf, because the value
                            ' node becomes the leaf. An existing node keeps the result that first
                            ' created it.
                            Dim node = New AnalysisNode(crrId, parentId, crrTxt, res, isLast AndAlso String.IsNullOrEmpty(valueName))
                            newNodes.Add(node)
                            nodes.Add(node)
                        End If

                        ' Also add Value ...
                        If isLast AndAlso Not String.IsNullOrEmpty(valueName) AndAlso res.GetType() Is GetType(RegistryResult) Then
                            '... and insert it with new
                            ' special id
                            Dim idValue = crrId & ", " & valueName
                            ' The value node's Id is the key path, a comma and the value name,
                            ' e.g. HKLM\Software\Foo, Bar under parent HKLM\Software\Foo.
                            If nodes.SingleOrDefault(Function(t) t.ParentId.Equals(crrId) AndAlso t.Id.Equals(idValue)) Is Nothing Then
                                Dim node = New AnalysisNode(idValue, crrId, valueName, res, True)
                                newNodes.Add(node)
                                nodes.Add(node)
                            End If
                        End If
                    Next

                Next

                Return newNodes

            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try

            Return Nothing
        End Function

#End Region
    End Class

End Namespace
