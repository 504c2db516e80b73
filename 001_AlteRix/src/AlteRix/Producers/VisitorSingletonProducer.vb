' Reads the Windows UserAssist records of programs the current user has launched, decodes them
' into UserAssistData entries and keeps them in a module-level list. Init must run first: it
' replaces the list, and the per-app GetUserAssistData lookup searches only that cached list,
' returning Nothing while it is empty. While parsing, entries whose last run is older than 44 days
' are set to the current time when the program is running or is an enabled startup entry, so such
' apps still look recently used.
Imports System.IO
Imports System.Linq
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Properties
Imports AlteRix.Strategies
Imports AlteRix.StartupManager
Imports ErrorHandling

Namespace AlteRix.Producers
Module VisitorSingletonProducer

    ''' <summary>
    ''' Cache filled by Init and read through CalcItem; it holds only the results of the last Init
    ''' call.
    ''' </summary>
    Private facadeWrapper As New List(Of UserAssistData)

    ReadOnly Property CalcItem As IList(Of UserAssistData)
        Get
            Return facadeWrapper
        End Get
    End Property

    Sub Init(smartyApps As List(Of SmartyApp))
        facadeWrapper = GetUserAssistData(smartyApps).ToList
    End Sub

    ''' <summary>
    ''' Method to retrieve and decode UserAssist data from the Windows Registry.
    ''' This data is useful for tracking applications that have been run by the user.
    ''' </summary>
    ''' <returns>A list of possible installed apps from reg</returns>
    Private Function GetUserAssistData(smartyApps As List(Of SmartyApp)) As IEnumerable(Of UserAssistData)
        Dim results As New List(Of UserAssistData)
        Dim startups As List(Of StartupItem) = Nothing
        Dim dateAgo As Date = Date.Today.AddDays(-44) ' RULE: aging 6 weeks

        ' Each subkey under UserAssist holds its own Count subkey of records whose value names are
        ' ROT13-encoded paths.
        For Each section In SmartyRegistry.EnumerateSections(RegistryClasses.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist")
            Dim regBase = "Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\" & section & "\Count"

            For Each keyValue In SmartyRegistry.EnumerateValues(RegistryClasses.HKEY_CURRENT_USER, regBase)
                Try
                    ' Names that already start with UEME are left as they are, and all other names
                    ' are decoded with Rot13; either way, a result starting with UEME is skipped
                    ' below.
                    Dim UpdatedName = If(keyValue.StartsWith("UEME"), keyValue, Rot13(keyValue))
                    ' Keeps only names of at least four characters that start either with a braced
                    ' folder GUID or with a drive path such as C:\..., where characters 1 and 2
                    ' are :\.
                    If String.IsNullOrEmpty(UpdatedName) OrElse UpdatedName.StartsWith("UEME") OrElse UpdatedName.Length < 4 OrElse Not (UpdatedName.StartsWith("{") OrElse UpdatedName.Substring(1, 2) = ":\") Then Continue For

                    If UpdatedName.StartsWith("{") Then
                        ' Takes the text between the leading { and the first }: for {ABC}\x.exe,
                        ' IndexOf gives 4, so Substring(1, 3) yields ABC. If the GUID resolves to
                        ' a folder path, the braced part is replaced by it; otherwise the name
                        ' keeps the GUID.
                        Dim GUID As String = UpdatedName.Substring(1, UpdatedName.IndexOf("}", StringComparison.Ordinal) - 1)
                        Dim path As String = Library.SpecialFolders.GetPathFromGuid(GUID)
                        If Not String.IsNullOrEmpty(path) Then
                            UpdatedName = UpdatedName.Replace("{" & GUID & "}", path)
                        End If
                    End If

                    Dim binHex As Byte() = SmartyRegistry.GetBytes(RegistryClasses.HKEY_CURRENT_USER, regBase, keyValue)
                    Dim session As Integer
                    Dim pid As Integer
                    Dim count As Integer
                    Dim recent As Date

                    Using stream = New MemoryStream(binHex)
                        Using reader = New BinaryReader(stream)
                            ' The record layout depends on its size. A 16-byte record holds
                            ' session at offset 0, count at 4 and a FILETIME at 8, and its count
                            ' is reduced by 5. A 72-byte record holds count at 4, the value stored
                            ' in pid at 12 and the FILETIME at 60. Other sizes are skipped, as is
                            ' any zero FILETIME, and Continue For leaves both Using blocks,
                            ' disposing them.
                            Select Case binHex.Length

                                Case 16
                                    session = reader.ReadInt32()
                                    count = reader.ReadInt32()
                                    Dim ok = reader.ReadInt64()
                                    If ok = 0 Then Continue For
                                    recent = Date.FromFileTime(ok)
                                    count = count - 5

                                Case 72
                                    reader.ReadInt32()
                                    count = reader.ReadInt32()
                                    reader.ReadInt32()
                                    pid = reader.ReadInt32()
                                    reader.ReadBytes(44)
                                    Dim ok = reader.ReadInt64()
                                    If ok = 0 Then Continue For
                                    recent = Date.FromFileTime(ok)

                                Case Else
                                    Continue For

                            End Select
                        End Using
                    End Using

                    Dim Result As New UserAssistData()
                    Result.SessionId = session
                    ' LaunchCount receives pid, which stays 0 for 16-byte records.
                    Result.LaunchCount = pid
                    Result.TotalLaunchCount = count
                    Result.LastRun = recent
                    Result.Path = UpdatedName
                    Result.Key = section

                    Try
                        ' Only entries older than dateAgo are checked. The startup list is fetched
                        ' once per call, on the first entry that needs it, and shared by the rest.
                        ' A failure here is reported, but the entry is still added with the
                        ' LastRun read from the registry.
                        If Result.LastRun < dateAgo Then
                            If Not String.IsNullOrEmpty(Result.Name) AndAlso Process.GetProcessesByName(Result.Name).Any Then
                                ' by ProcessName
                                Result.LastRun = Date.Now
                            ElseIf Not String.IsNullOrEmpty(Result.Path) AndAlso Result.Path.Length > 4 Then
                                ' by Startup
                                If startups Is Nothing Then startups = StartupHelpers.StartupService.GetItems(smartyApps, True).ToList
                                ' A match is an enabled startup item whose target contains the
                                ' path, compared without regard to case.
                                If startups.Any(Function(i) i.IsEnabled AndAlso SmartyUtils.ContainsNoCase(i.Target, Result.Path)) Then
                                    Result.LastRun = Date.Now
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        Handle(ex, Nothing, True, Nothing)
                    End Try

                    results.Add(Result)
                Catch ex As Exception
                    ' A failure on one value is reported, only that value is dropped, and the loop
                    ' moves on.
                    Handle(ex, Nothing, True, Nothing)
                End Try
            Next
        Next

        Return results
    End Function

    Function GetUserAssistData(app As SmartyApp) As UserAssistData
        Try
            ' Windows updates, system components and apps with no install location, or one
            ' containing {, get no lookup.
            If app Is Nothing OrElse app.IsWindowsUpdate OrElse app.IsSystemComponent OrElse String.IsNullOrEmpty(app.InstallLocation) OrElse app.InstallLocation.Contains("{") Then Return Nothing
            If Not CalcItem.Any Then Return Nothing

            ' Matches on the cleaned app name or on an exact, case-insensitive install location;
            ' among the matches, the one with the newest LastRun wins.
            Dim fb = CalcItem.Where(Function(u) u.Name.Equals(Bootstrap.AppDiscovery.GetCleanAppName(app.Name, False, ""), StringComparison.InvariantCultureIgnoreCase) OrElse u.Path.Equals(app.InstallLocation, StringComparison.InvariantCultureIgnoreCase)).ToList
            If Not fb.Any Then Return Nothing

            Return fb.OrderByDescending(Of Date)(Function(u) u.LastRun).First
        Catch ex As Exception
            Handle(ex, Nothing, True, Nothing)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Encodes a string using ROT13 cipher.
    ''' ROT13 ("rotate by 13 places") obscures text by replacing each letter with the letter 13 places
    ''' further along the alphabet. This method is notable for not requiring a key for decryption,
    ''' as applying ROT13 twice returns the original text.
    ''' </summary>
    ''' <param name="cypherText">The string to encode with ROT13.</param>
    ''' <returns>The ROT13 encoded string.</returns>
    Private Function Rot13(cypherText As String) As String
        Dim builder As New Text.StringBuilder
        With cypherText.GetEnumerator
            While .MoveNext
                ' Letters are tested in upper case but shifted from the original character, so
                ' case is kept: a becomes n and N becomes A. Any other character is appended after
                ' Char.ToUpper.
                Dim ch As Char = Char.ToUpper(.Current)
                If ch >= "A"c AndAlso ch <= "M"c Then
                    builder.Append(Convert.ToChar(Convert.ToUInt16(.Current) + 13))
                ElseIf ch >= "N"c AndAlso ch <= "Z"c Then
                    builder.Append(
                            Convert.ToChar(Convert.ToUInt16(.Current) - 13))
                Else
                    builder.Append(ch)
                End If
            End While
        End With

        Return builder.ToString
    End Function

End Module
End Namespace
