Imports System.Runtime.InteropServices

''' <summary>
''' Each test starts the window on a fresh copy of a sample state and ends with Leave in a Finally
''' block, so a failing assertion still closes the window without the exit question.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' Each connection has its own subkey under this path; tests append the connection name, as in
    ''' Connections &amp; "MMS", to read its AlwaysOn value.
    ''' </summary>
    Private Const Connections As String = "HKLM\Comm\ConnMgr\Providers\{7C4B7A38-5FF7-4bc1-80F6-5DA7870BB1AA}\Connections\"

    ''' <summary>Changes one control on each panel of the Hermes sample.</summary>
    Private Shared Sub ChangeEachPanel(ByVal form As fMain)
        form.cb_phone_dtmf.Checked = False
        form.cb_security_cert.Checked = True
        form.cb_today_plugin.Checked = True
        form.df_bluetooth_dname.Text = "Pocket"
        ' Index 3 moves the sound setting from the sample's 2; saving then writes BitPool 58, the
        ' value RuleTests maps to Excellent.
        form.cmb_bluetooth_sound.SelectedIndex = 3
        form.cb_systray_sip.Checked = True
        form.cb_system_window_ani.Checked = False
        form.cmb_gprs_button.SelectedIndex = 2
        ' Moves AlwaysOn from the sample's second connection, GPRS WAP, to the third, MMS.
        form.lb_grps_connections.SelectedIndex = 2
    End Sub

    <Fact>
    Public Sub SaveExitListsEachDifferenceAndWritesNothing()
        Dim form As fMain = Start("hermes")
        Try
            Dim before As String = State()
            ChangeEachPanel(form)
            ' While differences are pending, the close button does not close the window; it fills
            ' lv_apply and shows p_apply for confirmation.
            form.ME_Close.PerformClick()
            Assert.True(form.p_apply.Visible)
            ' Array equality checks order, and this order is not the order in which
            ' ChangeEachPanel sets the controls, so fMain decides the order of the list.
            Assert.Equal(New String() {"(On) Enable SIP Indicator", "(Off) Enable Window Animations", "(Off) Enable DTMF Support",
                                       "(On) Enable Wireless Plugin", "(On) Allow non-certified applications", "BT-Device Name: Pocket",
                                       "(On) Improve BT A2DP sound quality (Excellent)", "(On) Show Disconnect Button and Timer",
                                       "(On) Set Connection AlwaysOn (MMS)"},
                         form.lv_apply.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
            Assert.Equal(before, State())
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub SaveExitWithNoDifferenceClosesAtOnce()
        ' Nothing is edited on the wizard sample, so Close disposes the window at once and no
        ' Leave is needed.
        Dim form As fMain = Start("wizard")
        form.ME_Close.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub SaveWritesEveryDifferenceOnTheHermesAndResets()
        Dim form As fMain = Start("hermes")
        Try
            ChangeEachPanel(form)
            form.cb_security_unlockext.Checked = True
            form.cb_system_battery.Checked = True
            form.cb_system_gps.Checked = False
            form.cb_system_usbcharge.Checked = True
            ' With False, SetChangesToApply writes each difference and returns True because there
            ' were some; the later call with True only checks, and returns False because nothing
            ' is left pending.
            Assert.True(CallOn(form, "SetChangesToApply", False))
            Assert.Contains(DWord("EnableDTMFSupport", 0), Stored("HKLM\Drivers\BuiltIn\RIL"))
            Assert.Contains(DWord("0000101a", 1), Stored("HKLM\Security\Policies\Policies"))
            Assert.Contains("V 1 6e0065007400750069002e0064006c006c000000 DLL", Stored("HKLM\SOFTWARE\Microsoft\Today\Items\""Wireless"""))
            Assert.Equal("Pocket", New Tweaks.TCBluetooth().DeviceName)
            Assert.Contains(DWord("BitPool", 58), Stored("HKLM\Software\Microsoft\Bluetooth\A2DP\Settings"))
            Assert.Contains(DWord("EnableIndicator", 1), Stored("HKCU\ControlPanel\Keybd"))
            Assert.Contains(DWord("Animate", 0), Stored("HKLM\System\GWE"))
            Assert.Contains(DWord("Flags2", 16), Stored("HKLM\ControlPanel\Phone"))
            Assert.Contains(DWord("AlwaysOn", 1), Stored(Connections & "MMS"))
            ' Assert.Equal needs these to be the only values under each key; the usbfndrv key
            ' stays empty, and StartTests shows the USB charge box disabled on hermes.
            Assert.Equal({DWord("Foreground", 1898553852), DWord("Background", 1623650799)}, Stored("HKLM\SOFTWARE\Drivers\MSYSEXT"))
            Assert.Equal({DWord("DisablePowerManagement", 0)}, Stored("HKLM\Comm\PPTP1\Parms"))
            ' Unticking GPS on hermes writes Hide 1; ticking it on the wizard writes Group 2.
            Assert.Equal({DWord("Hide", 1)}, Stored("HKLM\ControlPanel\GPS Settings"))
            Assert.Empty(Stored("HKLM\Drivers\BuiltIn\usbfndrv"))
            Assert.False(CallOn(form, "SetChangesToApply", True))
            ' Here ResetPocketPC returns non-zero, and the state file records the reset as a
            ' RESETS line.
            Assert.NotEqual(0, CType(GetField(form, "MyDevice"), HTCDevice.Device).ResetPocketPC())
            Assert.Contains("RESETS 1", State())
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub SaveKeepsTheWizardsOwnRules()
        Dim form As fMain = Start("wizard")
        Try
            form.cb_system_usbcharge.Checked = False
            form.cb_system_gps.Checked = True
            form.cb_security_mountext.Checked = False
            form.cb_security_unlockext.Checked = True
            ' The wizard writes these four boxes under keys of its own, each compared whole so
            ' that no extra values appear.
            Assert.True(CallOn(form, "SetChangesToApply", False))
            Assert.Equal({DWord("EnableUsbCharging ", 0)}, Stored("HKLM\Drivers\BuiltIn\usbfndrv"))
            Assert.Equal({DWord("Group", 2)}, Stored("HKLM\ControlPanel\GPS Settings"))
            Assert.Equal({DWord("Bootphase", 1)}, Stored("HKLM\System\StorageManager\AutoLoad\TRUEFFS_DOC1"))
            Assert.Equal({DWord("MountHidden", 1)}, Stored("HKLM\System\StorageManager\Profiles\TRUEFFS_DOC1"))
            Assert.DoesNotContain("MSYSEXT", State())
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub AlwaysOnMovesToTheChosenConnectionAndUntickingClearsAll()
        Dim form As fMain = Start("hermes")
        Try
            form.lb_grps_connections.SelectedIndex = 0
            CallOn(form, "SetChangesToApply", False)
            Assert.Equal({DWord("AlwaysOn", 1)}, Stored(Connections & "GPRS Internet"))
            ' The connection chosen before is written 0, so only the chosen connection keeps
            ' AlwaysOn 1.
            Assert.Equal({DWord("AlwaysOn", 0)}, Stored(Connections & "GPRS WAP"))
            ' A click sets CheckState; under Mono, setting Checked raises no CheckStateChanged.
            form.cb_gprs_alwayon.CheckState = CheckState.Unchecked
            ' Unticking the box also clears the list selection.
            Assert.Equal(-1, form.lb_grps_connections.SelectedIndex)
            CallOn(form, "SetChangesToApply", False)
            ' With no selection, saving writes 0 to each of the three connections in the sample.
            For Each name As String In {"GPRS Internet", "GPRS WAP", "MMS"}
                Assert.Equal({DWord("AlwaysOn", 0)}, Stored(Connections & name))
            Next
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub ClosingWithChangesPendingShowsTheApplyPanelOnNo()
        Dim form As fMain = Start("hermes")
        Try
            Dim before As String = State()
            form.cb_phone_skin.Checked = True
            ' Showing the Security panel first lets the test prove that the apply panel replaces
            ' whichever panel is visible.
            form.ME_Security.PerformClick()
            ' What fMain_Closing does before it asks, and on No.
            Assert.True(CallOn(form, "SetChangesToApply", True))
            ' The handler is called directly, with Nothing as sender and arguments, and shows the
            ' apply panel instead of closing.
            CallOn(form, "ME_Close_Click", Nothing, Nothing)
            Assert.True(form.p_apply.Visible)
            Assert.False(form.p_Security.Visible)
            Assert.Equal("(On) Disable Phone Skin", form.lv_apply.Items(0).Text)
            Assert.Equal(before, State())
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub AbortWithNothingPendingLeavesWithoutWriting()
        Dim form As fMain = Start("hermes")
        Dim before As String = State()
        ' With nothing changed, Abort disposes the form without writing, so no Leave follows.
        CallOn(form, "pb_Abort_Click", form.pb_Abort, EventArgs.Empty)
        Assert.True(form.IsDisposed)
        Assert.Equal(before, State())
    End Sub

    <Fact>
    Public Sub ChoosingABluetoothStateSwitchesTheRadioAtOnce()
        Dim form As fMain = Start("hermes")
        Try
            ' The Bluetooth state combo writes without SetChangesToApply; the state file gains a
            ' BTH line for the chosen index.
            form.cmb_bluetooth_state.SelectedIndex = 2
            Assert.Contains("BTH 2", State())
            form.cmb_bluetooth_state.SelectedIndex = 0
            Assert.Contains("BTH 0", State())
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub HsdpaItemsAreOfferedWithTheToolAndItsRequestMarshals()
        Dim form As fMain = Start("hermes")
        Try
            Assert.True(form.ME_HSDPA_Enable.Enabled)
            Assert.True(form.ME_HSDPA_Disable.Enabled)
            ' Marshal.SizeOf throws for a type it cannot marshal, so a positive size shows that
            ' cSHELLEXECUTEEX can be marshaled.
            Assert.True(Marshal.SizeOf(GetType(Tweaks.TCPhone.cSHELLEXECUTEEX)) > 0)
        Finally
            Leave(form)
        End Try
    End Sub

End Class
