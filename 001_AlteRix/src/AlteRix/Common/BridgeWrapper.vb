Imports System.IO
Imports AlteRix.Consumers
Imports AlteRix.Producers

Namespace AlteRix.Common
Public Class BridgeWrapper

    ''' <summary>
    ''' Written only by the Path setter through its backing field, so it stays empty until a
    ''' non-empty path is assigned.
    ''' </summary>
    Public ReadOnly Property Name As String = String.Empty

    Public Property Key As String

    Public Property Result As Integer
    Public Property State As Integer
    Public Property ExitCode As Integer

    Public Property Path As String
        Set(value As String)
            ' Null or empty input is ignored, so Name and the stored path keep their previous
            ' values.
            If Not String.IsNullOrEmpty(value) Then
                Try
                    ' Name is set before the path is resolved, so if the lookup below throws, Name
                    ' may already show the new value while the stored path stays old.
                    _Name = value.GetFileName(False).Replace(".lnk", String.Empty).Replace(".exe", String.Empty)
                    If value.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase) Then
                        m_path = value.GetTargetPath("")
                    Else
                        m_path = value.GetPath(False)
                    End If
                Catch ex As Exception
                    ' The failure is logged and the raw value is recorded with a PATH: prefix, and
                    ' the exception is not rethrown.
                    ex.Handle(Nothing, True, Nothing)
                    AlgoSingletonProducer.Write("PATH:" & value)
                End Try
            End If
        End Set
        Get
            Return m_path
        End Get
    End Property
    Private m_path As String

    Public Property LastDate As DateTime

    Public Overrides Function ToString() As String
        Return $"{Name}, {Path}, {LastDate}, {State}, {ExitCode}, {Key}"
    End Function

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub
End Class
End Namespace
