' Describes a registry location as a RegistryClasses value, a key path and a sequence of value
' names, set by the constructor and replaceable later through read/write properties with no
' validation.
Imports AlteRix

Namespace RestoreRegistries
Public Class RestoreRegistry
	
	Public Sub New(a As RegistryClasses, b As String, c As IEnumerable(Of String))
		RegistryClass = a
		KeyPath = b
		' The sequence is stored as given, so a lazy query passed here runs again each time
		' ValueNames is enumerated.
		ValueNames = c
	End Sub
	
	Private _registryClass As RegistryClasses
	Public Property RegistryClass() As RegistryClasses
		Get
			Return _registryClass
		End Get
		Set(a As RegistryClasses)
			_registryClass = a
		End Set
	End Property
	
	Private _keyPath As String
	Public Property KeyPath() As String
		Get
			Return _keyPath
		End Get
		Set(a As String)
			_keyPath = a
		End Set
	End Property
	
	Private _valueNames As IEnumerable(Of String)
	Public Property ValueNames() As IEnumerable(Of String)
		Get
			Return _valueNames
		End Get
		Set(a As IEnumerable(Of String))
			_valueNames = a
		End Set
	End Property
	
End Class
End Namespace
