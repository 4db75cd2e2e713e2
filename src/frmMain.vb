' Drives one Quad GaAsP controller, always addressed as unit 1, across four channels numbered 1 to
' 4. Each channel has a gain, power, fan and Peltier setting, and each setting has its own input
' source of USB, Rear or Front. Load starts the controller from an inline XML config. It then puts
' every channel under USB control before writing values, because the value setters only act while
' the source is USB. UI events go through the indexed properties, which write to the device and
' then refresh the matching label or button. Closing sets the gains to zero and shuts the
' controller down.
Imports System.ComponentModel
Public Class frmMain

    ''' <summary>
    ''' Obtained once in Load from PVController(Of clsQuadGaAsPController).Current. Only Startup,
    ''' IsActive and Shutdown are called on the instance; every device setting goes through shared
    ''' members of the class.
    ''' </summary>
    Private Shared m_QuadGaAsPController As clsQuadGaAsPController
    ''' <summary>
    ''' Arrays declared with upper bound 3 hold four entries, indices 0 to 3, so the indexed
    ''' properties subtract 1 from the 1-based channel number.
    ''' </summary>
    Private m_GainInput(3) As clsQuadGaAsPController.ConfigInputMethod
    Private m_PowerInput(3) As clsQuadGaAsPController.ConfigInputMethod
    Private m_FanInput(3) As clsQuadGaAsPController.ConfigInputMethod
    Private m_PeltierInput(3) As clsQuadGaAsPController.ConfigInputMethod
    ''' <summary>
    ''' Cached copies of the last values written from this form. The Power, Fan and Peltier caches
    ''' change only while that setting's input source is USB.
    ''' </summary>
    Private m_Gain(3) As Integer
    Private m_Power(3) As Boolean
    Private m_Fan(3) As Boolean
    Private m_Peltier(3) As Boolean
    ''' <summary>
    ''' The control that the input-source menu, or a radio-button sweep, currently targets.
    ''' ContextInputControl parses its Name, for example trackPMT3Gain or btnPMT2Fan, to find the
    ''' setting and the channel.
    ''' </summary>
    Private m_ContextMenuControl As Control = Nothing
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MainForm = Me

        Dim config As New Xml.XmlDocument
        ' Enables the controller and declares no second unit. The empty XML document built below
        ' is passed for both remaining startup arguments.
        config.LoadXml("<Config><QuadGaAsPController enabled=""True"" secondControllerPresent=""False"" secondControllerSN="""" /></Config>")

        Dim emptyEnvironment As New Xml.XmlDocument
        emptyEnvironment.LoadXml("<Nothing />")
        Dim quadGaAsPInfo As New PVControllerStartupInfoStruct(config.DocumentElement, emptyEnvironment, emptyEnvironment)

        m_QuadGaAsPController = PVController(Of clsQuadGaAsPController).Current
        m_QuadGaAsPController.Startup(quadGaAsPInfo)

        ' IsActive is read right after Startup to decide whether the unit connected.
        If m_QuadGaAsPController.IsActive Then
            Me.lblFWVersionValue.Text = clsQuadGaAsPController.FirmwareVersion(1)
            Me.lstStatus.Items.Add("Serial Number: " & clsQuadGaAsPController.SerialNumber(1))

            Dim pmt As Integer
            For pmt = 1 To 4
                ' Sources are switched to USB before values are written, because the Power, Fan
                ' and Peltier setters drop writes unless their source is USB, and the Gain setter
                ' only moves the slider under USB. GainInput's setter also labels the cached gain,
                ' still 0 here, until the Gain line overwrites it.
                Me.GainInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB
                Me.PowerInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB
                Me.FanInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB
                Me.PeltierInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB
                ' Reads the channel's current gain from the device and writes it straight back,
                ' which also moves the slider and label. The value must lie within the track bar's
                ' Minimum to Maximum, or TrackBar.Value throws.
                Me.Gain(pmt) = clsQuadGaAsPController.Gain(1, pmt)
                Me.Power(pmt) = True
                Me.Fan(pmt) = True
                Me.Peltier(pmt) = True
            Next

            ' Starts with no auto-reset delay and the alarm unmuted. The numResetAfterAlarm and
            ' chkMuteAlarm handlers change these later.
            clsQuadGaAsPController.AutoResetDelay = 0
            clsQuadGaAsPController.MuteAlarm = False

        Else
            MsgBox("Could not connect to the Quad GaAsP Controller!" & vbCrLf &
                   "Please check the USB connection and power state of the controller and try again.")
            ' FormClosing checks IsActive before touching the device, so it makes no device calls
            ' after a failed connection.
            Application.Exit()
        End If

    End Sub
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Gains go to 0 channel by channel before Shutdown. An exception on one channel leaves the
        ' loop, so later channels keep their gain, but Shutdown still runs.
        If m_QuadGaAsPController.IsActive Then
            Dim pmt As Integer
            Try
                For pmt = 1 To 4
                    Me.Gain(pmt) = 0
                Next
            Catch ex As Exception
                ' A unit that no longer answers still lets the window close; the failure is in
                ' the error log.
            End Try
            m_QuadGaAsPController.Shutdown(Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The gain source is the only source kept in a field. Its setter forwards the source to the
    ''' device, then relabels lblPMTnGain with the cached gain under USB, or with the source's enum
    ''' name otherwise (for example "Rear").
    ''' </summary>
    Private Property GainInput(pmt As Integer) As clsQuadGaAsPController.ConfigInputMethod
        Get
            Return Me.m_GainInput(pmt - 1)
        End Get
        Set(value As clsQuadGaAsPController.ConfigInputMethod)
            Me.m_GainInput(pmt - 1) = value

            clsQuadGaAsPController.ConfigGainInput(1, pmt) = value

            ' Controls.Find searches nested containers and the first match is taken, so a label
            ' named, for example, lblPMT2Gain must exist or indexing the empty result throws.
            With Me.Controls.Find("lblPMT" & pmt & "Gain", True)(0)
                Select Case value
                    Case clsQuadGaAsPController.ConfigInputMethod.USB
                        .Text = Me.Gain(pmt)
                    Case Else
                        .Text = [Enum].GetName(GetType(clsQuadGaAsPController.ConfigInputMethod), value)
                End Select
            End With
        End Set
    End Property
    ''' <summary>
    ''' Unlike GainInput, the getter asks the device each time rather than reading a field. The
    ''' Power setter's USB check therefore follows the source the device reports.
    ''' </summary>
    Private Property PowerInput(pmt As Integer) As clsQuadGaAsPController.ConfigInputMethod
        Get
            Return clsQuadGaAsPController.ConfigPowerInput(1, pmt)
        End Get
        Set(value As clsQuadGaAsPController.ConfigInputMethod)
            clsQuadGaAsPController.ConfigPowerInput(1, pmt) = value

            With Me.Controls.Find("btnPMT" & pmt & "Power", True)(0)
                Select Case value
                    Case clsQuadGaAsPController.ConfigInputMethod.USB
                        ' IIf returns Object, which is converted to the button's Text. The On/Off
                        ' shown comes from the form's cache, not from the device.
                        .Text = IIf(Me.Power(pmt), "On", "Off")
                    Case Else
                        .Text = [Enum].GetName(GetType(clsQuadGaAsPController.ConfigInputMethod), value)
                End Select
            End With
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as PowerInput, for the fan source and the btnPMTnFan button.
    ''' </summary>
    Private Property FanInput(pmt As Integer) As clsQuadGaAsPController.ConfigInputMethod
        Get
            Return clsQuadGaAsPController.ConfigFanInput(1, pmt)
        End Get
        Set(value As clsQuadGaAsPController.ConfigInputMethod)
            clsQuadGaAsPController.ConfigFanInput(1, pmt) = value

            With Me.Controls.Find("btnPMT" & pmt & "Fan", True)(0)
                Select Case value
                    Case clsQuadGaAsPController.ConfigInputMethod.USB
                        .Text = IIf(Me.Fan(pmt), "On", "Off")
                    Case Else
                        .Text = [Enum].GetName(GetType(clsQuadGaAsPController.ConfigInputMethod), value)
                End Select
            End With
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as PowerInput, for the Peltier source and the btnPMTnPeltier button.
    ''' </summary>
    Private Property PeltierInput(pmt As Integer) As clsQuadGaAsPController.ConfigInputMethod
        Get
            Return clsQuadGaAsPController.ConfigPeltierInput(1, pmt)
        End Get
        Set(value As clsQuadGaAsPController.ConfigInputMethod)
            clsQuadGaAsPController.ConfigPeltierInput(1, pmt) = value

            With Me.Controls.Find("btnPMT" & pmt & "Peltier", True)(0)
                Select Case value
                    Case clsQuadGaAsPController.ConfigInputMethod.USB
                        .Text = IIf(Me.Peltier(pmt), "On", "Off")
                    Case Else
                        .Text = [Enum].GetName(GetType(clsQuadGaAsPController.ConfigInputMethod), value)
                End Select
            End With
        End Set
    End Property
    ''' <summary>
    ''' The setter always sends the gain to the device, whatever the source. The slider and label
    ''' follow only under USB, so under Rear or Front the label keeps showing the source name.
    ''' </summary>
    Private Property Gain(pmt As Integer) As Integer
        Get
            Return Me.m_Gain(pmt - 1)
        End Get
        Set(value As Integer)
            Me.m_Gain(pmt - 1) = value

            clsQuadGaAsPController.Gain(1, pmt) = value

            If Me.GainInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB Then
                Select Case pmt
                    Case 1
                        ' Setting TrackBar.Value from code does not raise Scroll, so this does not
                        ' re-enter the setter through the Scroll handler.
                        Me.trackPMT1Gain.Value = value
                        Me.lblPMT1Gain.Text = value
                    Case 2
                        Me.trackPMT2Gain.Value = value
                        Me.lblPMT2Gain.Text = value
                    Case 3
                        Me.trackPMT3Gain.Value = value
                        Me.lblPMT3Gain.Text = value
                    Case 4
                        Me.trackPMT4Gain.Value = value
                        Me.lblPMT4Gain.Text = value
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' While the power source is Rear or Front, the setter does nothing: the cache, the device and
    ''' the button all stay as they were. Under USB, True sends SwitchState.On and False sends
    ''' SwitchState.Off.
    ''' </summary>
    Private Property Power(pmt As Integer) As Boolean
        Get
            Return Me.m_Power(pmt - 1)
        End Get
        Set(value As Boolean)
            If Me.PowerInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB Then
                Me.m_Power(pmt - 1) = value

                Dim state As String = ""
                If value Then
                    clsQuadGaAsPController.Power(1, pmt) = SwitchState.On
                    state = "On"
                Else
                    clsQuadGaAsPController.Power(1, pmt) = SwitchState.Off
                    state = "Off"
                End If

                Select Case pmt
                    Case 1
                        Me.btnPMT1Power.Text = state
                    Case 2
                        Me.btnPMT2Power.Text = state
                    Case 3
                        Me.btnPMT3Power.Text = state
                    Case 4
                        Me.btnPMT4Power.Text = state
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same USB gating as Power, for the fan switch and btnPMTnFan.
    ''' </summary>
    Private Property Fan(pmt As Integer) As Boolean
        Get
            Return Me.m_Fan(pmt - 1)
        End Get
        Set(value As Boolean)
            If Me.FanInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB Then
                Me.m_Fan(pmt - 1) = value

                Dim state As String = ""
                If value Then
                    clsQuadGaAsPController.Fan(1, pmt) = SwitchState.On
                    state = "On"
                Else
                    clsQuadGaAsPController.Fan(1, pmt) = SwitchState.Off
                    state = "Off"
                End If

                Select Case pmt
                    Case 1
                        Me.btnPMT1Fan.Text = state
                    Case 2
                        Me.btnPMT2Fan.Text = state
                    Case 3
                        Me.btnPMT3Fan.Text = state
                    Case 4
                        Me.btnPMT4Fan.Text = state
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same USB gating as Power, for the Peltier switch and btnPMTnPeltier.
    ''' </summary>
    Private Property Peltier(pmt As Integer) As Boolean
        Get
            Return Me.m_Peltier(pmt - 1)
        End Get
        Set(value As Boolean)
            If Me.PeltierInput(pmt) = clsQuadGaAsPController.ConfigInputMethod.USB Then
                Me.m_Peltier(pmt - 1) = value

                Dim state As String = ""
                If value Then
                    clsQuadGaAsPController.Peltier(1, pmt) = SwitchState.On
                    state = "On"
                Else
                    clsQuadGaAsPController.Peltier(1, pmt) = SwitchState.Off
                    state = "Off"
                End If

                Select Case pmt
                    Case 1
                        Me.btnPMT1Peltier.Text = state
                    Case 2
                        Me.btnPMT2Peltier.Text = state
                    Case 3
                        Me.btnPMT3Peltier.Text = state
                    Case 4
                        Me.btnPMT4Peltier.Text = state
                End Select
            End If
        End Set
    End Property
    ''' <summary>
    ''' A user slider move feeds Gain, which writes the device and echoes the value to lblPMT1Gain.
    ''' </summary>
    Private Sub trackPMT1Gain_Scroll(sender As Object, e As EventArgs) Handles trackPMT1Gain.Scroll
        Me.Gain(1) = Me.trackPMT1Gain.Value
    End Sub
    Private Sub trackPMT2Gain_Scroll(sender As Object, e As EventArgs) Handles trackPMT2Gain.Scroll
        Me.Gain(2) = Me.trackPMT2Gain.Value
    End Sub
    Private Sub trackPMT3Gain_Scroll(sender As Object, e As EventArgs) Handles trackPMT3Gain.Scroll
        Me.Gain(3) = Me.trackPMT3Gain.Value
    End Sub
    Private Sub trackPMT4Gain_Scroll(sender As Object, e As EventArgs) Handles trackPMT4Gain.Scroll
        Me.Gain(4) = Me.trackPMT4Gain.Value
    End Sub
    ''' <summary>
    ''' Toggles the cached state. Under a Rear or Front source the Power setter drops the write, so
    ''' the click changes nothing.
    ''' </summary>
    Private Sub btnPMT1Power_Click(sender As Object, e As EventArgs) Handles btnPMT1Power.Click
        Me.Power(1) = Not Me.Power(1)
    End Sub
    Private Sub btnPMT2Power_Click(sender As Object, e As EventArgs) Handles btnPMT2Power.Click
        Me.Power(2) = Not Me.Power(2)
    End Sub
    Private Sub btnPMT3Power_Click(sender As Object, e As EventArgs) Handles btnPMT3Power.Click
        Me.Power(3) = Not Me.Power(3)
    End Sub
    Private Sub btnPMT4Power_Click(sender As Object, e As EventArgs) Handles btnPMT4Power.Click
        Me.Power(4) = Not Me.Power(4)
    End Sub
    ''' <summary>
    ''' Same toggle-through-setter pattern as the power buttons, here for the fans and, below, the
    ''' Peltiers.
    ''' </summary>
    Private Sub btnPMT1Fan_Click(sender As Object, e As EventArgs) Handles btnPMT1Fan.Click
        Me.Fan(1) = Not Me.Fan(1)
    End Sub
    Private Sub btnPMT2Fan_Click(sender As Object, e As EventArgs) Handles btnPMT2Fan.Click
        Me.Fan(2) = Not Me.Fan(2)
    End Sub
    Private Sub btnPMT3Fan_Click(sender As Object, e As EventArgs) Handles btnPMT3Fan.Click
        Me.Fan(3) = Not Me.Fan(3)
    End Sub
    Private Sub btnPMT4Fan_Click(sender As Object, e As EventArgs) Handles btnPMT4Fan.Click
        Me.Fan(4) = Not Me.Fan(4)
    End Sub
    Private Sub btnPMT1Peltier_Click(sender As Object, e As EventArgs) Handles btnPMT1Peltier.Click
        Me.Peltier(1) = Not Me.Peltier(1)
    End Sub
    Private Sub btnPMT2Peltier_Click(sender As Object, e As EventArgs) Handles btnPMT2Peltier.Click
        Me.Peltier(2) = Not Me.Peltier(2)
    End Sub
    Private Sub btnPMT3Peltier_Click(sender As Object, e As EventArgs) Handles btnPMT3Peltier.Click
        Me.Peltier(3) = Not Me.Peltier(3)
    End Sub
    Private Sub btnPMT4Peltier_Click(sender As Object, e As EventArgs) Handles btnPMT4Peltier.Click
        Me.Peltier(4) = Not Me.Peltier(4)
    End Sub
    ''' <summary>
    ''' Maps m_ContextMenuControl's Name to a setting and a channel. trackPMT names carry the digit
    ''' at index 8 (trackPMT3Gain gives 3); btnPMT names carry it at index 6 (btnPMT2Fan gives 2).
    ''' The getter returns USB for any name that matches none of the patterns.
    ''' </summary>
    Private Property ContextInputControl As clsQuadGaAsPController.ConfigInputMethod
        Get
            Dim pmt As Integer = 0
            Dim controlType As clsQuadGaAsPController.ConfigInputMethod = clsQuadGaAsPController.ConfigInputMethod.USB
            If Me.m_ContextMenuControl.Name.StartsWith("trackPMT") Then
                pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(8))
                controlType = Me.GainInput(pmt)
            ElseIf Me.m_ContextMenuControl.Name.EndsWith("Power") Then
                pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(6))
                controlType = Me.PowerInput(pmt)
            ElseIf Me.m_ContextMenuControl.Name.EndsWith("Fan") Then
                pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(6))
                controlType = Me.FanInput(pmt)
            ElseIf Me.m_ContextMenuControl.Name.EndsWith("Peltier") Then
                pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(6))
                controlType = Me.PeltierInput(pmt)
            End If

            Return controlType
        End Get
        Set(value As clsQuadGaAsPController.ConfigInputMethod)
            Dim pmt As Integer = 0
            ' Names that match no pattern are left untouched, which lets the radio-button handlers
            ' pass every control on the form through here.
            If Me.m_ContextMenuControl.Name.StartsWith("trackPMT") Then
                pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(8))
                Me.GainInput(pmt) = value
            ElseIf Me.m_ContextMenuControl.Name.StartsWith("btnPMT") Then
                If Me.m_ContextMenuControl.Name.EndsWith("Power") Then
                    pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(6))
                    Me.PowerInput(pmt) = value
                ElseIf Me.m_ContextMenuControl.Name.EndsWith("Fan") Then
                    pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(6))
                    Me.FanInput(pmt) = value
                ElseIf Me.m_ContextMenuControl.Name.EndsWith("Peltier") Then
                    pmt = Integer.Parse(Me.m_ContextMenuControl.Name.Chars(6))
                    Me.PeltierInput(pmt) = value
                End If
            End If
        End Set
    End Property
    Private Sub ctxInputControl_Opening(sender As Object, e As CancelEventArgs) Handles ctxInputControl.Opening
        Dim ctx As ContextMenuStrip = CType(sender, ContextMenuStrip)
        ' SourceControl is the control the menu was opened on. It is stored so the menu-item
        ' handlers later know which setting to change.
        Me.m_ContextMenuControl = ctx.SourceControl
        Dim i As Integer
        ' Clears every tick, then ticks the current source. The items must stay in the order USB,
        ' Rear, Front to match indexes 0, 1 and 2. Every item must be a ToolStripMenuItem, or the
        ' cast throws.
        For i = 0 To Me.ctxInputControl.Items.Count - 1
            CType(Me.ctxInputControl.Items.Item(i), ToolStripMenuItem).Checked = False
        Next

        Select Case Me.ContextInputControl
            Case clsQuadGaAsPController.ConfigInputMethod.USB
                CType(Me.ctxInputControl.Items.Item(0), ToolStripMenuItem).Checked = True
            Case clsQuadGaAsPController.ConfigInputMethod.Rear
                CType(Me.ctxInputControl.Items.Item(1), ToolStripMenuItem).Checked = True
            Case clsQuadGaAsPController.ConfigInputMethod.Front
                CType(Me.ctxInputControl.Items.Item(2), ToolStripMenuItem).Checked = True
        End Select

    End Sub
    ''' <summary>
    ''' Each menu item applies its source to the control the menu was last opened on.
    ''' </summary>
    Private Sub SoftwareControlToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SoftwareControlToolStripMenuItem.Click
        Me.ContextInputControl = clsQuadGaAsPController.ConfigInputMethod.USB
    End Sub
    Private Sub RearPanelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RearPanelToolStripMenuItem.Click
        Me.ContextInputControl = clsQuadGaAsPController.ConfigInputMethod.Rear
    End Sub
    Private Sub FrontPanelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FrontPanelToolStripMenuItem.Click
        Me.ContextInputControl = clsQuadGaAsPController.ConfigInputMethod.Front
    End Sub
    ''' <summary>
    ''' Applies USB to every control in Me.Controls, which holds only the form's direct children;
    ''' controls inside containers are not visited. CheckedChanged also fires when the button is
    ''' cleared, and the value is applied in that case too.
    ''' </summary>
    Private Sub rbInputControlUSB_CheckedChanged(sender As Object, e As EventArgs) Handles rbInputControlUSB.CheckedChanged
        For Each c As System.Windows.Forms.Control In Me.Controls
            Me.m_ContextMenuControl = c
            Me.ContextInputControl = clsQuadGaAsPController.ConfigInputMethod.USB
        Next
    End Sub
    ''' <summary>
    ''' Same sweep as the USB radio button, applying Rear.
    ''' </summary>
    Private Sub rbInputControlRear_CheckedChanged(sender As Object, e As EventArgs) Handles rbInputControlRear.CheckedChanged
        For Each c As System.Windows.Forms.Control In Me.Controls
            Me.m_ContextMenuControl = c
            Me.ContextInputControl = clsQuadGaAsPController.ConfigInputMethod.Rear
        Next
    End Sub
    ''' <summary>
    ''' Same sweep as the USB radio button, applying Front.
    ''' </summary>
    Private Sub rbInputControlFront_CheckedChanged(sender As Object, e As EventArgs) Handles rbInputControlFront.CheckedChanged
        For Each c As System.Windows.Forms.Control In Me.Controls
            Me.m_ContextMenuControl = c
            Me.ContextInputControl = clsQuadGaAsPController.ConfigInputMethod.Front
        Next
    End Sub

    Private Sub numResetAfterAlarm_ValueChanged(sender As Object, e As EventArgs) Handles numResetAfterAlarm.ValueChanged
        ' CInt rounds the Decimal value to the nearest integer, with ties going to even (2.5
        ' becomes 2).
        clsQuadGaAsPController.AutoResetDelay = CInt(numResetAfterAlarm.Value)
    End Sub
    Private Sub chkMuteAlarm_CheckedChanged(sender As Object, e As EventArgs) Handles chkMuteAlarm.CheckedChanged
        ' The colours invert with the checked state: window-colour text on the blue (0, 113, 188)
        ' when muted, and that same blue text on white when not.
        clsQuadGaAsPController.MuteAlarm = chkMuteAlarm.Checked
        If chkMuteAlarm.Checked Then
            chkMuteAlarm.ForeColor = SystemColors.Window
            chkMuteAlarm.BackColor = Color.FromArgb(0, 113, 188)
        Else
            chkMuteAlarm.ForeColor = Color.FromArgb(0, 113, 188)
            chkMuteAlarm.BackColor = Color.White
        End If
    End Sub
End Class
