' Finishes a background snapshot analysis on this form and handles the analyze button and two
' option switches. When the worker completes, a missing analysisResults hides the loading and
' result views and disables the view buttons. Otherwise the views are enabled, handlers are
' attached, the result count is shown, and the uninstall options appear only if results exist.
' Each switch saves its value to the general settings and also pushes it into in-memory state.
Imports System.ComponentModel
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Strategies
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar

Namespace AlteRix.Serialization
Partial Friend Class SingletonWrapperDeSerializer
    Inherits System.Windows.Forms.Form

    Private WithEvents btnForceUninstall, btnReport, btnListView, btnTreeView As ButtonItem

    Private Sub SnapshotWorkerCompleted( _
        ByVal sender As Object,
        ByVal e As RunWorkerCompletedEventArgs
    )
        ' The worker's completion arguments are not inspected; success is judged only by whether
        ' analysisResults was set.
        If analysisResults Is Nothing Then
            pnlLoading.SetControlText(My.Resources.Unable_to_load_snapshot, Nothing)
            SetProgressCircleVisible(False)
            labelActiveTask.SetControlVisible(False)
            alist.SetControlVisible(False)
            panelBottomInfo.SetControlVisible(False)
            myAdvTree.SetControlVisible(False)
            btnTreeView.SetButtonEnabled(False)
            btnListView.SetButtonEnabled(False)
            ' Returning here keeps the success steps below, such as attaching handlers and showing
            ' the count, from running without results.
            Return
        End If
        WrapperWrapperDeSerializer.SetButtonColorTable(btnForceUninstall)
        alist.SetControlEnabled(True)
        myAdvTree.SetControlEnabled(True)
        labelActiveTask.SetControlText(My.Resources.Successfully_analyzed, Nothing)
        btnReport.SetButtonEnabled(True)
        pnlLoading.SetControlVisible(False)
        AttachHandlers()
        SetProgressCircleVisible(False)
        PopMethod(False)
        ShowResultCount()
        itemPanelUninstallOptions.Visible = analysisResults.HasAnyResults
    End Sub

    Private Sub barAnalyze_ItemClick(ByVal sender As Object, ByVal e As EventArgs) _
        Handles barAnalyze.ItemClick
        ' Clicking analyze clears any taskbar progress indicator.
        StateItemStrategy.SetState(TaskbarProgressBarState.NoProgress)
    End Sub

    Private Sub switchRecycleBin_ValueChanged(sender As Object, e As EventArgs) _
        Handles switchRecycleBin.ValueChanged
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "UseRecycleBin", switchRecycleBin.Value)
        ListenerSingletonConsumer.ResolveItem(switchRecycleBin.Value)
    End Sub

    Private Sub switchCreateRestorePoint_ValueChanged(sender As Object, e As EventArgs) _
        Handles switchCreateRestorePoint.ValueChanged
        ' The setting key is spelled as written here, so any code that reads it must use the same
        ' spelling.
        ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "RestorPointOnUninstall", switchCreateRestorePoint.Value)
        ' The field is set as well as the setting, so the in-memory value follows the switch at
        ' once.
        _ClientSingleton = switchCreateRestorePoint.Value
    End Sub

End Class
End Namespace
