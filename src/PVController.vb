Imports System.Xml

''' <summary>
''' Structure for use in startups involving classes inheriting from PVController.
''' </summary>
Public Structure PVControllerStartupInfoStruct

    ''' <summary>
    ''' Any of the three nodes may be Nothing; Startup only requires ConfigurationNode when the
    ''' controller names a configuration node.
    ''' </summary>
    Private m_oConfigurationNode As XmlNode
    Private m_oMasterEnvironmentNode As XmlNode
    Private m_oUserEnvironmentNode As XmlNode

    ''' <summary>
    ''' Packages and returns initial values for a PVControllerStartupInfoStruct structure.
    ''' </summary>
    ''' <param name="configurationNode">An XmlNode containing configuration settings (overlapping data directories set at compile-time)</param>
    ''' <param name="masterEnvironmentNode">An XmlNode containing master (template) environment state for the program.</param>
    ''' <param name="userEnvironmentNode">An XmlNode containing the environment state of the exited program constucted specifically for the current user.</param>
    Public Sub New(ByVal configurationNode As XmlNode, ByVal masterEnvironmentNode As XmlNode, ByVal userEnvironmentNode As XmlNode)
        m_oConfigurationNode = configurationNode
        m_oMasterEnvironmentNode = masterEnvironmentNode
        m_oUserEnvironmentNode = userEnvironmentNode
    End Sub

    ''' <summary>
    ''' An XmlNode containing configuration settings (overlapping data directories set at compile-time)
    ''' </summary>
    Public ReadOnly Property ConfigurationNode() As XmlNode
        Get
            Return m_oConfigurationNode
        End Get
    End Property

    ''' <summary>
    ''' An XmlNode containing master (template) environment state for the program.
    ''' </summary>
    Public ReadOnly Property MasterEnvironmentNode() As XmlNode
        Get
            Return m_oMasterEnvironmentNode
        End Get
    End Property

    ''' <summary>
    ''' An XmlNode containing the environment state of the exited program constucted specifically for the current user.
    ''' </summary>
    Public ReadOnly Property UserEnvironmentNode() As XmlNode
        Get
            Return m_oUserEnvironmentNode
        End Get
    End Property

End Structure

''' <summary>
''' Abstract class for controllers that want to be accessible from within the application.  Inheriting classes
''' gain the ability to start, stop, save/retrieve data for and report information to the user.
''' </summary>
Public MustInherit Class PVController

#Region " Declarations "

    ''' <summary>
    ''' Stays Nothing until the first AddWarning call creates the list.
    ''' </summary>
    Private m_sWarnings As List(Of String)

    ''' <summary>
    ''' Set only by the base ShutdownBeforeDeactivateAndSave_PVStateEnabled, and never cleared
    ''' here.
    ''' </summary>
    Private m_isShuttingDown As Boolean

#End Region

#Region " Properties "

#Region " General Flags and Properites "

    ''' <summary>
    ''' Returns the active state.
    ''' </summary>
    Public MustOverride ReadOnly Property IsActive() As Boolean

    ''' <summary>
    ''' Shutdown calls this before Deactivate, so the recorded value reflects the state the
    ''' controller had when shutdown began.
    ''' </summary>
    Protected MustOverride Sub SetWasActive(ByVal value As Boolean)

    ''' <summary>
    ''' Returns the fail state.
    ''' </summary>
    Public MustOverride ReadOnly Property HasFailed() As Boolean

    ''' <summary>
    ''' Activates the conroller
    ''' </summary>
    Public MustOverride Sub Activate(Optional ByVal showWindow As Boolean = True)

    ''' <summary>
    ''' Deactivates the conroller
    ''' </summary>
    Public MustOverride Sub Deactivate()

    ''' <summary>
    ''' Gets the activity type of PVController
    ''' </summary>
    Public Overridable ReadOnly Property Activity() As PVActivityTypeEnum
        Get
            ' Default is the value that makes FormActivated return without doing anything.
            Return PVActivityTypeEnum.Default
        End Get
    End Property

    ''' <summary>
    ''' Gets whether the controller is required to configure properly before PV is allowed to continue loading.
    ''' </summary>
    Public Overridable ReadOnly Property IsCritical() As Boolean
        Get
            ' When False, an environment node missing from both user and master state does not
            ' stop startup.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Activates or deactivates the controller depending on the current "active" state.
    ''' </summary>
    Public Sub ToggleActive(Optional ByVal showWindow As Boolean = True)
        ' For PVController(Of T), IsActive reads the shared Active flag, which is False until
        ' Current has been read.
        If IsActive Then
            Deactivate()
        Else
            Activate(showWindow)
        End If
    End Sub

#End Region

#Region " Parameters "

    ' ***************************************************************************************
    ' *** Common Parameters                                                               ***
    ' ***************************************************************************************
    Protected Structure CommonParametersStruct
        Public EnvironmentNodeName As String
        Public LoadFromMasterEnvironment As Boolean
        ''' <summary>
        ''' Assigning to [Default] inside the getter sets the returned copy. A Nothing
        ''' EnvironmentNodeName means no environment section is looked up.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As CommonParametersStruct
            Get
                [Default].EnvironmentNodeName = Nothing
                [Default].LoadFromMasterEnvironment = False
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Returns the common parameters of the controller.
    ''' </summary>
    Protected ReadOnly Property CommonParameters() As CommonParametersStruct
        Get
            ' Rebuilt on every read, so the override always starts from fresh defaults.
            ' Changes to a returned copy are not kept, because this is a structure.
            CommonParameters = CommonParametersStruct.Default
            OverrideDefaultCommonParameters(CommonParameters)
        End Get
    End Property

    ''' <summary>
    ''' Overrides default common parameters in a class.
    ''' </summary>
    Protected Overridable Sub OverrideDefaultCommonParameters(ByRef commonParameters As CommonParametersStruct)
        ' This member can be overridden to augment the common parameters structure.
    End Sub

    ''' <summary>
    ''' Returns the value of the EnvironmentNodeName common parameter.
    ''' </summary>
    Protected ReadOnly Property EnvironmentNodeName() As String
        Get
            ' Runs OverrideDefaultCommonParameters on each read.
            Return CommonParameters.EnvironmentNodeName
        End Get
    End Property

    ' ***************************************************************************************
    ' *** Startup Parameters                                                              ***
    ' ***************************************************************************************
    ''' <summary>
    ''' Stores startup parameters.
    ''' </summary>
    Protected Structure StartupParametersStruct
        Public CommonParameters As CommonParametersStruct
        Public SplashScreenText As String
        Public ConfigurationNodeName As String
        Public LegacyEnvironmentFile As String
        Public AbortWhenDisabled As Boolean
        Public SkipActivation As Boolean
        Public ShowWindowDuringActivation As Boolean
        ''' <summary>
        ''' Each field is set explicitly. A Nothing ConfigurationNodeName skips the whole
        ''' configuration step in Startup.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As StartupParametersStruct
            Get
                [Default].CommonParameters = CommonParametersStruct.Default
                [Default].SplashScreenText = Nothing
                [Default].ConfigurationNodeName = Nothing
                [Default].LegacyEnvironmentFile = Nothing
                ' With True, a disabled controller ends Startup with success before any
                ' configuration or environment is read.
                [Default].AbortWhenDisabled = True
                [Default].SkipActivation = False
                [Default].ShowWindowDuringActivation = True
            End Get
        End Property
        Public ReadOnly Property EnvironmentNodeName() As String
            Get
                Return CommonParameters.EnvironmentNodeName
            End Get
        End Property
        Public ReadOnly Property LoadFromMasterEnvironment() As Boolean
            Get
                Return CommonParameters.LoadFromMasterEnvironment
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Returns the startup parameters.
    ''' </summary>
    Protected ReadOnly Property StartupParameters() As StartupParametersStruct
        Get
            ' Order matters: defaults first, then common parameters, then the override.
            ' Because the override runs last, it can replace CommonParameters too.
            StartupParameters = StartupParametersStruct.Default
            StartupParameters.CommonParameters = CommonParameters
            OverrideDefaultStartupParameters(StartupParameters)
        End Get
    End Property

    ''' <summary>
    ''' Conserves default parameters in a class.
    ''' </summary>
    Protected Overridable Sub OverrideDefaultStartupParameters(ByRef startupParameters As StartupParametersStruct)
    End Sub

#End Region

#End Region

#Region " Methods "

#Region " Startup "

    ''' <summary>
    ''' Returns success or failure based on whether it is enabled or disabled.
    ''' </summary>
    Protected Overridable Function IsEnabled(ByVal configurationNode As XmlNode) As Boolean
        ' Only consulted when the "enabled" attribute is absent or true. AndAlso skips it when
        ' the attribute is false.
        Return True
    End Function

    ''' <summary>
    ''' Checks if the startup node can be read.
    ''' </summary>
    Protected Overridable Function ReadConfiguration(ByVal configurationNode As XmlNode, ByVal enabled As Boolean) As Boolean
        Return True 'This member can be overridden to read configuration data.
    End Function

    ''' <summary>
    ''' Checks if the master environment node can be read.
    ''' </summary>
    Protected Overridable Function ReadEnvironment(ByVal environmentNode As XmlNode, ByVal masterEnvironmentNode As XmlNode, ByVal enabled As Boolean) As Boolean
        Return True 'This member can be overridden to read environment state.
    End Function

    ''' <summary>
    ''' Returns success or failure to check if the environment node can be read.
    ''' </summary>
    Protected Overridable Function ReadTemplate(ByVal environmentNode As XmlNode) As Boolean
        Return True 'This member can be overridden to read template state.
    End Function

    ''' <summary>
    ''' Returns success or failure before committing values.
    ''' </summary>
    Public Overridable Sub StartupBeforeCommitValues()
        'This member can be overridden to modify the class state prior to committing PVController values.
    End Sub

    ''' <summary>
    ''' Returns success or failure after committing values.
    ''' </summary>
    Public Overridable Sub StartupAfterCommitValues()
        'This member can be overridden to modify the class state prior to committing PVController values.
    End Sub

    ''' <summary>
    ''' Returns success or failure when PV is loading of the controlling inheriting class.
    ''' </summary>
    Public Function Startup(ByVal startupInfo As PVControllerStartupInfoStruct) As Boolean

        Dim startupParameters As PVController.StartupParametersStruct = Nothing
        Dim enabled As Boolean
        Dim environmentLoaded As Boolean
        Dim updatedSplashScreen As Boolean = False

        ' *****************************************************************************************************
        ' *** Load Parameters and Check if Object is Enabled                                                ***
        ' *****************************************************************************************************

        ' Load startup parameters

        startupParameters = Me.StartupParameters

        ' Check if object is enabled

        enabled = True

        ' Without a configuration node name, enabled stays True and configuration is not read.
        If startupParameters.ConfigurationNodeName IsNot Nothing Then

            ' A controller that names a configuration node cannot start without a
            ' configuration root.
            If startupInfo.ConfigurationNode Is Nothing Then
                Return False
            End If

            ' The name is used as one XPath child step, so it must be a valid element name.
            ' For example, "Shutter" selects the child element Shutter.
            Dim configurationNode As XmlNode = startupInfo.ConfigurationNode.SelectSingleNode("./" & startupParameters.ConfigurationNodeName)

            If configurationNode Is Nothing Then
                Return False
            End If

            ' CBool accepts "True"/"False" in any case, or numeric text (0 is False). Any
            ' other value throws, and that exception is not caught here.
            Dim enabledAttribute As XmlAttribute = configurationNode.Attributes("enabled")

            If enabledAttribute IsNot Nothing Then
                enabled = CBool(enabledAttribute.Value)
            End If

            If enabled AndAlso Me.IsEnabled(configurationNode) Then
                enabled = True
            Else
                enabled = False
            End If

            If Not enabled Then
                If startupParameters.AbortWhenDisabled Then
                    Return True
                Else
                    startupParameters.SplashScreenText = Nothing
                End If
            End If

            ' A False return or an exception thrown by the override aborts startup.
            Try
                If Not Me.ReadConfiguration(configurationNode, enabled) Then Return False
            Catch ex As Exception
                Return False
            End Try

        End If

        ' *****************************************************************************************************
        ' *** Load Environment                                                                              ***
        ' *****************************************************************************************************
        environmentLoaded = True

        ' With LoadFromMasterEnvironment, the master node serves as both sources. Otherwise
        ' user state is read, and the master is the per-node fallback.
        If startupParameters.LoadFromMasterEnvironment Then
            environmentLoaded = LoadEnvironment(startupInfo.MasterEnvironmentNode, startupInfo.MasterEnvironmentNode, startupParameters, updatedSplashScreen, enabled)
        Else
            environmentLoaded = LoadEnvironment(startupInfo.UserEnvironmentNode, startupInfo.MasterEnvironmentNode, startupParameters, updatedSplashScreen, enabled)
        End If

        If Not environmentLoaded Then
            Return False
        End If

        ' *****************************************************************************************************
        ' *** Activate Object if Enabled                                                                    ***
        ' *****************************************************************************************************
        If environmentLoaded Then
            ' SkipActivation leaves an enabled controller loaded but inactive.
            If enabled AndAlso Not startupParameters.SkipActivation Then

                Try

                    Activate(startupParameters.ShowWindowDuringActivation)
                    environmentLoaded = (IsActive AndAlso HasFailed = False)

                Catch ex As Exception
                    environmentLoaded = False
                End Try

            End If
        End If

        Return environmentLoaded

    End Function

    ''' <summary>
    ''' Adds warnings to a list of warnings.
    ''' </summary>
    Protected Sub AddWarning(ByVal warning As String)
        If m_sWarnings Is Nothing Then
            m_sWarnings = New List(Of String)
        End If
        m_sWarnings.Add(warning)
    End Sub


    ''' <summary>
    ''' (!) List the assumptions that the preceding code is making about the state of the environment (appropriate for template environments).
    ''' </summary>
    Public Function LoadEnvironment(ByVal environmentNode As XmlNode) As Boolean

        ' Public reload of saved state. A controller that loads from the master environment
        ' treats it as already satisfied.
        Dim startupParameters As PVController.StartupParametersStruct

        startupParameters = Me.StartupParameters

        If startupParameters.LoadFromMasterEnvironment Then
            Return True
        Else
            startupParameters.SplashScreenText = Nothing
            ' No master fallback is passed here, and enabled is forced to True.
            Return LoadEnvironment(environmentNode, Nothing, startupParameters, False, True)
        End If

    End Function

    ''' <summary>
    ''' Returns success or failure if the environment can be loaded.
    ''' </summary>
    Private Function LoadEnvironment(ByVal environmentNode As XmlNode, ByVal masterEnvironmentNode As XmlNode, ByVal startupParameters As StartupParametersStruct, ByRef updatedSplashScreen As Boolean, ByVal enabled As Boolean) As Boolean

        ' With no environment node name, there is nothing to load, and the result is success.
        If startupParameters.EnvironmentNodeName IsNot Nothing Then

            ' A missing root fails even for non-critical controllers, unlike a missing child
            ' node below.
            If environmentNode Is Nothing Then
                Return False
            End If

            ' Each side falls back to the other. A section found in either the user or the
            ' master node is used, and the user copy wins when both exist.
            Dim configurationEnvironmentNode As XmlNode = environmentNode.SelectSingleNode("./" & startupParameters.EnvironmentNodeName)
            Dim masterConfigurationEnvironmentNode As XmlNode = Nothing
            If masterEnvironmentNode IsNot Nothing Then
                masterConfigurationEnvironmentNode = masterEnvironmentNode.SelectSingleNode("./" & startupParameters.EnvironmentNodeName)
                If masterConfigurationEnvironmentNode Is Nothing Then
                    masterConfigurationEnvironmentNode = configurationEnvironmentNode
                ElseIf configurationEnvironmentNode Is Nothing Then
                    configurationEnvironmentNode = masterConfigurationEnvironmentNode
                End If
            End If

            ' The section exists in neither node.
            If configurationEnvironmentNode Is Nothing Then

                ' The environment node is not in the original environment node.  The node is not available.
                ' If this configurator is critical, do not startup PV.

                If Me.IsCritical Then
                    Return False
                End If

                Return True

            End If

            Try
                If Not ReadEnvironment(configurationEnvironmentNode, masterConfigurationEnvironmentNode, enabled) Then Return False
            Catch ex As Exception
                Return False
            End Try

        End If

        Return True

    End Function

    ''' <summary>
    ''' Checks that the template is loading correctly.
    ''' </summary>
    Public Function LoadTemplate(ByVal environmentNode As XmlNode) As Boolean

        Dim commonParameters As PVController.CommonParametersStruct

        commonParameters = Me.CommonParameters

        If commonParameters.EnvironmentNodeName IsNot Nothing Then

            ' Both a missing root and a missing section fail. As with ReadConfiguration in
            ' Startup, exceptions from ReadTemplate become False.
            If environmentNode Is Nothing Then Return False
            environmentNode = environmentNode.SelectSingleNode("./" & Me.StartupParameters.EnvironmentNodeName)
            If environmentNode Is Nothing Then Return False

            Try
                If Not ReadTemplate(environmentNode) Then Return False
            Catch ex As Exception
                Return False
            End Try

        End If

        Return True
    End Function

#End Region

#Region " Shutdown "

    ' ***************************************************************************************
    ' *** Shutdown Parameters                                                             ***
    ' ***************************************************************************************
    ''' <summary>
    ''' Stores shutdown parameters.
    ''' </summary>
    Protected Structure ShutdownParametersStruct
        Public CommonParameters As CommonParametersStruct
        Public SplashScreenText As String
        ''' <summary>
        ''' With a Nothing EnvironmentNodeName, the controller has no environment section to
        ''' save.
        ''' </summary>
        Public Shared ReadOnly Property [Default]() As ShutdownParametersStruct
            Get
                [Default].CommonParameters = CommonParametersStruct.Default
                [Default].SplashScreenText = Nothing
            End Get
        End Property
        Public ReadOnly Property EnvironmentNodeName() As String
            Get
                Return CommonParameters.EnvironmentNodeName
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Returns shutdown parameters for the inheriting class.
    ''' </summary>
    Protected ReadOnly Property ShutdownParameters() As ShutdownParametersStruct
        Get
            ' Same order as StartupParameters: defaults, common parameters, then the override,
            ' which may replace both.
            ShutdownParameters = ShutdownParametersStruct.Default
            ShutdownParameters.CommonParameters = CommonParameters
            OverrideDefaultShutdownParameters(ShutdownParameters)
        End Get
    End Property

    ''' <summary>
    ''' Overrides default shutdown parameters for the inheriting class.
    ''' </summary>
    Protected Overridable Sub OverrideDefaultShutdownParameters(ByRef shutdownParameters As ShutdownParametersStruct)
    End Sub

    ''' <summary>
    ''' Returns success or failure when PV is shutting down on the controlling inheriting class.
    ''' </summary>
    Public Function Shutdown(ByVal pWriter As XmlWriter) As Boolean

        Dim shutdownParameters As PVController.ShutdownParametersStruct

        shutdownParameters = Me.ShutdownParameters

        Dim environmentSaved As Boolean = False

        ' The default result is True. An exception from Deactivate or a failed save of the
        ' environment makes it False.
        Shutdown = True

        ' WasActive is only ever set to True here. An inactive controller keeps whatever value
        ' it had before.
        If Me.IsActive Then
            Me.SetWasActive(True)

            Try

                ' An exception here is turned into a False result, and the rest of shutdown
                ' still runs.
                Me.Deactivate()

            Catch ex As Exception
                Shutdown = False
            End Try

        End If

        If shutdownParameters.EnvironmentNodeName IsNot Nothing Then

            environmentSaved = SaveEnvironment(pWriter, shutdownParameters)
            Shutdown = Shutdown AndAlso environmentSaved
        End If

    End Function

    ''' <summary>
    ''' True only after the base ShutdownBeforeDeactivateAndSave_PVStateEnabled has run. An
    ''' override that does not call MyBase leaves this False.
    ''' </summary>
    Public ReadOnly Property IsShuttingDown() As Boolean
        Get
            Return m_isShuttingDown
        End Get
    End Property

    Public Overridable Sub ShutdownBeforeDeactivateAndSave_PVStateEnabled()
        m_isShuttingDown = True
    End Sub
    Public Overridable Sub ShutdownBeforeDeactivateAndSave_PVStateDisabled()

    End Sub

    Public Overridable Sub ShutdownAfterDeactivateAndSave()

    End Sub

    ''' <summary>
    ''' Loads desired environment as a shutdown phase function.
    ''' </summary>
    Public Function SaveEnvironment(ByVal pWriter As XmlWriter) As Boolean

        Dim shutdownParameters As PVController.ShutdownParametersStruct

        shutdownParameters = Me.ShutdownParameters
        ' The splash text is cleared for calls made outside the shutdown sequence, matching
        ' the public LoadEnvironment.
        shutdownParameters.SplashScreenText = Nothing

        Return SaveEnvironment(pWriter, shutdownParameters)

    End Function

    Private Function SaveEnvironment(ByVal pWriter As XmlWriter, ByVal shutdownParameters As PVController.ShutdownParametersStruct) As Boolean

        If shutdownParameters.EnvironmentNodeName IsNot Nothing Then
            Try
                WriteEnvironment(pWriter)
            Catch ex As Exception
                Return False
            End Try
        End If

        Return True

    End Function

    ''' <summary>
    ''' Writes the environment of the controller as an XmlNode.
    ''' </summary>
    Protected Overridable Sub WriteEnvironment(ByVal pWriter As XmlWriter)
        'This member can be overridden to save program state.
    End Sub
#End Region

#End Region

End Class 'PVController

''' <summary>
''' Shared members belong to each constructed type. Each distinct T therefore has its own flags,
''' current instance and lock, separate from every other T.
''' </summary>
Public MustInherit Class PVController(Of T As New) : Inherits PVController

    ''' <summary>
    ''' Every instance for the same T reports the same shared state.
    ''' </summary>
    Public Overrides ReadOnly Property IsActive() As Boolean
        Get
            Return Active
        End Get
    End Property

    ''' <summary>
    ''' Writes the shared flag, so the value is seen by all instances for this T.
    ''' </summary>
    Protected Overrides Sub SetWasActive(ByVal value As Boolean)
        m_WasActive = value
    End Sub

#Region " Shared Declarations "

    Protected Shared m_SyncLockObject As New Object

    ' General controller flags
    Private Shared m_WasActive As Boolean = False
    ''' <summary>
    ''' Set through the Protected Active setter, which raises ActiveStateChanged on every
    ''' assignment, even when the value does not change.
    ''' </summary>
    Private Shared m_Active As Boolean = False
    Private Shared m_Failed As Boolean = False

    ' Current instance
    Private Shared m_oCurrent As T = Nothing

    ' Locking members
    Private Shared m_oMonitorObject As Object = Nothing 'Do ot initialize to avoid specific call to the shared constructor.

#End Region

#Region " Shared Properties "

#Region " Shared General Flags and Properties "

    ''' <summary>
    ''' Gets the value individually indicating whether the controller 
    ''' has been active in the current PV session.
    ''' </summary>
    ''' <value>True if active, False otherwise</value>
    Public Shared ReadOnly Property WasActive() As Boolean
        Get
            Return m_WasActive
        End Get
    End Property

    ''' <summary>
    ''' Notifies clients to when the controller became active or inactive.
    ''' </summary>
    Public Shared Event ActiveStateChanged()

    ''' <summary>
    ''' Returns the value indicating whether the controller is active or not.
    ''' </summary>
    ''' <value>True if active, False otherwise</value>
    Public Shared Property Active() As Boolean
        Get
            ' Reports False while no instance has been created, even if m_Active was set.
            If m_oCurrent Is Nothing Then
                Return False
            Else
                Return m_Active
            End If
        End Get
        Protected Set(ByVal value As Boolean)
            m_Active = value
            RaiseEvent ActiveStateChanged()
        End Set
    End Property

    Public Overrides ReadOnly Property HasFailed() As Boolean
        Get
            Return Failed
        End Get
    End Property

    ''' <summary>
    ''' Returns the value indicating whether the controller is 
    ''' active and has failed or is inactive with a previous failure.
    ''' </summary>
    ''' <value>True if controller-dependent functionality has failed, False otherwise</value>
    Public Shared Property Failed() As Boolean
        Get
            ' Nothing shown here clears this flag. A failure stays reported until a subclass
            ' sets it back.
            Return m_Failed
        End Get
        Protected Set(ByVal value As Boolean)
            m_Failed = value
        End Set
    End Property

#End Region

#Region " Shared Variables "

    ''' <summary>
    ''' Returns the current instance of the controller.
    ''' </summary>
    ''' <value>The current (and only) instance of the current controller</value>
    Public Shared ReadOnly Property Current() As T
        Get
            ' Created on the first read with T's parameterless constructor. Later reads return
            ' that same instance.
            If m_oCurrent Is Nothing Then
                m_oCurrent = New T
            End If

            Return m_oCurrent
        End Get
    End Property

#End Region

#Region " Shared Locking "

    ''' <summary>
    ''' The monitor object is created once, on first use, even when threads race. Monitor.Enter
    ''' is reentrant, so each Lock needs one Unlock on the same thread.
    ''' </summary>
    Public Shared Sub Lock()

        If m_oMonitorObject Is Nothing Then
            System.Threading.Interlocked.CompareExchange(m_oMonitorObject, New Object, Nothing)
        End If

        System.Threading.Monitor.Enter(m_oMonitorObject)
    End Sub

    Public Shared Function TryLock(ByVal millisecondsTimeout As Integer) As Boolean

        ' -1 is Timeout.Infinite and waits through Lock. 0 returns at once. Other negative
        ' values make TryEnter throw ArgumentOutOfRangeException.
        If millisecondsTimeout = -1 Then Lock() : Return True

        If m_oMonitorObject Is Nothing Then
            System.Threading.Interlocked.CompareExchange(m_oMonitorObject, New Object, Nothing)
        End If

        ' Call Unlock only when this returns True.
        Return System.Threading.Monitor.TryEnter(m_oMonitorObject, millisecondsTimeout)
    End Function

    Public Shared Sub Unlock()
        ' Throws if no Lock has created the monitor object yet, or if the calling thread does
        ' not hold the lock.
        System.Threading.Monitor.Exit(m_oMonitorObject)
    End Sub

#End Region

#End Region

End Class 'PVController(Of T)

''' <summary>
''' The New constraint cannot require a Form, so the Form property checks that at run time.
''' </summary>
Public MustInherit Class PVController(Of T As New, frmT As New) : Inherits PVController(Of T)

    ''' <summary>
    ''' One window is kept per T and frmT pair, shared by all instances.
    ''' </summary>
    Private Shared m_frmT As frmT = Nothing

    ''' <summary>
    ''' Every controller with a window must state its activity. The base Default is not
    ''' inherited here.
    ''' </summary>
    Public MustOverride Overrides ReadOnly Property Activity() As PVActivityTypeEnum

    ''' <summary>
    ''' Lets callers test for a window without creating one, because reading Form constructs it.
    ''' </summary>
    Protected Shared ReadOnly Property FormCreated() As Boolean
        Get
            Return Not m_frmT Is Nothing
        End Get
    End Property

    Protected Shared ReadOnly Property Form() As frmT
        Get


            ' The window is constructed before the type check, so a non-Form frmT is still
            ' instantiated once.
            If m_frmT Is Nothing Then
                m_frmT = New frmT
                If TypeOf m_frmT Is System.Windows.Forms.Form Then
                    ' The handler is attached once per window object. A window built after
                    ' CloseForm gets its own handler.
                    AddHandler DirectCast(CObj(m_frmT), System.Windows.Forms.Form).Activated, AddressOf FormActivated

                Else
                    Throw New InvalidCastException("PVController form type must inherit from class form.")
                End If
            End If
            Form = m_frmT
        End Get
    End Property

    Private Shared Sub FormActivated(ByVal sender As Object, ByVal e As EventArgs)

        Dim activity As PVActivityTypeEnum

        ' Reading Current creates the controller instance if none exists yet. T must derive
        ' from PVController or the cast throws.
        activity = DirectCast(CObj(Current), PVController).Activity

        If activity = PVActivityTypeEnum.Default Then Exit Sub
    End Sub

    ''' <summary>
    ''' Disposes of the window.
    ''' </summary>
    Protected Shared Sub CloseForm()
        ' The window must exist, because m_frmT being Nothing fails here. Closing a window
        ' that is shown modeless disposes it, so the reference is dropped and the next Form
        ' read builds a new window.
        DirectCast(CObj(m_frmT), System.Windows.Forms.Form).Close()
        m_frmT = Nothing
    End Sub

End Class 'PVController(Of T, frmT)
