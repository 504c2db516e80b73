Namespace AlteRix.ml_resources
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
Public Class NewStartupItemForm
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.NewStartupItemForm", GetType(NewStartupItemForm).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Public Shared ReadOnly Property _lblT_0_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("_lblT_0.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("_lblT_0.AutoSize", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("_lblT_0.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_0.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("_lblT_0.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_0.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("_lblT_0.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_0_Text() As String
        Get
            Return ResourceManager.GetString("_lblT_0.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("_lblT_1.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("_lblT_1.AutoSize", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_1.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("_lblT_1.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_1.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("_lblT_1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_1_Text() As String
        Get
            Return ResourceManager.GetString("_lblT_1.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("_lblT_2.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("_lblT_2.AutoSize", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_2.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("_lblT_2.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_2.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("_lblT_2.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_2_Text() As String
        Get
            Return ResourceManager.GetString("_lblT_2.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("_lblT_3.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("_lblT_3.AutoSize", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_3.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("_lblT_3.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblT_3.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("_lblT_3.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblT_3_Text() As String
        Get
            Return ResourceManager.GetString("_lblT_3.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("buttonCancel.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancel.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancel.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("buttonCancel.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Text() As String
        Get
            Return ResourceManager.GetString("buttonCancel.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOK_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("buttonOK.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOK_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonOK.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOK_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonOK.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOK_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("buttonOK.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOK_Text() As String
        Get
            Return ResourceManager.GetString("buttonOK.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property cmbStart_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("cmbStart.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property cmbStart_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("cmbStart.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property cmbStart_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("cmbStart.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property cmbStart_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("cmbStart.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property cmbStart_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("cmbStart.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property ToolTip1_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ToolTip1.TrayLocation", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtItemName_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("txtItemName.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtItemName_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("txtItemName.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtItemName_MaxLength() As Integer
        Get
            Return CType(ResourceManager.GetObject("txtItemName.MaxLength", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtItemName_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("txtItemName.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtItemName_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("txtItemName.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtItemName_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("txtItemName.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("txtPathToExe.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_ButtonCustom_Text() As String
        Get
            Return ResourceManager.GetString("txtPathToExe.ButtonCustom.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("txtPathToExe.Location", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Point)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_MaxLength() As Integer
        Get
            Return CType(ResourceManager.GetObject("txtPathToExe.MaxLength", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("txtPathToExe.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("txtPathToExe.Size", resourceCulture)
            If (obj Is Nothing) Then Return CType(Nothing,System.Drawing.Size)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    Public Shared ReadOnly Property txtPathToExe_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("txtPathToExe.TabIndex", resourceCulture),Integer)
        End Get
    End Property
End Class
End Namespace
