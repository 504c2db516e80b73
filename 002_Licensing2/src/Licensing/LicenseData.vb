Imports StringProtection

Namespace Licensing
Partial Friend NotInheritable Class LicenseCodec
    Partial Friend NotInheritable Class LicenseData

#Region "License parts"

        ' What the program sets on its license template, and what a license brings for the
        ' validation in FileLicenseProvider. The document this library writes (CreateDocument) holds
        ' none of these, so a file read by LoadFromBytes keeps them as here: an empty key token,
        ' which the validation rejects.
        Friend EncryptionKey As KeyProvider
        Friend KeyInfo As New KeyProvider(New Byte() {})
        Public LicenseFileName As String = ""
        Public UseHardwareLock As Boolean
        Public HardwareOption1 As String = ""
        Public HardwareOption2 As String = ""
        Public HardwareOption3 As String = ""
        Public HardwareOption4 As String = ""
        Public HardwareDocument As LicenseDocument
        Public MachineId As String = ""

#End Region

#Region "The same parts under the names FileLicenseProvider.3.vb uses"

        Friend ReadOnly Property Signature As KeyProvider
            Get
                Return KeyInfo
            End Get
        End Property

        Public Property RequiresValidation As Boolean
            Get
                Return UseHardwareLock
            End Get
            Set(ByVal value As Boolean)
                UseHardwareLock = value
            End Set
        End Property

        Public Property RegisteredName As String
            Get
                Return HardwareOption1
            End Get
            Set(ByVal value As String)
                HardwareOption1 = value
            End Set
        End Property

        Public Property RegisteredCompany As String
            Get
                Return HardwareOption2
            End Get
            Set(ByVal value As String)
                HardwareOption2 = value
            End Set
        End Property

        Public Property ProductCode As String
            Get
                Return HardwareOption3
            End Get
            Set(ByVal value As String)
                HardwareOption3 = value
            End Set
        End Property

        Public Property SerialNumber As String
            Get
                Return HardwareOption4
            End Get
            Set(ByVal value As String)
                HardwareOption4 = value
            End Set
        End Property

        Public Property MachineDocument As LicenseDocument
            Get
                Return HardwareDocument
            End Get
            Set(ByVal value As LicenseDocument)
                HardwareDocument = value
            End Set
        End Property

        Public Property LicenseKey As String
            Get
                Return MachineId
            End Get
            Set(ByVal value As String)
                MachineId = value
            End Set
        End Property

        Public Sub Release()
            Clear()
        End Sub

#End Region

        ''' <summary>
        ''' Wipes a rejected or replaced license: its key material, registration and stored data.
        ''' </summary>
        Public Sub Clear()
            If KeyBytes IsNot Nothing Then Array.Clear(KeyBytes, 0, KeyBytes.Length)
            If PasswordKey IsNot Nothing Then Array.Clear(PasswordKey.GetKeyBytes(), 0, PasswordKey.GetKeyBytes().Length)
            Array.Clear(KeyInfo.GetPublicKeyToken(), 0, KeyInfo.GetPublicKeyToken().Length)
            IsRegistered = False
            MachineId = ""
            HardwareDocument = Nothing
            If StoreData IsNot Nothing Then StoreData.Clear()
        End Sub

        ''' <summary>
        ''' The settings document: the six paths SaveSettings makes relative and the options. The first
        ''' flag adds the password key, the second the key bytes.
        ''' </summary>
        Public Function CreateSettingsDocument(ByVal withPasswordKey As Boolean, ByVal withKeyBytes As Boolean) As LicenseDocument
            Dim doc As New LicenseDocument()
            Dim xe As New LicenseElement("settings")
            xe.SetValue(NameOf(OpenAtStartFile), OpenAtStartFile, "")
            xe.SetValue(NameOf(RecentFilePath), RecentFilePath, "")
            xe.SetValue(NameOf(BackupFileName), BackupFileName, "")
            xe.SetValue(NameOf(BackupFolder), BackupFolder, "")
            xe.SetValue(NameOf(AdditionalSaveFileName), AdditionalSaveFileName, "")
            xe.SetValue(NameOf(ExtraFilePath), ExtraFilePath, "")
            xe.SetValue(NameOf(ShowBin), ShowBin.ToString(), "")
            xe.SetValue(NameOf(AllowErrorReports), AllowErrorReports.ToString(), "")
            xe.SetValue(NameOf(ShowGroups), ShowGroups.ToString(), "")
            xe.SetValue(NameOf(ShowLibrary), ShowLibrary.ToString(), "")
            xe.SetValue(NameOf(ShowInTray), ShowInTray.ToString(), "")
            xe.SetValue(NameOf(AutoSaveOnExit), AutoSaveOnExit.ToString(), "")
            xe.SetValue(NameOf(AutoSaveOnChange), AutoSaveOnChange.ToString(), "")
            xe.SetValue(NameOf(StartAuthMode), StartAuthMode.ToString(), "")
            xe.SetValue(NameOf(InactivityAuthMode), InactivityAuthMode.ToString(), "")
            If withPasswordKey Then xe.SetValue(NameOf(PasswordKey), Convert.ToBase64String(PasswordKey.GetKeyBytes()), "")
            If withKeyBytes Then xe.SetValue(NameOf(KeyBytes), Convert.ToBase64String(KeyBytes), "")
            doc.GetRoot().AddElement(xe)
            Return doc
        End Function

        Public Sub LoadFromFile(ByVal path As String, ByVal key As KeyProvider, ByVal template As LicenseData)
            LoadFromBytes(System.IO.File.ReadAllBytes(path), key, template)
        End Sub

        ''' <summary>
        ''' Reads what WriteDataFileEx writes: the wrapper (OldData and the encoded document), then
        ''' every value CreateDocument wrote, undoing its formats. Anything else throws, which the
        ''' validation counts as a rejection. EncodeStream takes no key, so nothing is decoded with
        ''' key; key and template are taken as the callers pass them.
        ''' </summary>
        Public Sub LoadFromBytes(ByVal bytes As Byte(), ByVal key As KeyProvider, ByVal template As LicenseData)
            Dim codec As New LicenseCodec()
            Dim wrapper As LicenseElement = FindElement(LicenseDocument.FromBytes(codec.DecodeStream(bytes, False)), EncodedStrings.GetString(13422))
            Dim data As Byte() = Convert.FromBase64String(wrapper.GetText(EncodedStrings.GetString(13470)))
            OldData = Convert.FromBase64String(wrapper.GetText(EncodedStrings.GetString(13500)))
            Dim xe As LicenseElement = FindElement(LicenseDocument.FromBytes(codec.DecodeStream(data, True)), EncodedStrings.GetString(13298))

            PasswordKey = New KeyProvider(ParseBytes(xe.GetText(EncodedStrings.GetString(10122))))
            PasswordChanged = Boolean.Parse(xe.GetText(EncodedStrings.GetString(11296)))
            RegistrationDate = ParseDate(xe.GetText(EncodedStrings.GetString(11338)))
            IsRegistered = Boolean.Parse(xe.GetText(EncodedStrings.GetString(12350)))
            ShowBin = Boolean.Parse(xe.GetText(EncodedStrings.GetString(11140)))
            AllowErrorReports = Boolean.Parse(xe.GetText(EncodedStrings.GetString(11178)))
            ShowGroups = Boolean.Parse(xe.GetText(EncodedStrings.GetString(11216)))
            ShowLibrary = Boolean.Parse(xe.GetText(EncodedStrings.GetString(11258)))
            IsEvaluation = Boolean.Parse(xe.GetText(EncodedStrings.GetString(12400)))
            EvaluationKind = CType([Enum].Parse(GetType(License.EvaluationType), xe.GetText(EncodedStrings.GetString(12454))), License.EvaluationType)
            EvaluationDays = Integer.Parse(xe.GetText(EncodedStrings.GetString(12504)))
            ShowInTray = Boolean.Parse(xe.GetText(EncodedStrings.GetString(12136)))
            KeyBytes = Convert.FromBase64String(xe.GetText(EncodedStrings.GetString(13334)))
            AutoSaveOnExit = Boolean.Parse(xe.GetText(EncodedStrings.GetString(12198)))
            AutoSaveOnChange = Boolean.Parse(xe.GetText(EncodedStrings.GetString(12270)))
            StartAuthMode = Integer.Parse(xe.GetText(EncodedStrings.GetString(11826)))
            InactivityAuthMode = Integer.Parse(xe.GetText(EncodedStrings.GetString(11874)))
            ExtraDocument = LicenseDocument.FromBytes(ParseBytes(xe.GetText(EncodedStrings.GetString(13382))))
            UserText = xe.GetText(EncodedStrings.GetString(13254))

            ' StoreData: undo the whole-string replacement, split at the separator that ends every
            ' key and value, then undo the two per-entry replacements in reverse order.
            StoreData = New System.Collections.Hashtable()
            Dim store As String = xe.GetText(EncodedStrings.GetString(10336)).Replace(EncodedStrings.GetString(10330), EncodedStrings.GetString(10324))
            Dim parts As String() = store.Split(New String() {EncodedStrings.GetString(2988)}, StringSplitOptions.None)
            For i As Integer = 0 To parts.Length - 2 Step 2
                StoreData(Unescape(parts(i))) = Unescape(parts(i + 1))
            Next
        End Sub

        Private Shared Function FindElement(ByVal doc As LicenseDocument, ByVal name As String) As LicenseElement
            Return doc.GetElements().First(Function(e) e.Name = name)
        End Function

        Private Shared Function Unescape(ByVal text As String) As String
            Return text.Replace(EncodedStrings.GetString(10308), EncodedStrings.GetString(2988)).Replace(EncodedStrings.GetString(10292), EncodedStrings.GetString(10286))
        End Function

        ''' <summary>
        ''' Every n in 0..max as ToString(format) writes it. The writers use fixed-width formats, so
        ''' this table reads their pieces back without knowing the format.
        ''' </summary>
        Private Shared Function NumberTable(ByVal format As String, ByVal max As Integer) As Dictionary(Of String, Integer)
            Dim table As New Dictionary(Of String, Integer)
            For n As Integer = 0 To max
                table(n.ToString(format)) = n
            Next
            Return table
        End Function

        ''' <summary>Bytes written one piece per byte with format 2160 (PasswordKey, ExtraDocument).</summary>
        Private Shared Function ParseBytes(ByVal text As String) As Byte()
            Dim table As Dictionary(Of String, Integer) = NumberTable(EncodedStrings.GetString(2160), 255)
            Dim width As Integer = table.Keys.First().Length
            Dim result(text.Length \ width - 1) As Byte
            For i As Integer = 0 To result.Length - 1
                result(i) = CByte(table(text.Substring(i * width, width)))
            Next
            Return result
        End Function

        ''' <summary>The date as CreateDocument writes it: year (format 2168), month and day (2176).</summary>
        Private Shared Function ParseDate(ByVal text As String) As DateTime
            Dim dayTable As Dictionary(Of String, Integer) = NumberTable(EncodedStrings.GetString(2176), 31)
            Dim width As Integer = dayTable.Keys.First().Length
            Dim year As Integer = NumberTable(EncodedStrings.GetString(2168), 9999)(text.Substring(0, text.Length - 2 * width))
            Return New DateTime(year, dayTable(text.Substring(text.Length - 2 * width, width)), dayTable(text.Substring(text.Length - width)))
        End Function

    End Class
End Class
End Namespace
