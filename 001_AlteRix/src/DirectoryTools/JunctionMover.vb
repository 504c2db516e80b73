Imports System
Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports Microsoft.VisualBasic


Namespace DirectoryTools
Public Module JunctionMover


#Region " Public Methods "


    ''' <summary>
    ''' Moves the specified path to an another directory and creates a junction point.
    ''' </summary>
    ''' <param name="sourcePath">The source path that will be moved to the target path.</param>
    ''' <param name="targetPath">The target path to move.</param>
    ''' <param name="showUI">Indicates the display of progress, messages, and error messages, if the operation needs to 
    ''' move the directory to another volume and it fails.</param>
    Public Function MoveDirectoryWithJunction(ByVal sourcePath As String,
                                              ByVal targetPath As String,
                                              Optional ByVal showUI As FileIO.UIOption = FileIO.UIOption.AllDialogs) As Boolean
        ' Validate parameters.
        If String.IsNullOrEmpty(sourcePath) Then
            Throw New ArgumentNullException("The source path cannot be empty")
        End If

        If String.IsNullOrEmpty(targetPath) Then
            Throw New ArgumentNullException("The target path cannot be empty")
        End If

        If sourcePath.Equals(targetPath, StringComparison.InvariantCultureIgnoreCase) Then
            Throw New ArgumentException("The source path cannot be the same as the target path")
        End If

        ' Check if the source directory exists.
        If Not Helpers.FileHelper.IsDirectory(sourcePath) Then
            Throw New DirectoryNotFoundException(My.Resources.Resources.Select_the_correct_path_for_ap)
        Else
#Region " Tests "


            ' Get the volume of the target path.
            Dim targetPathVolume As String = targetPath.Substring(0, 3)


            ' Check if the source path is already a Junction Point
            If JunctionPoint.IsJunctionPoint(sourcePath) Then
                Throw New InvalidOperationException(
                    String.Format(My.Resources.Resources.JunctionPointAlreadyExistsAt0, sourcePath))
            End If

            ' Check if there's already a Junction Point on the target directory.
            If JunctionPoint.IsJunctionPoint(targetPath) Then
                Throw New InvalidOperationException(
                    String.Format(My.Resources.Resources.JunctionPointAlreadyExistsAt0, targetPath))
            End If


            ' Both volumes are taken as the first three characters, so paths must start with a
            ' drive root such as "C:\". A path shorter than three characters throws here.
            Dim sourcePathVolume As String = sourcePath.Substring(0, 3)
            Dim targetDrive As New DriveInfo(targetPathVolume)

            Dim sourceDrive As New DriveInfo(sourcePathVolume)

            ' Check if both, the source and target drives, use the NTFS file system.
            If Not targetDrive.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) _
            OrElse Not sourceDrive.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) Then
                ' Junction points exist only on NTFS, so both the old and the new location must be
                ' NTFS volumes.
                Throw New InvalidOperationException(String.Format(My.Resources.Resources.OnlyTheNTFSFileSystemIsSupported))
            End If

            ' Get the size of the directory to move.
            Dim bytesofFolder As Long = Helpers.FileHelper.GetDirectorySize(sourcePath)

            ' Check if there's enough disk space.
            If targetDrive.AvailableFreeSpace <= bytesofFolder Then
                ' Free space must be strictly greater than the folder size. Equal space is
                ' rejected.
                Throw New InvalidOperationException(
                    String.Format(My.Resources.Resources.The0DriveShouldHaveAtLeast1OfFreeSpaceAvailable,
                                  targetDrive.RootDirectory, Helpers.FileHelper.BytesToString(bytesofFolder, "")))
            End If

#End Region

            ' Move the source path to the target path.
            If Not MoveDirectory(sourcePath, targetPath, showUI) OrElse Helpers.FileHelper.IsDirectory(sourcePath) Then
                ' The move also counts as failed if the source folder still exists, because the
                ' junction is created at that same path.
                Throw New InvalidOperationException(String.Format(
                                                        My.Resources.Resources.FailedToMoveDirectory0, sourcePath))
            Else
                ' Create a junction point at the source path and return the result.
                JunctionPoint.CreateOrUpdateJunction(sourcePath, targetPath, True)
                ' The result reflects whether a junction exists at the source path afterwards.
                Return JunctionPoint.IsJunctionPoint(sourcePath)
            End If
        End If
    End Function


    ''' <summary>
    ''' Deletes a JunctionPoint and move the junction target to the source path.
    ''' </summary>
    ''' <param name="sourcePath">The path of an existing Junction Point.</param>
    ''' <param name="showUI">Indicates the display of progress, messages, and error messages, if the operation needs to 
    ''' move the directory to another volume and it fails.</param>
    Public Function UndoJunctionPoint(ByVal sourcePath As String,
                                      Optional ByVal showUI As FileIO.UIOption = FileIO.UIOption.AllDialogs) As Boolean

        ' Check if the source path is a Junction Point.
        If Not JunctionPoint.IsJunctionPoint(sourcePath) Then
            Throw New IO.DirectoryNotFoundException(String.Format("The junction point does not exists at {0}", sourcePath))
        End If

        ' Retrieve the target path.
        Dim targetPath As String = JunctionPoint.GetJunctionTarget(sourcePath)

        ' Check the target path exists.
        If String.IsNullOrEmpty(targetPath) OrElse
        Not Helpers.FileHelper.IsDirectory(targetPath) Then
            ' The target must exist before the junction is deleted. Otherwise the link would be
            ' gone with nothing to move back.
            Throw New FileNotFoundException(String.Format("Failed to get the target path for {0}", sourcePath))
        End If

        ' Delete the Junction Point.
        JunctionPoint.DeleteJunction(sourcePath)

        ' Check if the Junction Point was successfully deleted.
        If JunctionPoint.IsJunctionPoint(sourcePath) Then
            ' If the junction is still there, stop before moving anything onto it.
            Throw New InvalidOperationException(My.Resources.Resources.FailedToDeleteTheJunctionPoint)
        End If

        ' Move the directory that has the Junction Point
        ' targets to the Junction Point source.
        Return MoveDirectory(targetPath, sourcePath, showUI)
    End Function

#End Region

#Region " Private Methods "


    ''' <summary>
    ''' Moves a directory to the specified destination.
    ''' </summary>
    ''' <param name="sourcePath">The source path that will be moved to the target path.</param>
    ''' <param name="targetPath">The target path to move.</param>
    ''' <param name="showUI">Indicates the display of progress, messages, and error messages, if the operation needs to 
    ''' move the directory to another volume and it fails.</param>
    Private Function MoveDirectory(ByVal sourcePath As String,
                                   ByVal targetPath As String,
                                   Optional ByVal showUI As FileIO.UIOption = FileIO.UIOption.AllDialogs) As Boolean


        Dim failed As Boolean
        ' This flag describes the target, not the source. It is true when the target is missing or
        ' empty. It is captured before the move so a failed move can tell whether any data at the
        ' target came from this call.
        Dim isSourceEmtpy As Boolean = Not Helpers.FileHelper.IsDirectory(targetPath) OrElse
                Helpers.FileHelper.GetDirectorySize(targetPath) <= 0

        ' Try to close the running processes that contain executables in that directory.
        CloseProcessInDirectory(sourcePath)

        ' I need to use this try block because the My.Camputer.FileSystem.MoveDirectory function cannot work
        ' if the destinatino directory already exists.
        Try
            ' With ThrowException, a user cancel in the dialog raises an exception, which is
            ' handled as a failure.
            My.Computer.FileSystem.MoveDirectory(sourcePath, targetPath, showUI, FileIO.UICancelOption.ThrowException)

        Catch e As Exception
            failed = True
        End Try

        ' Some errors may occur because the source directory already exists. I can avoid this scenario if I try
        ' to move that directory with its files and subdirectories to a temporal directory, and then from there, I can
        ' move its contents to the sourcePath again.
        If failed Then
            ' The target was empty before and now holds data, so the move stopped partway. The
            ' data is moved back to the source path. An error while moving back is thrown.
            If isSourceEmtpy AndAlso Helpers.FileHelper.GetDirectorySize(targetPath) > 0 Then
                Try
                    ' Move the contents to target path
                    My.Computer.FileSystem.MoveDirectory(targetPath, sourcePath)
                Catch es As Exception
                    Throw New InvalidOperationException(String.Format(
                                                        My.Resources.Resources.FailedToMoveDirectory0, targetPath), es)
                End Try
            Else
                ' The target already held data before this call, so nothing is moved back, to
                ' avoid taking files that were not moved here.
                Return False
            End If
        Else
            Return True
        End If

        ' A failed move returns False even after the data has been moved back.
        Return False
    End Function


    ''' <summary>
    ''' Closes the running processes that their executables are in a specific directory.
    ''' </summary>
    ''' <param name="dirPath"></param>
    Private Sub CloseProcessInDirectory(ByVal dirPath As String)
        Try
            ' Every .exe under the folder, including subfolders, is searched. Any error while
            ' searching or killing is swallowed, and the move goes ahead.
            Dim exePaths As List(Of String) = Helpers.FileHelper.FindFiles(dirPath, "*.exe", SearchOption.AllDirectories)

            If exePaths.Any() Then
                For Each p As Process In Helpers.ProcessHelper.GetRunningProcesses(exePaths)
                    ' Kill ends the process at once, so any unsaved work in it is lost.
                    Try
                        p.Kill()
                    Finally
                        p.Dispose()
                    End Try
                Next
            End If
        Catch
        End Try
    End Sub


#End Region

End Module
End Namespace
