' Shows two exclusion lists, registry keys on one tab and file system paths on the other, and
' fills both at load from OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD. A row is added or removed only
' after the matching call on that class returns True. Adding hosts an
' EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC form as a borderless child inside SuperTabControl1 while
' this form's own buttons are hidden. Its FormClosed handler, Onclose, restores those buttons,
' detaches itself and, on OK, sends the result to the AddExclusion overload chosen by its kind.
' The reset button closes with DialogResult OK and records in IsFileSystem or IsRegistry which tab
' was showing.
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Public Class MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE

    ''' <summary>
    ''' showFileTab is only stored here and acted on at Load, where True advances SuperTabControl1
    ''' by one tab; it is assigned after InitializeComponent, so the designer setup has already run.
    ''' </summary>
    Public Sub New(Optional showFileTab As Boolean = False)
        HDFDMLDMJFNNPJHAKPNFMPPGMGDMLLKJIKGP.LPDEOKAILADMOLJIJMOPNDLKFEHAGFPEKLHB.NGBIPJODIDJKHKHDDGMADBJEPAEGOLKENBFK()
        InitializeComponent()
        _showFileTab = showFileTab
    End Sub
    ''' <summary>
    ''' Both flags stay False unless the reset button is clicked, which sets exactly one of them to
    ''' True; a caller reading them after any other close sees both False.
    ''' </summary>
    Private _isFileSystem As Boolean
    Private _isRegistry As Boolean
    Private _showFileTab As Boolean
    Public ReadOnly Property IsFileSystem() As Boolean
        Get
            Return _isFileSystem
        End Get
    End Property
    Public ReadOnly Property IsRegistry() As Boolean
        Get
            Return _isRegistry
        End Get
    End Property


#Region "load"
    ''' <summary>
    ''' Everything runs inside one Try, so an exception at any step is passed to the shared handler
    ''' and the remaining setup steps are skipped.
    ''' </summary>
    Private Sub LOAD_FORM(sender As Object, e As EventArgs) Handles Me.Load
        Try
            EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.AANMIFEFOOPMANJNMIIBNFFCJANHKLGPPFHI(btnClose)

            Dim imageSize As Integer = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.IEIIKGOKNKIJDMPLGOEBOFFAHDJNFCGPMIPL(20)
            ' The order of the two Add calls is what GetImageIndex relies on: index 0 is the
            ' registry image and index 1 the folder image.
            imageList.Images.Clear()
            imageList.ImageSize = New Size(imageSize, imageSize)
            imageList.Images.Add(GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("tools_reg_backup", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.APNBDFLHNINFHLKKAEFEAHFJCDMBJJAPAKMI))
            imageList.Images.Add(GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("analyze_folder", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.APNBDFLHNINFHLKKAEFEAHFJCDMBJJAPAKMI))

            EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.MIPAICBFPGKDJPEMMCEDLGKEHNMGNECBOEJF(SuperTabControl1)

            tabRegExcl.Image = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("reg_white", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.APNBDFLHNINFHLKKAEFEAHFJCDMBJJAPAKMI)
            tabFileExcl.Image = GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("analyze_folder", GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG.KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.APNBDFLHNINFHLKKAEFEAHFJCDMBJJAPAKMI)

            Icon = My.Resources.smarty3d
            LocalizeUI()

            ' The column binds to the property named PathToFile on each model, so this list holds
            ' file results; with a single sortable column, the list stays in ascending path order.
            With listFileExclusions
                .SmallImageList = imageList
                .AllColumns.Clear()
                .Sorting = Windows.Forms.SortOrder.Ascending


                Dim pathColumn As New BrightIdeasSoftware.OLVColumn(My.Resources.Path, "PathToFile") With {
                    .Groupable = False,
                    .MinimumWidth = 400,
                    .ImageGetter = New BrightIdeasSoftware.ImageGetterDelegate(AddressOf GetImageIndex),
                    .FillsFreeSpace = True,
                    .Sortable = True
                }


                .AllColumns.Add(pathColumn)
                .RebuildColumns()
                ' SetObjects replaces the whole contents with what the store returns, and the
                ' explicit Sort then orders those rows by the only column.
                .SetObjects(OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.IJGFHJJIDAGDDNOILMGNLKJGGDHMKJJGMEJF())
                .Sort(.AllColumns(0))

            End With

            With listRegExclusions
                .SmallImageList = imageList
                .AllColumns.Clear()
                .Sorting = Windows.Forms.SortOrder.Ascending


                ' This column binds by name to RootKeyAndSubKey on each registry model and
                ' otherwise mirrors the file list's setup.
                Dim pathColumn As New BrightIdeasSoftware.OLVColumn(My.Resources.Registry_Key, "RootKeyAndSubKey") With {
                    .Groupable = False,
                    .MinimumWidth = 400,
                    .ImageGetter = New BrightIdeasSoftware.ImageGetterDelegate(AddressOf GetImageIndex),
                    .FillsFreeSpace = True,
                    .Sortable = True
                }


                .AllColumns.Add(pathColumn)
                .RebuildColumns()
                .SetObjects(OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.CMJMNDIFKIBHIHKCGFGCKAKAALOKDELEDKCB())
                .Sort(.AllColumns(0))

            End With
            ' The tab switch comes after both lists are filled, so opening on the file tab still
            ' shows a populated list.
            If _showFileTab Then
                SuperTabControl1.SelectNextTab()
            End If
            ApplyListFont()
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub
    Private Sub ApplyListFont()
        Try
            ' When no font comes back, the method exits and both lists keep their current font.
            Dim listFont As Font = EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.ALHLFOABBFBFOFPCENHILHGOJFDLHGPDMKNP("List")
            If listFont Is Nothing Then Exit Sub
            listFileExclusions.Font = listFont
            listRegExclusions.Font = listFont
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Supplies the row image index into imageList: a RegistryResult gives 0, any other non-null
    ''' model such as a FileResult gives 1, and Nothing gives no image.
    ''' </summary>
    Private Function GetImageIndex(model As Object) As Object
        If model Is Nothing Then Return Nothing
        If TypeOf model Is AlteRix.RegistryResult Then Return 0
        Return 1
    End Function

    Private Sub LocalizeUI()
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
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub DONE_CLICK(sender As Object, e As EventArgs) Handles btnClose.Click
        CloseForm()
    End Sub
    Private Sub CloseForm()
        MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(Me, False)
    End Sub
    ''' <summary>
    ''' When the store call returns False, the list is left untouched and a centred toast with the
    ''' already-in-the-list message shows for 3000 ms. Otherwise the item is appended, the list is
    ''' re-sorted, and the new row is selected, scrolled into view and focused.
    ''' </summary>
    Private Sub AddExclusion(ByVal item As AlteRix.RegistryResult)
        Dim added As Boolean = OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.NOFBIMAAKLHEEKEJCPKMGGNKNHOIMACGGFND(item.Hkey, item.SubKey)
        If added Then
            listRegExclusions.AddObject(item)
            ' Sorting before selection lets EnsureModelVisible scroll to the row's final sorted
            ' position.
            listRegExclusions.Sort(listRegExclusions.AllColumns(0))
            listRegExclusions.SelectObject(item)
            listRegExclusions.EnsureModelVisible(item)
            listRegExclusions.Focus()
        Else
            HHPFDFOCCEIOPENCHOIAJKGPMFFFAJBNODCK.IIFPCICHKPJHKOCDIHCNFHGNINKJMJNFICIP(Me, My.Resources.This_item_is_already_in_the_li, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
        End If
    End Sub
    ''' <summary>
    ''' Same flow as the registry overload, keyed only by PathToFile.
    ''' </summary>
    Private Sub AddExclusion(ByVal item As AlteRix.FileResult)
        Dim added As Boolean = OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.PDHCJEHFICJHELJDFLKIMDINHMDHCCGOCFJM(item.PathToFile)
        If added Then
            listFileExclusions.AddObject(item)
            listFileExclusions.Sort(listFileExclusions.AllColumns(0))
            listFileExclusions.SelectObject(item)
            listFileExclusions.EnsureModelVisible(item)
            listFileExclusions.Focus()
        Else
            HHPFDFOCCEIOPENCHOIAJKGPMFFFAJBNODCK.IIFPCICHKPJHKOCDIHCNFHGNINKJMJNFICIP(Me, My.Resources.This_item_is_already_in_the_li, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
        End If
    End Sub

#Region "remove item"
    ''' <summary>
    ''' Only the list on the visible tab is processed; rows selected on the hidden tab are ignored.
    ''' </summary>
    Private Sub btnRegRemove_Click(sender As Object, e As EventArgs) Handles btnRegRemove.Click
        Try
            If SuperTabControl1.SelectedTab Is tabRegExcl Then
                ' Reg
                For Each item As AlteRix.RegistryResult In listRegExclusions.SelectedObjects.OfType(Of AlteRix.RegistryResult)().ToList()

                    ' A row leaves the list only when the store confirms removal, so a refused
                    ' removal stays visible. The loop walks a ToList copy because RemoveObject
                    ' changes the selection being enumerated.
                    If OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.EDEHDECKEGPMFCFEDEBEDAOKIABNPMPACLKL(item.Hkey, item.SubKey) Then
                        listRegExclusions.RemoveObject(item)

                    End If
                Next
            ElseIf SuperTabControl1.SelectedTab Is tabFileExcl Then
                ' file
                For Each item As AlteRix.FileResult In listFileExclusions.SelectedObjects.OfType(Of AlteRix.FileResult).ToList()

                    If OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.DJEAGFPJOOEJCIBLBEKEPEDGKMAEOOBAGJJE(item.PathToFile) Then
                        listFileExclusions.RemoveObject(item)
                    End If
                Next

            End If

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

    End Sub
#End Region

#Region "btn Add"

    ''' <summary>
    ''' Reverses the hiding done in btnAddReg_Click. Remove is re-enabled when either list still has
    ''' a selected item.
    ''' </summary>
    Private Sub Onclose(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        lblTitle.Show()
        btnClose.Show()
        btnAddReg.Show()

        btnRegRemove.Enabled = listFileExclusions.SelectedItem IsNot Nothing OrElse listRegExclusions.SelectedItem IsNot Nothing
        btnRegRemove.Show()
        buttonSetRegistryDefaults.Show()
        Dim exclimg As EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC = TryCast(sender, EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC)

        ' Detaching matters because each click on Add creates a new child form with its own
        ' handler.
        RemoveHandler exclimg.FormClosed, AddressOf Onclose
        ' Lets the restored buttons repaint before the result is added to a list.
        Application.DoEvents()

        If exclimg.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The kind reported by the child form decides the overload; any kind other than RegKey
            ' is cast to FileResult.
            If (exclimg.EMGAENGIOOMINDIACJKGCLMIILNKACFFCJIN() = JENDLGLMAMAGLCCJFFECJFCDFIPOAEIPEAEK.RegKey) Then
                AddExclusion(CType(exclimg.MNCGBEGEPMGBGJMPLEMBDANOBEBOMNJNMOGO(), AlteRix.RegistryResult))
            Else

                AddExclusion(CType(exclimg.MNCGBEGEPMGBGJMPLEMBDANOBEBOMNJNMOGO(), AlteRix.FileResult))

            End If
            exclimg.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' Hides this form's own buttons so the embedded child form is the only set of controls the
    ''' user sees until Onclose restores them.
    ''' </summary>
    Private Sub btnAddReg_Click(sender As Object, e As EventArgs) Handles btnAddReg.Click
        Try

            lblTitle.Hide()
            btnClose.Hide()
            btnAddReg.Hide()
            btnRegRemove.Hide()
            buttonSetRegistryDefaults.Hide()

            ' The selected tab sets the kind passed to the child: RegKey for the registry tab,
            ' FilePath for any other tab.
            Dim isRegistry As Boolean = SuperTabControl1.SelectedTab Is tabRegExcl

            Dim exclimg As New EOELHIIDOFAANGDNEACJDGPPCFCNMIBCICKC(If(isRegistry, JENDLGLMAMAGLCCJFFECJFCDFIPOAEIPEAEK.RegKey, JENDLGLMAMAGLCCJFFECJFCDFIPOAEIPEAEK.FilePath), Nothing, "", False)
            AddHandler exclimg.FormClosed, AddressOf Onclose


            exclimg.BackColor = BackColor

            ' TopLevel must be False before Parent is assigned, because WinForms does not allow a
            ' top-level form to be added to another control.
            exclimg.TopLevel = False

            exclimg.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            exclimg.Parent = SuperTabControl1
            ' Sized to the tab control's client area and placed at (0,0), the child covers both
            ' lists; BringToFront keeps it above them.
            exclimg.Size = SuperTabControl1.ClientSize
            exclimg.Location = New Point(0, 0)
            exclimg.Show()
            exclimg.BringToFront()

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Handles Click and SelectionChanged on both lists. sender is assigned straight to a
    ''' FastObjectListView, so only those lists can raise this handler. Remove is enabled only when
    ''' the list that fired has at least one selected object.
    ''' </summary>
    Private Sub ExclusionList_SelectionChanged(sender As Object, e As EventArgs) Handles listFileExclusions.Click, listRegExclusions.Click, listFileExclusions.SelectionChanged, listRegExclusions.SelectionChanged
        Dim list As BrightIdeasSoftware.FastObjectListView = sender
        btnRegRemove.Enabled = list.SelectedObjects.Count > 0
        btnRegRemove.Visible = True
    End Sub

    ''' <summary>
    ''' Performs no reset itself: it records the current tab and closes, so whatever reads
    ''' IsFileSystem or IsRegistry after an OK result does the work.
    ''' </summary>
    Private Sub buttonSetRegistryDefaults_Click(sender As Object, e As EventArgs) Handles buttonSetRegistryDefaults.Click
        _isFileSystem = SuperTabControl1.SelectedTab Is tabFileExcl
        _isRegistry = Not _isFileSystem

        ' DialogResult is set before CloseForm so the caller sees OK when the form closes.
        DialogResult = Windows.Forms.DialogResult.OK
        CloseForm()
    End Sub

    Private Sub SuperTabControl1_SelectedTabChanged(sender As Object, e As DevComponents.DotNetBar.SuperTabStripSelectedTabChangedEventArgs) Handles SuperTabControl1.SelectedTabChanged
        ' Disabled on every tab change because the previous list's selection does not apply to the
        ' newly shown list; selecting a row there enables it again.
        btnRegRemove.Enabled = False
    End Sub
End Class
End Namespace
