' Carries analysis results to event handlers as an array, so one result or many reach subscribers
' through the same property.
Imports System.Management
Imports System.Security
Imports System.Windows.Forms

Imports Newtonsoft.Json

Imports SmartyApp

Namespace AlteRix

    Public Class SmartyResultsEventArgs
        Inherits EventArgs

        Public ReadOnly Property AnalyzeResults As AnalyzeResult()

        Public Sub New(results As AnalyzeResult())
            Me.AnalyzeResults = results
        End Sub

        Public Sub New(result As AnalyzeResult)
            ' Wraps the single result in a one-element array and hands it to the array
            ' constructor.
            Me.New(New AnalyzeResult() {result})
        End Sub

    End Class

End Namespace
