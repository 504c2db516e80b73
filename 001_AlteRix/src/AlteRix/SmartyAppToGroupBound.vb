' Serializable pair of an app key and a group id, both fixed in the constructor and read-only
' afterwards.
Namespace AlteRix
<Serializable()>
Public Class SmartyAppToGroupBound
    Private ReadOnly key As String = String.Empty
    Private ReadOnly name As String = String.Empty

    Public ReadOnly Property AppKey As String
        Get
            Return key
        End Get
    End Property

    ''' <summary>
    ''' Returns the field called name.
    ''' </summary>
    Public ReadOnly Property GroupId As String
        Get
            Return name
        End Get
    End Property

    Public Sub New(appKey As String, groupId As String)
        key = appKey
        name = groupId
    End Sub
End Class
End Namespace
