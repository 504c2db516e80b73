' Overwrites files in place, renames them to random names and deletes them, either one file or a
' whole directory tree. ShredDirectory passes each file to ShredFile and then removes the tree.
' Both methods update the shared progress, current-file and cancel state that Cancel and the
' read-only properties expose. Errors that end a directory run go to the error list, and per-file
' failures are returned to the caller.
Imports FileTools
Imports AlteRix

Namespace Cleanup
    Public Class SecureDeleter
        Private isCancelled As Boolean
        Private currentFilePath As String
        Private progressValue As Integer
        Private ReadOnly errorList As List(Of String)

        Sub New()
            isCancelled = False
            errorList = New List(Of String)

            isCancelled = False
        End Sub

        Public ReadOnly Property CurrentFile As String
            Get
                Return currentFilePath
            End Get
        End Property

        Public ReadOnly Property Progress As Integer
            Get
                Return progressValue
            End Get
        End Property

        Public ReadOnly Property Errors As IEnumerable(Of String)
            Get
                ' AsReadOnly wraps the list so callers can read the messages but cannot change
                ' them.
                Return errorList.AsReadOnly()
            End Get
        End Property

        Public Function ShredDirectory(ByVal path As String, Optional ByRef failedPaths As List(Of PathDeleteException) = Nothing) As Boolean
            If failedPaths Is Nothing Then
                failedPaths = New List(Of PathDeleteException)
            End If

            Dim indexer As Integer

            Try
                Dim filesEnum = FileHelper.GetFiles(path, "*.*", IO.SearchOption.AllDirectories)

                ' TakeWhile checks the cancel flag before each file, so Cancel stops the loop at
                ' the next file.
                For Each file In filesEnum.TakeWhile(Function(n) Not isCancelled)
                    indexer += 1
                    ' Overall progress counts files, so the 3rd of 12 files gives 3 / 12 * 100 =
                    ' 25.
                    progressValue = (indexer / filesEnum.Count) * 100

                    Dim length = 0L

                    Dim ef As Exception = Nothing

                    ' isDir stops ShredFile from overwriting this per-file progress. Only failures
                    ' that carry an exception are recorded, so a cancelled file is not listed.
                    If Not ShredFile(file, length:=length, failedException:=ef, isDir:=True) AndAlso ef IsNot Nothing Then
                        failedPaths.Add(New PathDeleteException(file, ef))
                    End If
                Next

                ' A cancelled run leaves the directory and any remaining files in place.
                If isCancelled Then
                    Return False
                End If

                filesEnum.Clear()
                IO.Directory.Delete(path, True)

                Return True
            Catch ex As Exception
                errorList.Add(ex.Message)
            End Try

            Return False
        End Function

        Public Sub Cancel()
            isCancelled = True
        End Sub

        Public Function ShredFile(ByVal filePath As String, Optional ByVal rewriteCount As Integer = 1, Optional ByVal onlyRewrite As Boolean = False, Optional ByRef length As Long = 0L, Optional ByRef failedException As Exception = Nothing, Optional isDir As Boolean = False) As Boolean
            ' Indexes 1 to rewriteCount each hold the fill byte for one pass, and index 0 is
            ' unused.
            Dim data(rewriteCount) As Byte

            Try
                Dim fi As New System.IO.FileInfo(filePath)

                If Not isDir Then
                    length = fi.Length
                End If

                ' Resetting the attributes clears flags such as read-only, so the file can be
                ' opened for writing.
                fi.Attributes = IO.FileAttributes.Normal

                For a = 1 To rewriteCount
                    data(a) = Asc(a + 1)
                Next

                currentFilePath = filePath

                Dim y As Integer

                For y = 1 To rewriteCount
                    If isCancelled Then
                        Return False
                    End If

                    Using stream As System.IO.FileStream = fi.Open(IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)

                        stream.Seek(0, IO.SeekOrigin.Begin)

                        For x = 0 To fi.Length
                            If isCancelled Then
                                Return False
                            End If

                            If Not isDir AndAlso length > 0 Then
                                progressValue = (x / length) * 100
                            End If

                            ' Each iteration writes the single byte data(y) at the current
                            ' position, so one pass fills the file with one repeated value
                            ' starting at offset 0.
                            stream.Write(data, y, 1)
                        Next
                    End Using
                Next

                ' The file is moved to a GUID name in its own folder and deleted under that name
                ' rather than its original one.
                Dim ffile = fi.Directory.FullName + "\" + System.Guid.NewGuid.ToString("N")
                FileHelper.ResetAttributes(filePath)
                IO.File.Move(filePath, ffile)

                Threading.Thread.Sleep(50)

                FileHelper.DeleteFile(ffile)

                Return True
            Catch ex As Exception
                ' Only an exception sets failedException; a cancel returns False and leaves it
                ' unchanged.
                failedException = ex
            End Try

            Return False
        End Function

    End Class
End Namespace
