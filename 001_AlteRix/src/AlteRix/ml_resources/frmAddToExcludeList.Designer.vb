Namespace AlteRix.ml_resources
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
Public Class frmAddToExcludeList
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
				Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmAddToExcludeList", GetType(frmAddToExcludeList).Assembly)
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

	Public Shared ReadOnly Property _lblEdit_1_AutoSize() As Boolean
		Get
			Return CType(ResourceManager.GetObject("_lblEdit_1.AutoSize", resourceCulture), Boolean)
		End Get
	End Property

	Public Shared ReadOnly Property _lblEdit_1_Font() As System.Drawing.Font
		Get
			Return CType(ResourceManager.GetObject("_lblEdit_1.Font", resourceCulture), System.Drawing.Font)
		End Get
	End Property

	Public Shared ReadOnly Property _lblEdit_1_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("_lblEdit_1.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property _lblEdit_1_RightToLeft() As System.Windows.Forms.RightToLeft
		Get
			Return CType(ResourceManager.GetObject("_lblEdit_1.RightToLeft", resourceCulture), System.Windows.Forms.RightToLeft)
		End Get
	End Property

	Public Shared ReadOnly Property _lblEdit_1_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("_lblEdit_1.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property _lblEdit_1_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("_lblEdit_1.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property _lblEdit_1_Text() As String
		Get
			Return ResourceManager.GetString("_lblEdit_1.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property buttonAdd_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("buttonAdd.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property buttonAdd_Font() As System.Drawing.Font
		Get
			Return CType(ResourceManager.GetObject("buttonAdd.Font", resourceCulture), System.Drawing.Font)
		End Get
	End Property

	Public Shared ReadOnly Property buttonAdd_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("buttonAdd.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property buttonAdd_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("buttonAdd.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property buttonAdd_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("buttonAdd.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property buttonAdd_Text() As String
		Get
			Return ResourceManager.GetString("buttonAdd.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property buttonCancel_Anchor() As System.Windows.Forms.AnchorStyles
		Get
			Return CType(ResourceManager.GetObject("buttonCancel.Anchor", resourceCulture), System.Windows.Forms.AnchorStyles)
		End Get
	End Property

	Public Shared ReadOnly Property buttonCancel_Font() As System.Drawing.Font
		Get
			Return CType(ResourceManager.GetObject("buttonCancel.Font", resourceCulture), System.Drawing.Font)
		End Get
	End Property

	Public Shared ReadOnly Property buttonCancel_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("buttonCancel.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property buttonCancel_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("buttonCancel.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property buttonCancel_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("buttonCancel.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property buttonCancel_Text() As String
		Get
			Return ResourceManager.GetString("buttonCancel.Text", resourceCulture)
		End Get
	End Property

	Public Shared ReadOnly Property Image1_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("Image1.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property Image1_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("Image1.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property Image1_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
		Get
			Return CType(ResourceManager.GetObject("Image1.SizeMode", resourceCulture), System.Windows.Forms.PictureBoxSizeMode)
		End Get
	End Property

	Public Shared ReadOnly Property Image1_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("Image1.TabIndex", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property txtName_Font() As System.Drawing.Font
		Get
			Return CType(ResourceManager.GetObject("txtName.Font", resourceCulture), System.Drawing.Font)
		End Get
	End Property

	Public Shared ReadOnly Property txtName_Location() As System.Drawing.Point
		Get
			Dim obj As Object = ResourceManager.GetObject("txtName.Location", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Point)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property txtName_MaxLength() As Integer
		Get
			Return CType(ResourceManager.GetObject("txtName.MaxLength", resourceCulture), Integer)
		End Get
	End Property

	Public Shared ReadOnly Property txtName_Multiline() As Boolean
		Get
			Return CType(ResourceManager.GetObject("txtName.Multiline", resourceCulture), Boolean)
		End Get
	End Property

	Public Shared ReadOnly Property txtName_RightToLeft() As System.Windows.Forms.RightToLeft
		Get
			Return CType(ResourceManager.GetObject("txtName.RightToLeft", resourceCulture), System.Windows.Forms.RightToLeft)
		End Get
	End Property

	Public Shared ReadOnly Property txtName_Size() As System.Drawing.Size
		Get
			Dim obj As Object = ResourceManager.GetObject("txtName.Size", resourceCulture)
			If (obj Is Nothing) Then
				Return Nothing
			Else
				Return CType(obj,System.Drawing.Size)
			End If
		End Get
	End Property

	Public Shared ReadOnly Property txtName_TabIndex() As Integer
		Get
			Return CType(ResourceManager.GetObject("txtName.TabIndex", resourceCulture), Integer)
		End Get
	End Property

End Class
End Namespace
