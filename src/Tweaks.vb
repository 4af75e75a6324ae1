''' <summary>
''' Groups device tweaks into nested classes whose Boolean or enum properties read, write or delete
''' registry values, plus a few native calls for OEM info, kernel I/O control, the Bluetooth radio
''' mode and launching a program. Every registry access goes through TRegistry, which wraps
''' SYRENIXRegistry.syrenixReg and turns a failed read into False, Nothing or 0, so a missing value
''' usually reads as the "off" state of a setting. Each settings class creates its own TRegistry,
''' and the registry itself is the only state they share. TCGPSSettings_Hermes and
''' TCGPSSettings_Wizard write the same key, and TCPhone exposes a TCConnections instance for
''' connection settings.
''' </summary>
Public Class Tweaks

    ''' <summary>
    ''' Mixes Shared members (AKU_Version, Device_OemInfo) with instance members (CTL_CODE,
    ''' ResetPocketPC), so a reset needs a DCDevice instance while the two info properties do not.
    ''' </summary>
    Public Class DCDevice
        ''' <summary>
        ''' Device type that ResetPocketPC passes to CTL_CODE, where it fills the upper sixteen bits
        ''' of the control code; the method and access constants below are both zero and add no
        ''' bits.
        ''' </summary>
        Private Const FILE_DEVICE_HAL As Integer = &H101
        Private Const METHOD_BUFFERED As Integer = 0
        Private Const FILE_ANY_ACCESS As Integer = 0
        ''' <summary>
        ''' Action number passed to SystemParametersInfo by Device_OemInfo.
        ''' </summary>
        Private Const SPI_GETOEMINFO As Integer = 258

        ''' <summary>
        ''' ResetPocketPC passes zero pointers and zero sizes, so no data travels in either
        ''' direction; only the returned Integer and the ByRef byte count come back.
        ''' </summary>
        Private Declare Function KernelIoControl Lib "Coredll.dll" (ByVal dwIoControlCode As Integer, _
                                             ByVal lpInBuf As IntPtr, _
                                             ByVal nInBufSize As Integer, _
                                             ByVal lpOutBuf As IntPtr, _
                                             ByVal nOutBufSize As Integer, _
                                             ByRef lpBytesReturned As Integer) As Integer

        ''' <summary>
        ''' The Byte() argument is passed to the native call for it to fill, and uiParam tells it
        ''' the buffer length in bytes.
        ''' </summary>
        Private Declare Function SystemParametersInfo Lib "Coredll" (ByVal uiAction As Integer, _
                                                                     ByVal uiParam As Integer, _
                                                                     ByVal pvParam As Byte(), _
                                                                     ByVal fWinIni As Integer) As Boolean

        ''' <summary>
        ''' Packs the four fields with shifts and Or. With ResetPocketPC's arguments: &amp;H101
        ''' &lt;&lt; 16 = &amp;H1010000, 15 &lt;&lt; 2 = &amp;H3C, method and access are 0, so the
        ''' result is &amp;H101003C. Because the parts are combined with Or and not masked, a Func
        ''' or Access too wide for its slot would spill into the neighbouring bits.
        ''' </summary>
        Private Function CTL_CODE(ByVal DeviceType As Integer, _
                                  ByVal Func As Integer, _
                                  ByVal Method As Integer, _
                                  ByVal Access As Integer) As Integer
            Return (DeviceType << 16) Or (Access << 14) Or (Func << 2) Or Method
        End Function

        ''' <summary>
        ''' Builds a new TRegistry on every read, so it works without any DCDevice instance.
        ''' </summary>
        Public Shared ReadOnly Property AKU_Version() As String
            Get
                Dim reg As New TRegistry
                ' Skips the first character of the Aku string and returns up to the next three, so
                ' "abcd" yields "bcd". A missing value gives "", and a shorter value what it has.
                Return Mid(reg.RegGetStringValue(TRegistry.HKEY_LOCAL_MACHINE, "System\Versions", "Aku"), 2, 3)
            End Get
        End Property

        Public Shared ReadOnly Property Device_OemInfo() As String
            Get
                ' VB array bounds are inclusive, so this buffer has indices 0 to 128, giving 129
                ' bytes; that length becomes iBufSize and is also written into the first four
                ' bytes before the call.
                Dim bytPointer(128) As Byte
                Dim iBufSize As Integer = bytPointer.Length
                BitConverter.GetBytes(iBufSize).CopyTo(bytPointer, 0)
                Dim Ret As Boolean

                ' A failure inside the native call surfaces as a plain Exception whose message is
                ' the original exception's full text, so callers cannot catch the original
                ' exception type.
                Try
                    Ret = SystemParametersInfo(SPI_GETOEMINFO, iBufSize, bytPointer, 0)
                Catch ex As Exception
                    Ret = False
                    Throw New Exception(ex.ToString)
                End Try

                ' A False result from the call yields "" and does not throw. On success only (129
                ' \ 2) * 2 = 128 bytes, i.e. 64 UTF-16 characters, are decoded, so the odd last
                ' byte is ignored.
                If Ret Then
                    ' Decodes the whole characters of the buffer and stops at the terminator.
                    Dim strReturn As String = System.Text.Encoding.Unicode.GetString(bytPointer, 0, (iBufSize \ 2) * 2).Split(ControlChars.NullChar)(0)
                    Return strReturn
                Else
                    Return ""
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds the control code through CTL_CODE and hands KernelIoControl's raw Integer result
        ''' back to the caller without interpreting it.
        ''' </summary>
        Public Function ResetPocketPC() As Integer
            Dim BytesReturned As Integer = 0
            Dim IOCTRL As Integer = 0
            IOCTRL = CTL_CODE(FILE_DEVICE_HAL, 15, METHOD_BUFFERED, FILE_ANY_ACCESS)
            Return KernelIoControl(IOCTRL, IntPtr.Zero, 0, IntPtr.Zero, 0, BytesReturned)
        End Function

    End Class

    ''' <summary>
    ''' Thin wrapper over SYRENIXRegistry.syrenixReg. Root takes the HKEY constants below. The Check methods
    ''' return True only when the read succeeds and the stored value equals the expected one, so a
    ''' missing value reads as False.
    ''' </summary>
    Public Class TRegistry
        Inherits System.ComponentModel.Component

        ''' <summary>
        ''' Both constants are Integer literals with the high bit set, so they are negative in VB;
        ''' every setting class in this file passes one of these two as Root.
        ''' </summary>
        Public Const HKEY_LOCAL_MACHINE As Integer = &H80000002
        Public Const HKEY_CURRENT_USER As Integer = &H80000001

        ''' <summary>
        ''' Has no setup of its own; deriving from Component lets it be placed on a designer
        ''' surface, and each settings class simply creates one with New.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' DefaultValue is the value to compare against. An expected "" matches a stored empty
        ''' string but not an absent value, which lets DisableInCallVolBeep tell cleared entries
        ''' apart from missing ones.
        ''' </summary>
        Public Function RegCheckStringValue(ByVal Root As Integer, _
                                            ByVal Key As String, _
                                            ByVal ValueName As String, _
                                            ByVal DefaultValue As String) As Boolean
            RegCheckStringValue = False
            Dim vName As String = ""
            If (SYRENIXRegistry.syrenixReg.ReadString(Root, Key, ValueName, vName)) Then
                If vName = DefaultValue Then
                    RegCheckStringValue = True
                End If
            Else
                RegCheckStringValue = False
            End If
        End Function

        ''' <summary>
        ''' When the expected value is 0, a missing value still gives False, so inverted settings
        ''' such as EnableAutoSuspend or HideBatteryIcon read False on a device where the value was
        ''' never written.
        ''' </summary>
        Public Function RegCheckDWordValue(ByVal Root As Integer, _
                                           ByVal Key As String, _
                                           ByVal ValueName As String, _
                                           ByVal DefaultValue As Integer) As Boolean

            RegCheckDWordValue = False
            Dim nValue As Integer = 0
            If SYRENIXRegistry.syrenixReg.ReadDWord(Root, Key, ValueName, nValue) Then
                If nValue = DefaultValue Then
                    RegCheckDWordValue = True
                End If
            Else
                RegCheckDWordValue = False
            End If

        End Function

        ''' <summary>
        ''' Returns Nothing when the read fails, which differs from the "" returned for a stored
        ''' empty string; the GPS classes test for Nothing to tell the two apart.
        ''' </summary>
        Public Function RegGetStringValue(ByVal Root As Integer, _
                                            ByVal Key As String, _
                                            ByVal ValueName As String) As String

            Dim vName As String = ""
            If (SYRENIXRegistry.syrenixReg.ReadString(Root, Key, ValueName, vName)) Then
                Return vName
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Returns 0 on failure, so callers cannot tell a missing value from a stored 0; GPRSButton
        ''' and the BitPool read in AudioQuality both take a missing value as 0.
        ''' </summary>
        Public Function RegGetDWordValue(ByVal Root As Integer, _
                                           ByVal Key As String, _
                                           ByVal ValueName As String) As Integer

            Dim nValue As Integer = 0
            If SYRENIXRegistry.syrenixReg.ReadDWord(Root, Key, ValueName, nValue) Then
                Return nValue
            Else
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Returns a fixed array of 20 slots, never Nothing. Callers read the first "" slot as the
        ''' end of the list, so the slots are prefilled with "" before enumeration starts.
        ''' </summary>
        Public Function RegEnumKeys(ByVal Root As Integer, _
                                           ByVal Key As String) As String()

            Dim Connections(19) As String
            Connections(0) = ""
            Connections(1) = ""
            Connections(2) = ""
            Connections(3) = ""
            Connections(4) = ""
            Connections(5) = ""
            Connections(6) = ""
            Connections(7) = ""
            Connections(8) = ""
            Connections(9) = ""
            Connections(10) = ""
            Connections(11) = ""
            Connections(12) = ""
            Connections(13) = ""
            Connections(14) = ""
            Connections(15) = ""
            Connections(16) = ""
            Connections(17) = ""
            Connections(18) = ""
            Connections(19) = ""

            RegEnumKeys = Connections

            Try
                Dim i As Integer = 0
                ' The loop stops once i reaches 19, so at most 19 names land in slots 0 to 18 and
                ' slot 19 always keeps "". With 25 subkeys, for example, the last six are dropped,
                ' and a scan for an empty slot always finds one.
                For Each s As String In SYRENIXRegistry.syrenixReg.EnumerateSections(Root, Key)
                    If i = 19 Then Exit For
                    Connections(i) = s
                    i += 1
                Next
            Catch ex As Exception
                MsgBox("Exception RegEnumKeys: " & ex.Message, MsgBoxStyle.Critical)
            End Try

            Return Connections

        End Function

        ''' <summary>
        ''' Despite its name, DefaultValue is the value that gets written. The library's Boolean is
        ''' passed straight through, and the setters in this file ignore it.
        ''' </summary>
        Public Function RegWriteStringValue(ByVal Root As Integer, _
                                           ByVal Key As String, _
                                           ByVal ValueName As String, _
                                           ByVal DefaultValue As String) As Boolean
            If SYRENIXRegistry.syrenixReg.WriteString(Root, Key, ValueName, DefaultValue) = False Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Same pass-through as RegWriteStringValue, writing DefaultValue as a DWORD.
        ''' </summary>
        Public Function RegWriteDWordValue(ByVal Root As Integer, _
                                           ByVal Key As String, _
                                           ByVal ValueName As String, _
                                           ByVal DefaultValue As Integer) As Boolean

            If SYRENIXRegistry.syrenixReg.WriteDWord(Root, Key, ValueName, DefaultValue) = False Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' Removes one named value, so a later Check on it gives False and a later GetDWord gives
        ''' 0.
        ''' </summary>
        Public Function RegDeleteValue(ByVal Root As Integer, _
                                       ByVal Key As String, _
                                       ByVal ValueName As String) As Boolean

            If SYRENIXRegistry.syrenixReg.DeleteRegValue(Root, Key, ValueName) = False Then
                Return False
            Else
                Return True
            End If

        End Function

        ''' <summary>
        ''' DeleteKey is the name of a subkey under MainKey; TCWirelessPlugin passes a name that
        ''' includes literal quote characters.
        ''' </summary>
        Public Function RegDeleteKey(ByVal Root As Integer, _
                                        ByVal MainKey As String, _
                                        ByVal DeleteKey As String) As Boolean

            If SYRENIXRegistry.syrenixReg.DeleteRegKey(Root, MainKey, DeleteKey) = False Then
                Return False
            Else
                Return True
            End If

        End Function

    End Class

    ''' <summary>
    ''' The plugin's settings live under a Today item subkey whose name contains literal double
    ''' quotes, written here as doubled quotes inside the VB strings.
    ''' </summary>
    Public Class TCWirelessPlugin
        Private Reg As New TRegistry

        Public Property Enabled() As Boolean
            Get
                ' Reads as enabled only when the DLL value exactly equals netui.dll; the other
                ' values the setter writes are not checked.
                Return Reg.RegCheckStringValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "DLL", "netui.dll")
            End Get
            Set(ByVal Value As Boolean)
                ' Enabling writes the DLL value first and then five DWORDs. Enabled is written as
                ' 0, so right after Enabled = True the Show property reads False until it is set.
                If Value Then
                    Reg.RegWriteStringValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "DLL", "netui.dll")
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Enabled", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Flags", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Options", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Order", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Type", 4)
                Else
                    ' Disabling removes the whole quoted subkey, so every value under it goes
                    ' away, including the Enabled value that Show reads.
                    Reg.RegDeleteKey(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items", """Wireless""")
                End If
            End Set
        End Property

        Public Property Show() As Boolean
            Get
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Enabled", 1)
            End Get
            Set(ByVal Value As Boolean)
                ' The Show setter only writes while the plugin key passes the Enabled check; once
                ' that key has been deleted, setting Show does nothing.
                If Enabled Then
                    If Value Then
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Enabled", 1)
                    Else
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Today\Items\""Wireless""", "Enabled", 0)
                    End If
                End If
            End Set
        End Property

        Public Property Redirect() As Boolean
            Get
                ' True only when Redirect holds exactly this path.
                Return Reg.RegCheckStringValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\WrlsMgr", "Redirect", "\Windows\CommManager.exe")
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteStringValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\WrlsMgr", "Redirect", "\Windows\CommManager.exe")
                Else
                    ' Turning Redirect off leaves the value present as an empty string instead of
                    ' deleting it.
                    Reg.RegWriteStringValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\WrlsMgr", "Redirect", "")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Read-only view of two GPS port settings; it performs no writes.
    ''' </summary>
    Public Class TCGPSSettings
        Private Reg As New TRegistry

        Public ReadOnly Property HardwareComPort() As String
            Get
                ' Every colon is removed, so a stored "COM4:" comes back as "COM4"; a missing
                ' value gives "" and never Nothing.
                Dim str As String = Reg.RegGetStringValue(TRegistry.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\GPS Intermediate Driver\Drivers\Control Panel Configured Device", "CommPort")
                If Not (str) Is Nothing Then
                    Return Replace(str, ":", "")
                Else
                    Return ""
                End If
            End Get
        End Property

        Public ReadOnly Property WindowsComPort() As String
            Get
                ' Same colon stripping as HardwareComPort, applied to the multiplexer's driver
                ' interface value.
                Dim str As String = Reg.RegGetStringValue(TRegistry.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\GPS Intermediate Driver\Multiplexer", "DriverInterface")
                If Not str Is Nothing Then
                    Return Replace(str, ":", "")
                Else
                    Return ""
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Enable reads only Hide, but it also writes Group, the value TCGPSSettings_Wizard reads. Both
    ''' classes change the same key and affect each other.
    ''' </summary>
    Public Class TCGPSSettings_Hermes
        Private Reg As New TRegistry

        Public Property Enable() As Boolean
            Get
                ' The getter looks only at Hide; Group, which the setter also writes, is ignored
                ' here.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Hide", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    ' Enabling sets Hide to 0 and Group to 2, so TCGPSSettings_Wizard.Enable also
                    ' reads True afterwards.
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Hide", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Group", 2)
                Else
                    ' Disabling deletes Group, so TCGPSSettings_Wizard.Enable reads False
                    ' afterwards even if that class had enabled it.
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Hide", 1)
                    Reg.RegDeleteValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Group")
                End If
            End Set
        End Property

        Public ReadOnly Property HardwareComPort() As String
            Get
                ' Same colon stripping and Nothing handling as TCGPSSettings.HardwareComPort.
                Dim str As String = Reg.RegGetStringValue(TRegistry.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\GPS Intermediate Driver\Drivers\Control Panel Configured Device", "CommPort")
                If Not (str) Is Nothing Then
                    Return Replace(str, ":", "")
                Else
                    Return ""
                End If
            End Get
        End Property

        Public ReadOnly Property WindowsComPort() As String
            Get
                ' Same colon stripping and Nothing handling as TCGPSSettings.WindowsComPort.
                Dim str As String = Reg.RegGetStringValue(TRegistry.HKEY_LOCAL_MACHINE, "System\CurrentControlSet\GPS Intermediate Driver\Multiplexer", "DriverInterface")
                If Not str Is Nothing Then
                    Return Replace(str, ":", "")
                Else
                    Return ""
                End If
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Enabled means Group is 2. This key is shared with TCGPSSettings_Hermes.
    ''' </summary>
    Public Class TCGPSSettings_Wizard
        Private Reg As New TRegistry

        Public Property Enable() As Boolean
            Get
                ' Checks Group alone; the Hide value that TCGPSSettings_Hermes.Enable reads is
                ' left untouched by this class.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Group", 2)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    ' Enabling deletes the Redirect value before setting Group to 2.
                    Reg.RegDeleteValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Redirect")
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Group", 2)
                Else
                    ' Disabling leaves Redirect present as an empty string and deletes Group,
                    ' which also undoes the Group value written by TCGPSSettings_Hermes.Enable.
                    Reg.RegWriteStringValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Redirect", "")
                    Reg.RegDeleteValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\GPS Settings", "Group")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Combines native radio mode calls with registry settings for the device name, auto-suspend,
    ''' OBEX and A2DP audio.
    ''' </summary>
    Public Class TCBluetooth
        Private Reg As New TRegistry

        ''' <summary>
        ''' These numbers pass unchanged through BthSetMode and come back from BthGetMode.
        ''' </summary>
        Public Enum BTState As Integer
            BT_Off = 0
            BT_On = &H1
            BT_Visible = &H2
        End Enum

        ''' <summary>
        ''' None stands for UseJointStereo being anything other than 0; the other four members map
        ''' to fixed BitPool values in AudioQuality.
        ''' </summary>
        Public Enum BTAudioQuality As Integer
            None = -1
            Low = 0
            Medium = 1
            High = 2
            Excellent = 3
        End Enum

        ''' <summary>
        ''' The enum parameters are Integer-based, so they marshal as 32-bit values; BthGetMode
        ''' takes its argument ByRef so the native side can fill it.
        ''' </summary>
        Private Declare Function BthSetMode Lib "BthUtil.dll" (ByVal BTHMode As BTState) As Int32
        Private Declare Function BthGetMode Lib "BthUtil.dll" (ByRef BTHMode As BTState) As Int32

        Public Property State() As BTState
            Get
                Dim rtnBTState As BTState = BTState.BT_Off
                ' A nonzero result from BthGetMode is reported as -1 cast to BTState, which is not
                ' one of its named members, so a comparison with any member is False.
                If BthGetMode(rtnBTState) <> 0 Then Return CType(-1, BTState)
                Return rtnBTState
            End Get
            Set(ByVal Value As BTState)
                ' BthSetMode's result is not checked, so a failed mode change goes unnoticed.
                BthSetMode(Value)
            End Set
        End Property

        Public Property DeviceName() As String
            Get
                ' Returns Nothing, not "", when LocalName is missing.
                Return Reg.RegGetStringValue(TRegistry.HKEY_CURRENT_USER, "Software\Microsoft\Bluetooth\Settings", "LocalName")
            End Get
            Set(ByVal Value As String)
                Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "Software\Microsoft\Bluetooth\Settings", "LocalName", Value)
            End Set
        End Property

        Public Property EnableAutoSuspend() As Boolean
            Get
                ' Inverted mapping: True means DisableAutoSuspend is 0, and a missing value reads
                ' False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Bluetooth\sys", "DisableAutoSuspend", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Bluetooth\sys", "DisableAutoSuspend", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Bluetooth\sys", "DisableAutoSuspend", 1)
                End If
            End Set
        End Property

        Public Property ObexEnable() As Boolean
            Get
                ' True only when IsEnabled is exactly 1; a missing value reads False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Obex", "IsEnabled", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Obex", "IsEnabled", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Obex", "IsEnabled", 0)
                End If
            End Set
        End Property

        Public Property AudioQuality() As BTAudioQuality
            Get
                ' UseJointStereo must be exactly 0, so a missing value or a 1 gives None before
                ' BitPool is ever read.
                If Not Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "UseJointStereo", 0) Then
                    Return BTAudioQuality.None
                End If
                Dim rtnAudio As BTAudioQuality
                Dim rtnValue As Integer = -1
                rtnValue = Reg.RegGetDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "BitPool")
                ' Maps BitPool to a quality level, for example 48 gives High; the BitPool read
                ' returns 0 when the value is missing.
                Select Case rtnValue
                    Case 30
                        Return BTAudioQuality.Low
                    Case 40
                        Return BTAudioQuality.Medium
                    Case 48
                        Return BTAudioQuality.High
                    Case 58
                        Return BTAudioQuality.Excellent
                End Select
                Return rtnAudio
            End Get
            Set(ByVal Value As BTAudioQuality)
                ' Each named level writes UseJointStereo 0 together with its BitPool number; an
                ' Integer outside the five members matches no case and writes nothing.
                Select Case Value
                    Case BTAudioQuality.None
                        ' None sets UseJointStereo to 1 and removes BitPool, so reading the
                        ' property back returns None.
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "UseJointStereo", 1)
                        Reg.RegDeleteValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "BitPool")
                    Case BTAudioQuality.Low
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "UseJointStereo", 0)
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "BitPool", 30)
                    Case BTAudioQuality.Medium
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "UseJointStereo", 0)
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "BitPool", 40)
                    Case BTAudioQuality.High
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "UseJointStereo", 0)
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "BitPool", 48)
                    Case BTAudioQuality.Excellent
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "UseJointStereo", 0)
                        Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\Microsoft\Bluetooth\A2DP\Settings", "BitPool", 58)
                End Select
            End Set
        End Property

    End Class

    Public Class TCPhone
        ''' <summary>
        ''' Passing a class with sequential layout ByVal marshals a pointer to its fields;
        ''' SetLastError lets Marshal.GetLastWin32Error report the call's error code afterwards.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("coredll", SetLastError:=True)> _
        Private Shared Function ShellExecuteEx(ByVal ex As cSHELLEXECUTEEX) As Integer
        End Function

        ''' <summary>
        ''' Allocates native memory that EnableHSDPA fills with UTF-16 strings; each block must be
        ''' released with LocalFree.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("coredll")> _
        Private Shared Function LocalAlloc(ByVal flags As Integer, ByVal size As Integer) As IntPtr
        End Function
        <System.Runtime.InteropServices.DllImport("coredll")> _
        Private Shared Sub LocalFree(ByVal ptr As IntPtr)
        End Sub

        <Runtime.InteropServices.DllImport("coredll.dll", SetLastError:=True, ExactSpelling:=True, _
              CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> _
        Private Shared Function GetLastError() As Integer
        End Function

        ''' <summary>
        ''' Field order and types must match the native structure exactly, because the runtime lays
        ''' the fields out in declaration order.
        ''' </summary>
        <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
        Public Class cSHELLEXECUTEEX
            Public cbSize As Integer
            Public fMask As Integer
            Public hwnd As IntPtr
            Public lpVerb As IntPtr
            Public lpFile As IntPtr
            Public lpParameters As IntPtr
            Public lpDirectory As IntPtr
            Public nShow As Integer
            Public hInstApp As IntPtr
            Public lpIDList As IntPtr
            Public lpClass As IntPtr
            Public hkeyClass As IntPtr
            Public dwHotKey As Integer
            Public hIcon As IntPtr
            Public hProcess As IntPtr
        End Class

        Private Reg As New TRegistry

        ''' <summary>
        ''' Exposes connection settings through a TCConnections instance, which creates its own
        ''' TRegistry.
        ''' </summary>
        Public Connections As New TCConnections

        Public Property EnableDTMFSupport() As Boolean
            Get
                ' True only when EnableDTMFSupport is exactly 1; a missing value reads False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Drivers\BuiltIn\RIL", "EnableDTMFSupport", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Drivers\BuiltIn\RIL", "EnableDTMFSupport", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Drivers\BuiltIn\RIL", "EnableDTMFSupport", 0)
                End If
            End Set
        End Property

        Public Property DisablePhoneSkin() As Boolean
            Get
                ' Inverted mapping: the skin counts as disabled when its Enabled value is 0.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Security\Phone\Skin", "Enabled", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Security\Phone\Skin", "Enabled", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Security\Phone\Skin", "Enabled", 1)
                End If
            End Set
        End Property

        Public Property DisableSMSSendNotification() As Boolean
            Get
                ' True only when SMSNoSentMsg is 1; the setter writes 1 or 0 and never deletes the
                ' value.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Inbox\Settings", "SMSNoSentMsg", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Inbox\Settings", "SMSNoSentMsg", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Inbox\Settings", "SMSNoSentMsg", 0)
                End If
            End Set
        End Property

        Public Property ShowTimeZoneTab() As Boolean
            Get
                ' The tab is controlled by the ShowNITZPage value, where 1 shows it and 0 hides
                ' it.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\OEM\PhoneSetting", "ShowNITZPage", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\OEM\PhoneSetting", "ShowNITZPage", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\OEM\PhoneSetting", "ShowNITZPage", 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Launches an external program with /Enable or /Disable. Results are reported only through
        ''' message boxes, since a WriteOnly setter cannot return a status and exceptions are caught
        ''' here.
        ''' </summary>
        Public WriteOnly Property EnableHSDPA() As Boolean
            Set(ByVal value As Boolean)
                Dim sParam As String, sFile As String
                Dim FileLen As Integer, ParamLen As Integer
                Dim FileWPtr As IntPtr, ParamWPtr As IntPtr
                Dim Cmd As String

                Try
                    ' When the program is missing, a message is shown and nothing is launched;
                    ' CanHSDPASwitch performs the same check so callers can test first.
                    If Not IO.File.Exists("\Windows\SetHSDPA.EXE") Then
                        MsgBox("SetHSDPA.EXE not found.", MsgBoxStyle.Critical, "Error")
                        Exit Property
                    End If

                    If value Then
                        Cmd = "Enable"
                    Else
                        Cmd = "Disable"
                    End If

                    sFile = "\Windows\SetHSDPA.EXE"
                    ' The path has 21 characters, so it needs 42 bytes plus 2 for a terminator, 44
                    ' in all; only the 42 string bytes are copied, and the &H40 flag zero-fills
                    ' the block so the last two bytes form the terminator.
                    FileLen = (sFile.Length * 2) + 2
                    FileWPtr = LocalAlloc(&H40, FileLen)
                    System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Unicode.GetBytes(sFile), 0, FileWPtr, (FileLen - 2))

                    sParam = "/" & Cmd
                    ' "/Enable" has 7 characters, giving 16 bytes, and "/Disable" has 8, giving
                    ' 18; as with the path, the trailing two zero bytes end the string.
                    ParamLen = (sParam.Length * 2) + 2
                    ParamWPtr = LocalAlloc(&H40, ParamLen)
                    System.Runtime.InteropServices.Marshal.Copy(System.Text.Encoding.Unicode.GetBytes(sParam), 0, ParamWPtr, (ParamLen - 2))

                    Dim pExInfo As New cSHELLEXECUTEEX
                    ' The class has fifteen fields: four Integers and eleven IntPtrs, which add up
                    ' to 60 bytes with 4-byte pointers.
                    pExInfo.cbSize = 60
                    pExInfo.dwHotKey = 0
                    ' With fMask 0 no process handle is requested, so hProcess stays zero and
                    ' success only means the launch was accepted, not that the program has
                    ' finished.
                    pExInfo.fMask = 0
                    pExInfo.hIcon = IntPtr.Zero
                    pExInfo.hInstApp = IntPtr.Zero
                    pExInfo.hProcess = IntPtr.Zero
                    pExInfo.lpClass = IntPtr.Zero
                    pExInfo.lpDirectory = IntPtr.Zero
                    pExInfo.lpIDList = IntPtr.Zero
                    pExInfo.lpParameters = ParamWPtr
                    pExInfo.lpVerb = IntPtr.Zero
                    pExInfo.nShow = 0
                    pExInfo.lpFile = FileWPtr

                    ' ShellExecuteEx returns nonzero on success. Its error code is the one the runtime
                    ' kept right after the call, before another call can replace it.
                    If ShellExecuteEx(pExInfo) <> 0 Then
                        ' Cmd & "d" turns "Enable" into "Enabled" and "Disable" into "Disabled".
                        MsgBox("HDSPA " & Cmd & "d!", MsgBoxStyle.Information)
                    Else
                        MsgBox("Error call SetHSDPA.EXE! (#" & System.Runtime.InteropServices.Marshal.GetLastWin32Error() & ")", MsgBoxStyle.Critical, "File Open Error")
                    End If
                    ' Both buffers are freed once the call has returned, whatever the result, so
                    ' the pointers left in pExInfo must not be used after this.
                    LocalFree(FileWPtr)
                    LocalFree(ParamWPtr)
                Catch ex As Exception
                    MsgBox("Exception HSDPA Switch: " & ex.Message, MsgBoxStyle.Critical)
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Only checks that the program file exists at the fixed path; it does not run it.
        ''' </summary>
        Public ReadOnly Property CanHSDPASwitch() As Boolean
            Get
                If Not IO.File.Exists("\Windows\SetHSDPA.EXE") Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Public Property DisableInCallVolBeep() As Boolean
            Get
                ' And does not short-circuit, so all three values are read. The result is True
                ' only when each Script value exists and is empty.
                Return Reg.RegCheckStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\LoudestInCallVolume", "Script", "") And _
                       Reg.RegCheckStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\QuietestInCallVolume", "Script", "") And _
                       Reg.RegCheckStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\StandardInCallVolume", "Script", "")
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\LoudestInCallVolume", "Script", "")
                    Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\QuietestInCallVolume", "Script", "")
                    Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\StandardInCallVolume", "Script", "")
                Else
                    ' Turning the beep back on writes "p" to all three Script values.
                    Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\LoudestInCallVolume", "Script", "p")
                    Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\QuietestInCallVolume", "Script", "p")
                    Reg.RegWriteStringValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\StandardInCallVolume", "Script", "p")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Each setting here maps to a single registry value in the system tray area.
    ''' </summary>
    Public Class TCSysTray
        Private Reg As New TRegistry

        Public Property HideBatteryIcon() As Boolean
            Get
                ' Inverted mapping: the icon counts as hidden when ShowIcon is 0.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Services\Power", "ShowIcon", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Services\Power", "ShowIcon", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Services\Power", "ShowIcon", 1)
                End If
            End Set
        End Property

        Public Property HideWirelessManIcon() As Boolean
            Get
                ' Inverted mapping: Keep 0 means the icon is hidden and Keep 1 means it is shown.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Services\WirelessMgr", "Keep", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Services\WirelessMgr", "Keep", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Services\WirelessMgr", "Keep", 1)
                End If
            End Set
        End Property

        Public Property EnableSIPIndicator() As Boolean
            Get
                ' True only when EnableIndicator is 1. Turning it off deletes the value, and after
                ' that the getter reads False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Keybd", "EnableIndicator", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Keybd", "EnableIndicator", 1)
                Else
                    Reg.RegDeleteValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\Keybd", "EnableIndicator")
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Holds one policy toggle, kept in a registry value whose name is used as written.
    ''' </summary>
    Public Class TCSecurity
        Private Reg As New TRegistry

        Public Property AllowNonCert() As Boolean
            Get
                ' True only when the policy value is exactly 1; a missing value reads False, and
                ' the setter writes 1 or 0.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Security\Policies\Policies", "0000101a", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Security\Policies\Policies", "0000101a", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Security\Policies\Policies", "0000101a", 0)
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Works on the subkeys of one connection provider key, using RegEnumKeys to list them and the
    ''' AlwaysOn DWORD in each.
    ''' </summary>
    Public Class TCConnections
        Private Reg As New TRegistry

        ''' <summary>
        ''' Fills the caller's array through ByRef and sets ConnectID to the index of the first
        ''' connection whose AlwaysOn is 1, or -1 if there is none.
        ''' </summary>
        Public Function GetConnections(ByRef ConnectID As Integer, _
                                        ByRef Connections() As String) As Boolean

            Dim NullStr As String = ""

            ' The caller's array is replaced by the 20-slot array from RegEnumKeys, even when no
            ' match is found.
            Connections = Reg.RegEnumKeys(TRegistry.HKEY_LOCAL_MACHINE, "Comm\ConnMgr\Providers\{7C4B7A38-5FF7-4bc1-80F6-5DA7870BB1AA}\Connections")

            ConnectID = -1
            ' The scan ends at the first empty slot. With names "A" and "B" where only B has
            ' AlwaysOn 1, ConnectID becomes 1 and the function returns True.
            For iLoop As Integer = 0 To 19
                If Connections(iLoop) = NullStr Then Exit For
                If Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\ConnMgr\Providers\{7C4B7A38-5FF7-4bc1-80F6-5DA7870BB1AA}\Connections\" & Connections(iLoop), "AlwaysOn", 1) = True Then
                    ConnectID = iLoop
                    Exit For
                End If
            Next

            If ConnectID >= 0 Then Return True

            Return False
        End Function

        ''' <summary>
        ''' Enumerates the connections again on each call, so ConName must match a subkey name
        ''' exactly as the enumeration returns it.
        ''' </summary>
        Public Sub SetAlwaysOnConnections(ByVal ConName As String)
            Dim Connections() As String

            Connections = Reg.RegEnumKeys(TRegistry.HKEY_LOCAL_MACHINE, "Comm\ConnMgr\Providers\{7C4B7A38-5FF7-4bc1-80F6-5DA7870BB1AA}\Connections")

            ' The loop covers all 20 slots and passes over the empty ones. The connection named
            ' ConName gets AlwaysOn 1 and every other connection gets 0, so a name not in the list
            ' leaves all of them at 0.
            For iLoop As Integer = 0 To 19
                If ConName = Connections(iLoop) Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\ConnMgr\Providers\{7C4B7A38-5FF7-4bc1-80F6-5DA7870BB1AA}\Connections\" & Connections(iLoop), "AlwaysOn", 1)
                ElseIf Connections(iLoop) <> "" Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\ConnMgr\Providers\{7C4B7A38-5FF7-4bc1-80F6-5DA7870BB1AA}\Connections\" & Connections(iLoop), "AlwaysOn", 0)
                End If
            Next
        End Sub

        ''' <summary>
        ''' These are ordinal states only; GPRSButton translates them to the Flags2 numbers 0, 8 and
        ''' 16.
        ''' </summary>
        Public Enum GPRSButtonState As Integer
            HideAll = 0
            ShowButton = 1
            ShowButtonAndTimer = 2
        End Enum

        Public Property GPRSAutoAttach() As Boolean
            Get
                ' Inverted mapping: auto-attach counts as on when NoGPRSAutoAttach is 0, and a
                ' missing value reads False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\PhoneExtendFunction", "NoGPRSAutoAttach", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\PhoneExtendFunction", "NoGPRSAutoAttach", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_CURRENT_USER, "ControlPanel\PhoneExtendFunction", "NoGPRSAutoAttach", 1)
                End If
            End Set
        End Property

        Public Property GPRSButton() As TCConnections.GPRSButtonState
            Get
                ' A missing Flags2 comes back as 0 and so maps to HideAll; only the exact values
                ' 0, 8 and 16 are recognized.
                Dim rtnValue As Integer = Reg.RegGetDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\Phone", "Flags2")
                Select Case rtnValue
                    Case 0
                        Return GPRSButtonState.HideAll
                    Case 8
                        Return GPRSButtonState.ShowButton
                    Case 16
                        Return GPRSButtonState.ShowButtonAndTimer
                End Select
            End Get
            Set(ByVal Value As TCConnections.GPRSButtonState)
                ' Flags2 is written as a whole DWORD, so any other bits it held are replaced by 0,
                ' 8 or 16.
                Dim sVal As Integer = 0
                If Value = GPRSButtonState.HideAll Then
                    sVal = 0
                ElseIf Value = GPRSButtonState.ShowButton Then
                    sVal = 8
                ElseIf Value = GPRSButtonState.ShowButtonAndTimer Then
                    sVal = 16
                End If
                Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "ControlPanel\Phone", "Flags2", sVal)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Both values sit in one storage profile key, and the storage counts as mounted only when
    ''' Bootphase is 2 and MountHidden is 0.
    ''' </summary>
    Public Class TCEXT_ROM_ShowHermes     'Show External ROM mass storage for GSM Hermes
        Private Reg As New TRegistry

        Public Property MountExtROM() As Boolean
            Get
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\EXT_FLASHDRV", "Bootphase", 2) And _
                        Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\EXT_FLASHDRV", "MountHidden", 0)
            End Get
            Set(ByVal Value As Boolean)
                ' Enabling writes Bootphase 2 and MountHidden 0; disabling writes 1 to both.
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\EXT_FLASHDRV", "Bootphase", 2)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\EXT_FLASHDRV", "MountHidden", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\EXT_FLASHDRV", "Bootphase", 1)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\EXT_FLASHDRV", "MountHidden", 1)
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Unlike the Hermes variant, Bootphase is kept under the AutoLoad key while MountHidden stays
    ''' under the Profiles key, and both keys are read and written together.
    ''' </summary>
    Public Class TCEXT_ROM_ShowWizard    'Show External ROM mass storage for GSM Wizard
        Private Reg As New TRegistry

        Public Property MountExtROM() As Boolean
            Get
                ' True only when both values match, one read from each of the two keys.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\AutoLoad\TRUEFFS_DOC1", "Bootphase", 2) And _
                       Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\TRUEFFS_DOC1", "MountHidden", 0)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\AutoLoad\TRUEFFS_DOC1", "Bootphase", 2)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\TRUEFFS_DOC1", "MountHidden", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\AutoLoad\TRUEFFS_DOC1", "Bootphase", 1)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\StorageManager\Profiles\TRUEFFS_DOC1", "MountHidden", 1)
                End If
            End Set
        End Property

    End Class

    Public Class TCEXT_ROM_Older         'AKU 0 and 1
        Private Reg As New TRegistry

        Public Property UnlockEXTROM() As Boolean
            Get
                ' Counts as unlocked only when both DWORDs equal the same fixed numbers that the
                ' setter writes.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "SOFTWARE\Drivers\MSYSEXT", "Foreground", 1898553852) And _
                        Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "\SOFTWARE\Drivers\MSYSEXT", "Background", 1623650799)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "\SOFTWARE\Drivers\MSYSEXT", "Foreground", 1898553852)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "\SOFTWARE\Drivers\MSYSEXT", "Background", 1623650799)
                Else
                    ' Locking writes 0 to both values and does not delete them.
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "\SOFTWARE\Drivers\MSYSEXT", "Foreground", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "\SOFTWARE\Drivers\MSYSEXT", "Background", 0)
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The value name has a trailing space, and the getter and setter use the identical string, so
    ''' any change must be made to both.
    ''' </summary>
    Public Class TCUSBConnect
        Private Reg As New TRegistry

        Public Property EnableUSBCharging() As Boolean
            Get
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Drivers\BuiltIn\usbfndrv", "EnableUsbCharging ", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Drivers\BuiltIn\usbfndrv", "EnableUsbCharging ", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Drivers\BuiltIn\usbfndrv", "EnableUsbCharging ", 0)
                End If
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Each property maps to one registry value, except IncreaseBatteryLife, which spans four keys.
    ''' </summary>
    Public Class TCSystem
        Private Reg As New TRegistry

        Public Property EnableClearTypeInLandscape() As Boolean
            Get
                ' True only when OffOnRotation is 1; the setter writes 1 or 0.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GDI\ClearTypeSettings", "OffOnRotation", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GDI\ClearTypeSettings", "OffOnRotation", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GDI\ClearTypeSettings", "OffOnRotation", 0)
                End If
            End Set
        End Property

        Public Property EnableMenuAnimations() As Boolean
            Get
                ' Only AniType 6 reads as enabled, so any other nonzero value reads False, and
                ' turning it off writes 0.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GWE\Menu", "AniType", 6)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GWE\Menu", "AniType", 6)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GWE\Menu", "AniType", 0)
                End If
            End Set
        End Property

        Public Property EnableWindowAnimations() As Boolean
            Get
                ' True only when Animate is 1.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GWE", "Animate", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GWE", "Animate", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "System\GWE", "Animate", 0)
                End If
            End Set
        End Property

        Public Property ShowMovingChargeBar() As Boolean
            Get
                ' True only when ShowMovingChargeBar is 1; a missing value reads False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\OEM\Power", "ShowMovingChargeBar", 1)
            End Get
            Set(ByVal Value As Boolean)
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\OEM\Power", "ShowMovingChargeBar", 1)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Software\OEM\Power", "ShowMovingChargeBar", 0)
                End If
            End Set
        End Property

        Public Property IncreaseBatteryLife() As Boolean
            Get
                ' All four keys must hold DisablePowerManagement 0; And evaluates every read, and
                ' one missing value makes the result False.
                Return Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\AsyncMac1\Parms", "DisablePowerManagement", 0) And _
                       Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\Irsir1\Parms", "DisablePowerManagement", 0) And _
                       Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\PPTP1\Parms", "DisablePowerManagement", 0) And _
                       Reg.RegCheckDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\L2TP1\Parms", "DisablePowerManagement", 0)
            End Get
            Set(ByVal Value As Boolean)
                ' The setter writes the same value to all four keys, 0 when enabled and 1
                ' otherwise, and ignores each write's result.
                If Value Then
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\AsyncMac1\Parms", "DisablePowerManagement", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\Irsir1\Parms", "DisablePowerManagement", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\PPTP1\Parms", "DisablePowerManagement", 0)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\L2TP1\Parms", "DisablePowerManagement", 0)
                Else
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\AsyncMac1\Parms", "DisablePowerManagement", 1)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\Irsir1\Parms", "DisablePowerManagement", 1)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\PPTP1\Parms", "DisablePowerManagement", 1)
                    Reg.RegWriteDWordValue(TRegistry.HKEY_LOCAL_MACHINE, "Comm\L2TP1\Parms", "DisablePowerManagement", 1)
                End If
            End Set
        End Property

    End Class

End Class
