Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace AlteRix.Junction

''' <summary>
''' Moves a folder to another NTFS location and leaves a junction at the old path, or reverses that.
''' Every failed precondition throws instead of returning False.
''' </summary>
Public Module JunctionPointService

#Region "Public Methods"

    ''' <summary>
    ''' Moves the directory and creates a junction point on the original location
    ''' </summary>
    ''' <param name="sourcePath">Original location to move from</param>
    ''' <param name="targetPath">New location to move to</param>
    ''' <param name="moveDirectoryUi">Recommended: Use <see cref="UIOption.AllDialogs"/> otherwise an error will occur</param>
    ''' <returns></returns>
    Public Function MoveDirectoryToJunction(sourcePath As String, targetPath As String, Optional moveDirectoryUi As UIOption = UIOption.AllDialogs) As Boolean
        If String.IsNullOrEmpty(sourcePath) Then Throw New ArgumentNullException("The source path cannot be empty")
        If String.IsNullOrEmpty(targetPath) Then Throw New ArgumentNullException("The target path cannot be empty")
        If sourcePath.Equals(targetPath, StringComparison.InvariantCultureIgnoreCase) Then Throw New ArgumentException("The source path cannot be the same as the target path")

        If Not SmartyFiles.PathExists(sourcePath) Then Throw New DirectoryNotFoundException(My.Resources.Select_the_correct_path_for_ap)

        ' The first three characters are taken as the drive root, e.g. "D:\" from "D:\Games\App".
        ' A path shorter than three characters throws here.
        Dim targetPathLetter As String = targetPath.Substring(0, 3)

        ' Check if there already is a junction point on the source path
        If JunctionPoint.Exists(sourcePath) Then Throw New InvalidOperationException(String.Format(My.Resources.JunctionPointAlreadyExistsAt0, sourcePath))

        ' Check if there already is a junction point on the target path
        If JunctionPoint.Exists(targetPath) Then Throw New InvalidOperationException(String.Format(My.Resources.JunctionPointAlreadyExistsAt0, sourcePath))

        Dim sourcePathLetter = sourcePath.Substring(0, 3)
        Dim filesDriveInfo As New DriveInfo(targetPathLetter)
        Dim sourceDriveInfo As New DriveInfo(sourcePathLetter)
        ' Check if the file system of the drives is NTFS
        If Not filesDriveInfo.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) _
           OrElse Not sourceDriveInfo.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) Then _
            Throw New InvalidOperationException(String.Format(My.Resources.OnlyTheNTFSFileSystemIsSupported))

        ' Check if there is enough capacity for files to transfer
        Dim sourcePathSize As Long = SmartyFiles.GetSizeOf(sourcePath)
        ' Free space must be strictly greater than the folder size, so an exact fit is rejected
        ' too.
        If filesDriveInfo.AvailableFreeSpace <= sourcePathSize Then
            Throw New InvalidOperationException(String.Format(My.Resources.The0DriveShouldHaveAtLeast1OfFreeSpaceAvailable, filesDriveInfo.RootDirectory, SmartyFiles.FormatByteSize(sourcePathSize)))
        End If

        ' The source must be gone after the move, because the junction is created at that same
        ' path.
        If Not MoveDirectoryToNewLocation(sourcePath, targetPath, moveDirectoryUi) OrElse SmartyFiles.PathExists(sourcePath) Then _
            Throw New InvalidOperationException(String.Format(My.Resources.FailedToMoveDirectory0, sourcePath))

        JunctionPoint.Create(sourcePath, targetPath, True)
        ' Success is judged by the junction existing afterwards, not by the result of the create
        ' call.
        Return JunctionPoint.Exists(sourcePath)
    End Function

    ''' <summary>
    ''' Moves the directory back to original location and deletes the junction point
    ''' </summary>
    ''' <param name="junctionPath">The junction point path</param>
    ''' <param name="moveDirectoryUi">Recommended: Use <see cref="UIOption.AllDialogs"/> otherwise an error will occur</param>
    ''' <returns></returns>
    Public Function MoveDirectoryFromJunction(junctionPath As String, Optional moveDirectoryUi As UIOption = UIOption.AllDialogs) As Boolean
        If Not JunctionPoint.Exists(junctionPath) Then _
            Throw New DirectoryNotFoundException($"The junction point does not exists at {junctionPath}")

        Dim targetPath As String = JunctionPoint.GetTarget(junctionPath)
        If String.IsNullOrEmpty(targetPath) OrElse Not SmartyFiles.PathExists(targetPath) Then _
            Throw New FileNotFoundException($"Failed to get the target path for {junctionPath}")

        ' The junction has to be removed first, because the folder is moved back onto that same
        ' path.
        JunctionPoint.Delete(junctionPath)

        If JunctionPoint.Exists(junctionPath) Then _
            Throw New InvalidOperationException(My.Resources.FailedToDeleteTheJunctionPoint)

        If MoveDirectoryToNewLocation(targetPath, junctionPath, moveDirectoryUi) Then Return True
        ' The move back failed: the junction is made again, so the program's folder still resolves.
        If SmartyFiles.PathExists(targetPath) AndAlso Not SmartyFiles.PathExists(junctionPath) Then JunctionPoint.Create(junctionPath, targetPath, True)
        Return False
    End Function
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Returns False instead of throwing when the move fails. Before that, it tries to move any
    ''' partly moved content back, and throws if that fails too.
    ''' </summary>
    Private Function MoveDirectoryToNewLocation(sourcePath As String, targetPath As String, Optional moveDirectoryUi As UIOption = UIOption.AllDialogs) As Boolean
        ' Recorded before the move so a rollback only happens from a target that was absent or
        ' empty. Content that was already there is never moved into the source.
        Dim wasJustCreated As Boolean = Not SmartyFiles.PathExists(targetPath) OrElse SmartyFiles.GetSizeOf(targetPath) <= 0
        TryToKillProcessesInDirectory(sourcePath)

        Dim moveFailed As Boolean
        Try
            ' ThrowException makes a cancel in the dialog count as a failure as well.
            My.Computer.FileSystem.MoveDirectory(sourcePath, targetPath, moveDirectoryUi, UICancelOption.ThrowException)
        Catch ex As Exception
            moveFailed = True
        End Try
        If moveFailed Then
            If wasJustCreated AndAlso SmartyFiles.GetSizeOf(targetPath) > 0 Then
                Try
                    My.Computer.FileSystem.MoveDirectory(targetPath, sourcePath)
                Catch ex As Exception
                    Throw New InvalidOperationException(String.Format(My.Resources.FailedToMoveDirectory0, targetPath), ex)
                End Try
            End If
        End If
        Return Not moveFailed
    End Function

    ''' <summary>
    ''' Best effort: running programs whose .exe lies under the folder are killed so their locked
    ''' files do not stop the move. Any error is swallowed.
    ''' </summary>
    Private Sub TryToKillProcessesInDirectory(sourcePath As String)
        Try
            Dim executables As List(Of String) = SmartyFiles.GetFiles(sourcePath, "*.exe", IO.SearchOption.AllDirectories)
            If executables.Any() Then
                For Each processUsingFile As Process In InUseDetection.GetProcessesUsingFiles(executables)
                    Using processUsingFile
                        processUsingFile.Kill()
                    End Using
                Next
            End If
        Catch
        End Try
    End Sub

#End Region

End Module

End Namespace
