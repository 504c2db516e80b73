Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace AlteRix
Public Module SmartyUtils

    ''' <summary>
    ''' Breaks the text between words so that no line is longer than width characters. A single
    ''' word longer than width keeps its own line whole.
    ''' </summary>
    Public Function WordWrap(text As String, width As Integer) As String
        If String.IsNullOrEmpty(text) OrElse width <= 0 Then Return text

        Dim result As New StringBuilder()
        Dim lineLength As Integer = 0
        For Each word In text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If lineLength > 0 AndAlso lineLength + 1 + word.Length > width Then
                result.Append(Environment.NewLine)
                lineLength = 0
            ElseIf lineLength > 0 Then
                result.Append(" "c)
                lineLength += 1
            End If
            result.Append(word)
            lineLength += word.Length
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' "True" in any case and "1" are True; anything else, empty or Nothing is False.
    ''' </summary>
    <Extension>
    Public Function ToBool(value As String) As Boolean
        If String.IsNullOrEmpty(value) Then Return False
        Return value.Trim() = "1" OrElse value.Trim().Equals("true", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Text that is not a whole number gives 0.
    ''' </summary>
    Public Function ToInt(value As String) As Integer
        Dim result As Integer
        Integer.TryParse(value, result)
        Return result
    End Function

    Public Function ToShort(value As String) As Short
        Dim result As Short
        Short.TryParse(value, result)
        Return result
    End Function

    <Extension>
    Public Function ContainsNoCase(text As String, value As String) As Boolean
        If text Is Nothing OrElse value Is Nothing Then Return False
        Return text.IndexOf(value, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

    ''' <summary>
    ''' A drive path such as "C:\Games" or a network path such as "\\server\share".
    ''' </summary>
    Public Function IsPath(value As String) As Boolean
        If String.IsNullOrEmpty(value) Then Return False
        Return (value.Length >= 3 AndAlso Char.IsLetter(value(0)) AndAlso value.Substring(1, 2) = ":\") OrElse value.StartsWith("\\")
    End Function

    Public Function IsGUID(value As String) As Boolean
        Dim result As Guid
        Return Not String.IsNullOrEmpty(value) AndAlso Guid.TryParse(value, result)
    End Function

    Public Function IsWebLink(value As String) As Boolean
        If String.IsNullOrEmpty(value) Then Return False
        Return value.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse value.StartsWith("https://", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function ObjectToString(value As Object) As String
        If value Is Nothing Then Return String.Empty
        Return value.ToString()
    End Function

    ''' <summary>
    ''' Centers the text in a field of totalWidth characters, the odd space going to the right.
    ''' </summary>
    Public Function PadBoth(text As String, totalWidth As Integer) As String
        If text Is Nothing Then text = String.Empty
        Return text.PadLeft(text.Length + (totalWidth - text.Length) \ 2).PadRight(totalWidth)
    End Function

    ''' <summary>
    ''' isPath True checks against the characters a path may not hold, False against those a file
    ''' name may not hold.
    ''' </summary>
    Public Function IsValidFileName(name As String, isPath As Boolean) As Boolean
        If String.IsNullOrEmpty(name) Then Return False
        Return name.IndexOfAny(If(isPath, Path.GetInvalidPathChars(), Path.GetInvalidFileNameChars())) < 0
    End Function

    Public Function RemoveInvalidChars(name As String, isPath As Boolean) As String
        If String.IsNullOrEmpty(name) Then Return name
        Dim invalidChars = If(isPath, Path.GetInvalidPathChars(), Path.GetInvalidFileNameChars())
        Return New String(name.Where(Function(c) Not invalidChars.Contains(c)).ToArray())
    End Function

End Module
End Namespace
