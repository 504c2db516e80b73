' Carries one or more AnalyzeResult values as event arguments through Results; each constructor
' first calls MapFactoryTemplate.SetCollection, then stores the array.
Imports System.ComponentModel
Imports AlteRix.Classes.AppAnalysis.Helpers
Imports AlteRix.Classes.AppAnalysis.InstalledApps
Imports AlteRix.Classes.AppAnalysis.ProcessHelper
Imports AlteRix.SmartyApp
Imports AlteRix.Templates

Namespace AlteRix.Classes
Public Class DispatcherAnnotationClass
    Inherits EventArgs

    Private ReadOnly _results() As AnalyzeResult

    Public ReadOnly Property Results As AnalyzeResult()
        Get
            Return _results
        End Get
    End Property

    Sub New(results() As AnalyzeResult)
        MapFactoryTemplate.SetCollection()

        _results = results
    End Sub

    Sub New(result As AnalyzeResult)
        MapFactoryTemplate.SetCollection()

        ' A single result is wrapped in a one-element array, so Results is an array whichever
        ' constructor is used.
        _results = {result}
    End Sub
End Class
End Namespace
