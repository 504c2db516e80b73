Namespace AlteRix.ml_resources
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class frmUnableToMonitor
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmUnableToMonitor", GetType(frmUnableToMonitor).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_Font() As System.Drawing.Font
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Font", resourceCulture)
            Return CType(obj,System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.Padding.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Margin", resourceCulture)
            Return CType(obj,System.Windows.Forms.Padding)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Cancel.
    '''</summary>
    Public Shared ReadOnly Property btnCancel_Text() As String
        Get
            Return ResourceManager.GetString("btnCancel.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property btnOK_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property btnOK_Font() As System.Drawing.Font
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Font", resourceCulture)
            Return CType(obj,System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property btnOK_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.Padding.
    '''</summary>
    Public Shared ReadOnly Property btnOK_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Margin", resourceCulture)
            Return CType(obj,System.Windows.Forms.Padding)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property btnOK_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property btnOK_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to OK.
    '''</summary>
    Public Shared ReadOnly Property btnOK_Text() As String
        Get
            Return ResourceManager.GetString("btnOK.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Font() As System.Drawing.Font
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Font", resourceCulture)
            Return CType(obj,System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.Padding.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Margin", resourceCulture)
            Return CType(obj,System.Windows.Forms.Padding)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Please ensure you are logged in as an administrator..
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Text() As String
        Get
            Return ResourceManager.GetString("labelTitle.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_Font() As System.Drawing.Font
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.Font", resourceCulture)
            Return CType(obj,System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.Padding.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.Margin", resourceCulture)
            Return CType(obj,System.Windows.Forms.Padding)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_MinimumSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.MinimumSize", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("lblApplicationTitle.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Could not start the uninstallation monitor.
    '''</summary>
    Public Shared ReadOnly Property lblApplicationTitle_Text() As String
        Get
            Return ResourceManager.GetString("lblApplicationTitle.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property picLogo_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.ImeMode.
    '''</summary>
    Public Shared ReadOnly Property picLogo_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.ImeMode", resourceCulture)
            Return CType(obj,System.Windows.Forms.ImeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property picLogo_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.Padding.
    '''</summary>
    Public Shared ReadOnly Property picLogo_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Margin", resourceCulture)
            Return CType(obj,System.Windows.Forms.Padding)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.Padding.
    '''</summary>
    Public Shared ReadOnly Property picLogo_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Padding", resourceCulture)
            Return CType(obj,System.Windows.Forms.Padding)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property picLogo_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.PictureBoxSizeMode.
    '''</summary>
    Public Shared ReadOnly Property picLogo_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.SizeMode", resourceCulture)
            Return CType(obj,System.Windows.Forms.PictureBoxSizeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property picLogo_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
End Class
End Namespace
