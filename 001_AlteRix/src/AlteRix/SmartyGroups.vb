Imports System.IO
Imports System.Xml.Serialization
Imports AlteRix.UI

Namespace AlteRix
Public Class SmartyGroups

    Private Shared ReadOnly _groups As New List(Of SmartyGroup)
    Private Shared ReadOnly _bounds As New List(Of SmartyAppToGroupBound)
    Private Shared ReadOnly _groupSerializer As New XmlSerializer(GetType(SmartyGroup))

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Groups As List(Of SmartyGroup)
        Get
            Return _groups
        End Get
    End Property

    ''' <summary>
    ''' The built-in groups, named in the current UI language. The main window finds its tabs by
    ''' these ids ("TABGRP" + id). The empty group (empty id and name, no tab) is the group of
    ''' every app that is bound to none.
    ''' </summary>
    Private Shared Function CreateDefaultGroups() As List(Of SmartyGroup)
        Return New List(Of SmartyGroup) From {
            New SmartyGroup(String.Empty, String.Empty, 0, True, "", False, False) With {.Id = String.Empty},
            New SmartyGroup(My.Resources.InstalledApps, My.Resources.Installed_Programs, 0, True, "installed", True, False, 0),
            New SmartyGroup("Recently installed", "Recently installed", 0, True, "recent", True, False, 1),
            New SmartyGroup("Rarely used", "Rarely used", 0, True, "rare", True, False, 2),
            New SmartyGroup(My.Resources.Broken, My.Resources.Possible_Broken_Installations, 0, True, "broken", True, False, 3),
            New SmartyGroup(My.Resources.Newly_Installed, My.Resources.Newly_Installed, 0, True, "new", True, False, 4),
            New SmartyGroup(My.Resources.Available_Snapshots, My.Resources.Available_Snapshots, 0, True, "snapshots", True, False, 5),
            New SmartyGroup(My.Resources.UninstallHistory, My.Resources.UninstallHistory, 0, True, "history", True, False, 6),
            New SmartyGroup(My.Resources.Startup_Manager, My.Resources.Startup_Manager, 0, True, "autostart", True, False, 7)
        }
    End Function

    ''' <summary>
    ''' Reads the groups and the bindings from the settings, replacing what was loaded before.
    ''' </summary>
    Public Shared Sub LoadSmartyGroups()
        Try
            _groups.Clear()
            _groups.AddRange(CreateDefaultGroups())

            Dim groupIds = SmartySettings.GetAllKeys("Groups")
            If groupIds IsNot Nothing Then
                For Each groupId In groupIds
                    Try
                        Using reader As New StringReader(SmartySettings.GetSetting("Groups", groupId))
                            Dim group = CType(_groupSerializer.Deserialize(reader), SmartyGroup)
                            SetGroupImages(group)
                            _groups.Add(group)
                        End Using
                    Catch ex As Exception
                        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                    End Try
                Next
            End If

            For Each group In _groups
                group.IsColapsed = SmartyUtils.ToBool(SmartySettings.GetSetting("CollapsedGroups", group.Id))
                ' The list shows each group's image in its header (GroupColumnGroupFormatter).
                If group.Image32 Is Nothing Then SetGroupImages(group)
            Next

            _bounds.Clear()
            Dim appKeys = SmartySettings.GetAllKeys("GroupsApplications")
            If appKeys IsNot Nothing Then
                For Each appKey In appKeys
                    _bounds.Add(New SmartyAppToGroupBound(appKey, SmartySettings.GetSetting("GroupsApplications", appKey)))
                Next
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Images are not stored. A group gets them back from its icon number, as the group dialog
    ''' picks them.
    ''' </summary>
    Private Shared Sub SetGroupImages(group As SmartyGroup)
        Try
            group.Image32 = DisplayHelpers.DpiScaler.GetCustomGroupImage($"_{group.ImageIndex + 1}", UiImageSize.Regular_32)
            group.Image16 = DisplayHelpers.DpiScaler.GetCustomGroupImage($"_{group.ImageIndex + 1}", UiImageSize.Small_24)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a user group and stores it.
    ''' </summary>
    Public Shared Sub Add(group As SmartyGroup)
        _groups.Add(group)
        Using writer As New StringWriter()
            _groupSerializer.Serialize(writer, group)
            SmartySettings.SaveSetting("Groups", group.Id, writer.ToString())
        End Using
    End Sub

    ''' <summary>
    ''' Removes the group, its stored entries and the bindings of its apps, which return to no group.
    ''' </summary>
    Public Shared Sub Remove(group As SmartyGroup)
        If group Is Nothing Then Return
        _groups.RemoveAll(Function(g) String.Equals(g.Id, group.Id, StringComparison.InvariantCultureIgnoreCase))
        SmartySettings.RemoveSetting("Groups", group.Id)
        SmartySettings.RemoveSetting("CollapsedGroups", group.Id)
        If _bounds.RemoveAll(Function(b) String.Equals(b.GroupId, group.Id, StringComparison.InvariantCultureIgnoreCase)) > 0 Then
            SaveAppToGroupsBounds()
        End If
    End Sub

    ''' <summary>
    ''' Removes the group with this name.
    ''' </summary>
    Public Shared Sub Remove(groupName As String)
        Remove(_groups.FirstOrDefault(Function(g) String.Equals(g.Name, groupName, StringComparison.InvariantCultureIgnoreCase)))
    End Sub

    ''' <summary>
    ''' Ids match ignoring case. An unknown id gives Nothing; the empty id gives the empty group.
    ''' </summary>
    Public Shared Function GetById(groupId As String) As SmartyGroup
        Return _groups.FirstOrDefault(Function(g) String.Equals(g.Id, groupId, StringComparison.InvariantCultureIgnoreCase))
    End Function

    Public Shared Function ExistsByName(groupName As String) As Boolean
        Return _groups.Any(Function(g) String.Equals(g.Name, groupName, StringComparison.InvariantCultureIgnoreCase))
    End Function

    ''' <summary>
    ''' The name and title of a built-in group in the current UI language. Any other id gives a
    ''' group with an empty name, which callers leave as it is.
    ''' </summary>
    Public Shared Function GetGroupTitleById(groupId As String) As SmartyGroup
        Dim defaultGroup = CreateDefaultGroups().FirstOrDefault(Function(g) String.Equals(g.Id, groupId, StringComparison.InvariantCultureIgnoreCase))
        Return If(defaultGroup, New SmartyGroup(String.Empty, String.Empty))
    End Function

    ''' <summary>
    ''' An app belongs to one group at most, so an earlier binding is replaced. Nothing is stored
    ''' until SaveAppToGroupsBounds.
    ''' </summary>
    Public Shared Sub BoundAppToGroup(appKey As String, groupId As String)
        _bounds.RemoveAll(Function(b) b.AppKey = appKey)
        _bounds.Add(New SmartyAppToGroupBound(appKey, groupId))
    End Sub

    ''' <summary>
    ''' True when the app had a binding.
    ''' </summary>
    Public Shared Function UnBoundAppFromGroup(appKey As String) As Boolean
        Return _bounds.RemoveAll(Function(b) b.AppKey = appKey) > 0
    End Function

    ''' <summary>
    ''' Stores the bindings in place of the stored ones.
    ''' </summary>
    Public Shared Sub SaveAppToGroupsBounds()
        SmartySettings.RemoveSetting("GroupsApplications")
        For Each bound In _bounds
            SmartySettings.SaveSetting("GroupsApplications", bound.AppKey, bound.GroupId)
        Next
    End Sub

End Class
End Namespace
