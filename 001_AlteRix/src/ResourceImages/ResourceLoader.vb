' Returns the project resource object of the given name, cast to Image.
Namespace ResourceImages
Module ResourceLoader
	Public Function GetFromResource(resourceName As String) As Image
		Return My.Resources.ResourceManager.GetObject(resourceName)
	End Function
End Module
End Namespace
