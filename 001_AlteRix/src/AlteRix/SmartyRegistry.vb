' Wraps the Win32 registry functions from advapi32 in shared helpers that open a key by root and
' path, then read, write, test, enumerate or delete keys and values. Most helpers log exceptions
' through ErrorHandling.ErrorLog and return False, an empty value or a default instead of
' throwing. Higher-level calls build on lower ones: SetRegValue goes through KeyExists, CreateKey
' and SetValueEx, and the delete helpers rely on EnumRegKeys and EnumRegValues, which turn the
' EnumerateSections and EnumerateValues iterators into lists. Each call opens and closes its own
' handle, while two pieces of shared state span all calls: x64BitMode alters every access mask,
' and LastValueType records the type of the last value read.
Imports System.Text
Imports System.Runtime.InteropServices

Namespace AlteRix
Public Class SmartyRegistry

    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, since every member is
    ''' shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Opens the key for reading and reports whether RegOpenKeyEx returned 0; the handle is closed
    ''' at once, so nothing stays open. result starts at -1, so an exception during the open counts
    ''' as the key being absent.
    ''' </summary>
    Public Shared Function KeyExists(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
        Dim pHandle As New IntPtr()
        Dim result As Integer = -1

        Try
            result = RegOpenKeyEx(HKEY, SubKey, 0, If(x64BitMode, &H101, 1), pHandle)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            If pHandle <> IntPtr.Zero Then
                RegCloseKey(pHandle)
            End If
        End Try

        Return (result = 0)

    End Function

    ''' <summary>
    ''' Deletes only the named key itself, in the view chosen by x64BitMode, and returns True only
    ''' on a zero return code; an exception is logged and gives False.
    ''' </summary>
    Public Shared Function DeleteKey(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
        Dim result As Integer
        Try
            ' RegDeleteKeyEx fails for a key that still has subkeys, so use DeleteKeyWithSubKeys for
            ' those.
            result = RegDeleteKeyEx(HKEY, SubKey, If(x64BitMode, &H100, 0), 0)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return False
        End Try
        Return (result = 0)
    End Function

    ''' <summary>
    ''' Deletes one value, then prunes the key and its empty ancestors. Example: for "Software\A\B",
    ''' after the value goes, B is deleted if it has no values and no subkeys; then "Software\A" is
    ''' checked and deleted if it is also empty, and so on upward until a parent still holds
    ''' something. If B still has content, nothing else is touched.
    ''' </summary>
    Public Shared Sub RemoveValueAndKeyIfEmpty(ByVal HKEY As RegistryClasses, SubKey As String, ValueName As String)
        Try
            DeleteValue(HKEY, SubKey, ValueName)
            If Not HasValues(HKEY, SubKey) AndAlso Not HasKeys(HKEY, SubKey) Then
                DeleteKeyWithSubKeys(HKEY, SubKey)
            Else
                Return
            End If
            ' Cuts the last path segment to get the parent, so "Software\A\B" becomes
            ' "Software\A". When no backslash is left, LastIndexOf gives -1 and Substring throws;
            ' the catch logs it and the walk ends there.
            SubKey = SubKey.Substring(0, SubKey.LastIndexOf("\", StringComparison.Ordinal))
            ' HasValues and HasKeys both report False for a key that cannot be opened, so
            ' KeyExists is what stops the climb at a missing parent.
            While (Not HasValues(HKEY, SubKey) AndAlso Not HasKeys(HKEY, SubKey) AndAlso KeyExists(HKEY, SubKey))
                DeleteKeyWithSubKeys(HKEY, SubKey)
                SubKey = SubKey.Substring(0, SubKey.LastIndexOf("\", StringComparison.Ordinal))
            End While
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' True only when EnumRegKeys lists at least one subkey; a missing or unreadable key yields an
    ''' empty list and so False. The list is cleared in Finally, after its count has been read.
    ''' </summary>
    Public Shared Function HasKeys(hkey As RegistryClasses, subKey As String) As Boolean
        Dim subKeys As List(Of String) = Nothing
        Try
            subKeys = EnumRegKeys(hkey, subKey)
            If (subKeys IsNot Nothing) Then
                If subKeys.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return False
        Finally
            If (subKeys IsNot Nothing) Then subKeys.Clear()
        End Try
    End Function

    ''' <summary>
    ''' Counts value names from EnumRegValues; both a Nothing result (returned after a logged
    ''' failure) and an exception leave vals at 0, giving False.
    ''' </summary>
    Public Shared Function HasValues(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
        Dim vals = 0
        Try
            Dim items = EnumRegValues(HKEY, SubKey)
            If (items Is Nothing) Then
                Return False
            End If
            vals = items.Count
            items.Clear()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return vals > 0
    End Function

    ''' <summary>
    ''' Opens the key with the write mask and deletes one value. The result is the open's code if
    ''' the open failed, otherwise RegDeleteValue's code, so a missing key or a missing value both
    ''' give False.
    ''' </summary>
    Public Shared Function DeleteValue(ByVal hkey As RegistryClasses, ByVal subKey As String, ByVal valueName As String) As Boolean
        Dim result As Integer
        Dim keyHandle As IntPtr
        Try
            result = RegOpenKeyEx(hkey, subKey, 0, If(x64BitMode, &H13F, &H3F), keyHandle)
            If (result = 0) Then
                result = RegDeleteValue(keyHandle, valueName)
            End If
            If keyHandle <> IntPtr.Zero Then
                RegCloseKey(keyHandle)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return (result = 0)
    End Function

    ''' <summary>
    ''' Materializes EnumerateValues into a list, which also runs the iterator to its end so its key
    ''' handle gets closed. Thread aborts are not logged, and under .NET Framework the runtime
    ''' re-raises them after the catch. Other failures return Nothing, unlike EnumRegKeys, which
    ''' returns an empty list.
    ''' </summary>
    Public Shared Function EnumRegValues(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As List(Of String)

        Try
            Return EnumerateValues(HKEY, SubKey).ToList()
        Catch tae As Threading.ThreadAbortException
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Same as EnumRegValues but for subkey names, and it returns an empty list on failure, so
    ''' callers can loop without a null check. Because the whole list is built before it is
    ''' returned, DeleteSubkeys can delete entries while looping without shifting the enumeration
    ''' indexes.
    ''' </summary>
    Public Shared Function EnumRegKeys(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As List(Of String)

        Try
            Return EnumerateSections(HKEY, SubKey).ToList()
        Catch tae As Threading.ThreadAbortException
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return New List(Of String)
    End Function

    ''' <summary>
    ''' Creates the key path when needed, opens it for writing, then writes through SetValueEx.
    ''' result starts at -1, so any exception gives False, and a failed open returns False before
    ''' any write. True means the native set call returned 0.
    ''' </summary>
    Public Shared Function SetRegValue(hkey As RegistryClasses, subKey As String, valueName As String, valueSetting As Object, Optional ByVal valueType As RegistryTypes = RegistryTypes.REG_SZ) As Boolean
        Dim result As Integer = -1
        Dim keyHandle As IntPtr
        Try
            'Create the Key if not present
            If Not KeyExists(hkey, subKey) Then CreateKey(hkey, subKey)
            'Open the key
            result = RegOpenKeyEx(hkey, subKey, 0, If(x64BitMode, &H13F, &H3F), keyHandle)
            If result <> 0 Then
                Return False
            End If
            'Set the value
            result = SetValueEx(keyHandle, valueName, valueType, valueSetting)
            If keyHandle <> IntPtr.Zero Then
                RegCloseKey(keyHandle)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return (result = 0)
    End Function

    ''' <summary>
    ''' Gives the byte count of a string plus its null terminator. Example: "abc" with a 2-byte
    ''' system char size gives (3 + 1) * 2 = 8 bytes, the size RegSetValueEx is told to write.
    ''' </summary>
    Private Shared Function GetStringLength(ByVal text As String) As Integer
        Return (text.Length + 1) * Marshal.SystemDefaultCharSize
    End Function

    'Writes the value in the form that matches its registry type
    Private Shared Function SetValueEx( _
                                        ByVal HKEY As IntPtr, _
                                        ByVal ValueName As String, _
                                        ByVal ValueType As RegistryTypes, _
                                        ByVal ValueSetting As Object) As Integer
        ' Stays -1 for types not listed in the Select Case, such as REG_NONE or REG_LINK, so
        ' SetRegValue reports False for them.
        Dim result As Integer = -1
        Try
            Select Case ValueType
                Case RegistryTypes.REG_SZ
                    Dim sValue As String = ValueSetting.ToString
                    result = RegSetValueEx(HKEY, ValueName, 0, ValueType, sValue, GetStringLength(sValue))
                Case RegistryTypes.REG_MULTI_SZ
                    Dim sValue As String = ValueSetting.ToString
                    ' A multi-string value needs its items separated by nulls and ending in a
                    ' double null. One null is appended here and the marshaled string adds its own
                    ' terminator. Example: "a" & vbNullChar & "b" becomes 4 chars, and
                    ' GetStringLength yields (4 + 1) * 2 = 10 bytes.
                    If Not sValue.EndsWith(vbNullChar, StringComparison.Ordinal) Then sValue &= vbNullChar
                    result = RegSetValueEx(HKEY, ValueName, 0, ValueType, sValue, GetStringLength(sValue))
                Case RegistryTypes.REG_EXPAND_SZ
                    Dim sValue As String = ValueSetting.ToString
                    result = RegSetValueEx(HKEY, ValueName, 0, ValueType, sValue, GetStringLength(sValue))
                Case RegistryTypes.REG_DWORD
                    ' The Long is passed by reference and cbData limits the write to its first 4
                    ' bytes, which on little-endian Windows are its low 32 bits; 5 is stored as 05
                    ' 00 00 00. CLng throws for a non-numeric setting, and the catch logs it.
                    result = RegSetValueExLong(HKEY, ValueName, 0, ValueType, CLng(ValueSetting), 4)
                Case RegistryTypes.REG_QWORD
                    ' The same Long is passed here, but all 8 bytes are written.
                    result = RegSetValueExLong(HKEY, ValueName, 0, ValueType, CLng(ValueSetting), 8)
                Case RegistryTypes.REG_BINARY
                    ' CType needs an actual Byte array here; any other object throws, which is
                    ' logged and leaves result at -1.
                    Dim bytes = CType(ValueSetting, Byte())
                    result = RegSetByteValueEx(HKEY, ValueName, 0, ValueType, bytes, CUInt(bytes.Length))
            End Select
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' A shared switch read by every open, create and delete call. When True, each access mask gets
    ''' the extra &amp;H100 bit, for example &amp;H101 instead of 1. It applies to all callers and
    ''' threads, so set it before making calls.
    ''' </summary>
    Public Shared Property x64BitMode As Boolean

    ''' <summary>
    ''' Holds the type code of the value most recently sized by GetBytes or GetRegValue; other
    ''' methods leave it unchanged. It is shared by all callers, so read it right after the call
    ''' that set it.
    ''' </summary>
    Public Shared LastValueType As RegistryTypes

    ''' <summary>
    ''' Queries the size and type with a null buffer, then reads the raw bytes only for REG_BINARY
    ''' and REG_MULTI_SZ values. Every other outcome, including a missing key, a missing value or
    ''' another type, returns a one-element array holding 0. There is no Catch, so exceptions reach
    ''' the caller, while Finally still closes the handle.
    ''' </summary>
    Public Shared Function GetBytes(ByVal rootKey As RegistryClasses, subKey As String, valueName As String) As Byte()
        Dim pHandle As IntPtr = IntPtr.Zero
        Dim result As Integer = 0
        Dim type As Integer = 0
        Dim size As Integer = 0

        Try
            If (RegOpenKeyEx(rootKey, subKey, 0, If(x64BitMode, &H101, 1), pHandle) = 0) Then
                If (RegQueryValueEx(pHandle, valueName, 0, type, Nothing, size) = 0) Then
                    LastValueType = CType(type, RegistryTypes)
                    ' The VB upper bound is size - 1, so the buffer holds exactly size bytes; a
                    ' size of 0 gives an empty array.
                    Dim buf(size - 1) As Byte
                    If (type = RegistryTypes.REG_BINARY OrElse type = RegistryTypes.REG_MULTI_SZ) Then
                        If (RegQueryValueExByte(pHandle, valueName, 0, type, buf, size) = 0) Then
                            Return buf
                        End If 'If RegQueryValueExByte
                    End If 'If RegistryTypes.REG_BINARY
                End If 'If RegQueryValueEx
            End If 'If RegOpenKeyEx
            Return New Byte(0) {0}
        Finally
            If pHandle <> IntPtr.Zero Then
                RegCloseKey(pHandle)
            End If
        End Try
    End Function

    ''' <summary>
    ''' A query with no data buffer succeeds when the value exists, so nothing is read. There is no
    ''' Try here, so exceptions propagate to the caller.
    ''' </summary>
    Public Shared Function RegValueExists(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal valueName As String) As Boolean
        Dim handle As IntPtr = IntPtr.Zero
        Dim size As Integer = 0
        Dim type As Integer = 0

        If (RegOpenKeyEx(rootKey, subKey, 0, If(x64BitMode, &H101, 1), handle) = 0) Then
            Dim exists As Boolean = (RegQueryValueEx(handle, valueName, 0, type, Nothing, size) = 0)
            RegCloseKey(handle)
            Return exists
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads a value as text. A first query with a null buffer returns the type and byte size, and
    ''' the Select Case then reads again into a buffer shaped for that type. A missing key or value
    ''' returns an empty string rather than defaultValue, which is returned only for types outside
    ''' the handled cases.
    ''' </summary>
    Public Shared Function GetRegValue(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal valueName As String, Optional defaultValue As String = "", Optional ByVal onlyStringValues As Boolean = False) As String

        Dim pHandle As IntPtr = IntPtr.Zero
        Dim size As Integer = 0
        Dim type As Integer = 0
        Dim retstring As String = String.Empty

        Try

            If (RegOpenKeyEx(rootKey, subKey, 0, If(x64BitMode, &H101, 1), pHandle) = 0) Then
                If (RegQueryValueEx(pHandle, valueName, 0, type, Nothing, size) = 0) Then
                    LastValueType = CType(type, RegistryTypes)
                    If (onlyStringValues) Then
                        ' Type 1 is REG_SZ, so with onlyStringValues set, REG_EXPAND_SZ values
                        ' also come back empty.
                        If (type <> 1) Then
                            Return String.Empty
                        End If
                    End If
                    Select Case type 'Determine the key type
                        Case RegistryTypes.REG_QWORD 'QuadWords (64 bits)
                            'Retrieve quadword from registry
                            Dim retvalue As Long
                            ' size is passed ByRef, and for a quadword the native call writes 8
                            ' bytes into the Long.
                            If (RegQueryValueExQWord(pHandle, valueName, 0, type, retvalue, size) = 0) Then
                                retstring = retvalue.ToString()
                            End If

                        Case RegistryTypes.REG_DWORD 'DWords (32 bits)
                            'Retrieve Dword from registry
                            Dim retvalue As Integer
                            If (RegQueryValueExWord(pHandle, valueName, 0, type, retvalue, size) = 0) Then
                                retstring = retvalue.ToString()
                            End If
                        Case RegistryTypes.REG_BINARY, RegistryTypes.REG_MULTI_SZ
                            Dim buf(size - 1) As Byte
                            If (RegQueryValueExByte(pHandle, valueName, 0, type, buf, size) = 0) Then
                                If (buf Is Nothing) Then
                                    Return String.Empty
                                End If
                                If type = RegistryTypes.REG_BINARY Then
                                    ' Binary data is decoded as ASCII, one byte per char, and then
                                    ' chars 0, 12 and 2 are removed. Example: bytes 41 00 42 give
                                    ' "AB".
                                    retstring = Encoding.ASCII.GetString(buf)
                                    If Not String.IsNullOrEmpty(retstring) Then
                                        retstring = retstring.Replace(Chr(0), "").Replace(Chr(&HC), "").Replace(Chr(2), "")
                                    End If
                                ElseIf type = RegistryTypes.REG_MULTI_SZ Then
                                    ' Multi-string data is UTF-16 and is decoded whole, so the
                                    ' separating nulls stay in the returned string.
                                    retstring = Encoding.Unicode.GetString(buf)
                                End If
                            End If
                        Case RegistryTypes.REG_SZ, RegistryTypes.REG_EXPAND_SZ 'Strings or Expandable strings
                            ' The StringBuilder overload fills this buffer from the same value.
                            ' size is a byte count used here as a char capacity, so the capacity
                            ' covers at least the chars needed.
                            Dim retval As New StringBuilder(size)
                            RegQueryValueEx(pHandle, valueName, 0, type, retval, size)
                            retstring = retval.ToString()
                        Case Else 'Unsupported types
                            Return defaultValue
                    End Select
                End If
            End If

            ' Trim also strips leading and trailing whitespace from numbers and decoded strings,
            ' so stored padding is lost.
            Return retstring.Trim()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            ' An exception gives an empty string, not defaultValue.
            Return String.Empty
        Finally
            If pHandle <> IntPtr.Zero Then
                RegCloseKey(pHandle)
            End If
        End Try
    End Function

    'Creates a key and returns whether it succeeded.
    Public Shared Function CreateKey(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
        Dim result As Integer = -1
        Dim keyHandle As IntPtr
        Try
            Dim lpdw As Integer = 0
            ' RegCreateKeyEx opens the key if it already exists and creates any missing keys along
            ' the path, so this also succeeds for an existing key. The handle is closed at once,
            ' and callers such as SetRegValue open the key again.
            result = RegCreateKeyEx(HKEY, SubKey, 0, "", 0, If(x64BitMode, &H13F, &H3F), defaultSecurityAttributes, keyHandle, lpdw)
            If keyHandle <> IntPtr.Zero Then
                RegCloseKey(keyHandle)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return (result = 0)
    End Function

    ''' <summary>
    ''' Removes a key and everything under it. DeleteSubkeys empties the tree from the bottom up,
    ''' then DeleteKey removes the key itself. The return value reflects the second DeleteSubkeys
    ''' pass and the final delete, and a key that does not exist gives False.
    ''' </summary>
    Public Shared Function DeleteKeyWithSubKeys(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
        Try
            ' One trailing backslash is dropped so child paths built as SubKey + "\" + name have a
            ' single separator; "Software\X\" becomes "Software\X".
            If (SubKey.EndsWith("\")) Then
                SubKey = SubKey.Substring(0, SubKey.Length - 1)
            End If

            DeleteSubkeys(HKEY, SubKey)
            Return (DeleteSubkeys(HKEY, SubKey) AndAlso DeleteKey(HKEY, SubKey))

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works depth-first: for each child it first recurses into that child and then deletes it, so
    ''' every key is empty when RegDeleteKeyEx reaches it. It returns False when the key is missing
    ''' or an exception is logged, and it never deletes the key passed in.
    ''' </summary>
    Public Shared Function DeleteSubkeys(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
        Dim ls As New List(Of String)
        Try
            If KeyExists(HKEY, SubKey) Then
                ls = EnumRegKeys(HKEY, SubKey)
                Dim result As Boolean = True
                For Each item In ls
                    Dim newPath As String = SubKey + "\" + item
                    ' result sits last in the AndAlso chain, so an earlier failure does not stop
                    ' later siblings from being processed, while a child is deleted only if its
                    ' own subtree was cleared. Example: if child A fails and child B succeeds, B
                    ' is still deleted and the method returns False.
                    result = (DeleteSubkeys(HKEY, newPath) AndAlso (RegDeleteKeyEx(HKEY, newPath, If(x64BitMode, &H100, 0), 0) = 0)) AndAlso result
                Next
                Return result
            Else
                Return False
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            If (ls IsNot Nothing) Then
                ls.Clear()
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Maps the five root enum members to their standard names; any other value gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetStringHKEYFromInt(ByVal hkey As RegistryClasses) As String
        Try
            Select Case hkey
                Case RegistryClasses.HKEY_LOCAL_MACHINE
                    Return "HKEY_LOCAL_MACHINE"
                Case RegistryClasses.HKEY_CURRENT_USER
                    Return "HKEY_CURRENT_USER"
                Case RegistryClasses.HKEY_CLASSES_ROOT
                    Return "HKEY_CLASSES_ROOT"
                Case RegistryClasses.HKEY_USERS
                    Return "HKEY_USERS"
                Case RegistryClasses.HKEY_CURRENT_CONFIG
                    Return "HKEY_CURRENT_CONFIG"
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reverse of GetStringHKEYFromInt. Any unrecognised name, including Nothing, maps to
    ''' HKEY_CURRENT_USER instead of failing.
    ''' </summary>
    Public Shared Function GetHKEYFromString(ByVal sHKEY As String) As RegistryClasses
        Try
            Select Case sHKEY
                Case "HKEY_LOCAL_MACHINE"
                    Return RegistryClasses.HKEY_LOCAL_MACHINE
                Case "HKEY_CURRENT_USER"
                    Return RegistryClasses.HKEY_CURRENT_USER
                Case "HKEY_CLASSES_ROOT"
                    Return RegistryClasses.HKEY_CLASSES_ROOT
                Case "HKEY_USERS"
                    Return RegistryClasses.HKEY_USERS
                Case "HKEY_CURRENT_CONFIG"
                    Return RegistryClasses.HKEY_CURRENT_CONFIG
                Case Else
                    Return RegistryClasses.HKEY_CURRENT_USER
            End Select
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            Return RegistryClasses.HKEY_CURRENT_USER
        End Try
    End Function

    ''' <summary>
    ''' Closes every running regedit process, writes the given path into regedit's LastKey value
    ''' under HKEY_CURRENT_USER, and then starts regedit. This order means the new instance starts
    ''' only after the path has been stored.
    ''' </summary>
    Public Shared Sub JumpToRegKey(ByVal key As String)
        Try

            For Each aProc As Process In Process.GetProcessesByName("regedit")
                aProc.Kill()
            Next

            'Sets location in the regedit.
            SetRegValue(RegistryClasses.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Applets\Regedit", "LastKey", key, RegistryTypes.REG_SZ)
            'Starts the regedit in order to view the changes.
            Process.Start("regedit")
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A shared structure passed ByRef as the security attributes of every RegCreateKeyEx call.
    ''' </summary>
    Private Shared defaultSecurityAttributes As SecurityAttributes

    ''' <summary>
    ''' Sequential layout keeps the fields in their declared order, so the marshaled block matches
    ''' the native structure RegCreateKeyEx expects.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Private Structure SecurityAttributes
        Public Length As Integer
        Public SecurityDescriptor As Integer
        Public InheritHandle As Boolean
    End Structure

    ''' <summary>
    ''' The values follow the native registry type codes, because the read methods cast the API's
    ''' returned type straight into this enum. REG_DWORD_LITTLE_ENDIAN shares 4 with REG_DWORD, so
    ''' ToString on that value may show either name.
    ''' </summary>
    Public Enum RegistryTypes
        REG_NONE = 0 ' No value type
        REG_SZ = 1 ' Unicode nul terminated String
        REG_EXPAND_SZ = 2 ' Unicode nul terminated String with environment variable 
        REG_BINARY = 3 ' Free form binary
        REG_DWORD = 4 ' 32-bit number
        REG_QWORD = 11
        REG_DWORD_LITTLE_ENDIAN = 4 ' 32-bit number (same as REG_DWORD)
        REG_DWORD_BIG_ENDIAN = 5 ' 32-bit number
        REG_LINK = 6 ' Symbolic Link (unicode)
        REG_MULTI_SZ = 7 ' Multiple Unicode strings
        REG_RESOURCE_LIST = 8 ' Resource list in the resource map
        REG_FULL_RESOURCE_DESCRIPTOR = 9 ' Resource list in the hardware description
        REG_RESOURCE_REQUIREMENTS_LIST = 10
    End Enum

#Region "Declarations"
    ''' <summary>
    ''' Binds advapi32 functions, each returning 0 on success, which every caller tests. Several
    ''' names bind the same native entry point with differently typed data parameters
    ''' (StringBuilder, Byte(), ByRef Int32 or Int64), so one native function can fill buffers of
    ''' different shapes.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="RegOpenKeyExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegOpenKeyEx(ByVal hKey As RegistryClasses, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal ulOptions As Int32, ByVal samDesired As Int32, ByRef phkResult As IntPtr) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegQueryValueEx(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal lpReserved As Int32, ByRef lpType As Int32, ByVal lpData As System.Text.StringBuilder, ByRef lpcbData As Int32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegQueryValueExByte(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal lpReserved As Int32, ByRef lpType As Int32, ByVal lpData As Byte(), ByRef lpcbData As Int32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegQueryValueExWord(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal lpReserved As Int32, ByRef lpType As Int32, ByRef lpData As Int32, ByRef lpcbData As Int32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegQueryValueExQWord(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal lpReserved As Int32, ByRef lpType As Int32, ByRef lpData As Int64, ByRef lpcbData As Int32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegSetValueExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegSetValueEx(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal Reserved As Int32, ByVal dwType As Int32, ByVal szData As String, ByVal cbData As Int32) As Int32
    End Function

    ''' <summary>
    ''' Passing szData ByRef as a Long hands over a pointer to 8 bytes; cbData sets how many of them
    ''' the native side reads.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="RegSetValueExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegSetValueExLong(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String, ByVal Reserved As Int32, ByVal dwType As Int32, ByRef szData As Long, ByVal cbData As Int32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegSetValueEx", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegSetByteValueEx(ByVal hKey As IntPtr, ByVal lpValueName As String, ByVal Reserved As Int32, ByVal dwType As Int32, ByVal lpData As Byte(), ByVal cbData As UInt32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegCloseKey", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function RegCloseKey(ByVal handle As IntPtr) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegCreateKeyExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegCreateKeyEx(ByVal hkey As RegistryClasses, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal Reserved As Int32, ByVal lpClass As String, ByVal dwOptions As Int32, ByVal samDesired As Int32, ByRef lpSecurityAttributes As SecurityAttributes, ByRef phkResult As IntPtr, ByRef lpdwDisposition As Int32) As Int32
    End Function

    ''' <summary>
    ''' cbName gives the capacity of lpName in characters.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="RegEnumKeyW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegEnumKey(ByVal handle As IntPtr, ByVal dwIndex As Int32, ByVal lpName As StringBuilder, ByVal cbName As Int32) As Int32
    End Function

    ''' <summary>
    ''' Only the name buffer is passed; the IntPtr.Zero arguments skip the type and data outputs.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="RegEnumValueW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegEnumValue(ByVal handle As IntPtr, ByVal dwIndex As Int32, ByVal lpValueName As StringBuilder, ByRef lpcbValueName As Int32, ByVal lpReserved As IntPtr, ByVal lpType As IntPtr, ByVal lpData As IntPtr, ByVal lpcbData As IntPtr) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegDeleteKeyExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegDeleteKeyEx(ByVal hkey As RegistryClasses, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal samDesired As Int32, ByVal Reserved As Int32) As Int32
    End Function

    <DllImport("advapi32.dll", EntryPoint:="RegDeleteValueW", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function RegDeleteValue(ByVal handle As IntPtr, <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String) As Int32
    End Function
#End Region

    ''' <summary>
    ''' A lazy iterator: the key is opened with the read mask only when enumeration starts, and
    ''' RegEnumValue is called with rising indexes until it returns non-zero, which ends the loop.
    ''' The handle is closed after the loop, so it is released only when a caller reads to the end,
    ''' as EnumRegValues does with ToList. A name longer than the 256-char buffer also gets a
    ''' non-zero code and ends the enumeration.
    ''' </summary>
    Public Shared Iterator Function EnumerateValues(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As IEnumerable(Of String)

        Dim handle As IntPtr
        Dim index As Integer
        Dim result As Integer = 0

        Try
            index = 0
            result = RegOpenKeyEx(HKEY, SubKey, 0, If(x64BitMode, &H101, 1), handle)
            ' A failed open skips the loop entirely, so nothing is yielded.
            If (result <> 0) Then
                GoTo Release
            End If
            While result = 0
                Dim valueName As StringBuilder = New StringBuilder(256)
                result = RegEnumValue(handle, index, valueName, valueName.Capacity, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)
                If (result <> 0) Then
                    ' The jump happens only when result is non-zero, so the While test then exits.
                    GoTo [next]
                End If
                Yield valueName.ToString()
[next]:
                index += 1
            End While
Release:
            If (handle <> IntPtr.Zero) Then
                RegCloseKey(handle)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same lazy index loop for subkey names, opening with mask &amp;H8 (or &amp;H108 in
    ''' x64BitMode). A failed open leaves result non-zero, so the loop is skipped and nothing is
    ''' yielded; as with values, the handle is closed only after the loop ends.
    ''' </summary>
    Public Shared Iterator Function EnumerateSections(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As IEnumerable(Of String)
        Dim handle As IntPtr
        Dim index As Integer
        Dim result As Integer = 0

        Try
            index = 0
            result = RegOpenKeyEx(HKEY, SubKey, 0, If(x64BitMode, &H108, &H8), handle)
            While result = 0
                Dim valueName As StringBuilder = New StringBuilder(256)
                result = RegEnumKey(handle, index, valueName, valueName.Capacity)
                If (result <> 0) Then
                    GoTo [next]
                End If
                Yield valueName.ToString()
[next]:
                index += 1
            End While
            If (handle.ToInt32 <> 0) Then
                RegCloseKey(handle)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Function

End Class
End Namespace
