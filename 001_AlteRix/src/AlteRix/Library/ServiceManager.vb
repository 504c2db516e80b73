Imports System.Runtime.InteropServices
Imports System.ServiceProcess

Namespace AlteRix.Library

''' <summary>
''' Provides methods for managing and inspecting Windows services, 
''' including retrieving process IDs and child processes.
''' </summary>
Public Class ServiceManager

    ''' <summary>
    ''' Retrieves the process ID (PID) associated with the specified service, 
    ''' or -1 if the service is not running.
    ''' </summary>
    ''' <param name="sc">The <see cref="ServiceController"/> for the target service.</param>
    ''' <returns>
    ''' The process ID of the running service, or -1 if the service is not running.
    ''' </returns>
    ''' <exception cref="ArgumentNullException">Thrown if <paramref name="sc"/> is <c>null</c>.</exception>
    Public Shared Function GetServiceProcessId(sc As ServiceController) As Integer
        If (sc Is Nothing) Then
            Throw New ArgumentNullException("sc")
        End If

        Dim zero As IntPtr = IntPtr.Zero
        Try
            Dim numPtr As UInteger
            ' The first call passes no buffer, only to learn the required size. Info level 0 asks
            ' for SERVICE_STATUS_PROCESS. 0x7A is ERROR_INSUFFICIENT_BUFFER, the expected outcome
            ' here.
            ServiceManager.QueryServiceStatusEx(sc.ServiceHandle, 0, zero, 0, numPtr)
            If (Marshal.GetLastWin32Error() = &H7A) Then
                zero = Marshal.AllocHGlobal(CInt(numPtr))
                If (ServiceManager.QueryServiceStatusEx(sc.ServiceHandle, 0, zero, numPtr, numPtr)) Then
                    Dim serviceStatus As New ServiceStatusProcess()
                    Marshal.PtrToStructure(zero, serviceStatus)
                    Return CInt(serviceStatus.ProcessId)
                End If
            End If
        Finally
            ' The buffer is freed on every path, including after a successful read.
            If (zero <> IntPtr.Zero) Then
                Marshal.FreeHGlobal(zero)
            End If
        End Try
        ' Reached when either call fails, including any other error from the first call.
        Return -1
    End Function

    ''' <summary>
    ''' Retrieves child processes of the specified parent process.
    ''' </summary>
    ''' <param name="process">The parent <see cref="Process"/>.</param>
    ''' <returns>An <see cref="IEnumerable(Of Process)"/> representing the child processes.</returns>
    Public Shared Function GetChildProcesses(process As Process) As IEnumerable(Of Process)
        Dim result As New List(Of Diagnostics.Process)
        ' Uses WMI, since Process exposes no parent or child links. Children that exit before
        ' GetProcessById, or cannot be opened, are skipped.
        Using mos As New Management.ManagementObjectSearcher($"Select * From Win32_Process Where ParentProcessID={process.Id}")
            Using moc As Management.ManagementObjectCollection = mos.Get()
                For Each mo As Management.ManagementObject In moc
                    Try
                        result.Add(Diagnostics.Process.GetProcessById(Convert.ToInt32(mo("ProcessID"))))
                    Catch
                    Finally
                        mo.Dispose()
                    End Try
                Next
            End Using
        End Using
        Return result
    End Function

    <DllImport("kernel32.dll")> Friend Shared Function GetProcessId(ByVal handle As Integer) As Integer
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Friend Shared Function QueryServiceStatusEx(ByVal hService As SafeHandle, ByVal infoLevel As Integer, ByVal lpBuffer As IntPtr, ByVal cbBufSize As UInteger, ByRef pcbBytesNeeded As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Field order and 32-bit width must match SERVICE_STATUS_PROCESS: nine DWORDs, 36 bytes, with
    ''' ProcessId eighth.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend NotInheritable Class ServiceStatusProcess
        <MarshalAs(UnmanagedType.U4)>
        Public ServiceType As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public CurrentState As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public ControlsAccepted As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public Win32ExitCode As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public ServiceSpecificExitCode As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public CheckPoint As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public WaitHint As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public ProcessId As UInteger

        <MarshalAs(UnmanagedType.U4)>
        Public ServiceFlags As UInteger
    End Class
End Class
End Namespace
