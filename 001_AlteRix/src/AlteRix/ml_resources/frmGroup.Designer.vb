Namespace AlteRix.ml_resources
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class frmGroup

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmGroup", GetType(frmGroup).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property btnCancel_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Return CType(ResourceManager.GetObject("btnCancel.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property btnCancel_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCancel.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property btnCancel_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("btnCancel.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property btnCancel_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("btnCancel.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property btnCancel_Text() As String
            Get
                Return ResourceManager.GetString("btnCancel.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property ButtonItem1_Category() As String
            Get
                Return ResourceManager.GetString("ButtonItem1.Category", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property ButtonItem1_Text() As String
            Get
                Return ResourceManager.GetString("ButtonItem1.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property ButtonItem4_Text() As String
            Get
                Return ResourceManager.GetString("ButtonItem4.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("comboGroupToDelete.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_Font() As System.Drawing.Font
            Get
                Return CType(ResourceManager.GetObject("comboGroupToDelete.Font", resourceCulture),System.Drawing.Font)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("comboGroupToDelete.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_RightToLeft() As System.Windows.Forms.RightToLeft
            Get
                Return CType(ResourceManager.GetObject("comboGroupToDelete.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("comboGroupToDelete.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("comboGroupToDelete.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property comboGroupToDelete_Visible() As Boolean
            Get
                Return CType(ResourceManager.GetObject("comboGroupToDelete.Visible", resourceCulture),Boolean)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property labelTitle_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("labelTitle.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property labelTitle_Font() As System.Drawing.Font
            Get
                Return CType(ResourceManager.GetObject("labelTitle.Font", resourceCulture),System.Drawing.Font)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property labelTitle_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("labelTitle.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property labelTitle_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("labelTitle.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property labelTitle_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("labelTitle.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property labelTitle_Text() As String
            Get
                Return ResourceManager.GetString("labelTitle.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property lineSeparator1_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("lineSeparator1.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property lineSeparator1_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("lineSeparator1.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property lineSeparator1_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("lineSeparator1.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property lineSeparator1_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("lineSeparator1.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property lineSeparator1_Text() As String
            Get
                Return ResourceManager.GetString("lineSeparator1.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property OKButton_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Return CType(ResourceManager.GetObject("OKButton.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property OKButton_Enabled() As Boolean
            Get
                Return CType(ResourceManager.GetObject("OKButton.Enabled", resourceCulture),Boolean)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property OKButton_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("OKButton.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property OKButton_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("OKButton.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property OKButton_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("OKButton.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property OKButton_Text() As String
            Get
                Return ResourceManager.GetString("OKButton.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelButtonContainer_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("panelButtonContainer.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelButtonContainer_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("panelButtonContainer.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelButtonContainer_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("panelButtonContainer.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelButtonContainer_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("panelButtonContainer.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelFloat_Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Return CType(ResourceManager.GetObject("panelFloat.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelFloat_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("panelFloat.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelFloat_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("panelFloat.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelFloat_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("panelFloat.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_AutoScroll() As Boolean
            Get
                Return CType(ResourceManager.GetObject("panelGroupIcons.AutoScroll", resourceCulture),Boolean)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("panelGroupIcons.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("panelGroupIcons.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_Margin() As System.Windows.Forms.Padding
            Get
                Dim obj As Object = ResourceManager.GetObject("panelGroupIcons.Margin", resourceCulture)
                Return CType(obj,System.Windows.Forms.Padding)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("panelGroupIcons.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("panelGroupIcons.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_Text() As String
            Get
                Return ResourceManager.GetString("panelGroupIcons.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property panelGroupIcons_Visible() As Boolean
            Get
                Return CType(ResourceManager.GetObject("panelGroupIcons.Visible", resourceCulture),Boolean)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property separatorLine2_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("separatorLine2.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property separatorLine2_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("separatorLine2.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property separatorLine2_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("separatorLine2.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property separatorLine2_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("separatorLine2.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized string.
        ''' </summary>
        Public Shared ReadOnly Property separatorLine2_Text() As String
            Get
                Return ResourceManager.GetString("separatorLine2.Text", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("textDescription.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_Font() As System.Drawing.Font
            Get
                Return CType(ResourceManager.GetObject("textDescription.Font", resourceCulture),System.Drawing.Font)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("textDescription.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_MaxLength() As Integer
            Get
                Return CType(ResourceManager.GetObject("textDescription.MaxLength", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_RightToLeft() As System.Windows.Forms.RightToLeft
            Get
                Return CType(ResourceManager.GetObject("textDescription.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("textDescription.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property textDescription_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("textDescription.TabIndex", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property ToolTip1_TrayLocation() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("ToolTip1.TrayLocation", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_Dock() As System.Windows.Forms.DockStyle
            Get
                Return CType(ResourceManager.GetObject("txtAdd.Dock", resourceCulture),System.Windows.Forms.DockStyle)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_Font() As System.Drawing.Font
            Get
                Return CType(ResourceManager.GetObject("txtAdd.Font", resourceCulture),System.Drawing.Font)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_Location() As System.Drawing.Point
            Get
                Dim obj As Object = ResourceManager.GetObject("txtAdd.Location", resourceCulture)
                Return CType(obj,System.Drawing.Point)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_MaxLength() As Integer
            Get
                Return CType(ResourceManager.GetObject("txtAdd.MaxLength", resourceCulture),Integer)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_RightToLeft() As System.Windows.Forms.RightToLeft
            Get
                Return CType(ResourceManager.GetObject("txtAdd.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_Size() As System.Drawing.Size
            Get
                Dim obj As Object = ResourceManager.GetObject("txtAdd.Size", resourceCulture)
                Return CType(obj,System.Drawing.Size)
            End Get
        End Property

        ''' <summary>
        '''  Looks up a localized property value.
        ''' </summary>
        Public Shared ReadOnly Property txtAdd_TabIndex() As Integer
            Get
                Return CType(ResourceManager.GetObject("txtAdd.TabIndex", resourceCulture),Integer)
            End Get
        End Property
    End Class
End Namespace
