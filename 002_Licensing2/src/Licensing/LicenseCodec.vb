' Turns the license and settings fields of LicenseData into LicenseDocument trees, encodes them to
' bytes and writes those bytes to files. CreateDocument builds one element from the fields. In it,
' byte data and the nested ExtraDocument become per-byte formatted strings, and StoreData becomes
' one delimited string. Each Encode method writes its document into a MemoryStream through a
' StreamWriter and passes that stream to a new LicenseCodec's EncodeStream. WriteDataFileEx adds
' an outer layer through WrapData, which encodes a second time. SaveSettings rewrites path fields
' relative to the target file only while saving.
Imports StringProtection

Namespace Licensing
Partial Friend NotInheritable Class LicenseCodec
    Partial Friend NotInheritable Class LicenseData



        ''' <summary>
        ''' Builds a new document whose root gets one element; every field is stored as a named
        ''' string value, in the order the SetValue calls appear below.
        ''' </summary>
        Public Function CreateDocument() As LicenseDocument

            Dim doc As LicenseDocument = New LicenseDocument()
            Dim xe As LicenseElement = New LicenseElement(EncodedStrings.GetString(13298))

            Dim result As String = ""
            Dim i As Integer
            i = 0
            ' GetKeyBytes is called again for the bound and for each byte. Each byte is formatted
            ' with the same format string and appended with no separator between bytes.
            While i < PasswordKey.GetKeyBytes().Length
                result += PasswordKey.GetKeyBytes()(i).ToString(EncodedStrings.GetString(2160))
                i += 1
            End While

            xe.SetValue(EncodedStrings.GetString(10122), result, "")
            xe.SetValue(EncodedStrings.GetString(11296), PasswordChanged.ToString(), "")

            ' Year, month and day are each formatted and joined without separators; month and day
            ' share one format string. The time of day is not stored.
            xe.SetValue(EncodedStrings.GetString(11338), RegistrationDate.Year.ToString(EncodedStrings.GetString(2168)) & RegistrationDate.Month.ToString(EncodedStrings.GetString(2176)) & RegistrationDate.Day.ToString(EncodedStrings.GetString(2176)), "")

            xe.SetValue(EncodedStrings.GetString(12350), IsRegistered.ToString(), "")

            xe.SetValue(EncodedStrings.GetString(11140), ShowBin.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(11178), AllowErrorReports.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(11216), ShowGroups.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(11258), ShowLibrary.ToString(), "")

            xe.SetValue(EncodedStrings.GetString(12400), IsEvaluation.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(12454), EvaluationKind.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(12504), EvaluationDays.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(12136), ShowInTray.ToString(), "")

            ' A new KeyProvider's bytes overwrite the KeyBytes field as a side effect of building
            ' the document. The Base64 value written is of these new bytes, not whatever KeyBytes
            ' held before.
            KeyBytes = New KeyProvider().GetKeyBytes()
            xe.SetValue(EncodedStrings.GetString(13334), System.Convert.ToBase64String(KeyBytes), "")

            xe.SetValue(EncodedStrings.GetString(12198), AutoSaveOnExit.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(12270), AutoSaveOnChange.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(11826), StartAuthMode.ToString(), "")
            xe.SetValue(EncodedStrings.GetString(11874), InactivityAuthMode.ToString(), "")

            'additional options

            Dim strWriter As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter)
            ' ExtraDocument is written into a memory buffer, and its bytes are formatted one by
            ' one like the password key, so the nested document travels as a single string value.
            ExtraDocument.WriteToStream(sWriter)
            Dim docBytes As Byte() = strWriter.ToArray()
            Dim resultd As String = ""
            Dim j As Integer
            For j = 0 To docBytes.Length - 1
                resultd += docBytes(j).ToString(EncodedStrings.GetString(2160))
            Next
            ' ToArray has already copied the bytes, so closing here only releases the writer and
            ' stream.
            sWriter.Close()
            strWriter.Close()

            xe.SetValue(EncodedStrings.GetString(13382), resultd, "")
            xe.SetValue(EncodedStrings.GetString(13254), UserText, "")

            Dim pmoS As String = ""
            ' Each key and value goes through the same two Replace calls and is followed by the
            ' separator. Two entries give key1 S value1 S key2 S value2 S, ending with a trailing
            ' separator. Hashtable enumeration order is not fixed, so entry order can differ
            ' between calls. An empty table gives an empty string.
            Dim de As IDictionaryEnumerator = StoreData.GetEnumerator()
            While (de.MoveNext())
                pmoS = pmoS + de.Key.ToString().Replace(EncodedStrings.GetString(10286), EncodedStrings.GetString(10292)).Replace(EncodedStrings.GetString(2988), EncodedStrings.GetString(10308)) + EncodedStrings.GetString(2988) + de.Value.ToString().Replace(EncodedStrings.GetString(10286), EncodedStrings.GetString(10292)).Replace(EncodedStrings.GetString(2988), EncodedStrings.GetString(10308)) + EncodedStrings.GetString(2988)
            End While

            ' This replacement runs once over the whole joined string, after every entry has been
            ' escaped and separated.
            pmoS = pmoS.Replace(EncodedStrings.GetString(10324), EncodedStrings.GetString(10330))

            xe.SetValue(EncodedStrings.GetString(10336), pmoS, "")

            ' The element is attached only after every value is set. The document is returned, not
            ' written anywhere.
            doc.GetRoot().AddElement(xe)

            Return doc

        End Function

        ''' <summary>
        ''' Encodes the settings document built with both flags False; EncodeStream gets True as its
        ''' second argument.
        ''' </summary>
        Public Function EncodeSettings() As Byte()
            Dim doc As LicenseDocument = Me.CreateSettingsDocument(False, False)
            Dim strWriter As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter)
            doc.WriteToStream(sWriter)
            Dim xfp As LicenseCodec = New LicenseCodec()
            Return xfp.EncodeStream(strWriter, True)
        End Function

        ''' <summary>
        ''' Same steps as EncodeSettings; only the first flag passed to CreateSettingsDocument is
        ''' True.
        ''' </summary>
        Public Function EncodeSettingsVariantA() As Byte()
            Dim doc As LicenseDocument = Me.CreateSettingsDocument(True, False)
            Dim strWriter As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter)
            doc.WriteToStream(sWriter)
            Dim xfp As LicenseCodec = New LicenseCodec()
            Return xfp.EncodeStream(strWriter, True)
        End Function

        ''' <summary>
        ''' Same steps as EncodeSettings; only the second flag is True.
        ''' </summary>
        Public Function EncodeSettingsVariantB() As Byte()
            Dim doc As LicenseDocument = Me.CreateSettingsDocument(False, True)
            Dim strWriter As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter)
            doc.WriteToStream(sWriter)
            Dim xfp As LicenseCodec = New LicenseCodec()
            Return xfp.EncodeStream(strWriter, True)
        End Function

        ''' <summary>
        ''' Same write-then-encode steps, with CreateDocument as the source; WriteDataFileEx uses
        ''' this result as its inner payload.
        ''' </summary>
        Public Function EncodeLicense() As Byte()
            Dim doc As LicenseDocument = Me.CreateDocument()
            Dim strWriter As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter)
            doc.WriteToStream(sWriter)
            Dim xfp As LicenseCodec = New LicenseCodec()
            Return xfp.EncodeStream(strWriter, True)
        End Function

        ''' <summary>
        ''' Shared form of the same steps for a document the caller supplies, so no LicenseData
        ''' instance is needed.
        ''' </summary>
        Public Shared Function EncodeDocument(ByVal xfl As LicenseDocument) As Byte()
            Dim strWriter As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter)
            xfl.WriteToStream(sWriter)
            Dim xfp As LicenseCodec = New LicenseCodec()
            Return xfp.EncodeStream(strWriter, True)
        End Function

        ''' <summary>
        ''' Two encoding passes: EncodeLicense with True, then WrapData, whose outer pass uses
        ''' False. FileMode.Create replaces any existing file.
        ''' </summary>
        Public Sub WriteDataFileEx(ByVal strFN As String)
            Dim byData As Byte() = Me.EncodeLicense()
            byData = Me.WrapData(byData)
            Dim fw As System.IO.FileStream = New System.IO.FileStream(strFN, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
            fw.Write(byData, 0, byData.Length)
            fw.Close()
        End Sub

        ''' <summary>
        ''' Puts the encoded bytes and OldData, each in Base64, under one element of a new document,
        ''' then encodes that document with False.
        ''' </summary>
        Public Function WrapData(ByVal byData As Byte()) As Byte()
            Dim x0lFl As LicenseDocument = New LicenseDocument()
            Dim xel As LicenseElement = New LicenseElement(EncodedStrings.GetString(13422))
            xel.SetValue(EncodedStrings.GetString(13470), System.Convert.ToBase64String(byData), "")
            ' Convert.ToBase64String throws ArgumentNullException on Nothing, so OldData must be
            ' set before wrapping.
            xel.SetValue(EncodedStrings.GetString(13500), System.Convert.ToBase64String(Me.OldData), "")
            x0lFl.GetRoot().AddElement(xel)
            Dim strWriter2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim sWriter2 As System.IO.StreamWriter = New System.IO.StreamWriter(strWriter2)
            x0lFl.WriteToStream(sWriter2)
            Dim xfp As LicenseCodec = New LicenseCodec()
            Return xfp.EncodeStream(strWriter2, False)
        End Function

        ''' <summary>
        ''' Writes the encoded settings as they are. It adds no WrapData layer and leaves paths
        ''' unchanged, unlike SaveSettings.
        ''' </summary>
        Public Sub WriteSettingsFile(ByVal strFN As String)
            Dim byData As Byte() = Me.EncodeSettings()
            Dim fw As System.IO.FileStream = New System.IO.FileStream(strFN, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
            fw.Write(byData, 0, byData.Length)
            fw.Close()
        End Sub

        ''' <summary>
        ''' Compares upper-cased directory names, so the test ignores case. The two removed
        ''' substrings affect only the test, not the returned value. strPath comes back unchanged
        ''' when the test fails or anything throws.
        ''' </summary>
        Public Function MakeRelativePath(ByVal strBaseFN As String, ByVal strPath As String) As String
            Dim s As String
            Try
                If (System.IO.Path.GetDirectoryName(strPath.Replace(EncodedStrings.GetString(13538), "").Replace(EncodedStrings.GetString(13544), "")).ToUpper() & EncodedStrings.GetString(596)).IndexOf((System.IO.Path.GetDirectoryName(strBaseFN) & EncodedStrings.GetString(596)).ToUpper()) >= 0 Then
                    ' Cuts by the length of the base directory from the start of strPath. Base
                    ' C:\Data\app.cfg and path C:\Data\sub\f.txt give length 7 and rest
                    ' \sub\f.txt, which Trim turns into sub\f.txt.
                    Dim rest As String = strPath.Substring(System.IO.Path.GetDirectoryName(strBaseFN).Length)
                    s = rest.Trim("\"c)
                Else
                    s = strPath
                End If
            Catch
                s = strPath
            End Try
            Return s
        End Function

        ''' <summary>
        ''' Joins paths that are not rooted to the base file's directory. Base C:\Data\app.cfg with
        ''' sub\f.txt gives C:\Data\sub\f.txt. Rooted paths come back unchanged.
        ''' </summary>
        Public Function MakeAbsolutePath(ByVal strBaseFN As String, ByVal strPath As String) As String
            Try
                ' Values beginning with "<" are returned as they are, except one specific value,
                ' which goes on to the rooted check.
                If strPath IsNot Nothing AndAlso strPath.Length > 0 AndAlso strPath(0) = "<"c AndAlso strPath <> EncodedStrings.GetString(13550) Then
                    Return strPath
                End If
                ' A Nothing strPath throws at Replace, and the Catch returns it as Nothing.
                If Not System.IO.Path.IsPathRooted(strPath.Replace(EncodedStrings.GetString(13538), "").Replace(EncodedStrings.GetString(13544), "")) Then
                    Return System.IO.Path.GetDirectoryName(strBaseFN) & "\"c & strPath
                End If
                Return strPath
            Catch
                Return strPath
            End Try
        End Function

        ''' <summary>
        ''' Stores paths relative to strFN in the saved file, then puts the earlier values back so
        ''' the object in memory is unchanged.
        ''' </summary>
        Public Sub SaveSettings(ByVal strFN As String, ByVal blnShowPassword As Boolean)
            Dim openAtStart As String = OpenAtStartFile
            Dim recentFile As String = RecentFilePath
            Dim backupFile As String = BackupFileName
            Dim backupDir As String = BackupFolder
            Dim extraFile As String = ExtraFilePath
            ' Trimmed before the backup copy is taken, so the trimmed value is the one kept after
            ' saving.
            AdditionalSaveFileName = AdditionalSaveFileName.Trim()
            Dim additionalSave As String = AdditionalSaveFileName

            ' OpenAtStartFile and RecentFilePath are tested and passed without trimming; the
            ' backup and extra paths are trimmed first. All six fields must be non-Nothing here.
            If OpenAtStartFile.Length > 0 Then
                OpenAtStartFile = MakeRelativePath(strFN, OpenAtStartFile)
            End If
            If RecentFilePath.Length > 0 Then
                RecentFilePath = MakeRelativePath(strFN, RecentFilePath)
            End If
            If BackupFileName.Trim().Length > 0 Then
                BackupFileName = MakeRelativePath(strFN, BackupFileName.Trim())
            End If
            If BackupFolder.Trim().Length > 0 Then
                BackupFolder = MakeRelativePath(strFN, BackupFolder.Trim())
            End If
            If AdditionalSaveFileName.Length > 0 Then
                AdditionalSaveFileName = MakeRelativePath(strFN, AdditionalSaveFileName)
            End If
            If ExtraFilePath.Trim().Length > 0 Then
                ExtraFilePath = MakeRelativePath(strFN, ExtraFilePath.Trim())
            End If

            ' True writes the EncodeSettings bytes; False saves the same settings document through
            ' its own SaveToFile, without EncodeStream.
            If (blnShowPassword) Then
                Dim byData As Byte() = Me.EncodeSettings()
                Dim fw As System.IO.FileStream = New System.IO.FileStream(strFN, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite)
                fw.Write(byData, 0, byData.Length)
                fw.Close()
            Else
                Me.CreateSettingsDocument(False, False).SaveToFile(strFN)
            End If

            ' This runs only if saving completed; an exception above leaves the relative forms in
            ' the fields.
            OpenAtStartFile = openAtStart
            RecentFilePath = recentFile
            ExtraFilePath = extraFile
            AdditionalSaveFileName = additionalSave
            BackupFileName = backupFile
            BackupFolder = backupDir
        End Sub

#Region "Parts"

        Public RecentFilePath As String
        Public BackupFileName As String
        Public BackupFolder As String
        Public ExtraFilePath As String
        Public AdditionalSaveFileName As String
        ''' <summary>
        ''' Its bytes go into the license element, formatted one by one; it must be set before
        ''' CreateDocument.
        ''' </summary>
        Friend PasswordKey As KeyProvider
        Public OpenAtStartFile As String

        Public ShowBin As Boolean
        Public AllowErrorReports As Boolean
        Public ShowGroups As Boolean
        Public ShowLibrary As Boolean

        Public StartAuthMode As Int32
        Public InactivityAuthMode As Int32

        Public ShowInTray As Boolean

        Public AutoSaveOnExit As Boolean

        ''' <summary>
        ''' CreateDocument replaces this each time it runs.
        ''' </summary>
        Public KeyBytes As Byte()

        Public AutoSaveOnChange As Boolean
        Public IsRegistered As Boolean

        ''' <summary>
        ''' Written into the license element as per-byte formatted text.
        ''' </summary>
        Public ExtraDocument As LicenseDocument

        Public UserText As String

        Public PasswordChanged As Boolean

        Public RegistrationDate As System.DateTime
        Public IsEvaluation As Boolean

        ''' <summary>
        ''' Stored through ToString, so the enum member name is written.
        ''' </summary>
        Public EvaluationKind As License.EvaluationType
        Public EvaluationDays As Int32

        ''' <summary>
        ''' Keys and values are flattened through ToString into one escaped, separator-joined value.
        ''' </summary>
        Public StoreData As System.Collections.Hashtable

        ''' <summary>
        ''' Used only by WrapData, next to the encoded license, and never inside CreateDocument.
        ''' </summary>
        Friend OldData As Byte()

#End Region

    End Class
End Class
End Namespace
