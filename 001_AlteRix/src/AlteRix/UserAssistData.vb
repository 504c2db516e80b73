' Holds one program-launch record: session, launch counts, last run time and a key, plus a file
' path from which the display name is derived. Assigning Path fills both Name and the stored path,
' so Name stays empty until a non-empty path is assigned, and null or empty assignments leave both
' untouched.
Namespace AlteRix
Public Class UserAssistData

#Region "Public properties"
    Public ReadOnly Property Name() As String = String.Empty
    Public Property Key As String
    Public Property SessionId As Integer
    Public Property LaunchCount As Integer
    Public Property TotalLaunchCount As Integer

#Region "File path"
    Private _path As String
    Public Property Path As String
        Get
            Return _path
        End Get
        Set(value As String)
            If Not String.IsNullOrEmpty(value) Then
                Try
                    ' Name is set before the path is resolved, so if resolution throws, Name
                    ' changes while the old path stays; these Replace calls are case-sensitive and
                    ' remove ".lnk" or ".exe" wherever they occur in the name.
                    _Name = SmartyFiles.GetFileName(value, False).Replace(".lnk", String.Empty).Replace(".exe", String.Empty)
                    If value.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase) Then
                        _path = SmartyFiles.GetTargetPath(value, "")
                    Else
                        _path = SmartyFiles.GetPath(value, False)
                    End If
                Catch ex As Exception
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                    ErrorHandling.ErrorLog.Write("PATH:" & value)
                End Try
            End If
        End Set
    End Property
#End Region
    Public Property LastRun As DateTime
#End Region

#Region "Public methods"
    Public Overrides Function ToString() As String
        Return $"{Name}, {Path}, {LastRun}, {LaunchCount}, {TotalLaunchCount}, {Key}"
    End Function
#End Region

End Class
End Namespace
