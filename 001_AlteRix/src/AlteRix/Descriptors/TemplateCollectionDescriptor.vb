Option Strict On
Option Explicit On
Option Infer Off
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.ServiceProcess

Namespace AlteRix.Descriptors
Public Class TemplateCollectionDescriptor

    <DllImport("kernel32.dll")>
    Friend Shared Function GetProcessId(ByVal handle As Integer) As Integer
    End Function

    Public Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    <DllImport("advapi32.dll", EntryPoint:="QueryServiceStatusEx", SetLastError:=True)>
    Friend Shared Function QueryServiceStatusEx(ByVal hService As Runtime.InteropServices.SafeHandle,
                                                ByVal infoLevel As Integer,
                                                ByVal lpBuffer As IntPtr,
                                                ByVal cbBufSize As UInteger,
                                                ByRef pcbBytesNeeded As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Gets the process id associated with the service controller
    ''' </summary>
    ''' <param name="sc"></param>
    ''' <returns>The process id or -1</returns>
    Public Shared Function GetServiceProcessId(ByVal sc As ServiceProcess.ServiceController) As Integer
        If sc Is Nothing Then
            Throw New ArgumentNullException("sc")
        End If
        ' Uses the two-call pattern: first ask for the size, then allocate and query again.
        Dim buffer As IntPtr = IntPtr.Zero
        Try
            ' determine how many bytes will be needed to store the process status info
            Dim infoType As Integer = 0 ' SC_STATUS_PROCESS_INFO
            Dim bytesNeeded As UInteger
            ' The return value is ignored. Only error 122 leads on; any other outcome ends with
            ' -1.
            QueryServiceStatusEx(sc.ServiceHandle, infoType, buffer, 0, bytesNeeded)

            If Runtime.InteropServices.Marshal.GetLastWin32Error() = 122 Then ' ERROR_INSUFFICIENT_BUFFER 122 (0x7A)
                'Allocate a buffer of bytesNeeded bytes in length
                buffer = Runtime.InteropServices.Marshal.AllocHGlobal(CInt(bytesNeeded))
                If QueryServiceStatusEx(sc.ServiceHandle, infoType, buffer, bytesNeeded, bytesNeeded) Then
                    'Extract the services's processID
                    Dim ssp As New ServiceSerializer()
                    ' Copies the buffer into nine sequential 4-byte fields. _ModelSerializer is
                    ' the eighth, at byte offset 7 × 4 = 28.
                    Runtime.InteropServices.Marshal.PtrToStructure(Of ServiceSerializer)(buffer, ssp)
                    Return CInt(ssp._ModelSerializer)
                End If
            End If
        Finally
            ' Runs on every exit, including the early Return after a successful read.
            If buffer <> System.IntPtr.Zero Then Runtime.InteropServices.Marshal.FreeHGlobal(buffer)
        End Try
        'Return the invalid process ID if we couldn't retrieve the service's process ID
        Return -1
    End Function

    ''' <summary>
    ''' Field order and size must match the native buffer layout; reordering changes which value is
    ''' read as the process ID.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend NotInheritable Class ServiceSerializer
        Public Sub New()
            Consumers.RequestSingletonConsumer.SetPublisher()
        End Sub

        <MarshalAs(UnmanagedType.U4)>
        Public _CreatorSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public m_ProcessorSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public _TestSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public _PoolSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public globalSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public m_ProductSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public _UtilsSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public _ModelSerializer As UInteger
        <MarshalAs(UnmanagedType.U4)>
        Public resolverSerializer As UInteger

    End Class


    ''' <summary>
    ''' Gets child processes.
    ''' </summary>
    ''' <param name="process">The process to get child processes for.</param>
    ''' <returns>A collection of child processes.</returns>
    Public Shared Function GetChildProcesses(ByVal process As Process) As IEnumerable(Of Process)
        Dim processes As New List(Of Process)()

        ' Queries WMI for processes whose parent is process.Id.
        Using searcher As New ManagementObjectSearcher($"Select * From Win32_Process Where ParentProcessID={process.Id}")
            Using results As ManagementObjectCollection = searcher.Get()
                For Each managementObj As ManagementObject In results
                    ' GetProcessById throws ArgumentException if a child exits between the query and this
                    ' lookup.
                    Try
                        processes.Add(Diagnostics.Process.GetProcessById(Convert.ToInt32(managementObj("ProcessID"))))
                    Catch ex As ArgumentException
                    End Try
                Next
            End Using
        End Using
        Return processes

    End Function
End Class
End Namespace
