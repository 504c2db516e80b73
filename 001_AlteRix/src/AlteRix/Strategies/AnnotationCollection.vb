' Stores per-application comments in the "Comments" section of a RuleItemStrategy store. Line
' breaks are encoded as "|" on save and restored on read.
Imports AlteRix.Descriptors
Imports AlteRix.Strategies

Namespace AlteRix.Strategies
Public Module AnnotationCollection

    Private ReadOnly infoCollection As RuleItemStrategy = New RuleItemStrategy(ServiceCollectionDescriptor.MapSingleton())

    Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Sub SaveComment(appId As String, comments As String)
        ' Decoding turns every "|" back into a line break, so a "|" already in the comment comes
        ' back as a new line.
        Dim toSaveComments = comments.Replace(Environment.NewLine, "|")
        infoCollection.WriteString("Comments", appId, toSaveComments)
    End Sub

    Public Function GetComment(appId As String) As String
        Dim getComments As String = infoCollection.GetValue("Comments", appId)
        ' A null or empty value is returned as it is, without the Replace.
        If String.IsNullOrEmpty(getComments) Then Return getComments
        Return getComments.Replace("|", Environment.NewLine)
    End Function

End Module
End Namespace
