Imports Xunit

Public Class StartTests
    Inherits ControllerTest

    ''' <summary>
    ''' StartForm runs frmMain's Load, which starts the controller. The version label must show
    ''' "1.02" parsed from the box's "V?" reply.
    ''' </summary>
    <Fact>
    Public Sub StartShowsTheUnitAndPutsEveryChannelUnderSoftwareControl()
        Dim form As frmMain = StartForm()

        Assert.True(Controller.IsActive)
        Assert.Equal("1.02", form.lblFWVersionValue.Text)
        Assert.Contains("Successfully connected to Quad GaAsP Controller", CStr(form.lstStatus.Items(0)))
        Assert.Contains("Serial Number: 00000001", form.lstStatus.Items.Cast(Of String)())
        Assert.True(Unit().IsOpen)
        ' Config 4 Peltier starts as "Front" on the box, so "USB" shows that startup switched the
        ' channels to software control.
        Assert.Equal("USB", Unit().State("Config 4 Peltier"))
    End Sub

    <Fact>
    Public Sub StartupWithNoUnitAttachedLeavesTheControllerInactive()
        ' Attach appends a space, so the variable is set but lists no box, and the device list
        ' comes back empty.
        Attach("")

        StartController()

        Assert.False(Controller.IsActive)
        Assert.Contains("Connecting to Quad GaAsP Controller failed!", CStr(MainForm.lstStatus.Items(0)))
    End Sub
End Class
