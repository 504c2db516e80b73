' Defines the abstract, serializable base for one program launch entry: display data (name,
' target, publisher, description), a per-instance key, an enabled flag and two icon sizes.
' Subclasses supply the real switching through Enable, Disable, Delete and GetLocation. The
' IsEnabled setter stores the flag, calls Enable or Disable, then raises StateChanged so listeners
' can react. Icons are not serialized and are rebuilt from the target file after deserialization,
' with the generic "apps" image used when the file cannot be found or read.
Imports System.Drawing
Imports System.IO
Imports System.Runtime.Serialization
Imports Microsoft.VisualBasic.FileIO
Imports AlteRix.Library
Imports AlteRix.UI

Namespace AlteRix.StartupManager
	<Serializable>
	Public MustInherit Class StartupItem

		#Region "Variables and Props"

		''' <summary>
		''' Raised when the item state has changed.
		''' </summary>
		<NonSerialized>
		Public Event StateChanged As StartupItemStateChanged

		''' <summary>
		''' Unique key for this item. We should use this key as an identifier because some items doesn't have a key (e.g. registry entries).
		''' </summary>
		Private ReadOnly _itemKey As String
		Public ReadOnly Property Key As String
			Get
				Return _itemKey
			End Get
		End Property

		''' <summary>
		''' Visible across the assembly; outside it, the value is readable only through
		''' IsStartupTask.
		''' </summary>
		Friend _isStartupTask As Boolean

		Private _Name As String
		Private _Target As String
		Private _Publisher As String
		Private _Description As String

		''' <summary>
		''' Starts as True. Because the field is Friend, assembly code can set it directly, which
		''' skips Enable/Disable and raises no StateChanged.
		''' </summary>
		Friend _enabled As Boolean = True

		''' <summary>
		''' Not serialized; OnDeserialized calls GetIcons to rebuild both icons.
		''' </summary>
		<NonSerialized>
		Private _startupItemIcon32 As Image

		<NonSerialized>
		Private _startupItemIcon16 As Image

		#End Region

		#Region "Constructor"

		''' <summary>
		''' Description is not set here, so it stays Nothing until GetTargetDetails or a subclass
		''' assigns it.
		''' </summary>
		Public Sub New()
			Me.Name = String.Empty
			Me.Target = String.Empty
			Me.Publisher = String.Empty

			' Format "N" gives 32 hex digits without hyphens. Each construction gets a new key,
			' and StartupService uses it to find the item again when it is deleted.
			_itemKey = Guid.NewGuid().ToString("N")
		End Sub

		#End Region

		#Region "Methods"

		''' <summary>
		''' Raises the startup item state changed event.
		''' </summary>
		Protected Sub OnStateChanged(ByVal state As StartupItemState)
			' Handlers run synchronously on the caller's thread. With no subscriber, RaiseEvent
			' does nothing.
			RaiseEvent StateChanged(Me, New StartupItemStateChangedEventArgs(state))
		End Sub

		''' <summary>
		''' Get icons after deserialization
		''' </summary>
		<OnDeserialized()>
		Private Sub OnDeserialized(ByVal context As StreamingContext)
			' Runs after all fields, including Target, have been restored, so the icon lookup has
			' a path to work from.
			GetIcons()
		End Sub

		Public Sub GetIcons()
			Dim realTarg As Short = 0
			Dim path As String = SmartyFiles.GetFilePathFromComplexPath(Target, realTarg)

			' A target that resolves to no existing file still gets the default images, so both
			' icons are never left Nothing after this call.
			If String.IsNullOrEmpty(path) OrElse Not SmartyFiles.PathExists(path) Then
				SetDefaultIcons()
				Return
			End If

			Dim sip = SmartyFiles.ExtractIcons(path, 0)

			If sip IsNot Nothing Then
				_startupItemIcon16 = sip.SmallIcon.ToBitmap()
				_startupItemIcon32 = sip.BigIcon.ToBitmap()
			Else
				SetDefaultIcons()
			End If
		End Sub

		''' <summary>
		''' Get the description and publisher of this startup item's target.
		''' </summary>
		Public Sub GetTargetDetails()
			Dim realTarg As Short = 0
			Dim path As String = SmartyFiles.GetFilePathFromComplexPath(Target, realTarg)

			' The file's version info is read only if the file exists. Otherwise Description and
			' Publisher keep their current values and go straight to the fallbacks below.
			If SmartyFiles.PathExists(path) Then
				Dim fvi = FileVersionInfo.GetVersionInfo(path)
				Description = fvi.ProductName
				Publisher = fvi.CompanyName
			End If

			' An empty product name falls back to the item's Name, and an empty company name falls
			' back to the My.Resources.n_a text.
			If [String].IsNullOrEmpty(Description) Then
				Description = Name
			End If
			If [String].IsNullOrEmpty(Publisher) Then
				Publisher = My.Resources.n_a
			End If
		End Sub

		Private Sub SetDefaultIcons()
			_startupItemIcon32 = DisplayHelpers.DpiScaler.GetImage("apps", UiImageSize.Regular_32)
			_startupItemIcon16 = DisplayHelpers.DpiScaler.GetImage("apps", UiImageSize.Tiny_16)
		End Sub

		#End Region

		#Region "Properties"

		Public Property IsEnabled As Boolean
			Get
				Return _enabled
			End Get
			Set(ByVal value As Boolean)
				' The flag is stored before Enable/Disable runs, so IsEnabled already reports the
				' new value inside them. If either throws, the flag stays changed and no
				' StateChanged is raised.
				_enabled = value
				If value Then
					Enable()
				Else
					Disable()
				End If

				OnStateChanged(If(value, StartupItemState.Enabled, StartupItemState.Disabled))
			End Set
		End Property

		Public Property Name As String
			Get
				Return _Name
			End Get
			Set(ByVal value As String)
				_Name = value
			End Set
		End Property

		Public Property Target As String
			Get
				Return _Target
			End Get
			Set(ByVal value As String)
				_Target = value
			End Set
		End Property

		Public Property Publisher As String
			Get
				Return _Publisher
			End Get
			Set(ByVal value As String)
				_Publisher = value
			End Set
		End Property

		Public Property Description As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		Public ReadOnly Property Location As String
			Get
				Return GetLocation()
			End Get
		End Property

		Public Property Icon32 As Image
			Get
				Return _startupItemIcon32
			End Get
			Set(ByVal value As Image)
				_startupItemIcon32 = value
			End Set
		End Property

		Public Property Icon16 As Image
			Get
				Return _startupItemIcon16
			End Get
			Set(ByVal value As Image)
				_startupItemIcon16 = value
			End Set
		End Property

		Public ReadOnly Property IsStartupTask As Boolean
			Get
				Return _isStartupTask
			End Get
		End Property

		#End Region

		#Region "MustOverrides"

		''' <summary>
		''' IsEnabled calls Enable/Disable and Location calls GetLocation; Delete is never called
		''' from this class.
		''' </summary>
		Public MustOverride Sub Enable()
		Public MustOverride Sub Delete()
		Public MustOverride Sub Disable()
		Public MustOverride Function GetLocation() As String

		#End Region

		#Region "Public"

		Public Sub Run()
			' The whole Target string is handed to Shell, so a command line with arguments runs as
			' written. An empty target does nothing, and Shell throws if the program cannot be
			' found.
			If Not String.IsNullOrEmpty(Target) Then
				Shell(Target, AppWinStyle.NormalFocus)
			End If
		End Sub

		#End Region
	End Class
End Namespace
