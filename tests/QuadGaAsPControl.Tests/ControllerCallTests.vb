Imports Xunit

''' <summary>The controller's own calls, as other callers than the window use them.</summary>
Public Class ControllerCallTests
    Inherits ControllerTest

    ''' <summary>
    ''' Sets each group property once while two units are attached. It expects exactly one event per
    ''' setter, in the order the setters ran, and the new value on every channel of both units. The
    ''' handlers are removed in Finally because the events are Shared and would otherwise keep
    ''' recording during later tests.
    ''' </summary>
    <Fact>
    Public Sub GroupSettersReachEveryChannelOfEveryUnitAndRaiseTheirEvents()
        ' Both serial numbers must be attached. With only the default unit, the TwoUnits
        ' configuration (second serial 1234) leaves startup inactive, as
        ' SecondUnitThatIsNotAttachedLeavesTheControllerInactive shows.
        Attach("00000001,00001234")
        StartController(TwoUnits)
        Dim raised As New List(Of String)
        ' Each handler only appends its event's name, so the final list shows both which events
        ' fired and in what order.
        Dim fans As clsQuadGaAsPController.FanStateChangedEventHandler = Sub() raised.Add("Fans")
        Dim peltiers As clsQuadGaAsPController.PeltierStateChangedEventHandler = Sub() raised.Add("Peltiers")
        Dim power As clsQuadGaAsPController.PowerStateChangedEventHandler = Sub() raised.Add("Power")
        Dim gainInput As clsQuadGaAsPController.GainInputChangedEventHandler = Sub() raised.Add("GainInput")
        Dim fanInput As clsQuadGaAsPController.FanInputChangedEventHandler = Sub() raised.Add("FanInput")
        Dim peltierInput As clsQuadGaAsPController.PeltierInputChangedEventHandler = Sub() raised.Add("PeltierInput")
        Dim powerInput As clsQuadGaAsPController.PowerInputChangedEventHandler = Sub() raised.Add("PowerInput")
        Dim delay As clsQuadGaAsPController.AutoResetDelayChangedEventHandler = Sub() raised.Add("AutoResetDelay")
        Dim mute As clsQuadGaAsPController.MuteAlarmChangedEventHandler = Sub() raised.Add("MuteAlarm")
        AddHandler clsQuadGaAsPController.FanStateChanged, fans
        AddHandler clsQuadGaAsPController.PeltierStateChanged, peltiers
        AddHandler clsQuadGaAsPController.PowerStateChanged, power
        AddHandler clsQuadGaAsPController.GainInputChanged, gainInput
        AddHandler clsQuadGaAsPController.FanInputChanged, fanInput
        AddHandler clsQuadGaAsPController.PeltierInputChanged, peltierInput
        AddHandler clsQuadGaAsPController.PowerInputChanged, powerInput
        AddHandler clsQuadGaAsPController.AutoResetDelayChanged, delay
        AddHandler clsQuadGaAsPController.MuteAlarmChanged, mute
        Try
            clsQuadGaAsPController.Fans = SwitchState.Off
            clsQuadGaAsPController.Peltiers = SwitchState.Off
            clsQuadGaAsPController.Power = SwitchState.Off
            clsQuadGaAsPController.ConfigGainInput = clsQuadGaAsPController.ConfigInputMethod.Rear
            clsQuadGaAsPController.ConfigFanInput = clsQuadGaAsPController.ConfigInputMethod.USB
            clsQuadGaAsPController.ConfigPeltierInput = clsQuadGaAsPController.ConfigInputMethod.Rear
            clsQuadGaAsPController.ConfigPowerInput = clsQuadGaAsPController.ConfigInputMethod.USB
            ' Given in milliseconds, the delay reaches each box as "Rb" seconds with three
            ' decimals. So 250 becomes "0.250", which is what the check below builds from 0.25.
            clsQuadGaAsPController.AutoResetDelay = 250
            clsQuadGaAsPController.MuteAlarm = True
        Finally
            RemoveHandler clsQuadGaAsPController.FanStateChanged, fans
            RemoveHandler clsQuadGaAsPController.PeltierStateChanged, peltiers
            RemoveHandler clsQuadGaAsPController.PowerStateChanged, power
            RemoveHandler clsQuadGaAsPController.GainInputChanged, gainInput
            RemoveHandler clsQuadGaAsPController.FanInputChanged, fanInput
            RemoveHandler clsQuadGaAsPController.PeltierInputChanged, peltierInput
            RemoveHandler clsQuadGaAsPController.PowerInputChanged, powerInput
            RemoveHandler clsQuadGaAsPController.AutoResetDelayChanged, delay
            RemoveHandler clsQuadGaAsPController.MuteAlarmChanged, mute
        End Try

        ' Assert.Equal compares the sequences element by element, so an extra, missing or
        ' reordered event fails the test.
        Assert.Equal({"Fans", "Peltiers", "Power", "GainInput", "FanInput", "PeltierInput", "PowerInput", "AutoResetDelay", "MuteAlarm"}, raised)
        For Each serialNumber As String In {"00000001", "00001234"}
            ' State is read straight from ControllerBox, so these checks see what the commands
            ' left on each box rather than anything the controller remembers.
            Dim state As Dictionary(Of String, String) = Unit(serialNumber).State
            For pmt As Integer = 1 To 4
                ' ControllerBox starts every Fan, Peltier and Power entry at "On", so "Off" here
                ' can only come from the group setters.
                Assert.Equal({"Off", "Off", "Off"}, {state("Fan " & pmt), state("Peltier " & pmt), state("Power " & pmt)})
                ' Every input entry starts at "Front", so each of the four values must have been
                ' sent to all four channels of this unit.
                Assert.Equal({"Rear", "USB", "Rear", "USB"}, {state("Config " & pmt & " Gain"), state("Config " & pmt & " Fan"), state("Config " & pmt & " Peltier"), state("Config " & pmt & " Power")})
                Assert.Equal(0.25.ToString("0.000"), state("Rb " & pmt))
            Next
            ' "Mt" holds Boolean.ToString of the last Mt command, so "True" means an "Mt 1"
            ' reached this box.
            Assert.Equal("True", state("Mt"))
        Next
    End Sub

    <Fact>
    Public Sub ChannelGettersReadTheUnit()
        StartController()
        Dim state As Dictionary(Of String, String) = Unit().State
        ' Values are written into the box directly, so each getter must query the unit to see
        ' them. Config 1 Gain is set to the default "Front" and so only checks the Front mapping.
        state("Gain 2") = "321"
        state("Fan 3") = "Off"
        state("Peltier 4") = "Off"
        state("Power 1") = "Off"
        state("Config 1 Gain") = "Front"
        state("Config 2 Fan") = "Rear"
        state("Config 3 Peltier") = "USB"
        state("Config 4 Power") = "Rear"

        ' The getters take the unit index first and the channel second, both counted from 1:
        ' Gain(1, 2) reads "Gain 2" on the first unit and parses "321" to an integer.
        Assert.Equal(321, clsQuadGaAsPController.Gain(1, 2))
        Assert.Equal({SwitchState.Off, SwitchState.Off, SwitchState.Off}, {clsQuadGaAsPController.Fan(1, 3), clsQuadGaAsPController.Peltier(1, 4), clsQuadGaAsPController.Power(1, 1)})
        Assert.Equal({clsQuadGaAsPController.ConfigInputMethod.Front, clsQuadGaAsPController.ConfigInputMethod.Rear, clsQuadGaAsPController.ConfigInputMethod.USB, clsQuadGaAsPController.ConfigInputMethod.Rear},
                     {clsQuadGaAsPController.ConfigGainInput(1, 1), clsQuadGaAsPController.ConfigFanInput(1, 2), clsQuadGaAsPController.ConfigPeltierInput(1, 3), clsQuadGaAsPController.ConfigPowerInput(1, 4)})
    End Sub

    <Fact>
    Public Sub ToggleActiveDisconnectsAndReconnects()
        StartController()

        ' The controller is active after StartController, so the first toggle disconnects it and
        ' the second reconnects it.
        Controller.ToggleActive()

        Assert.False(Controller.IsActive)
        ' The box's IsOpen is cleared only by FTDIUSBDevice.Close, so False here means the USB
        ' link was released, not just the flag changed.
        Assert.False(Unit().IsOpen)

        Controller.ToggleActive()

        Assert.True(Controller.IsActive)
        ' OpenByIndex refuses a box still marked open, so this reconnect can succeed only because
        ' the deactivation closed the link.
        Assert.True(Unit().IsOpen)
    End Sub

    <Fact>
    Public Sub SettingsBeforeActivationAndUnitsAboveTheCountThrow()
        StartController()

        ' Only one unit is configured, so unit index 2 lies outside the count and is rejected
        ' before any command is sent.
        Assert.Equal("Index is out of bounds!", Assert.Throws(Of Exception)(Function() clsQuadGaAsPController.Gain(2, 1)).Message)
        ' A box that does not answer queues no reply, so the setter's read waits and then throws
        ' with a timeout message.
        Unit().Answering = False
        Assert.Contains("timed out", Assert.Throws(Of Exception)(Sub() clsQuadGaAsPController.MuteAlarm = True).Message)

        Controller.Deactivate()

        ' After deactivation, a property read must fail with the activation message instead of
        ' trying the USB link.
        Assert.Equal("Attempted to access property before controller is active!", Assert.Throws(Of Exception)(Function() clsQuadGaAsPController.Fans).Message)
    End Sub
End Class
