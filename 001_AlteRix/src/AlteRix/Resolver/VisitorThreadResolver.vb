' A modal picker that lets the user choose either a folder on a fixed drive or a registry key
' through a breadcrumb bar, and hands back the choice as an AnalyzeResult. The constructor fixes
' the mode. Load builds the root items for that mode. SelectedItemChanging fills in an item's
' children the first time it is selected, and SelectedItemChanged enables OK only for selectable
' items. OK copies the selected item's tag into _result and closes with DialogResult.OK, after
' which callers read SelectedResult.
Imports System.IO
Imports DevComponents.DotNetBar
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Managers
Imports AlteRix.Templates

Namespace AlteRix.Resolver
Public Class VisitorThreadResolver
    Private ReadOnly _browserType As WrapperThread
    ''' <summary>
    ''' When non-empty, this text replaces the default prompt shown in _lblEdit_1 by LoadLanguage.
    ''' </summary>
    Private ReadOnly _title As String = "" 'Default item to add
    ''' <summary>
    ''' When True, both buttons close the form through AuthenticationAnnotationManager.CloseForm
    ''' instead of Close.
    ''' </summary>
    Private ReadOnly _onSlide As Boolean
    Private ReadOnly _app As SmartyApp
    ''' <summary>
    ''' Stays Nothing unless OK is clicked with a tagged item selected.
    ''' </summary>
    Private _result As AnalyzeResult = Nothing
    ''' <summary>
    ''' Assigned only in registry mode during Load, then reused for every child key added in
    ''' SelectedItemChanging.
    ''' </summary>
    Private _registryImage As Image

    Public ReadOnly Property TargetApp As SmartyApp
        Get
            Return _app
        End Get
    End Property

    Public Sub New(browserType As WrapperThread, Optional app As SmartyApp = Nothing, Optional title As String = "", Optional onSlide As Boolean = False)
        MapFactoryTemplate.SetCollection()
        InitializeComponent()
        _browserType = browserType
        _app = app
        _title = title
        _onSlide = onSlide
    End Sub

    Public ReadOnly Property SelectedResult As AnalyzeResult
        Get
            Return _result
        End Get
    End Property

    Public ReadOnly Property BrowseMode As WrapperThread
        Get
            Return _browserType
        End Get
    End Property

    Private Sub frmRegistryBrowser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub frmRegistryBrowser_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Picks a label colour that contrasts with the background; for example, a brightness
            ' of 0.3 gives white and 0.8 gives black.
            Dim labelColor As Color = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            _lblEdit_1.ForeColor = labelColor
            Me.Icon = My.Resources.Resources.smarty3d
            LoadLanguage()
            ' In file mode the root item has no tag, so OK stays disabled until a drive or folder
            ' is chosen.
            If BrowseMode = WrapperThread.File Then
                Dim item As New CrumbBarItem()
                item.Text = My.Resources.Resources.My_Computer
                item.Image = ConfigAnnotation.GetImage("computer", ReferenceUpdateType.Size16)
                Me.CrumbBar.Items.Add(item)
                Dim directories As DriveInfo() = DriveInfo.GetDrives()
                For Each element As DriveInfo In directories
                    ' Only fixed drives are listed; removable, network and optical drives are left
                    ' out.
                    If element.DriveType = DriveType.Fixed Then
                        Dim item2 As New CrumbBarItem()
                        item2.Tag = New FileResult(element.Name)
                        ' Removing the backslash turns a drive name such as "C:\" into a label
                        ' like "Local Disk C:".
                        item2.Text = My.Resources.Resources.Local_Disk & " " & element.Name.Replace("\", "")
                        item2.Image = ConfigAnnotation.GetImage("drive", ReferenceUpdateType.Size16)
                        item.SubItems.Add(item2)
                    End If
                Next

                Me.CrumbBar.SelectedItem = item
            Else
                _registryImage = ConfigAnnotation.GetImage("tools_reg_backup", ReferenceUpdateType.Size16)
                Const os = "Registry"
                Dim item As New CrumbBarItem()
                item.Text = My.Resources.Resources.Registry
                ' The "Registry" string tag marks the root. SelectedItemChanged compares the tag's
                ' text with it to keep OK disabled, and SelectedItemChanging skips expanding it.
                item.Tag = os
                item.Image = _registryImage
                Me.CrumbBar.Items.Add(item)
                Dim items As CrumbBarItem
                items = New CrumbBarItem()
                ' An empty subkey means the hive root; child key paths are built from this
                ' starting point.
                items.Tag = New RegistryResult(RegistryClasses.HKEY_LOCAL_MACHINE, String.Empty, Nothing, "", "", False, "")
                items.Text = "HKEY_LOCAL_MACHINE"
                items.Image = _registryImage
                item.SubItems.Add(items)
                items = New CrumbBarItem()
                items.Tag = New RegistryResult(RegistryClasses.HKEY_USERS, String.Empty, Nothing, "", "", False, "")
                items.Text = "HKEY_USERS"
                items.Image = _registryImage
                item.SubItems.Add(items)
                Me.CrumbBar.SelectedItem = item
            End If

            ' Leaves OK off after the root is selected, until the user picks a tagged, non-root
            ' item.
            btnOK.Enabled = False
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        Try
            Text = Application.ProductName
            _lblEdit_1.Text = If(String.IsNullOrEmpty(_title), My.Resources.Resources.Path_or_registry_entry_to_add_, _title)
            btnOK.Text = My.Resources.Resources.OK
            btnCancel.Text = My.Resources.Resources.Cancel
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CrumbBar_SelectedItemChanged(sender As Object, e As CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanged
        Try
            ' A Nothing tag (the file-mode root) and the "Registry" tag both leave OK disabled.
            btnOK.Enabled = CrumbBar.SelectedItem.Tag IsNot Nothing AndAlso CrumbBar.SelectedItem.Tag.ToString() <> "Registry"
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CrumbBar_SelectedItemChanging(sender As Object, e As CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanging
        Dim newSelectedItem As CrumbBarItem = e.NewSelectedItem
        ' Children are fetched only while an item has none, so each item is populated once; an
        ' empty folder or key is queried again each time it is selected.
        If newSelectedItem IsNot Nothing AndAlso newSelectedItem.SubItems.Count <= 0 Then
            Try
                If _browserType = WrapperThread.File Then
                    ' Errors such as denied access are caught below and reported, and the item is
                    ' left without children.
                    Dim directories() As String = IO.Directory.GetDirectories(CType(newSelectedItem.Tag, FileResult).PathToFile)
                    For Each folder As String In directories
                        Dim child As New CrumbBarItem()
                        child.Tag = New FileResult(folder)
                        child.Text = IO.Path.GetFileName(folder)
                        child.Image = ConfigAnnotation.GetImage("analyze_folder", ReferenceUpdateType.Size16)
                        newSelectedItem.SubItems.Add(child)
                    Next

                    ' Returning here keeps file mode from reaching the registry enumeration.
                    Return
                End If

                If newSelectedItem.Tag Is Nothing Then Return
                If newSelectedItem.Tag IsNot Nothing AndAlso newSelectedItem.Tag.ToString() = "Registry" Then Return
                Dim analyzeResultSub As RegistryResult = TryCast(newSelectedItem.Tag, RegistryResult)
                Dim registryKey As String = analyzeResultSub.SubKey
                Dim hive As RegistryClasses = analyzeResultSub.Hkey
                ' A Nothing list means there is nothing to add, so the item stays childless.
                Dim list As List(Of String) = MethodFactory.EnumRegKeys(hive, registryKey)
                If list Is Nothing Then Return
                For Each item As String In list
                    Dim child As New CrumbBarItem()
                    Dim key As String
                    ' Child paths are the parent path plus a backslash and the name; for example,
                    ' "Classes" under "SOFTWARE" becomes "SOFTWARE\Classes", while a child of a
                    ' hive root is just its own name.
                    If registryKey = String.Empty Then
                        key = item
                    Else
                        key = registryKey & "\" & item
                    End If

                    child.Image = _registryImage
                    child.Tag = New RegistryResult(hive, key, Nothing, "", "", False, "")
                    child.Text = item
                    newSelectedItem.SubItems.Add(child)
                Next

            Catch ex As Exception
                AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
            End Try
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Setting DialogResult before closing lets the caller see Cancel whichever close path
            ' runs.
            DialogResult = DialogResult.Cancel
            If _onSlide Then
                AuthenticationAnnotationManager.CloseForm(Me, False)
            Else
                Close()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' A Nothing tag means the file-mode root is selected, so there is nothing to return.
            If CrumbBar.SelectedItem.Tag Is Nothing Then Return
            ' OK is disabled for the "Registry" root, so the tag here is the FileResult or
            ' RegistryResult set when the item was built.
            _result = DirectCast(CrumbBar.SelectedItem.Tag, AnalyzeResult)
            DialogResult = DialogResult.OK
            If _onSlide Then
                AuthenticationAnnotationManager.CloseForm(Me, False)
            Else
                Close()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
