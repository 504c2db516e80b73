Imports Smarty
Imports Smarty.Tools
Imports Pelletix
Imports Pelletix.Tools
Imports System.IO
Imports Smarty.Win32

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB

  ''' <summary>
  ''' Name is never set directly; it is derived whenever Path is assigned a non-empty value.
  ''' </summary>
  Public Class StartupEntry

    Private _name As String
    Public ReadOnly Property Name As String
      Get
        Return _name
      End Get
    End Property

    Public Property Parameter As String

    Public Property Id As Integer

    Public Property Location As Integer

    Public Property StartupItemType As Integer

    Private _path As String
    Public Property Path As String
      Get
        Return _path
      End Get
      Set(value As String)
        ' Null or empty assignments are ignored, so the previous name and path are kept.
        If Not String.IsNullOrEmpty(value) Then
          Try
            ' Replace is case-sensitive and removes every occurrence, so ".LNK" stays in the name.
            _name = value.GetLowerPart(False).Replace(".lnk", String.Empty).Replace(".exe", String.Empty)
            If value.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase) Then
              ' Shortcuts store their resolved target, not the .lnk file itself.
              _path = ResolveShortcut(value, "")
            Else
              _path = CleanFilePath(value, False)
            End If
          Catch ex As Exception
            ' If resolving throws, _name may already hold the new value while _path keeps the old
            ' one.
            ExceptionLogger.Handle(ex)
            ExceptionLogger.Log("PATH:" & value)
          End Try
        End If
      End Set
    End Property

    Public Property TimeLastModified As Date

    Public Sub New()
      ' Starts empty so Name is not Nothing before Path is assigned.
      _name = String.Empty
    End Sub

    Public Overrides Function ToString() As String
      Return String.Format("{0}, {1}, {2}, {3}, {4}, {5}", Name, Path, TimeLastModified, Location, StartupItemType, Parameter)
    End Function

  End Class

End Namespace
