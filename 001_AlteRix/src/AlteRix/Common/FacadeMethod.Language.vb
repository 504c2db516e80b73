' Sets the form's visible wording from the resource strings and stores which action a double-click
' should run. LoadUiLanguage first calls FacadeCollection.SetSharedLanguageStrings and reads a
' wrap width from the resources. It then fills in captions on tabs, ribbon bars, buttons,
' switches, list columns and theme entries, passing the longer button captions through
' MappingItemStrategy.WordWrap with that width. A few strings are also kept in fields, and some of
' those are read again later in the same method. It ends by recalculating the layout of the ribbon
' bars. The double-click handler turns the clicked button into 0 or 1, saves it as a setting and
' keeps the same value in m_DefinitionListener.
Imports DevComponents.DotNetBar
Imports BrightIdeasSoftware
Imports Microsoft.WindowsAPICodePack.Shell
Imports AlteRix.Common
Imports AlteRix.Productivity
Imports AlteRix.Descriptors
Imports AlteRix.Consumers
Imports AlteRix.Factories
Imports AlteRix.Serialization
Imports AlteRix.Properties
Imports AlteRix.Producers
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "UI localization"
    ''' <summary>
    ''' All assignments share one Try block, so an exception at any step skips every caption after
    ''' it and the RecalcLayout calls at the end. The exception goes to AlgoSingletonProducer.Handle
    ''' instead of being thrown to the caller.
    ''' </summary>
    Private Sub LoadUiLanguage()
        Try
            ' Runs before any of this form's captions are set. The expandable panel title further
            ' down also comes from FacadeCollection.
            FacadeCollection.SetSharedLanguageStrings()
            Me.Text = Application.ProductName
            Dim wrapLen As Integer
            ' If the resource does not parse as an integer (for example "abc"), m_IteratorListener
            ' keeps whatever value it already had. Every WordWrap call below then uses that
            ' earlier width. A value such as "20" sets the width to 20 for all wrapped captions.
            If Integer.TryParse(My.Resources.Resources.WordWrapChars, wrapLen) Then
                m_IteratorListener = wrapLen
            End If
            tabTrial.Text = My.Resources.Resources.Trial_Version
            ' Captions for large ribbon buttons go through WordWrap with the width read above.
            ' Menu items, switches and tab titles get the raw resource string.
            buttonOrderOnline.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Support_us, m_IteratorListener)
            buttonIhaveLicense.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.I_have_a_license, m_IteratorListener)
            'listview columns
            Dim allCols As List(Of BrightIdeasSoftware.OLVColumn) = ulist.AllColumns
            ' Columns are found by AspectName, not by position, so reordering the columns does not
            ' change which header each string lands on. Searching AllColumns reaches columns that
            ' are hidden as well as visible ones. Single throws if no column or more than one
            ' column has the name, which stops the rest of the method through the Catch.
            allCols.Single(Function(col) col.AspectName = "Name").Text = My.Resources.Resources.Name
            allCols.Single(Function(col) col.AspectName = "Publisher").Text = My.Resources.Resources.Publisher
            allCols.Single(Function(col) col.AspectName = "Size").Text = My.Resources.Resources.Size
            allCols.Single(Function(col) col.AspectName = "Version").Text = My.Resources.Resources.Version
            allCols.Single(Function(col) col.AspectName = "InstalledDate").Text = My.Resources.Resources.Installed
            allCols.Single(Function(col) col.AspectName = "InstallLocation").Text = My.Resources.Resources.Install_Location
            allCols.Single(Function(col) col.AspectName = "WebInformationLink").Text = My.Resources.Resources.Web_site
            allCols.Single(Function(col) col.AspectName = "GroupId").Text = My.Resources.Resources.Group
            ' The plain Web site string is kept here and reused below as the quick access "web"
            ' button caption.
            m_TestListener = My.Resources.Resources.Web_site
            textComments.WatermarkText = My.Resources.Resources.Comments
            ' These two strings are stored in fields and not put on a control in this method.
            m_PoolListener = My.Resources.Resources.Selected_application
            m_GlobalListener = My.Resources.Resources.more_than_one_selected
            _ProductListener = My.Resources.Resources.Install_Location
            'groups
            commandButton1.Text = My.Resources.Resources.Clean_Up
            commandButton2.Text = My.Resources.Resources.Cancel
            ' The panel title comes from FacadeCollection.RemoveItem, not directly from a resource
            ' string.
            ExpandablePanel.TitleText = FacadeCollection.RemoveItem()
            btnGroups.Text = My.Resources.Resources.Move_to_Group
            btnCreateNewGroup.Text = My.Resources.Resources.Create_new_group
            buttonCreateGroup2.Text = My.Resources.Resources.Create_new_group
            btnRemoveGroup.Text = My.Resources.Resources.Remove_group

            lblCommand.Text = _ProductListener
            ' On and off texts are the same string, so the switch shows the same label in both
            ' states.
            switchSize.OffText = My.Resources.Resources.Size
            switchSize.OnText = My.Resources.Resources.Size
            ' A space is put in front of the resource text, so a resource of "more than" becomes "
            ' more than".
            buttonLessOrMore.Text = String.Format(" {0}", My.Resources.Resources.more_than)
            tabUninstallHistory.Text = My.Resources.Resources.UninstallHistory
            switchUninstallHistory.Text = My.Resources.Resources.UninstallHistory
            switchUninstallHistory.OnText = My.Resources.Resources.Yes
            switchUninstallHistory.OffText = My.Resources.Resources.No
            switchDetectNewApps.Text = My.Resources.Resources.Detect_new_apps_automatically
            switchDetectNewApps.OnText = My.Resources.Resources.Yes
            switchDetectNewApps.OffText = My.Resources.Resources.No
            switchCheckUpdates.Text = My.Resources.Resources.Check_for_updates_on_startup
            switchCheckUpdates.OnText = My.Resources.Resources.Yes
            switchCheckUpdates.OffText = My.Resources.Resources.No
            buttonMove.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.MoveApplication, m_IteratorListener)
            buttonMoveCm.Text = My.Resources.Resources.MoveApplication
            switchAutosizeColumns.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.AutoFit_Columns_Width, m_IteratorListener)
            switchAutosizeColumns.OnText = My.Resources.Resources.Yes
            switchAutosizeColumns.OffText = My.Resources.Resources.No

            'ribbon info
            ribbonBackup.Text = My.Resources.Resources.Backup_and_Restore
            buttonBackupOnRibbon.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Backup_System_settings, m_IteratorListener)
            buttonRestoreRegOnRibbon.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Restore_Last_Registry_Backup, m_IteratorListener)
            buttonRestorePointOnRibbon.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.System_Restore, m_IteratorListener)
            buttonReportOnRibbon.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Create_report, m_IteratorListener)
            buttonHistoryReport.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Create_report, m_IteratorListener)
            buttonSearchOnlineUList.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Search_Online, m_IteratorListener)
            buttonCopyUlist.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Copy_to_Clipboard, m_IteratorListener)
            buttonUhistoryDeleteSelected.Text = My.Resources.Resources.Delete_from_Installed_Programs

            ribbonReport.Text = My.Resources.Resources.Report

            'context menu of uninstall advanced view
            btnUninstall.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Uninstall, m_IteratorListener)
            ' The wrapped text is built once in a local variable and then assigned.
            Dim strForce As String = MappingItemStrategy.WordWrap(My.Resources.Resources.Force_Uninstall, m_IteratorListener)
            btnForceUninstall.Text = strForce
            btnAdvancedDetails.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Advanced_Details, m_IteratorListener)
            btnLargeIconsView.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Icons, m_IteratorListener)
            btnAdvancedDetailsView.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.List_View, m_IteratorListener)
            'btnAdvancedDetailsView1 groups is shown, btnAdvancedDetailsView2 groups is shown
            btnAdvancedDetailsView1.Text = My.Resources.Resources.Large_icons
            btnAdvancedDetailsView2.Text = My.Resources.Resources.Small_icons
            'btnAdvancedDetailsView3 groups is hidden, btnAdvancedDetailsView4 groups is hidden
            btnAdvancedDetailsView3.Text = My.Resources.Resources.Large_icons & " " & My.Resources.Resources.No_Groups
            btnAdvancedDetailsView4.Text = My.Resources.Resources.Small_icons & " " & My.Resources.Resources.No_Groups

            'ribbon uninstall
            btnRefresh.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Refresh, m_IteratorListener)
            btnFullRefresh.Text = My.Resources.Resources.Full_Refresh_Delete_Smarty_Cac
            'ribbon mouse
            buttonChangeStyle.Text = My.Resources.Resources.Theme
            buttonDoubleClickAction.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Set_Double_Click_Action, m_IteratorListener)
            buttonDblClickForce.Text = My.Resources.Resources.Force_Uninstall
            buttonDblClickUninstall.Text = My.Resources.Resources.Uninstall
            buttonHelpTopics.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Help_Topics, m_IteratorListener)
            buttonWeb.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Web_site, m_IteratorListener)
            buttonAbout.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.About, m_IteratorListener)
            buttonContact.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Contact_us, m_IteratorListener)

            'ribbon actions
            btnAddManually.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Add_Application_Manually, m_IteratorListener)
            btnIncomplete.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Incomplete_Uninstallations, m_IteratorListener)

            buttonChange.Text = My.Resources.Resources.Change
            buttonRepair.Text = My.Resources.Resources.Repair

            switchWinUpdates.Text = My.Resources.Resources.Windows_Updates
            switchWinUpdates.OnText = My.Resources.Resources.Yes
            switchWinUpdates.OffText = My.Resources.Resources.No
            switchHiddenComponents.Text = My.Resources.Resources.System_hidden_Components
            switchHiddenComponents.OnText = My.Resources.Resources.Yes
            switchHiddenComponents.OffText = My.Resources.Resources.No
            btnSearchOnline.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Search_Online, m_IteratorListener)
            btnCopy.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Copy_to_Clipboard, m_IteratorListener)
            btnCPAll.Text = My.Resources.Resources.Copy_All

            ' The resulting caption has the form "Force Uninstall (unattended text)", built from
            ' two separate resources.
            btnForceUninstallUnatt.Text = My.Resources.Resources.Force_Uninstall & " (" & My.Resources.Resources.Force_Uninstall_Unattended_Mod & ")"
            btnGroups.Text = My.Resources.Resources.Move_to_Group
            btnDelEntry.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Delete_from_Installed_Programs, m_IteratorListener)
            btnChangeAppIcon.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Change_icon, m_IteratorListener)

            btnSnapshotInstall.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Snapshot_Install, m_IteratorListener)
            btnSnapshotUninstall.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Snapshot_Uninstall, m_IteratorListener)

            'tabs
            RibbonInstall.Text = My.Resources.Resources.Install
            RibbonUninstall.Text = My.Resources.Resources.Uninstall
            ribbonGroup.Text = My.Resources.Resources.Groups

            ribbonInfo.Text = My.Resources.Resources.Information
            tabHome.Text = My.Resources.Resources.Actions
            tabView.Text = My.Resources.Resources.View

            RibbonIcons.Text = My.Resources.Resources.Icons
            RibbonMouse.Text = My.Resources.Resources.Settings
            RibbonViews.Text = My.Resources.Resources.View
            RibbonThemes.Text = My.Resources.Resources.Theme

            buttonStyleCustom.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Custom_Color_Scheme0, m_IteratorListener)
            'colors
            customMetroTheme.Text = My.Resources.Resources.Custom_Color_Scheme0

            ' The theme names are fixed literals and are not translated. Only the colour words in
            ' the captions below come from resources.
            btnWindows7Blue.Text = "Windows 7"
            btnMetro.Text = "Metro"
            btnVisualStudio2012Light.Text = "Studio"
            ' The captions use DotNetBar text markup. The doubled quotes are VB escapes for a
            ' single quote character. With a Blue resource of "Blue", the caption is Studio
            ' followed by the bold word Blue in CornflowerBlue.
            btnVisualStudio2010Blue.Text = String.Format("Studio <font color=""CornflowerBlue""><b>{0}</b></font>", My.Resources.Resources.Blue)
            btnOffice2010Blue.Text = String.Format("Office <font color=""CornflowerBlue""><b>{0}</b></font>", My.Resources.Resources.Blue)
            btnOffice2010Black.Text = String.Format("Office <font color=""Black""><b>{0}</b></font>", My.Resources.Resources.Black)
            btnOffice2010Silver.Text = String.Format("Office <font color=""Silver""><b>{0}</b></font>", My.Resources.Resources.Silver)
            btnOffice2007Blue.Text = String.Format("Office 2007 <font color=""CornflowerBlue""><b>{0}</b></font>", My.Resources.Resources.Blue)
            btnOffice2007Black.Text = String.Format("Office 2007 <font color=""Black""><b>{0}</b></font>", My.Resources.Resources.Black)
            btnOffice2007Silver.Text = String.Format("Office 2007 <font color=""Silver""><b>{0}</b></font>", My.Resources.Resources.Silver)

            btnFonts.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Fonts, m_IteratorListener)
            btnMenuFont.Text = My.Resources.Resources.Menu_Font
            btnListFont.Text = My.Resources.Resources.List_Font

            tabTools.Text = My.Resources.Resources.Tools
            ' tabView was given the View string earlier. This second assignment is the one it
            ' keeps.
            tabView.Text = My.Resources.Resources.Settings
            RibbonAdvanced.Text = My.Resources.Resources.Advanced_Actions
            tabHelp.Text = My.Resources.Resources.Help
            buttonCheckUpdate.Text = My.Resources.Resources.Check_for_Updates
            ribbonLinks.Text = My.Resources.Resources.Useful_Links

            RibbonAppInfo.Text = My.Resources.Resources.Application
            ' The version number from RecordWrapperDeSerializer.ReflectListener is added after the
            ' localized "Version: " prefix.
            buttonVersion.Text = My.Resources.Resources.Version & ": " & RecordWrapperDeSerializer.ReflectListener()

            'quick access tool bar
            btnCUninstall.Text = My.Resources.Resources.Uninstall
            btnCForceUninstall.Text = My.Resources.Resources.Force_Uninstall
            btnCRefresh.Text = My.Resources.Resources.Refresh
            btnCMoveToGroup.Text = My.Resources.Resources.Move_to_Group
            btnCAdvancedDetails.Text = My.Resources.Resources.Advanced_Details

            btnCQuickInstallLocation.Text = _ProductListener
            btnCQuickSupport.Text = My.Resources.Resources.Support_link
            btnCQuickWeb.Text = m_TestListener

            'uninstall history view
            btnExcluded.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Exclude_List, m_IteratorListener)

            'ulist copy Properties
            btnCPName.Text = My.Resources.Resources.Name
            btnCPPublisher.Text = My.Resources.Resources.Publisher
            btnCPSize.Text = My.Resources.Resources.Size
            btnCPInstallDate.Text = My.Resources.Resources.Installed
            btnCPAccessDate.Text = My.Resources.Resources.Accessed
            btnCPVersion.Text = My.Resources.Resources.Version
            btnCPInstallLocation.Text = My.Resources.Resources.Install_Location
            btnCCopy.Text = My.Resources.Resources.Copy_to_Clipboard
            btnCPCAll.Text = My.Resources.Resources.Copy_All
            btnCPCName.Text = My.Resources.Resources.Name
            btnCPCPublisher.Text = My.Resources.Resources.Publisher
            btnCPCSize.Text = My.Resources.Resources.Size
            btnCPCVersion.Text = My.Resources.Resources.Version
            btnCPCInstallDate.Text = My.Resources.Resources.Installed
            btnCPCAccessDate.Text = My.Resources.Resources.Accessed
            btnCPCInstallLocation.Text = My.Resources.Resources.Install_Location
            btnCSearchOnline.Text = btnSearchOnline.Text
            btnCSnapshotUninstall.Text = My.Resources.Resources.Snapshot_Uninstall

            'search
            cmbSearch.WatermarkText = My.Resources.Resources.Search_for_application
            ' DisplayFormat is a numeric format with a literal unit after it. With an MB resource
            ' of "MB", a value of 250 is shown as "250 MB".
            textTabSearchSize.DisplayFormat = String.Format("0 {0}", My.Resources.Resources.MB)

            'languages
            RibbonLanguage.Text = My.Resources.Resources.Language

            'ribbon control
            ribbonInfo.OverflowButtonText = ribbonInfo.Text

            'startup manager
            buttonStartApp.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Start_Application, m_IteratorListener)
            buttonStartAdd.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Add, m_IteratorListener)
            buttonStartEdit.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Edit, m_IteratorListener)
            buttonStartDelete.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Remove, m_IteratorListener)
            buttonStartRefresh.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Refresh, m_IteratorListener)
            buttonStartSearchOnline.Text = MappingItemStrategy.WordWrap(My.Resources.Resources.Search_Online, m_IteratorListener)

            tabStartup.Text = My.Resources.Resources.Startup_Manager
            ribbonBarStartup.Text = My.Resources.Resources.Startup_Manager
            ' The count check keeps SubItems(0) from throwing when the custom theme item has no
            ' entries. Only the first entry is renamed.
            If customMetroTheme.SubItems.Count > 0 Then
                customMetroTheme.SubItems(0).Text = My.Resources.Resources.DefaultText
            End If

            ' The bars are laid out again after all their texts change, so they resize to the new
            ' caption lengths. The bars are listed one by one, so a new ribbon bar needs its own
            ' call here.
            ribbonBackup.RecalcLayout()
            ribbonHiddenComponents.RecalcLayout()
            RibbonInstall.RecalcLayout()
            RibbonUninstall.RecalcLayout()
            RibbonAdvanced.RecalcLayout()
            RibbonAppInfo.RecalcLayout()
            RibbonLanguage.RecalcLayout()
            RibbonMouse.RecalcLayout()
            RibbonViews.RecalcLayout()
            RibbonThemes.RecalcLayout()
            ribbonInfo.RecalcLayout()
            trialBar.RecalcLayout()
        Catch ex As Exception
            ' Failures are sent to the shared handler and not thrown again. The form stays open
            ' with whatever captions were set before the failure.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Both double-click buttons share this handler. The clicked button is identified by comparing
    ''' Name, so the two buttons must have different names. Clicking Force gives 1 and Uninstall
    ''' gives 0. The value is saved under "DoubleClickAction" with 0 as the first argument and then
    ''' copied into m_DefinitionListener, so the current session uses it without reading the setting
    ''' back. If SaveSetting throws, the field keeps its old value.
    ''' </summary>
    Private Sub buttonDblClickOpenDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonDblClickForce.Click, buttonDblClickUninstall.Click
        Try
            ' Only ButtonItem controls are wired in the Handles clause. If any other sender
            ' arrived, the cast would fail and the Catch would handle it.
            Dim dblButton As ButtonItem = DirectCast(sender, ButtonItem)
            Dim dblValue As Short = 0
            ' Any button whose name is not the Force button's name falls through to 0.
            If dblButton.Name = buttonDblClickForce.Name Then dblValue = 1
            ServiceCollectionDescriptor.SaveSetting(0, "DoubleClickAction", dblValue)
            m_DefinitionListener = dblValue
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
