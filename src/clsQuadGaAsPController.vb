' Drives one or two Quad GaAsP controller boxes over FTDI USB links as a single shared controller.
' Every setting lives in shared fields that are loaded from and saved to the XML environment and
' sent to PMTs 1 to 4 on each box. ReadConfiguration decides how many boxes exist and which serial
' number the second must have. Activate opens them and replays the stored settings through the
' all-units setters, and Deactivate closes them. The nested unit class turns each property access
' into a text command sent through SendCommand, which serializes traffic and returns the
' null-terminated reply as a string. Most shared properties throw unless the controller is Active,
' so the configuration must be read before Activate, and settings apply only between Activate and
' Deactivate.
Imports PrairieFTDI.USB.D2XX.Classic
Imports System.Threading
Public Class clsQuadGaAsPController
    Inherits PVController(Of clsQuadGaAsPController)

    ''' <summary>
    ''' Member names are sent to the device and parsed from its replies as they stand, and are
    ''' stored as the same text in the environment, so renaming a member changes both the command
    ''' text and the saved files.
    ''' </summary>
    Public Enum ConfigInputMethod
        Front
        Rear
        USB
    End Enum

    ''' <summary>
    ''' Does nothing when already active. Units are connected from the last index down to the first.
    ''' Unit 1 carries a configured serial number and so opens its own box first. When unit 0, which
    ''' has no serial number, searches afterwards, that box is already flagged as opened and cannot
    ''' be taken a second time.
    ''' </summary>
    Public Overrides Sub Activate(Optional ByVal showWindow As Boolean = True)
        If (Active) Then
            Return
        End If
        ' Counts successful Connect calls only; a Connect that returns False is closed inside the
        ' unit and is not counted.
        Dim connectedUnits As Integer = 0
        Try
            For i As Integer = m_ControllerUnits.Count - 1 To 0 Step -1
                If (m_ControllerUnits(i).Connect()) Then
                    connectedUnits += 1
                End If
            Next
        Finally
            ' Unless every unit connected, the units that did are closed again, because
            ' Deactivate skips them while Active is False and they could not be opened again.
            If (connectedUnits <> m_ControllerUnits.Count()) Then
                For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                    controllerUnit.Disconnect()
                Next
            End If
        End Try

        ' Active is set only if every unit connected. Connect throws when no matching device is
        ' free, and that exception goes on to the caller once the units are closed.
        Active = (connectedUnits = m_ControllerUnits.Count())

        ' The setters below throw until Active is True, so this replay must follow the assignment
        ' above. Each one writes its stored value to every PMT of every unit and raises its change
        ' event. A device error here leaves Activate by exception with Active already True.
        If (Active) Then
            ConfigGainInput = m_GainInput
            ConfigFanInput = m_FanInput
            ConfigPeltierInput = m_PeltierInput
            ConfigPowerInput = m_PowerInput
            Fans = m_FanState
            Peltiers = m_PeltierState
            AutoResetDelay = m_AutoResetDelay
            MuteAlarm = m_MuteAlarm
        End If
    End Sub

    ''' <summary>
    ''' Active is cleared before the units close, so the guarded properties reject calls from then
    ''' on. Calling this while inactive does nothing.
    ''' </summary>
    Public Overrides Sub Deactivate()
        If (Not Active) Then
            Return
        End If
        Active = False
        For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
            controllerUnit.Disconnect()
        Next
    End Sub

#Region "Initialization Method(s)"
    ''' <summary>
    ''' Sets the splash-screen text shown while linking and the configuration node name this
    ''' controller uses.
    ''' </summary>
    Protected Overloads Overrides Sub OverrideDefaultStartupParameters(ByRef startupParameters As StartupParametersStruct)
        startupParameters.SplashScreenText = "Linking with Quad GaAsP Controller(s)"
        startupParameters.ConfigurationNodeName = "QuadGaAsPController"
    End Sub
#End Region 'Initialization Method(s)

#Region "Configuration File I/O"
    ''' <summary>
    ''' Names the environment node; WriteEnvironment wraps all of its settings in one element named
    ''' EnvironmentNodeName.
    ''' </summary>
    Protected Overloads Overrides Sub OverrideDefaultCommonParameters(ByRef commonParameters As CommonParametersStruct)
        commonParameters.EnvironmentNodeName = "GaAsPSettings"
    End Sub

    ''' <summary>
    ''' Reads the enabled flag and builds the unit array only when it is True. Unit 0 gets an empty
    ''' serial number, which Connect fills with whatever free box it finds. A second unit tied to
    ''' secondControllerSN is added when secondControllerPresent is true. A missing attribute makes
    ''' Attributes(...) return Nothing, and .Value then throws. When the node is absent or disabled,
    ''' the array is left as it was. The result is True in every case that returns.
    ''' </summary>
    Protected Overloads Overrides Function ReadConfiguration(ByVal configurationNode As System.Xml.XmlNode, ByVal enabled As Boolean) As Boolean
        If (configurationNode IsNot Nothing) Then
            m_enabled = CBool(configurationNode.Attributes("enabled").Value)
            If (m_enabled) Then
                Dim controllerUnitCount As Integer = 1
                Dim secondControllerPresent As Boolean = CBool(configurationNode.Attributes("secondControllerPresent").Value)
                If (secondControllerPresent) Then
                    controllerUnitCount = 2
                End If

                ' VB array bounds are upper indexes, so a count of 2 gives indexes 0 and 1.
                ReDim m_ControllerUnits(controllerUnitCount - 1)
                m_ControllerUnits(0) = New clsQuadGaAsPControllerUnit("")
                If (secondControllerPresent) Then
                    ' The unit constructor cuts or zero-pads this text to eight characters before
                    ' it is compared with the device list.
                    Dim serialNumber As String = configurationNode.Attributes("secondControllerSN").Value
                    m_ControllerUnits(1) = New clsQuadGaAsPControllerUnit(serialNumber)
                End If
            End If
        End If

        Return True
    End Function

    Protected Overloads Overrides Function ReadEnvironment(ByVal environmentNode As System.Xml.XmlNode, ByVal masterEnvironmentNode As System.Xml.XmlNode, ByVal enabled As Boolean) As Boolean
        ' Each setting is looked up by element name, so element order in the file does not matter.
        ' Enum.Parse needs an exact member name, and SelectSingleNode yields Nothing for a missing
        ' element; either case throws out of this method, as does malformed text for Int32.Parse
        ' or Boolean.Parse. The power state is not read and keeps its default.
        m_GainInput = CType(System.Enum.Parse(GetType(ConfigInputMethod), environmentNode.SelectSingleNode("GainInput").InnerText), ConfigInputMethod)
        m_FanState = CType(System.Enum.Parse(GetType(SwitchState), environmentNode.SelectSingleNode("FanState").InnerText), SwitchState)
        m_FanInput = CType(System.Enum.Parse(GetType(ConfigInputMethod), environmentNode.SelectSingleNode("FanInput").InnerText), ConfigInputMethod)
        m_PeltierState = CType(System.Enum.Parse(GetType(SwitchState), environmentNode.SelectSingleNode("PeltierState").InnerText), SwitchState)
        m_PeltierInput = CType(System.Enum.Parse(GetType(ConfigInputMethod), environmentNode.SelectSingleNode("PeltierInput").InnerText), ConfigInputMethod)
        m_PowerInput = CType(System.Enum.Parse(GetType(ConfigInputMethod), environmentNode.SelectSingleNode("PowerInput").InnerText), ConfigInputMethod)
        m_AutoResetDelay = Int32.Parse(environmentNode.SelectSingleNode("AutoResetDelay").InnerText)
        m_MuteAlarm = Boolean.Parse(environmentNode.SelectSingleNode("MuteAlarm").InnerText)

        Return True
    End Function

    ''' <summary>
    ''' Writes nothing while the controller is disabled. Enum members are written by name, and the
    ''' delay and mute flag through ToString, which are the same text forms ReadEnvironment parses
    ''' back. For example, MuteAlarm False is written as "False" and read again by Boolean.Parse.
    ''' </summary>
    Protected Overloads Overrides Sub WriteEnvironment(ByVal pWriter As Xml.XmlWriter)
        If (Not m_enabled) Then
            Return
        End If
        pWriter.WriteStartElement(EnvironmentNodeName)

        pWriter.WriteStartElement("GainInput")
        pWriter.WriteValue(System.Enum.GetName(GetType(ConfigInputMethod), m_GainInput))
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("FanInput")
        pWriter.WriteValue(System.Enum.GetName(GetType(ConfigInputMethod), m_FanInput))
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("FanState")
        pWriter.WriteValue(System.Enum.GetName(GetType(SwitchState), m_FanState))
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("PeltierInput")
        pWriter.WriteValue(System.Enum.GetName(GetType(ConfigInputMethod), m_PeltierInput))
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("PeltierState")
        pWriter.WriteValue(System.Enum.GetName(GetType(SwitchState), m_PeltierState))
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("PowerInput")
        pWriter.WriteValue(System.Enum.GetName(GetType(ConfigInputMethod), m_PowerInput))
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("AutoResetDelay")
        pWriter.WriteValue(m_AutoResetDelay.ToString())
        pWriter.WriteEndElement()

        pWriter.WriteStartElement("MuteAlarm")
        pWriter.WriteValue(m_MuteAlarm.ToString())
        pWriter.WriteEndElement()

        pWriter.WriteEndElement()
    End Sub
#End Region 'Configuration File I/O

#Region "Class Variables"
    ''' <summary>
    ''' Message used by every Active guard in the properties below.
    ''' </summary>
    Private Shared m_NotActiveExceptionMsg As String = "Attempted to access property before controller is active!"
    ''' <summary>
    ''' Index 0 is the unit without a configured serial number and index 1 the optional second one.
    ''' The public properties take 1-based unit numbers and subtract one. Only ReadConfiguration
    ''' creates this array.
    ''' </summary>
    Private Shared m_ControllerUnits As clsQuadGaAsPControllerUnit()
    ''' <summary>
    ''' These fields hold the last value set through the all-units properties or loaded from the
    ''' environment, and Activate replays them. The per-PMT setters go straight to the device and
    ''' leave these fields unchanged, so a field can differ from what the hardware holds.
    ''' </summary>
    Private Shared m_FanState As SwitchState = SwitchState.On
    Private Shared m_PeltierState As SwitchState = SwitchState.On
    ''' <summary>
    ''' Neither saved nor loaded by the environment methods, and not replayed by Activate.
    ''' </summary>
    Private Shared m_PowerState As SwitchState = SwitchState.On
    Private Shared m_FanInput As ConfigInputMethod = ConfigInputMethod.Front
    Private Shared m_PeltierInput As ConfigInputMethod = ConfigInputMethod.Front
    Private Shared m_GainInput As ConfigInputMethod = ConfigInputMethod.USB
    ''' <summary>
    ''' In milliseconds; the unit setters divide by 1000 and send seconds. It is 0 until the
    ''' environment is read.
    ''' </summary>
    Private Shared m_AutoResetDelay As Integer
    Private Shared m_PowerInput As ConfigInputMethod = ConfigInputMethod.Front
    Private Shared m_MuteAlarm As Boolean = False
    ''' <summary>
    ''' Set only by ReadConfiguration; while it is False, WriteEnvironment saves nothing.
    ''' </summary>
    Private Shared m_enabled As Boolean = False
#End Region 'Class Variables
  
#Region "Events"
    ''' <summary>
    ''' These are raised only after an all-units setter has sent its value to every PMT, apart from
    ''' GainValueChanged. Being shared, handlers stay attached across Activate and Deactivate.
    ''' </summary>
    Public Shared Event FanInputChanged()
    Public Shared Event PeltierInputChanged()
    Public Shared Event GainInputChanged()
    Public Shared Event PowerInputChanged()
    Public Shared Event FanStateChanged()
    Public Shared Event PeltierStateChanged()
    ''' <summary>
    ''' Carries the 1-based unit number and the PMT number that were passed to the Gain setter.
    ''' </summary>
    Public Shared Event GainValueChanged(ByVal unit As Integer, ByVal pmt As Integer)
    Public Shared Event PowerStateChanged()
    Public Shared Event AutoResetDelayChanged()
    Public Shared Event MuteAlarmChanged()
#End Region 'Events

#Region "Properties"

    Public Shared ReadOnly Property Enabled As Boolean
        Get
            Return m_enabled
        End Get
    End Property

    ''' <summary>
    ''' The length of the array built by ReadConfiguration, 1 or 2, so that array must exist before
    ''' this is read.
    ''' </summary>
    Public Shared ReadOnly Property UnitCount As Integer
        Get
            Return m_ControllerUnits.Count()
        End Get
    End Property

    ''' <summary>
    ''' Unit is 1-based and only the upper bound is checked here. A Unit of 0 or less passes and
    ''' reaches the array access, which raises the runtime's index exception instead.
    ''' </summary>
    Private Shared Sub CheckBounds(ByVal Unit As Integer)
        If (Unit > m_ControllerUnits.Count()) Then
            Throw New Exception("Index is out of bounds!")
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by Active. The unit returns its cached version, or sends a query when none is
    ''' cached yet.
    ''' </summary>
    Public Shared ReadOnly Property FirmwareVersion(ByVal Unit As Integer) As String
        Get
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).FirmwareVersion()
        End Get
    End Property

    ''' <summary>
    ''' Also unguarded. For unit 1 this is empty until Connect has stored the serial number of the
    ''' box it found.
    ''' </summary>
    Public Shared ReadOnly Property SerialNumber(ByVal Unit As Integer) As String
        Get
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).SerialNumber
        End Get
    End Property

    ''' <summary>
    ''' Goes through the unit's default property, which sends "Gain &lt;pmt&gt;" and parses the
    ''' integer reply. Setting Gain(2, 3) = 500 sends "Gain 3 500" to the second unit and then
    ''' raises GainValueChanged(2, 3). The PMT number is passed on without a range check.
    ''' </summary>
    Public Shared Property Gain(ByVal Unit As Integer, ByVal PMT As Integer) As Integer
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1)(PMT)
        End Get
        Set(ByVal value As Integer)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1)(PMT) = value
            RaiseEvent GainValueChanged(Unit, PMT)
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes one PMT's fan directly on the device. Unlike Fans, the setter neither
    ''' updates m_FanState nor raises FanStateChanged.
    ''' </summary>
    Public Shared Property Fan(ByVal Unit As Integer, ByVal PMT As Integer) As SwitchState
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).Fan(PMT)
        End Get
        Set(ByVal state As SwitchState)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).Fan(PMT) = state

        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored value, not a device query. The setter stores the value first
    ''' and then sends it to PMTs 1 to 4 of each unit. If a send throws partway, the stored value
    ''' has already changed, earlier PMTs keep the new state, and no event is raised.
    ''' </summary>
    Public Shared Property Fans() As SwitchState
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_FanState
        End Get
        Set(ByVal value As SwitchState)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_FanState = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                ' A two-unit system gets eight commands, "Fan 1 <state>" through "Fan 4 <state>"
                ' on each unit.
                For PMT As Integer = 1 To 4
                    controllerUnit.Fan(PMT) = m_FanState
                Next
            Next
            RaiseEvent FanStateChanged()
        End Set
    End Property

    ''' <summary>
    ''' One PMT's Peltier state straight from or to the device; m_PeltierState and the event are
    ''' untouched.
    ''' </summary>
    Public Shared Property Peltier(ByVal Unit As Integer, ByVal PMT As Integer) As SwitchState
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).Peltier(PMT)
        End Get
        Set(ByVal state As SwitchState)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).Peltier(PMT) = state

        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Fans for the Peltier state: reads return the stored value, and writes go to
    ''' four PMTs per unit before PeltierStateChanged.
    ''' </summary>
    Public Shared Property Peltiers() As SwitchState
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_PeltierState
        End Get
        Set(ByVal value As SwitchState)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_PeltierState = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                For PMT As Integer = 1 To 4
                    controllerUnit.Peltier(PMT) = m_PeltierState
                Next
            Next
            RaiseEvent PeltierStateChanged()
        End Set
    End Property

    ''' <summary>
    ''' One PMT's power state straight from or to the device; m_PowerState and the event are
    ''' untouched.
    ''' </summary>
    Public Shared Property Power(ByVal Unit As Integer, ByVal PMT As Integer) As SwitchState
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).Power(PMT)
        End Get
        Set(ByVal state As SwitchState)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).Power(PMT) = state

        End Set
    End Property

    ''' <summary>
    ''' Parameterless overload beside Power(Unit, PMT). It sends m_PowerState to every PMT the same
    ''' way Fans does, but Activate does not replay it and the environment does not store it.
    ''' </summary>
    Public Shared Property Power() As SwitchState
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_PowerState
        End Get
        Set(ByVal value As SwitchState)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_PowerState = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                For PMT As Integer = 1 To 4
                    controllerUnit.Power(PMT) = m_PowerState
                Next
            Next
            RaiseEvent PowerStateChanged()
        End Set
    End Property

    ''' <summary>
    ''' Sends "Config &lt;pmt&gt; Gain" and expects Front, Rear or USB back; a write sends, for
    ''' example, "Config 2 Gain Rear". This bypasses m_GainInput and raises no event.
    ''' </summary>
    Public Shared Property ConfigGainInput(ByVal Unit As Integer, ByVal PMT As Integer) As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).ConfigGain(PMT)
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).ConfigGain(PMT) = value
        End Set
    End Property

    ''' <summary>
    ''' On read the stored input method is returned; on write it is sent to PMTs 1 to 4 of each unit
    ''' before GainInputChanged is raised.
    ''' </summary>
    Public Shared Property ConfigGainInput() As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_GainInput
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_GainInput = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                For PMT As Integer = 1 To 4
                    controllerUnit.ConfigGain(PMT) = m_GainInput
                Next
            Next
            RaiseEvent GainInputChanged()
        End Set
    End Property

    ''' <summary>
    ''' Per-PMT fan input method, read from or written to the device with "Config &lt;pmt&gt; Fan";
    ''' m_FanInput is not touched.
    ''' </summary>
    Public Shared Property ConfigFanInput(ByVal Unit As Integer, ByVal PMT As Integer) As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).ConfigFan(PMT)
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).ConfigFan(PMT) = value
        End Set
    End Property

    ''' <summary>
    ''' Broadcast form for the fan input method, stored first and then sent to every PMT before
    ''' FanInputChanged.
    ''' </summary>
    Public Shared Property ConfigFanInput() As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_FanInput
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_FanInput = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                For PMT As Integer = 1 To 4
                    controllerUnit.ConfigFan(PMT) = m_FanInput
                Next
            Next
            RaiseEvent FanInputChanged()
        End Set
    End Property

    ''' <summary>
    ''' Per-PMT Peltier input method via "Config &lt;pmt&gt; Peltier"; m_PeltierInput is not
    ''' touched.
    ''' </summary>
    Public Shared Property ConfigPeltierInput(ByVal Unit As Integer, ByVal PMT As Integer) As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).ConfigPeltier(PMT)
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).ConfigPeltier(PMT) = value
        End Set
    End Property

    ''' <summary>
    ''' Broadcast form for the Peltier input method, following the same store, send and raise order
    ''' as ConfigFanInput.
    ''' </summary>
    Public Shared Property ConfigPeltierInput() As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_PeltierInput
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_PeltierInput = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                For PMT As Integer = 1 To 4
                    controllerUnit.ConfigPeltier(PMT) = m_PeltierInput
                Next
            Next
            RaiseEvent PeltierInputChanged()
        End Set
    End Property

    ''' <summary>
    ''' Per-PMT power input method via "Config &lt;pmt&gt; Power"; m_PowerInput is not touched.
    ''' </summary>
    Public Shared Property ConfigPowerInput(ByVal Unit As Integer, ByVal PMT As Integer) As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            Return m_ControllerUnits(Unit - 1).ConfigPower(PMT)
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            CheckBounds(Unit)
            m_ControllerUnits(Unit - 1).ConfigPower(PMT) = value
        End Set
    End Property

    ''' <summary>
    ''' Broadcast form for the power input method. Unlike the power state, this value is saved,
    ''' loaded and replayed by Activate.
    ''' </summary>
    Public Shared Property ConfigPowerInput() As ConfigInputMethod
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_PowerInput
        End Get
        Set(ByVal value As ConfigInputMethod)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_PowerInput = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                For PMT As Integer = 1 To 4
                    controllerUnit.ConfigPower(PMT) = m_PowerInput
                Next
            Next
            RaiseEvent PowerInputChanged()
        End Set
    End Property

    ''' <summary>
    ''' In milliseconds. The setter uses each unit's channel-less AutoResetDelay, so 1500 becomes a
    ''' single "Rb 1.500" per unit rather than one command per PMT. The getter returns the stored
    ''' value.
    ''' </summary>
    Public Shared Property AutoResetDelay As Integer
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_AutoResetDelay
        End Get
        Set(ByVal value As Integer)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_AutoResetDelay = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                controllerUnit.AutoResetDelay = m_AutoResetDelay
            Next
            RaiseEvent AutoResetDelayChanged()
        End Set
    End Property

    ''' <summary>
    ''' Each unit receives "Mt 1" for True and "Mt 0" for False; the getter returns the stored flag.
    ''' </summary>
    Public Shared Property MuteAlarm As Boolean
        Get
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            Return m_MuteAlarm
        End Get
        Set(ByVal value As Boolean)
            If (Not Active) Then
                Throw New Exception(m_NotActiveExceptionMsg)
            End If
            m_MuteAlarm = value
            For Each controllerUnit As clsQuadGaAsPControllerUnit In m_ControllerUnits
                controllerUnit.MuteAlarm = m_MuteAlarm
            Next
            RaiseEvent MuteAlarmChanged()
        End Set
    End Property

#End Region 'Properties

#Region "clsQuadGaAsPControllerUnit Class"
    ''' <summary>
    ''' One box reached through the FTDI D2XX handle inherited from FTDIUSBDevice. Every property
    ''' sends a text command through SendCommand and, for reads, parses the text reply. Only the
    ''' serial number and the firmware version are kept here.
    ''' </summary>
    Private Class clsQuadGaAsPControllerUnit
        Inherits FTDIUSBDevice

        ''' <summary>
        ''' Command words. Arguments follow, separated by single spaces; for example Cmd.Config
        ''' &amp; " 1 " &amp; Cmd.Fan gives "Config 1 Fan".
        ''' </summary>
        Private Class Cmd
            Public Const FirmwareVersion As String = "V?"
            Public Const AutoResetDelay As String = "Rb"
            Public Const Config As String = "Config"
            Public Const Gain As String = "Gain"
            Public Const Fan As String = "Fan"
            Public Const Power As String = "Power"
            Public Const Peltier As String = "Peltier"
            Public Const MuteAlarm As String = "Mt"

        End Class

        Public Class Feature
            Public Const Gain As String = "Gain"
            Public Const Peltier As String = "Peltier"
            Public Const Fan As String = "Fan"
            Public Const Power As String = "Power"
        End Class

#Region "Class Variables"
        ''' <summary>
        ''' Compared with FT_DEVICE_INFO.ID in Connect to pick the matching boxes out of the FTDI
        ''' device list.
        ''' </summary>
        Private Const m_iID As Integer = &H40398EE

        ''' <summary>
        ''' Empty means any free box may be taken, in which case Connect stores the serial number it
        ''' found.
        ''' </summary>
        Private m_SerialNumber As String = ""
        ''' <summary>
        ''' Upper limit on the wait for a reply in SendCommand, in the units of PVStopWatch.Now,
        ''' counted from the moment the command is written.
        ''' </summary>
        Private m_ReadTimeout As Double = 0.5
        ''' <summary>
        ''' Taken by SendCommand so that only one command and its reply are in flight at a time on
        ''' this unit; each unit has its own lock.
        ''' </summary>
        Private lockObj As New Object()
#End Region 'Class Variables

#Region "Constructor(s)"
        ''' <summary>
        ''' Normalizes the serial number to exactly eight characters so it can match the device
        ''' list: "123456789" is cut to "12345678" and "1234" is padded to "00001234". An empty
        ''' string stays empty, which Connect treats as permission to take any free unit.
        ''' </summary>
        Public Sub New(ByVal serialNumber As String)
            m_SerialNumber = serialNumber
            If (m_SerialNumber.Length > 8) Then
                m_SerialNumber = m_SerialNumber.Substring(0, 8)
            End If
            If (m_SerialNumber <> "" AndAlso m_SerialNumber.Length < 8) Then
                While (m_SerialNumber.Length < 8)
                    m_SerialNumber = "0" & m_SerialNumber
                End While
            End If
        End Sub
#End Region 'Constructor(s)

#Region "Setup"
        ''' <summary>
        ''' Searches the D2XX device list for an entry with this ID whose flags bit 0, the opened
        ''' flag, is clear. When nothing matches it logs and throws. Otherwise it returns whether
        ''' the box opened, was configured and answered a firmware query.
        ''' </summary>
        Public Function Connect() As Boolean
            Dim isConnected As Boolean = False
            Dim deviceInfoList() As FT_DEVICE_INFO = GetDeviceInfoList()
            Dim availableIndex As Integer = -1
            Dim availableSerialNumber As String = ""

            For Each info As FT_DEVICE_INFO In deviceInfoList
                'Count only the Quad GaAsP Controllers that haven't been enumerated already
                If (info.ID = m_iID AndAlso (info.Flags And &H1) = 0) Then
                    'A matching device has not yet been enumerated.  If we don't yet know the serial number
                    'of the device we want to connect to, take the first unit we find.  Otherwise, compare
                    'the serial number of the test unit with our desired serial number
                    If (m_SerialNumber <> "" AndAlso String.Equals(info.SerialNumber, m_SerialNumber)) Then
                        ' With a serial number, the search stops at the first exact,
                        ' case-sensitive match.
                        availableIndex = info.Index
                        Exit For
                    ElseIf (m_SerialNumber = "") Then
                        ' There is no Exit For here, so each later free match overwrites the
                        ' earlier one and the last matching entry in the list is used.
                        availableIndex = info.Index
                        availableSerialNumber = info.SerialNumber
                    End If
                End If
            Next

            ' Storing the found serial number makes later Connect calls look for that same box and
            ' lets SerialNumber report it. If nothing was found it stays empty, and the Else
            ' branch below throws.
            If (m_SerialNumber = "") Then
                m_SerialNumber = availableSerialNumber
            End If

            If (availableIndex >= 0) Then
                ' Open, reset and purge must all succeed, or the result stays False with nothing
                ' logged. A step that fails closes the device again. The link is 115200 baud, 8
                ' data bits, 1 stop bit, no parity. The unit only counts as connected if a
                ' firmware version query returns something other than NoFirmwareVersion.
                If (OpenByIndex(availableIndex) AndAlso ResetDevice() AndAlso Purge()) Then
                    ' Unlike open, reset and purge, a failure to set the baud rate or data format
                    ' is thrown. Activate passes that exception on after closing its other units.
                    If (Not SetBaudRate(FT_BAUD_115200)) Then
                        Close()
                        Throw New Exception("Error while setting the baud rate for the serial connection to Quad GaAsP Controller S/N " & m_SerialNumber)
                    End If
                    If (Not SetDataCharacteristics(FT_DATA_BITS_8, FT_STOP_BITS_1, FT_PARITY_NONE)) Then
                        Close()
                        Throw New Exception("Error while setting the data characteristics for the serial connection to Quad GaAsP Controller S/N " & m_SerialNumber)
                    End If
                    ' Everything is OK.  Establish communication with the board
                    isConnected = (FirmwareVersion() <> NoFirmwareVersion)
                    ' FirmwareVersion caches its answer on this unit object, so after one success
                    ' a later Connect passes this check without needing a reply from the box.
                    If (isConnected) Then
                        AddListBoxText(MainForm.lstStatus, Date.Now.ToLongTimeString & " Successfully connected to Quad GaAsP Controller")
                    Else
                        AddListBoxText(MainForm.lstStatus, Date.Now.ToLongTimeString & " Connecting to Quad GaAsP Controller (Serial number " & m_SerialNumber & ") failed!")
                    End If
                End If
            Else
                ' No handle was opened on this path, so nothing needs closing before the throw.
                If (m_SerialNumber <> "") Then
                    AddListBoxText(MainForm.lstStatus, Date.Now.ToLongTimeString & " Connecting to Quad GaAsP Controller failed!  Unit with serial number " & m_SerialNumber & " is not available")
                    Throw New Exception("Error connecting to Quad GaAsP Controller: No unit matching serial number " & m_SerialNumber & " is available!")
                Else
                    AddListBoxText(MainForm.lstStatus, Date.Now.ToLongTimeString & " Connecting to Quad GaAsP Controller failed!")
                    Throw New Exception("Error connecting to Quad GaAsP Controller: No units available (no serial number specified)")
                End If
            End If

            ' Closes the handle when open, reset or purge failed, or when the firmware query gave
            ' no version.
            If (Not isConnected) Then Close()
            Return isConnected
        End Function

        ''' <summary>
        ''' Only closes the handle. The stored serial number and the cached firmware version remain
        ''' for the next Connect.
        ''' </summary>
        Public Sub Disconnect()
            Close()
        End Sub
#End Region 'Setup

#Region "Communication"
        ''' <summary>
        ''' Default property, so m_ControllerUnits(i)(pmt) in the outer class lands here. A reply
        ''' that is not a whole number becomes a bad-response exception, and this includes the empty
        ''' text left when SendCommand swallowed an error. The setter passes Nothing, so a send
        ''' error is thrown straight to it.
        ''' </summary>
        Default Public Property Gain(ByVal pmt As Integer) As Integer
            Get
                Dim response As String = ""
                SendCommand(Cmd.Gain & " " & pmt, response)
                Dim retVal As Integer = 0
                If Not Integer.TryParse(response, retVal) Then
                    Throw New Exception("Quad GaAsP Control unit S/N " & SerialNumber & " returned a bad response when attempting to query the gain for PMT #" & pmt & ". Value: " & response)
                End If
                Return retVal
            End Get
            Set(ByVal val As Integer)
                SendCommand(Cmd.Gain & " " & pmt & " " & val, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Queries "Fan &lt;pmt&gt;". The reply must be a SwitchState member name in exact case for
        ''' Enum.Parse, and the Object result is converted to SwitchState on return. Writing sends
        ''' the member name, for example "Fan 2 On".
        ''' </summary>
        Public Property Fan(ByVal pmt As Integer) As SwitchState
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Fan & " " & pmt, retVal)
                Try
                    Return System.Enum.Parse(GetType(SwitchState), retVal)
                Catch ex As Exception
                    Throw New Exception("Quad GaAsP Control unit S/N " & SerialNumber & " returned a bad response when attempting to query the fan state for PMT #" & pmt & ". Value: " & retVal)
                End Try
            End Get
            Set(ByVal val As SwitchState)
                SendCommand(Cmd.Fan & " " & pmt & " " & [Enum].GetName(GetType(SwitchState), val), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Same exchange as Fan, using the Peltier command word.
        ''' </summary>
        Public Property Peltier(ByVal pmt As Integer) As SwitchState
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Peltier & " " & pmt, retVal)
                Try
                    Return System.Enum.Parse(GetType(SwitchState), retVal)
                Catch ex As Exception
                    Throw New Exception("Quad GaAsP Control unit S/N " & SerialNumber & " returned a bad response when attempting to query the peltier state for PMT #" & pmt & ". Value: " & retVal)
                End Try
            End Get
            Set(ByVal val As SwitchState)
                SendCommand(Cmd.Peltier & " " & pmt & " " & [Enum].GetName(GetType(SwitchState), val), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Same exchange as Fan, using the Power command word.
        ''' </summary>
        Public Property Power(ByVal pmt As Integer) As SwitchState
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Power & " " & pmt, retVal)
                Try
                    Return System.Enum.Parse(GetType(SwitchState), retVal)
                Catch ex As Exception
                    Throw New Exception("Quad GaAsP Control unit S/N " & SerialNumber & " returned a bad response when attempting to query the power state for PMT #" & pmt & ". Value: " & retVal)
                End Try
            End Get
            Set(ByVal val As SwitchState)
                SendCommand(Cmd.Power & " " & pmt & " " & [Enum].GetName(GetType(SwitchState), val), Nothing)
            End Set
        End Property


        ''' <summary>
        ''' Unlike the Fan family, which drops the parse error, the wrapped exception keeps it as
        ''' the inner exception.
        ''' </summary>
        Public Property ConfigGain(ByVal pmt As Integer) As ConfigInputMethod
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Gain, retVal)
                Try
                    Return System.Enum.Parse(GetType(ConfigInputMethod), retVal)
                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying gain input configuration for PMT " & pmt & "!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As ConfigInputMethod)
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Gain & " " & System.Enum.GetName(GetType(ConfigInputMethod), value), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Same exchange as ConfigGain, with Fan as the feature word after the PMT number.
        ''' </summary>
        Public Property ConfigFan(ByVal pmt As Integer) As ConfigInputMethod
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Fan, retVal)
                Try
                    Return System.Enum.Parse(GetType(ConfigInputMethod), retVal)
                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying fan input configuration for PMT " & pmt & "!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As ConfigInputMethod)
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Fan & " " & System.Enum.GetName(GetType(ConfigInputMethod), value), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Same exchange as ConfigGain, with Peltier as the feature word.
        ''' </summary>
        Public Property ConfigPeltier(ByVal pmt As Integer) As ConfigInputMethod
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Peltier, retVal)
                Try
                    Return System.Enum.Parse(GetType(ConfigInputMethod), retVal)
                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying Peltier input configuration for PMT " & pmt & "!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As ConfigInputMethod)
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Peltier & " " & System.Enum.GetName(GetType(ConfigInputMethod), value), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Same exchange as ConfigGain, with Power as the feature word.
        ''' </summary>
        Public Property ConfigPower(ByVal pmt As Integer) As ConfigInputMethod
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Power, retVal)
                Try
                    Return System.Enum.Parse(GetType(ConfigInputMethod), retVal)
                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying power input configuration for PMT " & pmt & "!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As ConfigInputMethod)
                SendCommand(Cmd.Config & " " & pmt & " " & Cmd.Power & " " & System.Enum.GetName(GetType(ConfigInputMethod), value), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' The query sends "Rb" with no channel and receives the delays in seconds, one per line,
        ''' and the pmt-th line is parsed. For example, the reply "0.500\n1.250\n2.000\n0.000" with
        ''' pmt 2 gives 1.250 s, returned as 1250 ms. A pmt beyond the lines present raises an index
        ''' error, which is rewrapped as a bad response.
        ''' </summary>
        Public Property AutoResetDelay(ByVal pmt As Integer) As Integer
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.AutoResetDelay, retVal)
                Try
                    Dim timeInSeconds As Double = 0

                    'Response will be of format:
                    ' x.xxx\n
                    ' y.yyy\n
                    ' z.zzz\n
                    ' a.aaa\r
                    ' corresponding to four channels.  We want y.yyy, when pmt = 2
                    ' Split the response into an array of responses using the newline
                    ' character as a delimiter

                    Dim responses() As String = retVal.Split(Char.Parse(vbLf))

                    Dim PMTDelay As String = responses(pmt - 1) 'Zero based indexing of array

                    ' Trim out the carriage return character ("\r" <-> vbCr)
                    timeInSeconds = Double.Parse(PMTDelay.Trim(Char.Parse(vbCr)))

                    'Convert to Milliseconds and return
                    Return (CInt(Math.Round(timeInSeconds * 1000, MidpointRounding.AwayFromZero)))

                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying the auto reset delay for PMT " & pmt & "!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As Integer)
                ' VB's / always yields a Double, so 750 becomes 0.75 and is sent as "Rb 2 0.750"
                ' for pmt 2. Three decimals keep whole milliseconds.
                Dim secondsDelay As Double = value / 1000
                SendCommand(Cmd.AutoResetDelay & " " & pmt & " " & secondsDelay.ToString("0.000"), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Channel-less form used by the outer AutoResetDelay. It reads only the first line of the
        ''' "Rb" reply and writes the delay with no channel number.
        ''' </summary>
        Public Property AutoResetDelay As Integer
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.AutoResetDelay, retVal)
                Try
                    Dim timeInSeconds As Double = 0

                    'Response will be of format:
                    ' x.xxx\n
                    ' y.yyy\n
                    ' z.zzz\n
                    ' a.aaa\r
                    ' corresponding to four channels.  We want x.xxx
                    ' Split the response into an array of responses using the newline
                    ' character as a delimiter
                    Dim responses() As String = retVal.Split(Char.Parse(vbLf))
                    Dim channel1Delay As String = responses(0) 'Note zero based indexing of array
                    ' Trim out the carriage return character ("\r" <-> vbCr)
                    timeInSeconds = Double.Parse(channel1Delay.Trim(Char.Parse(vbCr)))
                    ' Seconds are multiplied by 1000 and rounded with midpoints going away from
                    ' zero before CInt, so 1.250 gives 1250 ms.
                    Return (CInt(Math.Round(timeInSeconds * 1000, MidpointRounding.AwayFromZero)))
                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying the auto reset delay!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Dim secondsDelay As Double = value / 1000
                SendCommand(Cmd.AutoResetDelay & " " & secondsDelay.ToString("0.000"), Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Boolean.Parse accepts only True or False text, ignoring case and surrounding spaces, and
        ''' any other reply becomes the bad-response exception. Writing sends 1 or 0 instead.
        ''' </summary>
        Public Property MuteAlarm As Boolean
            Get
                Dim retVal As String = ""
                SendCommand(Cmd.MuteAlarm, retVal)
                Try
                    Dim muted As Boolean = Boolean.Parse(retVal)
                    Return muted
                Catch e As Exception
                    Throw New Exception(("Bad response received from Quad GaAsP Controller while querying the mute alarm state!" & vbCrLf & "Response: " & retVal & vbCrLf), e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                If (value) Then
                    SendCommand(Cmd.MuteAlarm & " 1", Nothing)
                Else
                    SendCommand(Cmd.MuteAlarm & " 0", Nothing)
                End If
            End Set
        End Property

#Region "Device Interface"
        ''' <summary>
        ''' Eight characters, or empty until Connect finds a box when none was configured.
        ''' </summary>
        ReadOnly Property SerialNumber() As String
            Get
                Return m_SerialNumber
            End Get
        End Property

        ''' <summary>
        ''' All device traffic goes through here under lockObj, so a query and its reply cannot
        ''' interleave with another thread's command. A reply is copied out only when Response is
        ''' not Nothing on entry; getters pass "" to receive it, and setters pass Nothing, which
        ''' still waits for the terminator but discards the text. Exceptions are logged. For a
        ''' getter they are then swallowed, so Response keeps the value the caller passed in and
        ''' the getter sees "" and raises its own bad-response error. A setter has no reply to
        ''' check, so the exception is thrown on to it.
        ''' </summary>
        Private Function SendCommand(ByVal Command As String, Optional ByRef Response As String = Nothing) As Integer
            SyncLock (lockObj)
                Try
                    Dim nBytesRead As Integer
                    Dim nBytes As Integer
                    Dim BytesTransfered As Integer
                    ' Form a proper command string - note that '\0' (vbNullChar)delimits the start and end
                    ' of a full command
                    Command = Command & vbNullChar

                    'Set the Receive timeout value for the device  
                    'Purge only if data in buffer   
                    'Clear the read buffer

                    Array.Clear(FT_In_Buffer, 0, FT_In_Buffer.Length)
                    ' Bytes already queued before the write belong to an earlier exchange. They
                    ' are only reported here and then purged below, so they cannot be read as this
                    ' reply.
                    nBytes = Get_USB_Device_Queue_Status()
                    If (nBytes > 0) Then
                        Debug.WriteLine(nBytes & " bytes in RX queue prior to write")
                    End If

                    ' After the first purge, the queue is rechecked every 20 ms and purged again
                    ' until it stays empty, so late bytes from a previous reply are gone before
                    ' the write. The loop also ends once FT_Status is no longer OK.
                    If (Not Purge()) Then
                        Throw New Exception("Error purging the transmit and receive buffers!")
                    Else
                        While (FT_Status = FT_OK AndAlso nBytes > 0)
                            System.Threading.Thread.Sleep(20)
                            nBytes = Get_USB_Device_Queue_Status()
                            If (nBytes > 0) Then
                                If (Not Purge()) Then
                                    Throw New Exception("Error purging the transmit and receive buffers!")
                                End If
                            End If
                        End While

                    End If
                    ' WriteString sends the whole command including its null terminator; the error
                    ' message leaves the terminator off.
                    If (Not WriteString(Command)) Then
                        Throw New Exception("Error writing command to Quad GaAsP Controller - command: " & Command.Substring(0, Command.Length - 1))
                    End If

                    ' The timeout clock starts after the write, so it bounds only the wait for the
                    ' reply.
                    Dim ReadStart As Double = modCompatibility.PVStopWatch.Now

                    nBytesRead = 0

                    'Get all the bytes 
                    Using handle = New PinPtr(Of Byte())(FT_In_Buffer)

                        ' Each pass reads whatever is queued, up to the room left in FT_In_Buffer,
                        ' at offset nBytesRead. The pinned array's address is used, so the
                        ' unmanaged read fills the array in place. A pass with nothing queued
                        ' reads nothing and only checks the clock.
                        Do

                            nBytes = Get_USB_Device_Queue_Status()
                            'Expect data, but consider timeouts
                            BytesTransfered = Math.Min(nBytes, FT_In_Buffer.Length - nBytesRead)
                            Dim ptr As IntPtr
                            Dim bytesRead As Integer = 0
                            If (BytesTransfered > 0) Then
                                ptr = New IntPtr(handle.Ptr.ToInt64 + nBytesRead)
                                FT_Status = FT_Read_Bytes(FT_Handle, ptr, BytesTransfered, bytesRead)
                                If (FT_Status <> FT_OK) Then
                                    Throw New Exception("Error reading response from Quad GaAsP Controller - FT_Read returned " & FT_Status)
                                End If
                                nBytesRead += bytesRead
                            ElseIf (nBytes > 0 AndAlso nBytesRead >= FT_In_Buffer.Length) Then
                                ' Reached when more bytes are waiting but the buffer is already
                                ' full, so the reply cannot end inside it.
                                Throw New Exception("Error reading response from Quad GaAsP Controller - response exceeds read buffer size!")
                            End If

                            ' The reply counts as complete only when the last byte read so far is
                            ' the null terminator. The text before it is decoded as ASCII and
                            ' trimmed, which also removes a trailing carriage return.
                            If (bytesRead > 0 AndAlso FT_In_Buffer(nBytesRead - 1) = 0) Then
                                ' Transfer is finished, the last character is a null
                                If (Response IsNot Nothing) Then
                                    ' If a new buffer was passed in with ByRef return the contents of the buffer.
                                    Response = System.Text.Encoding.ASCII.GetString(FT_In_Buffer, 0, nBytesRead - 1).Trim()
                                End If
                                Exit Do
                            End If

                            ' Checked on every pass, including after a partial read, so a reply
                            ' that never ends in a null fails once the elapsed time exceeds
                            ' m_ReadTimeout.
                            If (modCompatibility.PVStopWatch.Now - ReadStart > m_ReadTimeout) Then
                                ' FT_Status is set so that FirmwareVersion, which tests FT_Status
                                ' after a getter call whose exception is swallowed, sees the
                                ' timeout as a failure.
                                FT_Status = FT_IO_ERROR
                                Throw New Exception("Error reading response from Quad GaAsP Controller - the read operation timed out!")
                            End If
                        Loop
                    End Using
                Catch ex As Exception
                    ' Best effort to log something went wrong
                    PVFiles.LogExceptionError(ex, System.Environment.StackTrace)
                    If (Response Is Nothing) Then Throw
                End Try
            End SyncLock
            ' No caller in this class uses the returned value; FirmwareVersion reads the FT_Status
            ' field instead.
            Return FT_Status
        End Function

#End Region 'Device Interface

#Region "Parameters"
        ''' <summary>
        ''' Marker meaning no version is known yet. Connect compares against it to decide whether a
        ''' unit counts as connected.
        ''' </summary>
        Private Const NoFirmwareVersion As String = "N/A"
        Private m_sFirmwareVersion As String = NoFirmwareVersion
        ''' <summary>
        ''' Queries the box only while the cache still holds the marker. The version is cached only
        ''' when FT_Status is OK and the reply is not empty; otherwise the marker is returned and
        ''' the next call asks again. This SyncLock is on the unit object, separate from lockObj,
        ''' which SendCommand takes itself.
        ''' </summary>
        Public Function FirmwareVersion() As String
            ' If we already know the firmware version, return it
            If (Not m_sFirmwareVersion.Equals(NoFirmwareVersion)) Then
                Return m_sFirmwareVersion
            Else
                Dim version As String
                SyncLock (Me)
                    version = ""
                    ' version starts as "" rather than Nothing so that SendCommand copies the
                    ' reply into it.
                    SendCommand(Cmd.FirmwareVersion, version)
                    If (FT_Status = FT_OK) Then
                        If (Not version Is Nothing AndAlso version.Length > 0) Then
                            'parse the firmware version and set the value to get the version string
                            m_sFirmwareVersion = ParsePrairieFirmwareVersion(version)
                        End If
                    End If
                End SyncLock
            End If

            Return m_sFirmwareVersion

        End Function
#End Region 'Parameters

#End Region 'Communication

    End Class
#End Region 'clsQuadGaAsPControllerUnit Class

End Class
