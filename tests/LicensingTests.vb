Imports AlteRix
Imports Licensing
Imports Licensing2

''' <summary>
''' The license check through Licensing2 and SmartyIo. No license or license key is made here: the
''' only template used is a blank one, and every file offered must be refused.
''' </summary>
Public Class LicensingTests

    <Fact>
    Public Sub GetLicense_WithoutLicense_GivesNone()
        Assert.Null(New FileLicenseProvider().GetLicense(Nothing, GetType(Object), Nothing, False))
        Dim validator As Type = GetType(FileLicenseProvider).GetNestedType("LicenseValidator", BindingFlags.NonPublic)
        Assert.Throws(Of LicenseException)(Sub() LicenseManager.Validate(validator))
    End Sub

    <Fact>
    Public Sub LoadLicense_RefusesFileThatIsNoLicense_ProgramStaysUnlicensed()
        Dim path As String = System.IO.Path.GetTempFileName()
        File.WriteAllText(path, "not a license")
        FileLicenseProvider.ActiveLicense = New LicenseCodec.LicenseData()
        Try
            Assert.False(SmartyIo.LoadLicense(path, True))
        Finally
            FileLicenseProvider.ActiveLicense = Nothing
            File.Delete(path)
        End Try
        Assert.False(SmartyIo.IsValid())
        Assert.False(SmartyIo.IsValidDays())
        Assert.Equal(LicenseType.Trial, SmartyIo.Type)
        Assert.Equal("", SmartyIo.GetAdvancedInfo("RegName"))
        Assert.True(SmartyIo.IsNewLicenseRequired(Date.Today))
    End Sub

    <Fact>
    Public Sub DataFile_ReadsBackFieldForField_ButIsNoLicense()
        Dim extra As New LicenseCodec.LicenseDocument()
        Dim extraElement As New LicenseCodec.LicenseElement("extra")
        extraElement.SetValue("colour", "blue", "")
        extra.GetRoot().AddElement(extraElement)
        Dim store As New System.Collections.Hashtable From {{"Email", "a@example.org"}, {"Seller", "x|y"}}
        Dim data As New LicenseCodec.LicenseData With {
            .PasswordKey = New LicenseCodec.KeyProvider(New Byte() {1, 2, 250}),
            .PasswordChanged = True, .RegistrationDate = New Date(2024, 5, 17), .IsRegistered = True,
            .ShowBin = True, .ShowLibrary = True, .IsEvaluation = True,
            .EvaluationKind = LicenseCodec.License.EvaluationType.Lifetime, .EvaluationDays = 30,
            .AutoSaveOnChange = True, .StartAuthMode = 2, .InactivityAuthMode = 3,
            .ExtraDocument = extra, .UserText = "one" & vbCrLf & "two", .StoreData = store,
            .OldData = New Byte() {9, 8, 7}}
        Dim path As String = System.IO.Path.GetTempFileName()
        Try
            data.WriteDataFileEx(path)
            Dim read As New LicenseCodec.LicenseData()
            read.LoadFromFile(path, Nothing, New LicenseCodec.LicenseData())

            Assert.Equal(New Byte() {1, 2, 250}, read.PasswordKey.GetKeyBytes())
            Assert.True(read.PasswordChanged)
            Assert.Equal(New Date(2024, 5, 17), read.RegistrationDate)
            Assert.True(read.IsRegistered)
            Assert.Equal({True, False, False, True}, {read.ShowBin, read.AllowErrorReports, read.ShowGroups, read.ShowLibrary})
            Assert.True(read.IsEvaluation)
            Assert.Equal(LicenseCodec.License.EvaluationType.Lifetime, read.EvaluationKind)
            Assert.Equal(30, read.EvaluationDays)
            Assert.False(read.ShowInTray)
            Assert.Equal(data.KeyBytes, read.KeyBytes)
            Assert.Equal({False, True}, {read.AutoSaveOnExit, read.AutoSaveOnChange})
            Assert.Equal({2, 3}, {read.StartAuthMode, read.InactivityAuthMode})
            Assert.Equal("blue", read.ExtraDocument.GetElements().GetElement(0).GetValue(0).GetText())
            Assert.Equal("one" & vbCrLf & "two", read.UserText)
            Assert.Equal(2, read.StoreData.Count)
            Assert.Equal("a@example.org", read.StoreData("Email"))
            Assert.Equal("x|y", read.StoreData("Seller"))
            Assert.Equal(New Byte() {9, 8, 7}, read.OldData)

            ' The file carries no key token, so even with its own data as the template the
            ' check refuses it, and the program does not take it as a license.
            Assert.Empty(read.KeyInfo.GetPublicKeyToken())
            FileLicenseProvider.ActiveLicense = data
            Try
                Assert.Null(New FileLicenseProvider().DusZeJ6mvO(File.ReadAllBytes(path)))
                Assert.False(SmartyIo.LoadLicense(path, False))
            Finally
                FileLicenseProvider.ActiveLicense = Nothing
            End Try
            Assert.False(SmartyIo.IsValid())
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub LicenseKeyedWithThisMachine_IsRefused()
        ' The machine's name, and its identity as the machine document's values joined by "|".
        Dim machine As LicenseCodec.LicenseElement = LicenseCodec.BuildMachineDocument().GetElements().GetElement(0)
        Dim identity As String = String.Join("|", Enumerable.Range(0, machine.GetValueCount()).Select(Function(i) machine.GetValue(i).GetText()))
        For Each key As String In {Environment.MachineName, identity}
            Dim data As New LicenseCodec.LicenseData With {
                .PasswordKey = New LicenseCodec.KeyProvider(New Byte() {1}), .ExtraDocument = New LicenseCodec.LicenseDocument(),
                .StoreData = New System.Collections.Hashtable(), .OldData = New Byte() {},
                .RequiresValidation = True, .LicenseKey = key, .RegisteredName = "Someone", .SerialNumber = "1"}
            Dim path As String = System.IO.Path.GetTempFileName()
            FileLicenseProvider.ActiveLicense = data
            Try
                data.WriteDataFileEx(path)
                Assert.False(SmartyIo.LoadLicense(path, False))
            Finally
                FileLicenseProvider.ActiveLicense = Nothing
                File.Delete(path)
            End Try
            ' The file holds no key token, so the provider refuses it before its key check. That
            ' check compares the license's key with what ValueCodec gives for the license's four
            ' options, under both names (GetIdentityPart1-9/MatchesMachineId in .2.vb, GetBaseKey,
            ' ComputeKey1-7, GetAlternateKey/VerifyKey in .3.vb): none may admit this key.
            Dim options As Object() = {data.RegisteredName, data.RegisteredCompany, data.ProductCode, data.SerialNumber}
            For Each f As MethodInfo In GetType(LicenseCodec.ValueCodec).GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                If f.ReturnType Is GetType(Boolean) Then
                    Assert.False(CBool(f.Invoke(Nothing, New Object() {key}.Concat(options).ToArray())), f.Name)
                Else
                    Assert.NotEqual(key, CStr(f.Invoke(Nothing, If(f.GetParameters().Length = 0, Nothing, options))))
                End If
            Next
        Next
        Assert.False(SmartyIo.IsValid())
    End Sub

End Class
