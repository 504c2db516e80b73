' Splash form that loads the settings and tints its picture box with the stored base colour. If
' four saved bounds of the uninstall window are present and the saved point lies on a screen, it
' centres itself over those bounds. It is shown without taking focus.
Imports SmartyApp

Namespace AlteRix
Public NotInheritable Class SplashScreen

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' InitSettings runs first, because the GetSetting calls below read what it loads.
        Try
            ' Initialise Settings
            SmartySettings.InitSettings()

            Dim currentBaseTint = SmartyUtils.ToInt(SmartySettings.GetSetting(SmartySettings.SettingScope.Current,
                                                                              "MetroStyleTintBase"))
            ' A value of 0 keeps the designer colour; any other integer is used as an ARGB colour.
            If currentBaseTint <> 0 Then
                Me.PictureBox1.BackColor = Color.FromArgb(currentBaseTint)
            End If

            ' Initialise last window location
            Dim lastPosX = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "FrmUninstall_X")
            Dim lastPosY = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "FrmUninstall_Y")
            Dim lastPosW = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "FrmUninstall_Width")
            Dim lastPosH = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "FrmUninstall_Height")
            ' All four values are required; if any is missing, the form keeps its default
            ' position.
            If Not String.IsNullOrEmpty(lastPosX) AndAlso _
                Not String.IsNullOrEmpty(lastPosY) AndAlso _
                Not String.IsNullOrEmpty(lastPosW) AndAlso _
                Not String.IsNullOrEmpty(lastPosH) Then

                Dim lastPosSplash As New Point(SmartyUtils.ToInt(lastPosX), _
                                               SmartyUtils.ToInt(lastPosY))

                Dim currentScreen As Screen = Screen.FromPoint(lastPosSplash)
                ' Screen.FromPoint returns the nearest screen even for a point outside every
                ' screen, so Contains rejects positions left behind by a removed monitor.
                If currentScreen IsNot Nothing AndAlso currentScreen.Bounds.Contains(lastPosSplash) Then
                    ' Aligns the two centres: with X 100, saved width 800 and splash width 400,
                    ' posX = 100 + 400 − 200 = 300.
                    Dim posX As Double = lastPosSplash.X + (SmartyUtils.ToInt(lastPosW) / 2) - (Me.Width / 2)
                    Dim posY As Double = lastPosSplash.Y + (SmartyUtils.ToInt(lastPosH) / 2) - (Me.Height / 2)

                    Me.Location = New Point(CInt(posX), CInt(posY))
                End If
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        ' Set after the Try, so the icon is applied even when loading the settings fails.
        Me.Icon = My.Resources.smarty
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            ' Lets the splash appear without taking focus from the window that is active.
            Return True
        End Get
    End Property
End Class
End Namespace
