' Win32 registry root keys, plus HKEY_ALL at zero for all roots. Because the underlying type is
' Integer, the hex literals are negative: for example, &H80000000 is -2147483648.
Namespace AlteRix
<Serializable()>
Public Enum RegistryClasses As Integer
    HKEY_ALL =                  &H0
    HKEY_CLASSES_ROOT =         &H80000000
    HKEY_CURRENT_USER =         &H80000001
    HKEY_LOCAL_MACHINE =        &H80000002
    HKEY_USERS =                &H80000003
    HKEY_PERFORMANCE_DATA =     &H80000004
    HKEY_CURRENT_CONFIG =       &H80000005
    HKEY_DYN_DATA =             &H80000006
End Enum
End Namespace
