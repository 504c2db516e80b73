Namespace AlteRix.ml_resources
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class frmUninstall

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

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
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AlteRix.frmUninstall", GetType(frmUninstall).Assembly)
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

    Public Shared ReadOnly Property AppCommandTheme_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("AppCommandTheme.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_AccessibleDescription() As String
        Get
            Return ResourceManager.GetString("barStatus.AccessibleDescription", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_AccessibleName() As String
        Get
            Return ResourceManager.GetString("barStatus.AccessibleName", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("barStatus.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("barStatus.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("barStatus.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("barStatus.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("barStatus.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barStatus_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("barStatus.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property barTrialMessage_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("barTrialMessage.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property barTrialMessage_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("barTrialMessage.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barTrialMessage_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("barTrialMessage.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barTrialMessage_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("barTrialMessage.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property barTrialMessage_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("barTrialMessage.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property btnAddManually_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAddManually.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAddManually_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnAddManually.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnAddManually_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnAddManually.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnAddManually_Text() As String
        Get
            Return ResourceManager.GetString("btnAddManually.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetails_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetails.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetails_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnAdvancedDetails.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetails_Text() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetails.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView_Text() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView1_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView1.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView1_Text() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView1.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView2_Category() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView2.Category", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView2_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView2.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView2_Text() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView2.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView3_Category() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView3.Category", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView3_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView3.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView3_Text() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView3.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView4_Category() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView4.Category", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView4_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView4.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnAdvancedDetailsView4_Text() As String
        Get
            Return ResourceManager.GetString("btnAdvancedDetailsView4.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCAdvancedDetails_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCAdvancedDetails.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCAdvancedDetails_Text() As String
        Get
            Return ResourceManager.GetString("btnCAdvancedDetails.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCCopy_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCCopy.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCCopy_Text() As String
        Get
            Return ResourceManager.GetString("btnCCopy.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCForceUninstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCForceUninstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCForceUninstall_Text() As String
        Get
            Return ResourceManager.GetString("btnCForceUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnChangeAppIcon_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnChangeAppIcon.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnChangeAppIcon_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnChangeAppIcon.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnChangeAppIcon_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnChangeAppIcon.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnChangeAppIcon_Text() As String
        Get
            Return ResourceManager.GetString("btnChangeAppIcon.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCMoveToGroup_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCMoveToGroup.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCMoveToGroup_Text() As String
        Get
            Return ResourceManager.GetString("btnCMoveToGroup.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCopy_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCopy.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCopy_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnCopy.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnCopy_ImageSmall() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnCopy.ImageSmall", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnCopy_Text() As String
        Get
            Return ResourceManager.GetString("btnCopy.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPAccessDate_Text() As String
        Get
            Return ResourceManager.GetString("btnCPAccessDate.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPAll_Text() As String
        Get
            Return ResourceManager.GetString("btnCPAll.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCAccessDate_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCAccessDate.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCAll_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCAll.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCInstallDate_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCInstallDate.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCInstallLocation_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCInstallLocation.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCName_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCName.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCPublisher_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCPublisher.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCSize_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCSize.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPCVersion_Text() As String
        Get
            Return ResourceManager.GetString("btnCPCVersion.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPInstallDate_Text() As String
        Get
            Return ResourceManager.GetString("btnCPInstallDate.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPInstallLocation_Text() As String
        Get
            Return ResourceManager.GetString("btnCPInstallLocation.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPName_Text() As String
        Get
            Return ResourceManager.GetString("btnCPName.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPPublisher_Text() As String
        Get
            Return ResourceManager.GetString("btnCPPublisher.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPSize_Text() As String
        Get
            Return ResourceManager.GetString("btnCPSize.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCPVersion_Text() As String
        Get
            Return ResourceManager.GetString("btnCPVersion.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCQuickInstallLocation_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCQuickInstallLocation.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCQuickInstallLocation_Text() As String
        Get
            Return ResourceManager.GetString("btnCQuickInstallLocation.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCQuickSupport_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCQuickSupport.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCQuickSupport_Text() As String
        Get
            Return ResourceManager.GetString("btnCQuickSupport.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCQuickWeb_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCQuickWeb.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCQuickWeb_Text() As String
        Get
            Return ResourceManager.GetString("btnCQuickWeb.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCreateNewGroup_Text() As String
        Get
            Return ResourceManager.GetString("btnCreateNewGroup.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCRefresh_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCRefresh.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCRefresh_Text() As String
        Get
            Return ResourceManager.GetString("btnCRefresh.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCSearchOnline_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCSearchOnline.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCSearchOnline_Text() As String
        Get
            Return ResourceManager.GetString("btnCSearchOnline.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCSnapshotUninstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCSnapshotUninstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCSnapshotUninstall_Text() As String
        Get
            Return ResourceManager.GetString("btnCSnapshotUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCUninstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnCUninstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnCUninstall_Text() As String
        Get
            Return ResourceManager.GetString("btnCUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnDelEntry_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnDelEntry.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnDelEntry_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnDelEntry.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnDelEntry_Text() As String
        Get
            Return ResourceManager.GetString("btnDelEntry.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnExcluded_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnExcluded.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnExcluded_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnExcluded.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnExcluded_Text() As String
        Get
            Return ResourceManager.GetString("btnExcluded.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnFonts_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnFonts.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnFonts_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnFonts.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnFonts_Text() As String
        Get
            Return ResourceManager.GetString("btnFonts.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnForceUninstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnForceUninstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnForceUninstall_Text() As String
        Get
            Return ResourceManager.GetString("btnForceUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnForceUninstallUnatt_Text() As String
        Get
            Return ResourceManager.GetString("btnForceUninstallUnatt.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnFullRefresh_Text() As String
        Get
            Return ResourceManager.GetString("btnFullRefresh.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnGroups_Text() As String
        Get
            Return ResourceManager.GetString("btnGroups.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnIncomplete_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnIncomplete.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnIncomplete_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnIncomplete.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnIncomplete_Text() As String
        Get
            Return ResourceManager.GetString("btnIncomplete.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnLargeIconsView_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnLargeIconsView.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnLargeIconsView_Text() As String
        Get
            Return ResourceManager.GetString("btnLargeIconsView.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnListFont_Text() As String
        Get
            Return ResourceManager.GetString("btnListFont.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnMenuFont_Text() As String
        Get
            Return ResourceManager.GetString("btnMenuFont.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnMetro_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnMetro.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnMetro_Text() As String
        Get
            Return ResourceManager.GetString("btnMetro.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007Black_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2007Black.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007Black_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2007Black.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007Blue_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2007Blue.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007Blue_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2007Blue.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007Silver_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2007Silver.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007Silver_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2007Silver.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007VistaGlass_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2007VistaGlass.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2007VistaGlass_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2007VistaGlass.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2010Black_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2010Black.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2010Black_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2010Black.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2010Blue_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2010Blue.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2010Blue_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2010Blue.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2010Silver_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOffice2010Silver.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOffice2010Silver_Text() As String
        Get
            Return ResourceManager.GetString("btnOffice2010Silver.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOfficeMobile2014_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnOfficeMobile2014.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnOfficeMobile2014_Text() As String
        Get
            Return ResourceManager.GetString("btnOfficeMobile2014.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnRefresh_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnRefresh.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnRefresh_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnRefresh.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnRefresh_Text() As String
        Get
            Return ResourceManager.GetString("btnRefresh.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnRemoveGroup_Text() As String
        Get
            Return ResourceManager.GetString("btnRemoveGroup.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnSearchOnline_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnSearchOnline.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnSearchOnline_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnSearchOnline.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnSearchOnline_Text() As String
        Get
            Return ResourceManager.GetString("btnSearchOnline.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnSnapshotInstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnSnapshotInstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnSnapshotInstall_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnSnapshotInstall.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnSnapshotInstall_Text() As String
        Get
            Return ResourceManager.GetString("btnSnapshotInstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnSnapshotUninstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnSnapshotUninstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnSnapshotUninstall_Text() As String
        Get
            Return ResourceManager.GetString("btnSnapshotUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnUninstall_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnUninstall.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnUninstall_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("btnUninstall.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property btnUninstall_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("btnUninstall.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property btnUninstall_Text() As String
        Get
            Return ResourceManager.GetString("btnUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnVisualStudio2010Blue_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnVisualStudio2010Blue.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnVisualStudio2010Blue_Text() As String
        Get
            Return ResourceManager.GetString("btnVisualStudio2010Blue.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnVisualStudio2012Light_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnVisualStudio2012Light.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnVisualStudio2012Light_Text() As String
        Get
            Return ResourceManager.GetString("btnVisualStudio2012Light.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnWindows7Blue_CommandParameter() As String
        Get
            Return ResourceManager.GetString("btnWindows7Blue.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property btnWindows7Blue_Text() As String
        Get
            Return ResourceManager.GetString("btnWindows7Blue.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonAbout_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonAbout.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonAbout_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonAbout.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonAbout_Text() As String
        Get
            Return ResourceManager.GetString("buttonAbout.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonBackupOnRibbon_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonBackupOnRibbon.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonBackupOnRibbon_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonBackupOnRibbon.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonBackupOnRibbon_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonBackupOnRibbon.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonBackupOnRibbon_Text() As String
        Get
            Return ResourceManager.GetString("buttonBackupOnRibbon.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonChange_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonChange.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonChange_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonChange.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonChange_Text() As String
        Get
            Return ResourceManager.GetString("buttonChange.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonChangeStyle_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonChangeStyle.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonChangeStyle_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonChangeStyle.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonChangeStyle_Text() As String
        Get
            Return ResourceManager.GetString("buttonChangeStyle.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCheckUpdate_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonCheckUpdate.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCheckUpdate_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonCheckUpdate.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCheckUpdate_Text() As String
        Get
            Return ResourceManager.GetString("buttonCheckUpdate.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonClearSearch_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonClearSearch.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property buttonClearSearch_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonClearSearch.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property buttonClearSearch_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonClearSearch.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property buttonClearSearch_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("buttonClearSearch.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property buttonClearSearch_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonClearSearch.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonContact_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonContact.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonContact_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonContact.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonContact_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonContact.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonContact_Text() As String
        Get
            Return ResourceManager.GetString("buttonContact.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonContext_Text() As String
        Get
            Return ResourceManager.GetString("buttonContext.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCopyUlist_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonCopyUlist.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCopyUlist_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonCopyUlist.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCopyUlist_ImageSmall() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonCopyUlist.ImageSmall", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCopyUlist_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonCopyUlist.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCopyUlist_Text() As String
        Get
            Return ResourceManager.GetString("buttonCopyUlist.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCreateGroup2_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonCreateGroup2.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonCreateGroup2_Text() As String
        Get
            Return ResourceManager.GetString("buttonCreateGroup2.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonDblClickForce_Text() As String
        Get
            Return ResourceManager.GetString("buttonDblClickForce.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonDblClickUninstall_Text() As String
        Get
            Return ResourceManager.GetString("buttonDblClickUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonDoubleClickAction_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonDoubleClickAction.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonDoubleClickAction_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonDoubleClickAction.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonDoubleClickAction_Text() As String
        Get
            Return ResourceManager.GetString("buttonDoubleClickAction.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHelpTopics_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonHelpTopics.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHelpTopics_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonHelpTopics.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHelpTopics_Text() As String
        Get
            Return ResourceManager.GetString("buttonHelpTopics.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHistoryReport_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonHistoryReport.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHistoryReport_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonHistoryReport.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHistoryReport_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonHistoryReport.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonHistoryReport_Text() As String
        Get
            Return ResourceManager.GetString("buttonHistoryReport.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonIhaveLicense_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonIhaveLicense.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonIhaveLicense_Text() As String
        Get
            Return ResourceManager.GetString("buttonIhaveLicense.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ButtonItem31_Text() As String
        Get
            Return ResourceManager.GetString("ButtonItem31.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ButtonItem34_Text() As String
        Get
            Return ResourceManager.GetString("ButtonItem34.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ButtonItem35_Text() As String
        Get
            Return ResourceManager.GetString("ButtonItem35.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonLessOrMore_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonLessOrMore.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property buttonLessOrMore_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonLessOrMore.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property buttonLessOrMore_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("buttonLessOrMore.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property buttonLessOrMore_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("buttonLessOrMore.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property buttonLessOrMore_Text() As String
        Get
            Return ResourceManager.GetString("buttonLessOrMore.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonLessOrMore_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonLessOrMore.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonMove_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonMove.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonMove_Text() As String
        Get
            Return ResourceManager.GetString("buttonMove.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonMoveCm_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonMoveCm.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonMoveCm_Text() As String
        Get
            Return ResourceManager.GetString("buttonMoveCm.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonOrderOnline_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonOrderOnline.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonOrderOnline_Text() As String
        Get
            Return ResourceManager.GetString("buttonOrderOnline.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRepair_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonRepair.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRepair_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonRepair.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRepair_Text() As String
        Get
            Return ResourceManager.GetString("buttonRepair.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonReportOnRibbon_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonReportOnRibbon.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonReportOnRibbon_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonReportOnRibbon.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonReportOnRibbon_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonReportOnRibbon.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonReportOnRibbon_Text() As String
        Get
            Return ResourceManager.GetString("buttonReportOnRibbon.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestorePointOnRibbon_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonRestorePointOnRibbon.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestorePointOnRibbon_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonRestorePointOnRibbon.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestorePointOnRibbon_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonRestorePointOnRibbon.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestorePointOnRibbon_Text() As String
        Get
            Return ResourceManager.GetString("buttonRestorePointOnRibbon.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestoreRegOnRibbon_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonRestoreRegOnRibbon.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestoreRegOnRibbon_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonRestoreRegOnRibbon.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestoreRegOnRibbon_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonRestoreRegOnRibbon.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonRestoreRegOnRibbon_Text() As String
        Get
            Return ResourceManager.GetString("buttonRestoreRegOnRibbon.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonSearchOnlineUList_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonSearchOnlineUList.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonSearchOnlineUList_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonSearchOnlineUList.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonSearchOnlineUList_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonSearchOnlineUList.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonSearchOnlineUList_Text() As String
        Get
            Return ResourceManager.GetString("buttonSearchOnlineUList.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartAdd_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStartAdd.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartAdd_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStartAdd.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartAdd_Text() As String
        Get
            Return ResourceManager.GetString("buttonStartAdd.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartApp_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStartApp.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartApp_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonStartApp.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartApp_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStartApp.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartApp_Text() As String
        Get
            Return ResourceManager.GetString("buttonStartApp.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartDelete_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStartDelete.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartDelete_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStartDelete.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartDelete_Text() As String
        Get
            Return ResourceManager.GetString("buttonStartDelete.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartEdit_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStartEdit.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartEdit_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStartEdit.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartEdit_Text() As String
        Get
            Return ResourceManager.GetString("buttonStartEdit.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartRefresh_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStartRefresh.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartRefresh_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStartRefresh.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartRefresh_Text() As String
        Get
            Return ResourceManager.GetString("buttonStartRefresh.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartSearchOnline_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStartSearchOnline.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartSearchOnline_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStartSearchOnline.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStartSearchOnline_Text() As String
        Get
            Return ResourceManager.GetString("buttonStartSearchOnline.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStyleCustom_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonStyleCustom.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStyleCustom_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonStyleCustom.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonStyleCustom_Text() As String
        Get
            Return ResourceManager.GetString("buttonStyleCustom.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonUhistoryDeleteSelected_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonUhistoryDeleteSelected.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonUhistoryDeleteSelected_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonUhistoryDeleteSelected.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonUhistoryDeleteSelected_Text() As String
        Get
            Return ResourceManager.GetString("buttonUhistoryDeleteSelected.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonVersion_Icon() As System.Drawing.Icon
        Get
            Return CType(ResourceManager.GetObject("buttonVersion.Icon", Culture),System.Drawing.Icon)
        End Get
    End Property

    Public Shared ReadOnly Property buttonVersion_Text() As String
        Get
            Return ResourceManager.GetString("buttonVersion.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonWeb_CommandParameter() As String
        Get
            Return ResourceManager.GetString("buttonWeb.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property buttonWeb_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("buttonWeb.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property buttonWeb_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("buttonWeb.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property buttonWeb_Text() As String
        Get
            Return ResourceManager.GetString("buttonWeb.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property CircularProgress_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("CircularProgress.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property CircularProgress_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("CircularProgress.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property CircularProgress_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("CircularProgress.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property CircularProgress_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("CircularProgress.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property CircularProgress_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("CircularProgress.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property cmbSearch_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("cmbSearch.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property cmbSearch_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("cmbSearch.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property cmbSearch_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("cmbSearch.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property cmbSearch_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("cmbSearch.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property cmbSearch_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("cmbSearch.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property commandButton1_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("commandButton1.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property commandButton1_Text() As String
        Get
            Return ResourceManager.GetString("commandButton1.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property commandButton1_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("commandButton1.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property commandButton2_Image() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("commandButton2.Image", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property commandButton2_Text() As String
        Get
            Return ResourceManager.GetString("commandButton2.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property commandButton2_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("commandButton2.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ContextMenuBar_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("ContextMenuBar.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property ContextMenuBar_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ContextMenuBar.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ContextMenuBar_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ContextMenuBar.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ContextMenuBar_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ContextMenuBar.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ContextMenuBar_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ContextMenuBar.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ContextMenuBar_Text() As String
        Get
            Return ResourceManager.GetString("ContextMenuBar.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property customMetroTheme_CommandParameter() As String
        Get
            Return ResourceManager.GetString("customMetroTheme.CommandParameter", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property customMetroTheme_RibbonWordWrap() As Boolean
        Get
            Return CType(ResourceManager.GetObject("customMetroTheme.RibbonWordWrap", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property customMetroTheme_Text() As String
        Get
            Return ResourceManager.GetString("customMetroTheme.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ExpandablePanel.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("ExpandablePanel.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ExpandablePanel.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ExpandablePanel.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ExpandablePanel.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ExpandablePanel.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_TitleText() As String
        Get
            Return ResourceManager.GetString("ExpandablePanel.TitleText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ExpandablePanel_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ExpandablePanel.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property FontDialog_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("FontDialog.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imageBigHistory_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imageBigHistory.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imageBigHistory_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imageBigHistory.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imageSmallHistory_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imageSmallHistory.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imageSmallHistory_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imageSmallHistory.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgBig_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imgBig.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgBig_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imgBig.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgGroups_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imgGroups.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgGroups_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imgGroups.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgSmall_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imgSmall.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgSmall_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imgSmall.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgStBig_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imgStBig.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgStBig_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imgStBig.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgStSmall_ImageSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("imgStSmall.ImageSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property imgStSmall_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("imgStSmall.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("itemPanelSearch.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Enabled() As Boolean
        Get
            Return CType(ResourceManager.GetObject("itemPanelSearch.Enabled", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("itemPanelSearch.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSearch.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSearch.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSearch.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSearch.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSearch_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("itemPanelSearch.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("itemPanelSelectedApps.Anchor", Culture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_AutoScroll() As Boolean
        Get
            Return CType(ResourceManager.GetObject("itemPanelSelectedApps.AutoScroll", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSelectedApps.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSelectedApps.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("itemPanelSelectedApps.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("itemPanelSelectedApps.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_Text() As String
        Get
            Return ResourceManager.GetString("itemPanelSelectedApps.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property itemPanelSelectedApps_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("itemPanelSelectedApps.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("labelAppName.AutoSize", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("labelAppName.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("labelAppName.ImeMode", Culture),System.Windows.Forms.ImeMode)
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("labelAppName.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("labelAppName.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("labelAppName.RightToLeft", Culture),System.Windows.Forms.RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("labelAppName.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property labelAppName_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("labelAppName.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property labelTrialNote_Text() As String
        Get
            Return ResourceManager.GetString("labelTrialNote.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_AutoSize() As Boolean
        Get
            Return CType(ResourceManager.GetObject("lblCommand.AutoSize", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("lblCommand.ImeMode", Culture),System.Windows.Forms.ImeMode)
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("lblCommand.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("lblCommand.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("lblCommand.RightToLeft", Culture),System.Windows.Forms.RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblCommand.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("lblCommand.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_Text() As String
        Get
            Return ResourceManager.GetString("lblCommand.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property lblCommand_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("lblCommand.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("lblWebLink.ImeMode", Culture),System.Windows.Forms.ImeMode)
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("lblWebLink.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("lblWebLink.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("lblWebLink.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("lblWebLink.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_Text() As String
        Get
            Return ResourceManager.GetString("lblWebLink.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property lblWebLink_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("lblWebLink.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("picAppLogo.Anchor", Culture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("picAppLogo.ImeMode", Culture),System.Windows.Forms.ImeMode)
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("picAppLogo.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("picAppLogo.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("picAppLogo.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
        Get
            Return CType(ResourceManager.GetObject("picAppLogo.SizeMode", Culture),System.Windows.Forms.PictureBoxSizeMode)
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("picAppLogo.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property picAppLogo_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("picAppLogo.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property picLogo_ImeMode() As System.Windows.Forms.ImeMode
        Get
            Return CType(ResourceManager.GetObject("picLogo.ImeMode", Culture),System.Windows.Forms.ImeMode)
        End Get
    End Property

    Public Shared ReadOnly Property picLogo_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property picLogo_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property picLogo_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("picLogo.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property picLogo_SizeMode() As System.Windows.Forms.PictureBoxSizeMode
        Get
            Return CType(ResourceManager.GetObject("picLogo.SizeMode", Culture),System.Windows.Forms.PictureBoxSizeMode)
        End Get
    End Property

    Public Shared ReadOnly Property picLogo_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("picLogo.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAdvanced_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonAdvanced.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAdvanced_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonAdvanced.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAdvanced_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonAdvanced.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAdvanced_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonAdvanced.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAdvanced_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonAdvanced.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAdvanced_Text() As String
        Get
            Return ResourceManager.GetString("RibbonAdvanced.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAppInfo_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonAppInfo.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAppInfo_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonAppInfo.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAppInfo_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonAppInfo.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAppInfo_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonAppInfo.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAppInfo_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonAppInfo.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonAppInfo_Text() As String
        Get
            Return ResourceManager.GetString("RibbonAppInfo.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonBackup.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBackup.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBackup.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_MinimumSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBackup.MinimumSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBackup.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonBackup.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBackup_Text() As String
        Get
            Return ResourceManager.GetString("ribbonBackup.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonBarAbout_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonBarAbout.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonBarAbout_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonBarAbout.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonBarAbout_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonBarAbout.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonBarAbout_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonBarAbout.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonBarAbout_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonBarAbout.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonBarAbout_Text() As String
        Get
            Return ResourceManager.GetString("RibbonBarAbout.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBarStartup_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonBarStartup.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBarStartup_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBarStartup.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBarStartup_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBarStartup.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBarStartup_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonBarStartup.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonBarStartup_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonBarStartup.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_AutoSizeMode() As System.Windows.Forms.AutoSizeMode
        Get
            Return CType(ResourceManager.GetObject("ribbonGeneral.AutoSizeMode", Culture),System.Windows.Forms.AutoSizeMode)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonGeneral.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGeneral.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGeneral.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGeneral.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGeneral.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGeneral_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonGeneral.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonGroup.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGroup.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGroup.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_OverflowButtonImage() As System.Drawing.Bitmap
        Get
            Return CType(ResourceManager.GetObject("ribbonGroup.OverflowButtonImage", Culture),System.Drawing.Bitmap)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonGroup.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonGroup.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonGroup_Text() As String
        Get
            Return ResourceManager.GetString("ribbonGroup.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonHelp.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHelp.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHelp.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHelp.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHelp.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonHelp.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHelp_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ribbonHelp.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHiddenComponents_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonHiddenComponents.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHiddenComponents_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHiddenComponents.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHiddenComponents_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHiddenComponents.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHiddenComponents_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHiddenComponents.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHiddenComponents_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonHiddenComponents.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonHistory.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHistory.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHistory.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHistory.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonHistory.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonHistory.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonHistory_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ribbonHistory.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonIcons.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonIcons.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonIcons.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_MinimumSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonIcons.MinimumSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonIcons.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonIcons.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonIcons_Text() As String
        Get
            Return ResourceManager.GetString("RibbonIcons.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonInfo_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonInfo.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonInfo_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonInfo.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonInfo_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonInfo.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonInfo_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonInfo.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonInfo_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonInfo.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonInfo_Text() As String
        Get
            Return ResourceManager.GetString("ribbonInfo.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonInstall_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonInstall.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonInstall_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonInstall.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonInstall_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonInstall.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonInstall_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonInstall.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonInstall_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonInstall.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonInstall_Text() As String
        Get
            Return ResourceManager.GetString("RibbonInstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonLanguage_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonLanguage.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonLanguage_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonLanguage.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonLanguage_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonLanguage.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonLanguage_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonLanguage.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonLanguage_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonLanguage.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonLanguage_Text() As String
        Get
            Return ResourceManager.GetString("RibbonLanguage.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonLinks.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonLinks.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonLinks.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonLinks.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonLinks.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonLinks.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonLinks_Text() As String
        Get
            Return ResourceManager.GetString("ribbonLinks.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonMouse_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonMouse.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonMouse_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonMouse.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonMouse_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonMouse.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonMouse_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonMouse.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonMouse_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonMouse.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonMouse_Text() As String
        Get
            Return ResourceManager.GetString("RibbonMouse.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonReport_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonReport.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonReport_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonReport.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonReport_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonReport.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonReport_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonReport.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonReport_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonReport.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonReport_Text() As String
        Get
            Return ResourceManager.GetString("ribbonReport.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonSettings.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonSettings.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonSettings.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonSettings.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonSettings.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonSettings.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonSettings_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ribbonSettings.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonStartup.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonStartup.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonStartup.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonStartup.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonStartup.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonStartup.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonStartup_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ribbonStartup.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonThemes_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonThemes.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonThemes_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonThemes.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonThemes_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonThemes.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonThemes_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonThemes.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonThemes_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonThemes.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonThemes_Text() As String
        Get
            Return ResourceManager.GetString("RibbonThemes.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonTools.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonTools.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonTools.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonTools.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonTools.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonTools.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonTools_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("RibbonTools.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonTrial.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonTrial.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonTrial.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_Padding() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonTrial.Padding", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonTrial.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonTrial.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonTrial_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ribbonTrial.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonUninstall_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonUninstall.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonUninstall_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonUninstall.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonUninstall_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonUninstall.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonUninstall_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonUninstall.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonUninstall_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonUninstall.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonUninstall_Text() As String
        Get
            Return ResourceManager.GetString("RibbonUninstall.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonUninstallHistory_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ribbonUninstallHistory.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ribbonUninstallHistory_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonUninstallHistory.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonUninstallHistory_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonUninstallHistory.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonUninstallHistory_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ribbonUninstallHistory.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ribbonUninstallHistory_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ribbonUninstallHistory.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonViews_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("RibbonViews.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonViews_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonViews.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonViews_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonViews.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonViews_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("RibbonViews.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property RibbonViews_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("RibbonViews.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property RibbonViews_Text() As String
        Get
            Return ResourceManager.GetString("RibbonViews.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SlidePanel_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("SlidePanel.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property SlidePanel_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("SlidePanel.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property SlidePanel_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("SlidePanel.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property SlidePanel_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("SlidePanel.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property startlist_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("startlist.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property startlist_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("startlist.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property startlist_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("startlist.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property startlist_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("startlist.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property startlist_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("startlist.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_AutoScroll() As Boolean
        Get
            Return CType(ResourceManager.GetObject("superTab.AutoScroll", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("superTab.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_Enabled() As Boolean
        Get
            Return CType(ResourceManager.GetObject("superTab.Enabled", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("superTab.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property superTab_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("superTab.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property superTab_SelectedTabFont() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("superTab.SelectedTabFont", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("superTab.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property superTab_TabFont() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("superTab.TabFont", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("superTab.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property superTab_Text() As String
        Get
            Return ResourceManager.GetString("superTab.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property SuperTabItem1_Text() As String
        Get
            Return ResourceManager.GetString("SuperTabItem1.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchAutosizeColumns_Text() As String
        Get
            Return ResourceManager.GetString("switchAutosizeColumns.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchCheckUpdates_Text() As String
        Get
            Return ResourceManager.GetString("switchCheckUpdates.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchDetectNewApps_Text() As String
        Get
            Return ResourceManager.GetString("switchDetectNewApps.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchHiddenComponents_Text() As String
        Get
            Return ResourceManager.GetString("switchHiddenComponents.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchSize_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("switchSize.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property switchSize_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("switchSize.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property switchSize_OffText() As String
        Get
            Return ResourceManager.GetString("switchSize.OffText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchSize_OnText() As String
        Get
            Return ResourceManager.GetString("switchSize.OnText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchSize_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("switchSize.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property switchSize_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("switchSize.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property switchUninstallHistory_Text() As String
        Get
            Return ResourceManager.GetString("switchUninstallHistory.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property switchWinUpdates_Text() As String
        Get
            Return ResourceManager.GetString("switchWinUpdates.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabHelp_Text() As String
        Get
            Return ResourceManager.GetString("tabHelp.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabHome_Text() As String
        Get
            Return ResourceManager.GetString("tabHome.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabStartup_Text() As String
        Get
            Return ResourceManager.GetString("tabStartup.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabTools_Text() As String
        Get
            Return ResourceManager.GetString("tabTools.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabTrial_Text() As String
        Get
            Return ResourceManager.GetString("tabTrial.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabUninstallHistory_Text() As String
        Get
            Return ResourceManager.GetString("tabUninstallHistory.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property tabView_Text() As String
        Get
            Return ResourceManager.GetString("tabView.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property textComments_Anchor() As System.Windows.Forms.AnchorStyles
        Get
            Return CType(ResourceManager.GetObject("textComments.Anchor", Culture),System.Windows.Forms.AnchorStyles)
        End Get
    End Property

    Public Shared ReadOnly Property textComments_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("textComments.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property textComments_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("textComments.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property textComments_MaxLength() As Integer
        Get
            Return CType(ResourceManager.GetObject("textComments.MaxLength", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property textComments_Multiline() As Boolean
        Get
            Return CType(ResourceManager.GetObject("textComments.Multiline", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property textComments_ScrollBars() As System.Windows.Forms.ScrollBars
        Get
            Return CType(ResourceManager.GetObject("textComments.ScrollBars", Culture),System.Windows.Forms.ScrollBars)
        End Get
    End Property

    Public Shared ReadOnly Property textComments_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("textComments.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property textComments_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("textComments.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property textComments_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("textComments.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property textTabSearchSize_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("textTabSearchSize.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property textTabSearchSize_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("textTabSearchSize.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property textTabSearchSize_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("textTabSearchSize.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property textTabSearchSize_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("textTabSearchSize.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property textTabSearchSize_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("textTabSearchSize.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property tmrSearch_TrayLocation() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("tmrSearch.TrayLocation", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("topRibbon.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("topRibbon.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("topRibbon.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("topRibbon.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("topRibbon.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_MaximizeRibbonText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.MaximizeRibbonText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_MinimizeRibbonText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.MinimizeRibbonText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatAddItemText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatAddItemText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatCustomizeMenuLabel() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatCustomizeMenuLabel", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatCustomizeText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatCustomizeText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogAddButton() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogAddButton", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogCancelButton() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogCancelButton", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogCaption() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogCaption", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogCategoriesLabel() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogCategoriesLabel", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogOkButton() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogOkButton", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogPlacementCheckbox() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogPlacementCheckbox", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatDialogRemoveButton() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatDialogRemoveButton", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatPlaceAboveRibbonText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatPlaceAboveRibbonText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatPlaceBelowRibbonText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatPlaceBelowRibbonText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_SystemText_QatRemoveItemText() As String
        Get
            Return ResourceManager.GetString("topRibbon.SystemText.QatRemoveItemText", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("topRibbon.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property topRibbon_Text() As String
        Get
            Return ResourceManager.GetString("topRibbon.Text", Culture)
        End Get
    End Property

    Public Shared ReadOnly Property trialBar_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("trialBar.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property trialBar_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("trialBar.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property trialBar_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("trialBar.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property trialBar_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("trialBar.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property trialBar_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("trialBar.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_Font() As System.Drawing.Font
        Get
            Return CType(ResourceManager.GetObject("txtCommand.Font", Culture),System.Drawing.Font)
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("txtCommand.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("txtCommand.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_MaxLength() As Integer
        Get
            Return CType(ResourceManager.GetObject("txtCommand.MaxLength", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_MinimumSize() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("txtCommand.MinimumSize", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_RightToLeft() As System.Windows.Forms.RightToLeft
        Get
            Return CType(ResourceManager.GetObject("txtCommand.RightToLeft", Culture),System.Windows.Forms.RightToLeft)
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("txtCommand.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property txtCommand_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("txtCommand.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property uhistorylist_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("uhistorylist.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property uhistorylist_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("uhistorylist.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property uhistorylist_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("uhistorylist.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property uhistorylist_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("uhistorylist.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property uhistorylist_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("uhistorylist.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property uhistorylist_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("uhistorylist.Visible", Culture),Boolean)
        End Get
    End Property

    Public Shared ReadOnly Property ulist_Dock() As System.Windows.Forms.DockStyle
        Get
            Return CType(ResourceManager.GetObject("ulist.Dock", Culture),System.Windows.Forms.DockStyle)
        End Get
    End Property

    Public Shared ReadOnly Property ulist_Location() As System.Drawing.Point
        Get
            Dim obj As Object = ResourceManager.GetObject("ulist.Location", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Point)
            Else
                Return CType(obj,System.Drawing.Point)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ulist_Margin() As System.Windows.Forms.Padding
        Get
            Dim obj As Object = ResourceManager.GetObject("ulist.Margin", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Windows.Forms.Padding)
            Else
                Return CType(obj,System.Windows.Forms.Padding)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ulist_Size() As System.Drawing.Size
        Get
            Dim obj As Object = ResourceManager.GetObject("ulist.Size", Culture)
            If (obj Is Nothing) Then
                Return CType(Nothing,System.Drawing.Size)
            Else
                Return CType(obj,System.Drawing.Size)
            End If
        End Get
    End Property

    Public Shared ReadOnly Property ulist_TabIndex() As Integer
        Get
            Return CType(ResourceManager.GetObject("ulist.TabIndex", Culture),Integer)
        End Get
    End Property

    Public Shared ReadOnly Property ulist_Visible() As Boolean
        Get
            Return CType(ResourceManager.GetObject("ulist.Visible", Culture),Boolean)
        End Get
    End Property
End Class
End Namespace
