' Model filter that decides whether each SmartyApp is shown in the list, using criteria fixed at
' construction. The tests run in a set order. First, the exclusion and "only" flags reject an app
' outright. Next, the text or path search sets a match result, and the size threshold can only
' narrow it. Finally, at most one of the broken, snapshot, modern or group restrictions decides
' the answer.
Imports AlteRix.Classes
Imports BrightIdeasSoftware

Namespace AlteRix.Templates
    Public Class ClassFactoryTemplate : Inherits AbstractModelFilter
        Private ReadOnly m_SearchString As String
        ''' <summary>
        ''' Nothing turns the size test off. Otherwise, m_UnderSpecifiedSize chooses whether this
        ''' value is an upper bound or a lower bound.
        ''' </summary>
        Private ReadOnly m_SearchSize As Long?
        Private ReadOnly m_UnderSpecifiedSize As Boolean
        Private ReadOnly m_NoWinUpdates As Boolean
        Private ReadOnly m_NoSystemComponents As Boolean
        Private ReadOnly m_ShowOnlySnapshots As Boolean
        Private ReadOnly m_ShowOnlyBroken As Boolean
        Private ReadOnly m_OnlyRecent As Boolean
        Private ReadOnly m_OnlyRare As Boolean
        Private ReadOnly m_OnlyNew As Boolean
        Private ReadOnly m_GroupName As String


        Public Sub New(searchString As String,
                       noWinUpdates As Boolean,
                       noSystemComponents As Boolean,
                       searchSize As Long?,
                       Optional underSpecifiedSize As Boolean = False,
                       Optional showOnlySnapshots As Boolean = False,
                       Optional groupName As String = "",
                       Optional showOnlyBroken As Boolean = False,
                       Optional onlyRecent As Boolean = False,
                       Optional onlyRare As Boolean = False,
                       Optional onlyNew As Boolean = False)
            MapFactoryTemplate.SetCollection()
            m_SearchString = searchString
            m_SearchSize = searchSize
            m_UnderSpecifiedSize = underSpecifiedSize
            m_NoSystemComponents = noSystemComponents
            m_NoWinUpdates = noWinUpdates
            m_ShowOnlySnapshots = showOnlySnapshots
            m_GroupName = groupName
            m_ShowOnlyBroken = showOnlyBroken
            m_OnlyRecent = onlyRecent
            m_OnlyRare = onlyRare
            m_OnlyNew = onlyNew
        End Sub

        ''' <summary>
        ''' Expects a SmartyApp; any other type makes the CType cast throw.
        ''' </summary>
        Public Overrides Function Filter(o As Object) As Boolean
            Dim app As SmartyApp = CType(o, SmartyApp)


            If app.IsWindowsUpdate AndAlso
               m_NoWinUpdates Then Return False
            If app.IsSystemComponent AndAlso
               m_NoSystemComponents Then Return False

            ' Under OnlyNew, an app that is either new or updated passes; only an app that is
            ' neither is rejected.
            If m_OnlyNew AndAlso
               Not app.IsNew AndAlso
               Not app.IsUpdated Then Return False

            If m_OnlyRecent AndAlso
               Not app.IsRecentlyInstalled Then Return False

            If m_OnlyRare AndAlso
               Not app.IsRarelyUsed Then Return False

            Dim isMatch As Boolean

            ' An empty or Nothing search matches every app. A search that is not a path matches
            ' anywhere in Name, ignoring case, so "ed" matches "Editor".
            If String.IsNullOrEmpty(m_SearchString) Then
                isMatch = True
            ElseIf Not m_SearchString.IsPath() Then
                isMatch =
                    app.Name.IndexOf(m_SearchString,
                                     StringComparison.OrdinalIgnoreCase) >= 0
            Else
                ' A path search must be a case-insensitive prefix of the install location. For
                ' example, "C:\Tools" matches "c:\tools\app". An app with no install location
                ' never matches.
                isMatch =
                    Not String.IsNullOrEmpty(app.InstallLocation) AndAlso
                    app.InstallLocation.StartsWith(m_SearchString,
                                                   StringComparison.
                                                       OrdinalIgnoreCase)
            End If

            ' When a size is requested, an app of unknown size fails. For example, with a target
            ' of 1000 and an app size of 1500, the app passes as a lower bound but fails as an
            ' upper bound.
            If m_SearchSize IsNot Nothing Then
                isMatch = If(isMatch AndAlso app.Size IsNot Nothing AndAlso
                             SizeConditionIsMet(m_SearchSize.Value, app.Size.Value,
                                                m_UnderSpecifiedSize), True, False)
            End If

            ' The first enabled restriction among broken, snapshot, "modern" and group name
            ' returns here, so the later ones are skipped. For example, with showOnlyBroken set,
            ' the group name is ignored.
            If m_ShowOnlyBroken Then _
                Return If(app.IsBroken, isMatch, False)

            If m_ShowOnlySnapshots Then _
                Return If(app.HasSnapshot, isMatch, False)

            ' The literal "modern", compared case-sensitively, selects by IsModernApp instead of
            ' by GroupId.
            If m_GroupName.Equals("modern") Then _
                Return If(app.IsModernApp, isMatch, False)


            ' Any other non-empty group name must equal the app's GroupId, ignoring case.
            If Not String.IsNullOrEmpty(m_GroupName) Then
                Return isMatch AndAlso
                       Not String.IsNullOrEmpty(app.GroupId) AndAlso
                       app.GroupId.Equals(m_GroupName,
                                          StringComparison _
                                              .InvariantCultureIgnoreCase)
            End If

            Return isMatch
        End Function

        Private Function SizeConditionIsMet(targetSize As Long,
                                            appSize As Long,
                                            Optional underSize As Boolean =
                                                     False) As Boolean
            ' Both bounds are inclusive, so an app exactly at the target size passes in either
            ' mode.
            If Not underSize Then _
                Return appSize >= targetSize

            Return appSize <= targetSize
        End Function
    End Class
End Namespace
