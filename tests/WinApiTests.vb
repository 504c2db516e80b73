Imports AlteRix
Imports AlteRix.Library

' The program's registry, INI, file-search and start-up calls, run under Mono against the Windows
' API stand-in (libwinapi.so, mapped by AlteRix.exe.config). Each test gets its own registry store.
Public Class WinApiTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "winapi-tests-" & Guid.NewGuid().ToString("N"))
    Private Const Hk As RegistryClasses = RegistryClasses.HKEY_CURRENT_USER
    Private Const Key As String = "Software\WinApiTests\App"

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub SmartyRegistry_WritesAndReadsEveryValueType()
        Assert.True(SmartyRegistry.SetRegValue(Hk, Key, "Name", "Some App"))
        Assert.True(SmartyRegistry.SetRegValue(Hk, Key, "Path", "%ProgramFiles%\App", SmartyRegistry.RegistryTypes.REG_EXPAND_SZ))
        Assert.True(SmartyRegistry.SetRegValue(Hk, Key, "List", "one" & vbNullChar & "two" & vbNullChar, SmartyRegistry.RegistryTypes.REG_MULTI_SZ))
        Assert.True(SmartyRegistry.SetRegValue(Hk, Key, "Size", 42, SmartyRegistry.RegistryTypes.REG_DWORD))
        Assert.True(SmartyRegistry.SetRegValue(Hk, Key, "Date", 1234567890123L, SmartyRegistry.RegistryTypes.REG_QWORD))
        Assert.True(SmartyRegistry.SetRegValue(Hk, Key, "Blob", New Byte() {1, 0, 255}, SmartyRegistry.RegistryTypes.REG_BINARY))

        ' Names are found without regard to case, as on Windows.
        Assert.Equal("Some App", SmartyRegistry.GetRegValue(Hk, "software\winapitests\APP", "name"))
        Assert.Equal("%ProgramFiles%\App", SmartyRegistry.GetRegValue(Hk, Key, "Path"))
        Assert.Equal("", SmartyRegistry.GetRegValue(Hk, Key, "Path", onlyStringValues:=True))
        Assert.Equal("one" & vbNullChar & "two" & vbNullChar & vbNullChar, SmartyRegistry.GetRegValue(Hk, Key, "List"))
        Assert.Equal("42", SmartyRegistry.GetRegValue(Hk, Key, "Size"))
        Assert.Equal("1234567890123", SmartyRegistry.GetRegValue(Hk, Key, "Date"))
        Assert.Equal(New Byte() {1, 0, 255}, SmartyRegistry.GetBytes(Hk, Key, "Blob"))
        Assert.Equal(SmartyRegistry.RegistryTypes.REG_BINARY, SmartyRegistry.LastValueType)
        Assert.Equal("", SmartyRegistry.GetRegValue(Hk, Key, "Missing", "default"))
    End Sub

    <Fact>
    Public Sub SmartyRegistry_EnumeratesAndDeletesKeysAndValues()
        SmartyRegistry.SetRegValue(Hk, Key, "A", "1")
        SmartyRegistry.SetRegValue(Hk, Key, "B", "2")
        SmartyRegistry.CreateKey(Hk, Key & "\Sub\Deeper")
        SmartyRegistry.CreateKey(Hk, Key & "\Other")

        Assert.Equal({"A", "B"}, SmartyRegistry.EnumRegValues(Hk, Key).ToArray())
        Assert.Equal({"Other", "Sub"}, SmartyRegistry.EnumRegKeys(Hk, Key).ToArray())
        Assert.True(SmartyRegistry.DeleteValue(Hk, Key, "A"))
        Assert.False(SmartyRegistry.RegValueExists(Hk, Key, "A"))
        Assert.False(SmartyRegistry.DeleteValue(Hk, Key, "A"))
        ' A key that still has subkeys is not deleted by DeleteKey, only by DeleteKeyWithSubKeys.
        Assert.False(SmartyRegistry.DeleteKey(Hk, Key & "\Sub"))
        Assert.True(SmartyRegistry.DeleteKeyWithSubKeys(Hk, Key & "\Sub"))
        Assert.False(SmartyRegistry.KeyExists(Hk, Key & "\Sub"))
        Assert.True(SmartyRegistry.KeyExists(Hk, Key & "\Other"))
    End Sub

    <Fact>
    Public Sub SmartyRegistry_RemoveValueAndKeyIfEmpty_StopsAtAParentThatHoldsValues()
        SmartyRegistry.SetRegValue(Hk, "Software\WinApiTests", "Keep", "1")
        SmartyRegistry.SetRegValue(Hk, Key & "\Leaf", "Only", "1")

        SmartyRegistry.RemoveValueAndKeyIfEmpty(Hk, Key & "\Leaf", "Only")

        Assert.False(SmartyRegistry.KeyExists(Hk, Key))
        Assert.True(SmartyRegistry.KeyExists(Hk, "Software\WinApiTests"))
    End Sub

    <Fact>
    Public Sub SmartyIni_WritesAndReadsBack()
        Dim ini As New SmartyIni(Path.Combine(_dir, "comments.ini"))

        ini.WriteString("Comments", "app1", "first note")
        ini.WriteString("Comments", "app2", "second")
        ini.WriteString("Comments", "app1", "changed")

        Assert.Equal("changed", ini.GetValue("comments", "APP1"))
        Assert.Equal("", ini.GetValue("Comments", "app3"))
        Assert.Equal({"app1", "app2"}, ini.GetKeyNames("Comments").ToArray())
        Assert.True(ini.DeleteKey("Comments", "app2"))
        Assert.Equal({"app1"}, ini.GetKeyNames("Comments").ToArray())
    End Sub

    <Fact>
    Public Sub SmartyFiles_GetFiles_FindsMatchingFilesInSubfolders()
        Directory.CreateDirectory(Path.Combine(_dir, "sub"))
        File.WriteAllText(Path.Combine(_dir, "a.txt"), "")
        File.WriteAllText(Path.Combine(_dir, "b.log"), "")
        File.WriteAllText(Path.Combine(_dir, "sub", "c.txt"), "")

        Dim all = SmartyFiles.GetFiles(_dir, {"*.txt"}, SearchOption.AllDirectories)
        Dim top = SmartyFiles.GetFiles(_dir, {"*.txt"}, SearchOption.TopDirectoryOnly)

        Assert.Equal({_dir & "\a.txt", _dir & "\sub\c.txt"}, all.OrderBy(Function(f) f).ToArray())
        Assert.Equal({_dir & "\a.txt"}, top.ToArray())
    End Sub

    <Fact>
    Public Sub StartUp_SetErrorMode_DoesNotThrow()
        ' The call My.MyApplication.OnInitialize makes before anything else.
        Dim ex = Record.Exception(Sub() Global.NativeMethods.NativeMethods2.SetErrorMode(Global.NativeMethods.NativeMethods2.ErrorModeFlags.FailCriticalErrors Or Global.NativeMethods.NativeMethods2.ErrorModeFlags.NoOpenFileErrorBox))

        Assert.Null(ex)
    End Sub
End Class
