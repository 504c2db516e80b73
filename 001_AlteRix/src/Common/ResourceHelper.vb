Namespace Common
Module ResourceHelper
    ''' <summary>
    ''' Gets the specified image from resources
    ''' </summary>
    ''' <param name="resourceName">Resource name</param>
    ''' <returns>Image</returns>
    Public Function GetImage(resourceName As String) As Image
        ' An unknown name yields Nothing. A resource that is not an Image fails the cast.
        Return CType(My.Resources.ResourceManager.GetObject(resourceName), Image)
    End Function
End Module
End Namespace
