' Reads, writes and deletes entries of one INI file through the Win32 private-profile functions in
' kernel32, with the file path fixed when the object is built. The constructor makes sure the file
' exists. The getters fill fixed-size buffers and trim them to the character count the API
' returns. GetKeyNames builds on GetSectionRaw by splitting its null-separated key=value entries.
Imports System.IO
Imports System.Text

Namespace AlteRix.Library

    Public Class SmartyIni
        Private iniFile As String

        Public Sub New(filename As String)
            iniFile = filename

            ' A missing file is created empty through a UTF-16 little-endian writer with a byte
            ' order mark, so the profile functions find a Unicode file instead of treating it as
            ' ANSI text.
            If Not File.Exists(iniFile) Then
                Using sw As StreamWriter = New StreamWriter(filename, True, New UnicodeEncoding(False, True))
                    sw.Close()
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Passing Nothing as the value makes the API remove the key; a nonzero return means
        ''' success.
        ''' </summary>
        Public Function DeleteKey(section As String, key As String) As Boolean
            Return WritePrivateProfileStringW(section, key, Nothing, iniFile) <> 0
        End Function

        ''' <summary>
        ''' Passing Nothing as the section body removes the whole section with all its keys.
        ''' </summary>
        Public Function DeleteSection(section As String) As Boolean
            Return WritePrivateProfileSectionW(section, Nothing, iniFile) <> 0
        End Function

        Public Function GetValue(section As String, key As String) As String
            Dim value As String
            Dim temp = New StringBuilder(1024)

            Dim defaultValue As String = ""

            ' A missing key yields the empty default, and values longer than the 1024-character
            ' buffer come back truncated.
            Dim charCount As Integer = GetPrivateProfileStringW(section, key, defaultValue, temp, temp.Capacity, iniFile)

            If charCount > 0 Then
                value = temp.ToString(0, charCount)
            Else
                value = String.Empty
            End If

            Return value
        End Function

        Public Function GetSectionRaw(sectionName As String) As String
            Dim pReturnedString = Space$(2024)
            ' The section comes back as key=value entries separated by null characters, limited by
            ' the 2024-character buffer.
            Dim charCount As Integer = GetPrivateProfileSectionW(sectionName, pReturnedString, pReturnedString.Length, iniFile)
            If charCount <= 0 Then
                Return String.Empty
            Else
                Return pReturnedString.Substring(0, charCount)
            End If
        End Function

        Public Function GetKeyNames(sectionName As String) As List(Of String)
            Dim values As New List(Of String)
            Dim valuesRaw As String = GetSectionRaw(sectionName)

            If String.IsNullOrEmpty(valuesRaw) Then
                Return values
            End If

            ' For example, a=1, null, b=2, null, null splits into a=1 and b=2, and the text before
            ' the first '=' then gives a and b; an entry without '=' is kept whole.
            Dim valuesProccess As String() = valuesRaw.Split(New String() {vbNullChar}, StringSplitOptions.RemoveEmptyEntries)
            values.AddRange(From value In valuesProccess Select valueData = value.Split("="c) Select valueData(0))

            Return values
        End Function

        Public Sub WriteString(sectionName As String, key As String, value As String)
            ' The API result is discarded, so a failed write is not reported.
            WritePrivateProfileStringW(sectionName, key, value, iniFile)
        End Sub

        Private Declare Auto Function GetPrivateProfileStringW Lib "kernel32" (lpApplicationName As String,
            lpKeyName As String, lpDefault As String, lpReturnedString As StringBuilder,
            nSize As Integer, lpFileName As String) As Integer

        <Runtime.InteropServices.DllImport("kernel32", CharSet:=Runtime.InteropServices.CharSet.Auto)>
        Private Shared Function WritePrivateProfileStringW(lpApplicationName As String, lpKeyName As String, lpString As String, lpFileName As String) As Integer
        End Function

        <Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto)>
        Private Shared Function WritePrivateProfileSectionW(lpAppName As String, lpString As String, lpFileName As String) As Integer
        End Function

        Private Declare Auto Function GetPrivateProfileSectionW Lib "kernel32.dll" (lpAppName As String, lpReturnedString As String, nSize As Integer, lpFileName As String) As Short
    End Class


End Namespace
