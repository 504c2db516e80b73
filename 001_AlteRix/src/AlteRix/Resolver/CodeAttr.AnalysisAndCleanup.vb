' Runs the analysis of an installed app on a background worker, then moves the user through
' confirmation, forced uninstall and cleanup. The worker either loads a saved snapshot or searches
' folders, registry locations, registry leftovers and services. After each stage it hands only the
' new results to the UI through ReportProgress. When the worker completes, the form may open the
' cleanup form automatically. The form's close handlers then decide whether to analyze the next
' queued app or close the window. Child forms are embedded in this window as overlays rather than
' opened as separate windows.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Managers

Namespace AlteRix.Resolver
Partial Class CodeAttr
    Inherits System.Windows.Forms.Form

#Region "Fields"

    ''' <summary>
    ''' The app at index 0 is the one currently being handled by every method here.
    ''' </summary>
    Private ReadOnly m_ListenerAttr As List(Of SmartyApp)
    ''' <summary>
    ''' Apps whose cleanup form closed with OK are added here.
    ''' </summary>
    Private ReadOnly _ConfigAttr As List(Of SmartyApp)
    Private ReadOnly m_TokenizerAttr As Boolean

    Private _ErrorAttr As Boolean
    Private watcherAttr As List(Of ManagerAnnotation)
    Private m_MockAttr As Boolean
    Private exceptionAttr As Boolean
    Private _ReponseAttr As Boolean
    Private policyAttr As Boolean
    Private _MessageAttr As String
    Private consumerAttr As BackgroundWorker
    ''' <summary>
    ''' A new source is created at the start of each analysis run and released in the worker's
    ''' Finally block.
    ''' </summary>
    Private interceptorAttr As CancellationTokenSource

#End Region

#Region "Analysis Worker"

    Private Sub AnalysisWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            interceptorAttr = New CancellationTokenSource
            ListAnnotationClass.ShowProgress(10, 100)
            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
            Dim analyzedApp = m_ListenerAttr(0)
            ' Because And does not short-circuit, both sides are evaluated. The snapshot path is
            ' taken only when FillMethod is false and a snapshot exists. It reports once and
            ' returns, so progress stays at 10, but the Finally block still disposes the token
            ' source.
            If Not FillMethod() And analyzedApp.HasSnapshot Then
                analysisResults = LoadSnapshot(analyzedApp)
                ReportResults(worker, interceptorAttr.Token)
                Exit Sub
            End If

            Dim other = StructManager.GetOtherAppsOnPath(analyzedApp, analyzedApp.InstallLocation)
            ' Deep search turns on only when more than two other apps share the install path; for
            ' example, three other apps enables it and two does not.
            Dim deepEnabled As Boolean = other.Count > 2

            Dim allApps As New List(Of SmartyApp) From {analyzedApp}
            allApps.AddRange(other)

            Dim fileResults As New List(Of FileResult)
            For Each app In allApps
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
                Call StructManager.SearchForFolders(app, deepEnabled, analysisResults, interceptorAttr.Token)
            Next

            ListAnnotationClass.ShowProgress(30, 100)

            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If
            ReportResults(worker, interceptorAttr.Token)

            ListAnnotationClass.ShowProgress(40, 100)

            Dim validLocations As New List(Of String)
            ' Captures the non-empty file paths found so far; the registry leftover and service
            ' searches below use this list.
            validLocations.AddRange(analysisResults.FileResults.Where(Function(f) Not String.IsNullOrEmpty(f.PathToFile)).Select(Function(f) f.PathToFile).ToList())
            For Each app In allApps
                Call StructManager.CheckSimpleRegistryLocations(app, analysisResults)
            Next

            ListAnnotationClass.ShowProgress(60, 100)

            ReportResults(worker, interceptorAttr.Token)

            ConfigFactory.SetControlText(labelActiveTask, _MessageAttr, Nothing)

            analysisResults.Add(New Issuer().GetRegistryLeftovers(allApps, validLocations, interceptorAttr.Token))

            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ReportResults(worker, interceptorAttr.Token)

            ListAnnotationClass.ShowProgress(90, 100)

            Dim serviceResults As List(Of ServiceResult) = StructManager.SearchForService(analyzedApp, validLocations, interceptorAttr.Token).ToList()
            ' Keeps listed locations that still exist on disk and are not already file results.
            ' Each becomes a result that deletes the whole folder when the path is a directory.
            Dim zipped = validLocations.Where(Function(f) CollectionThread.PathExists(f)).Except(analysisResults.FileResults.Select(Function(f) f.PathToFile)).Select(Function(f) New FileResult(f) With {
                                                                                                                    .DeleteEntireFolder = CollectionThread.IsDirectory(f)
                                                                                                                }).ToList()
            For Each res As FileResult In zipped
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
                analysisResults.Add(res.PathToFile, res.DeleteEntireFolder, False, "")
            Next

            analysisResults.Add(serviceResults)

            ' If app is not in file system create a new Registry result with its location
            If Not analysisResults.RegistryResults.Any(Function(r) CollectionThread.PathExists(MethodFactory.GetExpandedLocation(r.AppKey) & r.ValueName)) AndAlso MethodFactory.KeyExists(analyzedApp.Hkey, analyzedApp.UninstallKeyPath) Then
                analysisResults.Add(analyzedApp.Hkey, analyzedApp.UninstallKeyPath, String.Empty, String.Empty, True, False)
            End If

            Try
                ' The result is True only if any file name, lowercased, hashes to this fixed
                ' value. If this throws, the result is left unset, and the completed handler then
                ' treats it as False.
                e.Result = StructManager.initializer.Select(Function(f) CollectionThread.GetFileName(f, False).ToLowerInvariant().GetHashCode()).Any(Function(n) n.Equals(1703095055))
            Catch ex As Exception
            End Try

            ReportResults(worker, interceptorAttr.Token)

            If worker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ListAnnotationClass.ShowProgress(100, 100)
        Catch exception As Exception
            Call AnnotationAnnotationManager.Handle(exception, Nothing, True, Nothing)
        Finally
            Call DisposeCancellationToken()
        End Try
    End Sub

    ''' <summary>
    ''' Sends only results not yet shown, each exactly once, so calling this after every stage never
    ''' repeats rows.
    ''' </summary>
    Private Sub ReportResults(worker As BackgroundWorker, cancellation As CancellationToken)
        Try
            If analysisResults.HasNewResults Then
                Dim reports = New List(Of AnalyzeResult)

                ' This is a lazy query, so it is re-evaluated in the loop below. Shown must
                ' therefore be set only after the sizes are filled in; setting it earlier would
                ' leave the loop empty.
                Dim filesToReport = analysisResults.FileResults.Where(Function(r) r.Shown = False)
                reports.AddRange(filesToReport.OfType(Of AnalyzeResult).ToList())

                reports.AddRange(analysisResults.RegistryResults.Where(Function(r) r.Shown = False).OfType(Of AnalyzeResult).ToList())
                reports.AddRange(analysisResults.ServiceResults.Where(Function(r) r.Shown = False).OfType(Of AnalyzeResult).ToList())

                For Each file As FileResult In filesToReport
                    If cancellation.IsCancellationRequested Then
                        ' Leaving here skips marking the results as shown, so they stay pending
                        ' for a later call.
                        Exit Sub
                    End If
                    Dim fileSize As Long = CollectionThread.GetSizeOf(file.PathToFile)
                    file.Size = fileSize
                Next
                reports.ForEach(Sub(r) r.Shown = True)
                ' The percentage is always 0; the payload carries the results and their node
                ' tuples built from watcherAttr.
                worker.ReportProgress(0, New BaseThreadResolver(reports, ManagerAnnotation.GetNodeTuples(reports, watcherAttr)))
            End If
        Catch ex As Exception
            Call AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub AnalysisWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

        If Not e.Cancelled Then

            ShowEndAnalyze(e.Result IsNot Nothing AndAlso CBool(e.Result))

            ' When FillMethod is true, cleanup starts straight after a completed, uncancelled
            ' analysis, without user action.
            If FillMethod() Then _
                Call StartCleanup()

        End If

    End Sub

    Private Sub StartCleanup()

        Call ShowFormInsideMyParent(New AlteRix.Common.ComposerAttr(m_ListenerAttr(0), m_MockAttr, analysisResults, m_TokenizerAttr, exceptionAttr), AddressOf CleanUpFormClosed)

    End Sub

    ''' <summary>
    ''' Embeds the form as a child control. In full-window mode it hides this window's bars and
    ''' fills panelContainer. Otherwise it overlays a full-width strip centered vertically; for
    ''' example, Height 600 and a form height of 200 put its top at 200.
    ''' </summary>
    Private Sub ShowFormInsideMyParent(form As Form, closeHandler As FormClosedEventHandler, Optional fullWindow As Boolean = True)

        form.BackColor = panelContainer.Style.BackColor1.Color
        form.TopLevel = False
        form.FormBorderStyle = FormBorderStyle.None
        If fullWindow Then
            barAnalyze.Hide()
            panelBottomInfo.Hide()
            itemPanelUninstallOptions.Hide()
            panelTop.Hide()

            form.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Left
            form.Parent = panelContainer
            form.Dock = DockStyle.Fill
        Else
            barAnalyze.Enabled = False
            form.Anchor = AnchorStyles.None
            form.Parent = Me
            form.Location = New Point(0, CInt(Height / 2 - form.Height / 2))
            form.Width = Width

            ' This replaces the panel colour assigned at the top for non-full-window overlays.
            form.BackColor = ServerThread.InsertFactory()
        End If

        AddHandler form.FormClosed, closeHandler
        Call form.BringToFront()
        Call form.Show()
    End Sub

    Public Sub ConfirmFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Dim confirm = CType(eventSender, TokenizerThreadResolver)

        ' The confirmation form's setting is kept for the cleanup form created later.
        m_MockAttr = confirm._DefinitionMethod
        _ReponseAttr = confirm.DialogResult = DialogResult.OK

        If Not _ReponseAttr Then
            Call ShowBars()
            Call SetButtonAccess(True)
        Else
            Call ForceUninstallOrClose(_ReponseAttr)
        End If
    End Sub

    Public Sub CleanUpFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Dim cleanup = CType(eventSender, Form)

        ' Only an OK close counts as a finished cleanup: the stale snapshot file is deleted and
        ' the app is recorded.
        policyAttr = cleanup.DialogResult = DialogResult.OK
        If policyAttr Then
            Dim snapshot = m_ListenerAttr(0).PathToSnapshot
            If Not String.IsNullOrEmpty(snapshot) AndAlso File.Exists(snapshot) Then File.Delete(snapshot)
            _ConfigAttr.Add(m_ListenerAttr(0))
        End If

        ' Count - 1 > 0 means at least two apps are queued. Analysis is restarted only if one of
        ' the flags is set; otherwise the window ends.
        If m_ListenerAttr.Count - 1 > 0 And (policyAttr OrElse _ReponseAttr OrElse m_TokenizerAttr) Then
            Call SetButtonAccess(True)
            Call InitAnalyzeForm(True)
        Else
            EndAnalyzeCloseWindow(False)
        End If

    End Sub

    Private Sub ConfirmForceUninstall()
        Try
            Call SetButtonAccess(False)
            ' Without m_TokenizerAttr, the user must confirm in an overlay, and ConfirmFormClosed
            ' continues the flow. With it, the uninstall proceeds directly.
            If Not m_TokenizerAttr Then
                Dim form As New TokenizerThreadResolver(m_ListenerAttr(0).Name, _ErrorAttr)
                Call ShowFormInsideMyParent(form, AddressOf ConfirmFormClosed, False)
                Exit Sub
            End If
            Call ForceUninstallOrClose(True)
        Catch exception As Exception
            Call AnnotationAnnotationManager.Handle(exception, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ForceUninstallOrClose(uninstallConfirmed As Boolean)
        If Not uninstallConfirmed Then
            ' When _ErrorAttr is set and the app's key is gone from the registry, this is treated
            ' as a finished cleanup. This form is passed as the sender, so its own DialogResult
            ' decides policyAttr.
            If _ErrorAttr And Not StructManager.AppInRegistry(m_ListenerAttr(0).Key) Then
                Call CleanUpFormClosed(Me, New FormClosedEventArgs(CloseReason.None))
            Else
                Call SetButtonAccess(True)
                Call Show()
            End If
            Exit Sub
        End If

        ' With _ErrorAttr set, the cleanup form is shown instead of launching the app's
        ' uninstaller.
        If _ErrorAttr Then
            Call ShowFormInsideMyParent(New AlteRix.Common.ComposerAttr(m_ListenerAttr(0), m_MockAttr, analysisResults, m_TokenizerAttr, exceptionAttr), AddressOf CleanUpFormClosed)
        Else
            Call LaunchUninstall(m_ListenerAttr(0), False)
        End If
    End Sub

#End Region

#Region "Appearance"

    Private Function IsAnalysisWorkerBusy() As Boolean
        ' Returns False when no worker has been created yet.
        Return If(consumerAttr Is Nothing, False, consumerAttr.IsBusy)
    End Function

    Private Sub FrmAnalyzeFormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            ' Errors are only reported, so a failure saving the list view state does not stop the
            ' form from closing.
            Call ServerThread.SaveListViewState(alist)
        Catch exception As Exception
            Call AnnotationAnnotationManager.Handle(exception, Nothing, True, Nothing)
        End Try

    End Sub

#End Region

End Class
End Namespace
