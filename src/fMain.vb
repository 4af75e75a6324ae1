' Shows the device's current tweak values in checkboxes, combo boxes and a connection list, lets
' the user change them, and writes only the differences back to a single Device object. fMain_Load
' applies the last saved language file, builds the language menu and detects the device from its
' OEM string. The Get* methods then copy device state into the controls. SetChangesToApply is the
' one comparison pass: in display mode it fills the apply list and reports whether anything
' differs, and in write mode it pushes the differences to the device. HTweakC.ini beside the
' executable holds Name=Value lines for saved control values and for LastLanguage. The shared
' flags IsOnRead and IsSaved stop event handlers and the close prompt from acting while the code
' itself changes state.
Imports HTweakC.HTCDevice


Public Class fMain

#Region " Form Generated Code "

    Public Sub New()
        MyBase.New()

        ' Der Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' The only Device instance on the form. The Get* methods read from it, and SetChangesToApply
    ''' in write mode writes to it. Its ThisDeviceID is set by GetDeviceInfo and decides which
    ''' device-specific controls are enabled, read and compared.
    ''' </summary>
    Private MyDevice As New Device
    ''' <summary>
    ''' True while code, not the user, changes cmb_bluetooth_state. While it is set,
    ''' cmb_bluetooth_state_SelectedIndexChanged does not write the index to
    ''' MyDevice.Bluetooth.State. Every place that raises it lowers it again afterwards, or later
    ''' user choices would never reach the device.
    ''' </summary>
    Private IsOnRead As Boolean = False
    ''' <summary>
    ''' Set True only by the deliberate close paths, pb_Save_Click and ME_Close_Click when nothing
    ''' differs. fMain_Closing then closes without running the unsaved-changes check.
    ''' </summary>
    Private IsSaved As Boolean = False

    ''' <summary>
    ''' Cursor ID handed to LoadCursor by ShowWaitCursor when the wait cursor is switched on.
    ''' </summary>
    Private hourGlassCursorID As Integer = 32514

    ''' <summary>
    ''' The Shared fields hold the UI text currently in use. They start with the English defaults
    ''' below, and SetLanguageString overwrites them from a .lng file. MenuClick and HSDPASwitch
    ''' decide what to do by comparing a menu item's Text with these fields. For that reason a menu
    ''' caption and its ls field must always hold the same string, and SetLanguageString updates
    ''' both together.
    ''' </summary>
    Public Class LanguageControl
        ' dont use "ls" as Namespace of Language-Files ' 

        Public Shared lsDevice As String = "Device"
        Public Shared lsUnknown As String = "unkown"
        Public Shared lsUnsupportetDeviceID As String = "Unsupportet Device ID"
        Public Shared lsSetTo As String = "Set now to"
        Public Shared lsOn As String = "On"
        Public Shared lsOff As String = "Off"

        ''' <summary>
        ''' Contains a real line break. In a language file the same break is written as "|", which
        ''' SetLanguageString turns back into vbCrLf.
        ''' </summary>
        Public Shared lsSoftResetQuestion As String = "All Settings saved." & vbCrLf & "Soft-Reset your Device now?"
        Public Shared lsExitQuestion As String = "Exit Application without Save Settings?"
        Public Shared lsSettingsSaved As String = "All Settings saved in HTweakC.ini!"
        Public Shared lsSettingsLoaded As String = "All Settings loaded from HTweakC.ini!"
        Public Shared lsSettingsNotLoaded As String = "No Settings found!"

        Public Shared lsMenuClose As String = "Save/Exit"
        Public Shared lsMenuTweak As String = "Tweaks"
        Public Shared lsMenuAbout As String = "About"
        Public Shared lsMenuPhone As String = "Phone"
        Public Shared lsMenuGPRS As String = "GPRS/G3 Connection"
        Public Shared lsMenuPhoneMore As String = "More Tweaks"
        ''' <summary>
        ''' HSDPASwitch enables HSDPA only when the clicked caption equals this string, so it must
        ''' differ from lsMenuDisbaleHSDPA.
        ''' </summary>
        Public Shared lsMenuEnableHSDPA As String = "Enable HSDPA"
        Public Shared lsMenuDisbaleHSDPA As String = "Disable HSDPA"
        Public Shared lsMenuSecurity As String = "Security"
        Public Shared lsMenuToday As String = "Today"
        Public Shared lsMenuBluetooth As String = "Bluetooth"
        Public Shared lsMenuSysTray As String = "SysTray"
        Public Shared lsMenuSystem As String = "System"
        Public Shared lsMenuFile As String = "File"
        Public Shared lsMenuLoadSettings As String = "Load Settings"
        Public Shared lsMenuSaveSettings As String = "Save Settings"

        ''' <summary>
        ''' Only this field is ever updated for this key. fMain_Load removes the matching
        ''' ME_ShortCut item from the File menu.
        ''' </summary>
        Public Shared lsMenuShortCut As String = "Create Shortcuts"
        Public Shared lsMenuSCBluetooth As String = "Bluetooth"
        Public Shared lsMenuSCBTEnable As String = "Enable"
        Public Shared lsMenuSCBTDisable As String = "Disable"
        Public Shared lsMenuSCBToogle As String = "Toggle"
        Public Shared lsMenuSCBTAll As String = "All"
        Public Shared lsMenuSCPocketIE As String = "Pocket IE"
        Public Shared lsMenuSCIEClear As String = "Clear Cache"

        Public Shared lsMenuLanguage As String = "Load Language"

    End Class
    Private Language As New LanguageControl


    ''' <summary>
    ''' Native cursor call from the device's Coredll.dll. ShowWaitCursor passes handle 0 to remove
    ''' the cursor.
    ''' </summary>
    Private Declare Function SetCursor Lib "Coredll.dll" Alias "SetCursor" (ByVal cursorHandle As Integer) As Integer
    ''' <summary>
    ''' With 0 as the first argument, the cursor ID is taken as one of the system's predefined
    ''' cursors rather than a resource of a module.
    ''' </summary>
    Public Declare Function LoadCursor Lib "Coredll.dll" (ByVal zeroValue As Integer, _
                                                                    ByVal cursorID As Integer) As Integer
    ''' <summary>
    ''' True loads the cursor for hourGlassCursorID and sets it. False sets handle 0, which removes
    ''' it. Callers pair True with False, and the error paths call False before showing a message
    ''' box so the cursor is not left on during the dialog.
    ''' </summary>
    Public Sub ShowWaitCursor(ByVal ShowCursor As Boolean)

        Dim cursorHandle As Integer = 0
        If ShowCursor Then
            cursorHandle = LoadCursor(0, hourGlassCursorID)
        End If

        SetCursor(cursorHandle)
    End Sub

    ''' <summary>
    ''' Finds a control from its name by reflection. It looks for an instance field, public or not
    ''' and matched case-insensitively, named "_" plus the name. For example, "cb_phone_dtmf" is
    ''' looked up as "_cb_phone_dtmf". This relies on the form keeping each control in a field with
    ''' a leading underscore. If no field is found, GetField returns Nothing and GetValue throws;
    ''' that, or a value that is not a Control, ends in the Catch and returns Nothing.
    ''' </summary>
    Overloads Function GetControlByName(ByVal name As String) As Control
        Try
            Return CType(Me.GetType.GetField("_" & name, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).GetValue(Me), Control)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Applies the language file "&lt;exe dir&gt;\FileName.lng" line by line. If the file is
    ''' missing, it returns False and changes nothing, so callers only record a language that really
    ''' loaded. It returns True once the whole file has been read. A line that fails to apply does
    ''' not stop the read, because SetLanguageString handles its own errors.
    ''' </summary>
    Public Function ReadLanguageFile(ByVal FileName As String) As Boolean
        ' The directory of the running executable, taken from its first module. The same
        ' expression locates HTweakC.ini, so language files and settings both have to sit beside
        ' the executable.
        Dim ExecutingPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        Dim FullFileName As String = ExecutingPath + "\" + FileName + ".lng"
        If Not IO.File.Exists(FullFileName) Then
            Return False
        End If

        Dim strLine As String
        ShowWaitCursor(True)
        Dim objReader As New System.IO.StreamReader(FullFileName, System.Text.Encoding.Default)

        Do
            ' ReadLine returns Nothing at end of file. That value both ends the loop and is
            ' filtered out below.
            strLine = objReader.ReadLine()

            If strLine Is Nothing = False Then
                ' IndexOf > 0 requires at least one key character before the "=". Lines without
                ' "=" and lines starting with "=" are skipped.
                If strLine.IndexOf("=") > 0 Then
                    SetLanguageString(strLine)
                End If
            End If
        Loop Until strLine Is Nothing

        objReader.Close()
        ShowWaitCursor(False)

        Return True


    End Function

    ''' <summary>
    ''' Applies one "key=value" line. The line is split at every "="; strArr(0) is the key and
    ''' strArr(1) the value, so any text after a second "=" is dropped. For example, "lsOn=Ein" sets
    ''' lsOn to "Ein". Fixed ls keys update the Shared strings, and the menu keys also update the
    ''' matching menu item. The cmb_* keys replace single combo items. Any other key is treated as a
    ''' control name. The first matching key returns, and any exception shows a message and abandons
    ''' only this line.
    ''' </summary>
    Private Sub SetLanguageString(ByVal Line As String)
        Try
            Dim strArr() As String = Line.Split("=")
            If strArr(0) = "lsDevice" Then
                LanguageControl.lsDevice = strArr(1)
                Return
            End If
            If strArr(0) = "lsUnknown" Then
                LanguageControl.lsUnknown = strArr(1)
                Return
            End If
            ' The file key is "lsUnsupportetID", which is not the same as the field name it fills.
            If strArr(0) = "lsUnsupportetID" Then
                LanguageControl.lsUnsupportetDeviceID = strArr(1)
                Return
            End If
            If strArr(0) = "lsSetTo" Then
                LanguageControl.lsSetTo = strArr(1)
                Return
            End If
            If strArr(0) = "lsOn" Then
                LanguageControl.lsOn = strArr(1)
                Return
            End If
            If strArr(0) = "lsOff" Then
                LanguageControl.lsOff = strArr(1)
                Return
            End If
            ' "|" in the value becomes a line break. For example, "Saved|Reset now?" splits into
            ' {"Saved","Reset now?"}: l=1 appends "Saved" plus vbCrLf, and l=2 appends "Reset
            ' now?" with no trailing break. Because the test is IndexOf > 0, a value whose only
            ' "|" is at position 0 is not split and is used unchanged.
            If strArr(0) = "lsSoftResetQuestion" Then
                ' The field is cleared first because the loop builds it up by appending.
                LanguageControl.lsSoftResetQuestion = ""
                If strArr(1).IndexOf("|") > 0 Then
                    Dim arrMsg() As String = strArr(1).Split("|")
                    ' The loop counts from 1, so "l < arrMsg.Length" puts a break between parts
                    ' but not after the last part.
                    For l As Int16 = 1 To arrMsg.Length
                        LanguageControl.lsSoftResetQuestion = LanguageControl.lsSoftResetQuestion & arrMsg(l - 1)
                        If l < arrMsg.Length Then
                            LanguageControl.lsSoftResetQuestion = LanguageControl.lsSoftResetQuestion & vbCrLf
                        End If
                    Next
                Else
                    LanguageControl.lsSoftResetQuestion = strArr(1)
                End If
                Return
            End If
            If strArr(0) = "lsExitQuestion" Then
                LanguageControl.lsExitQuestion = strArr(1)
                Return
            End If
            If strArr(0) = "lsSettingsSaved" Then
                LanguageControl.lsSettingsSaved = strArr(1)
                Return
            End If
            If strArr(0) = "lsSettingsLoaded" Then
                LanguageControl.lsSettingsLoaded = strArr(1)
                Return
            End If
            If strArr(0) = "lsSettingsNotLoaded" Then
                LanguageControl.lsSettingsNotLoaded = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuClose" Then
                ' The menu caption and the ls field are set together. MenuClick compares the
                ' clicked item's Text against the ls field, so changing only one of them would
                ' stop that menu item from showing its panel.
                ME_Close.Text = strArr(1)
                LanguageControl.lsMenuClose = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuTweak" Then
                ME_Tweak.Text = strArr(1)
                LanguageControl.lsMenuTweak = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuAbout" Then
                ME_About.Text = strArr(1)
                LanguageControl.lsMenuAbout = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuPhone" Then
                ME_Phone.Text = strArr(1)
                LanguageControl.lsMenuPhone = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuGPRS" Then
                ME_Phone_GPRS.Text = strArr(1)
                LanguageControl.lsMenuGPRS = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuPhoneMore" Then
                ME_Phone_More.Text = strArr(1)
                LanguageControl.lsMenuPhoneMore = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuEnableHSDPA" Then
                ME_HSDPA_Enable.Text = strArr(1)
                LanguageControl.lsMenuEnableHSDPA = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuDisbaleHSDPA" Then
                ME_HSDPA_Disable.Text = strArr(1)
                LanguageControl.lsMenuDisbaleHSDPA = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSecurity" Then
                ME_Security.Text = strArr(1)
                LanguageControl.lsMenuSecurity = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuToday" Then
                ME_Today.Text = strArr(1)
                LanguageControl.lsMenuToday = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuBluetooth" Then
                ME_Bluetooth.Text = strArr(1)
                LanguageControl.lsMenuBluetooth = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSysTray" Then
                ME_Systray.Text = strArr(1)
                LanguageControl.lsMenuSysTray = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSystem" Then
                ME_System.Text = strArr(1)
                LanguageControl.lsMenuSystem = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuFile" Then
                ME_File.Text = strArr(1)
                LanguageControl.lsMenuFile = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuLoadSettings" Then
                ME_Load.Text = strArr(1)
                LanguageControl.lsMenuLoadSettings = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSaveSettings" Then
                ME_Save.Text = strArr(1)
                LanguageControl.lsMenuSaveSettings = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuShortCut" Then
                ' Only the Shared string changes for this key; no menu item text is set here.
                LanguageControl.lsMenuShortCut = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCBluetooth" Then
                ME_SC_Bluetooth.Text = strArr(1)
                LanguageControl.lsMenuSCBluetooth = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCBTEnable" Then
                ME_SC_BT_Enable.Text = strArr(1)
                LanguageControl.lsMenuSCBTEnable = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCBTDisable" Then
                ME_SC_BT_Disable.Text = strArr(1)
                LanguageControl.lsMenuSCBTDisable = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCBToogle" Then
                ME_SC_BT_Toogle.Text = strArr(1)
                LanguageControl.lsMenuSCBToogle = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCBTAll" Then
                ME_SC_BT_All.Text = strArr(1)
                LanguageControl.lsMenuSCBTAll = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCPocketIE" Then
                ME_SC_PocketIE.Text = strArr(1)
                LanguageControl.lsMenuSCPocketIE = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuSCIEClear" Then
                ME_SC_IE_Clear.Text = strArr(1)
                LanguageControl.lsMenuSCIEClear = strArr(1)
                Return
            End If
            If strArr(0) = "lsMenuLanguage" Then
                ME_Language.Text = strArr(1)
                LanguageControl.lsMenuLanguage = strArr(1)
                Return
            End If

            ' The cmb_* keys use 1-based suffixes that map to 0-based item positions, so "_1"
            ' means Items(0). The selected index is saved before the item text is replaced and
            ' written back afterwards, so the shown choice stays where it was. For example, with
            ' item 2 selected, "cmb_gprs_button_3=X" renames item 2 and selects 2 again.
            Dim SavedIndex As Int16 = 0
            If strArr(0) = "cmb_gprs_button_1" Then
                SavedIndex = cmb_gprs_button.SelectedIndex
                cmb_gprs_button.Items(0) = strArr(1)
                cmb_gprs_button.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_gprs_button_2" Then
                SavedIndex = cmb_gprs_button.SelectedIndex
                cmb_gprs_button.Items(1) = strArr(1)
                cmb_gprs_button.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_gprs_button_3" Then
                SavedIndex = cmb_gprs_button.SelectedIndex
                cmb_gprs_button.Items(2) = strArr(1)
                cmb_gprs_button.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_bluetooth_sound_1" Then
                SavedIndex = cmb_bluetooth_sound.SelectedIndex
                cmb_bluetooth_sound.Items(0) = strArr(1)
                cmb_bluetooth_sound.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_bluetooth_sound_2" Then
                SavedIndex = cmb_bluetooth_sound.SelectedIndex
                cmb_bluetooth_sound.Items(1) = strArr(1)
                cmb_bluetooth_sound.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_bluetooth_sound_3" Then
                SavedIndex = cmb_bluetooth_sound.SelectedIndex
                cmb_bluetooth_sound.Items(2) = strArr(1)
                cmb_bluetooth_sound.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_bluetooth_sound_4" Then
                SavedIndex = cmb_bluetooth_sound.SelectedIndex
                cmb_bluetooth_sound.Items(3) = strArr(1)
                cmb_bluetooth_sound.SelectedIndex = SavedIndex
                Return
            End If
            If strArr(0) = "cmb_bluetooth_state_1" Then
                ' set to true, because on change the bt-state switch off in selectedindexcahnged !!! ' 
                IsOnRead = True
                SavedIndex = cmb_bluetooth_state.SelectedIndex
                cmb_bluetooth_state.Items(0) = strArr(1)
                cmb_bluetooth_state.SelectedIndex = SavedIndex
                ' Lowered straight after the restore, so later user choices in the combo reach the
                ' device again.
                IsOnRead = False
                Return
            End If
            If strArr(0) = "cmb_bluetooth_state_2" Then
                ' set to true, because on change the bt-state switch off in selectedindexcahnged !!! ' 
                IsOnRead = True
                SavedIndex = cmb_bluetooth_state.SelectedIndex
                cmb_bluetooth_state.Items(1) = strArr(1)
                cmb_bluetooth_state.SelectedIndex = SavedIndex
                IsOnRead = False
                Return
            End If
            If strArr(0) = "cmb_bluetooth_state_3" Then
                ' set to true, because on change the bt-state switch off in selectedindexcahnged !!! ' 
                IsOnRead = True
                SavedIndex = cmb_bluetooth_state.SelectedIndex
                cmb_bluetooth_state.Items(2) = strArr(1)
                cmb_bluetooth_state.SelectedIndex = SavedIndex
                IsOnRead = False
                Return
            End If

            ' Any other key is taken as a control name, and its value becomes the control's Text.
            ' For example, "cb_phone_dtmf=Tone dialing" renames that checkbox. Names with no
            ' matching control return Nothing and the line is ignored without a message.
            ' Invalidate followed by DoEvents repaints the control at once instead of after the
            ' whole file.
            Dim ctrl As Control = GetControlByName(strArr(0))
            If Not ctrl Is Nothing Then
                ctrl.Text = strArr(1)
                ctrl.Invalidate()
                Application.DoEvents()
            End If
        Catch ex As Exception
            MsgBox("Exception set Language String: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one submenu item under ME_Language for each *.lng file in the executable's directory.
    ''' The caption is the file name without its four-character ".lng" ending, so "Deutsch.lng"
    ''' appears as "Deutsch". SwitchLanguage_Click passes that caption to ReadLanguageFile, which
    ''' adds ".lng" back. Items are appended on every call, and fMain_Load makes the only call.
    ''' </summary>
    Private Sub LoadLanguageMenu()
        Try
            Dim ExecutingPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
            Dim dirInfo As New System.IO.DirectoryInfo(ExecutingPath)
            Dim arrFileInfo() As System.IO.FileInfo = dirInfo.GetFiles("*.lng")

            For Each fiFileInfo As System.IO.FileInfo In arrFileInfo
                Dim lng As New MenuItem
                lng.Text = fiFileInfo.Name.Substring(0, fiFileInfo.Name.Length - 4)
                AddHandler lng.Click, AddressOf SwitchLanguage_Click
                ME_Language.MenuItems.Add(lng)
            Next
        Catch ex As Exception
            MsgBox("Exception creating Language Menu: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Sets one key in HTweakC.ini by reading the whole file, replacing or appending the line, and
    ''' writing the whole file again. Lines without "=" after position 0 are not kept in the
    ''' rewrite. Keys match exactly, including case. For example, with "a=1" and "b=2",
    ''' SaveSetting("b","5") writes "a=1","b=5", and SaveSetting("c","7") appends "c=7". Because
    ''' each call is a full read and write, SaveSettingsToFile rewrites the file once per key, 25
    ''' times.
    ''' </summary>
    Private Sub SaveSetting(ByVal Name As String, ByVal Value As String)

        Dim ExecutingPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        Dim strFileName As String = ExecutingPath + "\HTweakC.ini"

        Dim chtList As New ArrayList
        Dim chtNew As New ArrayList
        Dim asLine, asLineNew As String

        Dim SettingFound As Boolean = False

        If IO.File.Exists(strFileName) = False Then
            ' With no file there is nothing to read, so the new line is the entire content that
            ' will be written.
            SettingFound = True
            asLineNew = Name & "=" & Value
            chtNew.Add(asLineNew)
        Else
            Try
                Dim objReader As New System.IO.StreamReader(strFileName)
                Do
                    asLine = objReader.ReadLine()

                    If asLine Is Nothing = False Then
                        If asLine.IndexOf("=") > 0 Then
                            chtList.Add(asLine)
                        End If
                    End If
                Loop Until asLine Is Nothing

                objReader.Close()

                asLine = Nothing

                ' asLine is reused as the loop variable. Every line that matches Name is rebuilt
                ' as key plus the new value, so duplicate keys all receive the value. Unmatched
                ' lines are copied unchanged.
                For Each asLine In chtList
                    Dim asSplit() As String = asLine.Split("=")
                    If asSplit(0) = Name Then
                        asLine = asSplit(0) & "=" & Value
                        SettingFound = True
                    End If
                    chtNew.Add(asLine)
                Next

                ' Appended only when no existing line carried the key, which keeps one line per
                ' new key.
                If SettingFound = False Then
                    asLineNew = Name & "=" & Value
                    chtNew.Add(asLineNew)
                End If

            Catch ex As Exception
                MsgBox("Exception reading INI: " & ex.Message, MsgBoxStyle.Critical)
            End Try
        End If

        ' StreamWriter on the path overwrites any existing file, so chtNew must already hold every
        ' line that should survive.
        Try
            ' now write the file
            Dim objWriter As New System.IO.StreamWriter(strFileName)
            For Each asLineNew In chtNew
                objWriter.WriteLine(asLineNew)
            Next

            objWriter.Flush()
            objWriter.Close()
        Catch ex As Exception
            MsgBox("Exception writing INI: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the value of the first line whose key equals Name exactly, including case. For
    ''' example, "LastLanguage=Deutsch" gives "Deutsch". It returns Nothing when the file is missing
    ''' or no key matches, and also after a read error, which is reported in a message box. A line
    ''' like "Name=" returns "" rather than Nothing, so callers treat an empty value as present.
    ''' </summary>
    Private Function GetSetting(ByVal Name As String) As String
        Dim retVal As String = Nothing
        Dim iniFilename, asLine As String
        Try
            Dim ExecutingPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
            iniFilename = ExecutingPath + "\HTweakC.ini"
            If IO.File.Exists(iniFilename) = False Then
                Return Nothing
            End If

            Dim objReader As New System.IO.StreamReader(iniFilename)
            Do
                asLine = objReader.ReadLine()
                If asLine Is Nothing = False Then
                    If asLine.IndexOf("=") > 0 Then
                        Dim asSplit() As String = asLine.Split("=")
                        If asSplit(0) = Name Then
                            retVal = asSplit(1)
                            ' Stops at the first match, so a later duplicate key is never seen.
                            ' The reader is still closed below because Exit Do continues after the
                            ' loop.
                            Exit Do
                        End If
                    End If
                End If
            Loop Until asLine Is Nothing
            objReader.Close()
        Catch ex As Exception
            MsgBox("Exception reading INI: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Produces the "(On)"/"(Off)" word in the current language for the rows of the apply list.
    ''' </summary>
    Private Function BoolToString(ByVal Value As Boolean) As String
        If Value Then Return LanguageControl.lsOn
        Return LanguageControl.lsOff
    End Function

    ''' <summary>
    ''' Gives a checkbox value from the INI. A stored value is True only if it reads "true" in any
    ''' case, which matches the "True" written by Boolean.ToString; any other text, including "",
    ''' gives False. With no stored value, the checkbox of the same name keeps its current state, or
    ''' True if no such checkbox exists. Errors also give True.
    ''' </summary>
    Private Function CBStringToBool(ByVal Name As String) As Boolean
        Try
            Dim StringValue As String = GetSetting(Name)
            If StringValue Is Nothing Then
                Dim cb As CheckBox = CType(GetControlByName(Name), CheckBox)
                If cb Is Nothing = False Then
                    Return cb.Checked
                End If
                Return True
            End If
            Return (StringValue.ToLower = "true")
        Catch ex As Exception
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Gives a combo index from the INI. For example, "2" becomes 2. Text that CInt cannot convert,
    ''' or a number outside the Int16 range, throws and gives -1. With no stored value, the
    ''' same-named combo keeps its current index, or -1 if no combo is found. Assigning -1 to
    ''' SelectedIndex clears the selection.
    ''' </summary>
    Private Function CBStringToInt(ByVal Name As String) As Int16
        Try
            Dim StringValue As String = GetSetting(Name)
            If StringValue Is Nothing Then
                Dim cmb As ComboBox = CType(GetControlByName(Name), ComboBox)
                If cmb Is Nothing = False Then
                    Return cmb.SelectedIndex
                End If
                Return -1
            End If
            Return CInt(StringValue)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Gives text from the INI. With no stored value, the same-named TextBox keeps its current
    ''' text, or the literal "NA" if none is found; "NA" is also returned after an error.
    ''' </summary>
    Private Function CBStringToString(ByVal Name As String) As String
        Try
            Dim StringValue As String = GetSetting(Name)
            If StringValue Is Nothing Then
                Dim tb As TextBox = CType(GetControlByName(Name), TextBox)
                If tb Is Nothing = False Then
                    Return tb.Text
                End If
                Return "NA"
            End If
            Return StringValue
        Catch ex As Exception
            Return "NA"
        End Try
    End Function

    ''' <summary>
    ''' Adds one apply-list row in the form "(state) caption addon", using the checkbox's new state.
    ''' For example, a ticked box captioned "Auto attach" gives "(On) Auto attach". Addon supplies
    ''' extra detail such as the chosen combo item in parentheses.
    ''' </summary>
    Private Sub CBText(ByVal Sender As CheckBox, Optional ByVal Addon As String = "")
        Try
            Dim lvi As New ListViewItem("(" & BoolToString(Sender.Checked) & ") " & Sender.Text & Addon)
            lv_apply.Items.Add(lvi)
        Catch ex As Exception
            MsgBox("Exception creating CBText: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an apply-list row that is not tied to a checkbox's state, used for text and combo
    ''' changes.
    ''' </summary>
    Private Sub ListText(ByVal Text As String)
        Dim lvi As New ListViewItem(Text)
        lv_apply.Items.Add(lvi)
    End Sub

    ''' <summary>
    ''' Compares every tweakable control with the device's current value in one fixed pass. With
    ''' DisplayOnly True, it lists each difference in lv_apply and writes nothing. With False, it
    ''' writes each differing value to MyDevice. In both modes it returns True if anything differed,
    ''' which is why the close paths use display mode to test for unsaved changes. An exception
    ''' stops the remaining comparisons and returns False. In write mode, the settings already
    ''' written before that point stay written.
    ''' </summary>
    Private Function SetChangesToApply(ByVal DisplayOnly As Boolean) As Boolean
        Dim retval As Boolean = False
        Try
            ShowWaitCursor(True)
            ' Cleared in both modes, so after a write pass the list is empty.
            lv_apply.Items.Clear()

            If MyDevice.SysTray.HideBatteryIcon <> cb_systray_battery.Checked Then
                If DisplayOnly Then
                    CBText(Me.cb_systray_battery)
                Else
                    MyDevice.SysTray.HideBatteryIcon = cb_systray_battery.Checked
                End If
                retval = True
            End If
            If cb_systray_wireless.Checked <> MyDevice.SysTray.HideWirelessManIcon Then
                If DisplayOnly Then
                    CBText(Me.cb_systray_wireless)
                Else
                    MyDevice.SysTray.HideWirelessManIcon = cb_systray_wireless.Checked
                End If
                retval = True
            End If
            If MyDevice.SysTray.EnableSIPIndicator <> cb_systray_sip.Checked Then
                If DisplayOnly Then
                    CBText(Me.cb_systray_sip)
                Else
                    MyDevice.SysTray.EnableSIPIndicator = cb_systray_sip.Checked
                End If
                retval = True
            End If

            ' Only compared while the checkbox is enabled. GetSystem enables it only for the
            ' device ID that GetDeviceInfo sets for the "WIZA" prefix.
            If cb_system_usbcharge.Enabled Then
                If cb_system_usbcharge.Checked <> MyDevice.System.EnableUSBCharging Then
                    If DisplayOnly Then
                        CBText(Me.cb_system_usbcharge)
                    Else
                        MyDevice.System.EnableUSBCharging = cb_system_usbcharge.Checked
                    End If
                    retval = True
                End If
            End If
            If cb_system_menu_ani.Checked <> MyDevice.System.EnableMenuAnimations Then
                If DisplayOnly Then
                    CBText(Me.cb_system_menu_ani)
                Else
                    MyDevice.System.EnableMenuAnimations = cb_system_menu_ani.Checked
                End If
                retval = True
            End If
            If cb_system_window_ani.Checked <> MyDevice.System.EnableWindowAnimations Then
                If DisplayOnly Then
                    CBText(Me.cb_system_window_ani)
                Else
                    MyDevice.System.EnableWindowAnimations = cb_system_window_ani.Checked
                End If
                retval = True
            End If
            If cb_system_movingcharge.Checked <> MyDevice.System.ShowMovingChargeBar Then
                If DisplayOnly Then
                    CBText(Me.cb_system_movingcharge)
                Else
                    MyDevice.System.ShowMovingChargeBar = cb_system_movingcharge.Checked
                End If
                retval = True
            End If
            If cb_system_cleartype.Checked <> MyDevice.System.EnableClearTypeInLandscape Then
                If DisplayOnly Then
                    CBText(Me.cb_system_cleartype)
                Else
                    MyDevice.System.EnableClearTypeInLandscape = cb_system_cleartype.Checked
                End If
                retval = True
            End If
            If cb_system_battery.Checked <> MyDevice.System.IncreaseBatteryLife Then
                If DisplayOnly Then
                    CBText(Me.cb_system_battery)
                Else
                    MyDevice.System.IncreaseBatteryLife = cb_system_battery.Checked
                End If
                retval = True
            End If
            ' The device stores GPS enable as a string. It is read through CBool and written back
            ' as CStr of the Boolean, that is "True" or "False".
            If cb_system_gps.Checked <> CBool(MyDevice.GPSSettings.Enable) Then
                If DisplayOnly Then
                    CBText(Me.cb_system_gps)
                Else
                    MyDevice.GPSSettings.Enable = CStr(cb_system_gps.Checked)
                End If
                retval = True
            End If

            If cb_phone_skin.Checked <> MyDevice.Phone.DisablePhoneSkin Then
                If DisplayOnly Then
                    CBText(Me.cb_phone_skin)
                Else
                    MyDevice.Phone.DisablePhoneSkin = cb_phone_skin.Checked
                End If
                retval = True
            End If
            If cb_phone_smsnotify.Checked <> MyDevice.Phone.DisableSMSSendNotification Then
                If DisplayOnly Then
                    CBText(Me.cb_phone_smsnotify)
                Else
                    MyDevice.Phone.DisableSMSSendNotification = cb_phone_smsnotify.Checked
                End If
                retval = True
            End If
            If cb_phone_dtmf.Checked <> MyDevice.Phone.EnableDTMFSupport Then
                If DisplayOnly Then
                    CBText(Me.cb_phone_dtmf)
                Else
                    MyDevice.Phone.EnableDTMFSupport = cb_phone_dtmf.Checked
                End If
                retval = True
            End If
            If cb_phone_timezone.Checked <> MyDevice.Phone.ShowTimeZoneTab Then
                If DisplayOnly Then
                    CBText(Me.cb_phone_timezone)
                Else
                    MyDevice.Phone.ShowTimeZoneTab = cb_phone_timezone.Checked
                End If
                retval = True
            End If
            If cb_phone_volbeep.Checked <> MyDevice.Phone.DisableInCallVolBeep Then
                If DisplayOnly Then
                    CBText(Me.cb_phone_volbeep)
                Else
                    MyDevice.Phone.DisableInCallVolBeep = cb_phone_volbeep.Checked
                End If
                retval = True
            End If

            If cb_today_plugin.Checked <> MyDevice.WirelessPlugin.Enabled Then
                If DisplayOnly Then
                    CBText(Me.cb_today_plugin)
                Else
                    MyDevice.WirelessPlugin.Enabled = cb_today_plugin.Checked
                End If
                retval = True
            End If
            If cb_today_plugin1.Checked <> MyDevice.WirelessPlugin.Show Then
                If DisplayOnly Then
                    CBText(Me.cb_today_plugin1)
                Else
                    MyDevice.WirelessPlugin.Show = cb_today_plugin1.Checked
                End If
                retval = True
            End If
            If cb_today_plugin2.Checked <> MyDevice.WirelessPlugin.Redirect Then
                If DisplayOnly Then
                    CBText(Me.cb_today_plugin2)
                Else
                    MyDevice.WirelessPlugin.Redirect = cb_today_plugin2.Checked
                End If
                retval = True
            End If

            If cb_security_cert.Checked <> MyDevice.Security.AllowNonCert Then
                If DisplayOnly Then
                    CBText(Me.cb_security_cert)
                Else
                    MyDevice.Security.AllowNonCert = cb_security_cert.Checked
                End If
                retval = True
            End If
            If cb_security_mountext.Checked <> MyDevice.ExtRom.MountExtRom Then
                If DisplayOnly Then
                    CBText(Me.cb_security_mountext)
                Else
                    MyDevice.ExtRom.MountExtRom = cb_security_mountext.Checked
                End If
                retval = True
            End If
            ' UnlockOld is touched only on the Hermes, the device that p_extrom is shown on. The panel's
            ' own Visible can't tell, since it reads False whenever the Security panel is hidden.
            If MyDevice.ThisDeviceID = Device.HTC_DeviceID.HTC_Hermes Then
                If Me.MyDevice.ExtRom.UnlockOld <> cb_security_unlockext.Checked Then
                    If DisplayOnly Then
                        CBText(Me.cb_security_unlockext)
                    Else
                        Me.MyDevice.ExtRom.UnlockOld = cb_security_unlockext.Checked
                    End If
                    retval = True
                End If
            End If

            If cb_bluetooth_obex.Checked <> MyDevice.Bluetooth.ObexEnable Then
                If DisplayOnly Then
                    CBText(Me.cb_bluetooth_obex)
                Else
                    MyDevice.Bluetooth.ObexEnable = cb_bluetooth_obex.Checked
                End If
                retval = True
            End If
            If cb_bluetooth_autosuspend.Checked <> MyDevice.Bluetooth.EnableAutoSuspend Then
                If DisplayOnly Then
                    CBText(Me.cb_bluetooth_autosuspend)
                Else
                    MyDevice.Bluetooth.EnableAutoSuspend = cb_bluetooth_autosuspend.Checked
                End If
                retval = True
            End If
            ' A plain case-sensitive string comparison. The row shows the label's caption plus the
            ' new name, since there is no checkbox to describe.
            If df_bluetooth_dname.Text <> MyDevice.Bluetooth.DeviceName Then
                If DisplayOnly Then
                    ListText(Me.l_bluetooth_name.Text & ": " & df_bluetooth_dname.Text)
                Else
                    MyDevice.Bluetooth.DeviceName = df_bluetooth_dname.Text
                End If
                retval = True
            End If

            ' The quality enum and the combo index are compared and assigned directly, so the
            ' combo's item order has to match the enum's numeric values. A ticked box means the
            ' chosen index, and an unticked box means None. For example, if the device reports
            ' None and the box is ticked with index 1, the device is given quality 1.
            Dim btAudio As Tweaks.TCBluetooth.BTAudioQuality = MyDevice.Bluetooth.AudioQuality
            If cb_bluetooth_sound.Checked Then
                If btAudio <> cmb_bluetooth_sound.SelectedIndex Then
                    If DisplayOnly Then
                        CBText(cb_bluetooth_sound, " (" & cmb_bluetooth_sound.SelectedItem & ")")
                    Else
                        MyDevice.Bluetooth.AudioQuality = cmb_bluetooth_sound.SelectedIndex
                    End If
                    retval = True
                End If
            Else
                If btAudio <> Tweaks.TCBluetooth.BTAudioQuality.None Then
                    If DisplayOnly Then
                        CBText(cb_bluetooth_sound)
                    Else
                        MyDevice.Bluetooth.AudioQuality = Tweaks.TCBluetooth.BTAudioQuality.None
                    End If
                    retval = True
                End If
            End If

            If cb_grps_auto.Checked <> MyDevice.Phone.Connections.GPRSAutoAttach Then
                If DisplayOnly Then
                    CBText(Me.cb_grps_auto)
                Else
                    MyDevice.Phone.Connections.GPRSAutoAttach = cb_grps_auto.Checked
                End If
                retval = True
            End If
            ' The combo index is used directly as the device's GPRS button value. The row always
            ' carries the On word and the selected item text.
            If cmb_gprs_button.SelectedIndex <> MyDevice.Phone.Connections.GPRSButton Then
                If DisplayOnly Then
                    ListText("(" & LanguageControl.lsOn & ") " & cmb_gprs_button.Items(cmb_gprs_button.SelectedIndex))
                Else
                    MyDevice.Phone.Connections.GPRSButton = cmb_gprs_button.SelectedIndex
                End If
                retval = True
            End If

            Dim IsAlwaysOnIndex As Int32
            ' Twenty empty slots handed to GetConnections. Here only IsAlwaysOnIndex is used, and
            ' it is compared with the list selection; both are -1 when no connection is always-on.
            Dim arrAO(19) As String
            arrAO(0) = ""
            arrAO(1) = ""
            arrAO(2) = ""
            arrAO(3) = ""
            arrAO(4) = ""
            arrAO(5) = ""
            arrAO(6) = ""
            arrAO(7) = ""
            arrAO(8) = ""
            arrAO(9) = ""
            arrAO(10) = ""
            arrAO(11) = ""
            arrAO(12) = ""
            arrAO(13) = ""
            arrAO(14) = ""
            arrAO(15) = ""
            arrAO(16) = ""
            arrAO(17) = ""
            arrAO(18) = ""
            arrAO(19) = ""

            MyDevice.Phone.Connections.GetConnections(IsAlwaysOnIndex, arrAO)
            If IsAlwaysOnIndex <> lb_grps_connections.SelectedIndex Then
                If DisplayOnly = True Then
                    If cb_gprs_alwayon.Checked Then
                        Me.CBText(cb_gprs_alwayon, " (" & lb_grps_connections.Items(lb_grps_connections.SelectedIndex) & ")")
                    Else
                        Me.CBText(cb_gprs_alwayon, "")
                    End If
                Else
                    ' A ticked box sends the selected connection's name. An unticked box sends the
                    ' marker "#SET_ALL_TO_OFF#" in place of a name.
                    If cb_gprs_alwayon.Checked Then
                        MyDevice.Phone.Connections.SetAlwaysOnConnections(CStr(lb_grps_connections.Items(lb_grps_connections.SelectedIndex)))
                    Else
                        MyDevice.Phone.Connections.SetAlwaysOnConnections("#SET_ALL_TO_OFF#")
                    End If
                End If
                retval = True
            End If

        Catch ex As Exception
            ShowWaitCursor(False)
            retval = False
            If DisplayOnly Then
                MsgBox("Exception set ApplyBox: " & ex.Message, MsgBoxStyle.Critical)
            Else
                MsgBox("Exception write Settings: " & ex.Message, MsgBoxStyle.Critical)
            End If
        End Try
        ShowWaitCursor(False)
        Return retval
    End Function

    ''' <summary>
    ''' Stores each control's current value, not the device's, under the control's own name.
    ''' LoadSettingsFromFile and the CBString* helpers can then fall back to the control with that
    ''' name. Booleans are stored as "True"/"False", combos as their index text, and the Bluetooth
    ''' name as raw text. The device itself is not touched.
    ''' </summary>
    Private Function SaveSettingsToFile() As Boolean
        Try
            ShowWaitCursor(True)

            SaveSetting("cb_system_menu_ani", cb_system_menu_ani.Checked.ToString)
            SaveSetting("cb_system_window_ani", cb_system_window_ani.Checked.ToString)
            SaveSetting("cb_system_movingcharge", cb_system_movingcharge.Checked.ToString)
            SaveSetting("cb_system_cleartype", cb_system_cleartype.Checked.ToString)
            SaveSetting("cb_system_battery", cb_system_battery.Checked.ToString)
            SaveSetting("cb_system_gps", cb_system_gps.Checked.ToString)
            SaveSetting("cb_phone_skin", cb_phone_skin.Checked.ToString)
            SaveSetting("cb_phone_smsnotify", cb_phone_smsnotify.Checked.ToString)
            SaveSetting("cb_phone_dtmf", cb_phone_dtmf.Checked.ToString)
            SaveSetting("cb_phone_timezone", cb_phone_timezone.Checked.ToString)
            SaveSetting("cb_today_plugin", cb_today_plugin.Checked.ToString)
            SaveSetting("cb_today_plugin1", cb_today_plugin1.Checked.ToString)
            SaveSetting("cb_today_plugin2", cb_today_plugin2.Checked.ToString)
            SaveSetting("cb_systray_battery", cb_systray_battery.Checked.ToString)
            SaveSetting("cb_systray_wireless", cb_systray_wireless.Checked.ToString)
            SaveSetting("cb_systray_sip", cb_systray_sip.Checked.ToString)
            SaveSetting("cb_security_cert", cb_security_cert.Checked.ToString)
            SaveSetting("cb_security_unlockext", cb_security_unlockext.Checked.ToString)
            SaveSetting("cb_grps_auto", cb_grps_auto.Checked.ToString)
            SaveSetting("cmb_gprs_button", cmb_gprs_button.SelectedIndex.ToString)
            SaveSetting("cb_bluetooth_obex", cb_bluetooth_obex.Checked.ToString)
            SaveSetting("cb_bluetooth_autosuspend", cb_bluetooth_autosuspend.Checked.ToString)
            SaveSetting("df_bluetooth_dname", df_bluetooth_dname.Text)
            SaveSetting("cb_bluetooth_sound", cb_bluetooth_sound.Checked.ToString)
            SaveSetting("cmb_bluetooth_sound", cmb_bluetooth_sound.SelectedIndex.ToString)

        Catch ex As Exception
            ShowWaitCursor(False)
            MsgBox("Exception SaveSettingsToFile: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        ShowWaitCursor(False)
        Return True
    End Function

    ''' <summary>
    ''' Fills controls from HTweakC.ini without writing to the device; the values only reach the
    ''' device when the user applies them through pb_Save. If the INI is missing, it returns False
    ''' before changing any control. Each key reopens and scans the file through GetSetting. An
    ''' exception stops the remaining keys, and those already set stay set.
    ''' </summary>
    Private Function LoadSettingsFromFile() As Boolean
        Try

            Dim ExecutingPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
            Dim iniFileName As String = ExecutingPath + "\HTweakC.ini"
            If Not IO.File.Exists(iniFileName) Then
                Return False
            End If

            ShowWaitCursor(True)

            ' USB charging is only loaded on the "WIZA" device, the same condition that enables
            ' its checkbox in GetSystem.
            If MyDevice.ThisDeviceID = Device.HTC_DeviceID.HTC_Wizard Then
                cb_system_usbcharge.Checked = CBStringToBool("cb_system_usbcharge")
            End If
            cb_system_menu_ani.Checked = CBStringToBool("cb_system_menu_ani")
            cb_system_window_ani.Checked = CBStringToBool("cb_system_window_ani")
            cb_system_movingcharge.Checked = CBStringToBool("cb_system_movingcharge")
            cb_system_cleartype.Checked = CBStringToBool("cb_system_cleartype")
            cb_system_battery.Checked = CBStringToBool("cb_system_battery")
            cb_system_gps.Checked = CBStringToBool("cb_system_gps")
            cb_grps_auto.Checked = CBStringToBool("cb_grps_auto")
            cmb_gprs_button.SelectedIndex = CBStringToInt("cmb_gprs_button")
            cb_security_unlockext.Checked = CBStringToBool("cb_security_unlockext")
            cb_security_mountext.Checked = CBStringToBool("cb_security_mountext")
            cb_phone_skin.Checked = CBStringToBool("cb_phone_skin")
            cb_phone_smsnotify.Checked = CBStringToBool("cb_phone_smsnotify")
            cb_phone_dtmf.Checked = CBStringToBool("cb_phone_dtmf")
            cb_phone_timezone.Checked = CBStringToBool("cb_phone_timezone")
            cb_phone_volbeep.Checked = CBStringToBool("cb_phone_volbeep")
            cb_today_plugin.Checked = CBStringToBool("cb_today_plugin")
            cb_today_plugin1.Checked = CBStringToBool("cb_today_plugin1")
            cb_today_plugin2.Checked = CBStringToBool("cb_today_plugin2")
            cb_systray_battery.Checked = CBStringToBool("cb_systray_battery")
            cb_systray_wireless.Checked = CBStringToBool("cb_systray_wireless")
            cb_systray_sip.Checked = CBStringToBool("cb_systray_sip")
            cb_bluetooth_obex.Checked = CBStringToBool("cb_bluetooth_obex")
            cb_bluetooth_autosuspend.Checked = CBStringToBool("cb_bluetooth_autosuspend")
            df_bluetooth_dname.Text = CBStringToString("df_bluetooth_dname")
            cb_bluetooth_sound.Checked = CBStringToBool("cb_bluetooth_sound")
            ' The combo's enabled state is synced here as well as by the CheckStateChanged
            ' handler, and the index is loaded only while the box is ticked, matching how
            ' GetBTState and SetChangesToApply treat the pair.
            cmb_bluetooth_sound.Enabled = cb_bluetooth_sound.Checked
            If cb_bluetooth_sound.Checked Then
                cmb_bluetooth_sound.SelectedIndex = CBStringToInt("cmb_bluetooth_sound")
            End If

        Catch ex As Exception
            ShowWaitCursor(False)
            MsgBox("Exception LoadSettingsFromFile: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        ShowWaitCursor(False)
        Return True
    End Function

    ''' <summary>
    ''' Sets MyDevice.ThisDeviceID from the first four characters of the OEM info string: "HERM" and
    ''' "WIZA" map to their device IDs, and anything else maps to Unknown. The label is built as
    ''' "&lt;lsDevice&gt;: &lt;model or lsUnknown&gt; (AKU: &lt;version&gt;)". SwitchLanguage_Click
    ''' calls this again so the label picks up the new lsDevice and lsUnknown text.
    ''' </summary>
    Private Sub GetDeviceInfo()
        Dim OemInfo As String = Tweaks.DCDevice.Device_OemInfo
        Me.l_Device.Text = LanguageControl.lsDevice & ": " & OemInfo
        If OemInfo.Substring(0, 4) = "HERM" Then
            MyDevice.ThisDeviceID = Device.HTC_DeviceID.HTC_Hermes
            Me.l_Device.Text = LanguageControl.lsDevice & ": " & "HTC Hermes"
        ElseIf OemInfo.Substring(0, 4) = "WIZA" Then
            MyDevice.ThisDeviceID = Device.HTC_DeviceID.HTC_Wizard
            Me.l_Device.Text = LanguageControl.lsDevice & ": " & "HTC Wizard"
        Else
            MyDevice.ThisDeviceID = Device.HTC_DeviceID.Unknown
            Me.l_Device.Text = LanguageControl.lsDevice & ": " & LanguageControl.lsUnknown
        End If
        Me.l_Device.Text = Me.l_Device.Text & " (AKU: " & Tweaks.DCDevice.AKU_Version & ")"
    End Sub
    ''' <summary>
    ''' Copies Bluetooth state into the panel with IsOnRead raised for the whole method, so setting
    ''' the state combo does not write the value back. A state of -1 disables the Bluetooth menu so
    ''' its panel cannot be opened. Any other state is used directly as the combo index.
    ''' </summary>
    Private Sub GetBTState()
        Dim CurrentBTState As Tweaks.TCBluetooth.BTState = MyDevice.Bluetooth.State
        IsOnRead = True
        If CInt(CurrentBTState) = -1 Then
            ME_Bluetooth.Enabled = False
        Else
            cmb_bluetooth_state.SelectedIndex = CurrentBTState
        End If

        cb_bluetooth_obex.Checked = MyDevice.Bluetooth.ObexEnable
        cb_bluetooth_autosuspend.Checked = MyDevice.Bluetooth.EnableAutoSuspend
        df_bluetooth_dname.Text = MyDevice.Bluetooth.DeviceName

        ' The sound box is ticked unless quality is None, and the quality enum's numeric value
        ' becomes the combo index, which is the same mapping SetChangesToApply uses in reverse.
        cb_bluetooth_sound.Checked = Not (MyDevice.Bluetooth.AudioQuality = Tweaks.TCBluetooth.BTAudioQuality.None)
        cmb_bluetooth_sound.Enabled = cb_bluetooth_sound.Checked
        If cb_bluetooth_sound.Checked Then cmb_bluetooth_sound.SelectedIndex = CInt(MyDevice.Bluetooth.AudioQuality)

        IsOnRead = False
    End Sub
    ''' <summary>
    ''' A direct copy from the device, which SetChangesToApply later compares against.
    ''' </summary>
    Private Sub GetSysTrayState()
        cb_systray_battery.Checked = MyDevice.SysTray.HideBatteryIcon
        cb_systray_wireless.Checked = MyDevice.SysTray.HideWirelessManIcon
        cb_systray_sip.Checked = MyDevice.SysTray.EnableSIPIndicator
    End Sub
    Private Sub GetTodayState()
        cb_today_plugin.Checked = MyDevice.WirelessPlugin.Enabled
        cb_today_plugin1.Checked = MyDevice.WirelessPlugin.Show
        cb_today_plugin2.Checked = MyDevice.WirelessPlugin.Redirect
    End Sub
    ''' <summary>
    ''' SetChangesToApply compares each of these five boxes with the same property it was filled
    ''' from.
    ''' </summary>
    Private Sub GetPhoneState()
        cb_phone_skin.Checked = MyDevice.Phone.DisablePhoneSkin
        cb_phone_smsnotify.Checked = MyDevice.Phone.DisableSMSSendNotification
        cb_phone_dtmf.Checked = MyDevice.Phone.EnableDTMFSupport
        cb_phone_timezone.Checked = MyDevice.Phone.ShowTimeZoneTab
        cb_phone_volbeep.Checked = MyDevice.Phone.DisableInCallVolBeep
    End Sub
    ''' <summary>
    ''' Both ExtRom values are read on every device; only the panel's visibility depends on the
    ''' device ID.
    ''' </summary>
    Private Sub GetSecurityState()
        cb_security_cert.Checked = MyDevice.Security.AllowNonCert
        cb_security_unlockext.Checked = MyDevice.ExtRom.UnlockOld
        cb_security_mountext.Checked = MyDevice.ExtRom.MountExtRom
        ' SetChangesToApply compares UnlockOld on the same device check, not on this panel's visibility.
        p_extrom.Visible = (MyDevice.ThisDeviceID = Device.HTC_DeviceID.HTC_Hermes)
    End Sub
    ''' <summary>
    ''' Fills the connection list and the GPRS controls from the device. GetConnections fills up to
    ''' 20 names into arrAO. The list takes them in order and stops at the first empty slot, so a ""
    ''' entry ends the list even if later slots hold names. An IsAlwaysOnIndex of -1 leaves the
    ''' always-on box unticked and nothing selected.
    ''' </summary>
    Private Sub GetConnections()
        Dim IsAlwaysOnIndex As Int32
        Dim arrAO(19) As String
        arrAO(0) = ""
        arrAO(1) = ""
        arrAO(2) = ""
        arrAO(3) = ""
        arrAO(4) = ""
        arrAO(5) = ""
        arrAO(6) = ""
        arrAO(7) = ""
        arrAO(8) = ""
        arrAO(9) = ""
        arrAO(10) = ""
        arrAO(11) = ""
        arrAO(12) = ""
        arrAO(13) = ""
        arrAO(14) = ""
        arrAO(15) = ""
        arrAO(16) = ""
        arrAO(17) = ""
        arrAO(18) = ""
        arrAO(19) = ""

        MyDevice.Phone.Connections.GetConnections(IsAlwaysOnIndex, arrAO)
        For Each item As String In arrAO
            If item = "" Then
                Exit For
            Else
                lb_grps_connections.Items.Add(item)
            End If
        Next
        ' With no connections there is nothing to select, so the always-on box cannot be used.
        If lb_grps_connections.Items.Count = 0 Then cb_gprs_alwayon.Enabled = False

        ' Only a real index ticks the always-on box and selects a list entry. The box goes first,
        ' since ticking it selects entry 0.
        If IsAlwaysOnIndex >= 0 Then
            cb_gprs_alwayon.Checked = True
            lb_grps_connections.SelectedIndex = IsAlwaysOnIndex
        End If
        ' The list is enabled only while the box is ticked, which is the same rule
        ' cb_gprs_alwayon_CheckStateChanged keeps afterwards.
        lb_grps_connections.Enabled = cb_gprs_alwayon.Checked

        cb_grps_auto.Checked = MyDevice.Phone.Connections.GPRSAutoAttach
        ' The device value is used directly as the combo index, as in SetChangesToApply.
        cmb_gprs_button.SelectedIndex = MyDevice.Phone.Connections.GPRSButton
    End Sub
    ''' <summary>
    ''' Enabled on the USB box doubles as a device flag. It is True only for the "WIZA" ID, and
    ''' SetChangesToApply compares the box only while it is enabled. GPS enable is read from its
    ''' string form through CBool.
    ''' </summary>
    Private Sub GetSystem()
        cb_system_usbcharge.Enabled = (MyDevice.ThisDeviceID = Device.HTC_DeviceID.HTC_Wizard)
        If cb_system_usbcharge.Enabled Then cb_system_usbcharge.Checked = MyDevice.System.EnableUSBCharging
        cb_system_menu_ani.Checked = MyDevice.System.EnableMenuAnimations
        cb_system_window_ani.Checked = MyDevice.System.EnableWindowAnimations
        cb_system_movingcharge.Checked = MyDevice.System.ShowMovingChargeBar
        cb_system_cleartype.Checked = MyDevice.System.EnableClearTypeInLandscape
        cb_system_battery.Checked = MyDevice.System.IncreaseBatteryLife
        cb_system_gps.Checked = CBool(MyDevice.GPSSettings.Enable)
    End Sub

    ''' <summary>
    ''' Runs on every close. It prompts only if IsSaved is False and a display pass finds
    ''' differences. Answering No cancels the close and calls ME_Close_Click with a Nothing sender,
    ''' which skips a second comparison and shows the apply panel already filled by this pass.
    ''' Answering Yes lets the form close without writing anything.
    ''' </summary>
    Private Sub fMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If IsSaved = False Then
            If SetChangesToApply(True) Then
                If MsgBox(LanguageControl.lsExitQuestion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                    e.Cancel = True
                    ME_Close_Click(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The order matters here. The language loads first so the device label and messages use
    ''' translated text. GetDeviceInfo has to run before the device-specific Enabled lines and
    ''' before GetSecurityState and GetSystem, because all of them read ThisDeviceID. The wait
    ''' cursor covers only the Get* reads from the device.
    ''' </summary>
    Private Sub fMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Menüs entfernen | not implemented ' 
        ME_File.MenuItems.Remove(ME_ShortCut)
        ' Removes the shortcut submenu and its separator from the File menu before the form is
        ' shown.
        ME_File.MenuItems.Remove(ME_Deli1)

        ' Sprache starten
        Dim strLastLanguage As String = GetSetting("LastLanguage")
        ' GetSetting returns Nothing when no language was ever saved, and in that case the
        ' built-in English strings stay in use.
        If strLastLanguage Is Nothing = False Then
            ReadLanguageFile(strLastLanguage)
        End If

        LoadLanguageMenu()

        GetDeviceInfo()
        If MyDevice.ThisDeviceID = Device.HTC_DeviceID.Unknown Then
            MsgBox(LanguageControl.lsUnsupportetDeviceID & ": " & Tweaks.DCDevice.Device_OemInfo & vbCrLf & LanguageControl.lsSetTo & " HTC Hermes.", MsgBoxStyle.Critical, "Error")
        End If

        ' The unlock and battery boxes are only usable on the "HERM" device, and the HSDPA menu
        ' items follow the phone's CanHSDPASwitch flag.
        Me.cb_security_unlockext.Enabled = (MyDevice.ThisDeviceID = HTCDevice.Device.HTC_DeviceID.HTC_Hermes)
        Me.cb_system_battery.Enabled = (MyDevice.ThisDeviceID = HTCDevice.Device.HTC_DeviceID.HTC_Hermes)
        Me.ME_HSDPA_Disable.Enabled = MyDevice.Phone.CanHSDPASwitch
        Me.ME_HSDPA_Enable.Enabled = MyDevice.Phone.CanHSDPASwitch

        ' Lets the form paint before the slower device reads below.
        Application.DoEvents()

        ShowWaitCursor(True)
        GetTodayState()
        GetBTState()
        GetSysTrayState()
        GetPhoneState()
        GetSecurityState()
        GetConnections()
        GetSystem()
        ShowWaitCursor(False)
    End Sub

    ''' <summary>
    ''' When chosen from the menu (a non-Nothing sender), it first runs a display pass. If nothing
    ''' differs, it marks the form as saved and closes without a prompt. Otherwise, or when called
    ''' from fMain_Closing with Nothing, it hides every panel and shows p_apply with the list that
    ''' pass has just filled.
    ''' </summary>
    Private Sub ME_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ME_Close.Click
        If sender Is Nothing = False Then
            If SetChangesToApply(True) = False Then
                IsSaved = True
                Close()
                Return
            End If
        End If
        Me.p_about.Visible = False
        Me.p_Phone.Visible = False
        Me.p_Security.Visible = False
        Me.p_today.Visible = False
        Me.p_bluetooth.Visible = False
        Me.p_systray.Visible = False
        Me.p_GRPS.Visible = False
        Me.p_System.Visible = False
        Me.p_apply.Visible = True
    End Sub

    ''' <summary>
    ''' Uses the clicked caption as the language file name. Only if that file loads is it stored as
    ''' LastLanguage for the next start, and the device label rebuilt in the new language. Keys
    ''' missing from the new file keep whatever text was last applied.
    ''' </summary>
    Private Sub SwitchLanguage_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim lng As MenuItem = CType(sender, MenuItem)
        If ReadLanguageFile(lng.Text) Then
            SaveSetting("LastLanguage", lng.Text)
            GetDeviceInfo()
        End If
    End Sub

    ''' <summary>
    ''' Shows the one panel whose ls caption equals the clicked item's Text and hides every other
    ''' panel, including p_apply. With the default strings, for example, clicking the item captioned
    ''' "Security" shows only p_Security. The match depends on SetLanguageString keeping captions
    ''' and ls fields identical.
    ''' </summary>
    Private Sub MenuClick(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ME_Phone_More.Click, ME_Phone_GPRS.Click, ME_Security.Click, ME_Today.Click, ME_Bluetooth.Click, _
                 ME_Systray.Click, ME_System.Click, ME_About.Click

        ShowWaitCursor(True)
        Dim mi As MenuItem = CType(sender, MenuItem)
        Me.p_about.Visible = (mi.Text = LanguageControl.lsMenuAbout)
        Me.p_Phone.Visible = (mi.Text = LanguageControl.lsMenuPhoneMore)
        Me.p_Security.Visible = (mi.Text = LanguageControl.lsMenuSecurity)
        Me.p_today.Visible = (mi.Text = LanguageControl.lsMenuToday)
        Me.p_bluetooth.Visible = (mi.Text = LanguageControl.lsMenuBluetooth)
        Me.p_systray.Visible = (mi.Text = LanguageControl.lsMenuSysTray)
        Me.p_GRPS.Visible = (mi.Text = LanguageControl.lsMenuGPRS)
        Me.p_System.Visible = (mi.Text = LanguageControl.lsMenuSystem)
        Me.p_apply.Visible = False
        ShowWaitCursor(False)
    End Sub

    ''' <summary>
    ''' Goes through fMain_Closing with IsSaved still False, so any pending differences trigger the
    ''' exit question.
    ''' </summary>
    Private Sub pb_Abort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb_Abort.Click
        Close()
    End Sub

    ''' <summary>
    ''' Writes the differences to the device and offers a soft reset only if something was written.
    ''' IsSaved is then set whatever the result, so the closing handler does not prompt.
    ''' </summary>
    Private Sub pb_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pb_Save.Click
        If SetChangesToApply(False) Then
            If MsgBox(LanguageControl.lsSoftResetQuestion, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                MyDevice.ResetPocketPC()
            End If
        End If
        IsSaved = True
        Close()
    End Sub

    ''' <summary>
    ''' Saves the control values to HTweakC.ini only; the device is not changed.
    ''' </summary>
    Private Sub ME_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ME_Save.Click
        If SaveSettingsToFile() Then MsgBox(LanguageControl.lsSettingsSaved, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' LoadSettingsFromFile returns False both for a missing INI and after its own error message,
    ''' and either case ends with the "not loaded" message.
    ''' </summary>
    Private Sub ME_Load_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ME_Load.Click
        If LoadSettingsFromFile() Then
            MsgBox(LanguageControl.lsSettingsLoaded, MsgBoxStyle.Information)
        Else
            MsgBox(LanguageControl.lsSettingsNotLoaded, MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' The Bluetooth state is applied to the device as soon as the user picks it, not through
    ''' SetChangesToApply, which never compares it. It is skipped while IsOnRead marks a change made
    ''' by code.
    ''' </summary>
    Private Sub cmb_bluetooth_state_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_bluetooth_state.SelectedIndexChanged
        If IsOnRead = False Then
            ShowWaitCursor(True)
            MyDevice.Bluetooth.State = cmb_bluetooth_state.SelectedIndex
            ShowWaitCursor(False)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the quality combo usable only while audio quality is switched on, matching the None
    ''' rule in SetChangesToApply.
    ''' </summary>
    Private Sub cb_bluetooth_sound_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_bluetooth_sound.CheckStateChanged
        cmb_bluetooth_sound.Enabled = cb_bluetooth_sound.Checked
    End Sub

    ''' <summary>
    ''' The input panel is enabled only while the Bluetooth name field has focus, and LostFocus
    ''' disables it again.
    ''' </summary>
    Private Sub df_bluetooth_dname_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles df_bluetooth_dname.GotFocus
        Me.InputPanel1.Enabled = True
    End Sub

    Private Sub df_bluetooth_dname_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles df_bluetooth_dname.LostFocus
        Me.InputPanel1.Enabled = False
    End Sub

    ''' <summary>
    ''' Applied to the device at once. The Enable item's caption equals lsMenuEnableHSDPA and gives
    ''' True; any other caption, meaning the Disable item, gives False.
    ''' </summary>
    Private Sub HSDPASwitch(ByVal sender As Object, ByVal e As System.EventArgs) Handles ME_HSDPA_Enable.Click, ME_HSDPA_Disable.Click
        Try
            Dim mi As MenuItem = CType(sender, MenuItem)
            MyDevice.Phone.EnableHSDPA = (mi.Text = LanguageControl.lsMenuEnableHSDPA)
        Catch ex As Exception
            MsgBox("Exception HSDPA Switch: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Ticking the box selects the first connection, and unticking clears the selection to -1. This
    ''' keeps the list selection equal to -1 or a real index for the always-on comparison in
    ''' SetChangesToApply.
    ''' </summary>
    Private Sub cb_gprs_alwayon_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_gprs_alwayon.CheckStateChanged
        lb_grps_connections.Enabled = cb_gprs_alwayon.Checked
        If cb_gprs_alwayon.Checked = False Then
            lb_grps_connections.SelectedIndex = -1
        Else
            lb_grps_connections.SelectedIndex = 0
        End If
    End Sub

End Class
