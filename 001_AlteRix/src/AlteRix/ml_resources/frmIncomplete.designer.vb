Namespace AlteRix.ml_resources
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class frmIncomplete
    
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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmIncomplete", GetType(frmIncomplete).Assembly)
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
    Public Shared ReadOnly Property _lblRep_3_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_Font() As System.Drawing.Font
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.Font", resourceCulture)
            Return CType(obj,System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.ImeMode.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.ImeMode", resourceCulture)
            Return CType(obj,System.Windows.Forms.ImeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.RightToLeft.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.RightToLeft", resourceCulture)
            Return CType(obj,System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblRep_3.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to See if you can uninstall any of these items that are still on your computer. If you don&apos;t want to do this, click the Cancel All button to exit the list. When you are done, click Continue to proceed.
    '''</summary>
    Public Shared ReadOnly Property _lblRep_3_Text() As String
        Get
            Return ResourceManager.GetString("_lblRep_3.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property buttonCancelAll_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancelAll.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Boolean.
    '''</summary>
    Public Shared ReadOnly Property buttonCancelAll_Enabled() As Boolean
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancelAll.Enabled", resourceCulture)
            Return CType(obj,Boolean)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property buttonCancelAll_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancelAll.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property buttonCancelAll_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancelAll.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property buttonCancelAll_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancelAll.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to &amp;Cancel All.
    '''</summary>
    Public Shared ReadOnly Property buttonCancelAll_Text() As String
        Get
            Return ResourceManager.GetString("buttonCancelAll.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property buttonContinue_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonContinue.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Boolean.
    '''</summary>
    Public Shared ReadOnly Property buttonContinue_Enabled() As Boolean
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonContinue.Enabled", resourceCulture)
            Return CType(obj,Boolean)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property buttonContinue_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonContinue.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property buttonContinue_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonContinue.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property buttonContinue_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonContinue.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to C&amp;ontinue.
    '''</summary>
    Public Shared ReadOnly Property buttonContinue_Text() As String
        Get
            Return ResourceManager.GetString("buttonContinue.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property cmdCloseNotCompleted_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdCloseNotCompleted.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property cmdCloseNotCompleted_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdCloseNotCompleted.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property cmdCloseNotCompleted_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdCloseNotCompleted.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property cmdCloseNotCompleted_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdCloseNotCompleted.TabIndex", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized string similar to Cancel All.
    '''</summary>
    Public Shared ReadOnly Property cmdCloseNotCompleted_Text() As String
        Get
            Return ResourceManager.GetString("cmdCloseNotCompleted.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property comboIncomplete_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Dim obj As Object = ResourceManager.GetObject("comboIncomplete.Anchor", resourceCulture)
            Return CType(obj,System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property comboIncomplete_Font() As System.Drawing.Font
        Get
            Dim obj As Object = ResourceManager.GetObject("comboIncomplete.Font", resourceCulture)
            Return CType(obj,System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property comboIncomplete_ItemHeight() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("comboIncomplete.ItemHeight", resourceCulture)
            Return CType(obj,Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property comboIncomplete_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("comboIncomplete.Location", resourceCulture)
            Return CType(obj,System.Drawing.Point)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property comboIncomplete_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("comboIncomplete.Size", resourceCulture)
            Return CType(obj,System.Drawing.Size)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Int32.
    '''</summary>
    Public Shared ReadOnly Property comboIncomplete_TabIndex() As Integer
        Get
            Dim obj As Object = ResourceManager.GetObject("comboIncomplete.TabIndex", resourceCulture)
            Return CType(obj,Integer)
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
    '''  Looks up a localized resource of type System.Boolean.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_AutoSize() As Boolean
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.AutoSize", resourceCulture)
            Return CType(obj,Boolean)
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
    '''  Looks up a localized resource of type System.Windows.Forms.RightToLeft.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.RightToLeft", resourceCulture)
            Return CType(obj,System.Windows.Forms.RightToLeft)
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
    '''  Looks up a localized string similar to What would you like to do?.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Text() As String
        Get
            Return ResourceManager.GetString("labelTitle.Text", resourceCulture)
        End Get
    End Property
End Class
End Namespace
