Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text

Namespace AlteRix
Public Class InUseDetection

    Private Const ERROR_MORE_DATA As Integer = 234
    Private Const CCH_RM_SESSION_KEY As Integer = 32

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Processes that exited meanwhile are left out. A Restart Manager error throws a
    ''' Win32Exception.
    ''' </summary>
    Public Shared Function GetProcessesUsingFiles(filePaths As IList(Of String)) As IList(Of Process)
        Dim processes As New List(Of Process)
        Dim sessionHandle As UInteger
        Dim result As Integer = RmStartSession(sessionHandle, 0, New StringBuilder(CCH_RM_SESSION_KEY + 1))
        If result <> 0 Then Throw New Win32Exception(result)

        Try
            result = RmRegisterResources(sessionHandle, CUInt(filePaths.Count), filePaths.ToArray(), 0, Nothing, 0, Nothing)
            If result <> 0 Then Throw New Win32Exception(result)

            Dim needed As UInteger = 0
            Dim count As UInteger = 0
            Dim rebootReasons As UInteger = 0
            ' The first call only asks how many entries there are. The list can grow between the
            ' two calls; the second call then fails with ERROR_MORE_DATA and throws.
            result = RmGetList(sessionHandle, needed, count, Nothing, rebootReasons)
            If result = ERROR_MORE_DATA Then
                Dim infos(CInt(needed) - 1) As RM_PROCESS_INFO
                count = needed
                result = RmGetList(sessionHandle, needed, count, infos, rebootReasons)
                If result <> 0 Then Throw New Win32Exception(result)

                For i = 0 To CInt(count) - 1
                    Try
                        processes.Add(Process.GetProcessById(infos(i).Process.dwProcessId))
                    Catch ex As ArgumentException
                    End Try
                Next
            ElseIf result <> 0 Then
                Throw New Win32Exception(result)
            End If
        Finally
            RmEndSession(sessionHandle)
        End Try

        Return processes
    End Function

    <StructLayout(LayoutKind.Sequential)>
    Private Structure RM_UNIQUE_PROCESS
        Public dwProcessId As Integer
        Public ProcessStartTime As ComTypes.FILETIME
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure RM_PROCESS_INFO
        Public Process As RM_UNIQUE_PROCESS
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)>
        Public strAppName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
        Public strServiceShortName As String
        Public ApplicationType As Integer
        Public AppStatus As UInteger
        Public TSSessionId As UInteger
        <MarshalAs(UnmanagedType.Bool)>
        Public bRestartable As Boolean
    End Structure

    <DllImport("rstrtmgr.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function RmStartSession(ByRef sessionHandle As UInteger, sessionFlags As Integer, sessionKey As StringBuilder) As Integer
    End Function

    <DllImport("rstrtmgr.dll")>
    Private Shared Function RmEndSession(sessionHandle As UInteger) As Integer
    End Function

    <DllImport("rstrtmgr.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function RmRegisterResources(sessionHandle As UInteger, fileCount As UInteger, fileNames As String(), applicationCount As UInteger, applications As RM_UNIQUE_PROCESS(), serviceCount As UInteger, serviceNames As String()) As Integer
    End Function

    <DllImport("rstrtmgr.dll")>
    Private Shared Function RmGetList(sessionHandle As UInteger, ByRef procInfoNeeded As UInteger, ByRef procInfo As UInteger, <[In], Out> affectedApps As RM_PROCESS_INFO(), ByRef rebootReasons As UInteger) As Integer
    End Function

End Class
End Namespace
