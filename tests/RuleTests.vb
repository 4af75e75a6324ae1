''' <summary>
''' Drives the Tweaks classes directly on the hermes sample, without the window, and checks each
''' write against the exact value lines the state file then holds under a key. Several tweaks store
''' the inverse of their property, such as a 0 when an On hides an icon. A tweak built from several
''' values reads as set only while each value still matches. AudioQuality and GPRSButton map to
''' fixed DWORDs: None removes BitPool, and an unmapped Flags2 reads back as HideAll. The Today
''' plugin's Show holds only while the plugin is enabled, and strings end in a two-byte terminator.
''' </summary>
Public Class RuleTests
    Private Const HKLM As Integer = Tweaks.TRegistry.HKEY_LOCAL_MACHINE
    Private Const A2DP As String = "HKLM\Software\Microsoft\Bluetooth\A2DP\Settings"
    Private Const Wireless As String = "HKLM\SOFTWARE\Microsoft\Today\Items\""Wireless"""

    <Fact>
    Public Sub InvertedTweaksStoreZeroForOn()
        UsePhone("hermes")
        Dim phone As New Tweaks.TCPhone, tray As New Tweaks.TCSysTray, bt As New Tweaks.TCBluetooth
        phone.DisablePhoneSkin = True
        tray.HideBatteryIcon = True
        tray.HideWirelessManIcon = True
        bt.EnableAutoSuspend = True
        phone.Connections.GPRSAutoAttach = False
        Assert.Equal({DWord("Enabled", 0)}, Stored("HKLM\Security\Phone\Skin"))
        Assert.Equal({DWord("ShowIcon", 0)}, Stored("HKLM\Services\Power"))
        Assert.Equal({DWord("Keep", 0)}, Stored("HKLM\Services\WirelessMgr"))
        Assert.Equal({DWord("DisableAutoSuspend", 0)}, Stored("HKLM\SOFTWARE\Microsoft\Bluetooth\sys"))
        Assert.Equal({DWord("NoGPRSAutoAttach", 1)}, Stored("HKCU\ControlPanel\PhoneExtendFunction"))
        Assert.True(phone.DisablePhoneSkin And tray.HideBatteryIcon And tray.HideWirelessManIcon And bt.EnableAutoSuspend)
        Assert.False(phone.Connections.GPRSAutoAttach)
    End Sub

    <Fact>
    Public Sub TweaksOfSeveralValuesHoldOnlyWhileEveryValueMatches()
        UsePhone("hermes")
        Dim reg As New Tweaks.TRegistry, rom As New Tweaks.TCEXT_ROM_ShowHermes, sys As New Tweaks.TCSystem, phone As New Tweaks.TCPhone
        rom.MountExtROM = True
        sys.IncreaseBatteryLife = True
        phone.DisableInCallVolBeep = True
        Assert.True(rom.MountExtROM And sys.IncreaseBatteryLife And phone.DisableInCallVolBeep)
        reg.RegWriteDWordValue(HKLM, "System\StorageManager\Profiles\EXT_FLASHDRV", "MountHidden", 1)
        reg.RegDeleteValue(HKLM, "Comm\L2TP1\Parms", "DisablePowerManagement")
        reg.RegWriteStringValue(Tweaks.TRegistry.HKEY_CURRENT_USER, "ControlPanel\Sounds\QuietestInCallVolume", "Script", "p")
        Assert.False(rom.MountExtROM)
        Assert.False(sys.IncreaseBatteryLife)
        Assert.False(phone.DisableInCallVolBeep)
    End Sub

    <Fact>
    Public Sub AudioQualityMapsToBitPoolAndNoneTurnsJointStereoBackOn()
        UsePhone("hermes")
        Dim bt As New Tweaks.TCBluetooth
        Dim pools As New Dictionary(Of Tweaks.TCBluetooth.BTAudioQuality, Integer) From {
            {Tweaks.TCBluetooth.BTAudioQuality.Low, 30}, {Tweaks.TCBluetooth.BTAudioQuality.Medium, 40},
            {Tweaks.TCBluetooth.BTAudioQuality.High, 48}, {Tweaks.TCBluetooth.BTAudioQuality.Excellent, 58}}
        For Each pool In pools
            bt.AudioQuality = pool.Key
            Assert.Equal({DWord("UseJointStereo", 0), DWord("BitPool", pool.Value)}, Stored(A2DP))
            Assert.Equal(pool.Key, bt.AudioQuality)
        Next
        bt.AudioQuality = Tweaks.TCBluetooth.BTAudioQuality.None
        Assert.Equal({DWord("UseJointStereo", 1)}, Stored(A2DP))
        Assert.Equal(Tweaks.TCBluetooth.BTAudioQuality.None, bt.AudioQuality)
    End Sub

    <Fact>
    Public Sub GprsButtonMapsToFlags2AndAnyOtherValueHidesAll()
        UsePhone("hermes")
        Dim conn As New Tweaks.TCConnections
        For Each button In {Tweaks.TCConnections.GPRSButtonState.ShowButtonAndTimer, Tweaks.TCConnections.GPRSButtonState.HideAll, Tweaks.TCConnections.GPRSButtonState.ShowButton}
            conn.GPRSButton = button
            Assert.Equal({DWord("Flags2", Choose(button + 1, 0, 8, 16))}, Stored("HKLM\ControlPanel\Phone"))
            Assert.Equal(button, conn.GPRSButton)
        Next
        Call New Tweaks.TRegistry().RegWriteDWordValue(HKLM, "ControlPanel\Phone", "Flags2", 24)
        Assert.Equal(Tweaks.TCConnections.GPRSButtonState.HideAll, conn.GPRSButton)
    End Sub

    <Fact>
    Public Sub TodayPluginLivesUnderAKeyWithQuotes()
        UsePhone("hermes")
        Dim today As New Tweaks.TCWirelessPlugin
        today.Show = True
        Assert.Empty(Stored(Wireless))
        today.Enabled = True
        Assert.True(today.Enabled)
        Assert.False(today.Show)
        today.Show = True
        Assert.True(today.Show)
        Assert.Contains(DWord("Enabled", 1), Stored(Wireless))
        today.Enabled = False
        Assert.DoesNotContain("""Wireless""", State())
        Assert.False(today.Show)
    End Sub

    <Fact>
    Public Sub StringsAreWrittenWithTheTwoByteTerminatorAndReadBackExactly()
        UsePhone("hermes")
        Dim bt As New Tweaks.TCBluetooth
        ' The sample holds the name as the phone does, with a two-byte terminator.
        Assert.Equal("My Hermes", bt.DeviceName)
        bt.DeviceName = "Pocket"
        Assert.Equal({"V 1 50006f0063006b0065007400" & "0000 LocalName"}, Stored("HKCU\Software\Microsoft\Bluetooth\Settings"))
        Assert.Equal("Pocket", bt.DeviceName)
    End Sub

End Class
