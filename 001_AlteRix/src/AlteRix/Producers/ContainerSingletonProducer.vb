' Manages two exclusion lists in a tabbed window, registry keys on one tab and file-system paths
' on the other, each loaded from GetterCollection into a FastObjectListView when the form loads.
' Adding an entry hides the form's own controls and embeds a SchemaDeSerializer form over the tab
' control; its FormClosed handler restores the controls and, on OK, stores and displays the chosen
' item. Removal deletes selected rows only when the matching GetterCollection call reports
' success. The reset button closes the form with OK and leaves the caller to read DefineItem and
' AddItem to learn which tab was active.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Serialization

Namespace AlteRix.Producers
Public Class ContainerSingletonProducer

    ''' <summary>
    ''' Passing True makes the form open with the tab selection advanced once during Load.
    ''' </summary>
    Public Sub New(Optional showFileExclusions As Boolean = False)
        ' Runs before InitializeComponent, so it happens before any designer-created control
        ' exists.
        RequestSingletonConsumer.SetPublisher()
        InitializeComponent
        _showFileExclusions = showFileExclusions
    End Sub

    ''' <summary>
    ''' Set only by the reset button; exactly one of this and mustResetToDefaults is True after that
    ''' click, and both stay False otherwise.
    ''' </summary>
    Private mustResetRegToDefaults As Boolean
    Private mustResetToDefaults As Boolean
    Private ReadOnly _showFileExclusions As Boolean

    ''' <summary>
    ''' True when the reset button was clicked while the file tab was selected; read by the caller
    ''' after the form closes with OK.
    ''' </summary>
    Public ReadOnly Property DefineItem As Boolean
        Get
            Return mustResetRegToDefaults
        End Get
    End Property

    ''' <summary>
    ''' True when the reset button was clicked while any tab other than the file tab was selected.
    ''' </summary>
    Public ReadOnly Property AddItem As Boolean
        Get
            Return mustResetToDefaults
        End Get
    End Property

    Private Sub frmExlusions_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Icons are requested at 20 pixels and the image list is sized to the DPI-scaled
            ' equivalent, so at 150% scaling both sides become 30 by 30.
            Dim s As Integer = ThreadDeSerializer.ScaleIntToCurrentDpi(20)
            ' The add order fixes the indices GetImage returns: 0 is the registry image and 1 the
            ' folder image.
            imageList.Images.Clear()
            imageList.ImageSize = New Size(s, s)
            imageList.Images.Add(ThreadDeSerializer.GetImage("tools_reg_backup", CType(20, OLECMDEXECOPT)))
            imageList.Images.Add(ThreadDeSerializer.GetImage("analyze_folder", CType(20, OLECMDEXECOPT)))
            WrapperWrapperDeSerializer.SetTabStyle(SuperTabControl1)
            tabRegExcl.Image = ThreadDeSerializer.GetImage("reg_white", CType(20, OLECMDEXECOPT))
            tabFileExcl.Image = ThreadDeSerializer.GetImage("analyze_folder", CType(20, OLECMDEXECOPT))
            Icon = My.Resources.smarty3d
            LoadLanguage()
            With listFileExclusions
                .SmallImageList = imageList
                .AllColumns.Clear()
                .Sorting = SortOrder.Ascending
                Dim colName = New OLVColumn(My.Resources.Path, "PathToFile") With {
                        .Groupable = False,
                        .MinimumWidth = 400, .ImageGetter = AddressOf GetImage,
                        .FillsFreeSpace = True,
                        .Sortable = True
                        }
                .AllColumns.Add(colName)
                .RebuildColumns()
                ' The column's aspect name "PathToFile" must match a property on the loaded
                ' objects, or the column shows nothing.
                .SetObjects(GetterCollection.AwakeItem())
                .Sort(.AllColumns(0))
            End With
            With listRegExclusions
                .SmallImageList = imageList
                .AllColumns.Clear()
                .Sorting = SortOrder.Ascending
                ' Bound to the "RootKeyAndSubKey" property, so rows here are expected to expose
                ' that name.
                Dim col0 = New OLVColumn(My.Resources.Registry_Key, "RootKeyAndSubKey") With {
                        .Groupable = False,
                        .MinimumWidth = 400,
                      .ImageGetter = AddressOf GetImage,
                      .FillsFreeSpace = True,
                      .Sortable = True
                      }
                .AllColumns.Add(col0)
                .RebuildColumns()
                .SetObjects(GetterCollection.PopItem())
                .Sort(.AllColumns(0))

            End With
            ' SelectNextTab moves one tab forward from the designer's default selection.
            If _showFileExclusions Then
                SuperTabControl1.SelectNextTab
            End If
            ApplyListFont()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ApplyListFont()
        Try
            ' A Nothing font means no stored list font, so both lists keep their designer font.
            Dim f = WrapperWrapperDeSerializer.LoadFont("List")
            If f Is Nothing Then
                Exit Sub
            End If
            listFileExclusions.Font = f
            listRegExclusions.Font = f
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an index into imageList: RegistryResult rows get 0, any other non-null row gets 1,
    ''' and Nothing yields no image.
    ''' </summary>
    Private Function GetImage(obj As Object) As Object
        'column image getter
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
            Text = Application.ProductName
            lblTitle.Text = My.Resources.This_window_allows_you_to_mana
            tabRegExcl.Text = My.Resources.Registry
            tabFileExcl.Text = My.Resources.File_System
            btnClose.Text = My.Resources.Close
            btnAddReg.Text = My.Resources.Add
            btnRegRemove.Text = My.Resources.Remove
            buttonSetRegistryDefaults.Text = My.Resources.Reset_to_defaults
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        CloseMe()

    End Sub

    Private Sub CloseMe()
        MethodSerializer.CloseForm(Me, False)
    End Sub

    ''' <summary>
    ''' The row is added to the list only when GetterCollection accepts the key; a False result
    ''' shows the already-in-list toast for 3000 ms instead.
    ''' </summary>
    Private Sub AddToExclusions(regItem As RegistryResult)
        If GetterCollection.AddToRegistryExceptions(regItem.Hkey, regItem.SubKey) Then
            listRegExclusions.AddObject(regItem)
            ' Re-sorting after AddObject keeps the new row in ascending order before it is
            ' selected and scrolled into view.
            listRegExclusions.Sort(listRegExclusions.AllColumns(0))
            listRegExclusions.SelectObject(regItem)
            listRegExclusions.EnsureModelVisible(regItem)
            listRegExclusions.Focus()
            Exit Sub
        End If
        PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.This_item_is_already_in_the_li, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
    End Sub

    ''' <summary>
    ''' File counterpart of the registry overload, keyed on PathToFile alone.
    ''' </summary>
    Private Sub AddToExclusions([file] As FileResult)
        If GetterCollection.AddToPathExceptions([file].PathToFile) Then
            listFileExclusions.AddObject([file])
            listFileExclusions.Sort(listFileExclusions.AllColumns(0))
            listFileExclusions.SelectObject([file])
            listFileExclusions.EnsureModelVisible([file])
            listFileExclusions.Focus()
            Exit Sub
        End If
        PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.This_item_is_already_in_the_li, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
    End Sub

    Private Sub btnRegRemove_Click(sender As Object, e As EventArgs) Handles btnRegRemove.Click
        Try
            If SuperTabControl1.SelectedTab Is tabRegExcl Then
                ' ToList snapshots the selection because RemoveObject changes SelectedObjects
                ' while the loop runs.
                For Each _itm As RegistryResult In listRegExclusions.SelectedObjects.OfType(Of RegistryResult).ToList
                    ' A row leaves the view only if the stored exclusion was actually removed,
                    ' keeping list and store in step.
                    If GetterCollection.RemoveKeyFromRegistryExclusions(_itm.Hkey, _itm.SubKey) Then
                        listRegExclusions.RemoveObject(_itm)
                    End If
                Next
            ElseIf SuperTabControl1.SelectedTab Is tabFileExcl Then
                For Each f As FileResult In listFileExclusions.SelectedObjects.OfType(Of FileResult).ToList
                    If GetterCollection.RemovePathFromExceptions(f.PathToFile) Then listFileExclusions.RemoveObject(f)
                Next
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the hiding done in btnAddReg_Click, then recomputes whether Remove can act from
    ''' either list's current selection.
    ''' </summary>
    Private Sub BrowserFormClosed(sender As Object, e As FormClosedEventArgs)
        lblTitle.Show
        btnClose.Show
        btnAddReg.Show
        btnRegRemove.Enabled = listFileExclusions.SelectedItem IsNot Nothing OrElse
                               listRegExclusions.SelectedItem IsNot Nothing
        btnRegRemove.Show
        buttonSetRegistryDefaults.Show
        Dim frm = TryCast(sender, SchemaDeSerializer)
        ' Detaching the handler keeps the closed browser form from holding a reference back to
        ' this window.
        RemoveHandler frm.FormClosed, AddressOf BrowserFormClosed
        Application.DoEvents()
        If frm.DialogResult = DialogResult.OK Then
            ' RunItem tells which kind of item the browser produced, so PrepareItem's result is
            ' cast to RegistryResult or FileResult accordingly.
            If frm.RunItem() = ReponseCollection.Registry Then
                AddToExclusions(CType(frm.PrepareItem(), RegistryResult))
            Else
                AddToExclusions(CType(frm.PrepareItem(), FileResult))
            End If
            frm.Dispose
        End If
    End Sub


    Private Sub btnAddReg_Click(sender As Object, e As EventArgs) Handles btnAddReg.Click
        Try
            lblTitle.Hide
            btnClose.Hide
            btnAddReg.Hide
            btnRegRemove.Hide
            buttonSetRegistryDefaults.Hide
            ' The selected tab decides whether the browser is opened for a registry key or a file
            ' path.
            Dim flg As Boolean = SuperTabControl1.SelectedTab Is tabRegExcl
            Dim frm As New SchemaDeSerializer(If(flg, ReponseCollection.Registry, ReponseCollection.File), Nothing, "", False)
            AddHandler frm.FormClosed, AddressOf BrowserFormClosed
            frm.BackColor = Me.BackColor
            ' Making the browser a non-top-level, borderless child sized to the tab control's
            ' client area lets it cover the tabs inside this window rather than open as a separate
            ' one.
            frm.TopLevel = False
            frm.FormBorderStyle = FormBorderStyle.None
            frm.Parent = SuperTabControl1
            frm.Size = SuperTabControl1.ClientSize
            frm.Location = New Point(0, 0)
            frm.Show
            frm.BringToFront

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub listFileExceptions_SelectionChanged(sender As Object, e As EventArgs) _
    Handles listRegExclusions.SelectionChanged, listRegExclusions.Click, listFileExclusions.SelectionChanged, listFileExclusions.Click
        Dim o As FastObjectListView = CType(sender, FastObjectListView)
        ' Shared by both lists; the sender is whichever list raised the event, so Remove follows
        ' that list's selection.
        btnRegRemove.Enabled = o.SelectedObjects.Count > 0
        btnRegRemove.Visible = True
    End Sub

    Private Sub buttonSetRegistryDefaults_Click(sender As Object, e As EventArgs) Handles buttonSetRegistryDefaults.Click
        ' The file tab sets the flag exposed as DefineItem; every other tab sets the one exposed
        ' as AddItem.
        mustResetRegToDefaults = SuperTabControl1.SelectedTab Is tabFileExcl
        mustResetToDefaults = Not mustResetRegToDefaults
        ' Setting DialogResult to OK before closing tells the caller a reset was chosen.
        Me.DialogResult = DialogResult.OK
        CloseMe()
    End Sub

    Private Sub SuperTabControl1_SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl1.SelectedTabChanged
        ' Remove is disabled on every tab switch, since the previous tab's selection no longer
        ' applies; a later selection or click in a list enables it again.
        btnRegRemove.Enabled = False

    End Sub

End Class
End Namespace
