' Searches registry keys for entries whose subkey names, value names or value data contain any of
' a set of search terms, and records each hit as a RegistryResult that marks either a single value
' or a whole key for deletion. There are three kinds of search here. One is a recursive subkey
' scan that matches values against terms and file paths. Another reads each subkey's
' shell\open\command default value, in a sequential form and a parallel form. The last tests the
' value data of a key and its subkeys. The functions create the result collection and hand it to a
' recursive Sub that appends to it, so all recursion levels share one list or dictionary. Loops
' poll a shared cancellation flag and stop early, and any exception is passed to a handler and
' ends only the loop of the call that raised it.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports AlteRix
Imports IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Imports IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD.FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP

Namespace IGJKBMKNFIPNNKIIGNDOCGMGLIJPGDILLAHD
Partial Class LCMIEIIKPOEDLANJIHMHJNALADIFBHLJDGKN

#Region "GetUninstallRegKey"

    ''' <summary>
    ''' Walks each subkey of keyPath and adds a result when the subkey name or one of its values
    ''' matches terms. A valueName of "*" examines every value of the subkey. Any other name reads
    ''' just that value and hands its data to the path test with terms and paths. A matched subkey
    ''' is not descended into. An unmatched one is recursed into only when recursive is True and the
    ''' helper at the end of the loop reports True for it.
    ''' </summary>
    Private Sub EGHIPJMIBLOBGFEGCBEFKDAOFPLFJCCNIHJO(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal valueName As String, ByVal terms As List(Of String), ByVal paths As HashSet(Of String), ByVal results As List(Of RegistryResult), Optional recursive As Boolean = False, Optional ignoreKeys As List(Of String) = Nothing)
        Try

            ' When this check reports True for the starting key, nothing under it is searched.
            If OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.MLGLGMMIHPMMPMPBEMEJMGLFFEJGBKMIPOHN(regClass, keyPath, False, False) Then Exit Sub
            For Each subKeyName In JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMOLJELNKDBBMEIMPMBMNPGIJANCKOJGHMDD(regClass, keyPath)

                If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                    Exit Sub
                End If

                Dim fullPath = keyPath & "\" & subKeyName

                ' The same check applied to each subkey skips just that subkey.
                If OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.MLGLGMMIHPMMPMPBEMEJMGLFFEJGBKMIPOHN(regClass, fullPath, False, False) Then Continue For

                If ignoreKeys IsNot Nothing AndAlso ignoreKeys.Any(Function(v) keyPath = v) Then
                    Exit Sub
                End If

                ' A hit on the name marks the whole subkey, and the value checks and recursion
                ' below it are skipped.
                If Not String.IsNullOrEmpty(subKeyName) AndAlso terms.Any(Function(v) subKeyName.Contains(v)) Then
                    results.Add(New RegistryResult(regClass, fullPath, subKeyName, "", "", False, "") With {.DeleteEntireFolder = True})
                    Continue For
                End If

                Dim deleteWhole As Boolean
                If valueName = "*" Then
                    Dim valueNames = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.FPABMIMGMPJNAFLFMOEGFDNOHAJFPHLGEPHM(regClass, fullPath).ToList
                    ' deleteWhole holds when the subkey has one value, or two where one is the
                    ' unnamed default. Example: names {"", "Path"} gives Count 2 with an empty
                    ' name, so a match on Path marks the whole key. With three values it is False,
                    ' and each matching value becomes its own result.
                    deleteWhole = valueNames.Count = 1 OrElse (valueNames.Count = 2 And valueNames.Any(Function(v) String.IsNullOrEmpty(v)))
                    For Each name In valueNames
                        Dim value As String

                        If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then
                            Exit Sub
                        End If

                        value = String.Empty
                        ' Tests run in this order: value name, then value data by substring, then
                        ' the path test, which applies only to data longer than five characters
                        ' that contains a backslash. value stays empty when the name alone
                        ' matched, so that result carries no data.
                        Dim exist As Boolean = terms.Any(Function(v) name.Contains(v))
                        If Not exist Then
                            value = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(regClass, fullPath, name, "", False).ToString()
                            If Not String.IsNullOrEmpty(value) Then
                                exist = terms.Any(Function(v) value.Contains(v))
                                If Not exist AndAlso value.Length > 5 AndAlso value.Contains("\") Then
                                    exist = DCKEDIKMPPLNCMIKMPIGJHBMDCCEALJFMFDN(value, terms, paths)
                                End If
                            End If
                        End If

                        If exist Then
                            If deleteWhole Then
                                results.Add(New RegistryResult(regClass, fullPath, subKeyName, "", "", False, "") With {.DeleteEntireFolder = True})
                                ' Once the whole key is marked, further values add nothing, so the
                                ' loop stops.
                                Exit For
                            Else
                                results.Add(New RegistryResult(regClass, fullPath, subKeyName, name, value, False, ""))
                            End If
                        End If
                    Next
                Else
                    ' For a specific value name the data goes straight to the path test, with no
                    ' plain substring test first.
                    Dim path As String = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(regClass, fullPath, valueName, "", False).ToString()
                    If DCKEDIKMPPLNCMIKMPIGJHBMDCCEALJFMFDN(path, terms, paths) Then
                        results.Add(New RegistryResult(regClass, fullPath, subKeyName, "", "", False, "") With {.DeleteEntireFolder = True})
                        Continue For
                    End If
                End If

                If recursive Then
                    If JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.BJJNLOGGJJEDNDNJDBNEMMBNIFMLIOBNALGH(regClass, fullPath) Then
                        EGHIPJMIBLOBGFEGCBEFKDAOFPLFJCCNIHJO(regClass, fullPath, valueName, terms, paths, results, recursive, ignoreKeys)
                    End If
                End If
            Next
        Catch ex As Exception
            ' An error ends this key's scan, but results already added remain. Because the
            ' recursive call catches its own errors, the caller's loop carries on.
            EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a fresh list filled by the command-value scan below.
    ''' </summary>
    Private Function MONJOFGPNGHHILFAEGKHNGIOMLEPODHNAHDA(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal terms As HashSet(Of String), Optional ByVal subFolders As Boolean = False) As List(Of RegistryResult)
        Dim result As New List(Of RegistryResult)
        GMIAKBJKNNLPJBNHNONEENIBNFMFIKFBBOCA(regClass, keyPath, terms, result, subFolders)
        Return result
    End Function

    ''' <summary>
    ''' For each subkey, reads the default value of its shell\open\command key, passes it through
    ''' JLLGNPGLCJKHOMDHMCDGLDINACIDHKMGDCIF, and adds a whole-key result when the outcome contains
    ''' any term. Unlike the first scan, a matching subkey is still recursed into when subFolders is
    ''' True, so nested matches are reported too.
    ''' </summary>
    Private Sub GMIAKBJKNNLPJBNHNONEENIBNFMFIKFBBOCA(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal terms As HashSet(Of String), ByVal results As List(Of RegistryResult), Optional ByVal subFolders As Boolean = False)
        Try
            For Each subKeyName In JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMOLJELNKDBBMEIMPMBMNPGIJANCKOJGHMDD(regClass, keyPath)
                Dim fullPath As String = keyPath & "\" & subKeyName
                Dim exepath As String = JLLGNPGLCJKHOMDHMCDGLDINACIDHKMGDCIF(JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(regClass, fullPath & "\shell\open\command", "", "", False))

                If Not String.IsNullOrEmpty(exepath) AndAlso terms.Any(Function(v) exepath.Contains(v)) Then
                    results.Add(New RegistryResult(regClass, fullPath, subKeyName, "", "", True, "") With {.DeleteEntireFolder = True})
                End If

                If subFolders AndAlso JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.BJJNLOGGJJEDNDNJDBNEMMBNIFMLIOBNALGH(regClass, fullPath) Then
                    GMIAKBJKNNLPJBNHNONEENIBNFMFIKFBBOCA(regClass, fullPath, terms, results, subFolders)
                End If
            Next
        Catch ex As Exception
            EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parallel form of the command scan. Results gather in a ConcurrentDictionary used as a set,
    ''' so equal results found on different threads appear once, and the keys are ordered before
    ''' they are returned.
    ''' </summary>
    Private Function NGIIADJNNFKBAMCHCOFAGDLAFCAODNDNEKDM(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal terms As HashSet(Of String), Optional ByVal subFolders As Boolean = False, Optional ByVal sort As Boolean = True, Optional ByVal folder As Boolean = False, Optional ByVal full As Boolean = False) As List(Of RegistryResult)
        Dim found As New ConcurrentDictionary(Of RegistryResult, Byte)
        OFKFOAPAAFFCJJEPIAKJKEJFCJALFDBDLBNB(regClass, keyPath, terms, found, subFolders, sort, folder, full)
        Return found.Keys.OrderBy(Function(k) k).ToList
    End Function

    Private Sub OFKFOAPAAFFCJJEPIAKJKEJFCJALFDBDLBNB(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal terms As HashSet(Of String), ByVal found As ConcurrentDictionary(Of RegistryResult, Byte), Optional ByVal subFolders As Boolean = False, Optional ByVal sort As Boolean = True, Optional ByVal folder As Boolean = False, Optional ByVal full As Boolean = False)
        Try
            ' The names are materialized once so Parallel.ForEach runs over a fixed list.
            Dim subKeyNames = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMOLJELNKDBBMEIMPMBMNPGIJANCKOJGHMDD(regClass, keyPath).ToList
            ' Up to five subkeys are read at a time. Each recursion level opens its own parallel
            ' loop, so total concurrency across levels can exceed five.
            Parallel.ForEach(subKeyNames, New ParallelOptions With {.MaxDegreeOfParallelism = 5},
                Sub(subKeyName, state)
                    If Not String.IsNullOrEmpty(subKeyName) Then
                        Dim exepath As String = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(regClass, keyPath & "\" & subKeyName & "\shell\open\command", "", "", False).ToString

                        If eNS(terms, exepath) OrElse terms.Any(Function(v) exepath.Contains(v)) Then
                            ' DeleteEntireFolder is set only when both full and folder are True.
                            ' Otherwise the result names the key without marking it whole.
                            Dim k As New RegistryResult(regClass, keyPath & "\" & subKeyName, subKeyName, "", "", True, "") With {.DeleteEntireFolder = full AndAlso folder}
                            ' TryAdd can be called from concurrent threads, and a result equal to
                            ' one already present is dropped.
                            found.TryAdd(k, 1)
                        End If
                    End If
                End Sub)

            ' Recursion starts only after every direct subkey has been tested, and it runs over a
            ' fresh enumeration of subkey names.
            If subFolders AndAlso JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.BJJNLOGGJJEDNDNJDBNEMMBNIFMLIOBNALGH(regClass, keyPath) Then
                Parallel.ForEach(JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMOLJELNKDBBMEIMPMBMNPGIJANCKOJGHMDD(regClass, keyPath), New ParallelOptions With {.MaxDegreeOfParallelism = 5},
                    Sub(subKey, state)
                        OFKFOAPAAFFCJJEPIAKJKEJFCJALFDBDLBNB(regClass, keyPath & "\" & subKey, terms, found, subFolders, sort, folder, full)
                    End Sub)
            End If
        Catch ex As Exception
            ' An exception from either parallel loop arrives here wrapped in an AggregateException
            ' and ends this level. Entries that other levels put in found are kept.
            EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the single-key search for each (registry class, path) pair in list order and
    ''' concatenates the results. Cancellation stops the loop before the next pair and returns what
    ''' was already found.
    ''' </summary>
    Private Function ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(ByVal keys As List(Of KeyValuePair(Of RegistryClasses, String)), ByVal terms As HashSet(Of String), Optional ByVal valueName As String = "", Optional ByVal recursive As Boolean = True, Optional ByVal extraFlag As Boolean = False, Optional ByVal wholeKey As Boolean = False) As List(Of RegistryResult)
        Dim result As New List(Of RegistryResult)
        For Each entry In keys
            If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then Exit For
            result.AddRange(ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(entry.Key, entry.Value, terms, valueName, recursive, wholeKey))
        Next
        Return result
    End Function

    Private Function ACEEJOPPHLBFOHKACJIBMDCEJBPPANAKKCOE(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal terms As HashSet(Of String), Optional ByVal valueName As String = "", Optional ByVal recursive As Boolean = True, Optional ByVal wholeKey As Boolean = False) As List(Of RegistryResult)
        Dim result As New List(Of RegistryResult)
        KHANAENOGCLFAPNMBABBHLDJJGODNOFGKGKB(regClass, keyPath, terms, result, valueName, recursive, wholeKey)
        Return result
    End Function

    ''' <summary>
    ''' Tests the values of keyPath and of each direct subkey against terms, recursing into subkeys
    ''' when recursive is True and the helper reports True for them. Each subkey's values are tested
    ''' before its recursive call.
    ''' </summary>
    Private Sub KHANAENOGCLFAPNMBABBHLDJJGODNOFGKGKB(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal terms As HashSet(Of String), ByVal results As List(Of RegistryResult), Optional ByVal valueName As String = "", Optional ByVal recursive As Boolean = True, Optional ByVal wholeKey As Boolean = False)
        Try
            If OEBMMJLHLEMFHDOEIMCEEEILAEKCJJGCDFAD.MLGLGMMIHPMMPMPBEMEJMGLFFEJGBKMIPOHN(regClass, keyPath, False, False) Then Exit Sub

            ' An empty subkey name makes the helper test keyPath itself rather than a child.
            results.AddRange(FAEBDJKKGCGPKMOGAJKCNKOCLPCNANHMMGJE(regClass, keyPath, String.Empty, terms, wholeKey, valueName))

            For Each subKeyName In JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMOLJELNKDBBMEIMPMBMNPGIJANCKOJGHMDD(regClass, keyPath)
                If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then Exit For
                results.AddRange(FAEBDJKKGCGPKMOGAJKCNKOCLPCNANHMMGJE(regClass, keyPath, subKeyName, terms, wholeKey, valueName))
                Dim subKeyPath = keyPath & "\" & subKeyName
                If recursive AndAlso JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.BJJNLOGGJJEDNDNJDBNEMMBNIFMLIOBNALGH(regClass, subKeyPath) Then
                    KHANAENOGCLFAPNMBABBHLDJJGODNOFGKGKB(regClass, subKeyPath, terms, results, valueName, recursive, wholeKey)
                End If
            Next
        Catch ex As Exception
            EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when text equals a term or contains one as a substring, and null or empty text
    ''' never matches. String.Contains is ordinal and case-sensitive, so "App" does not match "app".
    ''' </summary>
    Private Function JJDIGGOLOMFPMKKJHOKJMACEPCNGFIFGMDNP(ByVal text As String, ByVal terms As HashSet(Of String)) As Boolean
        If Not String.IsNullOrEmpty(text) Then
            Return terms.Contains(text) OrElse terms.Any(Function(v) text.Contains(v))
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds subKeyPath from keyPath plus an optional child name, then tests value data against
    ''' terms. With "*" every value is read in parallel; otherwise only valueName is read. A hit on
    ''' the unnamed default value, or any hit when wholeKey is True, becomes a whole-key result with
    ''' empty name and data. Other hits record the value name and data. Example: the default
    ''' valueName "" makes any match mark the whole key.
    ''' </summary>
    Private Function FAEBDJKKGCGPKMOGAJKCNKOCLPCNANHMMGJE(ByVal regClass As RegistryClasses, ByVal keyPath As String, ByVal subKeyName As String, ByVal terms As HashSet(Of String), ByVal wholeKey As Boolean, ByVal valueName As String) As List(Of RegistryResult)
        Dim subKeyPath = keyPath & If(Not String.IsNullOrEmpty(subKeyName), "\" & subKeyName, String.Empty)
        Dim T As New List(Of RegistryResult)
        If valueName = "*" Then
            Parallel.ForEach(JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.FPABMIMGMPJNAFLFMOEGFDNOHAJFPHLGEPHM(regClass, subKeyPath), New ParallelOptions With {.MaxDegreeOfParallelism = 5}, Sub(name, state)
                                                                                                                                                If NCIPDFDAHPEKOMALLELDOFEHHIPMHDNLOEPB.IsCancellationRequested Then Exit Sub
                                                                                                                                                Dim data = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(regClass, subKeyPath, name, "", False).ToString
                                                                                                                                                If JJDIGGOLOMFPMKKJHOKJMACEPCNGFIFGMDNP(data, terms) Then
                                                                                                                                                    ' List(Of T) is not thread-safe, so adds from the
                                                                                                                                                    ' parallel workers are serialized under this lock.
                                                                                                                                                    SyncLock T
                                                                                                                                                        T.Add(New RegistryResult(regClass, subKeyPath, subKeyName, If(wholeKey OrElse name = "", String.Empty, name), If(wholeKey OrElse name = "", String.Empty, data), False, "") With {.DeleteEntireFolder = wholeKey OrElse name = ""})
                                                                                                                                                    End SyncLock
                                                                                                                                                End If
                                                                                                                                            End Sub)
        Else
            Dim cb = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(regClass, subKeyPath, valueName, "", False).ToString
            If JJDIGGOLOMFPMKKJHOKJMACEPCNGFIFGMDNP(cb, terms) Then
                T.Add(New RegistryResult(regClass, subKeyPath, subKeyName, If(wholeKey OrElse valueName = "", String.Empty, valueName), If(wholeKey OrElse valueName = "", String.Empty, cb), False, "") With {.DeleteEntireFolder = wholeKey OrElse valueName = ""})
            End If

        End If
        Return T
    End Function

#End Region

End Class
End Namespace
