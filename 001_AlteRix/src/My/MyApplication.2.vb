Imports Microsoft.VisualBasic.ApplicationServices
Imports Sentry

Namespace My

    ''' <summary>
    ''' Makes sure that the Main subroutine will be raised once per instance or once for every instance.
    ''' <IsSingleInstance value="False">Will raise the Startup event once per instance.</IsSingleInstance>
    ''' <IsSingleInstance value="True">
    ''' Will raise the Startup event once: when the first instance of the program is started. No second instance is started.
    ''' When the Startup event is raised, the commandline arguments of the first instance are available.
    ''' </IsSingleInstance>
    ''' </summary>
    ''' <remarks> IsSingleInstance property is done via project properties </remarks>
    Partial Friend Class MyApplication

        Public Shared Property Specification As Boolean

        Protected Overrides Function OnInitialize(args As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Me.MinimumSplashScreenDisplayTime = 100
            ' Set up before the base startup so exceptions from then on can be reported. A rate of
            ' 1.0 traces every transaction.
            SentrySdk.Init(Sub(o)
                               o.Dsn = "https://PUBLIC_KEY_PLACEHOLDER@o0.ingest.sentry.io/0"
                               o.TracesSampleRate = 1.0
                           End Sub)
            ' Suppresses the system pop-ups for critical errors and unopenable files, so failures
            ' come back to this process instead of a blocking dialog.
            AlteRix.Common.Writer.SetErrorMode(AlteRix.Common.Writer.InstanceWrapperProperty.SEM_FAILCRITICALERRORS Or AlteRix.Common.Writer.InstanceWrapperProperty.SEM_NOOPENFILEERRORBOX)
            Return MyBase.OnInitialize(args)
        End Function

#Region "MyApplication events"

        Private Sub MyApplication_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs) Handles Me.UnhandledException
            SentrySdk.CaptureException(e.Exception)
            AlteRix.Producers.AlgoSingletonProducer.Handle(e.Exception, Nothing, True, Nothing)
            ' Keeps the program running after the crash has been reported and shown to the user.
            e.ExitApplication = False
        End Sub

        Protected Overrides Sub OnStartupNextInstance(eventArgs As StartupNextInstanceEventArgs)
            MyBase.OnStartupNextInstance(eventArgs)

            ' A second launch without arguments forwards nothing. MainForm must be a FacadeMethod
            ' or the cast throws.
            If eventArgs.CommandLine.Count > 0 Then
                DirectCast(MainForm, AlteRix.Common.FacadeMethod).ProcessCommandLine(eventArgs.CommandLine.ToArray())
            End If
        End Sub

#End Region

    End Class

End Namespace
