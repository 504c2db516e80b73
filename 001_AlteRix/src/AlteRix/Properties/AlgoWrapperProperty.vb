' Removes the items an analysis marked for deletion in three stages run by Cleanup: services
' first, then files and folders, then registry keys and values. Each stage walks its result list
' and skips unchecked entries. It records each outcome in the result's Deleted flag and in
' _cleanedItems, and raises RemovingItem per item and CleanupProgress at the stage's start and
' end. _cancelPending, set by StopCleanUp, is read between items and inside the folder helpers, so
' a cancel takes effect at the next item or file check. Afterwards SaveCleanupLog writes a
' per-application log from _cleanedItems, and CleanupCompleted reports whether a cancel happened.
Imports System.IO
Imports System.Threading
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Strategies

Namespace AlteRix.Properties
Friend Class AlgoWrapperProperty
    Implements IDisposable

    ''' <summary>
    ''' Raised once per processed item after its Deleted flag is set; processedPercent equals
    ''' CurrentObjectProgress at that moment.
    ''' </summary>
    Public Event RemovingItem(result As AnalyzeResult, processedPercent As Integer)
    ''' <summary>
    ''' Raised with Running when a stage starts and with Cancelled or Completed when it ends; the
    ''' first argument names the stage.
    ''' </summary>
    Public Event CleanupProgress(type As Serialization.MsgButton, state As SelectionStyles)
    Public Event CleanupCompleted(cancelled As Boolean)

    ''' <summary>
    ''' Receives only the paths of files whose deletion failed in CleanFiles; it is never cleared
    ''' here, so repeated runs accumulate entries.
    ''' </summary>
    Public Property LastSavedCleanedItemsLog As List(Of String)
    ''' <summary>
    ''' The analysis results given to the constructor; every stage reads its list from here and
    ''' writes Deleted back onto these same result objects, which HasRemainingItems later inspects.
    ''' </summary>
    Private ReadOnly _appkistToClean As SmartyResults
    ''' <summary>
    ''' Never reset once set, so after StopCleanUp any later call to Cleanup or to a single stage
    ''' reports Cancelled without removing anything.
    ''' </summary>
    Private _cancelPending As Boolean = False
    Private _cleanItemsFound As Boolean
    ''' <summary>
    ''' Gathers every checked result a stage processed, deleted or not; SaveCleanupLog writes its
    ''' log from this, not from _appkistToClean.
    ''' </summary>
    Private ReadOnly _cleanedItems As SmartyResults
    Private ReadOnly _appName As String = String.Empty
    ''' <summary>
    ''' Stays empty unless SaveCleanupLog finds the log file on disk after writing it.
    ''' </summary>
    Private _cleanupLogLocation As String = String.Empty
    ''' <summary>
    ''' Set when a running service cannot be stopped or a checked file could not be removed; never
    ''' cleared.
    ''' </summary>
    Private _reboot As Boolean = False
    ''' <summary>
    ''' Description and percent of the item in progress; each stage's Finally resets them to empty
    ''' and 0 so readers see idle values between stages.
    ''' </summary>
    Private _currentObjectDescription As String = String.Empty
    Private _currentObjectProgress As Integer
    Private _cleanupInProgress As Boolean = False
    Private _disposed As Boolean

    Public ReadOnly Property RebootRequired As Boolean
        Get
            Return _reboot
        End Get
    End Property

    Public ReadOnly Property CleanupLogLocation As String
        Get
            Return _cleanupLogLocation
        End Get
    End Property

    Public ReadOnly Property CurrentObjectDescription As String
        Get
            Return _currentObjectDescription
        End Get
    End Property

    Public ReadOnly Property CurrentObjectProgress As Integer
        Get
            Return _currentObjectProgress
        End Get
    End Property

    ''' <summary>
    ''' The application name is captured now for the log file title; _cleanedItems starts empty but
    ''' tied to the same application.
    ''' </summary>
    Sub New(analyzeResults As SmartyResults)
        LastSavedCleanedItemsLog = New List(Of String)

        _appName = analyzeResults.Application.Name
        _appkistToClean = analyzeResults
        _cleanedItems = New SmartyResults(analyzeResults.Application)
    End Sub

    ''' <summary>
    ''' Services are handled before files, so a service is stopped before the file stage touches its
    ''' folder; registry entries come last. Whatever happens, the Finally clears CleanupInProgress,
    ''' writes the log and raises CleanupCompleted.
    ''' </summary>
    Public Sub Cleanup()
        Try
            CleanupInProgress = True
            CleanServices()
            CleanFiles()
            CleanRegistry()
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            CleanupInProgress = False
            SaveCleanupLog()
            ' Passes True if StopCleanUp was called at any point, even after the last stage had
            ' finished.
            RaiseEvent CleanupCompleted(_cancelPending)
        End Try
    End Sub

    Public Property CleanupInProgress As Boolean
        Get
            Return _cleanupInProgress
        End Get
        Private Set(value As Boolean)
            _cleanupInProgress = value
        End Set
    End Property

    ''' <summary>
    ''' Only raises a flag: the running loop sees it at its next item through TakeWhile, and
    ''' RemoveFolder checks it per file. CleanupInProgress turns False at once, before the running
    ''' stage has actually stopped.
    ''' </summary>
    Public Sub StopCleanUp()
        _cancelPending = True
        CleanupInProgress = False
    End Sub

    Public Property CleanItemsFound As Boolean
        Get
            Return _cleanItemsFound
        End Get
        Set(value As Boolean)
            _cleanItemsFound = value
        End Set
    End Property

    ''' <summary>
    ''' True while any checked result in any of the three lists is not marked Deleted, for example
    ''' after a cancelled run or a failed delete.
    ''' </summary>
    Public ReadOnly Property HasRemainingItems As Boolean
        Get
            Return _appkistToClean.RegistryResults.Any(Function(res) res.CheckedToDelete AndAlso Not res.Deleted) OrElse
                _appkistToClean.FileResults.Any(Function(res) res.CheckedToDelete AndAlso Not res.Deleted) OrElse
                _appkistToClean.ServiceResults.Any(Function(res) res.CheckedToDelete AndAlso Not res.Deleted)
        End Get
    End Property

    Public Sub CleanRegistry()
        Try
            ' Because this early Return sits inside the Try, the Finally below raises Cancelled a
            ' second time.
            If _cancelPending Then
                RaiseEvent CleanupProgress(Serialization.MsgButton.Registry, SelectionStyles.Cancelled)
                Return
            End If
            RaiseEvent CleanupProgress(Serialization.MsgButton.Registry, SelectionStyles.Running)
            ' A missing list also passes through the Finally, which then reports the stage as
            ' Completed.
            If _appkistToClean.RegistryResults Is Nothing Then Return
            Dim processed As Integer = 0
            ' TakeWhile is evaluated lazily before each element, so a cancel set during the loop
            ' ends it at the next one; being placed before Where, it tests unchecked elements too.
            For Each reg As RegistryResult In _appkistToClean.RegistryResults.TakeWhile(Function(r) Not _cancelPending).Where(Function(r) r.CheckedToDelete)
                _currentObjectDescription = reg.ToString()
                processed += 1
                ' The divisor counts all registry results, checked or not, so with 3 checked out
                ' of 4 the last item reports CInt(3 / 4 * 100) = 75, not 100.
                Dim total As Integer = _appkistToClean.RegistryResults.Count
                If total > 0 Then
                    _currentObjectProgress = CInt(processed / total * 100)
                End If

                ' A key or value already gone counts as deleted; otherwise Deleted takes the
                ' result of the delete call. Whole keys go with their subkeys, single values by
                ' name.
                If reg.DeleteEntireFolder Then
                    reg.Deleted = Not BridgeWrapperProperty.KeyExists(reg.Hkey, reg.SubKey) OrElse BridgeWrapperProperty.DeleteKeyWithSubKeys(reg.Hkey, reg.SubKey)
                Else
                    reg.Deleted = Not BridgeWrapperProperty.RegValueExists(reg.Hkey, reg.SubKey, reg.ValueName) OrElse BridgeWrapperProperty.DeleteValue(reg.Hkey, reg.SubKey, reg.ValueName)
                End If
                _cleanedItems.Add(reg)
                RaiseEvent RemovingItem(reg, _currentObjectProgress)
            Next

        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            If _cancelPending Then
                RaiseEvent CleanupProgress(Serialization.MsgButton.Registry, SelectionStyles.Cancelled)
            Else
                RaiseEvent CleanupProgress(Serialization.MsgButton.Registry, SelectionStyles.Completed)
            End If

            _currentObjectDescription = String.Empty
            _currentObjectProgress = 0
        End Try
    End Sub

    ''' <summary>
    ''' With startAsIs False and MethodSerializer.ManageRecord returning True, Explorer is started
    ''' through RepositoryCollectionDescriptor.CreateSaferProcess with NormalUser or Constrained as
    ''' MethodSerializer.RestartRecord decides. If that returns False, the method calls itself with
    ''' True, which takes the plain shell start, so it recurses at most once.
    ''' </summary>
    Public Shared Sub StartExplorer(Optional startAsIs As Boolean = False)
        Try
            Dim explorerPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Windows), "explorer.exe")
            If Not MethodSerializer.ManageRecord() OrElse startAsIs Then
                With New Process()
                    .StartInfo.FileName = explorerPath
                    .StartInfo.UseShellExecute = True
                    .Start()
                End With
            ElseIf Not RepositoryCollectionDescriptor.CreateSaferProcess(explorerPath, If(MethodSerializer.RestartRecord(), TextBoxFormFieldValues.NormalUser, TextBoxFormFieldValues.Constrained)) Then
                StartExplorer(True)
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Sub KillExplorerProcess()
        Try
            ' Forcibly ends every explorer.exe instance from a hidden window and waits at most
            ' five seconds; any failure is ignored.
            Dim psi As New ProcessStartInfo("taskkill.exe", " /f /im explorer.exe") With {.WindowStyle = ProcessWindowStyle.Hidden}
            Using killer As New Process With {.StartInfo = psi}
                killer.Start()
                killer.WaitForExit(5000)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Sub CleanFiles()
        ' explorerFilesFound is per folder and reset once Explorer is killed; restartExplorer
        ' stays set so Explorer is restarted exactly once, in the Finally, after all files.
        Dim explorerFilesFound = False
        Dim restartExplorer = False
        Try
            If _cancelPending Then
                RaiseEvent CleanupProgress(Serialization.MsgButton.Files, SelectionStyles.Cancelled)
                Return
            End If
            RaiseEvent CleanupProgress(Serialization.MsgButton.Files, SelectionStyles.Running)
            If _appkistToClean.FileResults Is Nothing Then Return
            Dim processed As Integer = 0
            ' Module paths Explorer has loaded, taken once before the loop; Contains below is an
            ' exact, case-sensitive string match against them.
            Dim explorerProcessModules = GetModulesLocations("explorer").ToList()
            For Each file As FileResult In _appkistToClean.FileResults.TakeWhile(Function(f) Not _cancelPending).Where(Function(f) f.CheckedToDelete)
                _currentObjectDescription = file.PathToFile
                processed += 1
                ' Same progress rule as CleanRegistry: the divisor counts unchecked files too.
                _currentObjectProgress = CInt(processed / _appkistToClean.FileResults.Count * 100)
                Dim fileDeleteErrors As New List(Of PathDeleteException)
                ' A path that no longer exists is marked Deleted without any removal attempt.
                If ListenerSingletonConsumer.PathExists(_currentObjectDescription) Then
                    If file.DeleteEntireFolder Then
                        ' Every .exe and .dll under the folder has its processes closed by file
                        ' name before removal, since loaded binaries could keep RemoveFolder from
                        ' succeeding.
                        Dim binaries = ListenerSingletonConsumer.GetFiles(file.PathToFile, {"*.exe", "*.dll"}, SearchOption.AllDirectories, 0)
                        For Each f In binaries
                            CloseRunningProcess(f)
                            If explorerProcessModules.Contains(f) Then explorerFilesFound = True
                        Next
                        binaries.Clear()
                        If explorerFilesFound Then
                            ' Explorer holds a module from this folder, so it is ended first;
                            ' DoEvents and the one-second sleep give it time to exit before
                            ' RemoveFolder runs.
                            KillExplorerProcess()
                            Application.DoEvents()
                            Thread.Sleep(1000)
                            explorerFilesFound = False
                            restartExplorer = True
                        End If
                        file.Deleted = RemoveFolder(file.PathToFile, fileDeleteErrors)
                    Else
                        ' Only a single .exe target gets its processes closed; other single files
                        ' are removed as they are.
                        If file.PathToFile.EndsWith(".exe") Then CloseRunningProcess(file.PathToFile)
                        Dim ioex As Exception = Nothing
                        file.Deleted = ListenerSingletonConsumer.RemoveFile(file.PathToFile, ioex)
                        If Not file.Deleted Then
                            fileDeleteErrors.Add(New PathDeleteException(file.PathToFile, ioex))
                        End If
                    End If
                    ' A failed delete attaches its errors to the result, logs the path and flags a
                    ' reboot; a successful one walks upward removing parent folders left empty.
                    If Not file.Deleted Then
                        If fileDeleteErrors IsNot Nothing AndAlso fileDeleteErrors.Count > 0 Then
                            fileDeleteErrors.ForEach(Sub(e) file.AddDeleteException(e))
                        End If
                        LastSavedCleanedItemsLog.Add(file.PathToFile)
                        _cleanItemsFound = True
                        _reboot = True
                    Else
                        RemoveFolderParentsIfEmpty(file.PathToFile, fileDeleteErrors)
                    End If
                Else
                    file.Deleted = True
                End If

                _cleanedItems.Add(file)
                RaiseEvent RemovingItem(file, _currentObjectProgress)
            Next
            explorerProcessModules.Clear()
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            If restartExplorer Then StartExplorer(False)
            If _cancelPending Then
                RaiseEvent CleanupProgress(Serialization.MsgButton.Files, SelectionStyles.Cancelled)
            Else
                RaiseEvent CleanupProgress(Serialization.MsgButton.Files, SelectionStyles.Completed)
            End If

            _currentObjectDescription = String.Empty
            _currentObjectProgress = 0
        End Try
    End Sub

    ''' <summary>
    ''' Matches processes by file name without extension, so C:\x\tool.exe closes every running
    ''' "tool" process; processes named AlteRix are left alive. The half-second pause runs once,
    ''' after any kill.
    ''' </summary>
    Private Shared Sub CloseRunningProcess(name As String)
        Try
            If name = "" Then Return
            name = Path.GetFileNameWithoutExtension(name)
            Dim prs = Process.GetProcessesByName(name)
            Dim restart As Boolean = False
            For Each pp As Process In prs
                If Not pp.ProcessName.Equals("AlteRix", StringComparison.OrdinalIgnoreCase) Then
                    pp.Kill()
                    restart = True
                End If
            Next
            If restart Then Thread.Sleep(500)
            If prs IsNot Nothing Then prs = Nothing
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, New Dictionary(Of String, Object) From {
                {"ProcessName", name}
            }, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lazy sequence of module paths for every process with that name; an exception, such as denied
    ''' access to a process's modules, is handled and ends the sequence, so the result can be
    ''' partial.
    ''' </summary>
    Private Iterator Function GetModulesLocations(processName As String) As IEnumerable(Of String)
        Try
            For Each psp As Process In Process.GetProcessesByName(processName)
                For Each md As ProcessModule In psp.Modules
                    Yield md.FileName
                Next
            Next
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' The cancel check sits outside the Try here, so an early cancel raises Cancelled only once.
    ''' </summary>
    Public Sub CleanServices()
        If _cancelPending Then
            RaiseEvent CleanupProgress(Serialization.MsgButton.Services, SelectionStyles.Cancelled)
            Return
        End If

        Try
            RaiseEvent CleanupProgress(Serialization.MsgButton.Services, SelectionStyles.Running)
            If _appkistToClean.ServiceResults Is Nothing Then Return
            Dim processed As Integer = 0
            For Each reg As ServiceResult In _appkistToClean.ServiceResults.TakeWhile(Function(r) Not _cancelPending).Where(Function(r) r.CheckedToDelete)
                _currentObjectDescription = reg.DisplayName
                processed += 1
                _currentObjectProgress = CInt(processed / _appkistToClean.ServiceResults.Count * 100)
                ' The service name is the last segment of RegKey, e.g.
                ' "SYSTEM\CurrentControlSet\Services\Foo" yields "Foo"; a key with no backslash
                ' yields the whole string because LastIndexOf returns -1.
                Dim servicename = reg.RegKey.Substring(reg.RegKey.LastIndexOf("\", StringComparison.Ordinal) + 1)

                Try
                    ' A running service gets 15 seconds to reach Stopped; WaitForStatus throws on
                    ' timeout, and the catch below records that on the result. A service that
                    ' cannot be stopped only flags a reboot.
                    Using sc = New ServiceProcess.ServiceController(servicename, ".")
                    If sc.Status = ServiceProcess.ServiceControllerStatus.Running Then
                        If sc.CanStop Then
                            sc.[Stop]()
                            sc.WaitForStatus(ServiceProcess.ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 0, 15))
                        Else
                            _reboot = True
                        End If
                    End If
                    sc.Close()
                    End Using
                Catch e As Exception
                    reg.AddDeleteException(New PathDeleteException("Service|" & servicename, e))
                End Try

                Try
                    Dim cmd = $"delete ""{servicename}"""
                    ' Names containing a double quote are not passed to sc.exe, since they would
                    ' break the quoted argument; the image file is still removed.
                    If Not servicename.Contains("""") Then
                        Using scExe As New Process()
                        With scExe.StartInfo
                            .WindowStyle = ProcessWindowStyle.Hidden
                            .CreateNoWindow = True
                            .UseShellExecute = True
                            .Arguments = cmd
                            .FileName = "sc.exe"
                        End With
                        scExe.Start()
                        ' Waits up to 10 seconds; sc.exe's exit code is not read, and the outcome
                        ' is judged from the registry below.
                        scExe.WaitForExit(10000)
                        End Using
                    End If
                    If ListenerSingletonConsumer.PathExists(reg.ImagePath) Then
                        Dim ioex As Exception = Nothing
                        If Not ListenerSingletonConsumer.RemoveFile(reg.ImagePath, ioex) AndAlso ioex IsNot Nothing Then
                            reg.AddDeleteException(New PathDeleteException("Service|" & servicename, ioex))
                        End If
                    End If
                Catch ex As Exception
                    reg.AddDeleteException(New PathDeleteException("Service|" & servicename, ex))
                End Try
                ' Success is judged solely by whether the service's key under HKEY_LOCAL_MACHINE
                ' is gone, whatever errors were recorded above.
                reg.Deleted = Not BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, reg.RegKey)
                _cleanedItems.Add(reg)
                RaiseEvent RemovingItem(reg, _currentObjectProgress)
            Next
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            If _cancelPending Then
                RaiseEvent CleanupProgress(Serialization.MsgButton.Services, SelectionStyles.Cancelled)
            Else
                RaiseEvent CleanupProgress(Serialization.MsgButton.Services, SelectionStyles.Completed)
            End If
            _currentObjectDescription = String.Empty
            _currentObjectProgress = 0
        End Try
    End Sub


    ''' <summary>
    ''' The log goes in the folder from ServiceCollectionDescriptor.PopSingleton, named after the
    ''' application with invalid file name characters removed, and overwrites any earlier log of
    ''' that name. Sections are written Files, Services, Registry, one line per checked result.
    ''' </summary>
    Private Sub SaveCleanupLog()
        Try
            Dim basePath = ServiceCollectionDescriptor.PopSingleton()
            If Not Directory.Exists(basePath) Then Directory.CreateDirectory(basePath)
            Dim title = _appName
            If Not MappingItemStrategy.IsValidFileName(title, False) Then
                title = MappingItemStrategy.RemoveInvalidChars(title, False)
            End If
            Dim logFile = basePath & "\" & title & ".log"
            Using sw = New StreamWriter(logFile)
                sw.WriteLine("[Files]")
                _cleanedItems.FileResults.Where(Function(res) res.CheckedToDelete).ToList().ForEach(Sub(res) sw.WriteLine(GetLogEntry(res)))
                sw.WriteLine("[Services]")
                _cleanedItems.ServiceResults.Where(Function(res) res.CheckedToDelete).ToList().ForEach(Sub(res) sw.WriteLine(GetLogEntry(res)))
                sw.WriteLine("[Registry]")
                _cleanedItems.RegistryResults.Where(Function(res) res.CheckedToDelete).ToList().ForEach(Sub(res) sw.WriteLine(GetLogEntry(res)))
            End Using
            If ListenerSingletonConsumer.PathExists(logFile) Then _cleanupLogLocation = logFile
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Yields "Removed:" followed by the result text, or "Not Removed:" followed by the text and
    ''' its collected delete errors in parentheses.
    ''' </summary>
    Private Shared Function GetLogEntry(result As AnalyzeResult) As String
        If Not result.Deleted Then
            GetLogEntry = "Not Removed:".PadRight(1) + result.ToString() + " (" + result.DeleteExceptionsText + ")"
        Else
            GetLogEntry = "Removed:".PadRight(1) + result.ToString()
        End If
    End Function
    ''' <summary>
    ''' Starts at the folder containing path and removes it while it holds no files and no
    ''' subfolders, then moves up a level, e.g. C:\A\B\f.txt checks C:\A\B, then C:\A. The walk
    ''' stops at a non-empty or excluded folder or on cancel; an exception, such as Substring(0, -1)
    ''' once no backslash remains, is handled and ends it. The return value only says whether path
    ''' itself is gone.
    ''' </summary>
    Public Function RemoveFolderParentsIfEmpty(path As String, Optional ByRef errors As List(Of PathDeleteException) = Nothing) As Boolean
        If _cancelPending Then Return False
        Try
            Dim dirPath = path
            If dirPath.EndsWith("\") Then dirPath = dirPath.Substring(0, dirPath.Length - 1)
            dirPath = dirPath.Substring(0, dirPath.LastIndexOf("\", StringComparison.Ordinal))
            Dim filelist = ListenerSingletonConsumer.GetFiles(dirPath, "*.*", SearchOption.TopDirectoryOnly)
            ' Both flags are True when the folder is empty: of files and of subfolders
            ' respectively.
            Dim dirHasFiles As Boolean = (filelist.Count = 0)
            Dim dirHasDirs As Boolean = (Directory.GetDirectories(dirPath).Length = 0)
            filelist.Clear()

            While dirHasFiles AndAlso dirHasDirs AndAlso Not GetterCollection.FileItemIsException(dirPath, True, False) AndAlso Not _cancelPending
                ' If this removal fails, the folder still exists and the parent's re-check sees it
                ' as a subfolder, which ends the loop.
                RemoveFolder(dirPath, errors)
                dirPath = dirPath.Substring(0, dirPath.LastIndexOf("\", StringComparison.Ordinal))
                filelist = ListenerSingletonConsumer.GetFiles(dirPath, "*.*", SearchOption.TopDirectoryOnly)
                dirHasFiles = (filelist.Count = 0)
                dirHasDirs = (Directory.GetDirectories(dirPath).Length = 0)
                filelist.Clear()
            End While
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return Not ListenerSingletonConsumer.PathExists(path)
    End Function

    ''' <summary>
    ''' Excluded paths are refused and recorded with an "Excluded" IOException. Otherwise removal
    ''' escalates: the whole folder, then file by file, then the emptied folder again, with
    ''' RestartItem choosing recycle bin or outright deletion at each step. The result is read from
    ''' the disk, not from the calls.
    ''' </summary>
    Public Function RemoveFolder(ByRef pathToRemove As String, Optional ByRef ioExceptions As List(Of PathDeleteException) = Nothing) As Boolean
        ' Callers may pass Nothing; a fresh list is made so errors are still collected, and ByRef
        ' hands it back.
        If ioExceptions Is Nothing Then ioExceptions = New List(Of PathDeleteException)
        If _cancelPending Then Return False
        If GetterCollection.FileItemIsException(pathToRemove, True, False) Then
            ioExceptions.Add(New PathDeleteException(pathToRemove, New IOException("Excluded")))
            Return False
        End If
        Try
            Try
                '1. try to delete the folder directly
                If ListenerSingletonConsumer.RestartItem() Then
                    ClientCollection.MoveToRecycleBin(pathToRemove)
                Else
                    ListenerSingletonConsumer.DirectoryDelete(pathToRemove)
                End If
            Catch e As Exception
            End Try
            ' Errors from this first attempt are discarded; a leftover folder falls through to the
            ' per-file pass.
            If Not ListenerSingletonConsumer.PathExists(pathToRemove) Then Return True

            '2. delete everything by listing all the files
            Dim filesAndDirs As New List(Of String)
            ListenerSingletonConsumer.GetFilesOrDirectories(ListenerSingletonConsumer.ColumnEncryptionKeyAlterType.Files, pathToRemove, Nothing, True, filesAndDirs, CancellationToken.None, 1, 0)

            Dim success As Boolean = True
            Dim failureCount As Integer = 0
            For Each longPath As String In filesAndDirs
                ' Returns after the sixth failure without checking the disk; errors gathered so
                ' far stay in ioExceptions.
                If _cancelPending OrElse failureCount > 5 Then Return False ' stop trying after more than 5 failures
                Dim parent = Path.GetDirectoryName(longPath)
                ' AndAlso binds tighter than OrElse, so this reads as (recycle-bin mode and parent
                ' moved) or (delete mode and parent deleted). When a file's parent subfolder is
                ' removed whole, the file itself is skipped; the root folder is never removed
                ' here.
                If Not String.IsNullOrEmpty(parent) AndAlso parent <> pathToRemove AndAlso (ListenerSingletonConsumer.RestartItem() AndAlso ClientCollection.MoveToRecycleBin(parent) OrElse Not ListenerSingletonConsumer.RestartItem() AndAlso ListenerSingletonConsumer.DirectoryDelete(parent)) Then
                Else
                    Dim ex As Exception = Nothing
                    ' A failed delete is retried through TryFindLockingProcessAndRemoveFile before
                    ' it counts as a failure.
                    If Not ListenerSingletonConsumer.RemoveFile(longPath, ex) AndAlso Not ListenerSingletonConsumer.TryFindLockingProcessAndRemoveFile(longPath) Then
                        ioExceptions.Add(New PathDeleteException(longPath, ex))
                        success = False
                        failureCount += 1
                    End If
                End If

            Next

            '3. now try to remove the folder itself
            If success Then
                ' Runs only if every file was handled; its own errors are not recorded, and the
                ' return below reflects the outcome.
                If ListenerSingletonConsumer.RestartItem() Then
                    ClientCollection.MoveToRecycleBin(pathToRemove)
                Else
                    ListenerSingletonConsumer.DirectoryDelete(pathToRemove)
                End If
            End If
        Catch ex As Exception
            ioExceptions.Add(New PathDeleteException(pathToRemove, ex))
        End Try
        Return Not ListenerSingletonConsumer.PathExists(pathToRemove)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Clears both result collections only on explicit disposal; after the first call, further
    ''' calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _disposed Then
            If disposing Then
                _appkistToClean.Clear()
                _cleanedItems.Clear()
            End If
        End If
        _disposed = True
    End Sub
End Class
End Namespace
