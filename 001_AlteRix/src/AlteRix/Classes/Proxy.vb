' Sets up and runs the Windows Forms application. The constructor makes it single-instance with
' visual styles, and it shuts down when the main form closes. OnInitialize sets the splash timing,
' starts Sentry and sets the process error mode, then hands control to the base startup. Unhandled
' exceptions are reported to Sentry and AnnotationAnnotationManager, and the application keeps
' running. Later launches pass their command-line arguments to the running main form.
Imports Microsoft.VisualBasic.ApplicationServices
Imports AlteRix.Common.Algo
Imports Sentry
Imports AlteRix.Templates
Imports AlteRix.Resolver
Imports AlteRix.Managers

Namespace AlteRix.Classes
    Partial Friend Class Proxy
        Inherits Global.Microsoft.VisualBasic.ApplicationServices.WindowsFormsApplicationBase

        Public Shared Property CalculateProxy As Boolean
        Protected Overrides Function OnInitialize(args As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            ' The time is in milliseconds, so the splash screen stays up for at least 100 ms.
            MinimumSplashScreenDisplayTime = 100

            ' Sentry is started before the base startup runs, so the exception handler below can
            ' report through it.
            SentrySdk.Init(Sub(o)
                               o.Dsn = "YOUR_SENTRY_DSN"
                               o.TracesSampleRate = 1.0
                           End Sub)

            Singleton.SetErrorMode(Singleton.SymbolFieldId.SEM_FAILCRITICALERRORS Or
                                   Singleton.SymbolFieldId.SEM_NOOPENFILEERRORBOX)
            Return MyBase.OnInitialize(args)
        End Function

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) _
            Handles Me.UnhandledException

            SentrySdk.CaptureException(e.Exception)
            AnnotationAnnotationManager.Handle(e.Exception, Nothing, True, Nothing)
            ' Setting this to False keeps the application running after the exception is logged,
            ' instead of terminating.
            e.ExitApplication = False
        End Sub

        Protected Overrides Sub OnStartupNextInstance(e As StartupNextInstanceEventArgs)
            MyBase.OnStartupNextInstance(e)

            ' A relaunch with no arguments is ignored, so the running window is left unchanged.
            If e.CommandLine.Count > 0 Then
                ' The CType cast throws InvalidCastException if MainForm is not an
                ' ObserverThreadResolver.
                CType(MainForm, ObserverThreadResolver).ProcessCommandLine(e.CommandLine.ToArray())
            End If
        End Sub
    End Class
End Namespace


Namespace AlteRix.Classes
    Partial Friend Class Proxy
        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            ' With this set, a second launch raises OnStartupNextInstance in the first process
            ' instead of running separately.
            Me.IsSingleInstance = true
            Me.EnableVisualStyles = true
            Me.SaveMySettingsOnExit = false
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnCreateMainForm()
            MainForm = Global.AlteRix.Common.Algo.ChangeProxy.FrmUninstall
        End Sub
        <Global.System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub OnCreateSplashScreen()
            SplashScreen = Global.AlteRix.Common.Algo.ChangeProxy.SplashScreen
        End Sub
    End Class
End Namespace
