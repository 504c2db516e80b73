' Describes an app group: its id, names, image index, display and ordering settings, images and
' two sort keys. The public constructor fills in the id, copies the settings and seeds both sort
' keys from the name. Binary serialization skips the NonSerialized backing fields, so the images
' and both sort keys are not stored that way. XmlSerializer works from public properties, so it
' writes SortValueAsc but skips SortValueDesc and both images.
Imports System.Xml.Serialization

Namespace AlteRix
<Serializable>
Public Class SmartyGroup
    Public Property Id As String

    Public Property Name As String

    Public Property Title As String

    Public Property ImageIndex As Integer

    Public Property IsColapsed As Boolean

    Public Property IsDefault As Boolean

    Public Property ShowAsTab As Boolean = True

    Public Property IsAllowedForUse As Boolean = True

    ''' <summary>
    ''' The groupIndex parameter of the constructor uses the same 99999 default.
    ''' </summary>
    Public Property GroupIndex As Integer = 99999

    <NonSerialized>
    <XmlIgnore>
    Private groupImage32 As Image

    <NonSerialized>
    <XmlIgnore>
    Private groupImage16 As Image

    Public Property IsAlwaysVisble As Boolean

    <NonSerialized>
    <XmlIgnore>
    Private sortAscValue As String = String.Empty

    Public Property SortValueAsc As String
        Get
            Return sortAscValue
        End Get
        Set(value As String)
            sortAscValue = value
        End Set
    End Property

    <NonSerialized>
    <XmlIgnore>
    Private sortDescValue As String = String.Empty

    <XmlIgnore>
    Public Property SortValueDesc As String
        Get
            Return sortDescValue
        End Get
        Set(value As String)
            sortDescValue = value
        End Set
    End Property

    <XmlIgnore>
    Public Property Image32 As Image
        Get
            Return groupImage32
        End Get
        Set(value As Image)
            groupImage32 = value
        End Set
    End Property

    <XmlIgnore>
    Public Property Image16 As Image
        Get
            Return groupImage16
        End Get
        Set(value As Image)
            groupImage16 = value
        End Set
    End Property

    Private Sub New()

    End Sub

    Public Sub New(name As String, title As String, Optional imageIndex As Integer = 0, Optional isDefault As Boolean = False, Optional groupId As String = "", Optional showAsTab As Boolean = True, Optional isAllowedForUse As Boolean = True, Optional groupIndex As Integer = 99999)
        ' An empty or Nothing groupId gets a fresh GUID written as 32 hex digits without hyphens,
        ' so groups created without an id get distinct ids.
        Me.Id = If(Not String.IsNullOrEmpty(groupId), groupId, Guid.NewGuid().ToString("N"))
        Me.Name = name
        Me.Title = title
        Me.ImageIndex = imageIndex
        Me.IsDefault = isDefault
        Me.ShowAsTab = showAsTab
        Me.IsAllowedForUse = isAllowedForUse
        Me.GroupIndex = groupIndex
        ' Both sort keys start as the name until a setter replaces them.
        Me.SortValueAsc = name
        Me.SortValueDesc = name
    End Sub

    Public Overrides Function ToString() As String
        ' Any display of the object as text shows its Name.
        Return Name
    End Function
End Class
End Namespace
