' Keeps an append-only text log of exceptions and messages in a fixed file under the common
' application data folder. The module's shared constructor sets the path and turns logging on.
' Handle trims an oversized log, skips thread aborts and passes the text to ApplicationLog. Write
' failures go only to Debug.Print.
Imports FileTools
Imports System.IO

Namespace Cleanup
    Module ErrorLog
        Private isLoggingEnabled As Boolean = False

        Private ReadOnly logFilePath As String = String.Empty

        Sub New()
            LoggingEnabled = True

            Try
                Dim logPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

                If Directory.Exists(logPath) Then
                    logFilePath = logPath + "\AlteRix 4\SmartyLog.txt"
                End If
            Catch ex As Exception
            End Try

        End Sub

        Public Property LoggingEnabled As Boolean
            Get
                Return isLoggingEnabled
            End Get
            Private Set(value As Boolean)
                isLoggingEnabled = value
            End Set
        End Property

        Private Sub CheckLogSize()
            Try
                If Not FileHelper.FileExists(logFilePath) Then Return

                ' The size is measured in kilobytes, so a 2,100,000-byte log gives about 2050.8,
                ' which exceeds 2000; the file is deleted and the next entry starts a new one.
                Dim iLen = New FileInfo(logFilePath).Length / 1024

                If iLen > 2000 Then
                    FileHelper.DeleteFile(logFilePath)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Handle(ByVal exc As Exception)
            Try
                If Not isLoggingEnabled Then Return

                CheckLogSize()

                ' This check comes after the size trim, so a thread abort can still shrink the log
                ' but adds no entry.
                If TypeOf exc Is Threading.ThreadAbortException Then Return

                ApplicationLog(exc.ToString())
            Catch ex As Exception
                Debug.Print(ex.ToString())
            End Try
        End Sub

        Public Sub ApplicationLog(ByVal a As String)
            Try
                ' True opens the file in append mode and creates it if it is missing; each entry
                ' opens and closes the file, so no handle is kept between calls.
                Using strm As StreamWriter = New StreamWriter(logFilePath, True)
                    strm.WriteLine(DateTime.Now.ToString() + ": " + a)
                    strm.Flush()
                    strm.Close()
                End Using
            Catch ex As Exception
                Debug.Print(ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Calls to this method are removed at compile time from callers built without the DEBUG
        ''' symbol.
        ''' </summary>
        <System.Diagnostics.Conditional("DEBUG")>
        Public Sub DebugWrite(ByVal a As String)
            Console.WriteLine(a)
        End Sub
    End Module
End Namespace
