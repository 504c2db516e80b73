' Reads and writes an INI file through the Windows profile functions in kernel32, bound to the one
' path given at construction. The constructor makes sure the file exists. Every other method
' passes the stored path to a profile call and turns its return into a string, a list or a success
' flag. GetKeys builds on ReadSection, which returns the raw section text separated by nulls.
Imports System.IO
Imports System.Linq
Imports System.Text

Namespace FunctionClasses
Public Class IniFile

    Private filePath As String

    ''' <summary>
    ''' When no file exists, creates an empty one starting with a UTF-16 little-endian byte-order
    ''' mark, so the profile functions store Unicode text in it. An existing file is left as it is.
    ''' </summary>
    Public Sub New(ByVal path As String)
        filePath = path
        If Not System.IO.File.Exists(filePath) Then
            Using sw As StreamWriter = New StreamWriter(path, True, New UnicodeEncoding(False, True))
                sw.Close()
            End Using
        End If
    End Sub

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringW" (
    ByVal lpAppName As String,
    ByVal lpKeyName As String,
    ByVal lpDefault As String,
    ByVal lpReturnedString As StringBuilder,
    ByVal nSize As Integer,
    ByVal lpFileName As String) As Integer

    Private Declare Auto Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringW" (
    ByVal sSection As String,
    ByVal sKey As String,
    ByVal sValue As String,
    ByVal sFilePath As String) As Integer

    Private Declare Auto Function WritePrivateProfileSection Lib "kernel32.dll" Alias "WritePrivateProfileSectionW" (
    ByVal lpAppName As String,
    ByVal lpString As String,
    ByVal lpFileName As String) As Integer

    Private Declare Auto Function GetPrivateProfileSection Lib "kernel32.dll" Alias "GetPrivateProfileSectionW" (ByVal aplicação As String, ByVal chave As String, ByVal ValorMax As Integer, ByVal Value As String) As Short


    ''' <summary>
    ''' A Nothing value makes WritePrivateProfileString delete the key; a nonzero return is reported
    ''' as True.
    ''' </summary>
    Public Function DeleteKey(section As String, key As String) As Boolean
        Dim J As String = Nothing
        Dim Lg As Integer = WritePrivateProfileString(section, key, J, filePath)
        Return (Lg <> 0)
    End Function

    Public Function DeleteSection(section As String) As Boolean
        Dim DT As String = Nothing
        Dim Lg As Integer = WritePrivateProfileSection(section, DT, filePath)
        Return (Lg <> 0)
    End Function

    Public Function ReadValue(section As String, key As String) As String
        Dim sb As New StringBuilder(1024)
        Dim length As Integer
        Dim defaultValue As [String] = ""
        ' Values longer than the 1024-character buffer come back truncated. A missing key yields
        ' the empty default and so String.Empty.
        length = GetPrivateProfileString(section, key, defaultValue, sb, sb.Capacity, filePath)
        If length > 0 Then
            Return sb.ToString(0, length)
        Else
            Return [String].Empty
        End If
    End Function

    Public Function ReadSection(section As String) As String
        ' The API fills this 2024-character buffer with key=value entries, each ended by a null,
        ' and returns the count of characters copied.
        Dim buffer As String = Space(2024)

        Dim wLG As Integer = GetPrivateProfileSection(section, buffer, buffer.Length, filePath)

        If (wLG <= 0) Then
            Return String.Empty
        End If

        Return buffer.Substring(0, wLG)
    End Function

    Public Function GetKeys(section As String) As List(Of String)
        Dim sections As New List(Of String)()
        Dim sectionNames As String = ReadSection(section)
        If String.IsNullOrEmpty(sectionNames) Then
            Return sections
        End If
        ' Section text "a=1\0b=2\0" splits into "a=1" and "b=2", giving the keys a and b. An entry
        ' with no = is kept whole.
        Dim namesAndValues() As String = sectionNames.Split(New String() {Chr(0)}, StringSplitOptions.RemoveEmptyEntries)
        sections.AddRange(namesAndValues.Select(Function(value) value.Split("="c)).Select(Function(valueData) valueData(0)))
        Return sections
    End Function

    Public Sub WriteValue(section As String, key As String, vl As String)

        ' The value is written as given; the return value is not checked.
        WritePrivateProfileString(section, key, vl, filePath)
    End Sub


End Class
End Namespace
