Imports System.ComponentModel
Imports System.Windows.Forms


Namespace AlteRix.ml_resources
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Class frmAbout
    Friend Sub New()
        MyBase.New()

    End Sub


    Private Shared resourceMan_frmAbout As Global.System.Resources.ResourceManager

    Private Shared resourceCulture_frmAbout As Global.System.Globalization.CultureInfo

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan_frmAbout, Nothing) Then
                resourceMan_frmAbout = New Global.System.Resources.ResourceManager("AlteRix.frmAbout", GetType(frmAbout).Assembly)
            End If
            Return resourceMan_frmAbout
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture_frmAbout
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture_frmAbout = value
        End Set
    End Property


    Public Shared ReadOnly Property cmdOK_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("cmdOK.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property cmdOK_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("cmdOK.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property cmdOK_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("cmdOK.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property cmdOK_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("cmdOK.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property cmdOK_Text() As String
        Get
            Return ResourceManager.GetString("cmdOK.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property labelCopyrights_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelCopyrights.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property labelCopyrights_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("labelCopyrights.AutoSize", resourceCulture_frmAbout),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelCopyrights_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("labelCopyrights.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property labelCopyrights_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelCopyrights.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property labelCopyrights_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("labelCopyrights.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property labelCopyrights_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelCopyrights.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelCopyrights_Text() As String
        Get
            Return ResourceManager.GetString("labelCopyrights.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property labelLink_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelLink.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property labelLink_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("labelLink.AutoSize", resourceCulture_frmAbout),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelLink_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("labelLink.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property labelLink_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("labelLink.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property labelLink_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelLink.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelLink_Text() As String
        Get
            Return ResourceManager.GetString("labelLink.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property labelOs_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelOs.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property labelOs_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("labelOs.AutoSize", resourceCulture_frmAbout),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelOs_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("labelOs.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property labelOs_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelOs.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property labelOs_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("labelOs.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property labelOs_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelOs.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelOs_Text() As String
        Get
            Return ResourceManager.GetString("labelOs.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property labelTitle_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelTitle.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property labelTitle_Font() As Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("labelTitle.Font", resourceCulture_frmAbout),Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property labelTitle_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("labelTitle.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property labelTitle_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelTitle.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property labelTitle_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("labelTitle.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property labelTitle_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelTitle.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelTitle_Text() As String
        Get
            Return ResourceManager.GetString("labelTitle.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property labelTo_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelTo.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property labelTo_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("labelTo.AutoSize", resourceCulture_frmAbout),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelTo_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("labelTo.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property labelTo_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelTo.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property labelTo_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("labelTo.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property labelTo_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelTo.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelTo_Text() As String
        Get
            Return ResourceManager.GetString("labelTo.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property labelTranslator_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelTranslator.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property labelTranslator_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("labelTranslator.AutoSize", resourceCulture_frmAbout),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelTranslator_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("labelTranslator.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property labelTranslator_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelTranslator.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property labelTranslator_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("labelTranslator.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property labelTranslator_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelTranslator.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelTranslator_Text() As String
        Get
            Return ResourceManager.GetString("labelTranslator.Text", resourceCulture_frmAbout)
        End Get
    End Property

    Public Shared ReadOnly Property LabelX1_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("LabelX1.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property LabelX1_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("LabelX1.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property LabelX1_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("LabelX1.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property LabelX1_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("LabelX1.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property LabelX1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("LabelX1.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property LabelX1_Text() As String
        Get
            Return ResourceManager.GetString("LabelX1.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property lableLanguage_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("lableLanguage.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property lableLanguage_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("lableLanguage.AutoSize", resourceCulture_frmAbout),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property lableLanguage_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("lableLanguage.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property lableLanguage_RightToLeft() As RightToLeft
        Get
            Return CType(ResourceManager.GetObject("lableLanguage.RightToLeft", resourceCulture_frmAbout),RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property lableLanguage_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("lableLanguage.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property lableLanguage_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("lableLanguage.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property lableLanguage_Text() As String
        Get
            Return ResourceManager.GetString("lableLanguage.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property ReflectionImage1_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("ReflectionImage1.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property ReflectionImage1_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("ReflectionImage1.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property ReflectionImage1_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("ReflectionImage1.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property ReflectionImage1_SizeMode() As PictureBoxSizeMode
        Get
            Return CType(ResourceManager.GetObject("ReflectionImage1.SizeMode", resourceCulture_frmAbout),PictureBoxSizeMode)
        End Get
    End Property

    Public Shared ReadOnly Property ReflectionImage1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ReflectionImage1.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property


    Public Shared ReadOnly Property textLegal_Anchor() As AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("textLegal.Anchor", resourceCulture_frmAbout),AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property textLegal_Location() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("textLegal.Location", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

    Public Shared ReadOnly Property textLegal_Size() As Drawing.Size
        Get
            Return CType(ResourceManager.GetObject("textLegal.Size", resourceCulture_frmAbout),Drawing.Size)
        End Get
    End Property

    Public Shared ReadOnly Property textLegal_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("textLegal.TabIndex", resourceCulture_frmAbout),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property textLegal_Text() As String
        Get
            Return ResourceManager.GetString("textLegal.Text", resourceCulture_frmAbout)
        End Get
    End Property


    Public Shared ReadOnly Property ToolTip1_TrayLocation() As Drawing.Point
        Get
            Return CType(ResourceManager.GetObject("ToolTip1.TrayLocation", resourceCulture_frmAbout),Drawing.Point)
        End Get
    End Property

End Class
End Namespace
