Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>Saved controller settings, two units and the error log.</summary>
Public Class EnvironmentTests
    Inherits ControllerTest

    ''' <summary>
    ''' Written in the order WriteEnvironment writes, so a save gives the same text. No other test
    ''' sets a delay of 1750 ms, so only a loaded environment puts it on the unit.
    ''' </summary>
    Private Const Settings As String = "<GaAsPSettings><GainInput>Rear</GainInput><FanInput>USB</FanInput><FanState>Off</FanState><PeltierInput>Front</PeltierInput><PeltierState>On</PeltierState><PowerInput>Front</PowerInput><AutoResetDelay>1750</AutoResetDelay><MuteAlarm>True</MuteAlarm></GaAsPSettings>"

    ''' <summary>
    ''' Runs once with the settings in the user document and once in the master document. Each case
    ''' uses its own serial number because ControllerBox keeps state per serial for the whole
    ''' process, so both boxes start from defaults.
    ''' </summary>
    <Theory>
    <InlineData("00000011", "<Environment>" & Settings & "</Environment>", "<Environment />")>
    <InlineData("00000012", "<Environment />", "<Environment>" & Settings & "</Environment>")>
    Public Sub StartupPutsTheSavedSettingsOnTheUnit(ByVal serialNumber As String, ByVal user As String, ByVal master As String)
        Attach(serialNumber)

        ' StartController takes the user document second and the master document third.
        StartController(Configuration, user, master)

        Assert.True(Controller.IsActive)
        Dim state As Dictionary(Of String, String) = Unit(serialNumber).State
        For pmt As Integer = 1 To 4
            Assert.Equal({"Rear", "USB", "Off", "Front", "On", "Front"}, {state("Config " & pmt & " Gain"), state("Config " & pmt & " Fan"), state("Fan " & pmt), state("Config " & pmt & " Peltier"), state("Peltier " & pmt), state("Config " & pmt & " Power")})
            ' No other test uses 1750 ms, so "1.750" seconds on every channel can only come from
            ' the loaded environment.
            Assert.Equal(1.75.ToString("0.000"), state("Rb " & pmt))
        Next
        Assert.Equal("True", state("Mt"))
    End Sub

    ''' <summary>
    ''' Fragment conformance lets the save method write a bare GaAsPSettings element with no
    ''' document around it. Disposing the writer flushes it before the text is read.
    ''' </summary>
    Private Shared Function Written(ByVal save As Func(Of XmlWriter, Boolean)) As String
        Dim text As New StringWriter()
        Using writer As XmlWriter = XmlWriter.Create(text, New XmlWriterSettings With {.ConformanceLevel = ConformanceLevel.Fragment})
            Assert.True(save(writer))
        End Using
        Return text.ToString()
    End Function

    <Fact>
    Public Sub SaveEnvironmentAndShutdownWriteTheSettingsStartupRead()
        ' The delay is changed to 2500 so the written text can match only what this start loaded.
        Dim saved As String = Settings.Replace("1750", "2500")
        StartController(Configuration, "<Environment>" & saved & "</Environment>")

        Assert.Equal(saved, Written(AddressOf Controller.SaveEnvironment))
        ' Shutdown must write the same settings as SaveEnvironment and also leave the controller
        ' inactive.
        Assert.Equal(saved, Written(AddressOf Controller.Shutdown))
        Assert.False(Controller.IsActive)
    End Sub

    <Fact>
    Public Sub SecondUnitIsChosenBySerialNumber()
        ' The second unit is listed first, so unit 1 must still be 00000001; units are matched by
        ' serial number, not by position in the device list.
        Attach("00001234,00000001")

        StartController(TwoUnits)
        clsQuadGaAsPController.Peltiers = SwitchState.Off

        Assert.Equal({"00000001", "00001234"}, {clsQuadGaAsPController.SerialNumber(1), clsQuadGaAsPController.SerialNumber(2)})
        Assert.Equal({"Off", "Off"}, {Unit("00000001").State("Peltier 4"), Unit("00001234").State("Peltier 4")})
    End Sub

    <Fact>
    Public Sub SecondUnitThatIsNotAttachedLeavesTheControllerInactive()
        ' Only 00000001 is attached (from the base constructor), so the configured second unit
        ' 1234 cannot be found.
        Assert.False(StartController(TwoUnits))

        Assert.False(Controller.IsActive)
        Assert.Contains("Unit with serial number 00001234 is not available", CStr(MainForm.lstStatus.Items(0)))
    End Sub

    <Fact>
    Public Sub SecondUnitIsClosedAgainWhenTheFirstFindsNoUnit()
        ' With only the second unit attached, the first unit is not found. The test expects the
        ' second unit's link to be released again, so a later OpenByIndex can open it.
        Attach("00001234")

        Assert.False(StartController(TwoUnits))

        Assert.False(Unit("00001234").IsOpen)
    End Sub

    <Fact>
    Public Sub ConfigurationThatCannotBeReadStopsStartup()
        StartController()
        Controller.Deactivate()

        ' This configuration lacks the secondControllerPresent and secondControllerSN attributes,
        ' and startup is expected to report failure.
        Assert.False(StartController("<Config><QuadGaAsPController enabled=""True"" /></Config>"))

        Assert.False(Controller.IsActive)
    End Sub

    <Fact>
    Public Sub UnitThatDoesNotAnswerFailsAndTheTimeOutIsLogged()
        ' The log is expected beside the frmMain assembly. Deleting it first means any timeout
        ' text found came from this run.
        Dim logFile As String = Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "ErrorLog.txt")
        File.Delete(logFile)
        ' ":off" makes the unit attached and openable, but Receive queues no reply, so every read
        ' times out.
        Attach("00000099:off")

        Assert.False(StartController())

        Assert.False(Controller.IsActive)
        Assert.False(Unit("00000099").IsOpen)
        Assert.Contains("the read operation timed out!", File.ReadAllText(logFile))
    End Sub
End Class
