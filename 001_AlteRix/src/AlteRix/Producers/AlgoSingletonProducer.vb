' Writes exception reports to a text log under the common application data folder and can also
' send them to Sentry. The module constructor enables the LoginSpecification gate and builds the
' log path in m_Watcher, which Handle, Write and CheckLogFile share. Handle trims the log first,
' then reports to Sentry, then appends the exception text through Write.
Imports Sentry
Imports Sentry.Protocol
Imports AlteRix.Consumers

Namespace AlteRix.Producers

    Module AlgoSingletonProducer

        ''' <summary>
        ''' Handle checks this gate, and only this module can change it through the private setter.
        ''' </summary>
        Private _LoginSpecification As Boolean = False

        Public Property LoginSpecification As Boolean
            Get
                Return _LoginSpecification
            End Get
            Private Set(value As Boolean)
                _LoginSpecification = value
            End Set
        End Property

        ReadOnly m_Watcher As String = String.Empty

        Private Sub CheckLogFile()
            Try

                If Not ListenerSingletonConsumer.PathExists(m_Watcher) Then Exit Sub

                Dim lf As New IO.FileInfo(m_Watcher)

                ' Dividing the byte length by 1024 gives kilobytes, so a 2,100,000-byte file reads
                ' as about 2050.8 and is deleted; the next Write then starts a new file.
                Dim logFileSize As Double = lf.Length / 1024
                ' Limit the size of the log file to about 2MB
                If (logFileSize > 2000) Then

                    ListenerSingletonConsumer.RemoveFile(m_Watcher)
                End If
            Catch ex As System.Exception
            End Try
        End Sub

        ''' <summary>
        ''' Logs the exception and optionally reports it to Sentry.
        ''' </summary>
        ''' <param name="exc"></param>
        ''' <param name="extra"></param>
        ''' <param name="sentry"></param>
        ''' <param name="sentryPathToFile"></param>
        Public Sub Handle(ByVal exc As Exception, Optional ByVal extra As Dictionary(Of String, Object) = Nothing, Optional ByVal sentry As Boolean = True,
                          Optional ByVal sentryPathToFile As String = Nothing)
            Try
                If Not _LoginSpecification Then Exit Sub

                CheckLogFile()

                ' This check runs after CheckLogFile, so the log is still trimmed when a thread
                ' abort is skipped.
                If (TypeOf (exc) Is System.Threading.ThreadAbortException) Then
                    ' Skip thread abort exception
                    Exit Sub
                End If

                If sentry Then
                    ' The callback sets up the scope for this one event: each extra entry becomes
                    ' Sentry extra data, and the file is attached only if it exists.
                    SentrySdk.CaptureException(exc,
                    Sub(x)
                        If (extra IsNot Nothing AndAlso extra.Count > 0) Then
                            For Each item In extra
                                x.SetExtra(item.Key, item.Value)
                            Next
                        End If
                        If Not String.IsNullOrEmpty(sentryPathToFile) AndAlso IO.File.Exists(sentryPathToFile) Then
                            x.AddAttachment(sentryPathToFile)
                        End If
                    End Sub)
                End If

                Write(exc.ToString)
            Catch ex As System.Exception
                ' Failures inside Handle are sent to Sentry without extras, even when the sentry
                ' flag is False.
                SentrySdk.CaptureException(ex)
            End Try
        End Sub

        Public Sub Write(ByVal logEntry As String)
            Try
                ' Write the string to the file.
                '
                Using W As IO.StreamWriter = New IO.StreamWriter(m_Watcher, True)
                    ' Each entry becomes one appended line of the form time:text, and any error
                    ' during the write is swallowed.
                    W.WriteLine(String.Format("{0}:{1}", DateTime.Now.ToString, logEntry))
                    W.Flush()
                    W.Close()
                End Using
            Catch ex As System.Exception
            End Try
        End Sub

        ''' <summary>
        ''' Runs once, before the module is first used. If the folder lookup fails or the folder is
        ''' missing, m_Watcher keeps its initial value.
        ''' </summary>
        Sub New()
            LoginSpecification = True

            Try
                Dim commonApplicationData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

                If System.IO.Directory.Exists(commonApplicationData) Then
                    m_Watcher = commonApplicationData + "\AlteRix 4\SmartyLog.txt"
                End If

            Catch ex As Exception
            End Try

        End Sub

    End Module
End Namespace
