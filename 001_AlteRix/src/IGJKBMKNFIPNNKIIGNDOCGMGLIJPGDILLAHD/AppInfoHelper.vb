Imports System.IO
Imports System.Threading
Imports HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Imports AlteRix

Namespace IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD
Friend Module AppInfoHelper
	Public Function GetShortcutAppId(registryClass As RegistryClasses, keyPath As String) As String
		Return JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(registryClass, keyPath, "ShortcutAppId", String.Empty, False)
	End Function

    Public Function GetPublicKeyToken(registryClass As RegistryClasses, keyPath As String) As String
        ' The token is parsed out of the ShortcutAppId value. An absent value yields an empty
        ' string.
        Return GetPublicKeyToken(JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(registryClass, keyPath, "ShortcutAppId", String.Empty, False))
    End Function

    Public Function GetPublicKeyToken(value As String) As String
        If String.IsNullOrEmpty(value) OrElse Not AFEIGIKILEKEIEMPIPFAAEHFGJPJHKCECBPF.BLJGCCEDINPDOHOIJAGEMPAICAJOFMCDENDA(value, "PublicKeyToken=") Then
            value = String.Empty
            Return value
        End If
        ' Parts are trimmed, so "a, PublicKeyToken=x" still matches. The prefix test is
        ' case-sensitive.
        Dim tokenPart As String = value.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(part As String) part.Trim()).FirstOrDefault(Function(part As String) part.StartsWith("PublicKeyToken="))
        If String.IsNullOrEmpty(tokenPart) Then
            value = String.Empty
            Return value
        End If
        ' Returns everything after the first "=", e.g. "PublicKeyToken=abc123" gives "abc123".
        value = tokenPart.Substring(tokenPart.IndexOf("=", StringComparison.OrdinalIgnoreCase) + 1)
        Return value
    End Function

    Public Function FindLargestMatchingPath(name As String) As String
        ' The name becomes a "*name*" wildcard searched through all subdirectories.
        Dim matches As List(Of String) = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OGGAGGOJJGOOEFMFAKNKNKACLGOLDGNLKENE(FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.HJPKDEAMLPCKDOJAKFHINHLIDOACBOCHCOEF(), SearchOption.AllDirectories, 0, String.Format("*{0}*", name), CancellationToken.None)
        If Not matches.Any() Then
            Return String.Empty
        ElseIf matches.Count = 1 Then
            Return matches.FirstOrDefault()
        End If
        ' With several matches, the largest size wins. On equal sizes the earlier match is kept,
        ' because the ordering is stable.
        Return matches.Select(Function(entryPath As String) New With {.Path = entryPath, .Size = NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.PKMECNFJMKIGDNPONAEDLPOBIPPJAKAIAIIG(entryPath)}).OrderByDescending(Function(item) item.Size).First().Path
    End Function

    End Module
End Namespace
