' Turns folder lists, coded key strings and name sets into AlteRix.RegistryResult lists, and
' narrows a set of folder paths to a case-insensitive set in which no kept path lies under
' another. Coded keys get their hive from the first two characters. Their key path is then
' resolved by trying, in order, the path itself, its parent with the last part as a value name, a
' Wow6432Node variant, HKLM Software\Classes and per-user HKEY_USERS subkeys. Subkey searches walk
' keys recursively and stop early once the class's cancellation token field signals. Each function
' with a Try block hands exceptions to a shared handler and returns whatever it had gathered.
Namespace IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD
Partial Friend Class LCMIEIIKPOEDLANJIHMHJNALADIFBHLJDGKN

    ''' <summary>
    ''' Read by the subkey walk before each subkey and before each recursive descent; a default
    ''' token never signals, so the walk then runs to the end.
    ''' </summary>
    Private NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB As Threading.CancellationToken
    ''' <summary>
    ''' Pairs every non-empty folder with every user name the helper returns and queries that user's
    ''' Installer\UserData Components key through the two-argument overload, so 3 folders and 2
    ''' users make 6 lookups whose results are concatenated.
    ''' </summary>
    Private Function JBONKDDMPGMPNEHDPBPBGJHGLJDHFCDCCOGF(ByVal folders As List(Of String)) As List(Of AlteRix.RegistryResult)

        Dim results As New List(Of AlteRix.RegistryResult)

        Try
            ' A Nothing list throws here inside the Try, goes to the handler and yields an empty
            ' result.
            If folders.Any Then

                For Each folder As String In folders.Where(Function(item) Not String.IsNullOrEmpty(item))

                    For Each user As String In HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.BBNAIBDEOBMDBNAHLCDJEHEDGMACDMAMNAEM()

                        results.AddRange(JBONKDDMPGMPNEHDPBPBGJHGLJDHFCDCCOGF(folder, $"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\{user}\Components"))

                    Next

                Next

            End If

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return results

    End Function

    ''' <summary>
    ''' Keeps drive-rooted paths, resolving ones the helper check rejects, and skips any path that
    ''' starts with one already kept.
    ''' </summary>
    Private Function LMIHLALIGJBHEIMOKIGNFBEPMCICKNFPCLKE(ByVal paths As HashSet(Of String)) As HashSet(Of String)

        Dim result As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Try

            ' Only non-empty entries longer than five characters with ':' second survive, so
            ' "C:\App" passes while "C:\" and "\\srv\x" do not; they are sorted by the length of
            ' the helper's result before going into a case-insensitive set.
            Dim candidates As New HashSet(Of String)(paths.Where(Function(dir) Not String.IsNullOrEmpty(dir) AndAlso dir.Length > 5 AndAlso dir.Substring(1, 1) = ":").OrderBy(Function(item) HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.JDIEPNEKKKLLLLDPOFBEKBPDDBEIOBAJLADP(item).Length), StringComparer.OrdinalIgnoreCase)

            For Each folder As String In candidates

                ' One trailing backslash is dropped ("C:\App\" becomes "C:\App"); when the check
                ' on folder passes that trimmed text is kept, otherwise the path comes from the
                ' helper.
                Dim endsWithSlash As Boolean = folder.EndsWith("\", StringComparison.InvariantCulture),
                    trimmedPath As String = If(endsWithSlash, folder.Substring(0, folder.Length - 1), folder),
                    exists As Boolean = HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.BFHMPOKFJJKNOPPOGGBJMHIMHDFIFMMMAHKG(folder),
                    resolvedPath As String = If(exists, trimmedPath, HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.JDIEPNEKKKLLLLDPOFBEKBPDDBEIOBAJLADP(folder))

                ' A path already in result is skipped, but an empty resolved path still goes on.
                If String.IsNullOrEmpty(resolvedPath) OrElse Not result.Contains(resolvedPath) Then

                    If Not exists Then

                        ' Counts listed entries whose UserFilesAndWindowsDirectory is False: 3 of
                        ' 4 gives 75 percent and qualifies, 2 of 4 gives 50 and does not, and a
                        ' listing of zero or one entries always qualifies.
                        Dim files As List(Of String) = HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.ONLPPAAMPJHBPKHLNKIILOBLLHAPCFGPBPAO(resolvedPath).ToList,
                            matchCount As Integer = files.Where(Function(file) Not file.UserFilesAndWindowsDirectory).Count,
                            percentage As Double = If(matchCount > 0, matchCount / files.Count * 100, 0),
                            isCandidate As Boolean = files.Count <= 1 OrElse percentage > 60

                        ' A qualifying path replaces trimmedPath with the resolved path, so the
                        ' prefix test and Add below use it.
                        If Not exists AndAlso isCandidate Then

                            trimmedPath = resolvedPath

                        ElseIf exists AndAlso Not isCandidate
                            Continue For
                        End If

                    End If

                    If String.IsNullOrEmpty(resolvedPath) OrElse Not result.Contains(resolvedPath) Then
                        ' The prefix test is plain StartsWith, not per folder segment: with
                        ' "C:\App" kept, both "C:\App\Data" and "C:\Apple" are dropped; the second
                        ' helper call sees the path with every '?' removed.
                        If Not result.Any(Function(existing) trimmedPath.StartsWith(existing)) AndAlso
                           Not HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.PNHHEONJFMMKFHHFMLLNPFJHJHCIAJNJAOCK(trimmedPath.Replace("?", String.Empty), True, False) Then result.Add(trimmedPath)
                    End If

                End If

            Next

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Only keys that RegistryClassList contains are decoded; each one that also resolves adds a
    ''' result carrying the resolved hive, path and value name.
    ''' </summary>
    Private Function GMNBIDDFCFBOPGFJONFONENMFMAIEPIJODCD(ByVal keys As HashSet(Of String), ByVal users As List(Of String)) As List(Of AlteRix.RegistryResult)

        Dim results As New List(Of AlteRix.RegistryResult)

        Try

            For Each entry As String In keys.Where(AddressOf AlteRix.RegistryClassList.ContainsKey)

                Dim foundClass As AlteRix.RegistryClasses? = CELLDMBHCAIMEALMBEBGAHCHPGPDALGBFMFN(entry)

                If foundClass.HasValue Then

                    ' The first four characters are treated as the code prefix; a key shorter than
                    ' four characters throws here and the handler ends the whole loop.
                    Dim path As String = entry.Substring(4),
                        valueName As String = String.Empty,
                        hive As AlteRix.RegistryClasses = foundClass.Value

                    If GELEFLLFABLHBODHPJNINGOPPNDNAPELHFJA(hive, path, valueName, users) Then
                        results.Add(New AlteRix.RegistryResult(hive, path, Nothing, valueName, "", False, ""))
                    End If

                End If

            Next

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return results

    End Function

    ''' <summary>
    ''' Rewrites hive and keyPath in place and may set valueName; True means a usable location was
    ''' found.
    ''' </summary>
    Private Function GELEFLLFABLHBODHPJNINGOPPNDNAPELHFJA(ByRef hive As AlteRix.RegistryClasses, ByRef keyPath As String, ByRef valueName As String, ByVal users As List(Of String)) As Boolean

        Try

            Dim currentPath As String = keyPath

            ' Only when the check fails on the full path is the last part tried as a value name.
            If Not HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(hive, keyPath) Then

                If String.IsNullOrEmpty(keyPath) Then
                    Return False
                Else

                    ' For "Software\Foo\Bar" lastPart is "Bar" and the parent below becomes
                    ' "Software\Foo".
                    Dim found As Boolean = False,
                        lastPart As String = currentPath.Substring(currentPath.LastIndexOf("\", StringComparison.Ordinal) + 1)

                    If currentPath.Contains("\") Then currentPath = currentPath.Substring(0, currentPath.LastIndexOf("\", StringComparison.Ordinal))

                    ' If the parent also fails and the path starts with Software, the text from
                    ' keyPath's first backslash is grafted onto Wow6432Node: "Software\Foo\Bar"
                    ' becomes "SOFTWARE\Wow6432Node\Foo"; the index fits currentPath because it is
                    ' a prefix of keyPath.
                    If Not HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(hive, currentPath) AndAlso keyPath.StartsWith("Software", StringComparison.InvariantCultureIgnoreCase) AndAlso keyPath.Contains("\") Then
                        currentPath = "SOFTWARE\Wow6432Node" & currentPath.Substring(keyPath.IndexOf("\", StringComparison.Ordinal))
                    End If

                    ' When this check passes, the parent stays as the key and "Bar" becomes the
                    ' value name; otherwise the function returns False.
                    If Not HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(hive, currentPath) Then
                        currentPath = keyPath
                    Else
                        valueName = lastPart
                        found = True
                    End If

                    If Not found Then Return False
                End If

            End If

            ' An HKCR path found under HKLM Software\Classes switches the hive to HKLM and returns
            ' at once.
            If hive = AlteRix.RegistryClasses.HKEY_CLASSES_ROOT AndAlso HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(AlteRix.RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Classes\" & currentPath) Then
                hive = AlteRix.RegistryClasses.HKEY_LOCAL_MACHINE
                currentPath = "Software\Classes\" & currentPath
                keyPath = currentPath
                Return True
            ElseIf hive = AlteRix.RegistryClasses.HKEY_CURRENT_USER OrElse hive = AlteRix.RegistryClasses.HKEY_CLASSES_ROOT Then

                ' HKCU and unmatched HKCR paths go through users in order, and the first
                ' HKEY_USERS match wins; an HKCU path that passed the first check still returns
                ' False when no user has it.
                For Each user As String In users

                    If HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(AlteRix.RegistryClasses.HKEY_USERS, user & "\" & currentPath) Then
                        hive = AlteRix.RegistryClasses.HKEY_USERS
                        currentPath = user & "\" & currentPath
                        keyPath = currentPath
                        Return True
                    End If

                Next

                Return False
            End If

            ' Other hives keep their hive and store the resolved path, which is the parent when a
            ' value name was split off.
            keyPath = currentPath

            Return True

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' "00" gives HKCR, "01" HKCU, "02" or "22" HKLM and "03" HKEY_USERS; other codes, Nothing and
    ''' one-character strings give Nothing.
    ''' </summary>
    Private Function CELLDMBHCAIMEALMBEBGAHCHPGPDALGBFMFN(ByVal code As String) As AlteRix.RegistryClasses?

        If String.IsNullOrEmpty(code) OrElse code.Length < 2 Then Return Nothing

        Select Case code.Substring(0, 2)
            Case "00" : Return AlteRix.RegistryClasses.HKEY_CLASSES_ROOT
            Case "01" : Return AlteRix.RegistryClasses.HKEY_CURRENT_USER
            Case "22", "02" : Return AlteRix.RegistryClasses.HKEY_LOCAL_MACHINE
            Case "03" : Return AlteRix.RegistryClasses.HKEY_USERS
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' For (HKLM, "Software") and name "Foo" the path checked is "Software\Foo"; each root that
    ''' passes adds a whole-key result.
    ''' </summary>
    Private Function GNLMOLHPNLNMMJELOLOOMNNOAKNNEIALGFMC(ByVal roots As List(Of KeyValuePair(Of AlteRix.RegistryClasses, String)), ByVal name As String) As List(Of AlteRix.RegistryResult)

        Dim results As New List(Of AlteRix.RegistryResult)

        Try

            For Each root As KeyValuePair(Of AlteRix.RegistryClasses, String) In roots

                Dim path As String = root.Value & "\" & name

                If HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.OECONOGLCJHOIGHIIBCKAFOCJGDMBACJAGIB(root.Key, path) Then
                    results.Add(New AlteRix.RegistryResult(root.Key, path, name, "", "", False, "") With {.DeleteEntireFolder = True})
                End If

            Next

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return results

    End Function

    Private Function NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP(ByVal hive As AlteRix.RegistryClasses,
                                                          ByVal keyPath As String,
                                                          ByVal names As HashSet(Of String),
                                                          Optional ByVal recursive As Boolean = False,
                                                          Optional ByVal matchPrefix As Boolean = True) As List(Of AlteRix.RegistryResult)
        ' The function name serves as the return variable, and the sub below fills it in place.
        NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP = New List(Of AlteRix.RegistryResult)
        DIDHNFAPKCNDMLDHCBDOAGNPPADDFAHHOPIP(hive, keyPath, names, NIHOAHCKPKPLKCEJBBPLMDOCGBCBBJGGNEGP, recursive, matchPrefix)
    End Function

    ''' <summary>
    ''' Appends matches to the caller's list rather than returning a new one, so recursive calls
    ''' share one list.
    ''' </summary>
    Private Sub DIDHNFAPKCNDMLDHCBDOAGNPPADDFAHHOPIP(ByVal hive As AlteRix.RegistryClasses,
                                                    ByVal keyPath As String,
                                                    ByVal names As HashSet(Of String),
                                                    ByVal results As List(Of AlteRix.RegistryResult),
                                                    Optional ByVal recursive As Boolean = False,
                                                    Optional ByVal matchPrefix As Boolean = True)

        Try

            ' A True result from this helper ends the walk before any subkey is listed.
            If HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.MLGLGMMIHPMMPMPBEMEJMGLFFEJGBKMIPOHN(hive, keyPath, False, False) Then Return

            For Each subKey As String In HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMOLJELNKDBBMEIMPMBMNPGIJANCKOJGHMDD(hive, keyPath)

                If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then Return

                Dim fullPath As String = keyPath & "\" & subKey

                ' In prefix mode an empty or Nothing entry in names matches every subkey, since VB
                ' compares Nothing equal to ""; otherwise StartsWith is culture-sensitive, while
                ' exact mode uses the set's own comparer.
                If Not String.IsNullOrEmpty(subKey) AndAlso
                    If(
                        matchPrefix,
                        names.Any(Function(prefix) prefix = Nothing OrElse subKey.StartsWith(prefix)),
                        names.Contains(subKey)) Then
                    ' A match is added before its children are visited, so parents precede their
                    ' subkeys in results.
                    results.Add(New AlteRix.RegistryResult(hive, fullPath, subKey, "", "", False, "") With {.DeleteEntireFolder = True})
                End If

                ' An exception in a child call is handled at that level, and the parent's loop
                ' carries on with its next subkey.
                If recursive AndAlso HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB.JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.BJJNLOGGJJEDNDNJDBNEMMBNIFMLIOBNALGH(hive, fullPath) Then

                    If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then Return

                    DIDHNFAPKCNDMLDHCBDOAGNPPADDFAHHOPIP(hive, fullPath, names, results, recursive, matchPrefix)

                End If

            Next

        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

    End Sub

    Private Function PKIHDIPAIHCDMGLCBJKLKKCKEIADOEFLLAOC(ByVal hive As AlteRix.RegistryClasses,
                                                          ByVal keyPath As String,
                                                          ByVal searchName As String,
                                                          ByVal users As List(Of String),
                                                          ByVal names As HashSet(Of String),
                                                          Optional ByVal recursive As Boolean = False,
                                                          Optional ByVal exclusions As List(Of String) = Nothing) As List(Of AlteRix.RegistryResult)
        ' Creates the list and passes it, with every argument, to the helper that fills it.
        PKIHDIPAIHCDMGLCBJKLKKCKEIADOEFLLAOC = New List(Of AlteRix.RegistryResult)
        EGHIPJMIBLOBGFEGCBEFKDAOFPLFJCCNIHJO(hive, keyPath, searchName, users, names, PKIHDIPAIHCDMGLCBJKLKKCKEIADOEFLLAOC, recursive, exclusions)
    End Function

    Private Function DCKEDIKMPPLNCMIKMPIGJHBMDCCEALJFMFDN(ByVal value As String, ByVal knownValues As List(Of String), ByVal knownPrefixes As HashSet(Of String)) As Boolean
        ' AndAlso binds tighter than OrElse, so the prefix test runs even for an empty value:
        ' "FooBar" with prefix "Foo" is True, and any empty prefix makes the result True.
        Return Not String.IsNullOrEmpty(value) AndAlso (knownValues.Contains(value) OrElse knownPrefixes.Contains(value)) OrElse knownPrefixes.Any(Function(prefix) value.StartsWith(prefix))
    End Function

End Class
End Namespace
