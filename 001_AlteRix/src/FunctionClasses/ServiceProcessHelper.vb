' Finds the process behind a Windows service and the processes that it started.
' GetServiceProcessId asks the service control manager for the service's status block and returns
' its process ID or -1. GetChildProcesses queries WMI for processes with a given parent ID and
' wraps each one in a Process. Passing a -1 from the first method into the second yields an empty
' list, since IDs of zero or less are rejected up front.
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.ServiceProcess


Namespace FunctionClasses
Public Class ServiceProcessHelper


    Public Shared Function GetServiceProcessId(sc As ServiceController) As Integer
        If sc Is Nothing Then
            Throw New ArgumentNullException("sc")
        End If
        Dim bytesNeeded As UInteger
        Dim ptr As IntPtr = IntPtr.Zero
        Try
            ' The first call passes a zero-size buffer only to learn the size needed. It is
            ' expected to fail with error 122; any other outcome ends in -1.
            QueryServiceStatusEx(sc.ServiceHandle, 0, ptr, 0, bytesNeeded)
            If Marshal.GetLastWin32Error() = 122 Then
                ' ERROR_INSUFFICIENT_BUFFER == 122
                ptr = Marshal.AllocHGlobal(CInt(bytesNeeded))
                ' The second call fills a buffer of the reported size, and the process ID is
                ' returned before Finally frees the memory.
                If QueryServiceStatusEx(sc.ServiceHandle, 0, ptr, bytesNeeded, bytesNeeded) Then
                    Dim ssp As New ServiceStatusProcess()
                    Marshal.PtrToStructure(ptr, ssp)

                    Return ssp.dwProcessId
                End If
            End If
        Finally
            If ptr <> IntPtr.Zero Then
                Marshal.FreeHGlobal(ptr)
            End If
        End Try
        Return -1
    End Function


    Public Shared Function GetChildProcesses(parentId As Integer) As IEnumerable(Of Process)
        Dim processList As IList(Of Process) = New List(Of Process)()
        ' Parent IDs of zero or less are rejected, which covers the -1 that GetServiceProcessId
        ' returns.
        If parentId <= 0 Then Return processList
        Try
            ' The ID is formatted with the invariant culture so the WQL text holds plain digits.
            Using searcher As New ManagementObjectSearcher("SELECT * FROM Win32_Process WHERE ParentProcessID=" & parentId.ToString(System.Globalization.CultureInfo.InvariantCulture))
            If searcher Is Nothing Then Return processList
            Using results As ManagementObjectCollection = searcher.[Get]()
            For Each mo As ManagementObject In results
                ' The Handle property of Win32_Process holds the process ID as a string, which
                ' CInt converts.
                Dim targetProcess As Object = mo("Handle")
                If targetProcess IsNot Nothing Then
                    ' This throws if the child has already exited. That child is skipped
                    ' and the loop goes on with the remaining processes.
                    Try
                        Dim targetProcessHandle As Process = Process.GetProcessById(CInt(targetProcess))
                        If targetProcessHandle IsNot Nothing Then processList.Add(targetProcessHandle)
                    Catch exited As ArgumentException
                    End Try
                End If
            Next
            End Using
            End Using
        Catch ex As Exception
            ' Other failures are reported, and the processes collected so far are still returned.
            ErrorHandler.Handle(ex)
        End Try
        Return processList
    End Function

#Region "Private P/Invoke"

    ''' <summary>
    ''' Nine 32-bit fields in sequential order, matching the buffer that QueryServiceStatusEx fills.
    ''' Being a class lets Marshal.PtrToStructure fill an existing instance.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend NotInheritable Class ServiceStatusProcess
        <MarshalAs(UnmanagedType.U4)> _
        Public dwServiceType As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwCurrentState As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwControlsAccepted As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwWin32ExitCode As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwServiceSpecificExitCode As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwCheckPoint As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwWaitHint As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwProcessId As UInteger
        <MarshalAs(UnmanagedType.U4)> _
        Public dwServiceFlags As UInteger
    End Class

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error read the error code from this call.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True)> _
    Friend Shared Function QueryServiceStatusEx(hSCManager As System.Runtime.InteropServices.SafeHandle, infoLevel As Integer, lpBuffer As IntPtr, cbBufSize As UInteger, ByRef pcbBytesNeeded As UInteger) As Boolean
    End Function

#End Region


End Class
End Namespace
