Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class FrmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents labelTo As DevComponents.DotNetBar.LabelX
    Public WithEvents labelTranslator As DevComponents.DotNetBar.LabelX
    Public WithEvents lableLanguage As DevComponents.DotNetBar.LabelX
    Public WithEvents labelOs As DevComponents.DotNetBar.LabelX
    Public WithEvents labelTitle As DevComponents.DotNetBar.LabelX
    Public WithEvents labelCopyrights As DevComponents.DotNetBar.LabelX

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAbout))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelTo = New DevComponents.DotNetBar.LabelX()
        Me.labelTranslator = New DevComponents.DotNetBar.LabelX()
        Me.lableLanguage = New DevComponents.DotNetBar.LabelX()
        Me.labelOs = New DevComponents.DotNetBar.LabelX()
        Me.labelTitle = New DevComponents.DotNetBar.LabelX()
        Me.labelCopyrights = New DevComponents.DotNetBar.LabelX()
        Me.cmdOK = New DevComponents.DotNetBar.ButtonX()
        Me.labelLink = New System.Windows.Forms.LinkLabel()
        Me.textLegal = New DevComponents.DotNetBar.Controls.RichTextBoxEx()
        Me.ReflectionImage1 = New System.Windows.Forms.PictureBox()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        CType(Me.ReflectionImage1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelTo
        '
        resources.ApplyResources(Me.labelTo, "labelTo")
        Me.labelTo.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelTo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTo.ForeColor = System.Drawing.Color.Black
        Me.labelTo.Name = "labelTo"
        Me.labelTo.Symbol = ChrW(&HF007)
        '
        'labelTranslator
        '
        resources.ApplyResources(Me.labelTranslator, "labelTranslator")
        Me.labelTranslator.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelTranslator.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTranslator.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTranslator.ForeColor = System.Drawing.Color.Black
        Me.labelTranslator.Name = "labelTranslator"
        Me.labelTranslator.Symbol = ChrW(&HF086)
        '
        'lableLanguage
        '
        resources.ApplyResources(Me.lableLanguage, "lableLanguage")
        Me.lableLanguage.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.lableLanguage.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lableLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lableLanguage.ForeColor = System.Drawing.Color.Black
        Me.lableLanguage.Name = "lableLanguage"
        Me.lableLanguage.Symbol = ChrW(&HF0AC)
        '
        'labelOs
        '
        resources.ApplyResources(Me.labelOs, "labelOs")
        Me.labelOs.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelOs.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelOs.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelOs.ForeColor = System.Drawing.Color.Black
        Me.labelOs.Name = "labelOs"
        Me.labelOs.Symbol = ChrW(&HF009)
        '
        'labelTitle
        '
        resources.ApplyResources(Me.labelTitle, "labelTitle")
        Me.labelTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(207, Byte), Integer))
        '
        '
        '
        Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTitle.ForeColor = System.Drawing.Color.White
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.PaddingRight = 10
        Me.labelTitle.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'labelCopyrights
        '
        resources.ApplyResources(Me.labelCopyrights, "labelCopyrights")
        Me.labelCopyrights.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelCopyrights.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelCopyrights.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelCopyrights.ForeColor = System.Drawing.Color.Black
        Me.labelCopyrights.Name = "labelCopyrights"
        Me.labelCopyrights.Symbol = ChrW(&HF1F9)
        Me.labelCopyrights.SymbolSize = 15.0!
        '
        'cmdOK
        '
        Me.cmdOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.cmdOK.Symbol = ChrW(&HF00C)
        Me.cmdOK.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'labelLink
        '
        resources.ApplyResources(Me.labelLink, "labelLink")
        Me.labelLink.Name = "labelLink"
        Me.labelLink.TabStop = True
        '
        'textLegal
        '
        resources.ApplyResources(Me.textLegal, "textLegal")
        Me.textLegal.BackColorRichTextBox = System.Drawing.Color.White
        '
        '
        '
        Me.textLegal.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.textLegal.BackgroundStyle.Class = "RichTextBoxBorder"
        Me.textLegal.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textLegal.Name = "textLegal"
        Me.textLegal.ReadOnly = True
        Me.textLegal.Rtf = "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fcharset0 Segoe UI;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\viewkind4\uc1\pard\lang1033\" & _
    "f0\fs18 EULA\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ReflectionImage1
        '
        resources.ApplyResources(Me.ReflectionImage1, "ReflectionImage1")
        Me.ReflectionImage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ReflectionImage1.Image = Global.My.Resources.Resources.splashlogo_white
        Me.ReflectionImage1.Name = "ReflectionImage1"
        Me.ReflectionImage1.TabStop = False
        '
        'LabelX1
        '
        resources.ApplyResources(Me.LabelX1, "LabelX1")
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelX1.ForeColor = System.Drawing.Color.Black
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Symbol = ChrW(&HF0A3)
        Me.LabelX1.SymbolSize = 15.0!
        '
        'FrmAbout
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.ReflectionImage1)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.labelTitle)
        Me.Controls.Add(Me.textLegal)
        Me.Controls.Add(Me.labelLink)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.labelTo)
        Me.Controls.Add(Me.labelTranslator)
        Me.Controls.Add(Me.lableLanguage)
        Me.Controls.Add(Me.labelOs)
        Me.Controls.Add(Me.labelCopyrights)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAbout"
        CType(Me.ReflectionImage1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents labelLink As System.Windows.Forms.LinkLabel
    Friend WithEvents textLegal As DevComponents.DotNetBar.Controls.RichTextBoxEx
    Friend WithEvents ReflectionImage1 As System.Windows.Forms.PictureBox
    Public WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
End Class
End Namespace
