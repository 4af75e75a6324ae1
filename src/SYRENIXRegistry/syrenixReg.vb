Imports System
Imports System.IO

Namespace SYRENIXRegistry
Public Class syrenixReg

    ''' <summary>
    ''' Returns True only when the key opens and both queries succeed. If the size query succeeds
    ''' but the data query fails, Value is left as valueLength spaces.
    ''' </summary>
    Public Shared Function ReadString(ByVal root As Integer, ByVal Path As String, ByVal ValueName As String, ByRef Value As String) As Boolean
        Dim keyhand As Long
        Dim lResult As Long
        Dim valueLength As Long
        Dim ReadStringData() As Byte
        Dim OK As Boolean = False

        keyhand = 0
        lResult = RegOpenKeyEx(root, Path, 0, KEY_READ, keyhand)

        If lResult = ERROR_SUCCESS Then
            'First read the length of the string
            lResult = RegQueryValueEx(keyhand, ValueName, 0, REG_SZ, Nothing, valueLength)

            ' The first query passes no buffer, so valueLength comes back as the value's size in
            ' bytes, terminator included.
            If lResult = ERROR_SUCCESS Then
                'Then read the value of the string
                Value = Space(valueLength)
                ' ReDim(n) gives n + 1 elements, so the buffer is one byte longer than
                ' valueLength.
                ReDim ReadStringData(valueLength)
                lResult = RegQueryValueEx(keyhand, ValueName, 0, REG_SZ, ReadStringData, valueLength)
                If lResult = ERROR_SUCCESS Then
                    If ReadStringData IsNot Nothing Then
                        ' Decodes the whole characters of the valueLength bytes read and stops at the
                        ' terminator, so the text reads back exactly.
                        Value = System.Text.Encoding.Unicode.GetString(ReadStringData, 0, (valueLength \ 2) * 2).Split(ControlChars.NullChar)(0)
                        OK = True
                    End If
                End If
            End If
            'The return codes do not set if it failed or succeded correctly, 0, is a success, anything else failed
            'Close the key
            Call RegCloseKey(keyhand)
        End If
        Return OK
    End Function 'READ Registry String

    ''' <summary>
    ''' Opens with KEY_SET_VALUE, and creates the key if that fails. Unicode encoding gives 2 bytes
    ''' per character, and ReDim Preserve to Length + 1 adds the two-byte terminator, so "ab" is
    ''' written as 6 bytes.
    ''' </summary>
    Public Shared Function WriteString(ByVal root As Integer, ByVal Path As String, ByVal ValueName As String, ByVal Value As String) As Boolean
        Dim keyhand As Long = 0
        Dim ret As Long
        Dim WriteStringData() As Byte
        Dim OK As Boolean = False

        ret = RegOpenKeyEx(root, Path, 0, KEY_SET_VALUE, keyhand)
        If ret <> ERROR_SUCCESS Then
            keyhand = CreateNewKey(root, Path)
            If keyhand = 0 Then
                Exit Function ' return false
            End If
        End If

        'convert to byte array
        WriteStringData = System.Text.Encoding.Unicode.GetBytes(Value)

        'copy to new array and add two extra bytes for null termination
        ReDim Preserve WriteStringData(WriteStringData.Length + 1)

        'write the string to the registry
        ret = RegSetValueEx(keyhand, ValueName, 0, REG_SZ, WriteStringData, WriteStringData.Length)
        ' The key is flushed, and True returned, only when the write succeeds; it is closed either way.
        If ret = ERROR_SUCCESS Then
            RegFlushKey(keyhand)
            OK = True
        End If
        RegCloseKey(keyhand)
        Return OK
    End Function

    Public Shared Function ReadDWord(ByVal root As Integer, ByVal Path As String, ByVal ValueName As String, ByRef ResultVal As Integer) As Boolean
        Dim keyhand As Long
        Dim lResult As Long
        ' Buffer(4) holds 5 bytes; only the first 4 are offered to the query and read back.
        Dim Buffer(4) As Byte
        Dim OK As Boolean = False

        keyhand = 0
        'Open the key and get the keyhandle
        lResult = RegOpenKeyEx(root, Path, 0, KEY_READ, keyhand)

        'If there is an error the return won't be 0
        If lResult = ERROR_SUCCESS Then
            'Get the key value
            lResult = RegQueryValueEx(keyhand, ValueName, 0, REG_DWORD, Buffer, 4)

            If lResult = ERROR_SUCCESS Then
                ' ResultVal is assigned only after the key closes cleanly, so on any failure the
                ' caller's variable keeps its old value.
                If RegCloseKey(keyhand) = ERROR_SUCCESS Then
                    ResultVal = BitConverter.ToInt32(Buffer, 0)
                    If Buffer IsNot Nothing Then
                        OK = True
                    End If
                End If
            Else
                RegCloseKey(keyhand)
            End If
        End If
        Return OK
    End Function 'Read DWORD

    ''' <summary>
    ''' Like WriteString, this creates a missing key first. Value is never changed here even though
    ''' it is passed ByRef.
    ''' </summary>
    Public Shared Function WriteDWord(ByVal root As Integer, ByVal Path As String, ByVal ValueName As String, ByRef Value As Integer) As Boolean
        Dim ret As Long
        Dim keyhand As Long = 0
        ' An Integer converts to exactly 4 bytes, the size of REG_DWORD.
        Dim WriteDWordData() As Byte = BitConverter.GetBytes(Value)
        Dim OK As Boolean = False

        'Open the key and get the keyhandle
        ret = RegOpenKeyEx(root, Path, 0, KEY_SET_VALUE, keyhand)

        If ret <> ERROR_SUCCESS Then
            keyhand = CreateNewKey(root, Path)
            If keyhand = 0 Then
                Exit Function ' return false
            End If
        End If

        'Save the value to the key
        ret = RegSetValueEx(keyhand, ValueName, 0, REG_DWORD, WriteDWordData, WriteDWordData.Length)

        If ret = ERROR_SUCCESS Then
            'Flush the key's value to the Registry
            RegFlushKey(keyhand)
            OK = True
        End If
        'Close the key
        RegCloseKey(keyhand)
        Return OK
    End Function 'Write DWORD

    Public Shared Function DeleteRegValue(ByVal root As Integer, ByVal Path As String, ByVal ValueName As String) As Boolean
        Dim keyhand As Long = 0

        ' Exit Function returns the default False, so any failing step yields False.
        If RegOpenKeyEx(root, Path, 0, KEY_ALL_ACCESS, keyhand) <> ERROR_SUCCESS Then
            Exit Function
        End If

        If RegDeleteValueW(keyhand, ValueName) <> ERROR_SUCCESS Then
            RegCloseKey(keyhand)
            Exit Function
        End If
        RegFlushKey(keyhand)
        ' A successful delete still returns False if closing the key fails.
        Return (RegCloseKey(keyhand) = ERROR_SUCCESS)
    End Function

    Public Shared Function DeleteRegKey(ByVal root As Integer, ByVal MainPath As String, ByVal DeleteKey As String) As Boolean
        Dim keyhand As Long = 0

        If RegOpenKeyEx(root, MainPath, 0, KEY_ALL_ACCESS, keyhand) <> ERROR_SUCCESS Then
            Exit Function
        End If

        ' DeleteKey is a subkey name under MainPath, not a full path.
        If RegDeleteKeyW(keyhand, DeleteKey) <> ERROR_SUCCESS Then
            RegCloseKey(keyhand)
            Exit Function
        End If
        RegFlushKey(keyhand)
        Return (RegCloseKey(keyhand) = ERROR_SUCCESS)
    End Function

    ''' <summary>
    ''' Returns an empty collection when the key cannot be opened.
    ''' </summary>
    Public Shared Function EnumerateSections(ByVal ClassKey As Integer, ByVal SectionKey As String) As Collection
        Dim ret, keyhand, index, size, sizeClass As Integer
        Dim key, className As String
        index = 0
        size = 1024
        sizeClass = 1024
        EnumerateSections = New Collection
        ' An access mask of 0 is passed here rather than KEY_READ.
        ret = RegOpenKeyEx(ClassKey, SectionKey, 0, 0, keyhand)
        If ret = ERROR_SUCCESS Then
            Do
                key = Space(size)
                className = Space(sizeClass)
                ret = RegEnumKeyEx(keyhand, index, key, size, 0, className, sizeClass, 0)

                ' The buffers were too small, so both sizes double and the same index is retried,
                ' for example 1024 to 2048.
                If ret = ERROR_MORE_DATA Then
                    size = size * 2
                    sizeClass = sizeClass * 2
                Else
                    If ret = ERROR_SUCCESS Then
                        ' Only the text before the first null character is kept.
                        EnumerateSections.Add(key.Substring(0, key.IndexOf(ControlChars.NullChar)))
                        ' RegEnumKeyEx overwrites size and sizeClass with the lengths it wrote, so
                        ' they are reset before the next index.
                        size = 1024 'reset the size and classize to the defaults
                        sizeClass = 1024
                        index = index + 1
                    Else
                        'RegEnumKeyEx has a return of ERROR_NO_MORE_ITEMS
                        'but defines it as 259
                        If ret = ERROR_INVALID_PARAMETER Then ' 87 == 'The parameter is incorrect
                            ' Only ERROR_INVALID_PARAMETER throws. Any other code,
                            ' ERROR_NO_MORE_ITEMS included, ends the loop with the names gathered
                            ' so far.
                            Throw New Exception("RegEnumKeyEx: Invalid parameter.")
                        End If
                        Exit Do
                    End If
                End If
            Loop
            RegCloseKey(keyhand)
        End If
    End Function

    ' Return the registry key handle (zero if failed).
    Public Shared Function CreateNewKey(ByVal RootKey As Long, ByVal SubKey As String) As Long
        ' Returns 0 on failure. If the call throws, a message box is shown and ret stays 0, so the
        ' unset NewKeyHandle, 0, is returned.
        Dim NewKeyHandle As Integer
        Dim dwDisposition As Integer
        Dim ret As Integer = 0
        Dim SecurityAttributes As Integer = 0

        Try
            'Create a new registry key (using RootKey as the parent key)
            ' An empty class string and a samDesired of 0 are passed.
            ret = RegCreateKeyExW(CInt(RootKey), SubKey, 0, String.Empty, 0, 0, SecurityAttributes, NewKeyHandle, dwDisposition)
        Catch ex As Exception
            MsgBox("Exception creating key: " & ex.Message)
        End Try

        If ret <> ERROR_SUCCESS Then CreateNewKey = 0 : Exit Function

        Return NewKeyHandle 'Success
    End Function

    ' Returns an existing subkey name..
    ' Syntax: Regsection
    ' Parameters:
    '   hKey - handle of an open key
    '   Index
    '   SubkeyName - returned value of subkey name
    ' Returns: 0 if successful otherwise returns the system error code
    '   see MSDN Win32 Help "System Error Codes", or WINERROR.H
    Private Declare Function RegEnumKeyEx Lib "coredll.dll" Alias "RegEnumKeyExW" (ByVal hKey As Integer, ByVal dwIndex As Integer, ByVal lpName As String, ByRef lpcbName As Integer, ByVal lpReserved As Integer, ByVal lpClass As String, ByRef lpcbClass As Integer, ByVal lpftLastWriteTime As Integer) As Integer

    'API constants - Registry - for more, see WINERROR.H
    Public Const ERROR_SUCCESS As Integer = 0
    Public Const ERROR_INVALID_PARAMETER As Integer = 87
    Public Const ERROR_MORE_DATA As Integer = 234

    ''' <summary>
    ''' The enumeration loop does not test for this code; it stops on any result other than success
    ''' or more data.
    ''' </summary>
    Public Const ERROR_NO_MORE_ITEMS As Integer = 259

    '=========================================================
    'Registry functions
    '=========================================================
    Private Declare Function RegOpenKeyEx Lib "coredll.dll" Alias "RegOpenKeyExW" (ByVal hKey As Integer, ByVal SubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef hkResult As Long) As Integer
    Private Declare Function RegCloseKey Lib "coredll.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegFlushKey Lib "coredll.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function RegQueryValueEx Lib "coredll.dll" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserverd As Integer, ByRef lpType As Integer, ByVal lpData() As Byte, ByRef lpcbData As Integer) As Integer
    Private Declare Function RegSetValueEx Lib "coredll.dll" (ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData() As Byte, ByVal cbData As Integer) As Integer
    Private Declare Function RegDeleteValueW Lib "coredll" (ByVal hKey As Integer, ByVal lpValueName As String) As Integer
    Private Declare Function RegDeleteKeyW Lib "coredll.dll" (ByVal hKey As Integer, ByVal lpSubKey As String) As Int32
    Private Declare Function RegEnumValue Lib "coredll.dll" (ByVal hKey As Long, ByVal dwIndex As Long, ByVal lpValueName As String, ByVal lpcbValueName As Long, ByVal lpReserved As Long, ByVal lpType As Long, ByVal lpData As Byte, ByVal lpcbData As Long) As Integer
    ' Create or open a registry key.
    ' Returns the key handle (zero if failed).
    Private Declare Function RegCreateKeyExW Lib "Coredll.dll" (ByVal hKey As Integer, ByVal lpSubKey As String, ByVal lpReserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As Integer, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer


    Private Const KEY_QUERY_VALUE As Integer = &H1
    Private Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8
    Private Const KEY_NOTIFY As Integer = &H10
    ''' <summary>
    ''' &amp;H19 is KEY_QUERY_VALUE (&amp;H1) + KEY_ENUMERATE_SUB_KEYS (&amp;H8) + KEY_NOTIFY
    ''' (&amp;H10).
    ''' </summary>
    Private Const KEY_READ As Integer = &H19 'vbKeySectionRead
    Public Const KEY_ALL_ACCESS As Integer = &H3F
    'This worked with with Windows API Guide Registry functions NT compatible version.
    'Do not use the Win32 Help "_ALL_ACCESS" versions, they don't work!

    Public Const KEY_SET_VALUE As Int16 = 2S
    Public Const REG_OPTION_NON_VOLATILE As Integer = 0
    Public Const HKEY_CURRENT_USER As Integer = &H80000001
    Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002

    Private Const REG_SZ As Integer = 1
    Private Const REG_EXPAND_SZ As Integer = 2
    Private Const REG_BINARY As Integer = 3
    Private Const REG_DWORD As Integer = 4
    Private Const REG_MULTI_SZ As Integer = 7

End Class
End Namespace
