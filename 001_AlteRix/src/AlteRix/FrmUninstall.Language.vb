' Localizes the uninstaller's main form by copying resource strings into ribbon tabs, ribbon bars,
' buttons, switches, list columns and context-menu items. It also handles the two double-click
' action buttons, which save the chosen action and keep it in a field. LoadUiLanguage depends on
' the order of its steps. It reads the wrap width into _pageSize before any SmartyUtils.WordWrap
' call uses it. It sets _lastAppPath and _lastCommand before they become captions. It copies some
' captions from controls that were filled earlier. The RecalcLayout calls come last, so the ribbon
' bars are sized for the new text.
Imports BrightIdeasSoftware

Imports SmartyApp

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits MetroAppForm

    ''' <summary>
    ''' Every step runs inside one Try block. If any step throws, the remaining captions are left as
    ''' they were, the ones already set stay, and the exception goes to ErrorLog.Handle rather than
    ''' to the caller.
    ''' </summary>
    Private Sub LoadUiLanguage()

        Try
            ' Runs before every caption assignment below, including the read of
            ' SmartyLang.NaMessage further down.
            SmartyLang.SetSharedLanguageStrings()

            Text = Application.ProductName

            Dim wrap As Integer

            ' The wrap width comes from a resource string, so each language can choose its own
            ' width. If the string is not a valid integer (for example empty or "abc"), TryParse
            ' returns False and _pageSize keeps the value it had before. A value of "12" makes 12
            ' the width argument for every WordWrap call below.
            If Integer.TryParse(My.Resources.WordWrapChars, wrap) Then
                _pageSize = wrap
            End If

            tabTrial.Text = My.Resources.Trial_Version

            ' These are the first calls that use _pageSize, so they must stay below the parse
            ' above.
            buttonOrderOnline.Text = SmartyUtils.WordWrap(My.Resources.Support_us, _pageSize)
            buttonIhaveLicense.Text = SmartyUtils.WordWrap(My.Resources.I_have_a_license, _pageSize)

            'columns

            ulist.AllColumns.Single(Function(col) col.AspectName = "Name").Text = My.Resources.Name
            ' Like the Name column above, each lookup uses Single on AllColumns. Exactly one
            ' column must have the given AspectName. If none or several match, Single throws, and
            ' the catch block skips every caption after that point.
            ulist.AllColumns.Single(Function(col) col.AspectName = "Publisher").Text = My.Resources.Publisher

            ulist.AllColumns.Single(Function(col) col.AspectName = "Size").Text = My.Resources.Size
            ulist.AllColumns.Single(Function(col) col.AspectName = "Version").Text = My.Resources.Version
            ulist.AllColumns.Single(Function(col) col.AspectName = "InstalledDate").Text = My.Resources.Installed
            ulist.AllColumns.Single(Function(col) col.AspectName = "InstallLocation").Text = My.Resources.Install_Location
            ulist.AllColumns.Single(Function(col) col.AspectName = "WebInformationLink").Text = My.Resources.Web_site
            ulist.AllColumns.Single(Function(col) col.AspectName = "GroupId").Text = My.Resources.Group

            ' _lastCommand and _lastAppPath are given captions here because lblCommand and the
            ' btnCQuickWeb and btnCQuickInstallLocation items read them below. Moving these lines
            ' after those reads would show stale text.
            _lastCommand = My.Resources.Web_site
            textComments.WatermarkText = My.Resources.Comments

            _lastSearchText = My.Resources.Selected_application
            _lastGroupName = My.Resources.more_than_one_selected
            _lastAppPath = My.Resources.Install_Location
            commandButton1.Text = My.Resources.Clean_Up
            commandButton2.Text = My.Resources.Cancel
            ' The panel title is read from SmartyLang, not from My.Resources.
            ExpandablePanel.TitleText = SmartyLang.NaMessage
            btnGroups.Text = My.Resources.Move_to_Group
            btnCreateNewGroup.Text = My.Resources.Create_new_group
            buttonCreateGroup2.Text = My.Resources.Create_new_group
            btnRemoveGroup.Text = My.Resources.Remove_group
            lblCommand.Text = _lastAppPath

            'Filters
            switchSize.OffText = My.Resources.SizeFilter
            ' On and off get the same caption, so the switch label does not change when the size
            ' filter is toggled.
            switchSize.OnText = My.Resources.SizeFilter
            ' The format puts a single space in front of the localized "more than" text.
            buttonLessOrMore.Text = String.Format(" {0}", My.Resources.more_than)

            tabUninstallHistory.Text = My.Resources.UninstallHistory
            switchUninstallHistory.Text = My.Resources.UninstallHistory
            switchUninstallHistory.OnText = My.Resources.Yes
            switchUninstallHistory.OffText = My.Resources.No

            switchDetectNewApps.Text = My.Resources.Detect_new_apps_automatically
            switchDetectNewApps.OnText = My.Resources.Yes
            switchDetectNewApps.OffText = My.Resources.No
            switchCheckUpdates.Text = My.Resources.Check_for_updates_on_startup
            switchCheckUpdates.OnText = My.Resources.Yes
            switchCheckUpdates.OffText = My.Resources.No
            buttonMove.Text = SmartyUtils.WordWrap(My.Resources.MoveApplication, _pageSize)
            buttonMoveCm.Text = My.Resources.MoveApplication
            switchAutosizeColumns.Text = SmartyUtils.WordWrap(My.Resources.AutoFit_Columns_Width, _pageSize)
            switchAutosizeColumns.OnText = My.Resources.Yes
            switchAutosizeColumns.OffText = My.Resources.No

            ribbonBackup.Text = My.Resources.Backup_and_Restore
            buttonBackupOnRibbon.Text = SmartyUtils.WordWrap(My.Resources.Backup_System_settings, _pageSize)
            buttonRestoreRegOnRibbon.Text = SmartyUtils.WordWrap(My.Resources.Restore_Last_Registry_Backup, _pageSize)
            buttonRestorePointOnRibbon.Text = SmartyUtils.WordWrap(My.Resources.System_Restore, _pageSize)
            buttonReportOnRibbon.Text = SmartyUtils.WordWrap(My.Resources.Create_report, _pageSize)
            buttonHistoryReport.Text = SmartyUtils.WordWrap(My.Resources.Create_report, _pageSize)
            buttonSearchOnlineUList.Text = SmartyUtils.WordWrap(My.Resources.Search_Online, _pageSize)
            buttonCopyUlist.Text = SmartyUtils.WordWrap(My.Resources.Copy_to_Clipboard, _pageSize)

            buttonUhistoryDeleteSelected.Text = My.Resources.Delete_from_Installed_Programs

            ribbonReport.Text = My.Resources.Report

            btnUninstall.Text = SmartyUtils.WordWrap(My.Resources.Uninstall, _pageSize)
            ' Uses the same wrapping as the plain Uninstall button above.
            Dim t = SmartyUtils.WordWrap(My.Resources.Force_Uninstall, _pageSize)
            btnForceUninstall.Text = t

            btnAdvancedDetails.Text = SmartyUtils.WordWrap(My.Resources.Advanced_Details, _pageSize)

            btnLargeIconsView.Text = SmartyUtils.WordWrap(My.Resources.Icons, _pageSize)
            btnAdvancedDetailsView.Text = SmartyUtils.WordWrap(My.Resources.List_View, _pageSize)

            btnAdvancedDetailsView1.Text = My.Resources.Large_icons
            btnAdvancedDetailsView2.Text = My.Resources.Small_icons
            btnAdvancedDetailsView3.Text = My.Resources.Large_icons & " " & My.Resources.No_Groups
            btnAdvancedDetailsView4.Text = My.Resources.Small_icons & " " & My.Resources.No_Groups
            btnRefresh.Text = SmartyUtils.WordWrap(My.Resources.Refresh, _pageSize)

            btnFullRefresh.Text = My.Resources.Full_Refresh_Delete_Smarty_Cac

            buttonChangeStyle.Text = My.Resources.Theme
            buttonDoubleClickAction.Text = SmartyUtils.WordWrap(My.Resources.Set_Double_Click_Action, _pageSize)
            buttonDblClickForce.Text = My.Resources.Force_Uninstall
            buttonDblClickUninstall.Text = My.Resources.Uninstall


            buttonHelpTopics.Text = SmartyUtils.WordWrap(My.Resources.Help_Topics, _pageSize)
            buttonWeb.Text = SmartyUtils.WordWrap(My.Resources.Web_site, _pageSize)
            buttonAbout.Text = SmartyUtils.WordWrap(My.Resources.About, _pageSize)
            buttonContact.Text = SmartyUtils.WordWrap(My.Resources.Contact_us, _pageSize)

            btnAddManually.Text = SmartyUtils.WordWrap(My.Resources.Add_Application_Manually, _pageSize)
            btnIncomplete.Text = SmartyUtils.WordWrap(My.Resources.Incomplete_Uninstallations, _pageSize)
            buttonChange.Text = My.Resources.Change
            buttonRepair.Text = My.Resources.Repair
            switchWinUpdates.Text = My.Resources.Windows_Updates
            switchWinUpdates.OnText = My.Resources.Yes
            switchWinUpdates.OffText = My.Resources.No

            switchHiddenComponents.Text = My.Resources.System_hidden_Components
            switchHiddenComponents.OnText = My.Resources.Yes
            switchHiddenComponents.OffText = My.Resources.No

            btnSearchOnline.Text = SmartyUtils.WordWrap(My.Resources.Search_Online, _pageSize)
            btnCopy.Text = SmartyUtils.WordWrap(My.Resources.Copy_to_Clipboard, _pageSize)
            btnCPAll.Text = My.Resources.Copy_All

            ' Builds the caption by concatenation with no wrapping, for example "Force Uninstall
            ' (Unattended)" when the two resources are "Force Uninstall" and "Unattended".
            btnForceUninstallUnatt.Text = My.Resources.Force_Uninstall & " (" & My.Resources.Force_Uninstall_Unattended_Mod & ")"

            btnGroups.Text = My.Resources.Move_to_Group
            btnDelEntry.Text = SmartyUtils.WordWrap(My.Resources.Delete_from_Installed_Programs, _pageSize)
            btnChangeAppIcon.Text = SmartyUtils.WordWrap(My.Resources.Change_icon, _pageSize)
            btnSnapshotInstall.Text = SmartyUtils.WordWrap(My.Resources.Snapshot_Install, _pageSize)
            btnSnapshotUninstall.Text = SmartyUtils.WordWrap(My.Resources.Snapshot_Uninstall, _pageSize)

            RibbonInstall.Text = My.Resources.Install
            RibbonUninstall.Text = My.Resources.Uninstall
            ribbonGroup.Text = My.Resources.Groups
            ribbonInfo.Text = My.Resources.Information

            tabHome.Text = My.Resources.Actions
            tabView.Text = My.Resources.View


            RibbonIcons.Text = My.Resources.Icons

            RibbonMouse.Text = My.Resources.Settings

            RibbonViews.Text = My.Resources.View


            RibbonThemes.Text = My.Resources.Theme

            buttonStyleCustom.Text = SmartyUtils.WordWrap(My.Resources.Custom_Color_Scheme0, _pageSize)
            customMetroTheme.Text = My.Resources.Custom_Color_Scheme0

            ' This caption is a fixed literal, so it reads the same in every language.
            btnWindows7Blue.Text = "Windows 7"
            btnMetro.Text = My.Resources.Theme_Metro

            btnOfficeMobile2014.Text = My.Resources.Theme_Modern
            btnVisualStudio2012Light.Text = My.Resources.Theme_Studio
            ' The caption uses DotNetBar text markup. If Theme_Studio is "Studio" and Blue is
            ' "Blue", the button shows "Studio" and then "Blue" in bold CornflowerBlue. The Office
            ' variants below use the same pattern with their own color names.
            btnVisualStudio2010Blue.Text = String.Format(My.Resources.Theme_Studio & " <font color=""CornflowerBlue""><b>{0}</b></font>", My.Resources.Blue)

            btnOffice2010Blue.Text = String.Format(My.Resources.Theme_Office & " <font color=""CornflowerBlue""><b>{0}</b></font>", My.Resources.Blue)
            btnOffice2010Black.Text = String.Format(My.Resources.Theme_Office & " <font color=""Black""><b>{0}</b></font>", My.Resources.Black)
            btnOffice2010Silver.Text = String.Format(My.Resources.Theme_Office & " <font color=""Silver""><b>{0}</b></font>", My.Resources.Silver)

            btnOffice2007Blue.Text = String.Format(My.Resources.Theme_Office2007 & " <font color=""CornflowerBlue""><b>{0}</b></font>", My.Resources.Blue)
            btnOffice2007Black.Text = String.Format(My.Resources.Theme_Office2007 & " <font color=""Black""><b>{0}</b></font>", My.Resources.Black)
            btnOffice2007Silver.Text = String.Format(My.Resources.Theme_Office2007 & " <font color=""Silver""><b>{0}</b></font>", My.Resources.Silver)

            btnFonts.Text = SmartyUtils.WordWrap(My.Resources.Fonts, _pageSize)
            btnMenuFont.Text = My.Resources.Menu_Font
            btnListFont.Text = My.Resources.List_Font

            tabTools.Text = My.Resources.Tools
            ' This is the second assignment to tabView.Text. It runs after the one near the View
            ' ribbon bar, so the tab ends up with the Settings caption.
            tabView.Text = My.Resources.Settings

            RibbonAdvanced.Text = My.Resources.Advanced_Actions

            tabHelp.Text = My.Resources.Help

            buttonCheckUpdate.Text = My.Resources.Check_for_Updates

            ribbonLinks.Text = My.Resources.Useful_Links
            RibbonAppInfo.Text = My.Resources.Update

            RibbonBarAbout.Text = My.Resources.ApplicationInfo
            ' Joins the localized word for version with VersionInfo.CurrentVersion, separated by a
            ' space.
            buttonVersion.Text = String.Format("{0} {1}", My.Resources.Version, VersionInfo.CurrentVersion)

            btnCUninstall.Text = My.Resources.Uninstall
            btnCForceUninstall.Text = My.Resources.Force_Uninstall
            btnCRefresh.Text = My.Resources.Refresh
            btnCMoveToGroup.Text = My.Resources.Move_to_Group

            btnCAdvancedDetails.Text = My.Resources.Advanced_Details
            ' Uses the value assigned to _lastAppPath earlier in this method, and the item below
            ' uses _lastCommand the same way.
            btnCQuickInstallLocation.Text = _lastAppPath
            btnCQuickSupport.Text = My.Resources.Support_link
            btnCQuickWeb.Text = _lastCommand

            btnExcluded.Text = SmartyUtils.WordWrap(My.Resources.Exclude_List, _pageSize)

            btnCPName.Text = My.Resources.Name
            btnCPPublisher.Text = My.Resources.Publisher
            btnCPSize.Text = My.Resources.Size
            btnCPInstallDate.Text = My.Resources.Installed
            btnCPAccessDate.Text = My.Resources.Accessed
            btnCPVersion.Text = My.Resources.Version
            btnCPInstallLocation.Text = My.Resources.Install_Location
            btnCCopy.Text = My.Resources.Copy_to_Clipboard

            btnCPCAll.Text = My.Resources.Copy_All
            btnCPCName.Text = My.Resources.Name
            btnCPCPublisher.Text = My.Resources.Publisher
            btnCPCSize.Text = My.Resources.Size
            btnCPCVersion.Text = My.Resources.Version
            btnCPCInstallDate.Text = My.Resources.Installed
            btnCPCAccessDate.Text = My.Resources.Accessed
            btnCPCInstallLocation.Text = My.Resources.Install_Location

            ' Copies the already wrapped text of btnSearchOnline, so it must run after that
            ' button's caption is set.
            btnCSearchOnline.Text = btnSearchOnline.Text
            btnCSnapshotUninstall.Text = My.Resources.Snapshot_Uninstall

            'configure search combobox
            cmbSearch.WatermarkText = My.Resources.Search_for_application

            ' A custom numeric format with a localized unit. If MB is "MB", a value of 512 is
            ' shown as "512 MB".
            textTabSearchSize.DisplayFormat = String.Format("0 {0}", My.Resources.MB)

            RibbonLanguage.Text = My.Resources.Language
            ' The overflow button repeats the ribbon bar's caption, so it must come after
            ' ribbonInfo.Text is assigned.
            ribbonInfo.OverflowButtonText = ribbonInfo.Text

            'startup manager
            buttonStartApp.Text = SmartyUtils.WordWrap(My.Resources.Start_Application, _pageSize)
            buttonStartAdd.Text = SmartyUtils.WordWrap(My.Resources.Add, _pageSize)
            buttonStartEdit.Text = SmartyUtils.WordWrap(My.Resources.Edit, _pageSize)
            buttonStartDelete.Text = SmartyUtils.WordWrap(My.Resources.Remove, _pageSize)
            buttonStartRefresh.Text = SmartyUtils.WordWrap(My.Resources.Refresh, _pageSize)
            buttonStartSearchOnline.Text = SmartyUtils.WordWrap(My.Resources.Search_Online, _pageSize)


            tabStartup.Text = My.Resources.Startup_Manager
            ribbonBarStartup.Text = My.Resources.Startup_Manager

            Dim ncm As ColorTables.MetroColorGeneratorParameters

            ' The first sub-item of the custom theme menu gets the default caption. Every later
            ' sub-item is renamed from the ThemeName stored in its CommandParameter, through
            ' GetLocalizedTintName. If the menu has no sub-items, the whole block is skipped. A
            ' sub-item that is not a ButtonItem, or a parameter of another type, makes the cast
            ' throw, and the catch block handles it.
            If customMetroTheme.SubItems.Count > 0 Then
                customMetroTheme.SubItems(0).Text = My.Resources.DefaultText
                For i = 1 To customMetroTheme.SubItems.Count - 1
                    Dim ib = DirectCast(customMetroTheme.SubItems(i), ButtonItem)
                    ncm = CType(ib.CommandParameter, ColorTables.MetroColorGeneratorParameters)
                    ib.Text = GetLocalizedTintName(ncm.ThemeName)
                Next
            End If

            ' The captions above change text widths, so each ribbon bar recalculates its layout
            ' only after all of its text has been set.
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
            ' The exception is logged here and not rethrown, so the form keeps running with
            ' whatever captions were applied before the failure.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both double-click action buttons. It stores 0 for Uninstall and 1 for
    ''' Force Uninstall.
    ''' </summary>
    Private Sub buttonDblClickOpenDetails_Click(sender As Object, e As EventArgs) Handles buttonDblClickForce.Click, buttonDblClickUninstall.Click
        Try
            ' If the sender is not a ButtonItem, the CType throws, and the catch block below
            ' handles it.
            Dim but = CType(sender, ButtonItem)
            Dim val As Short = 0
            ' The buttons are told apart by Name. Any sender whose Name differs from the Force
            ' button's keeps the value 0.
            If (but.Name = buttonDblClickForce.Name) Then
                val = 1
            End If
            'save setting 
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "DoubleClickAction", val)

            'set variable
            _sortColumnIndex = val

        Catch ex As Exception
            ' A failure while saving the setting is logged and not rethrown. If SaveSetting
            ' throws, the assignment to _sortColumnIndex is skipped.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
