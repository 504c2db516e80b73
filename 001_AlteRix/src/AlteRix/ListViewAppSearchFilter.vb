' Decides, for each SmartyApp in an ObjectListView, whether its row stays visible. Filter runs its
' tests in a fixed order: the Windows-update and system-component exclusions, then the new, recent
' and rare flags, then a text match, then a size threshold, and last one view mode out of broken,
' snapshots, the "modern" group or a named group. Every setting is a read-only field set in the
' constructor, so changing the criteria means building a new filter.
Namespace AlteRix
Public Class ListViewAppSearchFilter
    Inherits BrightIdeasSoftware.AbstractModelFilter

    Private ReadOnly searchString As String
    ''' <summary>
    ''' Nothing means there is no size test; once a value is set, apps of unknown size are rejected.
    ''' </summary>
    Private ReadOnly searchSize As Long?
    Private ReadOnly underSpecifiedSize As Boolean
    Private ReadOnly noSystemComponents As Boolean
    Private ReadOnly noWinUpdates As Boolean
    Private ReadOnly showOnlySnapshots As Boolean
    Private ReadOnly groupName As String
    Private ReadOnly showOnlyBroken As Boolean
    Private ReadOnly onlyRecent As Boolean
    Private ReadOnly onlyRare As Boolean
    Private ReadOnly onlyNew As Boolean

    Public Sub New(ByVal searchString As String, ByVal noWinUpdates As Boolean, ByVal noSystemComponents As Boolean, ByVal searchSize As Long?, Optional underSpecifiedSize As Boolean = False, Optional showOnlySnapshots As Boolean = False, Optional groupName As String = "", Optional ByVal showOnlyBroken As Boolean = False, Optional ByVal onlyRecent As Boolean = False, Optional ByVal onlyRare As Boolean = False, Optional ByVal onlyNew As Boolean = False)
        Me.searchString = searchString
        Me.searchSize = searchSize
        Me.underSpecifiedSize = underSpecifiedSize
        Me.noSystemComponents = noSystemComponents
        Me.noWinUpdates = noWinUpdates
        Me.showOnlySnapshots = showOnlySnapshots
        Me.groupName = groupName
        Me.showOnlyBroken = showOnlyBroken
        Me.onlyRecent = onlyRecent
        Me.onlyRare = onlyRare
        Me.onlyNew = onlyNew
    End Sub

    Public Overrides Function Filter(ByVal o As Object) As Boolean
        ' Any model that is not a SmartyApp makes this cast throw, so the list must hold only
        ' SmartyApp objects.
        Dim app As SmartyApp = CType(o, SmartyApp)

        If app.IsWindowsUpdate AndAlso noWinUpdates Then Return False
        If app.IsSystemComponent AndAlso noSystemComponents Then Return False

        ' With onlyNew set, an app passes if it is either new or updated.
        If onlyNew AndAlso app.IsNew = False AndAlso app.IsUpdated = False Then Return False
        If onlyRecent AndAlso Not app.IsRecentlyInstalled Then Return False
        If onlyRare AndAlso Not app.IsRarelyUsed Then Return False

        Dim contains As Boolean
        If String.IsNullOrEmpty(searchString) Then
            contains = True
        Else
            ' Text that SmartyUtils.IsPath accepts is matched case-insensitively as a prefix of
            ' InstallLocation; other text is matched as a substring of Name or Publisher.
            If Not SmartyUtils.IsPath(searchString) Then
                contains = app.Name.IndexOf(searchString, StringComparison.OrdinalIgnoreCase) >= 0 OrElse (Not String.IsNullOrEmpty(app.Publisher) AndAlso app.Publisher.IndexOf(searchString, StringComparison.OrdinalIgnoreCase) >= 0)
            Else
                contains = Not String.IsNullOrEmpty(app.InstallLocation) AndAlso app.InstallLocation.StartsWith(searchString, StringComparison.OrdinalIgnoreCase)
            End If
        End If

        If Me.searchSize.HasValue Then
            If contains AndAlso app.Size.HasValue Then
                ' Both bounds are inclusive. With searchSize 100, an app of size 150 passes when
                ' underSpecifiedSize is False (150 >= 100) and fails when it is True.
                contains = SizeConditionIsMet(Me.searchSize.Value, app.Size.Value, underSpecifiedSize)
            Else
                contains = False
            End If
        End If

        ' Only one view mode applies, in this order: broken before snapshots, snapshots before
        ' "modern", and "modern" before a group id. So showOnlyBroken ignores groupName.
        If showOnlyBroken Then
            Return app.IsBroken AndAlso contains
        ElseIf showOnlySnapshots Then
            Return app.HasSnapshot AndAlso contains
        ElseIf groupName.Equals("modern") Then
            Return app.IsModernApp AndAlso contains
        ElseIf Not String.IsNullOrEmpty(groupName) Then
            Return contains AndAlso Not String.IsNullOrEmpty(app.GroupId) AndAlso app.GroupId.Equals(groupName, StringComparison.InvariantCultureIgnoreCase)
        Else
            Return contains
        End If
    End Function

    Private Function SizeConditionIsMet(targetSize As Long, appSize As Long, Optional underSize As Boolean = False) As Boolean
        If Not underSize Then
            Return appSize >= targetSize
        Else
            Return appSize <= targetSize
        End If
    End Function

End Class
End Namespace
