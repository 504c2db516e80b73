Namespace AlteRix.ml_resources
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0")> _
Public Class frmExcludeList
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
        MyBase.New
    End Sub
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                resourceMan = New Global.System.Resources.ResourceManager("AlteRix.frmExcludeList", GetType(frmExcludeList).Assembly)
            End If
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Public Shared ReadOnly Property btnAddReg_Anchor() As Global.System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("btnAddReg.Anchor", resourceCulture),Global.System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnAddReg_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnAddReg.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnAddReg_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnAddReg.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnAddReg_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("btnAddReg.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnAddReg_Text() As String
        Get
            Return ResourceManager.GetString("btnAddReg.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnClose_Anchor() As Global.System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("btnClose.Anchor", resourceCulture),Global.System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnClose_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnClose.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnClose_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnClose.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnClose_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("btnClose.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnClose_Text() As String
        Get
            Return ResourceManager.GetString("btnClose.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnRegRemove_Anchor() As Global.System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("btnRegRemove.Anchor", resourceCulture),Global.System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnRegRemove_Enabled() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnRegRemove.Enabled", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnRegRemove_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnRegRemove.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnRegRemove_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnRegRemove.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnRegRemove_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("btnRegRemove.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnRegRemove_Text() As String
        Get
            Return ResourceManager.GetString("btnRegRemove.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonSetRegistryDefaults_Anchor() As Global.System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("buttonSetRegistryDefaults.Anchor", resourceCulture),Global.System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonSetRegistryDefaults_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonSetRegistryDefaults.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonSetRegistryDefaults_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonSetRegistryDefaults.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonSetRegistryDefaults_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("buttonSetRegistryDefaults.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonSetRegistryDefaults_Text() As String
        Get
            Return ResourceManager.GetString("buttonSetRegistryDefaults.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property imageList_ImageStream() As Global.System.Windows.Forms.ImageListStreamer
        Get
            Return CType(ResourceManager.GetObject("imageList.ImageStream", resourceCulture),Global.System.Windows.Forms.ImageListStreamer)
        End Get
    End Property
    
    Public Shared ReadOnly Property imageList_TrayLocation() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imageList.TrayLocation", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_Anchor() As Global.System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("lblTitle.Anchor", resourceCulture),Global.System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_Font() As Global.System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("lblTitle.Font", resourceCulture),Global.System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("lblTitle.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_RightToLeft() As Global.System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("lblTitle.RightToLeft", resourceCulture),Global.System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblTitle.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("lblTitle.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblTitle_Text() As String
        Get
            Return ResourceManager.GetString("lblTitle.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property listFileExclusions_Dock() As Global.System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("listFileExclusions.Dock", resourceCulture),Global.System.Windows.Forms.DockStyle)
        End Get
    End Property
    
    Public Shared ReadOnly Property listFileExclusions_Font() As Global.System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("listFileExclusions.Font", resourceCulture),Global.System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property listFileExclusions_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("listFileExclusions.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property listFileExclusions_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("listFileExclusions.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property listFileExclusions_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("listFileExclusions.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property listRegExclusions_Dock() As Global.System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("listRegExclusions.Dock", resourceCulture),Global.System.Windows.Forms.DockStyle)
        End Get
    End Property
    
    Public Shared ReadOnly Property listRegExclusions_Font() As Global.System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("listRegExclusions.Font", resourceCulture),Global.System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property listRegExclusions_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("listRegExclusions.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property listRegExclusions_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("listRegExclusions.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property listRegExclusions_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("listRegExclusions.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_Anchor() As Global.System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("SuperTabControl1.Anchor", resourceCulture),Global.System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_Font() As Global.System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("SuperTabControl1.Font", resourceCulture),Global.System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("SuperTabControl1.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_SelectedTabFont() As Global.System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("SuperTabControl1.SelectedTabFont", resourceCulture),Global.System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("SuperTabControl1.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_TabFont() As Global.System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("SuperTabControl1.TabFont", resourceCulture),Global.System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("SuperTabControl1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControl1_Text() As String
        Get
            Return ResourceManager.GetString("SuperTabControl1.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel1_Dock() As Global.System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("SuperTabControlPanel1.Dock", resourceCulture),Global.System.Windows.Forms.DockStyle)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel1_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("SuperTabControlPanel1.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel1_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("SuperTabControlPanel1.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("SuperTabControlPanel1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel2_Dock() As Global.System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("SuperTabControlPanel2.Dock", resourceCulture),Global.System.Windows.Forms.DockStyle)
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel2_Location() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("SuperTabControlPanel2.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel2_Size() As Global.System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("SuperTabControlPanel2.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Size)
            Else
                Return CType(obj,Global.System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property SuperTabControlPanel2_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("SuperTabControlPanel2.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property tabFileExcl_Text() As String
        Get
            Return ResourceManager.GetString("tabFileExcl.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property tabRegExcl_Text() As String
        Get
            Return ResourceManager.GetString("tabRegExcl.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property tmrCheckButtons_TrayLocation() As Global.System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("tmrCheckButtons.TrayLocation", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,Global.System.Drawing.Point)
            Else
                Return CType(obj,Global.System.Drawing.Point)
            End If
        End Get
    End Property
End Class
End Namespace
