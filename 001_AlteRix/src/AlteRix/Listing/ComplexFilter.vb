' Model filters decide which SmartyApp rows stay visible in the list. ComplexFilter combines a
' search text, a size limit and several category flags fixed at construction. VisibilityFilter
' hides Windows updates and system components unless told to show them. HideAllFilter rejects
' every row.
Namespace AlteRix.Listing
Public Class ComplexFilter
    Inherits BrightIdeasSoftware.AbstractModelFilter

    Private ReadOnly _text As String
    Private ReadOnly _sizeFilter As Long?
    Private ReadOnly _sizeAtMost As Boolean
    Private ReadOnly _hideUpdates As Boolean
    Private ReadOnly _hideSystemComponents As Boolean
    Private ReadOnly _snapshotsOnly As Boolean
    Private ReadOnly _brokenOnly As Boolean
    Private ReadOnly _recentOnly As Boolean
    Private ReadOnly _rarelyUsedOnly As Boolean
    Private ReadOnly _newOrUpdatedOnly As Boolean
    Private ReadOnly _group As String

    ''' <summary>
    ''' Every setting is captured once, so a new instance must be built to change any of them. The
    ''' group argument defaults to the empty string, which means no group restriction.
    ''' </summary>
    Public Sub New(text As String, hideUpdates As Boolean, hideSystemComponents As Boolean, sizeFilter As Long?, Optional sizeAtMost As Boolean = False, Optional snapshots As Boolean = False, Optional group As String = "", Optional broken As Boolean = False, Optional recent As Boolean = False, Optional rarelyUsed As Boolean = False, Optional newOrUpdated As Boolean = False)
        _text = text
        _sizeFilter = sizeFilter
        _sizeAtMost = sizeAtMost
        _hideSystemComponents = hideSystemComponents
        _hideUpdates = hideUpdates
        _snapshotsOnly = snapshots
        _group = group
        _brokenOnly = broken
        _recentOnly = recent
        _rarelyUsedOnly = rarelyUsed
        _newOrUpdatedOnly = newOrUpdated
    End Sub

    ''' <summary>
    ''' The flag checks reject an app outright. The text and size tests then build a match result,
    ''' which the final category branch may still override.
    ''' </summary>
    Public Overrides Function Filter(modelObject As Object) As Boolean
        Dim app As SmartyApp = CType(modelObject, SmartyApp)
        If app.IsWindowsUpdate AndAlso _hideUpdates Then Return False
        If app.IsSystemComponent AndAlso _hideSystemComponents Then Return False
        If _newOrUpdatedOnly AndAlso Not app.IsNew AndAlso Not app.IsUpdated Then Return False
        If _recentOnly AndAlso Not app.IsRecentlyInstalled Then Return False
        If _rarelyUsedOnly AndAlso Not app.IsRarelyUsed Then Return False

        ' Searching
        Dim lol = New Boolean()
        ' Text that looks like a path is matched as a case-insensitive prefix of the install
        ' location; any other text is matched as a case-insensitive substring of the name.
        If String.IsNullOrEmpty(_text) Then
            lol = True
        Else
            Dim text = _text
            If Not StringHelpers.IsPath(text) Then
                lol = app.Name.IndexOf(_text, StringComparison.OrdinalIgnoreCase) >= 0
            Else
                lol = app.InstallLocation.StartsWith(_text, StringComparison.OrdinalIgnoreCase)
            End If
        End If

        ' Size
        If _sizeFilter IsNot Nothing Then
            ' While a size limit is set, an app with no known size never passes. With a limit of
            ' 100 and an app size of 50, sizeAtMost True keeps the app (50 <= 100) and False drops
            ' it.
            lol = If(lol AndAlso app.Size.HasValue, CompareSize(_sizeFilter.Value, CLng(app.Size.Value), _sizeAtMost), False)
        End If

        ' Only the first category that is set applies: broken beats snapshots, snapshots beat the
        ' modern group, and the modern group beats any other group id. The literal "modern" is
        ' matched case-sensitively, while other group ids ignore case.
        If _brokenOnly Then
            Return If(app.IsBroken, lol, False)
        ElseIf _snapshotsOnly Then
            Return If(app.HasSnapshot, lol, False)
        ElseIf _group.Equals("modern") Then
            Return If(app.IsModernApp, lol, False)
        ElseIf Not String.IsNullOrEmpty(_group) Then
            Return lol AndAlso Not String.IsNullOrEmpty(app.GroupId) AndAlso app.GroupId.Equals(_group, StringComparison.InvariantCultureIgnoreCase)
        Else
            Return lol
        End If
    End Function

    ''' <summary>
    ''' num1 is the limit and num2 the app size; both bounds are inclusive.
    ''' </summary>
    Private Function CompareSize(num1 As Long, num2 As Long, Optional comp As Boolean = False) As Boolean
        If comp Then
            Return num2 <= num1
        Else
            Return num2 >= num1
        End If
    End Function
End Class

Public Class VisibilityFilter
    Implements BrightIdeasSoftware.IModelFilter

    Private _showUpdates As Boolean
    Private _showSystemComponents As Boolean

    Public ReadOnly Property ShowUpdates As Boolean
        Get
            Return _showUpdates
        End Get
    End Property

    Public ReadOnly Property ShowSystemComponents As Boolean
        Get
            Return _showSystemComponents
        End Get
    End Property

    ''' <summary>
    ''' a sets whether updates are shown and b whether system components are shown.
    ''' </summary>
    Public Sub New(a As Boolean, b As Boolean)
        _showUpdates = a
        _showSystemComponents = b
    End Sub

    Public Function Filter(modelObject As Object) As Boolean Implements BrightIdeasSoftware.IModelFilter.Filter
        Dim app As SmartyApp = CType(modelObject, SmartyApp)
        If app.IsWindowsUpdate AndAlso Not ShowUpdates Then Return False
        If app.IsSystemComponent AndAlso Not ShowSystemComponents Then Return False
        Return True
    End Function
End Class

Public Class HideAllFilter
    Implements BrightIdeasSoftware.IModelFilter

    Public Sub New()

    End Sub

    Public Function Filter(modelObject As Object) As Boolean Implements BrightIdeasSoftware.IModelFilter.Filter
        Return False
    End Function
End Class
End Namespace
