''' <summary>
''' Checks what the window loads from each sample before any edit: the device line with its AKU
''' version, the values of the controls, and which controls each device offers, such as USB charging
''' on the wizard but not on hermes, and the external ROM panel on hermes but not on the wizard. The
''' last two tests build the window without showing it, edit the copied state, and call
''' GetDeviceInfo alone. An OEM string that matches no device leaves the device ID Unknown, and a
''' deleted Aku value leaves the version empty.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartOnHermesShowsThePhonesValues()
        Dim form As fMain = Start("hermes")
        Try
            Assert.StartsWith("Device: HTC Hermes (AKU: 3.3)", form.l_Device.Text)
            Assert.True(form.cb_phone_dtmf.Checked)
            Assert.False(form.cb_systray_battery.Checked)
            Assert.Equal("My Hermes", form.df_bluetooth_dname.Text)
            Assert.True(form.cb_bluetooth_obex.Checked)
            Assert.Equal(1, form.cmb_bluetooth_state.SelectedIndex)
            Assert.True(form.cb_bluetooth_sound.Checked)
            Assert.Equal(2, form.cmb_bluetooth_sound.SelectedIndex)
            Assert.True(form.cb_system_gps.Checked)
            Assert.False(form.cb_system_usbcharge.Enabled)
            Assert.Equal(1, form.cmb_gprs_button.SelectedIndex)
            Assert.Equal(New Object() {"GPRS Internet", "GPRS WAP", "MMS"}, form.lb_grps_connections.Items.Cast(Of Object).ToArray())
            Assert.Equal(1, form.lb_grps_connections.SelectedIndex)
            Assert.True(form.cb_gprs_alwayon.Checked)
            form.ME_Security.PerformClick()
            Assert.True(form.p_extrom.Visible)
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub StartOnWizardOffersUsbChargingAndHidesTheExtRomUnlock()
        Dim form As fMain = Start("wizard")
        Try
            Assert.StartsWith("Device: HTC Wizard (AKU: 2.2)", form.l_Device.Text)
            Assert.True(form.cb_system_usbcharge.Enabled)
            Assert.True(form.cb_system_usbcharge.Checked)
            Assert.True(form.cb_security_mountext.Checked)
            Assert.False(form.cb_system_battery.Enabled)
            form.ME_Security.PerformClick()
            Assert.True(form.p_Security.Visible)
            Assert.False(form.p_extrom.Visible)
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub UnknownOemIsTakenAsUnknown()
        UsePhone("hermes")
        IO.File.WriteAllText(StatePath, State().Replace("OEM HERM200", "OEM PROD100"))
        Using form As New fMain
            CallOn(form, "GetDeviceInfo")
            Assert.Equal("PROD100", Tweaks.DCDevice.Device_OemInfo)
            Assert.Equal(HTCDevice.Device.HTC_DeviceID.Unknown, CType(GetField(form, "MyDevice"), HTCDevice.Device).ThisDeviceID)
            Assert.Equal("Device: unkown (AKU: 3.3)", form.l_Device.Text)
        End Using
    End Sub

    <Fact>
    Public Sub APhoneWithoutAkuStartsWithNoVersion()
        UsePhone("hermes")
        Call New Tweaks.TRegistry().RegDeleteValue(Tweaks.TRegistry.HKEY_LOCAL_MACHINE, "System\Versions", "Aku")
        Using form As New fMain
            CallOn(form, "GetDeviceInfo")
            Assert.Equal("Device: HTC Hermes (AKU: )", form.l_Device.Text)
        End Using
    End Sub

End Class
