' Reports exceptions to Sentry and appends them, stamped with the local time, to a text log under
' the common application data folder. The module constructor turns logging on and builds the log
' path. Handle then trims an oversized log with CheckLogFile, skips thread aborts, sends the
' exception with optional extras and an attached file to Sentry, and passes its text to Write.
Imports System.IO
Imports Sentry

Namespace ErrorHandling
    Module ErrorLog
        Private m_logErrors As Boolean = False

        Public Property LogErrors As Boolean
            Get
                Return m_logErrors
            End Get
            Private Set(value As Boolean)
                m_logErrors = value
            End Set
        End Property

        ''' <summary>
        ''' Stays empty when the common data folder is missing; Write then fails and its catch drops
        ''' the entry.
        ''' </summary>
        Private ReadOnly logFilePath As String = String.Empty

        Sub New()
            LogErrors = True
            Try
                Dim commongFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

                If Directory.Exists(commongFolder) Then
                    logFilePath = commongFolder + "\AlteRix 4\SmartyLog.txt"
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub CheckLogFile()
            Try
                If Not AlteRix.SmartyFiles.PathExists(logFilePath) Then
                    Return
                End If

                Dim info As System.IO.FileInfo = New FileInfo(logFilePath)
                ' Size in kilobytes: a 2,100,000-byte log gives about 2050.8, above the 2000
                ' limit, so the file is removed and the next Write starts a new one.
                Dim var As Double = info.Length / 1024

                If var > 2000 Then
                    Dim errorDetail As Exception = Nothing
                    AlteRix.SmartyFiles.RemoveFile(logFilePath, errorDetail)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Sub Handle(exc As Exception, Optional extra As Dictionary(Of String, Object) = Nothing, Optional sentry As Boolean = True, Optional sentryPathToFile As String = Nothing)
            Try
                If m_logErrors = False Then
                    Return
                End If

                CheckLogFile()

                ' Thread aborts are checked only after the size check, and they are neither sent
                ' nor written.
                If TypeOf exc Is Threading.ThreadAbortException Then
                    Return
                End If

                If sentry Then
                    ' The scope callback adds each extra as a Sentry extra and attaches
                    ' sentryPathToFile only when it names an existing file.
                    SentrySdk.CaptureException(exc,
                                               Function(x As Scope)
                                                   If extra IsNot Nothing AndAlso extra.Count > 0 Then
                                                       For Each item In extra
                                                           x.SetExtra(item.Key, item.Value)
                                                       Next
                                                   End If
                                                   If Not String.IsNullOrEmpty(sentryPathToFile) AndAlso File.Exists(sentryPathToFile) Then
                                                       x.AddAttachment(sentryPathToFile)
                                                   End If
                                                   Return x
                                               End Function)
                End If

                Write(exc.ToString())
            Catch ex As Exception
                ' Failures while reporting are themselves sent to Sentry instead of being raised
                ' to the caller.
                SentrySdk.CaptureException(ex)
            End Try
        End Sub

        Sub Write(logEntry As String)
            Try
                ' Append mode adds each entry as one line of the form time:text, and any error,
                ' such as an unusable path, is swallowed.
                Using sw As StreamWriter = New StreamWriter(logFilePath, True)
                    sw.WriteLine(String.Format("{0}:{1}", Date.Now.ToString(), logEntry))
                    sw.Flush()
                    sw.Close()
                End Using
            Catch ex As Exception
            End Try
        End Sub
    End Module
End Namespace
