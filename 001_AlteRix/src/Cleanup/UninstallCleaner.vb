' Removes the leftovers that an analysis marked for deletion, in three phases: services, then
' files, then registry entries. Each phase walks the analysis results lazily, so a StopCleanUp
' call halts it before the next item. Each phase raises state events and an ItemProcessed event
' for every handled item. Each handled item is collected into a separate results set, which
' Cleanup writes to a log file once all phases have ended. The current item and its percentage are
' shared fields that a caller can poll, and each phase resets them when it ends. While files are
' deleted, Explorer may be killed and restarted when it has loaded modules from a folder being
' removed.
Imports System.ServiceProcess
Imports System.IO
Imports System.ComponentModel
Imports System.Security.AccessControl
Imports System.Threading
Imports ErrorHandling

Namespace Cleanup

  Friend Class UninstallCleaner
    Implements IDisposable

    ''' <summary>
    ''' The percentage passed here is the processed count divided by the size of the whole result
    ''' list, not by the number of checked items.
    ''' </summary>
    Public Delegate Sub ItemProcessedHandler(ByVal result As AlteRix.AnalyzeResult, ByVal processedPercent As Integer)
    Public Delegate Sub CleanupStateHandler(ByVal type As AlteRix.CleanupType, ByVal state As AlteRix.CleanupState)
    ''' <summary>
    ''' Receives the value of the cancellation flag at the moment Cleanup finishes.
    ''' </summary>
    Public Delegate Sub CleanupFinishedHandler(ByVal cancelled As Boolean)

    Public Event ItemProcessed As ItemProcessedHandler 'Event that is raised when item is cleaned up
    Public Event CleanupStateChanged As CleanupStateHandler
    Public Event CleanupFinished As CleanupFinishedHandler

    'Files that weren't deleted
    Public Property ListNotDeleted() As List(Of String)

    ''' <summary>
    ''' The items iterated by every phase; their Deleted flags and delete exceptions are filled in
    ''' during cleanup, and HasNotRemovedEntries reads them afterwards.
    ''' </summary>
    Private ReadOnly _analyzeResults As AlteRix.SmartyResults 'Used for storint what was analyzed
    ''' <summary>
    ''' Read lazily by each phase loop through TakeWhile, and by RemoveFolder and the parent-folder
    ''' removal, so setting it stops work before the next item or file.
    ''' </summary>
    Private _cleanupCancelled As Boolean 'Flag signalling whether clean up should stop or not
    Private _notAllFilesDeleted As Boolean 'Flag signalling whether all files were not deleted succesfully
    ''' <summary>
    ''' Gets each processed item, whatever its outcome; SaveCleanupLog builds the log only from this
    ''' set.
    ''' </summary>
    Private ReadOnly _cleanupResults As AlteRix.SmartyResults 'Used for storing what was cleaned up
    Private ReadOnly _applicationName As String = String.Empty 'Application name of selected item
    Private _logFileName As String = String.Empty 'Name of log file
    ''' <summary>
    ''' Set when a running service cannot be stopped or a file item could not be removed.
    ''' </summary>
    Private _restartRequired As Boolean = False
    Private _currentItem As String = String.Empty
    Public ReadOnly Property IsRestartRequired As Boolean
      Get
        Return _restartRequired
      End Get
    End Property

    Public ReadOnly Property LogFile As String
      Get
        Return _logFileName
      End Get
    End Property

    ''' <summary>
    ''' Both this and the percentage below are reset to empty and zero in the Finally block of each
    ''' phase.
    ''' </summary>
    Public ReadOnly Property CurrentItem As String
      Get
        Return _currentItem
      End Get
    End Property

    Private _currentItemPercentsDone As Integer
    Public ReadOnly Property CurrentItemPercentsDone As Integer
      Get
        Return _currentItemPercentsDone
      End Get
    End Property

    'Constructor
    Public Sub New(ByVal analyzeResults As AlteRix.SmartyResults)
      ' The analysis results and their Application must not be Nothing, because the name is read
      ' here without a check.
      ListNotDeleted = New List(Of String)
      _cleanupCancelled = False
      _applicationName = analyzeResults.Application.Name
      Me._analyzeResults = analyzeResults 'Save results into local results variable, so it can be used in other functions
      _cleanupResults = New AlteRix.SmartyResults(analyzeResults.Application) 'Initialize results for cleanup
    End Sub

    Public Sub Cleanup() 'Function for perforoming the cleanup
      ' The phases run in a fixed order, and each one catches its own errors. The Finally block
      ' therefore always saves the log and raises CleanupFinished, even after a cancellation or an
      ' unexpected exception.
      Try
        InProgress = True
        CleanServices() 'Clean services
        CleanFiles() 'Clean files
        CleanRegistry() 'Clean registry
      Catch ex As Exception
        ErrorLog.Handle(ex, Nothing, True, Nothing)

      Finally
        InProgress = False
        SaveCleanupLog() 'Save log of what was deleted
        RaiseEvent CleanupFinished(_cleanupCancelled) 'Set event that cleanup is finished
      End Try
    End Sub

    Private _inProgress As Boolean

    Public Property InProgress As Boolean
      Get
        Return _inProgress
      End Get
      Private Set(value As Boolean)
        _inProgress = value
      End Set
    End Property

    ''' <summary>
    ''' Does not interrupt the item now being processed; the phase loops stop before taking the next
    ''' one. Cleanup's Finally block then runs as usual.
    ''' </summary>
    Public Sub StopCleanUp() 'Sub for canceling the cleanup
      _cleanupCancelled = True 'Set flag signalizing that 
      InProgress = False
    End Sub

    Public Property NotAllFilesDeleted As Boolean
      Get
        Return _notAllFilesDeleted
      End Get
      Set(value As Boolean)
        _notAllFilesDeleted = value
      End Set
    End Property

    Public ReadOnly Property HasNotRemovedEntries As Boolean
      Get
        ' True when any item that was checked for deletion, in any of the three lists, still has
        ' Deleted set to False.
        Return _analyzeResults.RegistryResults.Any(Function(res) res.CheckedToDelete AndAlso Not res.Deleted) OrElse _analyzeResults.FileResults.Any(Function(res) res.CheckedToDelete AndAlso Not res.Deleted) OrElse _analyzeResults.ServiceResults.Any(Function(res) res.CheckedToDelete AndAlso Not res.Deleted)
      End Get
    End Property

    Public Sub CleanRegistry() 'Sub for cleaning leftovers from registry
      Try
        ' A cancellation raised before this phase starts reports it as Cancelled without touching
        ' the registry.
        If _cleanupCancelled Then
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Registry, AlteRix.CleanupState.Cancelled)
          Return
        End If
        RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Registry, AlteRix.CleanupState.InProgress)

        ' Returning here still runs the Finally block, so the phase is reported as Finished.
        If _analyzeResults.RegistryResults Is Nothing Then
          Return
        End If

        Dim processedCount As Integer = 0
        ' TakeWhile re-reads the flag before each element, so a cancellation takes effect between
        ' items; the Where filter then skips unchecked entries without counting them.
        For Each registryResult As AlteRix.RegistryResult In _analyzeResults.RegistryResults.TakeWhile(Function(reg) Not _cleanupCancelled).Where(Function(reg) reg.CheckedToDelete)
          _currentItem = registryResult.ToString
          processedCount += 1 'Increment number of processed entries
          Dim totalCount = _analyzeResults.RegistryResults.Count
          ' Worked example: with 4 registry results, 2 of them checked, the first checked item
          ' gives 1/4*100 = 25 and the second gives 50.
          If totalCount > 0 Then _currentItemPercentsDone = CInt(processedCount / totalCount * 100)
          If registryResult.DeleteEntireFolder Then 'If entire key(folder) should be removed
            ' OrElse short-circuits, so a key that is already gone counts as deleted without a
            ' delete attempt.
            registryResult.Deleted = Not AlteRix.SmartyRegistry.KeyExists(registryResult.Hkey, registryResult.SubKey) OrElse AlteRix.SmartyRegistry.DeleteKeyWithSubKeys(registryResult.Hkey, registryResult.SubKey) 'Delete it
          Else 'If just value should be removed
            registryResult.Deleted = Not AlteRix.SmartyRegistry.RegValueExists(registryResult.Hkey, registryResult.SubKey, registryResult.ValueName) OrElse AlteRix.SmartyRegistry.DeleteValue(registryResult.Hkey, registryResult.SubKey, registryResult.ValueName) 'Remove the value
          End If
          _cleanupResults.Add(registryResult) 'Add result into cleanup results
          RaiseEvent ItemProcessed(registryResult, _currentItemPercentsDone)
        Next
      Catch ex As Exception
        ErrorLog.Handle(ex, Nothing, True, Nothing)

      Finally
        If _cleanupCancelled Then 'Clean it up has been cancelled
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Registry, AlteRix.CleanupState.Cancelled)
        Else
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Registry, AlteRix.CleanupState.Finished)
        End If
        _currentItem = String.Empty
        _currentItemPercentsDone = 0
      End Try
    End Sub

    ''' <summary>
    ''' Restarts the shell after KillExplorerProcess; startAsIs forces a plain shell launch.
    ''' </summary>
    Public Shared Sub StartExplorer(Optional ByVal startAsIs As Boolean = False)
      Try
        Dim exe = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "explorer.exe")

        If Not AppCore.ShellHelper.IsWindows8OrBetter OrElse startAsIs Then
          Dim explorerProcess = New Process With {.StartInfo = New ProcessStartInfo With {.FileName = exe, .UseShellExecute = True}}
          explorerProcess.Start()
        Else
          ' On Windows 8 or later, Explorer is started through WinSafer at a reduced level:
          ' NormalUser on Windows 11 or later, Constrained otherwise.
          Dim runLevel = If(AppCore.ShellHelper.IsWindows11OrBetter, AlteRix.SaferLevel.NormalUser, AlteRix.SaferLevel.Constrained)
          If Not AlteRix.WinSafer.CreateSaferProcess(exe, runLevel) Then
            ' If the restricted start fails, the method retries once with startAsIs set; that call
            ' takes the plain branch, so it cannot recurse again.
            StartExplorer(True)
          End If
        End If
      Catch ex As Exception
        ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub KillExplorerProcess()
      Try
        ' Force-ends every explorer.exe instance and waits at most five seconds; any failure is
        ' silently ignored.
        Dim psi As New ProcessStartInfo("taskkill.exe", " /f /im explorer.exe") With {.WindowStyle = ProcessWindowStyle.Hidden}
        Using p As New Process With {.StartInfo = psi}
          p.Start()
          p.WaitForExit(5000)
        End Using
      Catch ex As Exception
      End Try
    End Sub

    Public Sub CleanFiles() 'Sub for cleaning left over files
      ' killExplorer holds the check for one folder; explorerStarted records that Explorer was
      ' killed, so the Finally block restarts it once.
      Dim killExplorer = False
      Dim explorerStarted = False

      Try
        If _cleanupCancelled Then
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Files, AlteRix.CleanupState.Cancelled)
          Return
        End If
        RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Files, AlteRix.CleanupState.InProgress)
        If _analyzeResults.FileResults Is Nothing Then
          Return
        End If
        Dim processedCount As Integer
        ' Snapshot of every module path loaded by running Explorer processes, taken once before
        ' the loop; ToList forces the lazy iterator to run here.
        Dim modulesLocations = GetModulesLocations("explorer").ToList()

        For Each fileResult In _analyzeResults.FileResults.TakeWhile(Function(file) Not _cleanupCancelled).Where(Function([file]) [file].CheckedToDelete)
          _currentItem = fileResult.PathToFile
          processedCount += 1
          ' No zero guard is needed here, because the loop body only runs when FileResults has at
          ' least one element.
          _currentItemPercentsDone = CInt(processedCount / _analyzeResults.FileResults.Count * 100)

          Dim deleteExceptions = New List(Of AlteRix.PathDeleteException)()
          ' A path that no longer exists is simply marked as deleted further down.
          If AlteRix.SmartyFiles.PathExists(_currentItem) Then
            If fileResult.DeleteEntireFolder Then
              ' Only executables and DLLs are gathered, because those are the files that running
              ' processes or Explorer can hold open.
              Dim files = AlteRix.SmartyFiles.GetFiles(fileResult.PathToFile, {"*.exe", "*.dll"}, SearchOption.AllDirectories, 0)
              For Each file As String In files
                CloseRunningProcess(file)
                ' Compares whole path strings exactly, so a path only matches when it is spelled
                ' the same way as the module file name reported by Explorer.
                If modulesLocations.Contains(file) Then killExplorer = True
              Next
              files.Clear()

              ' Explorer is killed before the folder is removed. Messages are pumped and the code
              ' pauses for one second so the handles can close, then the flag is reset so the next
              ' folder is checked again.
              If killExplorer Then
                KillExplorerProcess()
                Application.DoEvents()
                Thread.Sleep(1000)
                killExplorer = False
                explorerStarted = True
              End If

              ' RemoveFolder collects the per-file failures in deleteExceptions, and these are
              ' attached to the result below.
              fileResult.Deleted = RemoveFolder(fileResult.PathToFile, deleteExceptions)
            Else
              ' The extension check is case-sensitive, so a path ending in ".EXE" does not have
              ' its process closed.
              If fileResult.PathToFile.EndsWith(".exe") Then
                CloseRunningProcess(fileResult.PathToFile)
              End If

              Dim ex As [Exception] = Nothing
              ' RemoveFile reports its failure through ex, which is wrapped so the log can show
              ' the reason.
              fileResult.Deleted = AlteRix.SmartyFiles.RemoveFile(fileResult.PathToFile, ex)
              If Not fileResult.Deleted Then
                deleteExceptions.Add(New AlteRix.PathDeleteException(fileResult.PathToFile, ex))
              End If
            End If

            ' A failed item is copied into ListNotDeleted and also sets both the partial-failure
            ' flag and the restart flag.
            If Not fileResult.Deleted Then
              If deleteExceptions IsNot Nothing AndAlso deleteExceptions.Count > 0 Then
                deleteExceptions.ForEach(Sub(e) fileResult.AddDeleteException(e))
              End If
              ' Keep track of not deleted items
              ListNotDeleted.Add(fileResult.PathToFile)
              _notAllFilesDeleted = True
              _restartRequired = True
            Else
              ' After a successful removal, any ancestor folders left empty are removed as well.
              RemoveFolderParentsIfEmpty(fileResult.PathToFile, deleteExceptions)
            End If
          Else
            ' A path that no longer exists counts as already removed.
            fileResult.Deleted = True
          End If
          _cleanupResults.Add(fileResult)
          RaiseEvent ItemProcessed(fileResult, _currentItemPercentsDone)
        Next
        modulesLocations.Clear()
      Catch e As Exception
        ErrorLog.Handle(e, Nothing, True, Nothing)
      Finally
        ' Runs even when the loop failed or was cancelled, so Explorer is never left closed after
        ' this phase has killed it.
        If explorerStarted Then
          StartExplorer()
        End If
        If _cleanupCancelled Then 'Cleaning was cancelled
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Files, AlteRix.CleanupState.Cancelled)
        Else
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Files, AlteRix.CleanupState.Finished)
        End If
        _currentItem = String.Empty
        _currentItemPercentsDone = 0
      End Try
    End Sub

    ''' <summary>
    ''' Every process whose name equals the file name without extension is killed, whatever folder
    ''' it runs from. Only AlteRix itself is spared.
    ''' </summary>
    Private Shared Sub CloseRunningProcess(name As String)
      Try
        ' An empty name returns early, because looking it up would match no useful process.
        If name = "" Then Return
        name = Path.GetFileNameWithoutExtension(name)

        Dim processes = Process.GetProcessesByName(name)

        Dim hasExited As Boolean = False
        For Each proc As Process In processes
          If Not proc.ProcessName.Equals("AlteRix", StringComparison.OrdinalIgnoreCase) Then
            proc.Kill()
            hasExited = True
          End If
        Next
        ' The half-second pause gives the killed processes time to release their file handles
        ' before the delete.
        If hasExited Then Thread.Sleep(500)

        If processes IsNot Nothing Then
          processes = Nothing
        End If
      Catch e As Exception
        ErrorLog.Handle(e, New Dictionary(Of String, Object) From {
          {"ProcessName", name}
        }, False, Nothing)
      End Try
    End Sub


    Public Sub CleanServices() 'Sub for cleaning unremoved services
      ' This check sits before the Try block, so a cancelled run raises Cancelled once and skips
      ' the Finally block.
      If _cleanupCancelled Then 'If service was cancelled
        RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Services, AlteRix.CleanupState.Cancelled)
        Return
      End If

      Try
        RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Services, AlteRix.CleanupState.InProgress)
        If _analyzeResults.ServiceResults Is Nothing Then
          Return
        End If
        Dim processedCount As Integer = 0
        For Each serviceResult As AlteRix.ServiceResult In _analyzeResults.ServiceResults.TakeWhile(Function(reg) Not _cleanupCancelled).Where(Function(reg) reg.CheckedToDelete)
          _currentItem = serviceResult.DisplayName
          processedCount = processedCount + 1
          ' Same formula as the other phases: the processed count is divided by the size of the
          ' whole ServiceResults list.
          _currentItemPercentsDone = CInt((processedCount / _analyzeResults.ServiceResults.Count * 100))
          ' The service name is the last segment of the registry key; for example,
          ' "SYSTEM\CurrentControlSet\Services\Foo" gives "Foo". A key without a backslash is used
          ' whole, because LastIndexOf returns -1.
          Dim serviceName = serviceResult.RegKey.Substring(serviceResult.RegKey.LastIndexOf("\", StringComparison.Ordinal) + 1)

          Try 'Close current service
            Using sc As New ServiceController(serviceName, ".")
            ' A running service is stopped and given up to fifteen seconds; one that refuses to
            ' stop only marks a restart as needed.
            If sc.Status = ServiceControllerStatus.Running Then
              If sc.CanStop Then
                sc.Stop()
                sc.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 0, 15)) 'Wait up to 15 seconds for service to stop
              Else
                _restartRequired = True
              End If
            End If
            sc.Close()
            End Using
          Catch ex As Exception
            serviceResult.AddDeleteException(New AlteRix.PathDeleteException("Service|" & serviceName, ex))
          End Try
          Try 'Unregister service from registry
            ' Double quotes are removed from the name before it is wrapped in quotes, so that
            ' sc.exe receives the name as one argument.
            Dim parameters = $"delete ""{serviceName.Replace(ChrW(34), String.Empty)}"""
            Using sc As New Process With {.StartInfo = New ProcessStartInfo With {.WindowStyle = ProcessWindowStyle.Hidden, .CreateNoWindow = True, .UseShellExecute = True, .Arguments = parameters, .FileName = "sc.exe"}}
            sc.Start()
            sc.WaitForExit(10000)
            End Using
            ' The service executable is deleted as well; a failure is recorded only when
            ' RemoveFile reports an exception.
            If AlteRix.SmartyFiles.PathExists(serviceResult.ImagePath) Then
              Dim ex As [Exception] = Nothing
              If Not AlteRix.SmartyFiles.RemoveFile(serviceResult.ImagePath, ex) AndAlso ex IsNot Nothing Then
                serviceResult.AddDeleteException(New AlteRix.PathDeleteException("Service|" & serviceName, ex))
              End If
            End If
          Catch ex As Exception
            serviceResult.AddDeleteException(New AlteRix.PathDeleteException("Service|" & serviceName, ex))
          End Try
          ' The outcome is judged by whether the service's key is gone from HKEY_LOCAL_MACHINE,
          ' not by the sc.exe exit code.
          serviceResult.Deleted = Not AlteRix.SmartyRegistry.KeyExists(AlteRix.RegistryClasses.HKEY_LOCAL_MACHINE, serviceResult.RegKey)
          _cleanupResults.Add(serviceResult)
          RaiseEvent ItemProcessed(serviceResult, _currentItemPercentsDone)
        Next
      Catch e As Exception
        ErrorLog.Handle(e, Nothing, True, Nothing)
      Finally
        If _cleanupCancelled Then 'Cleaning was cancelled
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Services, AlteRix.CleanupState.Cancelled)
        Else
          RaiseEvent CleanupStateChanged(AlteRix.CleanupType.Services, AlteRix.CleanupState.Finished)
        End If
        _currentItem = String.Empty
        _currentItemPercentsDone = 0
      End Try
    End Sub


    'Sub for saving cleanup log
    Private Sub SaveCleanupLog()
      Try
        Dim logsDirectory As String = AlteRix.SmartySettings.UninstallLogsDirectory 'Get directory in which logs should be stored
        If Not Directory.Exists(logsDirectory) Then 'Directory for logs doesn't exist
          Directory.CreateDirectory(logsDirectory) 'Create it
        End If
        Dim appName = _applicationName
        ' The application name becomes part of the file name, so characters that are invalid in a
        ' file name are stripped first.
        If Not AlteRix.SmartyUtils.IsValidFileName(appName, False) Then
          appName = AlteRix.SmartyUtils.RemoveInvalidChars(appName, False)
        End If

        Dim logFileName As String = logsDirectory & "\" & appName & ".log" 'Store path to log file
        ' The StreamWriter overwrites any log left by an earlier cleanup of the same application.
        ' Only items checked for deletion are written, in the sections Files, Services and
        ' Registry.
        Using sw = New StreamWriter(logFileName) 'Create and open StreamWriter for log file
          sw.WriteLine("[Files]")
          _cleanupResults.FileResults.Where(Function(res) res.CheckedToDelete).ToList.ForEach(Sub(res) sw.WriteLine(GetLogEntry(res)))
          sw.WriteLine("[Services]")
          _cleanupResults.ServiceResults.Where(Function(res) res.CheckedToDelete).ToList.ForEach(Sub(res) sw.WriteLine(GetLogEntry(res)))
          sw.WriteLine("[Registry]")
          _cleanupResults.RegistryResults.Where(Function(res) res.CheckedToDelete).ToList.ForEach(Sub(res) sw.WriteLine(GetLogEntry(res)))
        End Using

        ' LogFile keeps its empty value unless the file can actually be found after it has been
        ' written.
        If AlteRix.SmartyFiles.PathExists(logFileName) Then
          _logFileName = logFileName
        End If
      Catch e As Exception
        ErrorLog.Handle(e, Nothing, True, Nothing)
      End Try
    End Sub

    Private Shared Function GetLogEntry(ByVal result As AlteRix.AnalyzeResult) As String ' Prepares a log entry
      ' A removed item is written as "Removed:" followed by the item text. A failed item gets "Not
      ' Removed:", the item text and, in parentheses, its collected exception text.
      Return If(Not result.Deleted, "Not Removed:".PadRight(1) & result.ToString & " (" & result.DeleteExceptionsText & ")", "Removed:".PadRight(1) & result.ToString)
    End Function

    Public Function RemoveFolderParentsIfEmpty(path As String, Optional ByRef errors As List(Of AlteRix.PathDeleteException) = Nothing) As Boolean
      If _cleanupCancelled Then
        Return False
      End If
      Try
        ' Worked example: "C:\A\B\C\" loses its trailing backslash and then its last segment, so
        ' the first folder checked is "C:\A\B".
        Dim pathToCheck = path
        If pathToCheck.EndsWith("\") Then pathToCheck = pathToCheck.Substring(0, pathToCheck.Length - 1)
        pathToCheck = pathToCheck.Substring(0, pathToCheck.LastIndexOf("\", StringComparison.Ordinal))
        Dim files = AlteRix.SmartyFiles.GetFiles(pathToCheck, "*.*", SearchOption.TopDirectoryOnly)
        Dim noFiles = files.Count = 0
        Dim noFolders = Directory.GetDirectories(pathToCheck).Length = 0
        files.Clear()
        ' Climbs one level per pass and removes each folder with no files and no subfolders. It
        ' stops at the first non-empty or excluded folder, or when the cleanup is cancelled.
        While noFiles AndAlso noFolders AndAlso Not ExclusionRules.ExceptionChecker.FileItemIsException(pathToCheck, True, False) AndAlso Not _cleanupCancelled
          RemoveFolder(pathToCheck, errors)
          pathToCheck = pathToCheck.Substring(0, pathToCheck.LastIndexOf("\", StringComparison.Ordinal))
          Dim files1 = AlteRix.SmartyFiles.GetFiles(pathToCheck, "*.*", SearchOption.TopDirectoryOnly)
          noFiles = files1.Count = 0
          noFolders = Directory.GetDirectories(pathToCheck).Length = 0
          files1.Clear()
        End While
      Catch e As Exception
        ErrorLog.Handle(e, Nothing, True, Nothing)
      End Try
      ' The result only reports whether the original path is gone; a failure to remove a parent
      ' does not affect it.
      Return Not AlteRix.SmartyFiles.PathExists(path)
    End Function

    Public Function RemoveFolder(ByRef pathToRemove As String, Optional ByRef ioExceptions As List(Of AlteRix.PathDeleteException) = Nothing) As Boolean
      ' A list is created when the caller passed none, so failures can always be recorded.
      If ioExceptions Is Nothing Then
        ioExceptions = New List(Of AlteRix.PathDeleteException)
      End If
      If Me._cleanupCancelled Then Return False 'Clean up is cancelled
      ' Excluded paths are never touched; they are recorded with an "Excluded" IOException and the
      ' method returns False.
      If Not ExclusionRules.ExceptionChecker.FileItemIsException(pathToRemove, True, False) Then
        Try
          Try
            ' A first whole-folder delete, either to the recycle bin or directly depending on the
            ' setting. Its errors are swallowed, because the per-file pass below handles what is
            ' left.
            If Not AlteRix.SmartyFiles.DeleteToRecycleBin Then
              AlteRix.SmartyFiles.DirectoryDelete(pathToRemove)
            Else
              AlteRix.FileOperationApiWrapper.MoveToRecycleBin(pathToRemove)
            End If
          Catch e As Exception
          End Try

          If Not AlteRix.SmartyFiles.PathExists(pathToRemove) Then
            Return True
          End If

          Dim foundFiles = New List(Of String)()

          ' Gathers the files that remain under the folder so they can be removed one at a time.
          AlteRix.SmartyFiles.GetFilesOrDirectories(AlteRix.SmartyFiles.SearchType.Files, pathToRemove, Nothing, True, foundFiles, Nothing, 1, 0)
          Dim success = True
          Dim i = 0
          For Each file As String In foundFiles
            ' The check comes before each file, so up to six failed files are recorded before the
            ' method gives up and returns False.
            If Me._cleanupCancelled OrElse i > 5 Then
              Return False
            End If

            Dim directory = Path.GetDirectoryName(file)
            ' AndAlso binds tighter than OrElse, so the delete method matching the recycle-bin
            ' setting is used. When a file's own subfolder can be removed whole, the file itself
            ' is skipped.
            If Not String.IsNullOrEmpty(directory) AndAlso directory <> pathToRemove AndAlso
               (AlteRix.SmartyFiles.DeleteToRecycleBin AndAlso AlteRix.FileOperationApiWrapper.MoveToRecycleBin(directory) _
                OrElse (Not AlteRix.SmartyFiles.DeleteToRecycleBin AndAlso AlteRix.SmartyFiles.DirectoryDelete(directory))) Then
              Continue For
            End If

            Dim [error] As [Exception] = Nothing
            If Not AlteRix.SmartyFiles.RemoveFile(file, [error]) Then
              ' A file that cannot be removed normally gets one more attempt through the
              ' locking-process helper before it counts as a failure.
              If Not AlteRix.SmartyFiles.TryFindLockingProcessAndRemoveFile(file) Then
                ioExceptions.Add(New AlteRix.PathDeleteException(file, [error]))
                success = False
                i += 1
                Continue For
              End If
            End If
          Next

          ' The top folder is deleted again only when every remaining file was removed.
          If success Then
            If Not AlteRix.SmartyFiles.DeleteToRecycleBin Then
              AlteRix.SmartyFiles.DirectoryDelete(pathToRemove)
            Else
              AlteRix.FileOperationApiWrapper.MoveToRecycleBin(pathToRemove)
            End If
          End If
        Catch e As Exception
          ioExceptions.Add(New AlteRix.PathDeleteException(pathToRemove, e))
        End Try
      Else
        ioExceptions.Add(New AlteRix.PathDeleteException(pathToRemove, New IOException("Excluded")))
        Return False
      End If

      Return Not AlteRix.SmartyFiles.PathExists(pathToRemove) ' Only return true when path doesn't exist
    End Function

    Private _disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Clears both result sets once; later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
      If Not _disposedValue Then
        If disposing Then
          _analyzeResults.Clear()
          _cleanupResults.Clear()
        End If
      End If
      _disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Lazy iterator: it yields the main module path and then each module path of every process
    ''' with the given name, and each Process object is disposed after its modules have been read.
    ''' </summary>
    Private Iterator Function GetModulesLocations(processName As String) As IEnumerable(Of String)
      Try
        Dim processes = Process.GetProcessesByName(processName)
        For Each currentProcess As Process In processes
          Try
            Try
              If currentProcess.HasExited = False Then
                Try
                  ' Reading modules can throw Win32Exception, for example when access to the
                  ' process is denied; such entries are skipped silently, so the list may be
                  ' incomplete.
                  If currentProcess.MainModule IsNot Nothing Then
                    Yield currentProcess.MainModule.FileName
                  End If
                Catch generatedExceptionName As Win32Exception
                End Try
                Try
                  For Each module1 As ProcessModule In currentProcess.Modules
                    Try
                      If module1 IsNot Nothing Then
                        Yield module1.FileName
                      End If
                    Catch moduleException As Win32Exception
                    End Try
                  Next module1
                Catch modulesException As Win32Exception
                End Try
              End If
            Catch ex As Exception
              ErrorLog.Handle(ex, New Dictionary(Of String, Object) From {
                {"ProcessName", processName},
                {"ProcessId", If(currentProcess IsNot Nothing, currentProcess.Id, -1)}
              }, False, Nothing)
            End Try
          Finally
            Try
              ' Disposal errors are ignored, so one process cannot stop the enumeration of the
              ' others.
              currentProcess?.Dispose()
            Catch
            End Try
          End Try
        Next currentProcess
      Catch ex As Exception
        ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Function
  End Class

End Namespace
