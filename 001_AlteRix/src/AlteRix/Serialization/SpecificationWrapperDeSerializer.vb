' Keeps a persisted list of paths queued for later deletion, each mapped to an application id,
' under the "ToDelete" section of a RuleItemStrategy store. Add, Remove, GetAppKey and GetPaths
' read and write that section. CheckDeleteLaterList walks the queued paths and drops the entries
' that no longer need deleting or whose deletion now succeeds.
Namespace AlteRix.Serialization
Public Module SpecificationWrapperDeSerializer
    Private ReadOnly m_AdapterCollection As New AlteRix.Strategies.RuleItemStrategy(Descriptors.ServiceCollectionDescriptor.VerifySingleton)

    Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Sub Add(appId As String, path As String)
        m_AdapterCollection.WriteString("ToDelete", path, appId)
    End Sub

    Public Sub Remove(path As String)
        m_AdapterCollection.DeleteKey("ToDelete", path)
    End Sub

    Public Function GetAppKey(path As String) As String
        Return m_AdapterCollection.GetValue("ToDelete", path)
    End Function

    Public Function GetPaths() As IEnumerable(Of String)
        Return m_AdapterCollection.GetKeyNames("ToDelete")
    End Function

    ''' <summary>
    ''' This method will cleanup later list for not existing paths
    ''' </summary>
    Public Sub CheckDeleteLaterList()
        Try
            For Each p In GetPaths()
                ' OrElse stops at the first True, in order: the app id is found by AppInRegistry,
                ' the path is empty, or the path is missing. Only when all of these fail is
                ' RemoveFile tried, and DirectoryDelete only if RemoveFile returns False.
                Dim remove As Boolean =
                Producers.ProxySingletonProducer.AppInRegistry(GetAppKey(p)) OrElse
                String.IsNullOrEmpty(p) OrElse
                Not Consumers.ListenerSingletonConsumer.PathExists(p) OrElse
                Consumers.ListenerSingletonConsumer.RemoveFile(p) OrElse
                Consumers.ListenerSingletonConsumer.DirectoryDelete(p)

                If remove Then
                    SpecificationWrapperDeSerializer.Remove(p)
                End If
            Next
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Module
End Namespace
