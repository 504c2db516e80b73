' Splits a Windows command line into an executable path and its trailing argument text, and
' separately expands a command line into an argument array through the shell's own parser.
' SplitCommandLine takes one of three routes: the whole string names an existing path, a
' drive-rooted string is grown word by word until it names a file or ends in ".exe", or anything
' else goes through the shlwapi argument-stripping call. FileExists and TrySubstringOrEmpty keep
' those routes from throwing on bad paths or short input.
Imports AlteRix.Common
Imports AlteRix.Templates
Imports System.Runtime.InteropServices
Imports System.Text

Namespace AlteRix.Resolver
Friend Class WriterThreadResolver

    <DllImport("shell32.dll", EntryPoint:="CommandLineToArgvW", SetLastError:=True)>
    Public Shared Function CommandLineToArgvW(<MarshalAs(UnmanagedType.LPWStr)> lpCmdLine As String, <Out> ByRef pNumArgs As Integer) As IntPtr
    End Function

    'This function works better at removing args from path no matter (x86) or (x64)
    <DllImport("shlwapi.dll", EntryPoint:="PathGetArgsW")>
    Public Shared Function PathGetArgsW(<MarshalAs(UnmanagedType.LPTStr)> ByVal pszPath As String) As <MarshalAs(UnmanagedType.LPTStr)> StringBuilder
    End Function

    <DllImport("shlwapi.dll", EntryPoint:="PathGetArgsW", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Public Shared Function PathGetArgs(<MarshalAs(UnmanagedType.LPTStr)> pszPath As String) As IntPtr
    End Function

    <DllImport("shlwapi.dll", EntryPoint:="PathRemoveArgsW", CharSet:=CharSet.Unicode, SetLastError:=True)> _
    Public Shared Sub PathRemoveArgs(<MarshalAs(UnmanagedType.LPTStr)> lpszPath As StringBuilder)
    End Sub

    Public Sub New()
        MapFactoryTemplate.SetCollection()
    End Sub

    Public Shared Function SplitCommandLine(command As String) As (String, String)
        Dim trimmed As String = command.Trim()

        ' Return empty result if command is too short or empty
        If String.IsNullOrEmpty(trimmed) OrElse trimmed.Length < 3 Then Return (String.Empty, String.Empty)

        Dim path As String = String.Empty
        Dim arguments As String = String.Empty

        ' Handle full command line paths with arguments
        If CollectionThread.PathExists(command) Then

            ' If the command is a valid file path, assume no arguments
            path = command

        ElseIf trimmed.Substring(1, 2) = ":\" Then

            ' Cut at ".exe"
            Dim parts() As String = trimmed.Split(" "c)
            Dim basePath As String = parts(0)

            ' For "C:\Program Files\App\app.exe -x", basePath grows from "C:\Program" to
            ' "C:\Program Files\App\app.exe", which ends in ".exe", so path takes that value and
            ' the arguments become "-x". The last token is never tested, so a path with no
            ' following word leaves path empty.
            For Each part In parts.Skip(1)
                If FileExists(basePath) OrElse basePath.EndsWith(".exe", StringComparison.InvariantCultureIgnoreCase) Then
                    path = basePath
                    Exit For
                Else
                    basePath &= " " & part
                End If
            Next

            ' When no prefix matched, path stays empty and arguments stay empty as well.
            If Not String.IsNullOrEmpty(path) Then
                arguments = TrySubstringOrEmpty(trimmed, path.Length)
            End If

        Else

            ' Handle unquoted EXE paths or fallback to last space
            Dim sb As New StringBuilder(trimmed)
            ' PathRemoveArgs edits the buffer in place. The arguments are then whatever follows
            ' the kept prefix in the original trimmed text.
            PathRemoveArgs(sb)

            path = sb.ToString()
            arguments = TrySubstringOrEmpty(trimmed, path.Length)

            ' This is to check whether the app has .exe for second attempt
            If path.Length > 3 AndAlso path.Substring(1, 2) = ":\" AndAlso Not FileExists(path) Then
                ' A drive-rooted result that is not an existing file is rejected outright.
                Return (String.Empty, String.Empty)
            End If

        End If

        ' Quotes are stripped only after the arguments were cut, so the cut offset still counted
        ' them.
        path = path.Trim(""""c).Trim()
        Return (path, arguments)

    End Function

    ' Detect exception and return safe bolean value.
    ' For instance (False)
    Private Shared Function FileExists(filePath As String) As Boolean
        Try
            Return IO.File.Exists(filePath)
        Catch ex As Exception
            ' Nothing converted to Boolean is False.
            Return Nothing
        End Try
    End Function

    Public Shared Function CommandLineToArgs(commandLine As String) As String()
        PathGetArgs(commandLine)

        Dim argc As Integer
        ' On success argc receives the count. A zero pointer means failure, and the parameterless
        ' Win32Exception picks up the last error code.
        Dim argv As IntPtr = CommandLineToArgvW(commandLine, argc)
        If argv = IntPtr.Zero Then
            Throw New ComponentModel.Win32Exception
        End If
        Try
            Dim args(argc - 1) As String
            For i = 0 To args.Length - 1
                ' Entry i sits at byte offset i times the pointer size.
                Dim p = Marshal.ReadIntPtr(argv, i * IntPtr.Size)
                args(i) = Marshal.PtrToStringUni(p)
            Next
            Return args
        Finally
            ' The Finally releases the block even if a string conversion throws.
            Marshal.FreeHGlobal(argv)
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed remainder from startIndex, or empty when startIndex is at or past the
    ''' end.
    ''' </summary>
    Private Shared Function TrySubstringOrEmpty(input As String, startIndex As Integer) As String
        ' Avoids ArgumentOutOfRangeException
        Return If(input.Length > startIndex, input.Substring(startIndex).Trim(), String.Empty)
    End Function

End Class
End Namespace
