Option Strict Off

Namespace AlteRix.ml_resources
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class FormBrowser
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.FormBrowser", GetType(FormBrowser).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("_lblEdit_1.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("_lblEdit_1.AutoSize", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("_lblEdit_1.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblEdit_1.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("_lblEdit_1.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("_lblEdit_1.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("_lblEdit_1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property _lblEdit_1_Text() As String
        Get
            Return ResourceManager.GetString("_lblEdit_1.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnCancel_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("btnCancel.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnCancel_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("btnCancel.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnCancel_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnCancel_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnCancel.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnCancel_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("btnCancel.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnCancel_Text() As String
        Get
            Return ResourceManager.GetString("btnCancel.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnOK_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("btnOK.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnOK_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("btnOK.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnOK_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnOK_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("btnOK.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property btnOK_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("btnOK.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property btnOK_Text() As String
        Get
            Return ResourceManager.GetString("btnOK.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property CrumbBar_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("CrumbBar.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property CrumbBar_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("CrumbBar.AutoSize", resourceCulture),Boolean)
        End Get
    End Property
    
    Public Shared ReadOnly Property CrumbBar_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("CrumbBar.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property CrumbBar_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("CrumbBar.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property CrumbBar_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("CrumbBar.TabIndex", resourceCulture),Integer)
        End Get
    End Property
End Class
End Namespace
