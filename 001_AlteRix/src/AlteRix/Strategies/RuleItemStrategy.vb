' Reads and writes a Windows INI file through the kernel32 private profile functions, using the
' path fixed at construction. The constructor creates a missing file as UTF-16 with a byte order
' mark, so the profile functions treat it as Unicode. Deletes pass a null string to the write
' functions. Reads copy into fixed-size buffers and cut the result to the character count that the
' function returns.
Imports System.Text
Imports AlteRix.Consumers

Namespace AlteRix.Strategies
    Public Class RuleItemStrategy

        Private Declare Auto Function GetPrivateProfileStringW Lib "kernel32" (ByVal lpApplicationName As String,
            ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder,
            ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Private Declare Auto Function WritePrivateProfileStringW Lib "kernel32" (ByVal lpApplicationName As String,
            ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

        Private Declare Auto Function WritePrivateProfileSectionW Lib "kernel32.dll" (ByVal lpAppName As String,
            ByVal lpString As String, ByVal lpFileName As String) As Integer
        Private Declare Auto Function GetPrivateProfileSectionW Lib "kernel32.dll" (ByVal lpAppName As String,
            ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Short

        Private ReadOnly _event As String

        Public Sub New(ByVal filename As String)
            _event = filename
            If Not System.IO.File.Exists(_event) Then
                Using W As New System.IO.StreamWriter(filename, True, New System.Text.UnicodeEncoding(False, True))
                    W.Close()
                End Using
            End If
        End Sub

        Public Function DeleteKey(ByVal section As String, ByVal key As String) As Boolean
            ' A null value, unlike an empty string, removes the key, and a nonzero return means
            ' success.
            Return WritePrivateProfileStringW(section, key, vbNullString, _event) <> 0
        End Function

        Public Function DeleteSection(ByVal section As String) As Boolean
            ' A null section body removes the whole section together with its keys.
            Return WritePrivateProfileSectionW(section, vbNullString, _event) <> 0
        End Function

        Public Function GetValue(ByVal section As String, ByVal key As String) As String
            Dim lngSize As Integer
            Dim strReturn As StringBuilder
            Dim strDefault As String

            strReturn = New StringBuilder(1024)
            strDefault = ""
            ' The return value counts the copied characters without the terminator. A missing key
            ' gives the empty default and 0, and a value longer than the 1024-character buffer
            ' comes back cut short. For a stored value abc the count is 3.
            lngSize = GetPrivateProfileStringW(section, key, strDefault, strReturn, strReturn.Capacity, _event)

            If lngSize > 0 Then
                GetValue = strReturn.ToString(0, lngSize)
            Else
                GetValue = String.Empty
            End If
        End Function

        Public Function GetSectionRaw(ByVal sectionName As String) As String
            Dim value As String = Space(2024)
            Dim length As Integer = value.Length
            ' The 2024-space buffer is filled with key=value pairs, each ended by a null
            ' character. For pairs a=1 and b=2, n is 8 and those 8 characters are kept.
            Dim n As Integer = GetPrivateProfileSectionW(sectionName, value, length, _event)
            If n <= 0 Then
                Return String.Empty
            Else
                Return value.Substring(0, n)
            End If
        End Function

        Public Function GetKeyNames(sectionName As String) As List(Of String)
            GetKeyNames = New List(Of String)
            Dim rawString As String = GetSectionRaw(sectionName)
            If String.IsNullOrEmpty(rawString) Then
                Exit Function
            End If
            ' Splitting on nulls with empty entries removed drops the terminators, and taking the
            ' text before the first = turns a=1 and b=2 into a and b. An empty section gives an
            ' empty list, not Nothing.
            Dim lines As String() = rawString.Split(New String() {vbNullChar}, StringSplitOptions.RemoveEmptyEntries)
            GetKeyNames.AddRange(lines.Select(Function(value As String) value.Split("="c)).Select(Function(valueData As String()) valueData(0)))
        End Function

        ''' <summary>
        ''' WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        ''' </summary>
        ''' <param name="sectionName">section name</param>
        ''' <param name="key">object name</param>
        ''' <param name="value">value of object</param>
        ''' <remarks>WritePrivateProfileString</remarks>
        Public Sub WriteString(ByVal sectionName As String, ByVal key As String, ByVal value As String)
            ' The return code is ignored, and the call creates the section and key if they are
            ' missing.
            Call WritePrivateProfileStringW(sectionName, key, value, _event)
        End Sub

    End Class


End Namespace
