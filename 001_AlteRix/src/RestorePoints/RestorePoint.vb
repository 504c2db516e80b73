' Holds two SmartyApp lists given at construction and exposes them through read-only properties,
' with no checks on either.
Imports AlteRix

Namespace RestorePoints
Public Class RestorePoint
	
	Public Sub New(a As List(Of SmartyApp), b As List(Of SmartyApp))
		' Only the list references are stored, so changes the caller makes to either list later
		' show through both properties.
		_firstApps = a
		_secondApps = b
	End Sub
	
	Private _firstApps As List(Of SmartyApp)
	Public ReadOnly Property FirstApps() As List(Of SmartyApp)
		Get
			Return _firstApps
		End Get
	End Property
	
	Private _secondApps As List(Of SmartyApp)
	Public ReadOnly Property SecondApps() As List(Of SmartyApp)
		Get
			Return _secondApps
		End Get
	End Property
End Class
End Namespace
