' Shows and edits two exclusion lists, registry keys and file paths, which are held by
' ExclusionRules.ExceptionChecker and bound directly into two tabbed list views on load. Adding
' hides the form's buttons and hosts a FormBrowser inside the tab control. When that browser
' closes, BrowserFormClosed restores the buttons and, on OK, passes the picked item to the
' matching AddToExclusions overload. Every add or remove asks ExceptionChecker first, and the list
' view changes only when it returns True. Reset to defaults closes the form with OK and leaves a
' flag saying which list the caller should reset.
Imports AppCore
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DisplayHelpers
Imports ErrorHandling
Imports Notifications
Imports AlteRix.UI

Namespace AlteRix
Public Class frmExcludeList

    ''' <summary>
    ''' Set only by buttonSetRegistryDefaults_Click, where exactly one of the two becomes True.
    ''' Otherwise both stay False, so a caller should check them only after an OK result.
    ''' </summary>
    Private _resetFileExclusions As Boolean
    Private _resetRegExclusions As Boolean
    ''' <summary>
    ''' When True, the load handler advances the tab control one tab, from the registry tab to the
    ''' file tab.
    ''' </summary>
    Private ReadOnly _showFileExclusionsListOnly As Boolean

    Public Sub New(Optional showFileExclusions As Boolean = False)
        InitializeComponent()
        _showFileExclusionsListOnly = showFileExclusions
    End Sub


    Public ReadOnly Property ResetFileExclusions As Boolean
        Get
            Return _resetFileExclusions
        End Get
    End Property

    Public ReadOnly Property ResetRegExclusions As Boolean
        Get
            Return _resetRegExclusions
        End Get
    End Property


    Private Sub frmExlusions_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The image list size matches the 20-pixel images requested next, scaled for the
            ' current display.
            Dim iconSize = DpiScaler.ScaleIntToCurrentDpi(20)
            imageList.Images.Clear()
            imageList.ImageSize = New Size(iconSize, iconSize)

            ' The order of these two adds fixes the indices GetImage returns: 0 is the registry
            ' image and 1 is the folder image.
            imageList.Images.Add(DpiScaler.GetImage("tools_reg_backup", UiImageSize.Smaller_20))
            imageList.Images.Add(DpiScaler.GetImage("analyze_folder", UiImageSize.Smaller_20))
            SmartyFormStyles.SetTabStyle(SuperTabControl1)
            tabRegExcl.Image = DpiScaler.GetImage("reg_white", UiImageSize.Smaller_20)
            tabFileExcl.Image = DpiScaler.GetImage("analyze_folder", UiImageSize.Smaller_20)

            Me.Icon = My.Resources.smarty

            LoadLanguage()

            With listFileExclusions
                .SmallImageList = imageList
                .AllColumns.Clear()
                .Sorting = SortOrder.Ascending

                ' The aspect name binds the column to the PathToFile property of each model
                ' object. This single column is also the sort key used after every add.
                Dim column = New OLVColumn(My.Resources.Path, "PathToFile")
                column.Groupable = False
                column.MinimumWidth = 400
                column.ImageGetter = AddressOf GetImage
                column.FillsFreeSpace = True
                column.Sortable = True
                .AllColumns.Add(column)
                .RebuildColumns()
                ' The list holds the checker's own exclusion objects, so removing an item later
                ' means passing the same object to RemoveObject.
                .SetObjects(ExclusionRules.ExceptionChecker.FileExclusions)
                .Sort(.AllColumns(0))
            End With

            With listRegExclusions
                .SmallImageList = imageList
                .AllColumns.Clear()
                .Sorting = SortOrder.Ascending

                ' Same setup as the file list, bound to RootKeyAndSubKey instead.
                Dim column = New OLVColumn(My.Resources.Registry_Key, "RootKeyAndSubKey")
                column.Groupable = False
                column.MinimumWidth = 400
                column.ImageGetter = AddressOf GetImage
                column.FillsFreeSpace = True
                column.Sortable = True
                .AllColumns.Add(column)
                .RebuildColumns()

                .SetObjects(ExclusionRules.ExceptionChecker.RegistryExclusions)

                .Sort(.AllColumns(0))
            End With

            ' Runs after both lists are filled, so whichever tab is shown is already populated.
            If _showFileExclusionsListOnly Then
                SuperTabControl1.SelectNextTab()
            End If

            ApplyListFont()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ApplyListFont()

        Try
            ' A Nothing result leaves the designer font in place.
            Dim listFont = SmartyFormStyles.LoadFont("List")
            If listFont Is Nothing Then Return

            listFileExclusions.Font = listFont
            listRegExclusions.Font = listFont
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Returns an index into imageList: Nothing gives no image, a RegistryResult gives 0, and any
    ''' other object, such as a FileResult, gives 1.
    ''' </summary>
    Private Function GetImage(obj As Object) As Object
        If obj Is Nothing Then
            Return Nothing
        End If

        If TypeOf obj Is RegistryResult Then
            Return 0
        End If
        Return 1
    End Function


    Private Sub LoadLanguage()
        Try
            Me.Text = Application.ProductName

            lblTitle.Text = My.Resources.This_window_allows_you_to_mana

            tabRegExcl.Text = My.Resources.Registry
            tabFileExcl.Text = My.Resources.File_System

            btnClose.Text = My.Resources.Close
            btnAddReg.Text = My.Resources.Add
            btnRegRemove.Text = My.Resources.Remove

            buttonSetRegistryDefaults.Text = My.Resources.Reset_to_defaults
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        CloseMe()
    End Sub

    Private Sub CloseMe()
        ShellHelper.CloseForm(Me, False)
    End Sub


    ''' <summary>
    ''' The checker decides acceptance, and a False result is reported as a duplicate with a 3000 ms
    ''' toast. On success the list re-sorts ascending, then selects, scrolls to and focuses the new
    ''' key.
    ''' </summary>
    Private Sub AddToExclusions(regItem As RegistryResult)


        Dim res = ExclusionRules.ExceptionChecker.AddToRegistryExceptions(regItem.Hkey, regItem.SubKey)
        If res Then
            listRegExclusions.AddObject(regItem)
            listRegExclusions.Sort(listRegExclusions.AllColumns(0))
            listRegExclusions.SelectObject(regItem)
            listRegExclusions.EnsureModelVisible(regItem)
            listRegExclusions.Focus()
        Else
            ToastHelper.ShowErrorToast(Me, My.Resources.This_item_is_already_in_the_li, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the registry overload, keyed on PathToFile alone.
    ''' </summary>
    Private Sub AddToExclusions([file] As FileResult)

        Dim path As String = [file].PathToFile
        Dim r As Boolean = ExclusionRules.ExceptionChecker.AddToPathExceptions(path)
        If r Then
            listFileExclusions.AddObject([file])
            listFileExclusions.Sort(listFileExclusions.AllColumns(0))
            listFileExclusions.SelectObject([file])
            listFileExclusions.EnsureModelVisible([file])
            listFileExclusions.Focus()
        Else
            ToastHelper.ShowErrorToast(Me, My.Resources.This_item_is_already_in_the_li, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub

    Private Sub btnRegRemove_Click(sender As Object, e As EventArgs) Handles btnRegRemove.Click

        Try
            If SuperTabControl1.SelectedTab Is tabRegExcl Then
                ' Iterates a copied list of the selection, so removals inside the loop don't
                ' change which items are visited.
                For Each selected As RegistryResult In listRegExclusions.SelectedObjects.OfType(Of RegistryResult).ToList
                    Dim result = ExclusionRules.ExceptionChecker.RemoveKeyFromRegistryExclusions(selected.Hkey, selected.SubKey)
                    ' An item stays listed when the checker reports it could not remove it.
                    If result Then
                        listRegExclusions.RemoveObject(selected)
                    End If
                Next


            ElseIf SuperTabControl1.SelectedTab Is tabFileExcl Then

                For Each selected As FileResult In listFileExclusions.SelectedObjects.OfType(Of FileResult).ToList
                    Dim resp As Boolean = ExclusionRules.ExceptionChecker.RemovePathFromExceptions(selected.PathToFile)
                    If resp Then listFileExclusions.RemoveObject(selected)
                Next
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the embedded browser. It undoes the hiding done in btnAddReg_Click, then
    ''' detaches itself so the same browser cannot trigger it twice.
    ''' </summary>
    Private Sub BrowserFormClosed(sender As Object, e As FormClosedEventArgs)

        lblTitle.Show()
        btnClose.Show()
        btnAddReg.Show()

        ' Checks both lists rather than only the active tab.
        Dim hasItems = listFileExclusions.SelectedItem IsNot Nothing OrElse listRegExclusions.SelectedItem IsNot Nothing
        btnRegRemove.Enabled = hasItems

        btnRegRemove.Show()
        buttonSetRegistryDefaults.Show()

        Dim bt As FormBrowser = TryCast(sender, FormBrowser)

        RemoveHandler bt.FormClosed, AddressOf BrowserFormClosed
        Application.DoEvents()
        If bt.DialogResult = DialogResult.OK Then
            ' The browser's own BrowserType chooses the overload, so its SelectedItem must be of
            ' the matching result type for the CType to succeed.
            If bt.BrowserType = BrowserType.Registry Then
                AddToExclusions(CType(bt.SelectedItem, RegistryResult))
            Else
                AddToExclusions(CType(bt.SelectedItem, FileResult))
            End If

            bt.Dispose()
        End If
    End Sub

    Private Sub btnAddReg_Click(sender As Object, e As EventArgs) Handles btnAddReg.Click

        Try

            ' Hidden so the hosted browser, which covers the tab control, is the only thing the
            ' user works with until it closes.
            lblTitle.Hide()
            btnClose.Hide()
            btnAddReg.Hide()
            btnRegRemove.Hide()
            buttonSetRegistryDefaults.Hide()

            Dim tabReg = SuperTabControl1.SelectedTab Is tabRegExcl
            ' The browser type follows the active tab: the registry tab browses registry keys, and
            ' any other tab browses files.
            Dim bt As New FormBrowser(If(tabReg, BrowserType.Registry, BrowserType.File), Nothing, "", False)
            AddHandler bt.FormClosed, AddressOf BrowserFormClosed

            bt.BackColor = Me.BackColor

            ' A form must stop being top-level before it can take a control as Parent. It is then
            ' sized to fill the tab control's client area from the origin.
            bt.TopLevel = False
            bt.FormBorderStyle = FormBorderStyle.None
            bt.Parent = SuperTabControl1
            bt.Size = SuperTabControl1.ClientSize
            bt.Location = New Point(0, 0)
            bt.Show()
            bt.BringToFront()


        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both lists for selection changes and clicks. Remove is enabled from the list that
    ''' raised the event.
    ''' </summary>
    Private Sub listFileExceptions_SelectionChanged(sender As Object, e As EventArgs) Handles listFileExclusions.SelectionChanged, listFileExclusions.Click, listRegExclusions.SelectionChanged, listRegExclusions.Click
        Dim list = DirectCast(sender, FastObjectListView)
        btnRegRemove.Enabled = list.SelectedObjects.Count > 0
        btnRegRemove.Visible = True

    End Sub


    Private Sub buttonSetRegistryDefaults_Click(sender As Object, e As EventArgs) Handles buttonSetRegistryDefaults.Click
        ' The active tab picks the flag, with the file tab setting file reset and any other tab
        ' setting registry reset. The OK result tells the caller to read the flags.
        Me._resetFileExclusions = SuperTabControl1.SelectedTab Is tabFileExcl
        Me._resetRegExclusions = Not _resetFileExclusions
        Me.DialogResult = DialogResult.OK

        CloseMe()
    End Sub

    Private Sub SuperTabControl1_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl1.SelectedTabChanged
        ' A tab switch disables Remove because the old selection belongs to the other list. The
        ' next selection or click in the new list re-enables it.
        btnRegRemove.Enabled = False
    End Sub
End Class
End Namespace
