' Reads a ClickOnce application's ShortcutAppId from an uninstall registry key and extracts its
' public key token. It then uses that token to find the application's folder under the ClickOnce
' data directory. Token extraction returns an empty string whenever no usable token is found.
Imports AlteRix
Imports AlteRix.Library

Namespace ClickOnce
    Friend Module ClickOnceHelper

        ''' <summary>
        ''' Returns the raw ShortcutAppId value, which the string overload of GetClickOnceToken
        ''' parses.
        ''' </summary>
        Public Function GetShortcutAppIdValue(rootRegKey As RegistryClasses, ByVal windowsUninstallKey As String) As String
            Return SmartyRegistry.GetRegValue(rootRegKey, windowsUninstallKey, "ShortcutAppId", "", False)
        End Function

        Public Function GetClickOnceToken(rootRegKey As RegistryClasses, ByVal windowsUninstallKey As String) As String
            Return GetClickOnceToken(SmartyRegistry.GetRegValue(rootRegKey, windowsUninstallKey, "ShortcutAppId", "", False))
        End Function

        Public Function GetClickOnceToken(ByVal clickOnceAppId As String) As String
            ' If the PublicKeyToken= text is absent, checked without regard to case, the result is
            ' an empty string.
            If String.IsNullOrEmpty(clickOnceAppId) OrElse Not SmartyUtils.ContainsNoCase(clickOnceAppId, "PublicKeyToken=") Then
                clickOnceAppId = String.Empty
                Return clickOnceAppId
            Else
                Dim clickOnceInfos = clickOnceAppId.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)

                ' Parts are trimmed before a case-sensitive prefix test, so a part such as "
                ' PublicKeyToken=abc" still matches. A lowercase prefix passes the earlier check
                ' but fails here, which also gives an empty string.
                Dim clickOnceToken As String = clickOnceInfos.Select(Function(c) c.Trim()).FirstOrDefault(Function(c) c.StartsWith("PublicKeyToken="))
                If String.IsNullOrEmpty(clickOnceToken) Then
                    clickOnceAppId = String.Empty
                    Return clickOnceAppId
                Else
                    ' Takes everything after the first equals sign, so PublicKeyToken=abc123 gives
                    ' abc123.
                    clickOnceAppId = clickOnceToken.Substring(clickOnceToken.IndexOf("=", StringComparison.InvariantCultureIgnoreCase) + 1)
                    Return clickOnceAppId
                End If
            End If
        End Function

        Public Function GetInstallLocation(ByVal clickOnceToken As String) As String
            ' Searches every subdirectory level for folder names containing the token anywhere in
            ' the name.
            Dim clickOnceAppData As List(Of String) = SmartyFiles.GetDirectories(SpecialFolders.ClickOnceAppData, IO.SearchOption.AllDirectories, 0, String.Format("*{0}*", clickOnceToken), Nothing)

            If Not clickOnceAppData.Any Then
                Return String.Empty
            ElseIf clickOnceAppData.Count = 1 Then
                Return clickOnceAppData.FirstOrDefault
            Else
                ' When there are several matches, the folder with the largest size from
                ' SmartyFiles.GetSizeOf wins. On a tie, the one listed first wins because Order By
                ' is stable.
                Return (From d As String In clickOnceAppData Select Path = d, Size = SmartyFiles.GetSizeOf(d) Order By _
                        Size Descending).First().Path
            End If
        End Function

    End Module
End Namespace
