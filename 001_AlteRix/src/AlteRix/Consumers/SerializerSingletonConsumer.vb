' Decides for each SmartyApp whether it passes a filter whose criteria are all fixed at
' construction. Category exclusions run first. The search string and the size test then produce a
' match result, and at most one exclusive view mode (broken, snapshots, modern or a named group)
' gates that result. Leaving all optional arguments at their defaults keeps only the search, the
' size test and the two exclusion flags in effect.
Imports BrightIdeasSoftware
Imports AlteRix.Strategies

Namespace AlteRix.Consumers
''' <summary>
''' Implements a compound-filter based upon the search string and various check boxes
''' on the main form
''' </summary>
Public Class SerializerSingletonConsumer
    Inherits AbstractModelFilter

    Private ReadOnly searchStringString As String
    Private ReadOnly searchSize As Long?
    Private ReadOnly searchDownToBytes As Boolean
    Private ReadOnly noWinUpdates As Boolean
    Private ReadOnly noSysComponents As Boolean
    Private ReadOnly showOnlySnapshots As Boolean
    Private ReadOnly showOnlyBroken As Boolean
    Private ReadOnly onlyRecent As Boolean
    Private ReadOnly onlyRare As Boolean
    Private ReadOnly onlyNew As Boolean
    Private ReadOnly groupName As String

    Public Sub New(searchString As String, noWinUpdates As Boolean, noSystemComponents As Boolean,
                   searchSize As Long?,
                   Optional underSpecifiedSize As Boolean = False,
                   Optional ByVal showOnlySnapshots As Boolean = False,
                   Optional ByVal groupName As String = "",
                   Optional ByVal showOnlyBroken As Boolean = False,
                   Optional ByVal onlyRecent As Boolean = False,
                   Optional ByVal onlyRare As Boolean = False,
                   Optional ByVal onlyNew As Boolean = False)
        RequestSingletonConsumer.SetPublisher()
        Me.searchStringString = searchString
        Me.searchSize = searchSize
        Me.searchDownToBytes = underSpecifiedSize
        Me.noSysComponents = noSystemComponents
        Me.noWinUpdates = noWinUpdates
        Me.showOnlySnapshots = showOnlySnapshots
        Me.groupName = groupName
        Me.showOnlyBroken = showOnlyBroken
        Me.onlyRecent = onlyRecent
        Me.onlyRare = onlyRare
        Me.onlyNew = onlyNew
    End Sub

    Public Overrides Function Filter(o As Object) As Boolean
        Dim app As SmartyApp = DirectCast(o, SmartyApp)
        If app.IsWindowsUpdate AndAlso noWinUpdates Then Return False
        If app.IsSystemComponent AndAlso noSysComponents Then Return False
        ' The onlyNew check lets an app through when it is either new or updated.
        If onlyNew AndAlso Not app.IsNew AndAlso Not app.IsUpdated Then Return False
        If onlyRecent AndAlso Not app.IsRecentlyInstalled Then Return False
        If onlyRare AndAlso Not app.IsRarelyUsed Then Return False

        'first check for a path match (simple)
        Dim result As Boolean
        ' Empty search text matches everything. Text that MappingItemStrategy.IsPath accepts needs
        ' a case-insensitive prefix match on the install location, and any other text a
        ' case-insensitive substring match on the name.
        If String.IsNullOrEmpty(searchStringString) Then
            result = True
        ElseIf MappingItemStrategy.IsPath(searchStringString) Then
            result = app.InstallLocation IsNot Nothing AndAlso app.InstallLocation.StartsWith(searchStringString, StringComparison.OrdinalIgnoreCase)
        Else
            result = app.Name.IndexOf(searchStringString, StringComparison.OrdinalIgnoreCase) >= 0
        End If
        'then check the file size

        If Me.searchSize IsNot Nothing Then result = result AndAlso If(app.Size.HasValue,
                                                                       SizeConditionIsMet(searchSize.Value, app.Size.Value,
                                                                                          searchDownToBytes),
                                                                       False)

        ' Only the first mode that is set applies: with showOnlyBroken and showOnlySnapshots both
        ' true, a non-broken app that has a snapshot is still rejected.
        If showOnlyBroken Then
            Return If(app.IsBroken, result, False)
        ElseIf showOnlySnapshots Then
            Return If(app.HasSnapshot, result, False)
        ElseIf groupName.Equals("modern") Then
            Return If(app.IsModernApp, result, False)
        ElseIf (Not String.IsNullOrEmpty(groupName)) Then
            Return result AndAlso (Not String.IsNullOrEmpty(app.GroupId)) AndAlso app.GroupId.Equals(groupName, StringComparison.InvariantCultureIgnoreCase)
        Else 'everything passes
            Return result
        End If
    End Function

    ''' <summary>
    ''' With underSize False the app must be at least the target, otherwise at most, and both bounds
    ''' are inclusive, so a target of 1000 accepts size 1000 either way. Apps with no recorded size
    ''' fail whenever a size is searched, because the caller never reaches this test for them.
    ''' </summary>
    Private Function SizeConditionIsMet(targetSize As Long, appSize As Long, Optional underSize As Boolean = False) As Boolean
        If Not underSize Then
            Return appSize >= targetSize
        Else
            Return appSize <= targetSize
        End If
    End Function
End Class
End Namespace
