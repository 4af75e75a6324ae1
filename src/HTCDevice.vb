''' <summary>
''' Wraps device-specific settings for two handset models behind one set of properties, so callers
''' need not know which model is present. The nested Device class keeps one Shared DeviceID that
''' every Device instance and every nested control class reads. The GPS, extended-ROM and
''' USB-charging wrappers check that ID on each get and set, then pass the call to the Wizard or
''' Hermes handler. Set ThisDeviceID before using these wrappers, because until then the ID stays at
''' its default of HTC_Hermes.
''' </summary>
Public Class HTCDevice

    Private components As System.ComponentModel.IContainer

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        ' MyClass.New() runs the parameterless constructor first, so InitializeComponent has set
        ' up components before the instance is added to the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Class Device
        Inherits Tweaks.DCDevice

        ''' <summary>
        ''' Unknown has no handlers of its own, so each wrapper below treats it the same as Hermes.
        ''' </summary>
        Public Enum HTC_DeviceID
            HTC_Hermes = 0
            HTC_Wizard = 1
            Unknown = 2
        End Enum

        'Old Devices
        Public Class TCEXT_ROMControl
            ''' <summary>
            ''' Every TCEXT_ROMControl creates all three handlers, whichever device is selected, so
            ''' switching DeviceID later needs no new objects.
            ''' </summary>
            Private EXT_ROM_Mount_Hermes As New Tweaks.TCEXT_ROM_ShowHermes
            Private EXT_ROM_Mount_Wizard As New Tweaks.TCEXT_ROM_ShowWizard
            Private EXT_ROM_Old As New Tweaks.TCEXT_ROM_Older

            Public Property MountExtRom() As Boolean
                Get
                    ' Only Wizard uses the Wizard mount handler; Hermes and Unknown fall through to
                    ' the Hermes one.
                    If DeviceID = HTC_DeviceID.HTC_Wizard Then
                        Return EXT_ROM_Mount_Wizard.MountExtROM
                    Else
                        Return EXT_ROM_Mount_Hermes.MountExtROM
                    End If
                End Get
                Set(ByVal value As Boolean)
                    If DeviceID = HTC_DeviceID.HTC_Wizard Then
                        EXT_ROM_Mount_Wizard.MountExtROM = value
                    Else
                        EXT_ROM_Mount_Hermes.MountExtROM = value
                    End If
                End Set
            End Property

            ''' <summary>
            ''' On Wizard, reads always return False and writes are silently dropped. Hermes and
            ''' Unknown use the older unlock handler.
            ''' </summary>
            Public Property UnlockOld() As Boolean
                Get
                    If DeviceID = HTC_DeviceID.HTC_Wizard Then
                        Return False
                    Else
                        Return EXT_ROM_Old.UnlockEXTROM
                    End If
                End Get
                Set(ByVal value As Boolean)
                    If DeviceID = HTC_DeviceID.HTC_Wizard Then
                        Exit Property
                    Else
                        EXT_ROM_Old.UnlockEXTROM = value
                    End If
                End Set
            End Property

        End Class

        Public Class TCGPSControl
            Private GPSSettingsHermes As New Tweaks.TCGPSSettings_Hermes
            Private GPSSettingsWizard As New Tweaks.TCGPSSettings_Wizard

#Region "GPS Settings"
            Public Property Enable() As String
                Get
                    ' Hermes and Unknown both use the Hermes settings; only Wizard uses the Wizard ones.
                    If DeviceID = HTC_DeviceID.HTC_Hermes Or DeviceID = HTC_DeviceID.Unknown Then
                        Return GPSSettingsHermes.Enable
                    ElseIf DeviceID = HTC_DeviceID.HTC_Wizard Then
                        Return GPSSettingsWizard.Enable
                    Else
                        Return False
                    End If
                End Get
                Set(ByVal value As String)
                    ' An ID outside the three enum values matches neither branch, so the write
                    ' does nothing.
                    If DeviceID = HTC_DeviceID.HTC_Hermes Or DeviceID = HTC_DeviceID.Unknown Then
                        GPSSettingsHermes.Enable = value
                    ElseIf DeviceID = HTC_DeviceID.HTC_Wizard Then
                        GPSSettingsWizard.Enable = value
                    End If
                End Set
            End Property
#End Region
        End Class

        'Application Settings
        Public Class TCSystem_Control
            Inherits Tweaks.TCSystem
            Private USB As New Tweaks.TCUSBConnect
            Public Property EnableUSBCharging() As Boolean
                Get
                    ' AndAlso short-circuits, so the USB handler is read only on Wizard. Every
                    ' other device reports False.
                    Return (DeviceID = HTC_DeviceID.HTC_Wizard AndAlso USB.EnableUSBCharging)
                End Get
                Set(ByVal value As Boolean)
                    ' On non-Wizard devices the write is dropped, which keeps the getter's False
                    ' result consistent.
                    If DeviceID = HTC_DeviceID.HTC_Wizard Then USB.EnableUSBCharging = value
                End Set
            End Property
        End Class


        ''' <summary>
        ''' Writing this property changes the Shared DeviceID, so it re-routes every Device instance
        ''' and every wrapper already created, not just this one.
        ''' </summary>
        Public Property ThisDeviceID() As HTC_DeviceID
            Get
                Return DeviceID
            End Get
            Set(ByVal value As HTC_DeviceID)
                DeviceID = value
            End Set
        End Property

        ''' <summary>
        ''' Each Device builds its own handler objects. Of these, only GPSSettings, ExtRom and
        ''' System look at DeviceID.
        ''' </summary>
        Public GPSSettings As New TCGPSControl
        Public WirelessPlugin As New Tweaks.TCWirelessPlugin
        Public Bluetooth As New Tweaks.TCBluetooth
        Public Phone As New Tweaks.TCPhone
        Public SysTray As New Tweaks.TCSysTray
        Public Security As New Tweaks.TCSecurity
        Public ExtRom As New TCEXT_ROMControl
        Public System As New TCSystem_Control

        ''' <summary>
        ''' Shared, so all Device instances and nested wrappers see one value. Its default of 0 is
        ''' HTC_Hermes.
        ''' </summary>
        Private Shared DeviceID As HTC_DeviceID
    End Class

End Class
