' Holds one analysis finding with flags for whether it is selected for deletion, deleted or
' ignored, plus the exceptions collected while deleting it. Each instance gets a GUID id when
' constructed, and the shown flag is left out of serialization.
Imports SmartyApp

Namespace AlteRix
    ''' <summary>
    ''' Contains a result from an analysis operation.
    ''' </summary>
    <Serializable()> Public Class AnalyzeResult
        Public Property Description As String = ""
        Public Property DeleteEntireFolder As Boolean = False
        Public Property CheckedToDelete As Boolean = True
        Public Property Deleted As Boolean = False
        ''' <summary>
        ''' Deletion failures are added here only through AddDeleteException, and callers read them
        ''' through the read-only DeleteExceptions wrapper.
        ''' </summary>
        Private ReadOnly exceptions As New List(Of PathDeleteException)
        ''' <summary>
        ''' Because this field is not serialized, a deserialized result comes back with Shown false.
        ''' </summary>
        <NonSerialized()>
        Private resultIsShown As Boolean = False

        Public ReadOnly Property DeleteExceptionsText() As String
            Get
                ' With no exceptions recorded, the placeholder text from SmartyLang is returned
                ' instead of an empty string.
                If DeleteExceptions Is Nothing OrElse DeleteExceptions.Count <= 0 Then Return SmartyLang.NaMessage
                ' Each message is followed by a line break, so messages A and B give A, newline,
                ' B, newline.
                Return DeleteExceptions.Aggregate(String.Empty, Function(current, e) current + e.Exception.Message + Environment.NewLine)
            End Get
        End Property

        Public ReadOnly Property DeleteExceptions() As IEnumerable(Of PathDeleteException)
            Get
                Return exceptions.AsReadOnly
            End Get
        End Property

        Public Sub AddDeleteException(ByVal e As PathDeleteException)
            exceptions.Add(e)
        End Sub

        Public Property Shown() As Boolean
            Get
                Return resultIsShown
            End Get
            Set(ByVal value As Boolean)
                resultIsShown = value
            End Set
        End Property

        Public Property Ignore As Boolean = False

        Private resultId As String = ""

        Public Property Id() As String
            Get
                Return resultId
            End Get
            Private Set(ByVal value As String)
                resultId = value
            End Set
        End Property

        Public Sub New()
            ' The N format gives 32 hex digits without hyphens, and the private setter means only
            ' this constructor assigns the id.
            Id = Guid.NewGuid.ToString("N")
        End Sub

    End Class
End Namespace
