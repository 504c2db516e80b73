' Splash form that reloads settings on load and, when the stored tint base is non-zero, uses it as
' the ARGB back colour of its picture box.
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Public NotInheritable Class SplashScreen
    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
    End Sub


    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SettingsManager.Reload()
            Dim r As Integer = SafeConvert.ToInteger(SettingsManager.GetValue(SettingsManager.SettingKey.METRO_STYLE_TINT_BASE, "MetroStyleTintBase"))
            If r <> 0 Then

                PictureBox1.BackColor = Color.FromArgb(r)

            End If

        Catch ex As Exception
            ExceptionHandler.Handle(ex) 'No biggie
        End Try
        ' This sits outside the Try, so the icon is set even if reading the settings fails.
        Me.Icon = My.Resources.smarty3d
    End Sub


    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

End Class
End Namespace
