' Builds the list of programs that start with Windows and reads and writes whether each one is
' enabled. GetItems rebuilds the shared item list from three sources in order: registry Run keys,
' startup folder shortcuts and startup tasks of modern apps, with each entry's enabled state taken
' from the StartupApproved registry keys or, for modern apps, from a State value. Unless icons are
' skipped, disabled items saved earlier are merged in and every item's StateChanged is routed to
' ItemStateChanged, which keeps the list current and, where StartupApproved isn't used, writes the
' disabled items out. InitStartupList sets up the list view columns that show these items.
Imports System.IO
Imports BrightIdeasSoftware
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.StartupManager

Namespace AlteRix.Strategies
Module MessageWrapper

    ''' <summary>
    ''' Computed once when the module initializes; when False, every entry reads as enabled and the
    ''' StartupApproved writers do nothing.
    ''' </summary>
    Private ReadOnly _supportsStartupApproved As Boolean = MethodSerializer.NewRecord()
    ''' <summary>
    ''' Nothing until GetItems assigns it, so Add, AddFromRegistry and AddFromFolder need GetItems
    ''' to have run first; each GetItems call replaces the list.
    ''' </summary>
    Dim _items As List(Of StartupItem)

    Public Function RunCollection() As String
        Return StrategySingletonProducer.WriteWrapper()
    End Function

    Public Function CallCollection() As String
        Return StrategySingletonProducer.SetSpecification()
    End Function

    Public Function ConnectCollection() As IEnumerable(Of StartupItem)
        Return _items
    End Function

    Public Sub AddFromRegistry(rootKey As RegistryClasses, subKey As String, Optional noIcons As Boolean = False)
        For Each appName As String In BridgeWrapperProperty.EnumRegValues(rootKey, subKey)
            If Not String.IsNullOrEmpty(appName) AndAlso Not String.IsNullOrWhiteSpace(appName) Then
                ' The enabled state is looked up under the same root key but in StartupApproved:
                ' the 32-bit Run key pairs with Run32, the other Run keys with Run.
                _items.Add(New StartupRegistryItem(appName, rootKey, subKey, Nothing, noIcons, IsEntryEnabledInRegistry(rootKey, If(subKey = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run", "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\Run32", "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\Run"), appName)))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Missing support or a missing value both count as enabled; otherwise the first byte decides,
    ''' so a value starting with 2 is enabled, while one starting with 3, or an empty array, is
    ''' disabled.
    ''' </summary>
    Public Function IsEntryEnabledInRegistry(rootKey As RegistryClasses, subKey As String, appKey As String) As Boolean
        If Not _supportsStartupApproved Then
            Return True
        End If

        If Not BridgeWrapperProperty.RegValueExists(rootKey, subKey, appKey) Then
            Return True
        End If

        Dim value = BridgeWrapperProperty.GetBytes(rootKey, subKey, appKey)
        Return value IsNot Nothing AndAlso value.Length > 0 AndAlso value(0) = 2
    End Function

    Public Sub SetRegistryEntryState(rootKey As RegistryClasses, subKey As String, appKey As String, isEnabled As Boolean)
        If _supportsStartupApproved Then
            If Not BridgeWrapperProperty.KeyExists(rootKey, subKey) Then
                BridgeWrapperProperty.CreateKey(rootKey, subKey)
            End If

            ' The value is 12 bytes: the state byte, three zero bytes, then eight time bytes, all
            ' zero when enabling and the current UTC time as a file time when disabling.
            Dim firstByte As Byte = If(isEnabled, CByte(2), CByte(3))
            Dim timeBytes As Byte() = If(isEnabled, New Byte(7) {}, DateTimeToFileTimeBytes(DateTime.UtcNow))
            Dim disabledBytes As Byte() = New Byte(11) {firstByte, 0, 0, 0, timeBytes(0), timeBytes(1), timeBytes(2), timeBytes(3),
                                           timeBytes(4), timeBytes(5), timeBytes(6), timeBytes(7)}

            BridgeWrapperProperty.SetRegValue(rootKey, subKey, appKey, disabledBytes, BridgeWrapperProperty.TextFlowDirection.Both)
        End If
    End Sub

    Private Function DateTimeToFileTimeBytes(dateTimeValue As DateTime) As Byte()
        ' ToFileTime gives 100-nanosecond intervals since 1601 UTC as a Long, and GetBytes returns
        ' its 8 bytes in the machine's byte order.
        Return BitConverter.GetBytes(dateTimeValue.ToFileTime())
    End Function

    Public Sub DeleteRegistryEntryState(rootKey As RegistryClasses, subKey As String, appKey As String, isEnabled As Boolean)
        If _supportsStartupApproved Then
            ' Once the value is gone, IsEntryEnabledInRegistry reports the entry as enabled.
            If BridgeWrapperProperty.RegValueExists(rootKey, subKey, appKey) Then
                BridgeWrapperProperty.DeleteValue(rootKey, subKey, appKey)
            End If
        End If
    End Sub

    Public Sub AddFromFolder(pathToFolder As String, Optional noIcons As Boolean = False)
        ' Only shortcuts directly in the folder are listed; subfolders and other file types are
        ' skipped.
        For Each filePath In ListenerSingletonConsumer.GetFiles(pathToFolder, "*.lnk", SearchOption.TopDirectoryOnly)
            Dim ltm As Boolean = False, fileName As String = ListenerSingletonConsumer.GetFileName(filePath, ltm)
            ' State is always read from the current user's StartupFolder key, whichever folder was
            ' scanned, with the name from GetFileName as the value name.
            Dim added As New StartupFolderItem(filePath, noIcons, IsEntryEnabledInRegistry(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\StartupFolder", fileName))
            _items.Add(added)
        Next
    End Sub

    Public Sub Add(item As StartupItem)
        _items.Add(item)
    End Sub

    Public Function GetItems(apps As IEnumerable(Of SmartyApp), Optional noIcons As Boolean = False) As IEnumerable(Of StartupItem)
        _items = New List(Of StartupItem)()
        LoadRegistryStartupItems(noIcons)
        LoadFolderStartupItems(noIcons)
        LoadModernStartupItems(apps, noIcons)

        ' With noIcons the list is returned without merging saved disabled items and without
        ' hooking state changes.
        If noIcons Then
            Return _items
        End If

        LoadDisabledItems()
        ' Removing before adding leaves each item with exactly one subscription; removing a
        ' handler that isn't attached has no effect.
        For Each itm As StartupItem In _items
            RemoveHandler itm.StateChanged, AddressOf ItemStateChanged
        Next
        For Each itm As StartupItem In _items
            AddHandler itm.StateChanged, AddressOf ItemStateChanged
        Next

        Return _items
    End Function

    Private Sub LoadModernStartupItems(apps As IEnumerable(Of SmartyApp), Optional noIcons As Boolean = False)
        ' AndAlso binds tighter than OrElse, so an app qualifies either as a modern app with
        ' startup tasks or through any sub-app that has startup tasks.
        For Each app As SmartyApp In apps.Where(Function(a) a.IsModernApp AndAlso a.StartupTasks IsNot Nothing AndAlso a.StartupTasks?.Count > 0 OrElse a.SubApps IsNot Nothing AndAlso a.SubApps.Any(Function(s) s.StartupTasks?.Count > 0))
            Dim appList As New List(Of SmartyApp)()
            If app.StartupTasks?.Count > 0 Then
                appList.Add(app)
            End If
            If app.SubApps IsNot Nothing Then
                For Each subApp As SmartyApp In app.SubApps.Where(Function(s) s.StartupTasks?.Count > 0)
                    appList.Add(subApp)
                Next
            End If

            Dim key As String = Nothing
            ' Key choice: the versionless app key if its SystemAppData key exists, otherwise the
            ' first package under the app's repository key whose family part exists in
            ' SystemAppData, and failing both, app.Key.
            If Not String.IsNullOrEmpty(app.ModernAppKeyNoVersion) Then
                If BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, $"{"Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\SystemAppData"}\{app.ModernAppKeyNoVersion}") Then key = app.ModernAppKeyNoVersion
            Else
                For Each packageKey As String In BridgeWrapperProperty.EnumRegKeys(RegistryClasses.HKEY_CLASSES_ROOT, $"{"Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\PackageRepository\Packages"}\{app.Key}").ToList()
                    ' The family part is everything before the first "!", so "Pkg_abc!App" gives
                    ' "Pkg_abc"; with no "!", or one at index 0, the whole name is kept.
                    Dim packageFamilyKey As String = If(packageKey.IndexOf("!") > 0, packageKey.Substring(0, packageKey.IndexOf("!")), packageKey)
                    If BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, $"{"Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\SystemAppData"}\{packageFamilyKey}") Then
                        key = packageFamilyKey
                        Exit For
                    End If
                Next
            End If

            Dim rootKey As String = $"{"Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\SystemAppData"}\{If(key, app.Key)}"
            For Each sApp As SmartyApp In appList
                For Each task As ModernAppStartupTask In sApp.StartupTasks
                    Dim ms As String = $"{rootKey}\{task.TaskId}"
                    If BridgeWrapperProperty.KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, ms) Then
                        ' A State of "2" is read as enabled; any other string, including the empty
                        ' default, as disabled.
                        Dim state As String = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, ms, "State", "", False)
                        _items.Add(New StartupRegistryItem(task.DisplayName, RegistryClasses.HKEY_CLASSES_ROOT, ms, sApp.PathToExe, noIcons, state = "2") With {
                                                                          .Publisher = sApp.Publisher,
                                                                          .Icon32 = sApp.Icon32,
                                                                          .Icon16 = sApp.Icon16
                                                                      })
                        ' Only the first task whose key exists is listed for each app, so an app
                        ' with several registered tasks adds one entry.
                        Exit For
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' A disabled item replaces any entry with the same key in the list. The file of disabled items is written only
    ''' when StartupApproved is not in use.
    ''' </summary>
    Private Sub ItemStateChanged(sender As Object, e As StructItemStrategy)
        Dim item As StartupItem = CType(sender, StartupItem)
        Select Case e.State
            Case StartupItemState.Disabled
                ' SingleOrDefault throws if more than one item shares the key. If the existing
                ' entry is the sender itself, it is removed and re-added at the end.
                Dim existing As StartupItem = GetByKey(item.Key)
                If existing IsNot Nothing Then
                    _items.Remove(existing)
                End If
                _items.Add(item)
        End Select

        If Not _supportsStartupApproved Then
            SaveDisabledItems()
        End If
    End Sub

    Private Function GetByKey(key As String) As StartupItem
        Return _items.SingleOrDefault(Function(item) item.Key.Equals(key))
    End Function

    Private Sub LoadRegistryStartupItems(Optional noIcons As Boolean = False)
        Try
            AddFromRegistry(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", noIcons)
            AddFromRegistry(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", noIcons)
            AddFromRegistry(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run", noIcons)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadFolderStartupItems(Optional noIcons As Boolean = False)
        Try
            AddFromFolder(RunCollection(), noIcons)
            AddFromFolder(CallCollection(), noIcons)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SaveDisabledItems()
        Try
            ' Every item whose IsEnabled is False is written, including items merged in from an
            ' earlier save.
            Dim disabledItems As List(Of StartupItem) = _items.Where(Function(itm) Not itm.IsEnabled).ToList()
            ' Writes to the same location that LoadDisabledItems reads from.
            ObserverItem.SerializeObject(ServiceCollectionDescriptor.ReflectSingleton(), disabledItems)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Function LoadDisabledItems() As Boolean
        Try
            Dim savedItemsObj As Object = Nothing
            If ObserverItem.DeSerializeObject(ServiceCollectionDescriptor.ReflectSingleton(), savedItemsObj) Then
                Dim disabledItems As List(Of StartupItem) = CType(savedItemsObj, List(Of StartupItem))
                ' A saved item is dropped when a freshly loaded item matches both its Name and its
                ' ToString text, so live entries take precedence and only saved entries absent
                ' from the current sources are appended.
                disabledItems.RemoveAll(Function(disabled) _items.Any(Function(item) item.Name.Equals(disabled.Name) AndAlso
                                                                                   item.ToString().Equals(disabled.ToString())))
                _items.AddRange(disabledItems)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Columns bind to StartupItem properties by name; only the IsEnabled column is editable, and
    ''' it is shown as check boxes.
    ''' </summary>
    Public Sub InitStartupList(startupList As ObjectListView, imageGetter As ImageGetterDelegate)
        With startupList
            .AllColumns.Clear()

            Dim colName As New OLVColumn(My.Resources.Name, "Name") With {
                                           .MinimumWidth = 350,
                                           .ImageGetter = imageGetter
                                       }
            Dim colEnabled As New OLVColumn(My.Resources.Startup_Manager, "IsEnabled") With {
                                              .IsEditable = True,
                                              .MinimumWidth = 150,
                                              .CheckBoxes = True,
                                              .Groupable = False,
                                              .TextAlign = HorizontalAlignment.Center
                                          }
            Dim colPublisher As New OLVColumn(My.Resources.Publisher, "Publisher") With {
                                                .MinimumWidth = 200
                                            }
            Dim colLocation As New OLVColumn(My.Resources.Install_Location, "Location") With {
                                               .MinimumWidth = 150
                                           }
            Dim colTarget As New OLVColumn(My.Resources.Target, "Target") With {
                                          .MinimumWidth = 300,
                                          .FillsFreeSpace = True,
                                          .Sortable = False
                                      }

            .AllColumns.Add(colName)
            .AllColumns.Add(colEnabled)
            .AllColumns.Add(colPublisher)
            .AllColumns.Add(colLocation)
            .AllColumns.Add(colTarget)
            .PrimarySortColumn = colName
            .RebuildColumns()

            .Dock = DockStyle.Fill
            ' The list view starts hidden.
            .Visible = False
            .TintSortColumn = False
            .ShowGroups = False
            .UseSubItemCheckBoxes = True
            .UseFiltering = True

            .Sort(.AllColumns(0), SortOrder.Ascending)

            ' Runs last, so any saved layout it restores is applied over the defaults set above.
            WrapperWrapperDeSerializer.RestoreListViewState(startupList)
        End With
    End Sub
End Module
End Namespace
