Option Strict On
Option Explicit On
' Ignore Spell Check
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.VisualBasic.CompilerServices

Namespace AlteRix.Properties
''' <summary>
''' Splits command lines into executable path and arguments using shell32 and shlwapi calls.
''' </summary>
Class MapperWrapperProperty

    ''' <summary>Takes a command line and splits it into its argument array.</summary>
    ''' <param name="lpCmdLine">Command line.</param>
    ''' <param name="pNumArgs">Number of arguments.</param>
    ''' <returns>Pointer to an array of pointers to null-terminated Unicode arguments.</returns>
    <DllImport("shell32.dll", SetLastError:=True, EntryPoint:="CommandLineToArgvW")>
    Public Shared Function CommandLineToArgvW(
                                <MarshalAs(UnmanagedType.LPWStr)> ByVal lpCmdLine As String,
                                ByRef pNumArgs As Integer) As System.IntPtr
    End Function

    <DllImport("shlwapi.dll", EntryPoint:="PathGetArgsW")>
    Public Shared Function PathGetArgsW(<MarshalAs(UnmanagedType.LPTStr)> ByVal pszPath As String) As <MarshalAs(UnmanagedType.LPTStr)> StringBuilder
    End Function

    ' Retrieves the arguments of a command-line string.
    <DllImport("shlwapi.dll", EntryPoint:="PathGetArgsW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Shared Function PathGetArgs(<MarshalAs(UnmanagedType.LPTStr)> ByVal pszPath As String) As IntPtr
    End Function


    <DllImport("shlwapi.dll", EntryPoint:="PathRemoveArgsW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Shared Sub PathRemoveArgs(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpszPath As StringBuilder)
    End Sub

    Public Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    ''' <summary>
    ''' Splits the command line into the path of the executable and the arguments that are passed to the executable
    ''' </summary>
    ''' <param name="command">The command that needs to be splitted</param>
    ''' <returns></returns>
    Public Shared Function SplitCommandLine(ByVal command As String) As (AppPath As String, Args As String)
        Dim cmd As String = command.Trim

        ' Input shorter than three characters after trimming gives an empty path and empty
        ' arguments.
        If String.IsNullOrEmpty(cmd) OrElse cmd.Length < 3 Then
            Return (String.Empty, String.Empty)
        End If

        Dim applicationPath As String = String.Empty
        Dim applicationArgs As String = String.Empty

        ' This checks the untrimmed command. An existing file or folder is taken whole, spaces
        ' included, with no arguments.
        If Consumers.ListenerSingletonConsumer.PathExists(command) Then
            applicationPath = command
            applicationArgs = String.Empty
        ElseIf cmd.Substring(1, 2) = ":\" Then
            ' basically the call should be split based on spaces until the joining of substrings resolves to a path to a file that exists
            ' If a path is gathered for which a file does not exists then we should exit the loop and take the appPath to be the path to a file that exists previously and the args should be all strings after the file path including spaces.

            Dim tokens = cmd.Split(" "c)
            ' Tokens are rejoined with single spaces until a file exists. For "C:\Program
            ' Files\App\app.exe -x", "C:\Program" is tried first, then "C:\Program
            ' Files\App\app.exe" matches and "-x" becomes the arguments.
            Dim appPath = tokens(0)
            ' appPath is tested before the next token is appended, so the full command is never
            ' tested here; a path with no arguments is handled by the branch above.
            For Each token In tokens.Skip(1)
                If FileExists(appPath) OrElse appPath.EndsWith("*.exe", StringComparison.InvariantCultureIgnoreCase) Then
                    ' This is the application path
                    applicationPath = appPath
                    Exit For
                End If

                appPath &= " " & token
            Next
            ' If no prefix matched, both path and arguments stay empty.
            If Not String.IsNullOrEmpty(applicationPath) Then
                applicationArgs =
                    TrySubstringOrEmpty(cmd, applicationPath.Length)
            End If

        Else
            ' PathRemoveArgs handles quoted paths. The quotes stay in applicationPath, so its
            ' length also skips past them when the arguments are cut out.
            Dim pwsPath As StringBuilder = New StringBuilder(cmd)
            PathRemoveArgs(pwsPath)

            applicationPath = pwsPath.ToString
            applicationArgs = TrySubstringOrEmpty(cmd, applicationPath.Length)
            ' This is just a secondary validation to ensure that if x:\ folder is treated as the app path we will check to ensure that a file exists there
            If applicationPath.Length > 3 AndAlso applicationPath.Substring(1, 2) = ":\" Then
                If Not FileExists(applicationPath) Then
                    Return (String.Empty, String.Empty)
                End If
            End If
        End If

        ' Quotes are stripped only after the arguments were cut, because the offset had to include
        ' them.
        applicationPath = applicationPath.Trim(""""c).Trim

        Return (applicationPath, applicationArgs)

    End Function

    Private Shared Function FileExists(filePath As String) As Boolean
        Try
            Return IO.File.Exists(filePath)
        Catch
        End Try
        Return False
    End Function

    Public Shared Function CommandLineToArgs(ByVal commandLine As String) As String()
        PathGetArgsW(commandLine)

        Dim numberOfArgs As Integer
        Dim pointerToArgArray As IntPtr = CommandLineToArgvW(commandLine, numberOfArgs)
        ' A zero pointer means the call failed; Win32Exception picks up the last Win32 error.
        If pointerToArgArray = IntPtr.Zero Then
            Throw New Win32Exception()
        End If

        Try
            Dim args = New String(numberOfArgs - 1) {}
            For i As Integer = 0 To args.Length - 1
                    ' Entry i sits i * IntPtr.Size bytes into the array, e.g. byte 16 for i = 2 in
                    ' a 64-bit process.
                    Dim pointerToArg = Marshal.ReadIntPtr(pointerToArgArray, (i * IntPtr.Size))
                    args(i) = Marshal.PtrToStringUni(pointerToArg)
            Next

            Return args

        Finally
            Marshal.FreeHGlobal(pointerToArgArray)
        End Try
    End Function

    ''' <summary>
    ''' A start index at or past the end gives an empty string rather than an exception.
    ''' </summary>
    Private Shared Function TrySubstringOrEmpty(ByVal input As String, ByVal startIndex As Integer) As String
        If input.Length <= startIndex Then
            Return String.Empty
        End If
        Return input.Substring(startIndex).Trim
    End Function
End Class
End Namespace
