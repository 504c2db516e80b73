' Keeps per-application comment text in an INI file, keyed by app id under the Comments section,
' turning line breaks into "|" on save and back on read so multi-line text fits one value.
Imports SmartyApp
Imports AlteRix.Library

Namespace AlteRix
Public Module CommentsRepository

    Private ReadOnly iniCommepst As SmartyIni = New SmartyIni(SmartySettings.CommentsFile)

    Public Sub SaveComment(appId As String, comments As String)
        Dim txt As String = comments.Replace(Environment.NewLine, "|")
        iniCommepst.WriteString("Comments", appId, txt)
    End Sub

    Public Function GetComment(appId As String) As String
        Dim txt As String = iniCommepst.GetValue("Comments", appId)

        ' Null or empty values go back unchanged.
        If String.IsNullOrEmpty(txt) Then Return txt

        Return txt.Replace("|", Environment.NewLine)
    End Function

End Module
End Namespace
