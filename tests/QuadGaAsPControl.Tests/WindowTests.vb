Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>Each control of the main window, checked on what the stand-in unit now holds.</summary>
Public Class WindowTests
    Inherits ControllerTest

    ''' <summary>Moves a slider as a person does: Scroll fires only on user movement.</summary>
    Private Shared Sub Slide(ByVal track As TrackBar, ByVal value As Integer)
        track.Value = value
        ' OnScroll is protected, so it is raised through reflection to run the slider's Scroll
        ' handler after Value is set.
        GetType(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(track, {EventArgs.Empty})
    End Sub

    ''' <summary>Opens a control's menu as a right click does, through WM_CONTEXTMENU.</summary>
    Private Shared Sub OpenMenu(ByVal control As Control)
        ' The numeric message is WM_CONTEXTMENU. An lParam of -1 marks it as opened from the
        ' keyboard, so no mouse position is needed.
        Dim message As Message = Message.Create(control.Handle, &H7B, control.Handle, New IntPtr(-1))
        ' WndProc is protected; invoking it sends the message through the control's normal
        ' handling, which shows its context menu.
        GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {message})
    End Sub

    Private Shared Sub ChooseInput(ByVal form As frmMain, ByVal control As Control, ByVal item As ToolStripMenuItem)
        OpenMenu(control)
        item.PerformClick()
        ' ctxInputControl is one menu shared by all these controls. It is closed after each choice
        ' so the next OpenMenu opens it for another control.
        form.ctxInputControl.Close()
    End Sub

    <Fact>
    Public Sub GainSliderSetsTheChannelsGain()
        Dim form As frmMain = StartForm()

        ' The label must show the new gain as well as the box receiving it on channel 3.
        Slide(form.trackPMT3Gain, 450)

        Assert.Equal("450", Unit().State("Gain 3"))
        Assert.Equal("450", form.lblPMT3Gain.Text)
    End Sub

    <Fact>
    Public Sub PowerFanAndPeltierButtonsToggleTheChannel()
        Dim form As frmMain = StartForm()

        ' Each button starts at the box default "On", so one click must turn it off; a second
        ' click on Power 2 checks it toggles back.
        form.btnPMT2Power.PerformClick()
        form.btnPMT3Fan.PerformClick()
        form.btnPMT4Peltier.PerformClick()

        Assert.Equal({"Off", "Off", "Off"}, {Unit().State("Power 2"), Unit().State("Fan 3"), Unit().State("Peltier 4")})
        Assert.Equal({"Off", "Off", "Off"}, {form.btnPMT2Power.Text, form.btnPMT3Fan.Text, form.btnPMT4Peltier.Text})

        form.btnPMT2Power.PerformClick()

        Assert.Equal("On", Unit().State("Power 2"))
        Assert.Equal("On", form.btnPMT2Power.Text)
    End Sub

    <Fact>
    Public Sub InputMenuChecksTheUnitsInputAndSetsIt()
        Dim form As frmMain = StartForm()
        ' The input is changed on the box after startup, so the menu can only check Rear if it
        ' queries the unit when it opens.
        Unit().State("Config 1 Fan") = "Rear"

        OpenMenu(form.btnPMT1Fan)

        Assert.Equal({False, True, False}, {form.SoftwareControlToolStripMenuItem.Checked, form.RearPanelToolStripMenuItem.Checked, form.FrontPanelToolStripMenuItem.Checked})
        form.FrontPanelToolStripMenuItem.PerformClick()
        form.ctxInputControl.Close()
        ' Opening the menu on channel 2's gain slider targets Config 2 Gain. While the gain is
        ' under panel control, the gain label then shows "Rear" instead of a number.
        ChooseInput(form, form.trackPMT2Gain, form.RearPanelToolStripMenuItem)

        Assert.Equal("Front", Unit().State("Config 1 Fan"))
        Assert.Equal("Front", form.btnPMT1Fan.Text)
        Assert.Equal("Rear", Unit().State("Config 2 Gain"))
        Assert.Equal("Rear", form.lblPMT2Gain.Text)
    End Sub

    <Fact>
    Public Sub ButtonUnderPanelControlChangesNothingOnTheUnit()
        Dim form As frmMain = StartForm()
        ' With Power 1 under rear-panel control, the click must send nothing: the box stays "On"
        ' and the button keeps showing the input source.
        ChooseInput(form, form.btnPMT1Power, form.RearPanelToolStripMenuItem)

        form.btnPMT1Power.PerformClick()

        Assert.Equal("On", Unit().State("Power 1"))
        Assert.Equal("Rear", form.btnPMT1Power.Text)
    End Sub

    <Fact>
    Public Sub GlobalInputControlSetsEveryInput()
        Dim form As frmMain = StartForm()

        ' Setting Checked raises CheckedChanged, which must set all four inputs of all four
        ' channels.
        form.rbInputControlRear.Checked = True

        For pmt As Integer = 1 To 4
            For Each feature As String In {"Gain", "Power", "Fan", "Peltier"}
                Assert.Equal("Rear", Unit().State("Config " & pmt & " " & feature))
            Next
        Next
    End Sub

    <Fact>
    Public Sub ResetAfterAlarmSetsEveryChannelsDelay()
        Dim form As frmMain = StartForm()

        ' The value is in milliseconds, so 1500 reaches every channel as "1.500" seconds.
        form.numResetAfterAlarm.Value = 1500

        For pmt As Integer = 1 To 4
            Assert.Equal(1.5.ToString("0.000"), Unit().State("Rb " & pmt))
        Next
    End Sub

    <Fact>
    Public Sub MuteButtonMutesTheUnitAndInvertsItsColours()
        Dim form As frmMain = StartForm()
        ' The accent colour is compared as exact RGB values, swapped between foreground and
        ' background.
        Dim accent As Color = Color.FromArgb(0, 113, 188)

        form.chkMuteAlarm.Checked = True

        Assert.Equal("True", Unit().State("Mt"))
        Assert.Equal({SystemColors.Window, accent}, {form.chkMuteAlarm.ForeColor, form.chkMuteAlarm.BackColor})

        form.chkMuteAlarm.Checked = False

        Assert.Equal("False", Unit().State("Mt"))
        Assert.Equal({accent, Color.White}, {form.chkMuteAlarm.ForeColor, form.chkMuteAlarm.BackColor})
    End Sub

    <Fact>
    Public Sub ClosingSetsEveryGainToZeroAndDisconnects()
        Dim form As frmMain = StartForm()
        ' Channel 1 is raised to 300 first, so "0" afterwards proves closing wrote a zero gain
        ' rather than leaving the box default.
        Slide(form.trackPMT1Gain, 300)

        form.Close()

        For pmt As Integer = 1 To 4
            Assert.Equal("0", Unit().State("Gain " & pmt))
        Next
        Assert.False(Controller.IsActive)
        Assert.False(Unit().IsOpen)
    End Sub

    <Fact>
    Public Sub ClosingStillDisconnectsAUnitThatNoLongerAnswers()
        Dim form As frmMain = StartForm()
        ' With the box silent, every command on close times out. The window must still close and
        ' the USB link must still be released.
        Unit().Answering = False

        form.Close()

        Assert.True(form.IsDisposed)
        Assert.False(Unit().IsOpen)
    End Sub
End Class
