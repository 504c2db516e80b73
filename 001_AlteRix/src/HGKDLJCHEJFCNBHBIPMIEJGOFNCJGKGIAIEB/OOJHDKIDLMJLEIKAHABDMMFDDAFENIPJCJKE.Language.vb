' Applies localized captions from the project's string resources to the main form's ribbon tabs,
' bars, buttons, switches, list columns and context-menu items, all inside one method of this
' partial form class. It first calls
' AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.EGPJFGFHKAOAEIPIKNGGHLALACFLKOHBJBMK, then reads a number
' from the WordWrapChars resource into JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ and passes it, with
' the resource text, to AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB
' for most ribbon button captions. Some captions are cached in string fields, and later lines read
' those fields or other controls' fresh text, so the order of assignments matters. Once every
' caption is set, the ribbon bars recompute their layout. Any exception goes to a shared handler
' and stops the remaining steps.
Imports System.Drawing
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports System.Windows.Forms

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits MetroAppForm
    ''' <summary>
    ''' Relabels the form in a single pass inside one Try block. A failure at any step skips every
    ''' later assignment, and the RecalcLayout calls at the end are skipped too. Controls set before
    ''' the failure keep their new text, and the rest keep their earlier captions.
    ''' </summary>
    Private Sub HAPIBJBDMAMHCHCOCOCCCDKCDAAHECCLINAF()
        Try
            ' This call runs before any caption is read. If it throws, control goes straight to
            ' the handler and no control on the form gets localized text.
            AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.EGPJFGFHKAOAEIPIKNGGHLALACFLKOHBJBMK()

            ' Application.ProductName comes from the assembly's product attribute, not from the
            ' resource file, so the window title is the same in every language.
            Text = Application.ProductName

            ' If the resource is not a valid integer, the field keeps whatever value it held
            ' before this method ran. For example, "40" or " 40 " stores 40, while "40.5" or
            ' "forty" leaves it unchanged.
            Dim wordwrapchars As Integer
            If Integer.TryParse(My.Resources.WordWrapChars, wordwrapchars) Then
                JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ = wordwrapchars
            End If

            tabTrial.Text = My.Resources.Trial_Version
            trialBar.Text = My.Resources.Order_Now
            ' Most ribbon buttons take their caption from BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB,
            ' called with the resource string and the width stored just above. Captions set
            ' directly from My.Resources skip that call.
            buttonOrderOnline.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Go_to_Order_Page, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonIhaveLicense.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.I_have_a_license, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            ' Single requires exactly one column in ulist.AllColumns with this AspectName. If
            ' there is none or more than one, it throws, so every label below is skipped and the
            ' handler runs. AllColumns is used rather than only the visible columns, so hidden
            ' columns get translated too.
            ulist.AllColumns.Single(Function(col) col.AspectName = "Name").Text = My.Resources.Name
            ulist.AllColumns.Single(Function(col) col.AspectName = "Publisher").Text = My.Resources.Publisher
            ulist.AllColumns.Single(Function(col) col.AspectName = "Size").Text = My.Resources.Size
            ulist.AllColumns.Single(Function(col) col.AspectName = "Version").Text = My.Resources.Version
            ulist.AllColumns.Single(Function(col) col.AspectName = "InstalledDate").Text = My.Resources.Installed
            ulist.AllColumns.Single(Function(col) col.AspectName = "InstallLocation").Text = My.Resources.Install_Location
            ulist.AllColumns.Single(Function(col) col.AspectName = "WebInformationLink").Text = My.Resources.Web_site
            ulist.AllColumns.Single(Function(col) col.AspectName = "GroupId").Text = My.Resources.Group
            ' This text is cached in FINOLIHDAJDOGIOICNLAOALFJMGGGEKCLGEA and read back for
            ' btnCQuickWeb further down, so this line must stay above that one.
            FINOLIHDAJDOGIOICNLAOALFJMGGGEKCLGEA = My.Resources.Web_site
            textComments.WatermarkText = My.Resources.Comments
            ' These two phrases are only stored in fields here. No control in this method shows
            ' them.
            NCNJHPHDHOHONMFJPJBDMCMKPFEKLGPMELPE = My.Resources.Selected_application
            CNCMIFPHNMKOPOGIOLJCCPOAKDGCDCOFEKJM = My.Resources.more_than_one_selected
            ' KJOLHJDADPDLBJHDDLIPMFIMKBGBIJIOKFGI must be set before lblCommand and
            ' btnCQuickInstallLocation copy it a few steps later. If it is moved below them, they
            ' show its earlier value instead.
            KJOLHJDADPDLBJHDDLIPMFIMKBGBIJIOKFGI = My.Resources.Install_Location
            commandButton1.Text = My.Resources.Clean_Up
            commandButton2.Text = My.Resources.Cancel

            ' The panel title comes from a method rather than a resource, so it can hold text
            ' built at run time.
            ExpandablePanel.TitleText = AEEFCMMHHJHIKEFIICCAFDPCNCOACAONLGIC.PLLAHBILKCGGCPFFDOJMKAHAKKMFAKHFKPFJ()

            btnGroups.Text = My.Resources.Move_to_Group
            btnCreateNewGroup.Text = My.Resources.Create_new_group
            buttonCreateGroup2.Text = My.Resources.Create_new_group
            btnRemoveGroup.Text = My.Resources.Remove_group


            lblCommand.Text = KJOLHJDADPDLBJHDDLIPMFIMKBGBIJIOKFGI
            ' Both switch states show the same Size caption, so the label does not change when the
            ' switch is toggled.
            switchSize.OffText = My.Resources.Size
            switchSize.OnText = My.Resources.Size
            ' The leading space is part of the caption and separates the text from whatever the
            ' button draws before it.
            buttonLessOrMore.Text = $" {My.Resources.more_than}"

            tabUninstallHistory.Text = My.Resources.UninstallHistory
            switchUninstallHistory.Text = My.Resources.UninstallHistory
            ' Each on/off switch below takes the shared Yes and No resources for its two states.
            ' Only its main Text differs.
            switchUninstallHistory.OnText = My.Resources.Yes
            switchUninstallHistory.OffText = My.Resources.No

            switchDetectNewApps.Text = My.Resources.Detect_new_apps_automatically
            switchDetectNewApps.OnText = My.Resources.Yes
            switchDetectNewApps.OffText = My.Resources.No
            switchCheckUpdates.Text = My.Resources.Check_for_updates_on_startup
            switchCheckUpdates.OnText = My.Resources.Yes
            switchCheckUpdates.OffText = My.Resources.No
            buttonMove.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.MoveApplication, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonMoveCm.Text = My.Resources.MoveApplication
            switchAutosizeColumns.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.AutoFit_Columns_Width, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            switchAutosizeColumns.OnText = My.Resources.Yes
            switchAutosizeColumns.OffText = My.Resources.No

            ribbonBackup.Text = My.Resources.Backup_and_Restore
            buttonBackupOnRibbon.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Backup_System_settings, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonRestoreRegOnRibbon.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Restore_Last_Registry_Backup, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonRestorePointOnRibbon.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.System_Restore, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonReportOnRibbon.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Create_report, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonHistoryReport.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Create_report, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonSearchOnlineUList.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Search_Online, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonCopyUlist.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Copy_to_Clipboard, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonUhistoryDeleteSelected.Text = My.Resources.Delete_from_Installed_Programs
            ribbonReport.Text = My.Resources.Report


            btnUninstall.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Uninstall, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            ' The processed text is held in a local and then assigned. The unprocessed
            ' Force_Uninstall string is reused later for buttonDblClickForce and
            ' btnCForceUninstall.
            Dim s As String = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Force_Uninstall, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnForceUninstall.Text = s
            btnAdvancedDetails.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Advanced_Details, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnLargeIconsView.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Icons, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnAdvancedDetailsView.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.List_View, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnAdvancedDetailsView1.Text = My.Resources.Large_icons
            btnAdvancedDetailsView2.Text = My.Resources.Small_icons
            ' The No-groups variants are built by joining two resources with a space, e.g.
            ' Large_icons "Large icons" and No_Groups "No groups" give "Large icons No groups".
            ' Word order is fixed in code, whatever the language.
            btnAdvancedDetailsView3.Text = My.Resources.Large_icons & " " & My.Resources.No_Groups
            btnAdvancedDetailsView4.Text = My.Resources.Small_icons & " " & My.Resources.No_Groups
            btnRefresh.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Refresh, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnFullRefresh.Text = My.Resources.Full_Refresh_Delete_Smarty_Cac
            buttonChangeStyle.Text = My.Resources.Theme
            buttonDoubleClickAction.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Set_Double_Click_Action, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonDblClickForce.Text = My.Resources.Force_Uninstall
            buttonDblClickUninstall.Text = My.Resources.Uninstall
            buttonHelpTopics.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Help_Topics, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonWeb.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Web_site, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonAbout.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.About, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonContact.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Contact_us, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnAddManually.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Add_Application_Manually, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnIncomplete.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Incomplete_Uninstallations, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)

            buttonChange.Text = My.Resources.Change
            buttonRepair.Text = My.Resources.Repair
            switchWinUpdates.Text = My.Resources.Windows_Updates
            switchWinUpdates.OnText = My.Resources.Yes
            switchWinUpdates.OffText = My.Resources.No

            switchHiddenComponents.Text = My.Resources.System_hidden_Components
            switchHiddenComponents.OnText = My.Resources.Yes
            switchHiddenComponents.OffText = My.Resources.No
            btnSearchOnline.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Search_Online, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnCopy.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Copy_to_Clipboard, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnCPAll.Text = My.Resources.Copy_All
            ' Produces "<Force_Uninstall> (<Force_Uninstall_Unattended_Mod>)", e.g. "Force
            ' Uninstall (Unattended mode)". The parentheses are literal and not part of either
            ' resource.
            btnForceUninstallUnatt.Text = My.Resources.Force_Uninstall & " (" & My.Resources.Force_Uninstall_Unattended_Mod & ")"
            btnGroups.Text = My.Resources.Move_to_Group
            btnDelEntry.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Delete_from_Installed_Programs, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnChangeAppIcon.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Change_icon, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnSnapshotInstall.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Snapshot_Install, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnSnapshotUninstall.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Snapshot_Uninstall, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            RibbonInstall.Text = My.Resources.Install
            RibbonUninstall.Text = My.Resources.Uninstall
            ribbonGroup.Text = My.Resources.Groups
            ribbonInfo.Text = My.Resources.Information
            tabHome.Text = My.Resources.Actions
            ' tabView is assigned again further down with the Settings text, and because that runs
            ' later it decides the tab's final caption.
            tabView.Text = My.Resources.View
            RibbonIcons.Text = My.Resources.Icons
            RibbonMouse.Text = My.Resources.Settings
            RibbonViews.Text = My.Resources.View
            RibbonThemes.Text = My.Resources.Theme
            buttonStyleCustom.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Custom_Color_Scheme0, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            customMetroTheme.Text = My.Resources.Custom_Color_Scheme0
            ' These three theme captions are fixed literals and are not translated.
            btnWindows7Blue.Text = "Windows 7"
            btnMetro.Text = "Windows 8"
            btnVisualStudio2012Light.Text = "Studio"
            ' DotNetBar renders this markup in button text, so only the colour word is coloured
            ' and bold. Doubled quotes are VB's escape inside the interpolated string. For
            ' example, Blue "Blue" yields Studio <font color="CornflowerBlue"><b>Blue</b></font>.
            btnVisualStudio2010Blue.Text = $"Studio <font color=""CornflowerBlue""><b>{My.Resources.Blue}</b></font>"
            btnOffice2010Blue.Text = $"Office 2010 <font color=""CornflowerBlue""><b>{My.Resources.Blue}</b></font>"
            btnOffice2010Black.Text = $"Office 2010 <font color=""Black""><b>{My.Resources.Black}</b></font>"
            btnOffice2010Silver.Text = $"Office 2010 <font color=""Silver""><b>{My.Resources.Silver}</b></font>"
            btnOffice2007Blue.Text = $"Office 2007 <font color=""CornflowerBlue""><b>{My.Resources.Blue}</b></font>"
            btnOffice2007Black.Text = $"Office 2007 <font color=""Black""><b>{My.Resources.Black}</b></font>"
            btnOffice2007Silver.Text = $"Office 2007 <font color=""Silver""><b>{My.Resources.Silver}</b></font>"
            btnFonts.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Fonts, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            btnMenuFont.Text = My.Resources.Menu_Font
            btnListFont.Text = My.Resources.List_Font
            tabTools.Text = My.Resources.Tools
            ' Runs after the earlier tabView assignment, so the tab ends up showing the Settings
            ' resource.
            tabView.Text = My.Resources.Settings
            RibbonAdvanced.Text = My.Resources.Advanced_Actions
            tabHelp.Text = My.Resources.Help
            buttonCheckUpdate.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Check_for_Updates, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)

            ribbonLinks.Text = My.Resources.Useful_Links


            RibbonAppInfo.Text = My.Resources.Application
            ' The version number comes from a method call and is appended after the translated
            ' label and ": ".
            buttonVersion.Text = My.Resources.Version & ": " & MCKNONJHCBHJPKMKNAJCPJIKIGLIJFKMMNOP.CADECOEEGCADKIJKGDCDAJAKPFFHNDJECAED()
            btnCUninstall.Text = My.Resources.Uninstall
            btnCForceUninstall.Text = My.Resources.Force_Uninstall
            btnCRefresh.Text = My.Resources.Refresh
            btnCMoveToGroup.Text = My.Resources.Move_to_Group
            btnCAdvancedDetails.Text = My.Resources.Advanced_Details
            ' Reads the field cached above, so the context-menu item matches lblCommand.
            btnCQuickInstallLocation.Text = KJOLHJDADPDLBJHDDLIPMFIMKBGBIJIOKFGI
            btnCQuickSupport.Text = My.Resources.Support_link
            ' Uses the cached Web_site text stored earlier in this method.
            btnCQuickWeb.Text = FINOLIHDAJDOGIOICNLAOALFJMGGGEKCLGEA

            btnExcluded.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Exclude_List, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)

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
            ' Copies the text already produced for btnSearchOnline, including the processing
            ' applied there. It must therefore stay after that assignment.
            btnCSearchOnline.Text = btnSearchOnline.Text

            btnCSnapshotUninstall.Text = My.Resources.Snapshot_Uninstall

            cmbSearch.WatermarkText = My.Resources.Search_for_application
            ' The format "0" shows the size value as a whole number with no decimal places. The MB
            ' unit is a separate label.
            textTabSearchSize.DisplayFormat = "0"
            labelSearchMB.Text = My.Resources.MB
            RibbonLanguage.Text = My.Resources.Language

            ' Copies the translated ribbonInfo caption set earlier, so the overflow button matches
            ' the bar's own caption.
            ribbonInfo.OverflowButtonText = ribbonInfo.Text
            buttonStartApp.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Start_Application, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonStartAdd.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Add, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonStartEdit.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Edit, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonStartDelete.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Remove, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonStartRefresh.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Refresh, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)
            buttonStartSearchOnline.Text = AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BELNLBMCJMLIELFJIACHEKPHGMALKPLAENAB(My.Resources.Search_Online, JADHCIIDHHPLMKAIEHKCLPDFGAHCMOGBMBLJ)

            tabStartup.Text = My.Resources.Startup_Manager
            ribbonBarStartup.Text = My.Resources.Startup_Manager
            ' The count check keeps SubItems(0) from failing when the custom theme item has no
            ' children. Without it, the error would skip the layout recalculation below.
            If customMetroTheme.SubItems.Count > 0 Then
                customMetroTheme.SubItems(0).Text = My.Resources.DefaultText
            End If

            ' Captions changed length above, so each ribbon bar and the trial bar recompute their
            ' item layout. This block must come after all text assignments.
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
            ' Every exception raised in the method lands here. Nothing is retried, and no default
            ' captions are restored.
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

    End Sub
End Class
End Namespace
