Partial Class fMain
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ME_File As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Tweak As System.Windows.Forms.MenuItem
    Friend WithEvents ME_About As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Phone As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Security As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Today As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Bluetooth As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Systray As System.Windows.Forms.MenuItem
    Friend WithEvents p_about As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents l_thanks As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents p_Phone As System.Windows.Forms.Panel
    Friend WithEvents l_phonetweaks As System.Windows.Forms.Label
    Friend WithEvents cb_phone_timezone As System.Windows.Forms.CheckBox
    Friend WithEvents cb_phone_smsnotify As System.Windows.Forms.CheckBox
    Friend WithEvents cb_phone_skin As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ME_HSDPA_Enable As System.Windows.Forms.MenuItem
    Friend WithEvents ME_HSDPA_Disable As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Phone_More As System.Windows.Forms.MenuItem
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents p_Security As System.Windows.Forms.Panel
    Friend WithEvents l_securitytweaks As System.Windows.Forms.Label
    Friend WithEvents pb_Save As System.Windows.Forms.Button
    Friend WithEvents pb_Abort As System.Windows.Forms.Button
    Friend WithEvents l_apply As System.Windows.Forms.Label
    Friend WithEvents cb_security_unlockext As System.Windows.Forms.CheckBox
    Friend WithEvents p_apply As System.Windows.Forms.Panel
    Friend WithEvents cb_security_mountext As System.Windows.Forms.CheckBox
    Friend WithEvents l_Device As System.Windows.Forms.Label
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Close As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Deli1 As System.Windows.Forms.MenuItem
    Friend WithEvents cb_security_cert As System.Windows.Forms.CheckBox
    Friend WithEvents p_today As System.Windows.Forms.Panel
    Friend WithEvents l_todaytweaks As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cb_today_plugin As System.Windows.Forms.CheckBox
    Friend WithEvents cb_today_plugin2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cb_today_plugin1 As System.Windows.Forms.CheckBox
    Friend WithEvents p_bluetooth As System.Windows.Forms.Panel
    Friend WithEvents l_bluetoothtweaks As System.Windows.Forms.Label
    Friend WithEvents cb_bluetooth_obex As System.Windows.Forms.CheckBox
    Friend WithEvents df_bluetooth_dname As System.Windows.Forms.TextBox
    Friend WithEvents l_bluetooth_name As System.Windows.Forms.Label
    Friend WithEvents cb_bluetooth_sound As System.Windows.Forms.CheckBox
    Friend WithEvents cmb_bluetooth_sound As System.Windows.Forms.ComboBox
    Friend WithEvents l_bt_quality As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents l_bluetooth_state As System.Windows.Forms.Label
    Friend WithEvents cmb_bluetooth_state As System.Windows.Forms.ComboBox
    Friend WithEvents cb_bluetooth_autosuspend As System.Windows.Forms.CheckBox
    Friend WithEvents ME_Load As System.Windows.Forms.MenuItem
    Friend WithEvents ME_Save As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents ME_ShortCut As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_Bluetooth As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_BT_Enable As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_BT_Disable As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_BT_Toogle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_BT_All As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_PocketIE As System.Windows.Forms.MenuItem
    Friend WithEvents ME_SC_IE_Clear As System.Windows.Forms.MenuItem
    Friend WithEvents p_systray As System.Windows.Forms.Panel
    Friend WithEvents cb_systray_wireless As System.Windows.Forms.CheckBox
    Friend WithEvents cb_systray_battery As System.Windows.Forms.CheckBox
    Friend WithEvents l_systraytweaks As System.Windows.Forms.Label
    Friend WithEvents cb_systray_sip As System.Windows.Forms.CheckBox
    Friend WithEvents cb_phone_dtmf As System.Windows.Forms.CheckBox
    Friend WithEvents p_extrom As System.Windows.Forms.Panel
    Friend WithEvents l_security_risk As System.Windows.Forms.Label
    Friend WithEvents ME_Phone_GPRS As System.Windows.Forms.MenuItem
    Friend WithEvents p_GRPS As System.Windows.Forms.Panel
    Friend WithEvents l_gprstweaks As System.Windows.Forms.Label
    Friend WithEvents cb_gprs_alwayon As System.Windows.Forms.CheckBox
    Friend WithEvents lb_grps_connections As System.Windows.Forms.ListBox
    Friend WithEvents ME_System As System.Windows.Forms.MenuItem
    Friend WithEvents p_System As System.Windows.Forms.Panel
    Friend WithEvents l_systemtweaks As System.Windows.Forms.Label
    Friend WithEvents cb_system_usbcharge As System.Windows.Forms.CheckBox
    Friend WithEvents cb_system_cleartype As System.Windows.Forms.CheckBox
    Friend WithEvents cb_system_window_ani As System.Windows.Forms.CheckBox
    Friend WithEvents cb_system_menu_ani As System.Windows.Forms.CheckBox
    Friend WithEvents cb_system_movingcharge As System.Windows.Forms.CheckBox
    Friend WithEvents cb_grps_auto As System.Windows.Forms.CheckBox
    Friend WithEvents cmb_gprs_button As System.Windows.Forms.ComboBox
    Friend WithEvents ME_Language As System.Windows.Forms.MenuItem
    Friend WithEvents l_security_unlocked As System.Windows.Forms.Label
    Friend WithEvents lv_apply As System.Windows.Forms.ListView
    Friend WithEvents cb_system_battery As System.Windows.Forms.CheckBox
    Friend WithEvents cb_phone_volbeep As System.Windows.Forms.CheckBox
    Friend WithEvents cb_system_gps As System.Windows.Forms.CheckBox

    ' HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    ' Das Bearbeiten ist mit dem Windows Form-Designer möglich.    
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.ME_File = New System.Windows.Forms.MenuItem
        Me.ME_Close = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.ME_Save = New System.Windows.Forms.MenuItem
        Me.ME_Load = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.ME_Language = New System.Windows.Forms.MenuItem
        Me.ME_Deli1 = New System.Windows.Forms.MenuItem
        Me.ME_ShortCut = New System.Windows.Forms.MenuItem
        Me.ME_SC_Bluetooth = New System.Windows.Forms.MenuItem
        Me.ME_SC_BT_Enable = New System.Windows.Forms.MenuItem
        Me.ME_SC_BT_Disable = New System.Windows.Forms.MenuItem
        Me.ME_SC_BT_Toogle = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.ME_SC_BT_All = New System.Windows.Forms.MenuItem
        Me.ME_SC_PocketIE = New System.Windows.Forms.MenuItem
        Me.ME_SC_IE_Clear = New System.Windows.Forms.MenuItem
        Me.ME_Tweak = New System.Windows.Forms.MenuItem
        Me.ME_About = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.ME_Phone = New System.Windows.Forms.MenuItem
        Me.ME_Phone_GPRS = New System.Windows.Forms.MenuItem
        Me.ME_Phone_More = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.ME_HSDPA_Enable = New System.Windows.Forms.MenuItem
        Me.ME_HSDPA_Disable = New System.Windows.Forms.MenuItem
        Me.ME_Security = New System.Windows.Forms.MenuItem
        Me.ME_Today = New System.Windows.Forms.MenuItem
        Me.ME_Bluetooth = New System.Windows.Forms.MenuItem
        Me.ME_Systray = New System.Windows.Forms.MenuItem
        Me.ME_System = New System.Windows.Forms.MenuItem
        Me.p_about = New System.Windows.Forms.Panel
        Me.l_Device = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.l_thanks = New System.Windows.Forms.Label
        Me.p_Phone = New System.Windows.Forms.Panel
        Me.cb_phone_volbeep = New System.Windows.Forms.CheckBox
        Me.cb_phone_dtmf = New System.Windows.Forms.CheckBox
        Me.l_phonetweaks = New System.Windows.Forms.Label
        Me.cb_phone_timezone = New System.Windows.Forms.CheckBox
        Me.cb_phone_smsnotify = New System.Windows.Forms.CheckBox
        Me.cb_phone_skin = New System.Windows.Forms.CheckBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.p_Security = New System.Windows.Forms.Panel
        Me.p_extrom = New System.Windows.Forms.Panel
        Me.l_security_unlocked = New System.Windows.Forms.Label
        Me.l_security_risk = New System.Windows.Forms.Label
        Me.cb_security_unlockext = New System.Windows.Forms.CheckBox
        Me.cb_security_mountext = New System.Windows.Forms.CheckBox
        Me.cb_security_cert = New System.Windows.Forms.CheckBox
        Me.l_securitytweaks = New System.Windows.Forms.Label
        Me.p_today = New System.Windows.Forms.Panel
        Me.cb_today_plugin2 = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cb_today_plugin1 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cb_today_plugin = New System.Windows.Forms.CheckBox
        Me.l_todaytweaks = New System.Windows.Forms.Label
        Me.p_bluetooth = New System.Windows.Forms.Panel
        Me.cb_bluetooth_autosuspend = New System.Windows.Forms.CheckBox
        Me.cmb_bluetooth_state = New System.Windows.Forms.ComboBox
        Me.l_bluetooth_state = New System.Windows.Forms.Label
        Me.cmb_bluetooth_sound = New System.Windows.Forms.ComboBox
        Me.l_bt_quality = New System.Windows.Forms.Label
        Me.cb_bluetooth_sound = New System.Windows.Forms.CheckBox
        Me.cb_bluetooth_obex = New System.Windows.Forms.CheckBox
        Me.df_bluetooth_dname = New System.Windows.Forms.TextBox
        Me.l_bluetooth_name = New System.Windows.Forms.Label
        Me.l_bluetoothtweaks = New System.Windows.Forms.Label
        Me.p_systray = New System.Windows.Forms.Panel
        Me.cb_systray_sip = New System.Windows.Forms.CheckBox
        Me.cb_systray_wireless = New System.Windows.Forms.CheckBox
        Me.cb_systray_battery = New System.Windows.Forms.CheckBox
        Me.l_systraytweaks = New System.Windows.Forms.Label
        Me.p_GRPS = New System.Windows.Forms.Panel
        Me.cmb_gprs_button = New System.Windows.Forms.ComboBox
        Me.cb_grps_auto = New System.Windows.Forms.CheckBox
        Me.lb_grps_connections = New System.Windows.Forms.ListBox
        Me.l_gprstweaks = New System.Windows.Forms.Label
        Me.cb_gprs_alwayon = New System.Windows.Forms.CheckBox
        Me.p_System = New System.Windows.Forms.Panel
        Me.cb_system_gps = New System.Windows.Forms.CheckBox
        Me.cb_system_battery = New System.Windows.Forms.CheckBox
        Me.cb_system_movingcharge = New System.Windows.Forms.CheckBox
        Me.cb_system_window_ani = New System.Windows.Forms.CheckBox
        Me.cb_system_menu_ani = New System.Windows.Forms.CheckBox
        Me.cb_system_cleartype = New System.Windows.Forms.CheckBox
        Me.l_systemtweaks = New System.Windows.Forms.Label
        Me.cb_system_usbcharge = New System.Windows.Forms.CheckBox
        Me.p_apply = New System.Windows.Forms.Panel
        Me.lv_apply = New System.Windows.Forms.ListView
        Me.pb_Abort = New System.Windows.Forms.Button
        Me.pb_Save = New System.Windows.Forms.Button
        Me.l_apply = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.ME_File)
        Me.MainMenu1.MenuItems.Add(Me.ME_Tweak)
        '
        'ME_File
        '
        Me.ME_File.MenuItems.Add(Me.ME_Close)
        Me.ME_File.MenuItems.Add(Me.MenuItem2)
        Me.ME_File.MenuItems.Add(Me.ME_Save)
        Me.ME_File.MenuItems.Add(Me.ME_Load)
        Me.ME_File.MenuItems.Add(Me.MenuItem21)
        Me.ME_File.MenuItems.Add(Me.ME_Language)
        Me.ME_File.MenuItems.Add(Me.ME_Deli1)
        Me.ME_File.MenuItems.Add(Me.ME_ShortCut)
        Me.ME_File.Text = "File"
        '
        'ME_Close
        '
        Me.ME_Close.Text = "Save/Exit"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'ME_Save
        '
        Me.ME_Save.Text = "Save Settings"
        '
        'ME_Load
        '
        Me.ME_Load.Text = "Load Settings"
        '
        'MenuItem21
        '
        Me.MenuItem21.Text = "-"
        '
        'ME_Language
        '
        Me.ME_Language.Text = "Load Language"
        '
        'ME_Deli1
        '
        Me.ME_Deli1.Text = "-"
        '
        'ME_ShortCut
        '
        Me.ME_ShortCut.Enabled = False
        Me.ME_ShortCut.MenuItems.Add(Me.ME_SC_Bluetooth)
        Me.ME_ShortCut.MenuItems.Add(Me.ME_SC_PocketIE)
        Me.ME_ShortCut.Text = "Create Shortcuts"
        '
        'ME_SC_Bluetooth
        '
        Me.ME_SC_Bluetooth.MenuItems.Add(Me.ME_SC_BT_Enable)
        Me.ME_SC_Bluetooth.MenuItems.Add(Me.ME_SC_BT_Disable)
        Me.ME_SC_Bluetooth.MenuItems.Add(Me.ME_SC_BT_Toogle)
        Me.ME_SC_Bluetooth.MenuItems.Add(Me.MenuItem19)
        Me.ME_SC_Bluetooth.MenuItems.Add(Me.ME_SC_BT_All)
        Me.ME_SC_Bluetooth.Text = "Bluetooth"
        '
        'ME_SC_BT_Enable
        '
        Me.ME_SC_BT_Enable.Text = "Enable"
        '
        'ME_SC_BT_Disable
        '
        Me.ME_SC_BT_Disable.Text = "Disable"
        '
        'ME_SC_BT_Toogle
        '
        Me.ME_SC_BT_Toogle.Text = "Toggle"
        '
        'MenuItem19
        '
        Me.MenuItem19.Text = "-"
        '
        'ME_SC_BT_All
        '
        Me.ME_SC_BT_All.Text = "All"
        '
        'ME_SC_PocketIE
        '
        Me.ME_SC_PocketIE.MenuItems.Add(Me.ME_SC_IE_Clear)
        Me.ME_SC_PocketIE.Text = "PocketIE"
        '
        'ME_SC_IE_Clear
        '
        Me.ME_SC_IE_Clear.Text = "Clear Cache"
        '
        'ME_Tweak
        '
        Me.ME_Tweak.MenuItems.Add(Me.ME_About)
        Me.ME_Tweak.MenuItems.Add(Me.MenuItem6)
        Me.ME_Tweak.MenuItems.Add(Me.ME_Phone)
        Me.ME_Tweak.MenuItems.Add(Me.ME_Security)
        Me.ME_Tweak.MenuItems.Add(Me.ME_Today)
        Me.ME_Tweak.MenuItems.Add(Me.ME_Bluetooth)
        Me.ME_Tweak.MenuItems.Add(Me.ME_Systray)
        Me.ME_Tweak.MenuItems.Add(Me.ME_System)
        Me.ME_Tweak.Text = "Tweaks"
        '
        'ME_About
        '
        Me.ME_About.Text = "About"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "-"
        '
        'ME_Phone
        '
        Me.ME_Phone.MenuItems.Add(Me.ME_Phone_GPRS)
        Me.ME_Phone.MenuItems.Add(Me.ME_Phone_More)
        Me.ME_Phone.MenuItems.Add(Me.MenuItem10)
        Me.ME_Phone.MenuItems.Add(Me.ME_HSDPA_Enable)
        Me.ME_Phone.MenuItems.Add(Me.ME_HSDPA_Disable)
        Me.ME_Phone.Text = "Phone"
        '
        'ME_Phone_GPRS
        '
        Me.ME_Phone_GPRS.Text = "GPRS/G3 Connection"
        '
        'ME_Phone_More
        '
        Me.ME_Phone_More.Text = "More Tweaks"
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = "-"
        '
        'ME_HSDPA_Enable
        '
        Me.ME_HSDPA_Enable.Text = "Enable HSDPA"
        '
        'ME_HSDPA_Disable
        '
        Me.ME_HSDPA_Disable.Text = "Disbale HSDPA"
        '
        'ME_Security
        '
        Me.ME_Security.Text = "Security"
        '
        'ME_Today
        '
        Me.ME_Today.Text = "Today"
        '
        'ME_Bluetooth
        '
        Me.ME_Bluetooth.Text = "Bluetooth"
        '
        'ME_Systray
        '
        Me.ME_Systray.Text = "SysTray"
        '
        'ME_System
        '
        Me.ME_System.Text = "System"
        '
        'p_about
        '
        Me.p_about.Controls.Add(Me.l_Device)
        Me.p_about.Controls.Add(Me.PictureBox1)
        Me.p_about.Controls.Add(Me.Label4)
        Me.p_about.Controls.Add(Me.Label3)
        Me.p_about.Controls.Add(Me.PictureBox3)
        Me.p_about.Controls.Add(Me.Label2)
        Me.p_about.Controls.Add(Me.Label5)
        Me.p_about.Controls.Add(Me.l_thanks)
        Me.p_about.Location = New System.Drawing.Point(0, 65)
        Me.p_about.Size = New System.Drawing.Size(238, 203)
        '
        'l_Device
        '
        Me.l_Device.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.l_Device.ForeColor = System.Drawing.Color.Firebrick
        Me.l_Device.Location = New System.Drawing.Point(5, 70)
        Me.l_Device.Size = New System.Drawing.Size(222, 18)
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(1, 5)
        Me.PictureBox1.Size = New System.Drawing.Size(238, 28)
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(5, 51)
        Me.Label4.Size = New System.Drawing.Size(225, 16)
        Me.Label4.Text = "(C) 2007 by Jan Novak"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(5, 174)
        Me.Label3.Size = New System.Drawing.Size(229, 19)
        Me.Label3.Text = "XDA Developers (xda-developers.com)"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(8, 105)
        Me.PictureBox3.Size = New System.Drawing.Size(163, 49)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 157)
        Me.Label2.Size = New System.Drawing.Size(232, 17)
        Me.Label2.Text = "Paul Ostermann (newsblog.example)"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(5, 34)
        Me.Label5.Size = New System.Drawing.Size(225, 16)
        Me.Label5.Text = "http://www.tweakhome.example"
        '
        'l_thanks
        '
        Me.l_thanks.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.l_thanks.Location = New System.Drawing.Point(4, 91)
        Me.l_thanks.Size = New System.Drawing.Size(228, 21)
        Me.l_thanks.Text = "Special Thanks to:"
        '
        'p_Phone
        '
        Me.p_Phone.BackColor = System.Drawing.SystemColors.Control
        Me.p_Phone.Controls.Add(Me.cb_phone_volbeep)
        Me.p_Phone.Controls.Add(Me.cb_phone_dtmf)
        Me.p_Phone.Controls.Add(Me.l_phonetweaks)
        Me.p_Phone.Controls.Add(Me.cb_phone_timezone)
        Me.p_Phone.Controls.Add(Me.cb_phone_smsnotify)
        Me.p_Phone.Controls.Add(Me.cb_phone_skin)
        Me.p_Phone.Location = New System.Drawing.Point(0, 65)
        Me.p_Phone.Size = New System.Drawing.Size(238, 203)
        Me.p_Phone.Visible = False
        '
        'cb_phone_volbeep
        '
        Me.cb_phone_volbeep.Location = New System.Drawing.Point(3, 104)
        Me.cb_phone_volbeep.Size = New System.Drawing.Size(233, 20)
        Me.cb_phone_volbeep.Text = "Disable beep changing in-call volume"
        '
        'cb_phone_dtmf
        '
        Me.cb_phone_dtmf.Location = New System.Drawing.Point(3, 87)
        Me.cb_phone_dtmf.Size = New System.Drawing.Size(233, 20)
        Me.cb_phone_dtmf.Text = "Enable DTMF Support"
        '
        'l_phonetweaks
        '
        Me.l_phonetweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_phonetweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_phonetweaks.Size = New System.Drawing.Size(127, 19)
        Me.l_phonetweaks.Text = "Phone Tweaks"
        '
        'cb_phone_timezone
        '
        Me.cb_phone_timezone.Location = New System.Drawing.Point(3, 70)
        Me.cb_phone_timezone.Size = New System.Drawing.Size(232, 20)
        Me.cb_phone_timezone.Text = "Show Timezone Tab"
        '
        'cb_phone_smsnotify
        '
        Me.cb_phone_smsnotify.Location = New System.Drawing.Point(3, 53)
        Me.cb_phone_smsnotify.Size = New System.Drawing.Size(231, 20)
        Me.cb_phone_smsnotify.Text = "Disable SMS Sent Notification"
        '
        'cb_phone_skin
        '
        Me.cb_phone_skin.Location = New System.Drawing.Point(3, 36)
        Me.cb_phone_skin.Size = New System.Drawing.Size(231, 20)
        Me.cb_phone_skin.Text = "Disable Phone Skin"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Size = New System.Drawing.Size(238, 68)
        '
        'p_Security
        '
        Me.p_Security.BackColor = System.Drawing.SystemColors.Control
        Me.p_Security.Controls.Add(Me.p_extrom)
        Me.p_Security.Controls.Add(Me.cb_security_mountext)
        Me.p_Security.Controls.Add(Me.cb_security_cert)
        Me.p_Security.Controls.Add(Me.l_securitytweaks)
        Me.p_Security.Location = New System.Drawing.Point(0, 65)
        Me.p_Security.Size = New System.Drawing.Size(241, 203)
        Me.p_Security.Visible = False
        '
        'p_extrom
        '
        Me.p_extrom.BackColor = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.p_extrom.Controls.Add(Me.l_security_unlocked)
        Me.p_extrom.Controls.Add(Me.l_security_risk)
        Me.p_extrom.Controls.Add(Me.cb_security_unlockext)
        Me.p_extrom.Location = New System.Drawing.Point(5, 74)
        Me.p_extrom.Size = New System.Drawing.Size(230, 125)
        '
        'l_security_unlocked
        '
        Me.l_security_unlocked.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.l_security_unlocked.Location = New System.Drawing.Point(3, 2)
        Me.l_security_unlocked.Size = New System.Drawing.Size(224, 32)
        Me.l_security_unlocked.Text = "Your Device has Super-CID and is already unlocked!"
        Me.l_security_unlocked.Visible = False
        '
        'l_security_risk
        '
        Me.l_security_risk.Location = New System.Drawing.Point(2, 34)
        Me.l_security_risk.Size = New System.Drawing.Size(228, 85)
        Me.l_security_risk.Text = "WARNING! If you unlock your EXT_ROM you can write and delete all Files in EXT_ROM. When your Device has Super-CID, EXT_ROM is already unlocked. Use it at your own risk!"
        '
        'cb_security_unlockext
        '
        Me.cb_security_unlockext.Location = New System.Drawing.Point(4, 3)
        Me.cb_security_unlockext.Size = New System.Drawing.Size(220, 21)
        Me.cb_security_unlockext.Text = "Unlock Extended ROM"
        '
        'cb_security_mountext
        '
        Me.cb_security_mountext.Location = New System.Drawing.Point(9, 50)
        Me.cb_security_mountext.Size = New System.Drawing.Size(229, 21)
        Me.cb_security_mountext.Text = "Mount Extended ROM"
        '
        'cb_security_cert
        '
        Me.cb_security_cert.Location = New System.Drawing.Point(9, 32)
        Me.cb_security_cert.Size = New System.Drawing.Size(227, 22)
        Me.cb_security_cert.Text = "Allow non-certified applications"
        '
        'l_securitytweaks
        '
        Me.l_securitytweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_securitytweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_securitytweaks.Size = New System.Drawing.Size(232, 19)
        Me.l_securitytweaks.Text = "Security Tweaks"
        '
        'p_today
        '
        Me.p_today.BackColor = System.Drawing.SystemColors.Control
        Me.p_today.Controls.Add(Me.cb_today_plugin2)
        Me.p_today.Controls.Add(Me.Label10)
        Me.p_today.Controls.Add(Me.cb_today_plugin1)
        Me.p_today.Controls.Add(Me.Label9)
        Me.p_today.Controls.Add(Me.cb_today_plugin)
        Me.p_today.Controls.Add(Me.l_todaytweaks)
        Me.p_today.Location = New System.Drawing.Point(0, 65)
        Me.p_today.Size = New System.Drawing.Size(240, 200)
        Me.p_today.Visible = False
        '
        'cb_today_plugin2
        '
        Me.cb_today_plugin2.Location = New System.Drawing.Point(20, 59)
        Me.cb_today_plugin2.Size = New System.Drawing.Size(216, 16)
        Me.cb_today_plugin2.Text = "Redirect Wireless Plugin"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(4, 58)
        Me.Label10.Size = New System.Drawing.Size(20, 19)
        Me.Label10.Text = "->"
        '
        'cb_today_plugin1
        '
        Me.cb_today_plugin1.Location = New System.Drawing.Point(20, 43)
        Me.cb_today_plugin1.Size = New System.Drawing.Size(218, 16)
        Me.cb_today_plugin1.Text = "Show Wireless Plugin"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 42)
        Me.Label9.Size = New System.Drawing.Size(20, 19)
        Me.Label9.Text = "->"
        '
        'cb_today_plugin
        '
        Me.cb_today_plugin.Location = New System.Drawing.Point(0, 25)
        Me.cb_today_plugin.Size = New System.Drawing.Size(236, 20)
        Me.cb_today_plugin.Text = "Enable Wireless Plugin"
        '
        'l_todaytweaks
        '
        Me.l_todaytweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_todaytweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_todaytweaks.Size = New System.Drawing.Size(230, 19)
        Me.l_todaytweaks.Text = "Today Tweaks"
        '
        'p_bluetooth
        '
        Me.p_bluetooth.BackColor = System.Drawing.SystemColors.Control
        Me.p_bluetooth.Controls.Add(Me.cb_bluetooth_autosuspend)
        Me.p_bluetooth.Controls.Add(Me.cmb_bluetooth_state)
        Me.p_bluetooth.Controls.Add(Me.l_bluetooth_state)
        Me.p_bluetooth.Controls.Add(Me.cmb_bluetooth_sound)
        Me.p_bluetooth.Controls.Add(Me.l_bt_quality)
        Me.p_bluetooth.Controls.Add(Me.cb_bluetooth_sound)
        Me.p_bluetooth.Controls.Add(Me.cb_bluetooth_obex)
        Me.p_bluetooth.Controls.Add(Me.df_bluetooth_dname)
        Me.p_bluetooth.Controls.Add(Me.l_bluetooth_name)
        Me.p_bluetooth.Controls.Add(Me.l_bluetoothtweaks)
        Me.p_bluetooth.Location = New System.Drawing.Point(-1, 66)
        Me.p_bluetooth.Size = New System.Drawing.Size(240, 201)
        Me.p_bluetooth.Visible = False
        '
        'cb_bluetooth_autosuspend
        '
        Me.cb_bluetooth_autosuspend.Location = New System.Drawing.Point(5, 78)
        Me.cb_bluetooth_autosuspend.Size = New System.Drawing.Size(223, 15)
        Me.cb_bluetooth_autosuspend.Text = "Enable Auto Suspend "
        '
        'cmb_bluetooth_state
        '
        Me.cmb_bluetooth_state.Items.Add("PowerOff")
        Me.cmb_bluetooth_state.Items.Add("Connectable")
        Me.cmb_bluetooth_state.Items.Add("Discoverable")
        Me.cmb_bluetooth_state.Location = New System.Drawing.Point(111, 136)
        Me.cmb_bluetooth_state.Size = New System.Drawing.Size(122, 22)
        '
        'l_bluetooth_state
        '
        Me.l_bluetooth_state.Location = New System.Drawing.Point(9, 136)
        Me.l_bluetooth_state.Size = New System.Drawing.Size(101, 20)
        Me.l_bluetooth_state.Text = "Bluetooth State:"
        '
        'cmb_bluetooth_sound
        '
        Me.cmb_bluetooth_sound.Items.Add("Low")
        Me.cmb_bluetooth_sound.Items.Add("Medium")
        Me.cmb_bluetooth_sound.Items.Add("High")
        Me.cmb_bluetooth_sound.Items.Add("Excellent")
        Me.cmb_bluetooth_sound.Location = New System.Drawing.Point(111, 108)
        Me.cmb_bluetooth_sound.Size = New System.Drawing.Size(122, 22)
        '
        'l_bt_quality
        '
        Me.l_bt_quality.Location = New System.Drawing.Point(9, 112)
        Me.l_bt_quality.Size = New System.Drawing.Size(101, 16)
        Me.l_bt_quality.Text = "-> Audio Quality"
        '
        'cb_bluetooth_sound
        '
        Me.cb_bluetooth_sound.Location = New System.Drawing.Point(5, 91)
        Me.cb_bluetooth_sound.Size = New System.Drawing.Size(209, 20)
        Me.cb_bluetooth_sound.Text = "Improve BT A2DP sound quality"
        '
        'cb_bluetooth_obex
        '
        Me.cb_bluetooth_obex.Location = New System.Drawing.Point(5, 63)
        Me.cb_bluetooth_obex.Size = New System.Drawing.Size(223, 15)
        Me.cb_bluetooth_obex.Text = "Enable Object Push (OBEX)"
        '
        'df_bluetooth_dname
        '
        Me.df_bluetooth_dname.Location = New System.Drawing.Point(113, 35)
        Me.df_bluetooth_dname.Size = New System.Drawing.Size(120, 21)
        '
        'l_bluetooth_name
        '
        Me.l_bluetooth_name.Location = New System.Drawing.Point(9, 37)
        Me.l_bluetooth_name.Size = New System.Drawing.Size(102, 18)
        Me.l_bluetooth_name.Text = "BT-Device Name"
        '
        'l_bluetoothtweaks
        '
        Me.l_bluetoothtweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_bluetoothtweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_bluetoothtweaks.Size = New System.Drawing.Size(231, 19)
        Me.l_bluetoothtweaks.Text = "Bluetooth Tweaks"
        '
        'p_systray
        '
        Me.p_systray.BackColor = System.Drawing.SystemColors.Control
        Me.p_systray.Controls.Add(Me.cb_systray_sip)
        Me.p_systray.Controls.Add(Me.cb_systray_wireless)
        Me.p_systray.Controls.Add(Me.cb_systray_battery)
        Me.p_systray.Controls.Add(Me.l_systraytweaks)
        Me.p_systray.Location = New System.Drawing.Point(0, 65)
        Me.p_systray.Size = New System.Drawing.Size(240, 200)
        Me.p_systray.Visible = False
        '
        'cb_systray_sip
        '
        Me.cb_systray_sip.Location = New System.Drawing.Point(8, 64)
        Me.cb_systray_sip.Size = New System.Drawing.Size(226, 17)
        Me.cb_systray_sip.Text = "Enable SIP Indicator"
        '
        'cb_systray_wireless
        '
        Me.cb_systray_wireless.Location = New System.Drawing.Point(8, 48)
        Me.cb_systray_wireless.Size = New System.Drawing.Size(228, 17)
        Me.cb_systray_wireless.Text = "Hide Wireless Mananger Icon"
        '
        'cb_systray_battery
        '
        Me.cb_systray_battery.Location = New System.Drawing.Point(8, 31)
        Me.cb_systray_battery.Size = New System.Drawing.Size(228, 20)
        Me.cb_systray_battery.Text = "Hide Battery Icon"
        '
        'l_systraytweaks
        '
        Me.l_systraytweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_systraytweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_systraytweaks.Size = New System.Drawing.Size(230, 19)
        Me.l_systraytweaks.Text = "SysTray Tweaks"
        '
        'p_GRPS
        '
        Me.p_GRPS.BackColor = System.Drawing.SystemColors.Control
        Me.p_GRPS.Controls.Add(Me.cmb_gprs_button)
        Me.p_GRPS.Controls.Add(Me.cb_grps_auto)
        Me.p_GRPS.Controls.Add(Me.lb_grps_connections)
        Me.p_GRPS.Controls.Add(Me.l_gprstweaks)
        Me.p_GRPS.Controls.Add(Me.cb_gprs_alwayon)
        Me.p_GRPS.Location = New System.Drawing.Point(0, 65)
        Me.p_GRPS.Size = New System.Drawing.Size(238, 203)
        Me.p_GRPS.Visible = False
        '
        'cmb_gprs_button
        '
        Me.cmb_gprs_button.Items.Add("Hide Disconnect Button and Timer")
        Me.cmb_gprs_button.Items.Add("Show Disconnect Button")
        Me.cmb_gprs_button.Items.Add("Show Disconnect Button and Timer")
        Me.cmb_gprs_button.Location = New System.Drawing.Point(7, 39)
        Me.cmb_gprs_button.Size = New System.Drawing.Size(221, 22)
        '
        'cb_grps_auto
        '
        Me.cb_grps_auto.Location = New System.Drawing.Point(3, 62)
        Me.cb_grps_auto.Size = New System.Drawing.Size(231, 20)
        Me.cb_grps_auto.Text = "Enable GPRS/G3 Auto Attach"
        '
        'lb_grps_connections
        '
        Me.lb_grps_connections.Location = New System.Drawing.Point(26, 101)
        Me.lb_grps_connections.Size = New System.Drawing.Size(190, 58)
        '
        'l_gprstweaks
        '
        Me.l_gprstweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_gprstweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_gprstweaks.Size = New System.Drawing.Size(231, 19)
        Me.l_gprstweaks.Text = "GPRS/G3 Tweaks"
        '
        'cb_gprs_alwayon
        '
        Me.cb_gprs_alwayon.Location = New System.Drawing.Point(3, 80)
        Me.cb_gprs_alwayon.Size = New System.Drawing.Size(232, 20)
        Me.cb_gprs_alwayon.Text = "Set Connection AlwaysOn"
        '
        'p_System
        '
        Me.p_System.BackColor = System.Drawing.SystemColors.Control
        Me.p_System.Controls.Add(Me.cb_system_gps)
        Me.p_System.Controls.Add(Me.cb_system_battery)
        Me.p_System.Controls.Add(Me.cb_system_movingcharge)
        Me.p_System.Controls.Add(Me.cb_system_window_ani)
        Me.p_System.Controls.Add(Me.cb_system_menu_ani)
        Me.p_System.Controls.Add(Me.cb_system_cleartype)
        Me.p_System.Controls.Add(Me.l_systemtweaks)
        Me.p_System.Controls.Add(Me.cb_system_usbcharge)
        Me.p_System.Location = New System.Drawing.Point(0, 65)
        Me.p_System.Size = New System.Drawing.Size(238, 203)
        Me.p_System.Visible = False
        '
        'cb_system_gps
        '
        Me.cb_system_gps.Location = New System.Drawing.Point(3, 140)
        Me.cb_system_gps.Size = New System.Drawing.Size(229, 20)
        Me.cb_system_gps.Text = "Show GPS Icon in Settings"
        '
        'cb_system_battery
        '
        Me.cb_system_battery.Location = New System.Drawing.Point(3, 122)
        Me.cb_system_battery.Size = New System.Drawing.Size(233, 20)
        Me.cb_system_battery.Text = "Increase Battery life"
        '
        'cb_system_movingcharge
        '
        Me.cb_system_movingcharge.Location = New System.Drawing.Point(3, 104)
        Me.cb_system_movingcharge.Size = New System.Drawing.Size(227, 20)
        Me.cb_system_movingcharge.Text = "Show Moving ChargeBar"
        '
        'cb_system_window_ani
        '
        Me.cb_system_window_ani.Location = New System.Drawing.Point(3, 87)
        Me.cb_system_window_ani.Size = New System.Drawing.Size(227, 20)
        Me.cb_system_window_ani.Text = "Enable Window Animations"
        '
        'cb_system_menu_ani
        '
        Me.cb_system_menu_ani.Location = New System.Drawing.Point(3, 70)
        Me.cb_system_menu_ani.Size = New System.Drawing.Size(227, 20)
        Me.cb_system_menu_ani.Text = "Enable Menu Animations"
        '
        'cb_system_cleartype
        '
        Me.cb_system_cleartype.Location = New System.Drawing.Point(3, 53)
        Me.cb_system_cleartype.Size = New System.Drawing.Size(232, 20)
        Me.cb_system_cleartype.Text = "Enable ClearType in Landscape"
        '
        'l_systemtweaks
        '
        Me.l_systemtweaks.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.l_systemtweaks.Location = New System.Drawing.Point(4, 5)
        Me.l_systemtweaks.Size = New System.Drawing.Size(232, 19)
        Me.l_systemtweaks.Text = "System Tweaks"
        '
        'cb_system_usbcharge
        '
        Me.cb_system_usbcharge.Location = New System.Drawing.Point(3, 36)
        Me.cb_system_usbcharge.Size = New System.Drawing.Size(232, 20)
        Me.cb_system_usbcharge.Text = "Enable USB Charging"
        '
        'p_apply
        '
        Me.p_apply.BackColor = System.Drawing.SystemColors.Control
        Me.p_apply.Controls.Add(Me.lv_apply)
        Me.p_apply.Controls.Add(Me.pb_Abort)
        Me.p_apply.Controls.Add(Me.pb_Save)
        Me.p_apply.Controls.Add(Me.l_apply)
        Me.p_apply.Location = New System.Drawing.Point(0, 65)
        Me.p_apply.Size = New System.Drawing.Size(238, 203)
        Me.p_apply.Visible = False
        '
        'lv_apply
        '
        Me.lv_apply.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lv_apply.FullRowSelect = True
        Me.lv_apply.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lv_apply.Location = New System.Drawing.Point(5, 25)
        Me.lv_apply.Size = New System.Drawing.Size(227, 142)
        Me.lv_apply.View = System.Windows.Forms.View.SmallIcon
        '
        'pb_Abort
        '
        Me.pb_Abort.Location = New System.Drawing.Point(5, 173)
        Me.pb_Abort.Size = New System.Drawing.Size(100, 23)
        Me.pb_Abort.Text = "Abort"
        '
        'pb_Save
        '
        Me.pb_Save.Location = New System.Drawing.Point(134, 173)
        Me.pb_Save.Size = New System.Drawing.Size(100, 23)
        Me.pb_Save.Text = "Save"
        '
        'l_apply
        '
        Me.l_apply.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.l_apply.Location = New System.Drawing.Point(4, 5)
        Me.l_apply.Size = New System.Drawing.Size(231, 19)
        Me.l_apply.Text = "Apply the following changes:"
        '
        'fMain
        '
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.p_about)
        Me.Controls.Add(Me.p_today)
        Me.Controls.Add(Me.p_System)
        Me.Controls.Add(Me.p_GRPS)
        Me.Controls.Add(Me.p_Security)
        Me.Controls.Add(Me.p_Phone)
        Me.Controls.Add(Me.p_apply)
        Me.Controls.Add(Me.p_bluetooth)
        Me.Controls.Add(Me.p_systray)
        Me.Controls.Add(Me.PictureBox2)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "HTweakC 2.1b"
    End Sub

End Class
