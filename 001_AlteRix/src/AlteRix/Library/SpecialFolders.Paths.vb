' Resolves Windows special-folder paths into shared properties and answers questions about them.
' Init must run first. It reads each path from Environment.GetFolderPath and derives Windows,
' Temp, LocalApps and Downloads from other paths. It then gathers these, together with every
' Environment.SpecialFolder value, into the All set. IsSpecialDirectory searches All, and
' GetPathFromGuid maps known-folder identifiers onto the stored properties. Until Init runs, the
' properties hold Nothing, except LocalApps, which starts as an empty string. GetFolderLocation is
' a separate native route through SHGetFolderPath that returns one path on request.
Imports System.IO
Imports System.Runtime.InteropServices
Imports AlteRix.Common.Helpers
Imports AlteRix.Consumers
Imports AlteRix.Strategies

Namespace AlteRix.Library
    Partial Public Class SpecialFolders
        ''' <summary>
        ''' Binds the ANSI entry point of the shell call. VBByRefStr lets the native side write
        ''' straight into the caller's String, and a return of zero means success.
        ''' </summary>
        <DllImport("shell32.dll", EntryPoint:="SHGetFolderPathA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
        Public Shared Function SHGetFolderPath(ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszPath As String) As Integer
        End Function

        ''' <summary>
        ''' Asks the shell for the folder numbered by folder and returns its path, or String.Empty
        ''' when the call reports failure or throws.
        ''' </summary>
        Private Shared Function GetFolderLocation(ByVal folder As Integer) As String
            Try
                ' Fills a 260-character buffer with nulls so the native call has room to write a
                ' full path; the written text ends at the first null left behind.
                Dim sb As New String(Chr(0), 260)

                ' A nonzero result skips the read and falls through to the String.Empty return.
                If SHGetFolderPath(0, folder, 0, 0, sb) = 0 Then
                    ' Cuts the result at the first null; when no null is found, or it sits at the
                    ' very start, the whole buffer is kept before trimming.
                    Dim len As Integer = sb.IndexOf(Chr(0))
                    Return (If(len > 0, sb.Substring(0, len), sb)).Trim()
                End If
            Catch ex As Exception
                ' A thrown error is logged and control falls through to the empty-string return
                ' below.
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
            Return String.Empty
        End Function

        ''' <summary>
        ''' Each backing field below stays Nothing until Init assigns it, and the private setters
        ''' mean only code inside this class can change the values.
        ''' </summary>
        Private Shared _Desktop As String

        Public Shared Property Desktop As String
            Get
                Return _Desktop
            End Get
            Private Set(value As String)
                _Desktop = value
            End Set
        End Property

        Private Shared _Documents As String

        Public Shared Property Documents As String
            Get
                Return _Documents
            End Get
            Private Set(value As String)
                _Documents = value
            End Set
        End Property

        Private Shared _Favorites As String

        Public Shared Property Favorites As String
            Get
                Return _Favorites
            End Get
            Private Set(value As String)
                _Favorites = value
            End Set
        End Property

        Private Shared _Startup As String

        Public Shared Property Startup As String
            Get
                Return _Startup
            End Get
            Private Set(value As String)
                _Startup = value
            End Set
        End Property

        Private Shared _Recent As String

        Public Shared Property Recent As String
            Get
                Return _Recent
            End Get
            Private Set(value As String)
                _Recent = value
            End Set
        End Property

        Private Shared _SendTo As String

        Public Shared Property SendTo As String
            Get
                Return _SendTo
            End Get
            Private Set(value As String)
                _SendTo = value
            End Set
        End Property

        Private Shared _StartMenu As String

        Public Shared Property StartMenu As String
            Get
                Return _StartMenu
            End Get
            Private Set(value As String)
                _StartMenu = value
            End Set
        End Property

        Private Shared _Templates As String

        Public Shared Property Templates As String
            Get
                Return _Templates
            End Get
            Private Set(value As String)
                _Templates = value
            End Set
        End Property

        Private Shared _Cookies As String

        Public Shared Property Cookies As String
            Get
                Return _Cookies
            End Get
            Private Set(value As String)
                _Cookies = value
            End Set
        End Property

        Private Shared _Windows As String

        Public Shared Property Windows As String
            Get
                Return _Windows
            End Get
            Private Set(value As String)
                _Windows = value
            End Set
        End Property

        ''' <summary>
        ''' Built on each read from Windows, so before Init it yields just "\Installer"; the
        ''' folder's existence is not checked.
        ''' </summary>
        Public Shared ReadOnly Property WindowsInstaller As String
            Get
                Return Windows & "\Installer"
            End Get
        End Property

        Private Shared _SystemFolder As String

        Public Shared Property SystemFolder As String
            Get
                Return _SystemFolder
            End Get
            Private Set(value As String)
                _SystemFolder = value
            End Set
        End Property

        Private Shared _Temp As String

        Public Shared Property Temp As String
            Get
                Return _Temp
            End Get
            Private Set(value As String)
                _Temp = value
            End Set
        End Property

        Private Shared _CommonStartMenu As String

        Public Shared Property CommonStartMenu As String
            Get
                Return _CommonStartMenu
            End Get
            Private Set(value As String)
                _CommonStartMenu = value
            End Set
        End Property

        Private Shared _CommonPrograms As String

        Public Shared Property CommonPrograms As String
            Get
                Return _CommonPrograms
            End Get
            Private Set(value As String)
                _CommonPrograms = value
            End Set
        End Property

        Private Shared _Programs As String

        Public Shared Property Programs As String
            Get
                Return _Programs
            End Get
            Private Set(value As String)
                _Programs = value
            End Set
        End Property

        Private Shared _CommonStartup As String

        Public Shared Property CommonStartup As String
            Get
                Return _CommonStartup
            End Get
            Private Set(value As String)
                _CommonStartup = value
            End Set
        End Property

        Private Shared _CommonDesktop As String

        Public Shared Property CommonDesktop As String
            Get
                Return _CommonDesktop
            End Get
            Private Set(value As String)
                _CommonDesktop = value
            End Set
        End Property

        Private Shared _InternetCache As String

        Public Shared Property InternetCache As String
            Get
                Return _InternetCache
            End Get
            Private Set(value As String)
                _InternetCache = value
            End Set
        End Property

        Private Shared _History As String

        Public Shared Property History As String
            Get
                Return _History
            End Get
            Private Set(value As String)
                _History = value
            End Set
        End Property

        Private Shared _AppData As String

        Public Shared Property AppData As String
            Get
                Return _AppData
            End Get
            Private Set(value As String)
                _AppData = value
            End Set
        End Property

        Private Shared _CommonAppData As String

        ''' <summary>
        ''' Unlike the other paths, this setter is public. A value written after Init changes what
        ''' GetPathFromGuid returns, but not the copy already held in All.
        ''' </summary>
        Public Shared Property CommonAppData As String
            Get
                Return _CommonAppData
            End Get
            Set(value As String)
                _CommonAppData = value
            End Set
        End Property

        Private Shared _ProgramFiles As String

        Public Shared ReadOnly Property ProgramFiles As String
            Get
                Return _ProgramFiles
            End Get
        End Property

        Private Shared _ProgramFilesX86 As String

        Public Shared ReadOnly Property ProgramFilesX86 As String
            Get
                Return _ProgramFilesX86
            End Get
        End Property

        ''' <summary>
        ''' Starts as an empty string rather than Nothing, so LocalApps reads as empty before Init.
        ''' </summary>
        Private Shared _LocalApps As String = ""

        Public Shared ReadOnly Property LocalApps As String
            Get
                Return _LocalApps
            End Get
        End Property

        Private Shared _Downloads As String

        Public Shared ReadOnly Property Downloads As String
            Get
                Return _Downloads
            End Get
        End Property

        ''' <summary>
        ''' Set of every known folder path longer than three characters, built by Init; it is
        ''' Nothing until Init reaches that step.
        ''' </summary>
        Private Shared _All As HashSet(Of String)

        Public Shared ReadOnly Property All As HashSet(Of String)
            Get
                Return _All
            End Get
        End Property

        ''' <summary>
        ''' Must run before any property or IsSpecialDirectory is used. The assignments happen in
        ''' order inside one Try, so an exception keeps the paths set so far. Later paths keep their
        ''' previous values, and All stays unchanged.
        ''' </summary>
        Public Shared Sub Init()
            Try
                Desktop = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                Programs = Environment.GetFolderPath(Environment.SpecialFolder.Programs)
                Documents = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Favorites = Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
                Startup = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
                Recent = Environment.GetFolderPath(Environment.SpecialFolder.Recent)
                SendTo = Environment.GetFolderPath(Environment.SpecialFolder.SendTo)
                StartMenu = Environment.GetFolderPath(Environment.SpecialFolder.StartMenu)
                Templates = Environment.GetFolderPath(Environment.SpecialFolder.Templates)
                Cookies = Environment.GetFolderPath(Environment.SpecialFolder.Cookies)
                CommonStartMenu = Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu)
                CommonPrograms = Environment.GetFolderPath(Environment.SpecialFolder.CommonPrograms)
                CommonStartup = Environment.GetFolderPath(Environment.SpecialFolder.CommonStartup)
                CommonDesktop = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)
                InternetCache = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
                History = Environment.GetFolderPath(Environment.SpecialFolder.History)
                AppData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                CommonAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                ' Windows starts as the system folder and is then cut back to its parent.
                Windows = Environment.GetFolderPath(Environment.SpecialFolder.System)
                ' GetFolderPath gives an empty string when the folder is unavailable; trimming is
                ' skipped then, since LastIndexOf would find nothing.
                If Windows <> String.Empty Then
                    ' Keeps everything before the last backslash: "C:\Windows\System32" has it at
                    ' index 10, giving "C:\Windows". A non-empty path with no backslash would make
                    ' Substring throw, ending Init through the outer Catch.
                    Windows = Windows.Substring(0, Windows.LastIndexOf("\", StringComparison.InvariantCulture))
                End If

                ' Read again untrimmed, so SystemFolder keeps the full system path while Windows
                ' holds its parent.
                SystemFolder = Environment.GetFolderPath(Environment.SpecialFolder.System)
                ' Derived from Windows rather than from the temp environment settings, e.g.
                ' "C:\Windows\Temp"; with Windows empty it becomes "\Temp".
                Temp = Windows & "\Temp"
                _ProgramFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                ' Taken from the system, so it is right whichever folder ProgramFiles names. It is
                ' added to All whether or not that folder exists.
                _ProgramFilesX86 = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86)
                ' Composed from local application data plus "\Apps"; neither this path nor
                ' Downloads is checked for existence.
                _LocalApps = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Apps"
                ' Path.Combine inserts the separator between the profile path and "Downloads".
                _Downloads = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
                ' Gathers the stored paths. The set's default comparer is case-sensitive and
                ' ordinal, so the repeated Temp entry collapses to one, while paths differing only
                ' in letter case stay separate.
                Dim knownFolders As New HashSet(Of String) From {
                Desktop,
                Programs,
                Documents,
                Favorites,
                Startup,
                Recent,
                SendTo,
                StartMenu,
                Templates,
                Cookies,
                CommonStartMenu,
                CommonPrograms,
                CommonStartup,
                CommonDesktop,
                InternetCache,
                History,
                AppData,
                CommonAppData,
                Windows,
                SystemFolder,
                Temp,
                Windows & "\Temp",
                _ProgramFiles,
                _ProgramFilesX86,
                _LocalApps,
                _Downloads
            }

                ' Adds every folder the enumeration names, including ones no property stores;
                ' values already gathered are absorbed by the set.
                For Each folder As Environment.SpecialFolder In [Enum].GetValues(GetType(Environment.SpecialFolder))
                    ' The per-value Try means one failing folder is skipped without stopping the
                    ' loop or the rest of Init.
                    Try
                        Dim path As String = Environment.GetFolderPath(folder)
                        ' Empty results come from folders that don't exist or don't apply on this
                        ' system, and are left out.
                        If String.IsNullOrEmpty(path) Then
                            Continue For
                        End If

                        knownFolders.Add(path)
                    Catch
                    End Try
                Next

                ' Drops empty entries and any of three characters or fewer, such as the drive root
                ' "C:\" (3 characters). So "C:\Windows" (10 characters) is kept, but a bare root
                ' never is.
                _All = New HashSet(Of String)(
                knownFolders.Where(Function(d) Not String.IsNullOrEmpty(d) AndAlso d.Length > 3))
            Catch ex As Exception
                ' Any failure in the steps above is logged and Init returns without rethrowing.
                ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Rejects null, empty and anything under five characters, such as "C:\" or "D:\a", before
        ''' touching All. Init must have run, as All is Nothing before that.
        ''' </summary>
        Public Shared Function IsSpecialDirectory(ByVal pathToDir As String) As Boolean
            If String.IsNullOrEmpty(pathToDir) OrElse pathToDir.Length < 5 Then
                Return False
            End If

            ' Trailing backslashes are stripped so "C:\Windows\" and "C:\Windows" test alike. True
            ' comes back once SmartyUtils.ContainsNoCase accepts any entry of All paired with that
            ' path.
            Return All.Any(Function(s) SmartyUtils.ContainsNoCase(s, pathToDir.TrimEnd("\"c)))
        End Function

        ''' <summary>
        ''' Maps a known-folder identifier, written without braces as in the cases below, to a path
        ''' set by Init. An unknown identifier gives String.Empty. Before Init, most results are Nothing
        ''' or a bare suffix such as "\Common Files".
        ''' </summary>
        Public Shared Function GetPathFromGuid(ByVal guid As String) As String
            ' Each case returns the property's current value, so results follow whatever Init, or
            ' a later CommonAppData write, left there.
            Select Case guid
                Case "9E3995AB-1F9C-4F13-B827-48B24B6C7174"
                    ' Appends a fixed subpath to AppData; nothing checks that the folder exists.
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
                    Return Documents
                ' Local application data is read directly, as no property stores it.
                Case "F1B32785-6FBA-4FCF-9D55-7B8E7F157091"
                    Return Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
                Case "62AB5D82-FDC1-4DC3-A9DD-070D1D495D97"
                    Return CommonAppData
                Case "905E63B6-C1BF-494E-B29C-65B732D3D21A"
                    Return ProgramFiles
                Case "F7F1ED05-9F6D-47A2-AAAE-29D317C6F066"
                    Return ProgramFiles & "\Common Files"
                Case "6365D5A7-0F0D-45E5-87F6-0DA56B6A4F7D"
                    ' Gives the same result as the case above: two identifiers share the Common
                    ' Files path under ProgramFiles.
                    Return ProgramFiles & "\Common Files"
                Case "DE974D24-D9C6-4D3E-BF91-F4455120B917"
                    ' Built on ProgramFilesX86; when that value is empty, the result is just
                    ' "\Common Files".
                    Return ProgramFilesX86 & "\Common Files"
                ' A second identifier that also resolves to ProgramFiles.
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
                Case "1AC14E77-02E7-4E5D-B744-2EB1AE5198B7"
                    Return SystemFolder
                Case "D65231B0-B2F1-4857-A4CE-A8E7C6EA7D27"
                    ' Read directly from the system, as no property stores the SystemX86 path.
                    Return Environment.GetFolderPath(Environment.SpecialFolder.SystemX86)
                Case "F38BF404-1D43-42F2-9305-67DE0B28FC23"
                    ' Windows is the parent of the system folder as trimmed by Init, not the
                    ' system folder itself.
                    Return Windows
            End Select

            Return String.Empty
        End Function


    End Class
End Namespace
