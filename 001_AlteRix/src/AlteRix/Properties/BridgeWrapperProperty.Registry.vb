Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Win32

Namespace AlteRix.Properties
    ''' <summary>
    ''' Static Register All Bridge
    ''' Holds High DLL Functions
    ''' And Middle Functions
    ''' </summary>
    Partial Public Class BridgeWrapperProperty

        ''' <summary>
        ''' Never assigned in this class; CreateKey passes it by reference to RegCreateKeyEx as it
        ''' stands.
        ''' </summary>
        Private Shared propertyItem As MethodIndexer
        ''' <summary>
        ''' Holds the registry type code of the value most recently read by GetBytes or GetRegValue.
        ''' It is shared, so every later read by any caller overwrites it.
        ''' </summary>
        Public Shared m_IdentifierItem As TextFlowDirection
        ''' <summary>
        ''' Backs ExcludeSingleton. False means every open and create uses the process's default
        ''' registry view.
        ''' </summary>
        Private Shared _CustomerItem As Boolean

#Region "RegGet Static"

        ' Win32 function imports

#Region "Reg Open Key"

        ''' <summary>
        ''' Reg Open Key
        ''' </summary>
        ''' <param name="hKeyParent">
        ''' Flags used for reading and writing to the Registry. 
        ''' KEY_WRITE  Combines the STANDARD_RIGHTS_WRITE, KEY_SET_VALUE, and KEY_CREATE_SUB_KEY access rights.
        ''' KEY_READ  Combines the STANDARD_RIGHTS_READ, KEY_QUERY_VALUE, KEY_ENUMERATE_SUB_KEYS, and KEY_NOTIFY values.
        ''' </param>
        ''' <param name="lpSubKey">Key we want to open</param>
        ''' <param name="ulOptions">options</param>
        ''' <param name="samDesired">Desire</param>
        ''' <param name="phkResult">phk Result</param>
        ''' <returns>
        ''' If function succeeds, the return value is ERROR_SUCCESS else return a nonzero error code defined in Winerror.h.
        ''' </returns>
        <DllImport("advapi32.dll", EntryPoint:="RegOpenKeyExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegOpenKeyEx(
        ByVal hKeyParent As RegistryClasses,
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String,
        ByVal ulOptions As Int32,
        ByVal samDesired As Integer,
        ByRef phkResult As IntPtr) As Integer
        End Function

#End Region

#Region "Query value"

        ''' <summary>
        ''' Retrieves the type and data for the specified value name associated with an open registry key.
        ''' </summary>
        ''' <param name="handle">Handle to an open key </param>
        ''' <param name="lpValueName">
        ''' Name of the registry value, if a default value then leave null or use ""
        ''' </param>
        ''' <param name="lpReserved">Reserved; must be null</param>
        ''' <param name="lpType">Receives one of the following type codes:</param>
        ''' <param name="lpData">
        ''' Pointer to a buffer that receives the value's data. This parameter can be null if 
        ''' the data is not required.
        ''' </param>
        ''' <param name="lpcbData">
        ''' Pointer to a variable that specifies the size, in bytes, of the buffer pointed to 
        ''' by the lpValue parameter. If the buffer is not large enough to return the data, 
        ''' the function returns ERROR_MORE_DATA and stores the required buffer size in the 
        ''' variable pointed to by lpcbValue.
        ''' If lpData is null, and lpcbData is non-null, the function returns ERROR_SUCCESS 
        ''' and stores the size of the data, in bytes, in the variable pointed to by lpcbData. 
        ''' This enables an application to determine the best way to allocate a buffer for the 
        ''' value's data.
        ''' </param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegQueryValueEx(
        ByVal handle As IntPtr,
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String,
        ByVal lpReserved As Integer,
        ByRef lpType As Integer,
        ByVal lpData As StringBuilder,
        ByRef lpcbData As Integer) As Integer
        End Function

        ''' <summary> Read Reg Data </summary>
        <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegQueryValueExByte(
        ByVal handle As IntPtr,
         <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String,
         ByVal lpReserved As Integer,
         ByRef lpType As Integer,
         ByVal lpData As Byte(),
         ByRef lpcbData As Integer) As Integer
        End Function

        ''' <summary>
        ''' Reads a 4-byte value straight into a signed Integer, so a DWORD above 2147483647 comes
        ''' back negative.
        ''' </summary>
        <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegQueryValueExWord(
          ByVal handle As IntPtr,
          <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String,
          ByVal lpReserved As Integer,
          ByRef lpType As Integer,
          ByRef lpData As Integer,
          ByRef lpcbData As Integer) As Integer
        End Function

        ''' <summary>
        ''' Reads an 8-byte value straight into a Long.
        ''' </summary>
        <DllImport("advapi32.dll", EntryPoint:="RegQueryValueExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegQueryValueExQWord(
          ByVal handle As IntPtr,
          <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String,
          ByVal lpReserved As Integer,
          ByRef lpType As Integer,
          ByRef lpData As Long,
          ByRef lpcbData As Integer) As Integer
        End Function
#End Region

#Region "Set value"

        ''' <summary>
        ''' Sets the data and type of a specified value under a registry key.
        ''' </summary>
        ''' <param name="handle">Handle to an open key </param>
        ''' <param name="lpValueName">Name of the value to set, or set as null or "" for default</param>
        ''' <param name="Reserved">Reserved; must be zero</param>
        ''' <param name="dwType">Flag for the value type</param>
        ''' <param name="szData">Value data as string</param>
        ''' <param name="cbData">Size in bytes of the value data</param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegSetValueExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegSetValueEx(
           ByVal handle As IntPtr,
           <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String,
           ByVal Reserved As Int32,
           ByVal dwType As Int32,
           ByVal szData As String,
           ByVal cbData As Int32) As Integer
        End Function

        ''' <summary>
        ''' Sets the data and type of a specified value under a registry key using Long data.
        ''' </summary>
        ''' <param name="handle">Handle to an open key </param>
        ''' <param name="lpValueName">Name of the value to set, or set as null or "" for default</param>
        ''' <param name="Reserved">Reserved; must be zero</param>
        ''' <param name="dwType">Type of data passed: 
        ''' REG_DWORD, REG_BINARY, REG_DWORD_LITTLE_ENDIAN or REG_QWORD</param>
        ''' <param name="szData">Value data as long</param>
        ''' <param name="cbData">Size in bytes of the value data</param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegSetValueExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegSetValueExLong(
           ByVal handle As IntPtr,
           <MarshalAs(UnmanagedType.LPWStr)> ByVal lpValueName As String,
           ByVal Reserved As Int32,
           ByVal dwType As Int32,
           ByRef szData As Long,
           ByVal cbData As Int32) As Integer
        End Function

        ''' <summary>
        ''' Sets the data and type of a specified value using binary data.
        ''' </summary>
        ''' <param name="hKey">Handle to an open key </param>
        ''' <param name="lpValueName">Name of the value to set, or set as null or "" for default</param>
        ''' <param name="Reserved">Reserved; must be zero</param>
        ''' <param name="dwType">Type of data passed: 
        ''' REG_DWORD, REG_BINARY, REG_DWORD_LITTLE_ENDIAN or REG_QWORD</param>
        ''' <param name="lpData">Value data as binary</param>
        ''' <param name="cbData">Size in bytes of the value data</param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegSetValueEx", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegSetByteValueEx(
          ByVal hKey As IntPtr,
          ByVal lpValueName As String,
          ByVal Reserved As Integer,
          ByVal dwType As Integer,
          ByVal lpData As Byte(),
          ByVal cbData As UInteger) As Integer
        End Function

#End Region

#Region "Key Create Functions"

        ''' <summary>
        ''' Closes a handle to the specified registry key.
        ''' </summary>
        ''' <param name="hKey">Handle to the registry key to be closed. </param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS
        ''' If the function fails, the return value is a nonzero error code definedin Winerror.h.</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegCloseKey", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function RegCloseKey(ByVal handle As IntPtr) As Integer
        End Function

        ''' <summary>
        ''' Creates the specified registry key. If the key already exists,
        ''' the function opens it
        ''' </summary>
        ''' <param name="hKey">Handle to an open key </param>
        ''' <param name="lpSubKey">Name of the key to open or create</param>
        ''' <param name="Reserved">Reserved value; pass in zero</param>
        ''' <param name="lpClass">Class or object type of this key; use empty quotes</param>
        ''' <param name="dwOptions">Options for handling the key</param>
        ''' <param name="samDesired">Security access flag to specify read/write rights</param>
        ''' <param name="lpSecurityAttributes">The SECURITY_ATTRIBUTES data structure contains the security 
        ''' descriptor for the returned handle. If lpSecurityAttributes is null, the handle cannot be 
        ''' inherited</param>
        ''' <param name="phkResult">Receives a variable that is a handle to the opened or created key.
        ''' If the key is not one of the predefined registry keys, call the RegCloseKey function after you 
        ''' have finished using the handle</param>
        ''' <param name="lpdwDisposition">Receives one of the following values: 
        ''' REG_CREATED_NEW_KEY or REG_OPENED_EXISTING_KEY</param>
        ''' <returns>ERROR_SUCCESS if succeeded</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegCreateKeyExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegCreateKeyEx(
        ByVal hkey As RegistryClasses,
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String,
        ByVal Reserved As Int32,
        ByVal lpClass As String,
        ByVal dwOptions As Int32,
        ByVal samDesired As Integer,
        ByRef lpSecurityAttributes As MethodIndexer,
        ByRef phkResult As IntPtr,
        ByRef lpdwDisposition As Integer) As Integer
        End Function

#End Region

#Region "Enumerate"

        ''' <summary>
        ''' Enumerates the subkeys of the specified open registry key. The 
        ''' function retrieves information about one subkey each time 
        ''' it is called. 
        ''' </summary>
        ''' <param name="hKey">Handle to an open key </param>
        ''' <param name="dwIndex">Index of the value to retrieve</param>
        ''' <param name="lpName">Pointer to a buffer that receives the name of the subkey</param>
        ''' <param name="cbName"> Size of lpName in bytes</param>
        ''' <returns>ERROR_SUCCESS if succeeded</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegEnumKeyW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegEnumKey(
           ByVal handle As IntPtr,
           ByVal dwIndex As Int32,
           ByVal lpName As StringBuilder,
           ByVal cbName As Integer) As Integer
        End Function

        ''' <summary>
        ''' Enumerates the values for the specified open registry key. 
        ''' The function copies one indexed value name and data 
        '''	block for the key each time it is called
        ''' </summary>
        ''' <param name="hKey">Handle to an open key </param>
        ''' <param name="dwIndex">Index of the value to retrieve</param>
        ''' <param name="lpValueName">Pointer to a buffer that receives the name of 
        ''' the value </param>
        ''' <param name="lpcbValueName">Size of lpValueName in characters</param>
        ''' <param name="lpReserved">Reserved; must be zero</param>
        ''' <param name="lpType">Pointer to a variable that receives a code 
        ''' indicating the type of data stored in the specified value</param>
        ''' <param name="lpData">Pointer to a buffer that receives the data 
        ''' for the value entry</param>
        ''' <param name="lpcbData">Size of lpData in bytes. When the function returns, this variable contains the 
        ''' size of the data copied to lpData.</param>
        ''' <returns>ERROR_SUCCESS if succeeded</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegEnumValueW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegEnumValue(
            ByVal handle As IntPtr,
            ByVal dwIndex As Int32,
            ByVal lpValueName As StringBuilder,
            ByRef lpcbValueName As Int32,
            ByVal lpReserved As IntPtr,
            ByVal lpType As IntPtr,
            ByVal lpData As IntPtr,
            ByVal lpcbData As IntPtr
         ) As Integer
        End Function

#End Region

#Region "Delete key/value"

        ''' <summary>
        ''' Deletes a subkey and its values from the specified platform-specific view of the registry.
        ''' </summary>
        ''' <param name="hKey">Handle to an open key </param>
        ''' <param name="lpSubKey">Subkey name</param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS.</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegDeleteKeyExW", CharSet:=CharSet.Unicode,
            SetLastError:=True)>
        Private Shared Function RegDeleteKeyEx(
        ByVal hkey As RegistryClasses,
        <MarshalAs(UnmanagedType.LPWStr)> ByVal lpSubKey As String, ByVal samDesired As Integer, ByVal Reserved As Integer) As Integer
        End Function

        ''' <summary>
        ''' Removes a named value from the specified registry key. 
        ''' </summary>
        ''' <param name="hKey">Handle to an open key </param>
        ''' <param name="lpValueName">Name of value to delete</param>
        ''' <returns>If the function succeeds, the return value is ERROR_SUCCESS</returns>
        <DllImport("advapi32.dll", EntryPoint:="RegDeleteValueW", CharSet:=CharSet.Unicode,
         SetLastError:=True)>
        Private Shared Function RegDeleteValue(
        ByVal handle As IntPtr,
        <MarshalAs(UnmanagedType.LPWStr)>
        ByVal lpValueName As String) As Integer
        End Function

#End Region
#End Region

#Region "Reg Dynamic Functions"

        ''' <summary>
        '''   Returns whether a registry key exists or not
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns></returns>
        Public Shared Function KeyExists(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
            Dim ReturnValue As Integer = -1
            Dim SubKeyHandle As IntPtr
            Try
                ' Mask 1 is KEY_QUERY_VALUE, and 257 adds KEY_WOW64_64KEY (0x100) to reach the
                ' 64-bit view. A key that exists but denies query access also reports False here.
                ReturnValue = RegOpenKeyEx(HKEY, SubKey, 0,
                                           If(ExcludeSingleton(), 257, 1), SubKeyHandle)
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            Finally
                ' Closed in Finally so that a handle opened just before an exception is still
                ' released.
                If SubKeyHandle <> IntPtr.Zero Then
                    RegCloseKey(SubKeyHandle)
                End If
            End Try
            ' ERROR_SUCCESS is 0. Any other code, such as ERROR_FILE_NOT_FOUND, means the key
            ' could not be opened.
            Return (ReturnValue = 0)
        End Function

        ''' <summary>
        ''' Deletes the desired key.
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns>Returns true if successful.</returns>
        Public Shared Function DeleteKey(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
            Dim ReturnValue As Boolean
            Dim Result As Integer
            Try
                ' RegDeleteKeyEx fails on a key that still has subkeys. Callers that want a whole
                ' tree removed go through DeleteKeyWithSubKeys, which empties it first.
                Result = RegDeleteKeyEx(HKEY, SubKey, If(ExcludeSingleton(), 256, 0), 0)
            Catch EX As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(EX, Nothing, True, Nothing)
                Return False
            End Try
            ReturnValue = (Result = 0)
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Deletes one value, then deletes the key if it is left with no values and no subkeys. It
        ''' then deletes each parent that is left empty, stopping at the first parent that is not.
        ''' </summary>
        Public Shared Sub RemoveValueAndKeyIfEmpty(ByVal HKEY As RegistryClasses, ByVal SubKey As String, ByVal ValueName As String)
            Try
                DeleteValue(HKEY, SubKey, ValueName)
                'if key doesn't has values too, and doesn't  has keys, delete it with subkeys
                If Not HasValues(HKEY, SubKey) AndAlso Not HasKeys(HKEY, SubKey) Then
                    DeleteKeyWithSubKeys(HKEY, SubKey)
                Else
                    ' The key still holds data, so its parents cannot be empty and are left alone.
                    Return
                End If
                'delete all empty parent subkey
                If SubKey.LastIndexOf("\", StringComparison.Ordinal) < 0 Then Return
                SubKey = SubKey.Substring(0, SubKey.LastIndexOf("\", StringComparison.Ordinal))
                ' HasValues and HasKeys both report False for a key that cannot be opened. The
                ' KeyExists check is what stops a missing parent from looking empty.
                While Not HasValues(HKEY, SubKey) AndAlso Not HasKeys(HKEY, SubKey) AndAlso KeyExists(HKEY, SubKey)
                    DeleteKeyWithSubKeys(HKEY, SubKey)
                    If SubKey.LastIndexOf("\", StringComparison.Ordinal) < 0 Then Exit While
                    SubKey = SubKey.Substring(0, SubKey.LastIndexOf("\", StringComparison.Ordinal))
                End While
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Returns if a registry key has more keys.
        ''' </summary>
        ''' <param name="hkey"></param>
        ''' <param name="subKey"></param>
        ''' <returns></returns>
        Public Shared Function HasKeys(ByVal hkey As RegistryClasses, ByVal subKey As String) As Boolean
            ' EnumRegKeys returns an empty list rather than Nothing on failure, so a key that
            ' cannot be read counts as having no subkeys.
            Dim SubKeys As List(Of String) = Nothing
            Try
                SubKeys = EnumRegKeys(hkey, subKey)
                If SubKeys IsNot Nothing Then
                    If SubKeys.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
                Return False
            Finally
                If SubKeys IsNot Nothing Then SubKeys.Clear()
            End Try
        End Function

        ''' <summary>
        ''' Returns whether a registry key has more values or not
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns></returns>
        Public Shared Function HasValues(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
            Dim valueCount As Integer = 0
            Try
                ' EnumerateValues opens with the full read-write mask. A key this process can read
                ' but not write therefore enumerates as empty and reports no values.
                Dim ValueNames As List(Of String) = EnumRegValues(HKEY, SubKey)
                ' Nothing comes back only when enumeration threw.
                If ValueNames Is Nothing Then Return False

                valueCount = ValueNames.Count
                ValueNames.Clear()
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            Return valueCount > 0
        End Function

        Public Shared Function DeleteValue(ByVal hkey As RegistryClasses, ByVal subKey As String,
                                           ByVal valueName As String) As Boolean
            Dim returnValue As Integer
            Dim handle As IntPtr
            Try
                ' 63 (0x3F) combines the query, set, create-subkey, enumerate, notify and
                ' create-link rights, and 319 adds KEY_WOW64_64KEY. Deleting a value needs
                ' KEY_SET_VALUE, which both masks include.
                returnValue = RegOpenKeyEx(hkey, subKey, 0,
                                           If(ExcludeSingleton(), 319, 63),
                                           handle)
                If returnValue = 0 Then

                    returnValue = RegDeleteValue(handle, valueName)
                End If
                If handle <> IntPtr.Zero Then
                    RegCloseKey(handle)
                End If
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            ' If the open failed, returnValue still holds the open's error code, so this returns
            ' False.
            Return (returnValue = 0)
        End Function

        ''' <summary>
        ''' Enumerates all ValueNames into a List(Of String)
        '''  and Returns The List.
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns></returns>
        Public Shared Function EnumRegValues(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As List(Of String)
            ' The ThreadAbortException catch keeps aborts away from the error handler, but the
            ' runtime raises that exception again at the end of the Catch, so it still propagates.
            ' Unlike EnumRegKeys, other failures return Nothing here.
            Try
                ' ToList drains the iterator, so its Finally closes the key handle before this
                ' returns.
                Return EnumerateValues(HKEY, SubKey).ToList
            Catch eThreadAbortException As Threading.ThreadAbortException
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Enumarates all SubKeys into a List(Of String)
        '''  and Returns The List.
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns></returns>
        Public Shared Function EnumRegKeys(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As List(Of String)
            Try
                ' The list is built in full before returning. DeleteSubkeys removes keys while
                ' walking it, and live index-based enumeration would skip entries once earlier
                ' keys are gone.
                Return EnumerateSections(HKEY, SubKey).ToList()
            Catch eThreadAbortException As Threading.ThreadAbortException
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            ' Never returns Nothing; a failure looks like a key with no subkeys.
            Return New List(Of String)
        End Function

        ''' <summary>
        '''   Sets a value in the registry
        ''' </summary>
        ''' <param name="hkey">The HKEY</param>
        ''' <param name="subKey">The subkey</param>
        ''' <param name="valueName">The value name to create (or set)</param>
        ''' <param name="valueSetting">The value to set</param>
        ''' <param name="valueType">{One of the recognized value names above}</param>
        ''' <returns>True if successful,false if not.</returns>
        ''' <remarks>All values are accepted, if there are any missing please tell us.</remarks>
        Public Shared Function SetRegValue(ByVal hkey As RegistryClasses, ByVal subKey As String,
                                           ByVal valueName As String, ByVal valueSetting As Object,
                                           Optional ByVal valueType As TextFlowDirection = TextFlowDirection.LeftToRight) As Boolean

            Dim ReturnValue As Integer = -1
            Dim SubKeyHandle As IntPtr
            Try
                ' RegOpenKeyEx cannot create keys, so a missing path is created first.
                ' RegCreateKeyEx builds every missing level in one call.
                If Not (KeyExists(hkey, subKey)) Then
                    CreateKey(hkey, subKey)
                End If
                ReturnValue = RegOpenKeyEx(hkey, subKey, 0,
                                           If(ExcludeSingleton(), 319, 63), SubKeyHandle)

                If ReturnValue <> 0 Then Return False
                ' SetValueEx returns -1 for a type it has no case for, so such a call reports
                ' False.
                ReturnValue = SetValueEx(SubKeyHandle, valueName, valueType, valueSetting)

                If SubKeyHandle <> IntPtr.Zero Then RegCloseKey(SubKeyHandle)
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            Return (ReturnValue = 0)
        End Function

        'Gets length of string as size in bytes
        Private Shared Function GetStringLength(ByVal text As String) As Int32
            ' Byte count including the terminating null. With SystemDefaultCharSize 2 on Windows,
            ' "abc" gives (3 + 1) * 2 = 8 bytes.
            Return (text.Length + 1) * Marshal.SystemDefaultCharSize
        End Function

        ''' <summary>
        ''' The integer value of ValueType is passed unchanged as the registry dwType. Each enum
        ''' member used here must therefore carry the numeric code of the registry type it stands
        ''' for.
        ''' </summary>
        Private Shared Function SetValueEx(ByVal HKEY As IntPtr, ByVal ValueName As String, ByVal ValueType As TextFlowDirection, ByVal ValueSetting As Object) As Int32
            Dim ReturnValue As Integer = -1
            Try
                Dim StringBuffer As String
                Select Case ValueType
                    Case TextFlowDirection.LeftToRight
                        ' A Nothing setting throws here; the Catch logs it and -1 is returned.
                        StringBuffer = ValueSetting.ToString()
                        ReturnValue = RegSetValueEx(HKEY, ValueName, 0,
                                                    CInt(ValueType), StringBuffer, GetStringLength(StringBuffer))
                        Exit Select
                    Case TextFlowDirection.UsePolicy
                        StringBuffer = ValueSetting.ToString()
                        ReturnValue = RegSetValueEx(HKEY, ValueName, 0,
                                                    CInt(ValueType), StringBuffer, GetStringLength(StringBuffer))
                        Exit Select
                    Case TextFlowDirection.RightToLeft
                        StringBuffer = ValueSetting.ToString()
                        ReturnValue = RegSetValueEx(HKEY, ValueName, 0,
                                                    CInt(ValueType), StringBuffer, GetStringLength(StringBuffer))
                        Exit Select
                    Case TextFlowDirection.VerticalBottomToTop
                        ' The Long is passed by reference but only 4 bytes are written. On
                        ' little-endian Windows those are its low 32 bits, so 5 is stored as 05 00
                        ' 00 00 and higher bits are dropped.
                        ReturnValue = RegSetValueExLong(HKEY, ValueName, 0, CInt(ValueType),
                                                        CLng(ValueSetting), 4)
                        Exit Select
                    Case TextFlowDirection.VerticalTopToBottom
                        ' All 8 bytes of the Long are written.
                        ReturnValue = RegSetValueExLong(HKEY, ValueName, 0, CInt(ValueType), CLng(ValueSetting), 8)
                        Exit Select
                    Case TextFlowDirection.RightToLeftOnly
                        Dim buffer() As Byte = Nothing
                        ' DirectCast throws InvalidCastException unless ValueSetting is already a
                        ' Byte array; the Catch then returns -1.
                        buffer = DirectCast(ValueSetting, Byte())
                        ReturnValue = RegSetByteValueEx(HKEY, ValueName, 0, CInt(ValueType), buffer, CUInt(buffer.Length))
                        Exit Select
                End Select
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Returns the raw bytes of a REG_BINARY (3) or REG_MULTI_SZ (7) value. Every other
        ''' outcome, including a missing key or value, returns a one-element array holding 0, never
        ''' Nothing. There is no Catch, so exceptions reach the caller after Finally closes the
        ''' handle.
        ''' </summary>
        Public Shared Function GetBytes(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal valueName As String) As Byte()
            Dim returnByte() As Byte
            Dim handle As IntPtr = IntPtr.Zero
            Dim lenght As Integer = 0
            Dim type As Integer = 0
            Dim scuccessInt As Integer = 0
            Try

                scuccessInt = RegOpenKeyEx(rootKey, subKey, 0, If(ExcludeSingleton(), 257, 1), handle)
                If scuccessInt = 0 Then
                    ' A Nothing buffer with length 0 is a size query. On success, lenght holds the
                    ' value's size in bytes and type holds its type code.
                    scuccessInt = RegQueryValueEx(handle, valueName, 0, type, Nothing, lenght)
                    If scuccessInt = 0 Then

                        m_IdentifierItem = CType(type, TextFlowDirection)
                        If type = 3 OrElse type = 7 Then
                            ' Sized from the first query. A zero-length value gives buffer(-1), an
                            ' empty array. If the value grows between the two queries, the second
                            ' read fails and the one-element fallback is returned.
                            Dim buffer(lenght - 1) As Byte
                            scuccessInt = RegQueryValueExByte(handle, valueName, 0, type, buffer, lenght)
                            If scuccessInt = 0 Then
                                returnByte = buffer
                                Return returnByte
                            End If
                        End If
                    End If
                End If
                returnByte = New Byte(0) {}
                Return returnByte
            Finally
                If handle <> IntPtr.Zero Then
                    RegCloseKey(handle)
                End If
            End Try
        End Function

        ''' <summary>
        ''' True when the value can be queried. A value under a key this process cannot open for
        ''' reading reports False. No Catch here, so exceptions reach the caller.
        ''' </summary>
        Public Shared Function RegValueExists(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal valueName As String) As Boolean
            Dim returnValue As Boolean
            Dim handle As IntPtr = IntPtr.Zero
            Dim lenght As Integer = 0
            Dim type As Integer = 0
            Dim scuccessInt As Integer = 0

            scuccessInt = RegOpenKeyEx(rootKey, subKey, 0, If(ExcludeSingleton(), 257, 1),
                                       handle)
            If scuccessInt = 0 Then
                ' A Nothing buffer only asks for the size, so no data is copied just to test
                ' existence.
                scuccessInt = RegQueryValueEx(handle, valueName, 0, type, Nothing, lenght)
                If scuccessInt = 0 Then returnValue = True
            End If
            If handle <> IntPtr.Zero Then RegCloseKey(handle)
            Return returnValue
        End Function

        ''' <summary>
        ''' Gets a value from the registry on a appropriate value type
        ''' </summary>
        ''' <param name="rootKey">The Key Type Like HKEY_LOCAL_MACHINE Or HKEY_CLASSES_ROOT</param>
        ''' <param name="subKey">The path to the value after the root key</param>
        ''' <param name="valueName">The name of the value we want To access</param>
        ''' <param name="defaultValue">The default value if the entry doesn't exist
        ''' Default value is Empty string</param>
        ''' <param name="onlyStringValues">Only string values will return a result
        ''' default is false</param>
        ''' <returns><![CDATA[String (1), DWORD (4), Word (4), DoubleWord (4), QWORD (11), Binary (3) and MultiString (7)]]></returns>
        Public Shared Function GetRegValue(ByVal rootKey As RegistryClasses, ByVal subKey As String,
                                           ByVal valueName As String, Optional ByVal defaultValue As String = "",
                                           Optional ByVal onlyStringValues As Boolean = False) As String
            ' resultString starts empty, so a missing key or value returns String.Empty, not
            ' defaultValue. defaultValue is returned only for a type code that has no case below.
            Dim resultString As String = String.Empty
            Dim handle As IntPtr = IntPtr.Zero
            Dim lenght As Integer = 0
            Dim type As Integer = 0
            Dim scuccessInt As Integer = 0
            Dim resultWord As Integer
            Dim resultDWord As Long

            Try
                scuccessInt = RegOpenKeyEx(rootKey, subKey, 0, If(ExcludeSingleton(), 257, 1),
                                           handle)
                If scuccessInt = 0 Then
                    scuccessInt = RegQueryValueEx(handle, valueName, 0, type, Nothing, lenght)
                    If scuccessInt = 0 Then
                        m_IdentifierItem = CType(type, TextFlowDirection)
                        ' Only REG_SZ (1) passes; REG_EXPAND_SZ (2) is rejected as well.
                        If onlyStringValues AndAlso type <> 1 Then
                            Return String.Empty
                        End If
                        Select Case type
                            Case 11
                                ' 11 is REG_QWORD.
                                If RegQueryValueExQWord(handle, valueName, 0, type, resultDWord, lenght) = 0 Then resultString = resultDWord.ToString()
                                Exit Select
                            Case 4
                                ' 4 is REG_DWORD, read as signed: 4294967295 comes back as "-1".
                                If RegQueryValueExWord(handle, valueName, 0, type, resultWord, lenght) = 0 Then resultString = resultWord.ToString()
                                Exit Select
                            Case 3, 7

                                Dim buffer(lenght - 1) As Byte
                                scuccessInt = RegQueryValueExByte(handle, valueName, 0, type, buffer, lenght)
                                If scuccessInt = 0 Then
                                    If buffer Is Nothing Then Return String.Empty
                                    Select Case type
                                        Case 3
                                            ' 3 is REG_BINARY. ASCII decoding turns every byte
                                            ' above 127 into "?". The Replace calls then drop
                                            ' null, form-feed and code-2 characters.
                                            resultString = Encoding.ASCII.GetString(buffer)
                                            If Not String.IsNullOrEmpty(resultString) Then
                                                resultString = resultString.Replace(vbNullChar, "").Replace(vbFormFeed, "").Replace(ChrW(2), "")
                                            End If
                                            Exit Select
                                        Case 7
                                            ' 7 is REG_MULTI_SZ. The entries stay separated by
                                            ' null characters, which the final Trim does not
                                            ' remove.
                                            resultString = Encoding.Unicode.GetString(buffer)
                                            Exit Select
                                    End Select
                                End If
                                Exit Select
                            Case 1, 2

                                ' 1 is REG_SZ and 2 is REG_EXPAND_SZ. lenght is in bytes while the
                                ' capacity counts characters, so the builder has room to spare. An
                                ' expandable string comes back with its %VARIABLES% unexpanded.
                                Dim resultBuilder As New StringBuilder(lenght)
                                RegQueryValueEx(handle, valueName, 0, type, resultBuilder, lenght)
                                resultString = resultBuilder.ToString()
                                Exit Select
                            Case Else
                                Return defaultValue
                        End Select
                    End If
                End If
                ' Trims whitespace from every kind of result, including numbers and binary text.
                Return resultString.Trim()
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
                Return String.Empty
            Finally
                If handle <> IntPtr.Zero Then
                    RegCloseKey(handle)
                End If
            End Try
        End Function

        Public Shared Function CreateKey(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
            Dim ReturnValue As Integer = -1
            Dim SubKeyHandle As IntPtr
            Try
                ' RegCreateKeyEx opens the key if it already exists, so this returns True either
                ' way. Option 0 makes a non-volatile key. The literal 0 for the disposition is
                ' copied to a temporary, so whether the key was new is discarded.
                ReturnValue = RegCreateKeyEx(HKEY, SubKey, 0, "",
                                             0, If(ExcludeSingleton(), 319, 63),
                                             propertyItem, SubKeyHandle, 0)
                If SubKeyHandle <> IntPtr.Zero Then
                    RegCloseKey(SubKeyHandle)
                End If
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
            Return (ReturnValue = 0)
        End Function

        ''' <summary>
        ''' Deletes everything below and including the given SubKey Key.
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns></returns>
        Public Shared Function DeleteKeyWithSubKeys(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
            Try
                ' DeleteSubkeys appends "\" and a child name, so a trailing backslash would
                ' produce a double backslash in every child path.
                If SubKey.EndsWith("\") Then SubKey = SubKey.Substring(0, SubKey.Length - 1)
                DeleteSubkeys(HKEY, SubKey)
                ' DeleteSubkeys returns False when the key does not exist, so a missing key gives
                ' False without a delete attempt. The key itself goes last, since RegDeleteKeyEx
                ' refuses a key that still has subkeys.
                Return DeleteSubkeys(HKEY, SubKey) AndAlso DeleteKey(HKEY, SubKey)
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes the subkey of the given SubKey.
        ''' </summary>
        ''' <param name="HKEY"></param>
        ''' <param name="SubKey"></param>
        ''' <returns></returns>
        Public Shared Function DeleteSubkeys(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As Boolean
            Dim values As New List(Of String)
            Try
                If Not KeyExists(HKEY, SubKey) Then Return False
                ' The full list is taken before anything is deleted, so the removals cannot shift
                ' the enumeration indexes.
                values = EnumRegKeys(HKEY, SubKey)
                Dim retBool As Boolean = True
                For Each value As String In values
                    Dim nextKey As String = SubKey & "\" & value
                    ' Depth-first: each child's own subkeys are removed before the child, because
                    ' RegDeleteKeyEx fails on a key with subkeys.
                    retBool = DeleteSubkeys(HKEY, nextKey) AndAlso (RegDeleteKeyEx(HKEY, nextKey, If(ExcludeSingleton(), 256, 0), 0) = 0) AndAlso retBool
                Next
                Return retBool
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            Finally
                If values IsNot Nothing Then values.Clear()
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Transform the registry hkey to the string-value (for example: "HKEY_LOCAL_MACHINE")
        ''' </summary>
        ''' <param name="hkey">The RegistryHive item</param>
        ''' <returns>A String</returns>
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
                        ' Hives with no case here yield an empty string.
                        Return ""
                End Select
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
                Return ""
            End Try
        End Function

        Public Shared Function GetHKEYFromString(ByVal sHKEY As String) As RegistryClasses
            Try
                ' Only these five full hive names are recognised. Anything else, including
                ' abbreviations such as "HKLM", falls back to HKEY_CURRENT_USER.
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
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
                Return RegistryClasses.HKEY_CURRENT_USER
            End Try
        End Function

        ''' <summary>
        ''' Regedit opens at the key stored in LastKey when it starts, so writing that value and
        ''' relaunching it moves the view to key.
        ''' </summary>
        Public Shared Sub JumpToRegKey(ByVal key As String)
            Try
                ' A running regedit would keep its own position and write its own LastKey when it
                ' closes. Every instance is therefore ended first, which discards any edit in
                ' progress there.
                For Each RegeditProcess As Process In Process.GetProcessesByName("regedit")
                    RegeditProcess.Kill()
                Next
                ' key is written as given, with no conversion of the hive name.
                SetRegValue(RegistryClasses.HKEY_CURRENT_USER,
                           "Software\Microsoft\Windows\CurrentVersion\Applets\Regedit", "LastKey", key,
                           TextFlowDirection.LeftToRight)
                Process.Start("regedit")
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' The key is opened only when enumeration starts, not when this is called. Finally closes
        ''' the handle when enumeration ends or the enumerator is disposed. Names come from a live
        ''' index, so values added or removed meanwhile can be skipped or repeated.
        ''' </summary>
        Public Shared Iterator Function EnumerateValues(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As IEnumerable(Of String)
            Dim ValueName As String
            Dim index As Integer
            Dim ReturnValue As Integer
            Dim SubKeyHandle As IntPtr

            Try
                index = 0
                ReturnValue = RegOpenKeyEx(HKEY, SubKey, 0,
                                           If(ExcludeSingleton(), 319, 63),
                                           SubKeyHandle)
                If ReturnValue <> 0 Then
                    Return
                End If

                While ReturnValue = 0
                    Dim ValueSize As New StringBuilder(256)
                    ' The trailing zeros pass null for type and data, so only names are fetched. A
                    ' nonzero result ends the loop: ERROR_NO_MORE_ITEMS past the last value, or an
                    ' error for a name that does not fit the 256-character buffer.
                    ReturnValue = RegEnumValue(SubKeyHandle, index, ValueSize, ValueSize.Capacity, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero)

                    If ReturnValue = 0 Then

                        ValueName = ValueSize.ToString()
                        Yield ValueName
                    End If

                    index += 1
                End While
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            Finally
                If SubKeyHandle <> IntPtr.Zero Then
                    RegCloseKey(SubKeyHandle)
                End If
            End Try
        End Function

        Public Shared Iterator Function EnumerateSections(ByVal HKEY As RegistryClasses, ByVal SubKey As String) As IEnumerable(Of String)
            Dim SectionName As String
            Dim index As Integer
            Dim ReturnValue As Integer
            Dim SubKeyHandle As IntPtr
            Try

                'First you need to open a handle to the Parent SubKey
                index = 0
                ' 8 is KEY_ENUMERATE_SUB_KEYS, the only right RegEnumKey needs, and 264 adds
                ' KEY_WOW64_64KEY. If the open fails, the loop never runs and nothing is yielded.
                ReturnValue = RegOpenKeyEx(HKEY, SubKey, 0,
                                           If(ExcludeSingleton(), 264, 8), SubKeyHandle)

                While ReturnValue = 0

                    ' Key names are limited to 255 characters, so 256 holds any name plus its
                    ' terminator. Capacity is a character count, which is what RegEnumKeyW takes.
                    Dim KeySize As New StringBuilder(256)
                    ReturnValue = RegEnumKey(SubKeyHandle, index, KeySize, KeySize.Capacity)

                    If ReturnValue = 0 Then

                        SectionName = KeySize.ToString()
                        Yield SectionName
                    End If

                    index += 1
                End While
            Catch Ex As Exception
                AlteRix.Producers.AlgoSingletonProducer.Handle(Ex, Nothing, True, Nothing)
            Finally
                If SubKeyHandle.ToInt32() <> 0 Then
                    RegCloseKey(SubKeyHandle)
                End If
            End Try
        End Function

#End Region

#Region "Static Function"

        ''' <summary>
        ''' Private, so the class cannot be instantiated; every member is Shared.
        ''' </summary>
        Private Sub New()
            AlteRix.Consumers.RequestSingletonConsumer.SetPublisher()
        End Sub

        ''' <summary>
        ''' When True, every open and create in this class adds KEY_WOW64_64KEY (0x100) to its
        ''' access mask, so a 32-bit process reaches the 64-bit registry view.
        ''' </summary>
        Public Shared Function ExcludeSingleton() As Boolean
            Return _CustomerItem
        End Function

        ''' <summary>
        ''' A process-wide setting that affects every later call from any thread.
        ''' </summary>
        Public Shared Sub ValidateSingleton(ByVal AutoPropertyValue As Boolean)
            _CustomerItem = AutoPropertyValue
        End Sub

        Private Structure MethodIndexer
            Public _RecordIndexer As Integer
            Public _ListenerIndexer As Integer
            Public serializerIndexer As Boolean
        End Structure
#End Region
    End Class
End Namespace
