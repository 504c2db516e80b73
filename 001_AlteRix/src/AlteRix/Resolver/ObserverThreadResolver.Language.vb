' Localizes the main window's captions by reading strings from My.Resources into ribbon tabs,
' buttons, switches, list columns, context and tray menu items, then recalculating the ribbon bars
' so each bar is sized for the new text. LoadUiLanguage does all of this inside one Try block, so
' an exception stops the remaining assignments and goes to AnnotationAnnotationManager.Handle. A
' few strings are also cached in form fields, and later lines in the same method read them back.
' The click handler stores which action a double-click performs, both in saved settings and in a
' form field.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports BrightIdeasSoftware
Imports Microsoft.Win32
Imports System.Runtime
Imports System.Security.Permissions
Imports SmartyApp
Imports System.Management
Imports System.Drawing
Imports AlteRix.Templates
Imports AlteRix.Managers
Imports AlteRix.Classes

Namespace AlteRix.Resolver
Partial Public Class ObserverThreadResolver
    Inherits MetroAppForm

#Region "General"

    Private Sub LoadUiLanguage()
        Try

            ' Runs before any caption is assigned, so everything below reads resources only after
            ' this shared setup step.
            ConfigurationAnnotationManager.SetSharedLanguageStrings()
            'general
            Me.Text = Application.ProductName
            ' Receives the parsed WordWrapChars resource; Integer.TryParse sets it to zero when
            ' parsing fails.
            Dim _try As Integer
            ' helperConfiguration changes only when the resource parses as an integer; otherwise
            ' it keeps its current value. That value is passed as the second argument to every
            ' MessageAnnotationClass.WordWrap call below.
            If Integer.TryParse(My.Resources.WordWrapChars, _try) Then
                helperConfiguration = _try
            End If

            tabTrial.Text = My.Resources.Trial_Version
            trialBar.Text = My.Resources.Order_Now
            ' Long ribbon captions go through WordWrap with the same helperConfiguration value;
            ' short menu items further down are assigned unwrapped.
            buttonOrderOnline.Text = MessageAnnotationClass.WordWrap(My.Resources.Go_to_Order_Page, helperConfiguration)
            buttonIhaveLicense.Text = MessageAnnotationClass.WordWrap(My.Resources.I_have_a_license, helperConfiguration)

            'columns
            Dim columns = ulist.AllColumns
            ' Single throws unless exactly one column in AllColumns has this AspectName. A missing
            ' or duplicated aspect name jumps to the Catch, and every caption after this point
            ' keeps its previous text.
            columns.Single(Function(col As OLVColumn) col.AspectName = "Name").Text = My.Resources.Name
            columns.Single(Function(col As OLVColumn) col.AspectName = "Publisher").Text = My.Resources.Publisher
            columns.Single(Function(col As OLVColumn) col.AspectName = "Size").Text = My.Resources.Size
            columns.Single(Function(col As OLVColumn) col.AspectName = "Version").Text = My.Resources.Version
            columns.Single(Function(col As OLVColumn) col.AspectName = "InstalledDate").Text = My.Resources.Installed
            columns.Single(Function(col As OLVColumn) col.AspectName = "InstallLocation").Text = My.Resources.Install_Location
            columns.Single(Function(col As OLVColumn) col.AspectName = "WebInformationLink").Text = My.Resources.Web_site
            columns.Single(Function(col As OLVColumn) col.AspectName = "GroupId").Text = My.Resources.Group


            ' These fields hold resource strings for later use. _WorkerConfiguration feeds
            ' lblCommand and btnCQuickInstallLocation, and m_ImporterConfiguration feeds
            ' btnCQuickWeb, further down in this method.
            m_ImporterConfiguration = My.Resources.Web_site
            textComments.WatermarkText = My.Resources.Comments
            descriptorConfiguration = My.Resources.Selected_application
            m_ProducerConfiguration = My.Resources.more_than_one_selected
            _WorkerConfiguration = My.Resources.Install_Location

            'commandbuttons
            commandButton1.Text = My.Resources.Clean_Up
            commandButton2.Text = My.Resources.Cancel

            ' The panel title comes from ConfigurationAnnotationManager.ViewAttr rather than from
            ' My.Resources.
            ExpandablePanel.TitleText = ConfigurationAnnotationManager.ViewAttr()

            'btn
            btnGroups.Text = My.Resources.Move_to_Group
            btnCreateNewGroup.Text = My.Resources.Create_new_group
            buttonCreateGroup2.Text = My.Resources.Create_new_group
            btnRemoveGroup.Text = My.Resources.Remove_group
            ' Reads _WorkerConfiguration, so this line must come after that field is set.
            lblCommand.Text = _WorkerConfiguration

            ' Both states of the size switch show the same Size caption.
            switchSize.OffText = My.Resources.Size
            switchSize.OnText = My.Resources.Size
            ' A leading space is prepended to the localized text.
            buttonLessOrMore.Text = " " & My.Resources.more_than


            'switches
            tabUninstallHistory.Text = My.Resources.UninstallHistory
            ' Each Yes/No switch gets its label plus localized On and Off texts.
            switchUninstallHistory.Text = My.Resources.UninstallHistory
            switchUninstallHistory.OnText = My.Resources.Yes
            switchUninstallHistory.OffText = My.Resources.No

            switchDetectNewApps.Text = My.Resources.Detect_new_apps_automatically
            switchDetectNewApps.OnText = My.Resources.Yes
            switchDetectNewApps.OffText = My.Resources.No

            switchCheckUpdates.Text = My.Resources.Check_for_updates_on_startup
            switchCheckUpdates.OnText = My.Resources.Yes
            switchCheckUpdates.OffText = My.Resources.No


            buttonMove.Text = MessageAnnotationClass.WordWrap(My.Resources.MoveApplication, helperConfiguration)
            buttonMoveCm.Text = My.Resources.MoveApplication
            switchAutosizeColumns.Text = MessageAnnotationClass.WordWrap(My.Resources.AutoFit_Columns_Width, helperConfiguration)
            switchAutosizeColumns.OnText = My.Resources.Yes
            switchAutosizeColumns.OffText = My.Resources.No

            'backup and restore
            ribbonBackup.Text = My.Resources.Backup_and_Restore
            buttonBackupOnRibbon.Text = MessageAnnotationClass.WordWrap(My.Resources.Backup_System_settings, helperConfiguration)
            buttonRestoreRegOnRibbon.Text = MessageAnnotationClass.WordWrap(My.Resources.Restore_Last_Registry_Backup, helperConfiguration)
            buttonRestorePointOnRibbon.Text = MessageAnnotationClass.WordWrap(My.Resources.System_Restore, helperConfiguration)

            'report
            buttonReportOnRibbon.Text = MessageAnnotationClass.WordWrap(My.Resources.Create_report, helperConfiguration)
            buttonHistoryReport.Text = MessageAnnotationClass.WordWrap(My.Resources.Create_report, helperConfiguration)
            buttonSearchOnlineUList.Text = MessageAnnotationClass.WordWrap(My.Resources.Search_Online, helperConfiguration)
            buttonCopyUlist.Text = MessageAnnotationClass.WordWrap(My.Resources.Copy_to_Clipboard, helperConfiguration)
            buttonUhistoryDeleteSelected.Text = My.Resources.Delete_from_Installed_Programs


            'view home
            ribbonReport.Text = My.Resources.Report


            'home
            btnUninstall.Text = MessageAnnotationClass.WordWrap(My.Resources.Uninstall, helperConfiguration)
            ' The wrapped Force Uninstall caption is held in a local variable before being
            ' assigned to the button.
            Dim forceUninst As String = MessageAnnotationClass.WordWrap(My.Resources.Force_Uninstall, helperConfiguration)
            btnForceUninstall.Text = forceUninst
            btnAdvancedDetails.Text = MessageAnnotationClass.WordWrap(My.Resources.Advanced_Details, helperConfiguration)
            btnLargeIconsView.Text = MessageAnnotationClass.WordWrap(My.Resources.Icons, helperConfiguration)

            btnAdvancedDetailsView.Text = MessageAnnotationClass.WordWrap(My.Resources.List_View, helperConfiguration)
            btnAdvancedDetailsView1.Text = My.Resources.Large_icons
            btnAdvancedDetailsView2.Text = My.Resources.Small_icons
            ' Joins two resources with a space, for example the Large icons text followed by the
            ' No Groups text, to label the view without grouping.
            btnAdvancedDetailsView3.Text = My.Resources.Large_icons & " " & My.Resources.No_Groups
            btnAdvancedDetailsView4.Text = My.Resources.Small_icons & " " & My.Resources.No_Groups

            btnRefresh.Text = MessageAnnotationClass.WordWrap(My.Resources.Refresh, helperConfiguration)
            btnFullRefresh.Text = My.Resources.Full_Refresh_Delete_Smarty_Cac
            buttonChangeStyle.Text = My.Resources.Theme
            buttonDoubleClickAction.Text = MessageAnnotationClass.WordWrap(My.Resources.Set_Double_Click_Action, helperConfiguration)
            buttonDblClickForce.Text = My.Resources.Force_Uninstall
            buttonDblClickUninstall.Text = My.Resources.Uninstall

            'help
            buttonHelpTopics.Text = MessageAnnotationClass.WordWrap(My.Resources.Help_Topics, helperConfiguration)
            buttonWeb.Text = MessageAnnotationClass.WordWrap(My.Resources.Web_site, helperConfiguration)
            buttonAbout.Text = MessageAnnotationClass.WordWrap(My.Resources.About, helperConfiguration)
            buttonContact.Text = MessageAnnotationClass.WordWrap(My.Resources.Contact_us, helperConfiguration)

            btnAddManually.Text = MessageAnnotationClass.WordWrap(My.Resources.Add_Application_Manually, helperConfiguration)
            btnIncomplete.Text = MessageAnnotationClass.WordWrap(My.Resources.Incomplete_Uninstallations, helperConfiguration)

            buttonChange.Text = My.Resources.Change
            buttonRepair.Text = My.Resources.Repair

            'options
            switchWinUpdates.Text = My.Resources.Windows_Updates
            switchWinUpdates.OnText = My.Resources.Yes
            switchWinUpdates.OffText = My.Resources.No

            switchHiddenComponents.Text = My.Resources.System_hidden_Components
            switchHiddenComponents.OnText = My.Resources.Yes
            switchHiddenComponents.OffText = My.Resources.No

            'right click 
            btnSearchOnline.Text = MessageAnnotationClass.WordWrap(My.Resources.Search_Online, helperConfiguration)

            btnCopy.Text = MessageAnnotationClass.WordWrap(My.Resources.Copy_to_Clipboard, helperConfiguration)
            btnCPAll.Text = My.Resources.Copy_All
            ' Produces the Force Uninstall text followed by the unattended-mode text in
            ' parentheses.
            btnForceUninstallUnatt.Text = My.Resources.Force_Uninstall & " (" & My.Resources.Force_Uninstall_Unattended_Mod & ")"
            ' btnGroups receives the same Move_to_Group text it was given in the button section
            ' above.
            btnGroups.Text = My.Resources.Move_to_Group
            btnDelEntry.Text = MessageAnnotationClass.WordWrap(My.Resources.Delete_from_Installed_Programs, helperConfiguration)
            btnChangeAppIcon.Text = MessageAnnotationClass.WordWrap(My.Resources.Change_icon, helperConfiguration)

            btnSnapshotInstall.Text = MessageAnnotationClass.WordWrap(My.Resources.Snapshot_Install, helperConfiguration)
            btnSnapshotUninstall.Text = MessageAnnotationClass.WordWrap(My.Resources.Snapshot_Uninstall, helperConfiguration)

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
            buttonStyleCustom.Text = MessageAnnotationClass.WordWrap(My.Resources.Custom_Color_Scheme0, helperConfiguration)
            customMetroTheme.Text = My.Resources.Custom_Color_Scheme0
            ' These theme names are literal strings and are not taken from the resources.
            btnWindows7Blue.Text = "Windows 7"
            btnMetro.Text = "Metro"
            btnVisualStudio2012Light.Text = "Studio"
            ' Builds DotNetBar text markup with Chr(34) quotes. For example, this produces: Studio
            ' <font color="CornflowerBlue"><b>…</b></font>, where the localized Blue text appears
            ' in bold in the named color.
            btnVisualStudio2010Blue.Text = "Studio " & "<font color=" & Chr(34) & "CornflowerBlue" & Chr(34) & ">" & "<b>" & My.Resources.Blue & "</b>" & "</font>"
            btnOffice2010Blue.Text = "Office " & "<font color=" & Chr(34) & "CornflowerBlue" & Chr(34) & ">" & "<b>" & My.Resources.Blue & "</b>" & "</font>"
            btnOffice2010Black.Text = "Office " & "<font color=" & Chr(34) & "Black" & Chr(34) & ">" & "<b>" & My.Resources.Black & "</b>" & "</font>"
            btnOffice2010Silver.Text = "Office " & "<font color=" & Chr(34) & "Silver" & Chr(34) & ">" & "<b>" & My.Resources.Silver & "</b>" & "</font>"
            btnOffice2007Blue.Text = "Office 2007 " & "<font color=" & Chr(34) & "CornflowerBlue" & Chr(34) & ">" & "<b>" & My.Resources.Blue & "</b>" & "</font>"
            btnOffice2007Black.Text = "Office 2007 " & "<font color=" & Chr(34) & "Black" & Chr(34) & ">" & "<b>" & My.Resources.Black & "</b>" & "</font>"
            btnOffice2007Silver.Text = "Office 2007 " & "<font color=" & Chr(34) & "Silver" & Chr(34) & ">" & "<b>" & My.Resources.Silver & "</b>" & "</font>"
            btnFonts.Text = MessageAnnotationClass.WordWrap(My.Resources.Fonts, helperConfiguration)
            btnMenuFont.Text = My.Resources.Menu_Font
            btnListFont.Text = My.Resources.List_Font
            tabTools.Text = My.Resources.Tools
            ' tabView.Text was set to the View string earlier in this method; this later
            ' assignment wins, so the tab shows the Settings string.
            tabView.Text = My.Resources.Settings

            RibbonAdvanced.Text = My.Resources.Advanced_Actions

            tabHelp.Text = My.Resources.Help
            buttonCheckUpdate.Text = My.Resources.Check_for_Updates
            ribbonLinks.Text = My.Resources.Useful_Links
            RibbonAppInfo.Text = My.Resources.Application
            ' The version caption is the localized label, a colon, and the value returned by
            ' RefGlobal.StartConfiguration.
            buttonVersion.Text = My.Resources.Version & ": " & RefGlobal.StartConfiguration()

            'sys tray
            btnCUninstall.Text = My.Resources.Uninstall
            btnCForceUninstall.Text = My.Resources.Force_Uninstall
            btnCRefresh.Text = My.Resources.Refresh
            btnCMoveToGroup.Text = My.Resources.Move_to_Group
            btnCAdvancedDetails.Text = My.Resources.Advanced_Details
            ' The tray's quick items reuse the cached field strings instead of reading the
            ' resources again.
            btnCQuickInstallLocation.Text = _WorkerConfiguration
            btnCQuickSupport.Text = My.Resources.Support_link
            btnCQuickWeb.Text = m_ImporterConfiguration
            btnExcluded.Text = MessageAnnotationClass.WordWrap(My.Resources.Exclude_List, helperConfiguration)

            'options
            btnCPName.Text = My.Resources.Name
            btnCPPublisher.Text = My.Resources.Publisher
            btnCPSize.Text = My.Resources.Size
            btnCPInstallDate.Text = My.Resources.Installed
            btnCPAccessDate.Text = My.Resources.Accessed
            btnCPVersion.Text = My.Resources.Version
            btnCPInstallLocation.Text = My.Resources.Install_Location
            'copy name
            btnCCopy.Text = My.Resources.Copy_to_Clipboard
            btnCPCAll.Text = My.Resources.Copy_All
            btnCPCName.Text = My.Resources.Name
            btnCPCPublisher.Text = My.Resources.Publisher
            btnCPCSize.Text = My.Resources.Size
            btnCPCVersion.Text = My.Resources.Version
            btnCPCInstallDate.Text = My.Resources.Installed
            btnCPCAccessDate.Text = My.Resources.Accessed
            btnCPCInstallLocation.Text = My.Resources.Install_Location

            ' Copies the already wrapped caption from btnSearchOnline, so it must run after that
            ' button's text is set above.
            btnCSearchOnline.Text = btnSearchOnline.Text
            btnCSnapshotUninstall.Text = My.Resources.Snapshot_Uninstall

            cmbSearch.WatermarkText = My.Resources.Search_for_application

            ' In the custom numeric format "0 {0}", the 0 shows the value as a whole number and
            ' {0} is filled with the MB resource. For example, 250 is displayed as 250 followed by
            ' a space and the MB text.
            textTabSearchSize.DisplayFormat = String.Format("0 {0}", My.Resources.MB)


            'advanced
            RibbonLanguage.Text = My.Resources.Language

            'start
            ribbonInfo.OverflowButtonText = ribbonInfo.Text
            buttonStartApp.Text = MessageAnnotationClass.WordWrap(My.Resources.Start_Application, helperConfiguration)
            buttonStartAdd.Text = MessageAnnotationClass.WordWrap(My.Resources.Add, helperConfiguration)
            buttonStartEdit.Text = MessageAnnotationClass.WordWrap(My.Resources.Edit, helperConfiguration)
            buttonStartDelete.Text = MessageAnnotationClass.WordWrap(My.Resources.Remove, helperConfiguration)
            buttonStartRefresh.Text = MessageAnnotationClass.WordWrap(My.Resources.Refresh, helperConfiguration)
            buttonStartSearchOnline.Text = MessageAnnotationClass.WordWrap(My.Resources.Search_Online, helperConfiguration)
            tabStartup.Text = My.Resources.Startup_Manager
            ribbonBarStartup.Text = My.Resources.Startup_Manager

            'metro
            If customMetroTheme.SubItems.Count > 0 Then
                customMetroTheme.SubItems(0).Text = My.Resources.DefaultText
            End If

            ' Runs after every caption has been assigned. Text length varies by language, so each
            ' bar re-measures and lays out its items for the new strings.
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
            ' Any failure above, including a failed column lookup or a missing control, is passed
            ' to the shared handler, and the captions already assigned stay in place.
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves both double-click choices and tells them apart by the sender's Name.
    ''' </summary>
    Private Sub buttonDblClickOpenDetails_Click(sender As Object, e As EventArgs) Handles buttonDblClickForce.Click, buttonDblClickUninstall.Click
        Try
            ' DirectCast throws if the sender is not a ButtonItem, and that exception reaches the
            ' Catch below.
            Dim button As ButtonItem = DirectCast(sender, ButtonItem)
            ' 0 is the default, which selects the Uninstall choice. Only a click on
            ' buttonDblClickForce changes it to 1.
            Dim var As Int16 = 0
            If button.Name = Me.buttonDblClickForce.Name Then var = 1
            ' Saves the choice under the DoubleClickAction key in the GeneralSettings group.
            TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.GeneralSettings, "DoubleClickAction", var)
            ' The same value is kept in m_ResolverConfiguration, so the form's field matches the
            ' saved setting.
            Me.m_ResolverConfiguration = var
        Catch ex As Exception
            ' Errors from saving or casting go to the same shared handler, and the form's field
            ' stays unchanged.
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

End Class
End Namespace
