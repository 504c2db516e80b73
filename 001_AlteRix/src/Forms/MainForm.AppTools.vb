' Handles the main form's ribbon and context buttons for snapshot uninstall, report export,
' restore points, registry backup and restore, about screens, web links, search and clearing the
' selection. Most handlers wrap their work in Try/Catch and pass any exception to
' ExceptionLogger.Default, so a failing action stays inside its event handler. Sub-forms are
' opened through clh_LoadSubMenu with the same False and 700 arguments, and snapshot uninstall
' also hooks the form's FormClosed event.
Imports System.Management
Imports System.ServiceProcess
Imports Microsoft.Win32
Imports evt = System.Diagnostics.Eventing.Reader

Namespace Forms
Partial Public Class MainForm
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Small Functions"

    ''' <summary>
    ''' One handler serves both snapshot-uninstall buttons, so the ribbon and the context button
    ''' behave the same.
    ''' </summary>
    Private Sub btnSnapshotUninstall_Click(ByVal p__ As Object, ByVal p1 As EventArgs) Handles btnSnapshotUninstall.Click, btnCSnapshotUninstall.Click
        Try
            ' Does nothing when no row is selected in ulist, so Pr_SelectedSMApp is only reached
            ' when a selection exists.
            If ulist.SelectedItems.Count > 0 Then
                clh_Snapshot_Uninstall(Pr_SelectedSMApp())
            End If
        Catch ex As Exception
            ExceptionLogger.Default.Handle(ex)
        End Try
    End Sub

    Private Sub clh_Snapshot_Uninstall(ByVal app As AlteRix.SmartyApp)
        ' An app without a snapshot gets a toast centred on the form for 3000 ms instead of the
        ' uninstall form.
        If app.HasSnapshot Then
            Dim snapshotForm As New SnapshotUninstallForm(app)
            ' The handler is attached before the form is loaded, so
            ' SnapshotUninstallForm_FormClosed also sees a close that happens during loading.
            AddHandler snapshotForm.FormClosed, AddressOf SnapshotUninstallForm_FormClosed
            clh_LoadSubMenu(snapshotForm, False, 700)
        Else
            Notifier.ShowToast(Me, My.Resources.Unable_to_load_snapshot, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
        End If
    End Sub

#End Region

#Region "Ribbon Buttons"
    '------------------------------------------------------------------------------------------------------------------------

#Region "Export"
    Private Sub ButtonReport_Click(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonReportOnRibbon.Click
        ' Exports only the rows that pass the current list filter. OfType drops any row that is
        ' not an InstalledApp, and the rest are sorted by Name. For example, filtered rows B and A
        ' are exported in the order A, B.
        clh_Export("Smarty Report", ulist, ulist.FilteredObjects.OfType(Of Apps.InstalledApp).OrderBy(Function(i) i.Name).ToList, "SmartyAppsReport")
    End Sub
#End Region

#Region "System Restore"

    Private Sub buttonRestorePoint_Click(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonRestorePointOnRibbon.Click
        SystemRestore.CreateRestorePointAsync()
    End Sub

#End Region

#Region "Registry Backup & Restore"

    Private Sub buttonRestoreReg_Click(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonRestoreRegOnRibbon.Click
        clh_RestoreRegistry()
    End Sub

    Private Sub buttonBackup_Click(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonBackupOnRibbon.Click
        Try
            clh_LoadSubMenu(New RegBackRest, False, 700)
        Catch ex As Exception
            ExceptionLogger.Default.Handle(ex)
        End Try
    End Sub

#End Region

#Region "About"
    Private Sub LoadAbout()
        Try
            clh_LoadSubMenu(New About, False, 700)
        Catch ex As Exception
            ExceptionLogger.Default.Handle(ex)
        End Try
    End Sub

    Private Sub buttonAbout_Click(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonAbout.Click
        LoadAbout()
    End Sub

    Private Sub LoadLiteAbout()
        Try
            clh_LoadSubMenu(New LiteAbout, False, 700)
        Catch ex As Exception
            ExceptionLogger.Default.Handle(ex)
        End Try
    End Sub
#End Region

#Region "Web Links"

    Private Sub OpenWebLink(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonWeb.Click
        Dim strWebsiteLink As String = "http://www.product-site.example"
        SysWorks.OpenUrl(strWebsiteLink)
    End Sub

    Private Sub OpenContactLink(ByVal p__ As Object, ByVal p1 As EventArgs) Handles buttonContact.Click
        Dim strContactLink As String = "http://www.product-site.example/contact.php"
        SysWorks.OpenUrl(strContactLink)
    End Sub

#End Region
#End Region

#Region "Search Application"
    Private Sub cmbSearch_TextChanged(ByVal p__ As Object, ByVal p1 As EventArgs) Handles cmbSearch.TextChanged
        Try
            ' Runs on every text change, so each keystroke calls ucmbSearch again.
            ucmbSearch()
        Catch ex As Exception
            ExceptionLogger.Default.Handle(ex)
        End Try

    End Sub

#End Region


#Region "Search"
    Private Sub DeselectAllApps()
        Try
            ' When the history list is showing, only its selection is cleared, and the main list,
            ' its details and its buttons keep their current state.
            If uhistorylist.Visible Then
                uhistorylist.DeselectAll()
            Else
                ulist.DeselectAll()
                ' Resets the details and disables or hides every app action, so no button is left
                ' acting on a cleared selection.
                Pr_UpdateDetails(Nothing)
                SetAppActionsEnabled(False)
                btnSnapshotUninstall.Enabled = False
                btnCSnapshotUninstall.Enabled = False
                buttonChange.Visible = False
                buttonRepair.Visible = False
            End If
        Catch ex As Exception
            ExceptionLogger.Default.Handle(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
