' Holds a name and a description, both fixed at construction and exposed read-only; both
' constructors first call MapFactoryTemplate.SetCollection.
Namespace AlteRix.Common
    Public Class MerchantFactory
        Private m_Name As String = String.Empty

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Private m_Description As String = String.Empty

        Public ReadOnly Property Description As String
            Get
                Return m_Description
            End Get
        End Property

        Public Sub New(name As String, description As String)
            AlteRix.Templates.MapFactoryTemplate.SetCollection()
            m_Name = name
            m_Description = description
        End Sub

        ''' <summary>
        ''' This overload sets the description to an empty string, so Description is never Nothing
        ''' for objects built through it.
        ''' </summary>
        Public Sub New(name As String)
            AlteRix.Templates.MapFactoryTemplate.SetCollection()
            m_Name = name
            m_Description = String.Empty
        End Sub
    End Class
End Namespace
