' Runs the main form's scan of installed applications on a BackgroundWorker. RunAnalysis is called
' with a fullScan flag: it does first-run setup, loads installed apps, then has ScanApps process
' registry entries in parallel. It stores the broken entries it finds in the app repository and
' puts a ScanResult on the DoWork args. Non-full scans also refresh stored classic apps, report
' new apps when enabled, and try RepairBrokenApps. The shared field _cancelScan is read inside the
' parallel loop and after it, and _initialized gates first-run setup.
Imports System.Threading
Imports System.Threading.Tasks
Imports System.ComponentModel
Imports System.Collections.Concurrent
Imports Polenter.SharpSerializer
Imports Polenter.SharpSerializer.SharpSerializer
Imports Scanning
Imports Scanning.RegistryScanner
Imports AlteRix

Namespace Views
Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Set by OwnApp.Find during first-run setup.
    ''' </summary>
    Private _currentApp As SmartyApp
    Private _initialized As Boolean
    ''' <summary>
    ''' Read from the parallel worker threads; when set, the loop stops and RunAnalysis returns
    ''' without a result.
    ''' </summary>
    Private _cancelScan As Boolean
    Private _appsToFind As Integer 'number of apps to find
    Private _reportNewApps As Boolean

    Private Sub RunAnalysis(sender As Object, e As DoWorkEventArgs, fullScan As Boolean)

        Try
            Dim analysis As BackgroundWorker = CType(sender, BackgroundWorker)

            ' Worker threads don't inherit the app's UI culture, so it is set here for anything
            ' loaded during the scan.
            Thread.CurrentThread.CurrentUICulture = AppEnvironment.GetUICulture()

            If Not _initialized Then

                ' Setup failures are handled and the scan still continues.
                Try
                    StartupTasks.Run()
                    Storage.SettingsStore.Load()
                    _currentApp = OwnApp.Find()
                Catch ex As Exception
                    ErrorHandling.ExceptionHandler.Handle(ex)
                End Try

            End If

            ' A full scan empties the repository so every app is found again; a non-full scan
            ' before setup has completed returns without a result.
            If fullScan Then
                Storage.AppRepository.Clear()
            Else
                If Not _initialized Then Exit Sub
            End If

            Dim appList As List(Of SmartyApp) = LoadInstalledApps(fullScan)

            Dim brokenApps = ScanApps(fullScan, analysis)

            ' Exiting here leaves the repository unchanged and e.Result unset.
            If _cancelScan Then Exit Sub

            Dim updatedApps As New List(Of SmartyApp)

            If AppEnvironment.SupportsModernApps() Then
                Dim uwpUpdatedApps As List(Of SmartyApp) = FindModernAppUpdates(fullScan, appList.Where(Function(ev) ev.IsModernApp).ToList)
                uwpUpdatedApps.ForEach(Sub(i) updatedApps.Add(i))
                updatedApps.AddRange(uwpUpdatedApps.Where(Function(ev) ev.IsUpdated))
            End If

            For Each brokenApp In brokenApps
                Storage.AppRepository.Add(brokenApp)
            Next

            analysis.ReportProgress(CircularProgress.Maximum, Imaging.ImageLoader.GetImage("green_confirm", Imaging.ImageSize.Size32))
            ' The control belongs to the UI thread, so the change is marshalled with Invoke.
            Me.Invoke(New Action(Sub() CircularProgress.IsRunning = False))

            e.Result = New Models.ScanResult(brokenApps.ToList, appList)

            ' Only classic apps that are neither system components nor updates are re-read from
            ' the registry and rechecked for breakage.
            If fullScan = False Then
                Dim outdated = Storage.AppRepository.GetApps().Where(Function(ev) ev.IsModernApp = False AndAlso ev.IsSystemComponent = False AndAlso ev.IsWindowsUpdate = False).ToList
                For Each index In outdated
                    RegistryScanner.RefreshApp(index)
                    index.CheckIfBroken()
                Next
            End If

            If fullScan = False AndAlso _reportNewApps Then

                If appList.Any Then
                    ' Only apps that pass IsNewApp are reported.
                    ReportNewApps(appList.Where(AddressOf IsNewApp).ToList)
                End If

            End If

            If fullScan = False Then RepairBrokenApps()

        Catch ex As Exception
            ErrorHandling.ExceptionHandler.Handle(ex)
        End Try

    End Sub

    Private Function ScanApps(fullScan As Boolean, worker As BackgroundWorker) As HashSet(Of SmartyApp)

        Dim _foundApps As New HashSet(Of SmartyApp)

        Try

            Dim _existingApps As List(Of String)

            ' A full scan passes no known keys; otherwise the keys of stored apps are passed.
            If fullScan Then
                _existingApps = New List(Of String)
            Else
                _existingApps = Storage.AppRepository.GetApps.Select(Function(ev) ev.Key).ToList
            End If

            Dim z = EnumerateEntries(Not fullScan, _existingApps).ToList

            Reset()

            ' The counter starts at 1 and rises once per entry, so both end equal; with 3 entries
            ' both reach 4.
            _appsToFind = z.Count + 1

            Dim counter As Integer = 1

            worker.ReportProgress(counter, Nothing)

            ' At most four entries are processed at the same time.
            Dim _parallelOptions As New ParallelOptions With {.MaxDegreeOfParallelism = 4}
            Parallel.ForEach(z, _parallelOptions, Sub(ev, pls)

                                                      If _cancelScan Then

                                                          pls.Stop()

                                                      Else

                                                          Interlocked.Increment(counter)

                                                          ' HashSet is not thread-safe, so additions are
                                                          ' serialized.
                                                          SyncLock _foundApps

                                                              ' Only non-full scans route broken entries through
                                                              ' AddBrokenEntry; full scans use AddEntry for all.
                                                              If ev.IsBroken AndAlso Not fullScan Then
                                                                  AddBrokenEntry(ev.Key, ev, _foundApps)
                                                              Else
                                                                  AddEntry(ev, _foundApps)
                                                              End If

                                                          End SyncLock

                                                          worker.ReportProgress(counter, Nothing)

                                                      End If

                                                  End Sub)

        Catch ex As Exception
            ErrorHandling.ExceptionHandler.Handle(ex)
        End Try

        ' After a handled exception, whatever was collected so far is still returned.
        Return _foundApps

    End Function

#Disable Warning IDE0060 ' Remove unused parameter
    ''' <summary>
    ''' For each broken classic app, re-reads its uninstall key; if it now reads as not broken,
    ''' copies location, size and icons back and rechecks it.
    ''' </summary>
    Private Shared Sub RepairBrokenApps()
        Try
            For Each bApp In Storage.AppRepository.GetApps.Where(Function(app) Not app.IsModernApp AndAlso app.IsBroken)

                Dim found = ReadApp(bApp.Hkey, bApp.UninstallSubKey, bApp.Key, False, False)

                If found IsNot Nothing AndAlso Not found.IsBroken Then
                    bApp.InstallLocation = found.InstallLocation
                    bApp.Size = found.Size
                    bApp.Icon16 = found.Icon16
                    bApp.Icon32 = found.Icon32
                    bApp.CheckIfBroken()
                End If

            Next
        Catch ex As Exception
            ErrorHandling.ExceptionHandler.Handle(ex)
        End Try

    End Sub
#Enable Warning IDE0060 ' Remove unused parameter

End Class
End Namespace
