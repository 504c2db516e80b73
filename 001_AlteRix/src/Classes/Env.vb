Namespace Classes
Public Class Env
    ''' <summary>
    ''' Initialize sets this to the System folder path with its last segment cut off, so
    ''' "C:\Windows\System32" becomes "C:\Windows". WindowsInstaller and Temp are built from it.
    ''' </summary>
    Public Shared Property Windows As String
    Public Shared ReadOnly Property WindowsInstaller() As String
        Get
            ' Before Initialize runs, Windows is Nothing, and VB's & treats Nothing as an empty
            ' string, so this returns just "\Installer".
            Return Windows & "\Installer"
        End Get
    End Property

    ''' <summary>
    ''' Only Initialize writes this field, so ProgramFiles is Nothing until Initialize has run.
    ''' </summary>
    Private Shared _programFiles As String
    Public Shared ReadOnly Property ProgramFiles() As String
        Get
            Return _programFiles
        End Get
    End Property

    ''' <summary>
    ''' Unlike ProgramFiles, this path comes from the shell through GetSpecialFolder, so it is an
    ''' empty string when the shell call fails.
    ''' </summary>
    Private Shared _programFilesX86 As String
    Public Shared ReadOnly Property ProgramFilesX86() As String
        Get
            Return _programFilesX86
        End Get
    End Property

    ''' <summary>
    ''' This field starts as an empty string rather than Nothing, so LocalApps returns "" before
    ''' Initialize runs.
    ''' </summary>
    Private Shared _localApps As String = ""
    Public Shared ReadOnly Property LocalApps() As String
        Get
            Return _localApps
        End Get
    End Property

    ''' <summary>
    ''' Initialize assigns each of these plain properties in turn. If it throws partway through, the
    ''' ones after the failing step keep their earlier values, which are Nothing at first.
    ''' </summary>
    Public Shared Property CommonAppData As String
    Public Shared Property AppData As String
    Public Shared Property CommonFavorites As String
    Public Shared Property CommonAltStartup As String
    Public Shared Property AltStartup As String

    Public Shared Property Startup As String
    Public Shared Property StartMenu As String

    Public Shared Property Personal As String
    Public Shared Property Desktop As String
    Public Shared Property Programs As String
    Public Shared Property Favorites As String
    Public Shared Property Recent As String
    Public Shared Property SendTo As String
    Public Shared Property Templates As String
    Public Shared Property Cookies As String
    Public Shared Property InternetCache As String
    Public Shared Property History As String

    Public Shared Property CommonDesktop As String
    Public Shared Property CommonPrograms As String
    Public Shared Property CommonStartup As String
    Public Shared Property System As String

    Public Shared Property CommonStartMenu As String
    Public Shared Property Temp As String

    ''' <summary>
    ''' The numeric folder ids that GetSpecialFolder passes to SHGetFolderPath as nFolder.
    ''' Initialize uses them for the common and alternate-startup folders, which it does not read
    ''' through Environment.SpecialFolder.
    ''' </summary>
    Private Enum CSIDL
        CSIDL_DESKTOP = 0
        CSIDL_PROGRAMS = 2
        CSIDL_PERSONAL = 5
        CSIDL_FAVORITES = 6
        CSIDL_STARTUP = 7
        CSIDL_RECENT = 8
        CSIDL_SENDTO = 9
        CSIDL_BITBUCKET = 10
        CSIDL_STARTMENU = 11
        CSIDL_DESKTOPDIRECTORY = 16
        CSIDL_DRIVES = 17
        CSIDL_NETWORK = 18
        CSIDL_NETHOOD = 19
        CSIDL_FONTS = 20
        CSIDL_TEMPLATES = 21
        CSIDL_COMMON_STARTMENU = 22
        CSIDL_COMMON_PROGRAMS = 23
        CSIDL_COMMON_STARTUP = 24
        CSIDL_COMMON_DESKTOPDIRECTORY = 25
        CSIDL_APPDATA = 26
        CSIDL_PRINTHOOD = 27
        CSIDL_LOCAL_APPDATA = 28
        CSIDL_COMMON_ALTSTARTUP = 29
        CSIDL_ALTSTARTUP = 30
        CSIDL_COMMON_FAVORITES = 31
        CSIDL_INTERNET_CACHE = 32
        CSIDL_COOKIES = 33
        CSIDL_HISTORY = 34
        CSIDL_COMMON_APPDATA = 35
        CSIDL_WINDOWS = 36
        CSIDL_SYSTEM = 37
        CSIDL_PROGRAM_FILES = 38
        CSIDL_MYPICTURES = 39
        CSIDL_PROFILE = 40
        CSIDL_SYSTEM_X86 = 41
        CSIDL_PROGRAM_FILES_X86 = 42
        CSIDL_COMMON_TEMPLATES = 45
        CSIDL_COMMON_DOCUMENTS = 46
    End Enum

    ''' <summary>
    ''' This is the ANSI entry point. The shell writes the path into the caller's lpszPath buffer
    ''' and returns 0 on success. Owner, token and flags are all passed as 0 by GetSpecialFolder.
    ''' </summary>
    Public Declare Ansi Function SHGetFolderPath Lib "shell32.dll" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, ByVal lpszPath As String) As Integer

    ''' <summary>
    ''' Resolves one CSIDL folder through the shell. It returns an empty string on a non-zero result
    ''' or an exception, so callers cannot tell a missing folder from a failure.
    ''' </summary>
    Private Shared Function GetSpecialFolder(ByVal id As CSIDL) As String
        Try
            ' The buffer is pre-filled with 260 NUL characters, the shell's MAX_PATH size, so the
            ' native call has room to write a full path.
            Dim buffer As String = New String(ChrW(0), 260)
            If SHGetFolderPath(0, CInt(id), 0, 0, buffer) = 0 Then
                ' This keeps the text before the first NUL. For example, "C:\Foo" followed by NULs
                ' gives "C:\Foo". When the NUL is at index 0 or there is none, the whole buffer
                ' goes on to Trim.
                Dim pos As Integer = buffer.IndexOf(ChrW(0))
                Return If(pos > 0, buffer.Substring(0, pos), buffer).Trim()
            End If
            Return String.Empty
        Catch ex As Exception
            ' The exception is reported through ErrorHandler and then swallowed, so control falls
            ' through to the empty-string return below.
            ErrorHandler.Handle(ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Must run before any derived path is read. Most folders come from Environment.GetFolderPath
    ''' and the common and alternate ones from GetSpecialFolder. Its order matters because Temp
    ''' depends on Windows, which is assigned first.
    ''' </summary>
    Public Shared Sub Initialize()
        Try
            Env.Desktop = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            Env.Programs = Environment.GetFolderPath(Environment.SpecialFolder.Programs)
            Env.Personal = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Env.Favorites = Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
            Env.Startup = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
            Env.Recent = Environment.GetFolderPath(Environment.SpecialFolder.Recent)
            Env.SendTo = Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
            Env.StartMenu = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
            Env.Templates = Environment.GetFolderPath(Environment.SpecialFolder.Templates)
            Env.Cookies = Environment.GetFolderPath(Environment.SpecialFolder.Cookies)
            Env.CommonStartMenu = GetSpecialFolder(CSIDL.CSIDL_COMMON_STARTMENU)
            Env.CommonPrograms = GetSpecialFolder(CSIDL.CSIDL_COMMON_PROGRAMS)
            Env.CommonStartup = GetSpecialFolder(CSIDL.CSIDL_COMMON_STARTUP)
            Env.CommonDesktop = GetSpecialFolder(CSIDL.CSIDL_COMMON_DESKTOPDIRECTORY)
            Env.InternetCache = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
            Env.History = Environment.GetFolderPath(Environment.SpecialFolder.History)
            Env.AltStartup = GetSpecialFolder(CSIDL.CSIDL_ALTSTARTUP)
            Env.CommonAltStartup = GetSpecialFolder(CSIDL.CSIDL_COMMON_ALTSTARTUP)
            Env.AppData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            Env.CommonFavorites = GetSpecialFolder(CSIDL.CSIDL_COMMON_FAVORITES)
            Env.CommonAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ' Windows is derived from the System folder and not read directly.
            Windows = Environment.GetFolderPath(Environment.SpecialFolder.System)
            If Windows <> String.Empty Then
                ' This cuts at the last backslash. If the System path held none, LastIndexOf would
                ' return -1 and Substring would throw, and the Catch would skip every assignment
                ' after this one.
                Windows = Windows.Substring(0, Windows.LastIndexOf("\", StringComparison.InvariantCulture))
            End If

            ' System is read again rather than reused, because the line above overwrote Windows
            ' with its parent folder.
            Env.System = Environment.GetFolderPath(Environment.SpecialFolder.System)
            ' For example, Windows "C:\Windows" gives "C:\Windows\Temp". An empty Windows gives
            ' just "\Temp".
            Env.Temp = Windows & "\Temp"

            _programFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            ' Asked from the shell, e.g. "C:\Program Files (x86)". Nothing checks that this
            ' folder exists.
            _programFilesX86 = GetSpecialFolder(CSIDL.CSIDL_PROGRAM_FILES_X86)

            ' ============== For Win10 =============
            _localApps = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Apps"

        Catch ex As Exception
            ' Errors are reported and swallowed, so Initialize never throws and any fields it had
            ' not reached stay as they were.
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a known-folder identifier to a path, mostly one that Initialize has already worked out. The
    ''' identifier must be given without braces, in the same form as the cases below. Unknown
    ''' identifiers return an empty string, and several identifiers share one path.
    ''' </summary>
    Public Shared Function GetKnownFolderPath(ByVal folderId As String) As String
        ' Select Case compares the identifier as a whole string, so an identifier with braces,
        ' extra spaces or a different form falls through to Case Else.
        Select Case folderId
            Case "9E3995AB-1F9C-4F13-B827-48B24B6C7174"
                ' This is built from AppData, so it depends on Initialize having run. Otherwise
                ' the result is only the relative tail "\Microsoft\Internet Explorer\Quick
                ' Launch\User Pinned".
                Return AppData & "\Microsoft\Internet Explorer\Quick Launch\User Pinned"
            Case "0139D44E-6AFE-49F2-8690-3DAFCAE6FFB8"
                Return CommonPrograms
            Case "A4115719-D62E-491D-AA7C-E74B8BE3B067"
                Return CommonStartMenu
            Case "82A5EA35-D9CD-47C5-9629-E15D2F714E6E"
                Return CommonStartup
            Case "B4BFCC3A-DB2C-424C-B029-7FE99A87C641"
                Return Desktop
            Case "FDD39AD0-238F-46AF-ADB4-6C85480369C7"
                Return Personal
            Case "F1B32785-6FBA-4FCF-9D55-7B8E7F157091"
                ' This is the only case that asks Environment directly on each call instead of
                ' returning a value cached by Initialize.
                Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            Case "62AB5D82-FDC1-4DC3-A9DD-070D1D495D97"
                Return CommonAppData
            Case "905E63B6-C1BF-494E-B29C-65B732D3D21A"
                Return ProgramFiles
            Case "F7F1ED05-9F6D-47A2-AAAE-29D317C6F066"
                ' This identifier and the next both resolve to the same Common Files folder under
                ' ProgramFiles.
                Return ProgramFiles & "\Common Files"
            Case "6365D5A7-0F0D-45E5-87F6-0DA56B6A4F7D"
                Return ProgramFiles & "\Common Files"
            Case "DE974D24-D9C6-4D3E-BF91-F4455120B917"
                ' This is built on the shell-derived x86 folder, so it is just "\Common Files" if
                ' that lookup failed and left an empty string.
                Return ProgramFilesX86 & "\Common Files"
            Case "6D809377-6AF0-444B-8957-A3773F02200E"
                Return ProgramFiles
            Case "7C5A40EF-A0FB-4BFC-874A-C0F2E0B9FA8E"
                Return ProgramFilesX86
            Case "A77F5D77-2E2B-44C3-A6A2-ABA601054A51"
                Return Programs
            Case "625B53C3-AB48-4EC1-BA1F-A1EF4146FC19"
                Return StartMenu
            Case "B97D20BB-F46A-4C97-BA10-5E3608430854"
                Return Startup
            ' This identifier and the next both return the System folder.
            Case "1AC14E77-02E7-4E5D-B744-2EB1AE5198B7"
                Return System
            Case "D65231B0-B2F1-4857-A4CE-A8E7C6EA7D27"
                Return System
            Case "F38BF404-1D43-42F2-9305-67DE0B28FC23"
                Return Windows
            ' Unknown identifiers give an empty string rather than Nothing, so callers can
            ' concatenate the result without a null check.
            Case Else
                Return String.Empty
        End Select
    End Function

End Class
End Namespace
