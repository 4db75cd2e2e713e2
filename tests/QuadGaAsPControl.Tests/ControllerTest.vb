Imports PrairieFTDI.USB.D2XX.Classic
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Base of the tests: the controller is one shared instance, so every test attaches its own
''' stand-in units and leaves the controller inactive.
''' </summary>
Public MustInherit Class ControllerTest
    Implements IDisposable

    Protected Const Configuration As String = "<Config><QuadGaAsPController enabled=""True"" secondControllerPresent=""False"" secondControllerSN="""" /></Config>"
    Protected Const TwoUnits As String = "<Config><QuadGaAsPController enabled=""True"" secondControllerPresent=""True"" secondControllerSN=""1234"" /></Config>"
    Protected ReadOnly Controller As clsQuadGaAsPController = PVController(Of clsQuadGaAsPController).Current
    Private m_Form As frmMain

    Public Sub New()
        Attach("00000001")
    End Sub

    ''' <summary>Lists the attached units; a blank list attaches none.</summary>
    Protected Shared Sub Attach(ByVal units As String)
        ' An empty value would remove the variable, which attaches the default unit.
        Environment.SetEnvironmentVariable(ControllerBox.UnitsVariable, units & " ")
    End Sub

    Protected Shared Function Unit(Optional ByVal serialNumber As String = "00000001") As ControllerBox
        Return ControllerBox.Find(serialNumber)
    End Function

    ''' <summary>Shows the main window, which starts the controller in its Load.</summary>
    Protected Function StartForm() As frmMain
        m_Form = New frmMain()
        m_Form.Show()
        Return m_Form
    End Function

    ''' <summary>Starts the controller as frmMain's Load does, with a window for its status lines.</summary>
    Protected Function StartController(Optional ByVal config As String = Configuration, Optional ByVal user As String = "<Nothing />", Optional ByVal master As String = "<Nothing />") As Boolean
        MainForm = New frmMain()
        Return Controller.Startup(StartupInfo(config, user, master))
    End Function

    Protected Shared Function StartupInfo(ByVal config As String, Optional ByVal user As String = "<Nothing />", Optional ByVal master As String = "<Nothing />") As PVControllerStartupInfoStruct
        Dim documents(2) As Xml.XmlDocument
        Dim texts() As String = {config, master, user}
        For i As Integer = 0 To 2
            documents(i) = New Xml.XmlDocument()
            documents(i).LoadXml(texts(i))
        Next
        Return New PVControllerStartupInfoStruct(documents(0).DocumentElement, documents(1).DocumentElement, documents(2).DocumentElement)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Form IsNot Nothing AndAlso Not m_Form.IsDisposed Then m_Form.Close()
        If Controller.IsActive Then Controller.Deactivate()
    End Sub
End Class
