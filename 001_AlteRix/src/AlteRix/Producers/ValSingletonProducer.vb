Option Strict On
Option Explicit On
Option Infer Off

Namespace AlteRix.Producers
Public Module ValSingletonProducer

    ''' <summary>
    ''' Moves sourcePath to targetPath, then leaves a junction at sourcePath pointing to the moved
    ''' folder. Returns whether that junction exists afterwards; every failed precondition throws
    ''' instead.
    ''' </summary>
    Public Function MoveDirectoryToJunction(ByVal sourcePath As String, ByVal targetPath As String, Optional ByVal moveDirectoryUi As FileIO.UIOption = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs) As Boolean
        If String.IsNullOrEmpty(sourcePath) Then
            Throw New ArgumentNullException("The source path cannot be empty")
        End If

        If String.IsNullOrEmpty(targetPath) Then
            Throw New ArgumentNullException("The target path cannot be empty")
        End If

        If sourcePath.Equals(targetPath, StringComparison.InvariantCultureIgnoreCase) Then
            Throw New ArgumentException("The source path cannot be the same as the target path")
        End If

        If Not Consumers.ListenerSingletonConsumer.PathExists(sourcePath) Then
            Throw New System.IO.DirectoryNotFoundException(My.Resources.Resources.Select_the_correct_path_for_ap)
        End If

        ' The first three characters are taken as the drive root, e.g. "D:\Apps" gives "D:\". A
        ' path shorter than three characters makes Substring throw.
        Dim rootTargetPath As String = targetPath.Substring(0, 3)

        If Common.Broadcaster.Exists(sourcePath) Then
            Throw New InvalidOperationException($"{String.Format(My.Resources.Resources.JunctionPointAlreadyExistsAt0, sourcePath)}")
        End If

        If Common.Broadcaster.Exists(targetPath) Then
            Throw New InvalidOperationException($"{String.Format(My.Resources.Resources.JunctionPointAlreadyExistsAt0, sourcePath)}")
        End If

        Dim rootSourcePath As String = sourcePath.Substring(0, 3)
        Dim targetDrive As New System.IO.DriveInfo(rootTargetPath)
        Dim sourceDrive As New System.IO.DriveInfo(rootSourcePath)

        ' Both ends must be NTFS, the only file system this method accepts.
        If Not targetDrive.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) OrElse
            Not sourceDrive.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) Then
            Throw New InvalidOperationException($"{String.Format(My.Resources.Resources.OnlyTheNTFSFileSystemIsSupported)}")
        End If

        Dim sizeOfSource As Long = Consumers.ListenerSingletonConsumer.GetSizeOf(sourcePath)

        ' Free space exactly equal to the source size is also rejected.
        If targetDrive.AvailableFreeSpace <= sizeOfSource Then
            Throw New InvalidOperationException($"{String.Format(My.Resources.Resources.The0DriveShouldHaveAtLeast1OfFreeSpaceAvailable, targetDrive.RootDirectory, Consumers.ListenerSingletonConsumer.FormatByteSize(sizeOfSource, ""))}")
        End If

        ' The move counts as failed if sourcePath still exists, because the junction is created at
        ' that same path.
        If (Not MoveDirectoryToNewLocation(sourcePath, targetPath, moveDirectoryUi)) OrElse Consumers.ListenerSingletonConsumer.PathExists(sourcePath) Then
            Throw New InvalidOperationException($"{String.Format(My.Resources.Resources.FailedToMoveDirectory0, sourcePath)}")
        End If

        Common.Broadcaster.Create(sourcePath, targetPath, True)
        Return Common.Broadcaster.Exists(sourcePath)
    End Function

    ''' <summary>
    ''' Reverses MoveDirectoryToJunction: reads the junction's target, deletes the junction, then
    ''' moves the target folder back to the junction path.
    ''' </summary>
    Public Function MoveDirectoryFromJunction(ByVal junctionPath As String, Optional ByVal moveDirectoryUi As FileIO.UIOption = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs) As Boolean

        If Not Common.Broadcaster.Exists(junctionPath) Then
            Throw New IO.DirectoryNotFoundException($"The junction point does not exists at {junctionPath}")
        End If

        Dim targetLocation As String = Common.Broadcaster.GetTarget(junctionPath)

        If String.IsNullOrEmpty(targetLocation) OrElse (Not Consumers.ListenerSingletonConsumer.PathExists(targetLocation)) Then
            Throw New IO.FileNotFoundException($"Failed to get the target path for {junctionPath}")
        End If

        ' The junction must be gone before the move, since the move writes to the path it
        ' occupies.
        Common.Broadcaster.Delete(junctionPath)

        If Common.Broadcaster.Exists(junctionPath) Then
            Throw New InvalidOperationException(My.Resources.Resources.FailedToDeleteTheJunctionPoint)
        End If

        Dim movedBack As Boolean = MoveDirectoryToNewLocation(targetLocation, junctionPath, moveDirectoryUi)
        If Not movedBack AndAlso Not Consumers.ListenerSingletonConsumer.PathExists(junctionPath) Then
            Common.Broadcaster.Create(junctionPath, targetLocation, True)
        End If
        Return movedBack
    End Function

    ''' <summary>
    ''' Returns False when the move throws; move errors are never passed to the caller.
    ''' </summary>
    Private Function MoveDirectoryToNewLocation(ByVal sourcePath As String, ByVal targetPath As String, Optional ByVal moveDirectoryUi As FileIO.UIOption = Microsoft.VisualBasic.FileIO.UIOption.AllDialogs) As Boolean

        Dim exceptionThrown As Boolean
        ' Taken before the move: if the target was absent or empty, whatever lands there
        ' afterwards came from this move and can be moved back.
        Dim canBeDeleted As Boolean = (Not Consumers.ListenerSingletonConsumer.PathExists(targetPath)) OrElse (Consumers.ListenerSingletonConsumer.GetSizeOf(targetPath) <= 0)

        ' Try to kill all applications that use files from this directory
        TryToKillProcessesInDirectory(sourcePath)
        Try
            ' UICancelOption.ThrowException turns a user cancel into an exception, so a cancel is
            ' handled like any other failure.
            Common.Status.CollectSpecification.FileSystem.MoveDirectory(sourcePath, targetPath, moveDirectoryUi, FileIO.UICancelOption.ThrowException)
        Catch ex As Exception
            exceptionThrown = True
        End Try


        If exceptionThrown AndAlso canBeDeleted AndAlso Consumers.ListenerSingletonConsumer.GetSizeOf(targetPath) > 0 Then
            ' in case MoveDirectory moved only the changed files only and the operation is cancelled
            Try
                Common.Status.CollectSpecification.FileSystem.MoveDirectory(targetPath, sourcePath)
            Catch ex As Exception
            End Try
        End If

        Return Not exceptionThrown
    End Function

    ''' <summary>
    ''' Kills every process that uses an .exe found anywhere under sourcePath. All errors are
    ''' swallowed, so the move goes ahead even if nothing could be killed.
    ''' </summary>
    Private Sub TryToKillProcessesInDirectory(ByVal sourcePath As String)
        Try
            Dim executables As List(Of String) = Consumers.ListenerSingletonConsumer.GetFiles(sourcePath, "*.exe", System.IO.SearchOption.AllDirectories)
            If executables.Any() Then
                For Each process As Process In Consumers.RecordSingletonConsumer.GetProcessesUsingFiles(executables)
                    Using process
                        process.Kill()
                    End Using
                Next
            End If

        Catch ex As Exception

        End Try

    End Sub
End Module

End Namespace
