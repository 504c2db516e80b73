Namespace AlteRix.ml_resources
'''<summary>
'''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Public Class frmConfirm
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmConfirm", GetType(frmConfirm).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
    '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property CircularProgress1_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("CircularProgress1.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property CircularProgress1_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("CircularProgress1.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property CircularProgress1_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("CircularProgress1.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property CircularProgress1_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("CircularProgress1.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property cmdNo_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("cmdNo.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property cmdNo_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("cmdNo.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property cmdNo_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdNo.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property cmdNo_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdNo.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property cmdNo_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("cmdNo.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une chaîne localisée.
    '''</summary>
    Public Shared ReadOnly Property cmdNo_Text() As String
        Get
            Return ResourceManager.GetString("cmdNo.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property cmdYes_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("cmdYes.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property cmdYes_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("cmdYes.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property cmdYes_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdYes.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property cmdYes_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("cmdYes.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property cmdYes_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("cmdYes.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une chaîne localisée.
    '''</summary>
    Public Shared ReadOnly Property cmdYes_Text() As String
        Get
            Return ResourceManager.GetString("cmdYes.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("imageCreateRestorePoint.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.ImeMode.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("imageCreateRestorePoint.ImeMode", resourceCulture),System.Windows.Forms.ImeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imageCreateRestorePoint.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.RightToLeft.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("imageCreateRestorePoint.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imageCreateRestorePoint.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.PictureBoxSizeMode.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
        Get
            Return CType(ResourceManager.GetObject("imageCreateRestorePoint.SizeMode", resourceCulture),System.Windows.Forms.PictureBoxSizeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property imageCreateRestorePoint_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("imageCreateRestorePoint.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("imageRecycleBin.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.ImeMode.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("imageRecycleBin.ImeMode", resourceCulture),System.Windows.Forms.ImeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imageRecycleBin.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.RightToLeft.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("imageRecycleBin.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imageRecycleBin.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.PictureBoxSizeMode.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
        Get
            Return CType(ResourceManager.GetObject("imageRecycleBin.SizeMode", resourceCulture),System.Windows.Forms.PictureBoxSizeMode)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property imageRecycleBin_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("imageRecycleBin.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property labelCreateRestore_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelCreateRestore.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property labelCreateRestore_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("labelCreateRestore.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property labelCreateRestore_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("labelCreateRestore.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property labelCreateRestore_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("labelCreateRestore.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property labelCreateRestore_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelCreateRestore.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une chaîne localisée.
    '''</summary>
    Public Shared ReadOnly Property labelCreateRestore_Text() As String
        Get
            Return ResourceManager.GetString("labelCreateRestore.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property labelProcess_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelProcess.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property labelProcess_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("labelProcess.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property labelProcess_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("labelProcess.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property labelProcess_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("labelProcess.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property labelProcess_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelProcess.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une chaîne localisée.
    '''</summary>
    Public Shared ReadOnly Property labelProcess_Text() As String
        Get
            Return ResourceManager.GetString("labelProcess.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("labelTitle.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("labelTitle.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.RightToLeft.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelTitle.RightToLeft", resourceCulture),System.Windows.Forms.RightToLeft)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("labelTitle.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelTitle.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une chaîne localisée.
    '''</summary>
    Public Shared ReadOnly Property labelTitle_Text() As String
        Get
            Return ResourceManager.GetString("labelTitle.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property lblRecycleBin_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("lblRecycleBin.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property lblRecycleBin_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("lblRecycleBin.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property lblRecycleBin_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("lblRecycleBin.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property lblRecycleBin_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblRecycleBin.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property lblRecycleBin_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("lblRecycleBin.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une chaîne localisée.
    '''</summary>
    Public Shared ReadOnly Property lblRecycleBin_Text() As String
        Get
            Return ResourceManager.GetString("lblRecycleBin.Text", resourceCulture)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property panelBackup_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("panelBackup.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property panelBackup_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("panelBackup.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property panelBackup_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("panelBackup.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property panelBackup_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("panelBackup.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Boolean.
    '''</summary>
    Public Shared ReadOnly Property panelBackup_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("panelBackup.Visible", resourceCulture),Boolean)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property switchCreateRestorePoint_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("switchCreateRestorePoint.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property switchCreateRestorePoint_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("switchCreateRestorePoint.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property switchCreateRestorePoint_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("switchCreateRestorePoint.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property switchCreateRestorePoint_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("switchCreateRestorePoint.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property switchCreateRestorePoint_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("switchCreateRestorePoint.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Windows.Forms.AnchorStyles.
    '''</summary>
    Public Shared ReadOnly Property switchRecycleBin_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("switchRecycleBin.Anchor", resourceCulture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Font.
    '''</summary>
    Public Shared ReadOnly Property switchRecycleBin_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("switchRecycleBin.Font", resourceCulture),System.Drawing.Font)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property switchRecycleBin_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("switchRecycleBin.Location", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Size.
    '''</summary>
    Public Shared ReadOnly Property switchRecycleBin_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("switchRecycleBin.Size", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Size)
            Else
                Return New System.Drawing.Size()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type Integer.
    '''</summary>
    Public Shared ReadOnly Property switchRecycleBin_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("switchRecycleBin.TabIndex", resourceCulture),Integer)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property timerClose_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("timerClose.TrayLocation", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Point.
    '''</summary>
    Public Shared ReadOnly Property ToolTip1_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ToolTip1.TrayLocation", resourceCulture)
            If (obj IsNot Nothing) Then
                Return CType(obj,System.Drawing.Point)
            Else
                Return New System.Drawing.Point()
            End If
        End Get
    End Property
End Class
End Namespace
