''' <summary>
''' Reads the device owner's name from the Owner value under HKEY_CURRENT_USER\ControlPanel\Owner
''' through coredll registry calls. Name opens the key, copies the raw value into a 1024-byte
''' buffer, decodes the start of it as UTF-16 and cuts at the first null character. It returns an
''' empty string when opening the key reports an invalid parameter.
''' </summary>
Public Class OwnerInformation
    Const REG_NONE As Integer = 0
    Const REG_SZ As Integer = 1
    Const REG_EXPAND_SZ As Integer = 2
    Const REG_BINARY As Integer = 3
    Const REG_DWORD As Integer = 4
    Const REG_DWORD_LITTLE_ENDIAN As Integer = 4
    Const REG_DWORD_BIG_ENDIAN As Integer = 5
    Const REG_LINK As Integer = 6
    Const REG_MULTI_SZ As Integer = 7
    Const REG_RESOURCE_LIST As Integer = 8
    Const REG_FULL_RESOURCE_DESCRIPTOR As Integer = 9
    Const REG_RESOURCE_REQUIREMENTS_LIST As Integer = 10
    ''' <summary>
    ''' Predefined root-key handles; as hex literals their high bit makes them negative Integers,
    ''' which is the form the Integer-typed API parameters expect.
    ''' </summary>
    Const HKEY_CLASSES_ROOT As Integer = &H80000000
    Const HKEY_CURRENT_USER As Integer = &H80000001
    Const HKEY_LOCAL_MACHINE As Integer = &H80000002
    Const HKEY_USERS As Integer = &H80000003
    Const ERROR_SUCCESS As Integer = 0
    Const ERROR_BADDB As Integer = 1009
    Const ERROR_BADKEY As Integer = 1010
    Const ERROR_CANTOPEN As Integer = 1011
    Const ERROR_CANTREAD As Integer = 1012
    Const ERROR_CANTWRITE As Integer = 1013
    Const ERROR_OUTOFMEMORY As Integer = 14
    Const ERROR_INVALID_PARAMETER As Integer = 87
    Const ERROR_ACCESS_DENIED As Integer = 5
    Const ERROR_MORE_DATA As Integer = 234
    Const ERROR_NO_MORE_ITEMS As Integer = 259
    Const REG_RESERVED As Integer = 0

    Private Declare Function RegCloseKey Lib "coredll" (ByVal hKey As Integer) As Integer

    Private Declare Function RegOpenKeyEx Lib "coredll" Alias "RegOpenKeyExW" (ByVal hKey As Integer, _
                    ByVal lpSubKey() As Char, _
                    ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer

    Private Declare Function RegQueryValueEx Lib "coredll" Alias "RegQueryValueExW" (ByVal hKey As Integer, _
                                ByVal lpValueName() As Char, _
                                ByVal Reserved As Integer, _
                                ByRef dwType As Integer, _
                                ByVal lpValue() As Byte, _
                                ByRef cbData As Integer) As Integer

    Public Shared Function Name() As String
        Dim subKey As [String] = "\ControlPanel\Owner"
        Dim iResult As Integer
        Dim phkResult As Integer
        Dim connectionString As [String]
        Dim startPos As Integer
        Dim lpData() As Byte
        Dim dwType As Integer
        ' Options and access mask are both 0. On success phkResult receives the open key handle,
        ' which is used by the query and closed after it.
        iResult = RegOpenKeyEx(HKEY_CURRENT_USER, subKey.ToCharArray(), 0, 0, phkResult)
        If iResult = ERROR_INVALID_PARAMETER Then
            Return ""
        End If
        lpData = New Byte(1023) {}
        ' The size passed matches the 1024-byte array, so the value cannot overrun the buffer.
        RegQueryValueEx(phkResult, "Owner".ToCharArray, Nothing, dwType, lpData, 1024)
        ' Only the first 72 bytes are decoded, at most 36 UTF-16 characters, so longer names come
        ' back cut short.
        connectionString = System.Text.Encoding.Unicode.GetString(lpData, Nothing, 72)
        RegCloseKey(phkResult)
        ' A shorter name is followed by null padding from the zeroed buffer; "Ann" decodes as
        ' "Ann" plus nulls and is cut to its 3 characters here.
        startPos = connectionString.IndexOf(Chr(0))
        If startPos > -1 Then
            connectionString = connectionString.Substring(0, startPos)
        End If
        Return connectionString
    End Function

End Class
