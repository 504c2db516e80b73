Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace ShellNative
Friend Class CommandLineParser


    <DllImport("shell32.dll", SetLastError:=True)>
    Public Shared Function CommandLineToArgvW(<MarshalAs(UnmanagedType.LPWStr)> lpCmdLine As String, <Out> ByRef pNumArgs As Integer) As IntPtr
    End Function

    <DllImport("shlwapi.dll")>
    Public Shared Function PathGetArgsW(<MarshalAs(UnmanagedType.LPTStr)> pszPath As String) As <MarshalAs(UnmanagedType.LPTStr)> StringBuilder
    End Function

    <DllImport("shlwapi.dll", EntryPoint:="PathGetArgsW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Shared Function PathGetArgs(<MarshalAs(UnmanagedType.LPTStr)> pszPath As String) As IntPtr
    End Function

    <DllImport("shlwapi.dll", EntryPoint:="PathRemoveArgsW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Shared Sub PathRemoveArgs(<MarshalAs(UnmanagedType.LPTStr)> lpszPath As StringBuilder)
    End Sub

    ''' <summary>
    ''' Returns the program path and its arguments. Both are empty when the input is blank, shorter
    ''' than three characters, or names a drive-rooted file that does not exist.
    ''' </summary>
    Public Shared Function SplitCommandLine(command As String) As (Path As String, Args As String)
        Dim input As String = command.Trim()
        ' Three characters are needed for the drive check below, which reads positions 1 and 2.
        If String.IsNullOrEmpty(input) OrElse input.Length < 3 Then Return (String.Empty, String.Empty)

        Dim path As String = String.Empty
        Dim args1 As String = String.Empty
        If AlteRix.SmartyFiles.PathExists(command) Then   ' e.g. C:\folder
            path = command
            args1 = String.Empty
        ElseIf input.Substring(1, 2) = ":\" Then
            Dim arr As String() = input.Split(" "c)
            Dim f1 As String = arr(0)
            For Each f2 As String In arr.Skip(1)
                ' test path:
                If FileExists(f1) OrElse f1.EndsWith(".exe", StringComparison.InvariantCultureIgnoreCase) Then
                    path = f1
                    Exit For
                Else
                    ' path with args, e.g. c:\test.exe -arg
                    f1 = $"{f1} {f2}"
                End If
            Next
            If String.IsNullOrEmpty(path) AndAlso (FileExists(f1) OrElse f1.EndsWith(".exe", StringComparison.InvariantCultureIgnoreCase)) Then
                path = f1
            End If

            ' Only proceed if a path is found
            If Not String.IsNullOrEmpty(path) Then
                ' get args
                args1 = TrySubstringOrEmpty(input, path.Length)
            End If
        Else
            ' Use PathRemoveArgs
            Dim sb As New Text.StringBuilder(input)
            PathRemoveArgs(sb)
            path = sb.ToString
            args1 = TrySubstringOrEmpty(input, path.Length)

            If path.Length > 3 AndAlso path.Substring(1, 2) = ":\" AndAlso Not FileExists(path) Then
                Return (String.Empty, String.Empty)
            End If
        End If
        ' Quotes are trimmed only after the arguments were cut, because the argument offset counts
        ' the quote characters.
        path = path.Trim(""""c).Trim()

        Return (path, args1)
    End Function

    ''' <summary>
    ''' Any exception is reported as False.
    ''' </summary>
    Private Shared Function FileExists(filePath As String) As Boolean
        Try
            Return System.IO.File.Exists(filePath)
        Catch
        End Try
    End Function

    Public Shared Function CommandLineToArgs(commandLine As String) As String()
        PathGetArgs(commandLine)
        Dim ppUnregisterData As Integer
        Dim ptrToArgsArray As IntPtr = CommandLineToArgvW(commandLine, ppUnregisterData)
        If ptrToArgsArray = IntPtr.Zero Then
            Throw New Win32Exception()
        End If
        Try
            ' ppUnregisterData holds the argument count. Each entry is a pointer read at steps of
            ' IntPtr.Size.
            Dim args As String() = New String(ppUnregisterData - 1) {}
            For i As Integer = 0 To args.Length - 1
                Dim p As IntPtr = Marshal.ReadIntPtr(ptrToArgsArray, i * IntPtr.Size)
                args(i) = Marshal.PtrToStringUni(p)
            Next


            Return args
        Finally
            ' The pointer array and the strings share one allocation, so a single free releases
            ' all of them.
            Marshal.FreeHGlobal(ptrToArgsArray)
        End Try
    End Function

    Private Shared Function TrySubstringOrEmpty(input As String, startIndex As Integer) As String
        If input.Length <= startIndex Then Return String.Empty
        Return input.Substring(startIndex).Trim()
    End Function
End Class
End Namespace
