Imports System.ComponentModel

Namespace AlteRix
''' <summary>
''' Runs the UserAssist reader (Producers.VisitorSingletonProducer) for a list of apps on a
''' BackgroundWorker. Afterwards VisitorSingletonProducer.GetUserAssistData(app) gives each app's
''' UserAssistData, or Nothing.
''' </summary>
Public Class UserAssistWorker

    Private ReadOnly _smartyApps As List(Of SmartyApp)

    Public Sub New(smartyApps As List(Of SmartyApp))
        _smartyApps = smartyApps
    End Sub

    ''' <summary>
    ''' A cancel request that arrives during the scan marks the run as cancelled.
    ''' </summary>
    Public Sub DoUserAssistWork(sender As Object, e As DoWorkEventArgs)
        Producers.VisitorSingletonProducer.Init(_smartyApps)
        Dim worker = TryCast(sender, BackgroundWorker)
        If worker IsNot Nothing AndAlso worker.CancellationPending Then e.Cancel = True
    End Sub

End Class
End Namespace
