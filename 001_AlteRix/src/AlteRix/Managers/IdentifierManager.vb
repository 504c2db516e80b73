Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Common.Algo
Imports My.Resources
Imports AlteRix.Resolver

Namespace AlteRix.Managers
''' <summary>
''' Moves program folders to another drive and puts a junction in their place, or reverses that.
''' Preconditions are checked up front and reported as exceptions before anything on disk changes.
''' </summary>
Public Module IdentifierManager

    ''' <summary>
    ''' Moves a directory to a different drive or location.
    ''' </summary>
    ''' <param name="sourcePath">Path to the directory to move</param>
    ''' <param name="targetPath">The target location to move the directory to</param>
    ''' <param name="moveDirectoryUi">Determines whether or not a Progress dialog box, possibly with a confirmation message, is shown to the user.</param>
    ''' <returns>Whether or not the directory was moved, and the junction point created successfully.</returns>
    Public Function MoveDirectoryToJunction(sourcePath As String, targetPath As String, Optional moveDirectoryUi As UIOption = UIOption.AllDialogs) As Boolean

        ' Validate parameters
        ' It's important to ensure that the provided sourcePath and targetPath are valid before proceeding with the move operation.
        ' This prevents unexpected behavior or potential errors during the move.
        If String.IsNullOrEmpty(sourcePath) Then Throw New ArgumentNullException("The source path cannot be empty")
        If String.IsNullOrEmpty(targetPath) Then Throw New ArgumentNullException("The target path cannot be empty")
        ' Only the strings are compared, ignoring case. Two different spellings of one folder pass
        ' this check.
        If sourcePath.Equals(targetPath, StringComparison.InvariantCultureIgnoreCase) Then Throw New ArgumentException("The source path cannot be the same as the target path")

        ' Validate directory or file exists
        ' After confirming that the sourcePath and targetPath parameters are not empty, the next step is to confirm that the directory exists.
        If Not CollectionThread.PathExists(sourcePath) Then Throw New DirectoryNotFoundException(Select_the_correct_path_for_ap)

        ' Moving the directory might fail because a junction point already exists on either sourcePath or targetPath.

        ' Rather than trying to catch errors for each possible scenario, we can first perform checks to ensure that the pre-conditions are met before attempting the move operation.
        ' This ensures that we don't need separate error handling for each case (e.g.,if the target path is not on NTFS drive, or if the target does not have enough freespace)

        Dim targetDriveLetter = targetPath.Substring(0, 3)
        ' Junctions are checked before either drive is read, so an existing link on either side
        ' stops the move before anything changes.
        If Resolver.MerchantThreadResolver.Exists(sourcePath) Then Throw New InvalidOperationException(String.Format(JunctionPointAlreadyExistsAt0, sourcePath))
        If Resolver.MerchantThreadResolver.Exists(targetPath) Then Throw New InvalidOperationException(String.Format(JunctionPointAlreadyExistsAt0, targetPath))

        ' Assumes a drive-rooted path, so "D:\Games\App" gives "D:\". A path shorter than three
        ' characters throws here.
        Dim sourceDriveLetter = sourcePath.Substring(0, 3)
        Dim targetDrive = New DriveInfo(targetDriveLetter)
        Dim sourceDrive = New DriveInfo(sourceDriveLetter)

        ' Ensure that the source and target drives are formatted with NTFS.
        ' The move operation to a junction point only works if the drives are formatted with the NTFS file system.
        If Not targetDrive.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) _
        OrElse Not sourceDrive.DriveFormat.Equals("NTFS", StringComparison.InvariantCultureIgnoreCase) Then
            ' The format call has no arguments, so the resource text is used as it is.
            Throw New InvalidOperationException(String.Format(OnlyTheNTFSFileSystemIsSupported))
        End If

        ' Ensure the target drive has enough free space.
        Dim requiredByteSize As Long = CollectionThread.GetSizeOf(sourcePath)
        ' Free space must strictly exceed the size. A 500 MB folder fails on a drive with exactly
        ' 500 MB free.
        If targetDrive.AvailableFreeSpace <= requiredByteSize _
        Then Throw New InvalidOperationException(String.Format(The0DriveShouldHaveAtLeast1OfFreeSpaceAvailable, targetDrive.RootDirectory, CollectionThread.FormatByteSize(requiredByteSize, "")))

        ' At this point, we have insured that:
        ' 1. The source directory exists.
        ' 2. The source and/or target path isn't already a junction point.
        ' 3. The source and target drives are NTFS formatted drives.
        ' 4. The target drive has enough free space to store the source directory.
        If Not MoveDirectoryToNewLocation(sourcePath, targetPath, moveDirectoryUi) OrElse CollectionThread.PathExists(sourcePath) Then Throw New InvalidOperationException(String.Format(FailedToMoveDirectory0, sourcePath))

        ' At this point, the directory was successfully moved to the target location.
        ' The directory does not "exist" anymore at the original location, so we need to create a junction point in its place.
        ' Create a junction point:
        ' a virtual link disguising itself as a directory.
        ' When attempting to access the original folder, it's actually a redirect to the target location.
        Resolver.MerchantThreadResolver.Create(sourcePath, targetPath, True)
        ' Success is read back from the file system after Create rather than assumed.
        Return Resolver.MerchantThreadResolver.Exists(sourcePath)
    End Function

    ''' <summary>
    ''' Moves a directory from a junction point back to its original location.
    ''' </summary>
    Public Function MoveDirectoryFromJunction(junctionPath As String, Optional moveDirectoryUi As UIOption = UIOption.AllDialogs) As Boolean
        ' Check that the junction point exists.
        If Not Resolver.MerchantThreadResolver.Exists(junctionPath) Then Throw New DirectoryNotFoundException($"The junction point does not exists at {junctionPath}")
        ' Get the target path of the junction point.
        Dim targetPath As String = Resolver.MerchantThreadResolver.GetTarget(junctionPath)
        ' Both checks run before the junction is deleted, so a junction whose target cannot be
        ' found is left untouched.
        If String.IsNullOrEmpty(targetPath) OrElse Not CollectionThread.PathExists(targetPath) Then Throw New FileNotFoundException($"Failed to get the target path for {junctionPath}")
        ' Now that the target path of the junction point is known,
        ' delete the junction point and try to move the target directory back to its original location.
        Resolver.MerchantThreadResolver.Delete(junctionPath)
        ' The delete is confirmed by reading the junction back. On failure the exception comes
        ' before any move, so the data stays at the target.
        If Resolver.MerchantThreadResolver.Exists(junctionPath) Then Throw New InvalidOperationException(FailedToDeleteTheJunctionPoint)

        ' Basically moving it back to its original location.
        If MoveDirectoryToNewLocation(targetPath, junctionPath, moveDirectoryUi) Then Return True
        ' If the move back did not complete, the junction is created again so the original path still resolves.
        If CollectionThread.PathExists(targetPath) AndAlso Not CollectionThread.PathExists(junctionPath) Then Resolver.MerchantThreadResolver.Create(junctionPath, targetPath, True)
        Return False
    End Function

    ''' <summary>
    ''' Moves a directory from one location to another.
    ''' </summary>
    ''' <param name="sourcePath">The path to the directory to move.</param>
    ''' <param name="targetPath">The target location to move the directory to.</param>
    ''' <param name="moveDirectoryUi">Determines whether or not a Progress dialog box, possibly with a confirmation message, is shown to the user.</param>
    ''' <returns>Whether or not the directory was moved.</returns>
    Private Function MoveDirectoryToNewLocation(sourcePath As String, targetPath As String, Optional moveDirectoryUi As UIOption = UIOption.AllDialogs) As Boolean

        ' Check whether the target path is missing or empty before the move.
        Dim hasError As Boolean
        ' True when the target is missing or has zero size before the move. The rollback below
        ' depends on it, so content that was already at the target is never moved back into the
        ' source.
        Dim hasExisted As Boolean = (Not CollectionThread.PathExists(targetPath) OrElse CollectionThread.GetSizeOf(targetPath) <= 0)


        ' Handles situation where some locked subprocess is using the source path.
        TryToKillProcessesInDirectory(sourcePath)

        ' Try to move the directory.
        ' If an error occurs, restore the directory back to its original location; the result is false either way.
        Try : ResolveProxy.FileSystem.MoveDirectory(sourcePath, targetPath, moveDirectoryUi, UICancelOption.ThrowException) : Catch ex As Exception : hasError = True : End Try
        If hasError Then
            ' The following conditions should be met before retrying:
            ' 1. Target directory previously did not exist or was empty before the move.
            ' 2. Target directory has content after the move.
            If hasExisted AndAlso CollectionThread.GetSizeOf(targetPath) > 0 Then
                ' Rollback errors are swallowed, and the method returns False either way.
                Try : ResolveProxy.FileSystem.MoveDirectory(targetPath, sourcePath) : Catch ex As Exception : End Try
            End If
        End If
        ' True only when the first move raised no exception. A completed rollback still returns
        ' False.
        Return Not hasError
    End Function

    ''' <summary>
    ''' Best effort. Every error is ignored, and the move goes ahead even if processes remain.
    ''' </summary>
    Private Sub TryToKillProcessesInDirectory(sourcePath As String)
        Try
            ' Check and kill any processes that might be using the directory before proceeding with the move.
            Dim fileNode As List(Of String) = CollectionThread.GetFiles(sourcePath, "*.exe", SearchOption.AllDirectories)
            ' A directory without executables skips the process lookup.
            If Not fileNode.Any Then Exit Sub
            ' Only processes reported for .exe files under the directory are killed. Locks on
            ' other file types are not looked at here.
            For Each proc As Process In RoleAnnotationClass.GetProcessesUsingFiles(fileNode) : proc.Kill() : Next
        Catch
        End Try
    End Sub

End Module
End Namespace
