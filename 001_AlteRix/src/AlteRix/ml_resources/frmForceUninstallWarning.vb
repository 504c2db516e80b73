' Exposes the layout and text settings of a warning dialog's controls as shared, typed properties
' read from embedded resources. Each control property looks up a key of the form
' "control.Property" through one lazily created ResourceManager. It passes the shared culture
' field on each lookup, so a culture assigned through Culture affects every later read. Point,
' Size and Padding properties return a zeroed default structure when their key is absent, while
' the other properties cast the looked-up object directly. No call order is required, because the
' first property read creates the manager.
Imports System.Globalization
Imports System.Resources

Namespace AlteRix.ml_resources
'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Class frmForceUninstallWarning
    
    ''' <summary>
    ''' Shared cache for the manager, left Nothing until the ResourceManager getter first runs and
    ''' then reused by every property for the life of the application domain.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    ''' <summary>
    ''' Stays Nothing unless Culture is assigned. A Nothing culture makes each GetObject or
    ''' GetString call use the calling thread's CurrentUICulture at the moment of the lookup.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    ''' <summary>
    ''' The class holds only shared members, so no instance is needed, and this attribute silences
    ''' the analysis warning about a constructor that nothing calls.
    ''' </summary>
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The manager is built on the first read only, so loading the resources costs nothing
            ' until a property is actually used.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the manifest name of the embedded resources,
                ' "AlteRix.frmForceUninstallWarning", not this class's namespace. If no
                ' neutral resources exist under that name, every lookup throws
                ' MissingManifestResourceException.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmForceUninstallWarning", GetType(frmForceUninstallWarning).Assembly)
                ' The manager is fully constructed in a local before it is stored, so the shared
                ' field never refers to a partly built object.
                resourceMan = temp
            End If
            ' Every property below reaches the resources through this getter rather than the
            ' field, which guarantees the manager exists before any lookup.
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
            ' Returns Nothing until a culture is assigned, which means lookups follow the thread's
            ' UI culture rather than a fixed one.
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            ' The field is shared, so the new culture applies to every property of this class, for
            ' all callers and threads. Values already read are not changed. For example, setting
            ' fr-FR makes later lookups search fr-FR, then fr, then the neutral resources.
            resourceCulture = value
        End Set
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            ' The anchor flags are stored as a serialized AnchorStyles object, so the boxed value
            ' is cast back to the enum.
            Return CType(ResourceManager.GetObject("buttonCancel.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Font() As System.Drawing.Font
        Get
            ' Fonts are stored as serialized objects under the key, so the boxed object is cast to
            ' Font.
            Return CType(ResourceManager.GetObject("buttonCancel.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Location() As System.Drawing.Point
        Get
            ' GetObject returns Nothing when no culture in the fallback chain has this key, so the
            ' result is checked before the cast.
            Dim obj As Object = ResourceManager.GetObject("buttonCancel.Location", resourceCulture)
            If (obj Is Nothing) Then
                ' A missing key yields Point(0, 0), the top-left corner of the parent, instead of
                ' failing the conversion.
                Return New Point()
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancel.Margin", resourceCulture)
            If (obj Is Nothing) Then
                ' A missing margin becomes a Padding of zero on all four sides.
                Return New System.Windows.Forms.Padding()
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonCancel.Size", resourceCulture)
            If (obj Is Nothing) Then
                ' A missing size yields a 0 by 0 Size, so a control given this value would have no
                ' visible area.
                Return New Size()
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_TabIndex() As Integer
        Get
            ' The tab order is stored as a boxed Integer and converted back with CType.
            Return CType(ResourceManager.GetObject("buttonCancel.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonCancel_Text() As String
        Get
            ' GetString returns Nothing if the key is missing from every culture in the fallback
            ' chain. It throws InvalidOperationException if the stored value is not a string.
            Return ResourceManager.GetString("buttonCancel.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            ' Reads the same kind of key as the cancel button's anchor. Only the control prefix
            ' differs, so the two buttons can anchor differently per culture.
            Return CType(ResourceManager.GetObject("buttonOk.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("buttonOk.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonOk.Location", resourceCulture)
            If (obj Is Nothing) Then
                ' The same zero-point fallback applies here, so a missing location places the OK
                ' button at (0, 0).
                Return New Point()
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonOk.Margin", resourceCulture)
            If (obj Is Nothing) Then
                Return New System.Windows.Forms.Padding()
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonOk.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return New Size()
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_TabIndex() As Integer
        Get
            ' Tab order determines which button gets focus first when the user presses Tab. Both
            ' button indexes come only from the resources.
            Return CType(ResourceManager.GetObject("buttonOk.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property buttonOk_Text() As String
        Get
            ' The OK caption is localized in the same way as the cancel caption, through the
            ' shared culture.
            Return ResourceManager.GetString("buttonOk.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("Image1.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_ImeMode() As System.Windows.Forms.ImeMode
        Get
            ' The input method editor mode is stored as a serialized ImeMode value and cast back
            ' to that enum.
            Return CType(ResourceManager.GetObject("Image1.ImeMode", resourceCulture),System.Windows.Forms.ImeMode)
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("Image1.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return New Point()
            Else
                ' The same null check protects the picture's location, which falls back to
                ' Point(0, 0).
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("Image1.Margin", resourceCulture)
            If (obj Is Nothing) Then
                Return New System.Windows.Forms.Padding()
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("Image1.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return New Size()
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
        Get
            ' The picture's scaling mode comes from the resources as a PictureBoxSizeMode value,
            ' so a culture can change it without any code change.
            Return CType(ResourceManager.GetObject("Image1.SizeMode", resourceCulture),System.Windows.Forms.PictureBoxSizeMode)
        End Get
    End Property
    
    Public Shared ReadOnly Property Image1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("Image1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_Dock() As System.Windows.Forms.DockStyle
        Get
            ' Dock is read instead of Location-driven anchoring for this label. A Dock value other
            ' than None lets the parent's layout decide the label's position and size.
            Return CType(ResourceManager.GetObject("labelDontShowAgain.Dock", resourceCulture),System.Windows.Forms.DockStyle)
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_Font() As System.Drawing.Font
        Get
            ' The label's font is read under its own key, so it can differ from the buttons'
            ' fonts.
            Return CType(ResourceManager.GetObject("labelDontShowAgain.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("labelDontShowAgain.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return New Point()
            Else
                ' Returns the stored point when present, and otherwise Point(0, 0) from the branch
                ' above.
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("labelDontShowAgain.Margin", resourceCulture)
            If (obj Is Nothing) Then
                Return New System.Windows.Forms.Padding()
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("labelDontShowAgain.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return New Size()
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelDontShowAgain.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property labelDontShowAgain_Text() As String
        Get
            ' Returns the label's localized caption, or Nothing when no culture supplies it.
            Return ResourceManager.GetString("labelDontShowAgain.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("lblWarning.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_Font() As System.Drawing.Font
        Get
            ' The warning label has its own font key, separate from the buttons and the other
            ' label.
            Return CType(ResourceManager.GetObject("lblWarning.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("lblWarning.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return New Point()
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("lblWarning.Margin", resourceCulture)
            If (obj Is Nothing) Then
                Return New System.Windows.Forms.Padding()
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            ' Reading RightToLeft per culture lets a right-to-left language flip the warning
            ' text's reading order without any code change.
            Return CType(ResourceManager.GetObject("lblWarning.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblWarning.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return New Size()
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("lblWarning.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property lblWarning_Text() As String
        Get
            ' Returns the warning message for the current or assigned culture, following the same
            ' fallback chain as the other strings.
            Return ResourceManager.GetString("lblWarning.Text", resourceCulture)
        End Get
    End Property
    
    Public Shared ReadOnly Property Panel1_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            ' Panel1 has Anchor, Location, Size and TabIndex keys but no Font, Margin or Text
            ' keys.
            Return CType(ResourceManager.GetObject("Panel1.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    Public Shared ReadOnly Property Panel1_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("Panel1.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return New Point()
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property Panel1_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("Panel1.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return New Size()
            Else
                ' A missing panel size gives 0 by 0, with the same fallback as the other Size
                ' properties.
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property Panel1_TabIndex() As Integer
        Get
            ' The panel's tab position also comes only from the resources.
            Return CType(ResourceManager.GetObject("Panel1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    Public Shared ReadOnly Property switchDontShowAgain_Dock() As System.Windows.Forms.DockStyle
        Get
            ' The switch is docked like the label next to it, so both are positioned by their
            ' container rather than by fixed coordinates.
            Return CType(ResourceManager.GetObject("switchDontShowAgain.Dock", resourceCulture),System.Windows.Forms.DockStyle)
        End Get
    End Property
    
    Public Shared ReadOnly Property switchDontShowAgain_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("switchDontShowAgain.Location", resourceCulture)
            If (obj Is Nothing) Then
                Return New Point()
            Else
                ' Returns the stored location, or Point(0, 0) if the key is missing.
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property switchDontShowAgain_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("switchDontShowAgain.Margin", resourceCulture)
            If (obj Is Nothing) Then
                Return New System.Windows.Forms.Padding()
            Else
                ' A missing margin gives zero spacing around the switch.
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property switchDontShowAgain_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("switchDontShowAgain.Size", resourceCulture)
            If (obj Is Nothing) Then
                Return New Size()
            Else
                ' A missing key gives a 0 by 0 size for the switch.
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property
    
    Public Shared ReadOnly Property switchDontShowAgain_TabIndex() As Integer
        Get
            ' The switch has no Text or Font key here. Its TabIndex is the last property read from
            ' the resources in this class.
            Return CType(ResourceManager.GetObject("switchDontShowAgain.TabIndex", resourceCulture),Integer)
        End Get
    End Property
End Class
End Namespace
