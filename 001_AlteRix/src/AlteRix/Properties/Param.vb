Imports System.IO

Namespace AlteRix.Properties
Module Param
    ''' <summary>
    '''     Get ShortcutAppId value at the Windows UninstallKey
    ''' </summary>
    ''' <param name="rootRegKey">The <see cref="RegistryClasses" />.</param>
    ''' <param name="windowsUninstallKey">The <see cref="String" /> RegistryKeyPath.</param>
    ''' <returns>The <see cref="String" /> ShortcutAppId value</returns>
    Public Function GetShortcutAppIdValue(ByVal rootRegKey As RegistryClasses, ByVal windowsUninstallKey As String) As String
        Return BridgeWrapperProperty.GetRegValue(rootRegKey, windowsUninstallKey, "ShortcutAppId", String.Empty, False)
    End Function

    ''' <summary>
    '''     Get ClickOnceToken key at the Windows UninstallKey
    ''' </summary>
    ''' <param name="rootRegKey">The <see cref="RegistryClasses" />.</param>
    ''' <param name="windowsUninstallKey">The <see cref="String" /> RegistryKeyPath.</param>
    ''' <returns>The <see cref="String" /> the ClickOnceToken value.</returns>
    Public Function GetClickOnceToken(ByVal rootRegKey As RegistryClasses, ByVal windowsUninstallKey As String) As String
        ' A missing value defaults to empty, which the overload below returns as empty.
        Dim shortcutAppId As String = BridgeWrapperProperty.GetRegValue(rootRegKey, windowsUninstallKey, "ShortcutAppId", String.Empty, False)

        Return GetClickOnceToken(shortcutAppId)
    End Function

    ''' <summary>
    '''     Get ClickOnceToken key at the Windows UninstallKey
    ''' </summary>
    ''' <param name="clickOnceAppId">The <see cref="String" /> The ShortcutAppId value.</param>
    ''' <returns>The <see cref="String" /> the ClickOnceToken value.</returns>
    Public Function GetClickOnceToken(ByVal clickOnceAppId As String) As String
        If String.IsNullOrEmpty(clickOnceAppId) OrElse Not Strategies.MappingItemStrategy.ContainsNoCase(clickOnceAppId, "PublicKeyToken=") Then
            clickOnceAppId = String.Empty
            Return clickOnceAppId
        End If

        ' ex: ClickOnceToken = CC4CSB24JHN30ABC
        Dim clickOnceToken As String = clickOnceAppId.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).[Select](Function(c) c.Trim()).FirstOrDefault(Function(c) c.StartsWith("PublicKeyToken="))

        ' The earlier check can pass while no comma-separated part, once trimmed, begins with
        ' "PublicKeyToken="; then empty is returned.
        If String.IsNullOrEmpty(clickOnceToken) Then
            clickOnceAppId = String.Empty
            Return clickOnceAppId
        End If

        ' Get ONLY value not key name -> CC4CSB24JHN30ABC
        clickOnceAppId = clickOnceToken.Substring(clickOnceToken.IndexOf("=", StringComparison.InvariantCultureIgnoreCase) + 1)

        Return clickOnceAppId
    End Function

    Public Function GetInstallLocation(clickOnceToken As String) As String
        ' The pattern matches the token anywhere in a folder name, at any depth; an empty token
        ' gives "**", which matches every folder.
        Dim directories As List(Of String) = Consumers.ListenerSingletonConsumer.GetDirectories(Producers.StrategySingletonProducer.AwakeWrapper(), SearchOption.AllDirectories, 0, $"*{clickOnceToken}*", Nothing)
        If Not directories.Any() Then
            Return String.Empty
        ElseIf directories.Count = 1 Then
            Return directories.FirstOrDefault()
        End If

        ' Several folders can match the token, so the size of each match is computed and the
        ' largest is returned; on equal sizes, the one listed first is kept.
        Return directories.[Select](Function(d) New With {
            .Path = d,
            .Size = Consumers.ListenerSingletonConsumer.GetSizeOf(d)
        }).OrderByDescending(Function(d) d.Size).First().Path
    End Function

End Module
End Namespace
