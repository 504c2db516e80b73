Imports AlteRix
Imports AlteRix.Library

' Classes the program calls under another name than the kept copy's: the UserAssist reader
' (UserAssistWorker), the special folders, the recycle-bin delete and the form styles. Each test gets
' its own registry store.
Public Class JoinedNamesTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "joined-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    ' The "rarely used" tab: the worker reads HKCU ...\Explorer\UserAssist\<section>\Count, whose
    ' value names are ROT13-encoded program paths and whose data holds the run count and last run.
    <Fact>
    Public Sub UserAssistWorker_DecodesRunCountAndLastRun()
        Const section As String = "{CEBFF5CD-ACE2-4F4F-9178-9926F41749EA}"
        Dim key = "Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\" & section & "\Count"
        Dim lastRun = Date.Now.AddDays(-2)
        ' The 72-byte record: run count at byte 4, FILETIME of the last run at byte 60.
        Dim record(71) As Byte
        BitConverter.GetBytes(12).CopyTo(record, 4)
        BitConverter.GetBytes(lastRun.ToFileTime()).CopyTo(record, 60)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, key, "P:\Gbbyf\Rqvgbe.rkr", record, SmartyRegistry.RegistryTypes.REG_BINARY)
        ' A counter entry (UEME_CTLSESSION) is no program and is skipped.
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, key, "HRZR_PGYFRFFVBA", record, SmartyRegistry.RegistryTypes.REG_BINARY)

        Dim worker As New UserAssistWorker(New List(Of SmartyApp))
        worker.DoUserAssistWork(Nothing, New DoWorkEventArgs(Nothing))

        Dim entry = Assert.Single(Producers.VisitorSingletonProducer.CalcItem)
        Assert.Equal(12, entry.TotalLaunchCount)
        Assert.Equal(lastRun, entry.LastRun)
        Assert.Equal(section, entry.Key)
    End Sub

    ' Leftover folders that are special folders (Documents, Program Files ...) are never removed;
    ' folders below them are.
    <Fact>
    Public Sub SpecialFolders_ProtectKnownFoldersButNotTheirSubfolders()
        SpecialFolders.Init()

        Assert.True(SpecialFolders.IsSpecialDirectory(SpecialFolders.Documents & "\"))
        Assert.False(SpecialFolders.IsSpecialDirectory(SpecialFolders.Documents & "\SomeApp"))
        Assert.False(SpecialFolders.IsSpecialDirectory("C:\"))
        Assert.Equal(SpecialFolders.Documents, SpecialFolders.GetPathFromGuid("FDD39AD0-238F-46AF-ADB4-6C85480369C7"))
        Assert.Equal(String.Empty, SpecialFolders.GetPathFromGuid("00000000-0000-0000-0000-000000000000"))
    End Sub

    ' The cleaner's "use recycle bin" option deletes through the shell file operation.
    <Fact>
    Public Sub FileOperationApiWrapper_MoveToRecycleBin_RemovesTheFile()
        Dim leftover = Path.Combine(_dir, "leftover.txt")
        File.WriteAllText(leftover, "x")

        Assert.True(FileOperationApiWrapper.MoveToRecycleBin(leftover))
        Assert.False(File.Exists(leftover))
    End Sub

    ' The list and menu fonts chosen in the main window are kept in the settings.
    <Fact>
    Public Sub SmartyFormStyles_SavedFontLoadsBackAndAnUnsavedOneIsNothing()
        Assert.Null(SmartyFormStyles.LoadFont("JoinedNamesTestsUnsaved"))

        Using font As New Font(FontFamily.GenericSansSerif, 12.0F, FontStyle.Bold)
            SmartyFormStyles.SaveFont(font, "JoinedNamesTests")
            Dim loaded = SmartyFormStyles.LoadFont("JoinedNamesTests")

            Assert.True(loaded.Bold)
            Assert.Equal(12.0F, loaded.Size)
        End Using
    End Sub

End Class
