' Handles several main-form tasks: switching the UI language, checking for updates on a background
' worker, refreshing the bottom detail panel for the current selection, applying saved fonts, and
' saving state when the form closes. The language handler rewrites culture-dependent titles on the
' lists, groups, tabs and menus, and then reloads the rest of the UI. The update check runs in
' three steps: CheckForUpdate disables the update controls, UpdateWorkerDoWork stores the result
' and the automatic flag in modelListener, and UpdateWorkerDoWorkCompleted re-enables the controls
' and reports the result. SetBottomBarText and CheckSaveComments share _OrderListener to decide
' whether edited comments are saved on close.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.Threading
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports Sentry.Protocol
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Numbers editing"

    Private Sub comboLanguage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboLanguage.SelectedIndexChanged
        Try
            ' Changes made while m_CandidateListener is False are ignored, so selection changes
            ' that happen before it is set do not switch the language.
            If m_CandidateListener = False Then Return
            ' ok, change language
            Dim lang = CType(comboLanguage.SelectedItem, DevComponents.DotNetBar.ComboBoxItem).Tag.ToString()
            ' GetCultureInfo throws for an unknown tag. The Catch below reports it, and the
            ' Finally still resets the cursor.
            Dim culture As CultureInfo = CultureInfo.GetCultureInfo(lang)
            ' Picking the language that is already active exits here, so nothing is saved or
            ' rebuilt. The Finally block still resets the cursor.
            If culture.Equals(MethodSerializer.AwakeRecord()) Then Return
            ' The thread UI culture is set before anything else, so every My.Resources lookup
            ' below returns text in the new language.
            Thread.CurrentThread.CurrentUICulture = culture
            FacadeCollection.SaveUiLanguage(culture)
            MethodSerializer.AddUninstallCommandToContextMenu(True)
            MethodSerializer.FillRecord(culture)
            SetUninstallHistoryListColumnTitles()
            ' reload list columns
            startlist.AllColumns.Clear()

            ' reload apps group titles
            For Each grp In TestCollectionDescriptor.Groups
                ' Groups with no localized name are skipped, so their old titles stay as they are.
                Dim groupTitle = TestCollectionDescriptor.GetGroupTitleById(grp.Id)
                If Not String.IsNullOrEmpty(groupTitle.Name) Then
                    grp.Title = groupTitle.ConnectMethod()
                    grp.Name = groupTitle.Name
                    ' The same group id is used to find the matching tab, the group filter button
                    ' and the move-to-group menu item. SingleOrDefault throws if two items share
                    ' an id, and the outer Catch handles that.
                    Dim tabItem = superTab.Tabs.OfType(Of DevComponents.DotNetBar.SuperTabItem)().SingleOrDefault(Function(i) i.Name = grp.Id)
                    If tabItem IsNot Nothing Then
                        tabItem.Text = grp.Name
                    End If
                    Dim groupItem = btnGroups.SubItems.OfType(Of DevComponents.DotNetBar.ButtonItem)().SingleOrDefault(Function(i) i.Name = grp.Id)
                    If groupItem IsNot Nothing Then
                        groupItem.Text = grp.Name
                    End If
                    Dim moveItem = btnCMoveToGroup.SubItems.OfType(Of DevComponents.DotNetBar.ButtonItem)().SingleOrDefault(Function(i) i.Name = grp.Id)
                    If moveItem IsNot Nothing Then
                        moveItem.Text = grp.Name
                    End If
                End If
            Next
            CheckIfAllGroupsAreVisible()

            ' The order matters here. LoadUiLanguage and ShowDays rebuild the text and columns
            ' first, then the counters and default filter are reapplied, and only then are the
            ' ribbons laid out and repainted.
            LoadUiLanguage()
            ShowDays(False, False, Nothing) ' reload columns
            UpdateCounters()

            SetDefaultFilter(True)
            ' After the language changes, the tab selection is reset to comparatorListener.
            superTab.SelectedTab = comparatorListener
            ribbonSettings.PerformLayout()
            ribbonGeneral.PerformLayout()
            topRibbon.Refresh()

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' This runs on every exit, including the early Returns above, so a wait cursor set
            ' elsewhere is never left showing.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

#End Region

#Region "List"


    ''' <summary>
    ''' Each history-list column is found by its AspectName, ignoring case, and its header is set
    ''' from the current resources. If a column is missing it is skipped. If an AspectName appears
    ''' twice, SingleOrDefault throws and the Catch handles it.
    ''' </summary>
    Private Sub SetUninstallHistoryListColumnTitles()
        Try
            ' set the column titles
            Dim col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Name", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.Name
            col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("UninstallDate", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.UninstallDate
            col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Publisher", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.Publisher
            col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("WebInformationLink", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.Web_site
            col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("Version", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.Version
            col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("InstalledDate", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.Installed
            col = uhistorylist.AllColumns.SingleOrDefault(Function(c) c.AspectName.Equals("InstallLocation", StringComparison.InvariantCultureIgnoreCase))
            If col IsNot Nothing Then col.Text = My.Resources.Install_Location

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Update"

    ''' <summary>
    ''' A check is ignored while the worker is missing or already busy. This prevents two checks at
    ''' once, because the three controls disabled here are turned back on only in the completion
    ''' handler.
    ''' </summary>
    Private Sub CheckForUpdate(Optional isAutomaticCheck As Boolean = False)

        If m_UtilsListener Is Nothing OrElse m_UtilsListener.IsBusy Then Return

        buttonVersion.Enabled = False
        buttonCheckUpdate.Enabled = False
        switchCheckUpdates.Enabled = False
        ' The flag passes to DoWork through e.Argument. A manual check passes False, and the
        ' completion handler then shows a toast even when no update is found.
        m_UtilsListener.RunWorkerAsync(isAutomaticCheck)
    End Sub

    ''' <summary>
    ''' This runs on the worker thread. The result goes back through e.Result, and the automatic
    ''' flag is stored in modelListener so the completion handler can read it.
    ''' </summary>
    Private Sub UpdateWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Dim updateParamSerializer = ContainerWrapperProperty.CheckForUpdate()
        e.Result = updateParamSerializer
        modelListener = CBool(e.Argument)
    End Sub

    Private Sub UpdateWorkerDoWorkCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Try
            ' The completion handler sets the thread UI culture to the saved culture first, so the
            ' toast and button text below use the chosen language.
            Thread.CurrentThread.CurrentUICulture = MethodSerializer.AwakeRecord()
            Dim f = New Action(Sub()
                                   buttonVersion.Enabled = True
                                   buttonCheckUpdate.Enabled = True
                                   switchCheckUpdates.Enabled = True
                               End Sub)

            ' A null result or one whose StopRecord is False means no update. If DoWork threw,
            ' reading e.Result raises an exception instead, and the Catch re-enables the buttons.
            If e.Result Is Nothing OrElse Not DirectCast(e.Result, ParamSerializer).StopRecord Then
                ' For an automatic check, "no updates" is silent; a toast is shown only for a
                ' manual check.
                If Not modelListener Then
                    PoolCollectionDescriptor.ShowInfoToast(ulist, My.Resources.No_updates_available_Please_ch, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, Nothing, 3000)
                End If
                f.Invoke()
            Else
                ' is new update available
                Dim updateParamSerializer = DirectCast(e.Result, ParamSerializer)
                ' If the check was automatic, or a slide panel is already open, the update is only
                ' announced. A toast is shown and the version button is relabeled with Tag = True,
                ' and the update form is not opened.
                If modelListener OrElse SlidePanel.IsOpen Then
                    PoolCollectionDescriptor.ShowInfoToast(ulist, My.Resources.New_version_is_available + Environment.NewLine + String.Format(My.Resources.Click_Check_for_Update_button, My.Resources.Update), DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, Nothing, 3000)
                    f.Invoke()
                    buttonVersion.Text = My.Resources.New_version_is_available + " " + My.Resources.Click_here_to_update
                    buttonCheckUpdate.Text = My.Resources.Update
                    buttonVersion.Tag = True
                    buttonVersion.Refresh()
                Else
                    ' The update form is shown in the slide panel only for a manual check when no
                    ' panel is open.
                    ShowFormInsideSlide(New PrototypeCollectionDescriptor(updateParamSerializer), False, 700)
                End If
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            buttonVersion.Enabled = True
            buttonCheckUpdate.Enabled = True
            switchCheckUpdates.Enabled = True
        End Try
    End Sub

#End Region

    Private Sub buttonCheckUpdate_Click(sender As Object, e As EventArgs) Handles buttonCheckUpdate.Click
        Try
            CheckForUpdate(False)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The shutdown order is deliberate. Watching and loading are stopped first, then any slide
    ''' form is closed, pending comments are saved, and list and form state are written. Only after
    ''' all that can the thank-you dialog appear.
    ''' </summary>
    Private Sub frmUninstall_FormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            If m_AttrListener IsNot Nothing Then
                m_AttrListener.StopWatch()
            End If
            cancelLoadListener = True
            ForceCloseOfAnalysisWindow()
            If _TaskListener IsNot Nothing AndAlso _TaskListener.IsBusy Then
                _TaskListener.CancelAsync()
            End If

            CheckSaveComments()

            ' When MappingItemStrategy.ContainsNoCase reports that the selected tab name contains
            ' "recent", the sort stored in m_GetterListener is put back on ulist before it is
            ' saved. The null-conditional passes Nothing when no tab is selected.
            If MappingItemStrategy.ContainsNoCase(superTab.SelectedTab?.Name, "recent") Then
                ulist.PrimarySortColumn = m_GetterListener.WriteCollection
                ulist.PrimarySortOrder = m_GetterListener.EnableCollection
            End If
            WrapperWrapperDeSerializer.SaveListViewState(ulist)
            ' The history list's layout is saved only when _AnnotationListener is set.
            If _AnnotationListener Then
                WrapperWrapperDeSerializer.SaveListViewState(uhistorylist)
            End If

            WrapperWrapperDeSerializer.SaveFormState(Me)

            ' The dialog is considered only when the user closes the form, _WorkerListener is
            ' False, and the trial tab is not selected. Closes by Windows shutdown or by code skip
            ' it.
            If e.CloseReason = CloseReason.UserClosing AndAlso Not _WorkerListener AndAlso superTab.SelectedTab IsNot tabTrial Then
                ' on closing of the app, show a dialog to the user if thanks you page was not visited in the last month or so
                Dim dtStr As String = ServiceCollectionDescriptor.GetSetting(0, String.Format("DoNotShowThankYou_{0}_Date", Application.ProductVersion))
                Dim dtSeconds As Long
                Dim dt As DateTimeOffset? = Nothing
                ' The stored value is Unix seconds. If it is empty or does not parse, dt stays
                ' Nothing, so the suppression check below fails and the dialog is shown.
                If Long.TryParse(dtStr, dtSeconds) Then
                    dt = DateTimeOffset.FromUnixTimeSeconds(dtSeconds)
                End If
                Dim doNotShowThankYou As Boolean = ServiceCollectionDescriptor.GetSetting(0, String.Format("DoNotShowThankYou_{0}", Application.ProductVersion)) = "True"
                ' Suppression needs both the per-version flag "True" and a stored date still later
                ' than now. Once that date has passed, the flag is reset below and the dialog
                ' shows again.
                If doNotShowThankYou AndAlso dt.HasValue AndAlso dt.Value > DateTimeOffset.UtcNow Then
                    Exit Sub
                End If
                If doNotShowThankYou Then
                    ' reset the flag
                    ServiceCollectionDescriptor.SaveSetting(0, String.Format("DoNotShowThankYou_{0}", Application.ProductVersion), False)
                End If

                Using diag As New [Global]
                    diag.ShowDialog(Me)
                End Using
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, sync:=True)
        End Try
    End Sub

    ''' <summary>
    ''' If the slide panel holds a SingletonWrapperDeSerializer, it is ended through
    ''' EndAnalyzeCloseWindow. Otherwise any single form in the panel is closed. If more than one
    ''' control of the type matches, SingleOrDefault throws and the Catch handles it.
    ''' </summary>
    Private Sub ForceCloseOfAnalysisWindow()
        Try
            If SlidePanel.IsOpen Then
                Dim createForm As SingletonWrapperDeSerializer = SlidePanel.Controls.OfType(Of SingletonWrapperDeSerializer)().SingleOrDefault()
                If createForm IsNot Nothing Then
                    createForm.EndAnalyzeCloseWindow(True)
                Else
                    Dim showForm = SlidePanel.Controls.OfType(Of Form)().SingleOrDefault()
                    If showForm IsNot Nothing Then
                        MethodSerializer.CloseForm(showForm, True)
                    End If
                End If
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CheckSaveComments()
        ' Comments are pushed through textComments_Leave only when an app is current and
        ' _OrderListener is True. SetBottomBarText clears that flag whenever it reloads the box.
        If InterruptMethod Is Nothing OrElse _OrderListener = False Then Return
        textComments_Leave(textComments, New EventArgs())
    End Sub


    Private Sub ShowExclusions(Optional showFileExclusions As Boolean = False)
        ShowFormInsideSlide(New ContainerSingletonProducer(showFileExclusions), False, 700)
    End Sub

    Private Sub btnExcluded_Click(sender As Object, e As EventArgs) Handles btnExcluded.Click
        Try
            ShowExclusions()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonHelpTopics_Click(sender As Object, e As EventArgs) Handles buttonHelpTopics.Click
        ' A local help file is opened if it exists. Otherwise the support web page is opened
        ' instead.
        If ListenerSingletonConsumer.PathExists("AlteRix4.pdf") Then
            ListenerSingletonConsumer.RunFile("AlteRix4.pdf")
            Return
        End If
        IndexerItem.ExecuteLink("http://www.vendor-site.example/support.html")
    End Sub

    Private Sub lblWebLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblWebLink.LinkClicked
        IndexerItem.ExecuteLink(lblWebLink.Text)
    End Sub

    Private Sub SetBottomBarText()
        ' The flag is cleared before textComments is overwritten. This stops CheckSaveComments
        ' from treating the reloaded text as a user edit until the flag is set again.
        _OrderListener = False

        ' The comment box, app label, logo and path box are shown only when exactly one item is
        ' selected. Otherwise they are hidden, and their contents are reset just below.
        textComments.Visible = ulist.SelectedObjects.Count = 1
        labelAppName.Visible = textComments.Visible
        picLogo.Visible = textComments.Visible
        txtCommand.Visible = textComments.Visible
        textComments.Text = String.Empty
        txtCommand.ButtonCustom.Text = "..."
        txtCommand.ButtonCustom.Enabled = True
        labelAppName.Text = String.Empty

        If ulist.SelectedObjects.Count = 1 Then
            textComments.Text = InterruptMethod.Comments
            If ExpandablePanel.Expanded Then
                ExpandablePanel.TitleStyle.MarginLeft = ThreadDeSerializer.ScaleIntToCurrentDpi(5)
                ExpandablePanel.TitleText = m_PoolListener
                labelAppName.Text = InterruptMethod.Name
                ' Long names are cut to 60 characters plus "...". A 75-character name, for
                ' example, becomes 63 characters.
                If labelAppName.Text.Length > 60 Then
                    labelAppName.Text = labelAppName.Text.Substring(0, 60) + "..."
                End If
                ExpandablePanel.TitleStyle.BackgroundImage = Nothing
                Dim moved = IsMovedApp(InterruptMethod)
                ' For a moved app, the path box shows the original location, an arrow, and the
                ' target that Broadcaster.GetTarget resolves. _DecoratorListener chooses between
                ' the two arrow styles.
                txtCommand.Text = If(moved, InterruptMethod.InstallLocation & If(_DecoratorListener, " ➤ ", " <--> ") & Broadcaster.GetTarget(InterruptMethod.InstallLocation), InterruptMethod.InstallLocation)
                lblWebLink.Text = InterruptMethod.WebInformationLink
                lblWebLink.Visible = Not String.IsNullOrEmpty(InterruptMethod.WebInformationLink)
                ' If the path is empty or the app is broken, the button offers to select a valid
                ' path. Windows Update entries and modern apps get the label, but the button is
                ' disabled.
                If txtCommand.Text = String.Empty OrElse InterruptMethod.IsBroken Then
                    txtCommand.ButtonCustom.Text = My.Resources.Select_valid_path
                    txtCommand.ButtonCustom.Enabled = Not InterruptMethod.IsWindowsUpdate AndAlso Not InterruptMethod.IsModernApp
                End If
            Else
                ExpandablePanel.TitleStyle.MarginLeft = ThreadDeSerializer.ScaleIntToCurrentDpi(24)
                ' When the panel is collapsed, the app icon becomes the title background, shifted
                ' right by 5 DPI-scaled pixels. _PrototypeListener is used when the app has no
                ' 16-pixel icon.
                ExpandablePanel.TitleStyle.BackgroundImage = If(InterruptMethod.Icon16 Is Nothing, _PrototypeListener, BridgeSingletonProducer.ShiftRight(InterruptMethod.Icon16, ThreadDeSerializer.ScaleIntToCurrentDpi(5)))
                ExpandablePanel.TitleStyle.BackgroundImagePosition = DevComponents.DotNetBar.eBackgroundImagePosition.CenterLeft
                Dim text As String

                Dim name = InterruptMethod.Name
                Dim version = InterruptMethod.Version
                Dim size = InterruptMethod.FormattedSize
                Dim link As String = String.Empty
                If Not String.IsNullOrEmpty(InterruptMethod.WebInformationLink) Then
                    link = "<a href=""" & InterruptMethod.WebInformationLink & """ title=""" & InterruptMethod.WebInformationLink & """>" & m_TestListener & "</a>"
                End If
                ' The title is built as markup. Size is included only when it is neither empty nor
                ' the "n/a" resource, so with size "12 MB" the bold part reads name, size,
                ' version, and without it, name and version.
                text = "<div><b>" & name & "&nbsp;&nbsp;&nbsp;" & If(size <> String.Empty AndAlso size <> My.Resources.n_a, size & "&nbsp;&nbsp;&nbsp;", String.Empty) & version & "</b>&nbsp;&nbsp;&nbsp;" & link
                ExpandablePanel.TitleText = text & "&nbsp;&nbsp;&nbsp;" & InterruptMethod.Comments & "</div>"
            End If
        ElseIf ulist.SelectedObjects.Count > 1 Then
            txtCommand.ButtonCustom.Enabled = False
            ExpandablePanel.TitleStyle.BackgroundImage = Nothing
            ' With several items selected, the title shows the count. For example, three selected
            ' gives "<m_PoolListener>: <m_GlobalListener> (3)".
            ExpandablePanel.TitleText = String.Format("{0}: {1} ({2})", m_PoolListener, m_GlobalListener, ulist.SelectedObjects.Count)
        Else
            ExpandablePanel.TitleStyle.BackgroundImage = Nothing
            ExpandablePanel.TitleText = String.Format("{0}: {1}", m_PoolListener, FacadeCollection.RemoveItem)
        End If

        ' With no selection or several, the path box shows FacadeCollection.RemoveItem and the web
        ' link is hidden. This replaces the values reset at the top.
        If ulist.SelectedObjects.Count > 1 OrElse ulist.SelectedObjects.Count = 0 Then
            txtCommand.Text = FacadeCollection.RemoveItem
            lblWebLink.Visible = False
        End If
    End Sub

    Private Function IsMovedApp(app As SmartyApp) As Boolean
        ' An app counts as moved only if it has an install location, the "Junctions" setting for
        ' its key is "1", and Broadcaster.Exists accepts the location. AndAlso skips the setting
        ' and disk checks when the location is empty.
        Return Not String.IsNullOrEmpty(app.InstallLocation) AndAlso ServiceCollectionDescriptor.GetSetting("Junctions", app.Key) = "1" AndAlso Broadcaster.Exists(app.InstallLocation)
    End Function

    Private Sub ExpandablePanel_ExpandedChanged(sender As Object, e As DevComponents.DotNetBar.ExpandedChangeEventArgs) Handles ExpandablePanel.ExpandedChanged
        Try
            ' Expanding or collapsing the panel switches between the detailed and the one-line
            ' layout, so the text is rebuilt. This happens only once m_CandidateListener is set.
            If m_CandidateListener = False Then Return
            SetBottomBarText()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ExpandablePanel_MarkupLinkClick(sender As Object, e As DevComponents.DotNetBar.MarkupLinkClickEventArgs) Handles ExpandablePanel.MarkupLinkClick
        IndexerItem.ExecuteLink(e.HRef)
    End Sub

    Private Sub UninstallList_VisibleChanged(sender As Object, e As EventArgs) Handles ulist.VisibleChanged
        If m_CandidateListener Then
            ' The detail panel follows ulist's visibility and needs at least one selected item.
            ' The tabs stay enabled if any list is visible or m_RepositoryListener is the selected
            ' tab.
            ExpandablePanel.Visible = ulist.Visible AndAlso ulist.SelectedObjects.Count > 0
            superTab.Enabled = ulist.Visible OrElse superTab.SelectedTab Is m_RepositoryListener OrElse uhistorylist.Visible
            switchSize.Visible = ulist.Visible
            itemPanelSearch.Refresh()
        End If
    End Sub

    Private Sub labelStatus_TextChanged(sender As Object, e As EventArgs) Handles labelStatus.TextChanged
        Try
            ' An empty status text also clears its symbol. The Finally repaints the status bar on
            ' every text change, even if this step fails.
            If labelStatus.Text = "" Then
                labelStatus.Symbol = Nothing
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            barStatus.Refresh()
        End Try
    End Sub

    Private Sub btnIncomplete_Click(sender As Object, e As EventArgs) Handles btnIncomplete.Click
        Try
            StartIncomplete()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ApplyMenuFont()
        Try
            Dim font As Font = WrapperWrapperDeSerializer.LoadFont("Menu")
            ' If no menu font has been saved, the method returns here, but the Finally still
            ' aligns the search-row heights.
            If font Is Nothing Then Return
            topRibbon.Font = font
            ribbonGroup.Font = font
            ContextMenuBar.Font = font

            ' The expandable panel and the search-row controls use the same face one point larger.
            ' textTabSearchSize is set twice, so it ends up with the larger font2.
            ExpandablePanel.Font = New Font(font.Name, font.Size + 1, font.Style, font.Unit, font.GdiCharSet)
            superTab.TabFont = font
            superTab.SelectedTabFont = New Font(font.Name, font.Size, font.Style, font.Unit, font.GdiCharSet)
            superTab.Font = font
            barStatus.Font = font

            textTabSearchSize.Font = font
            labelTrialNote.Font = font
            Dim font2 As New Font(font.Name, font.Size + 1, font.Style, font.Unit, font.GdiCharSet)
            cmbSearch.Font = font2
            switchSize.Font = font2
            buttonLessOrMore.Font = font2
            textTabSearchSize.Font = font2
            barStatus.Refresh()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' These heights are copied from cmbSearch in the Finally block, after its font may
            ' have changed. This keeps the row aligned whether the font load succeeded, was
            ' absent, or failed.
            switchSize.Height = cmbSearch.Height
            buttonLessOrMore.Height = cmbSearch.Height
            textTabSearchSize.Height = cmbSearch.Height

            buttonClearSearch.Height = cmbSearch.Height
            buttonClearSearch.SymbolSize = 12
        End Try
    End Sub

    Private Sub ApplyListFont()
        Try
            Dim font As Font = WrapperWrapperDeSerializer.LoadFont("List")
            ' If no list font has been saved, the three lists keep their current font.
            If font Is Nothing Then Return
            ulist.Font = font
            startlist.Font = font
            uhistorylist.Font = font
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnMenuFont_Click(sender As Object, e As EventArgs) Handles btnMenuFont.Click
        Try
            ' The dialog caps the size the user can pick at 11 points and opens on the current
            ' ribbon font.
            FontDialog.MaxSize = 11
            FontDialog.Font = topRibbon.Font
            If FontDialog.ShowDialog(Me) = DialogResult.OK Then
                ' The chosen font is saved first, and ApplyMenuFont then reads it back from
                ' storage. The UI therefore shows exactly what will load on the next start.
                WrapperWrapperDeSerializer.SaveFont(FontDialog.Font, "Menu")
                ApplyMenuFont()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
