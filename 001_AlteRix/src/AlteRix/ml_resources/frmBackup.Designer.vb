Namespace AlteRix.ml_resources
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
Public Class frmBackup
	Shared resourceMan As Global.System.Resources.ResourceManager

	Shared resourceCulture As Global.System.Globalization.CultureInfo

	<Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
	Friend Sub New()
		MyBase.New()
	End Sub

	<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
		Get
			If Object.ReferenceEquals(resourceMan, Nothing) Then
				Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmBackup", GetType(frmBackup).Assembly)
				resourceMan = temp
			End If
			Return resourceMan
		End Get
	End Property

	<Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
	Public Shared Property Culture() As Global.System.Globalization.CultureInfo
		Get
			Return resourceCulture
		End Get
		Set(ByVal value As Global.System.Globalization.CultureInfo)
			resourceCulture = value
		End Set
	End Property

	Public Shared ReadOnly Property buttonClose_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("buttonClose.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property buttonClose_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("buttonClose.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property buttonClose_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("buttonClose.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property buttonClose_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("buttonClose.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property buttonClose_Text() As String
		Get
			Return ResourceManager.GetString("buttonClose.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property buttonClose_Visible() As Boolean
		Get
			Return CType(ResourceManager.GetObject("buttonClose.Visible", resourceCulture), Boolean)
		End Get
	End Property

	Public Shared ReadOnly Property CircularProgress1_Dock() As System.Windows.Forms.DockStyle
		Get
			Return CType(ResourceManager.GetObject("CircularProgress1.Dock", resourceCulture), System.Windows.Forms.DockStyle)
		End Get
	End Property

	Public Shared ReadOnly Property CircularProgress1_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("CircularProgress1.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property CircularProgress1_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("CircularProgress1.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property CircularProgress1_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("CircularProgress1.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property cmdCancel_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("cmdCancel.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property cmdCancel_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("cmdCancel.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property cmdCancel_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("cmdCancel.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property cmdCancel_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("cmdCancel.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property cmdCancel_Text() As String
		Get
			Return ResourceManager.GetString("cmdCancel.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property cmdCreate_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("cmdCreate.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property cmdCreate_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("cmdCreate.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property cmdCreate_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("cmdCreate.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property cmdCreate_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("cmdCreate.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property cmdCreate_Text() As String
		Get
			Return ResourceManager.GetString("cmdCreate.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property labelProcess_Dock() As System.Windows.Forms.DockStyle
		Get
			Return CType(ResourceManager.GetObject("labelProcess.Dock", resourceCulture), System.Windows.Forms.DockStyle)
		End Get
	End Property

	Public Shared ReadOnly Property labelProcess_Font() As System.Drawing.Font
		Get
			Return CType(ResourceManager.GetObject("labelProcess.Font", resourceCulture), System.Drawing.Font)
		End Get
	End Property

	Public Shared ReadOnly Property labelProcess_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("labelProcess.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property labelProcess_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("labelProcess.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property labelProcess_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("labelProcess.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property labelProcess_Text() As String
		Get
			Return ResourceManager.GetString("labelProcess.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property panelTop_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("panelTop.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property panelTop_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("panelTop.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property panelTop_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("panelTop.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property panelWait_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("panelWait.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property panelWait_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("panelWait.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property panelWait_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("panelWait.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property panelWait_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("panelWait.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property panelWait_Visible() As Boolean
		Get
			Return CType(ResourceManager.GetObject("panelWait.Visible", resourceCulture), Boolean)
		End Get
	End Property

	Public Shared ReadOnly Property switchBackupType_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("switchBackupType.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property switchBackupType_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("switchBackupType.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property switchBackupType_OffText() As String
		Get
			Return ResourceManager.GetString("switchBackupType.OffText", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property switchBackupType_OnText() As String
		Get
			Return ResourceManager.GetString("switchBackupType.OnText", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property switchBackupType_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("switchBackupType.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property switchBackupType_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("switchBackupType.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property textPath_ButtonCustom_Text() As String
		Get
			Return ResourceManager.GetString("textPath.ButtonCustom.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property textPath_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("textPath.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property textPath_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("textPath.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property textPath_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("textPath.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property textPath_Visible() As Boolean
		Get
			Return CType(ResourceManager.GetObject("textPath.Visible", resourceCulture), Boolean)
		End Get
	End Property

	Public Shared ReadOnly Property tmrLookForThread_TrayLocation() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("tmrLookForThread.TrayLocation", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property ToolTip1_TrayLocation() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("ToolTip1.TrayLocation", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("txtRName.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_Font() As System.Drawing.Font
		Get
			Return CType(ResourceManager.GetObject("txtRName.Font", resourceCulture), System.Drawing.Font)
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("txtRName.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_MaxLength() As Integer
		Get
			Return CType(ResourceManager.GetObject("txtRName.MaxLength", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_RightToLeft() As System.Windows.Forms.RightToLeft
		Get
			Return CType(ResourceManager.GetObject("txtRName.RightToLeft", resourceCulture), System.Windows.Forms.RightToLeft)
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("txtRName.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("txtRName.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property txtRName_Text() As String
		Get
			Return ResourceManager.GetString("txtRName.Text", resourceCulture)
		End Get
	End Property

End Class
End Namespace
