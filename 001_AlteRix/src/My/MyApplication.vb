' Hooks the Visual Basic application framework's startup, crash and second-instance events. Sentry
' reporting and the error mode are set up before the base initialization runs. Unhandled
' exceptions go to Sentry and the local error log, then the app keeps running. Command lines from
' later launches are passed to the running main form.
Imports Sentry

Namespace My
    Partial Friend Class MyApplication
        Public Shared Property MainFormLoadingComplete As Boolean

        Protected Overrides Function OnInitialize(args As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Me.MinimumSplashScreenDisplayTime = 100
            SentrySdk.Init(Sub(o)
                               o.Dsn = System.Configuration.ConfigurationManager.AppSettings("SentryDsn")
                               ' A rate of 1.0 makes Sentry trace every transaction.
                               o.TracesSampleRate = 1.0
                               o.AutoSessionTracking = True
                           End Sub)
            Global.NativeMethods.NativeMethods2.SetErrorMode(Global.NativeMethods.NativeMethods2.ErrorModeFlags.FailCriticalErrors Or Global.NativeMethods.NativeMethods2.ErrorModeFlags.NoOpenFileErrorBox)
            Return MyBase.OnInitialize(args)
        End Function

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            SentrySdk.CaptureException(e.Exception)

            Global.ErrorHandling.ErrorLog.Handle(e.Exception, Nothing, True, Nothing)

            ' Clearing this flag keeps the application open after the handler returns instead of
            ' ending it.
            e.ExitApplication = False
        End Sub


        Protected Overrides Sub OnStartupNextInstance(e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)
            MyBase.OnStartupNextInstance(e)
            If e.CommandLine.Count > 0 Then
                ' DirectCast throws if the main form is not FrmUninstall. Launches without
                ' arguments skip this step.
                DirectCast(MainForm, Global.AlteRix.FrmUninstall).ProcessCommandLine(e.CommandLine.ToArray)
            End If
        End Sub
    End Class
End Namespace
