Imports System.Runtime.InteropServices

Namespace AlteRix
Public Class WinSafer

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns False when the level, the token or the process cannot be made. The caller then
    ''' starts the program the ordinary way.
    ''' </summary>
    Public Shared Function CreateSaferProcess(fileName As String, saferLevel As SaferLevel) As Boolean
        Dim levelHandle As IntPtr = IntPtr.Zero
        Dim token As IntPtr = IntPtr.Zero
        Try
            If Not SaferCreateLevel(SaferLevelScope.User, saferLevel, SaferOpen.Open, levelHandle, IntPtr.Zero) Then Return False
            If Not SaferComputeTokenFromLevel(levelHandle, IntPtr.Zero, token, SaferTokenBehaviour.Default, IntPtr.Zero) Then Return False

            Dim startupInfo As New STARTUPINFO With {.cb = Marshal.SizeOf(GetType(STARTUPINFO))}
            Dim processInfo As PROCESS_INFORMATION
            If Not CreateProcessAsUser(token, fileName, Nothing, IntPtr.Zero, IntPtr.Zero, False, 0, IntPtr.Zero, Nothing, startupInfo, processInfo) Then Return False

            CloseHandle(processInfo.hThread)
            CloseHandle(processInfo.hProcess)
            Return True
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return False
        Finally
            If token <> IntPtr.Zero Then CloseHandle(token)
            If levelHandle <> IntPtr.Zero Then SaferCloseLevel(levelHandle)
        End Try
    End Function

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure STARTUPINFO
        Public cb As Integer
        Public lpReserved As String
        Public lpDesktop As String
        Public lpTitle As String
        Public dwX As Integer
        Public dwY As Integer
        Public dwXSize As Integer
        Public dwYSize As Integer
        Public dwXCountChars As Integer
        Public dwYCountChars As Integer
        Public dwFillAttribute As Integer
        Public dwFlags As Integer
        Public wShowWindow As Short
        Public cbReserved2 As Short
        Public lpReserved2 As IntPtr
        Public hStdInput As IntPtr
        Public hStdOutput As IntPtr
        Public hStdError As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure PROCESS_INFORMATION
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public dwProcessId As Integer
        Public dwThreadId As Integer
    End Structure

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function SaferCreateLevel(scopeId As SaferLevelScope, levelId As SaferLevel, openFlags As SaferOpen, ByRef levelHandle As IntPtr, reserved As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function SaferComputeTokenFromLevel(levelHandle As IntPtr, inAccessToken As IntPtr, ByRef outAccessToken As IntPtr, flags As SaferTokenBehaviour, reserved As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function SaferCloseLevel(levelHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Unicode, EntryPoint:="CreateProcessAsUserW")>
    Private Shared Function CreateProcessAsUser(token As IntPtr, applicationName As String, commandLine As String, processAttributes As IntPtr, threadAttributes As IntPtr, inheritHandles As Boolean, creationFlags As Integer, environment As IntPtr, currentDirectory As String, ByRef startupInfo As STARTUPINFO, ByRef processInformation As PROCESS_INFORMATION) As Boolean
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function CloseHandle(handle As IntPtr) As Boolean
    End Function

End Class
End Namespace
