Imports System.Reflection

''' <summary>
''' HTweakC.ini and the language files sit beside the program; each test writes its own and
''' removes them, and puts back the interface strings a language file changed.
''' </summary>
Public Class SettingsTests
    Implements IDisposable

    Private ReadOnly Ini As String = IO.Path.Combine(Folder, "HTweakC.ini")
    Private ReadOnly Lng As String = IO.Path.Combine(Folder, "Test.lng")
    ''' <summary>
    ''' The fields are read with GetValue(Nothing), so they are shared, and a language file changes
    ''' them for the whole test run.
    ''' </summary>
    Private ReadOnly Strings As FieldInfo() = GetType(fMain.LanguageControl).GetFields()
    ''' <summary>
    ''' The snapshot is taken as each test instance is built; it holds English only because the
    ''' previous test's Dispose put English back.
    ''' </summary>
    Private ReadOnly English As Object() = Strings.Select(Function(f) f.GetValue(Nothing)).ToArray()

    Public Sub New()
        ' Deleting first removes files that an earlier failed run left behind; the restore loop
        ' here writes back the values just read, so it changes nothing.
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' File.Delete does not throw for a missing file, so Dispose can run twice, as the language
        ' test does.
        IO.File.Delete(Ini)
        IO.File.Delete(Lng)
        For i As Integer = 0 To Strings.Length - 1
            Strings(i).SetValue(Nothing, English(i))
        Next
    End Sub

    <Fact>
    Public Sub SaveSettingsWritesTheControlsToTheIni()
        Dim form As fMain = Start("hermes")
        Try
            form.cb_phone_dtmf.Checked = False
            form.df_bluetooth_dname.Text = "Pocket"
            Assert.True(CallOn(form, "SaveSettingsToFile"))
            Dim lines As String() = IO.File.ReadAllLines(Ini)
            ' A save writes the full set of 25 control lines, not only the two that changed.
            Assert.Equal(25, lines.Length)
            Assert.Contains("cb_phone_dtmf=False", lines)
            Assert.Contains("df_bluetooth_dname=Pocket", lines)
            ' Combo boxes are saved by SelectedIndex; 1 and 2 are the indices the sample loads.
            Assert.Contains("cmb_gprs_button=1", lines)
            Assert.Contains("cmb_bluetooth_sound=2", lines)
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub LoadSettingsPutsTheSavedValuesBackWithoutWriting()
        Dim form As fMain = Start("hermes")
        Try
            ' With no ini present, loading returns False.
            Assert.False(CallOn(form, "LoadSettingsFromFile"))
            CallOn(form, "SaveSettingsToFile")
            Dim before As String = State()
            form.cb_phone_dtmf.Checked = False
            form.cmb_gprs_button.SelectedIndex = 0
            form.cb_bluetooth_sound.Checked = False
            Assert.True(CallOn(form, "LoadSettingsFromFile"))
            Assert.True(form.cb_phone_dtmf.Checked)
            Assert.Equal(1, form.cmb_gprs_button.SelectedIndex)
            Assert.True(form.cmb_bluetooth_sound.Enabled)
            Assert.Equal(2, form.cmb_bluetooth_sound.SelectedIndex)
            ' Loading only sets controls; the phone state is left as it was.
            Assert.Equal(before, State())
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub IniKeysReadTheFirstValueAndAreReplacedOnEveryLine()
        IO.File.WriteAllLines(Ini, {"df_bluetooth_dname=Name=Other", "cmb_gprs_button=2", "no key", "cmb_gprs_button=0"})
        Dim form As fMain = Start("hermes")
        Try
            CallOn(form, "LoadSettingsFromFile")
            ' A value is read only up to the next '=', so Name=Other yields Name.
            Assert.Equal("Name", form.df_bluetooth_dname.Text)
            ' When a key appears twice, the first line wins: 2, not 0.
            Assert.Equal(2, form.cmb_gprs_button.SelectedIndex)
            ' A control that the file does not name keeps the value loaded from the phone.
            Assert.True(form.cb_phone_dtmf.Checked)
            CallOn(form, "SaveSetting", "cmb_gprs_button", "1")
            ' SaveSetting rewrites every line that holds the key, drops the line without '=', and
            ' keeps the other lines.
            Assert.Equal({"df_bluetooth_dname=Name=Other", "cmb_gprs_button=1", "cmb_gprs_button=1"}, IO.File.ReadAllLines(Ini))
        Finally
            Leave(form)
        End Try
    End Sub

    <Fact>
    Public Sub ChosenLanguageRelabelsTheWindowAndOpensTheNextStart()
        ' Keys name LanguageControl fields, controls, or a combo item as name_index counted from
        ' 1; an unknown key is ignored, and '|' becomes a line break.
        IO.File.WriteAllLines(Lng, {"lsDevice=Geraet", "lsMenuFile=Datei", "lsMenuSecurity=Sicherheit", "cb_phone_dtmf=DTMF an",
                                    "cmb_gprs_button_2=Knopf", "cmb_bluetooth_state_2=Verbindbar", "no_such_control=x",
                                    "lsSoftResetQuestion=Gespeichert.|Neu starten?"})
        Dim form As fMain = Start("hermes")
        Try
            Dim languages = form.ME_Language.MenuItems.Cast(Of MenuItem)()
            Assert.Contains("German", languages.Select(Function(m) m.Text))
            languages.First(Function(m) m.Text = "Test").PerformClick()
            Assert.Equal("Datei", form.ME_File.Text)
            Assert.Equal("DTMF an", form.cb_phone_dtmf.Text)
            Assert.Equal("Knopf", form.cmb_gprs_button.Items(1))
            ' Relabeling the items keeps the selection.
            Assert.Equal(1, form.cmb_gprs_button.SelectedIndex)
            Assert.Equal("Verbindbar", form.cmb_bluetooth_state.Items(1))
            Assert.Contains("BTH 1", State())
            Assert.Equal("Gespeichert." & vbCrLf & "Neu starten?", fMain.LanguageControl.lsSoftResetQuestion)
            Assert.StartsWith("Geraet: HTC Hermes", form.l_Device.Text)
            form.ME_Security.PerformClick()
            Assert.True(form.p_Security.Visible)
            ' Choosing a language rewrites the ini to hold only LastLanguage.
            Assert.Equal({"LastLanguage=Test"}, IO.File.ReadAllLines(Ini))
        Finally
            Leave(form)
        End Try
        ' Dispose deletes both files and restores English, so the second start takes German from
        ' the ini alone.
        Dispose()
        IO.File.WriteAllLines(Ini, {"LastLanguage=German"})
        form = Start("hermes")
        Try
            Assert.Equal("Datei", form.ME_File.Text)
            Assert.Equal("Telefon-Tweaks", form.l_phonetweaks.Text)
            Assert.StartsWith("Geraet: HTC Hermes", form.l_Device.Text)
        Finally
            Leave(form)
        End Try
    End Sub

End Class
