' A form shown without taking focus that, on load, reads stored general settings to tint its
' picture box and to center itself on the rectangle saved for the uninstall window. Any failure
' while reading settings or positioning is reported, and the form keeps its default look and
' position; the icon is set afterwards in either case.
Imports System.Drawing
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Strategies

Namespace AlteRix.Consumers
Public NotInheritable Class ItemSingletonConsumer
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ServiceCollectionDescriptor.InitSettings()

            Dim tintBase As Integer = MappingItemStrategy.ToInt(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "MetroStyleTintBase"))
            ' A stored tint of 0 leaves the designer colour unchanged.
            If tintBase <> 0 Then PictureBox1.BackColor = Color.FromArgb(tintBase)

            Dim FrmUninstall_X = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "FrmUninstall_X")
            Dim FrmUninstall_Y = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "FrmUninstall_Y")
            Dim FrmUninstall_Width = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "FrmUninstall_Width")
            Dim FrmUninstall_Height = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "FrmUninstall_Height")

            ' The form moves only when all four values are present and the saved top-left corner
            ' lies on a screen.
            If Not String.IsNullOrEmpty(FrmUninstall_X) AndAlso Not String.IsNullOrEmpty(FrmUninstall_Y) AndAlso Not String.IsNullOrEmpty(FrmUninstall_Width) AndAlso Not String.IsNullOrEmpty(FrmUninstall_Height) Then
                Dim point As New Point(MappingItemStrategy.ToInt(FrmUninstall_X), MappingItemStrategy.ToInt(FrmUninstall_Y))
                Dim rect = Screen.FromPoint(point)
                ' Centers the form over the saved rectangle: with X 100, a saved width of 800 and
                ' this form 400 wide, the new left edge is 100 + 400 - 200 = 300.
                If rect IsNot Nothing AndAlso rect.Bounds.Contains(point) Then Me.Location = New Point(CInt(point.X + MappingItemStrategy.ToInt(FrmUninstall_Width) / 2 - Me.Width / 2), CInt(point.Y + MappingItemStrategy.ToInt(FrmUninstall_Height) / 2 - Me.Height / 2))
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Me.Icon = My.Resources.smarty3d
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property
End Class
End Namespace
