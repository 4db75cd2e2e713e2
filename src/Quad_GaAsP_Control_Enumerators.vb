''' <summary>
''' Enumerations used across the program, several of them carrying Description attributes that give
''' display text for their members. PVActivityTypeEnum is the type that PVController.Activity
''' returns. Its Default member is the base-class value, and FormActivated returns early when it
''' sees it.
''' </summary>
Public Enum CommandTerminatorEnum
    ''' <summary>
    ''' CrLf is the first member, so it has value 0 and is what a terminator field holds if it was
    ''' never set.
    ''' </summary>
    <ComponentModel.Description("Carriage Return Line Feed")> CrLf
    <ComponentModel.Description("Carriage Return")> Cr
    <ComponentModel.Description("Line Feed")> Lf
End Enum

Public Enum CommunicationMethodEnum
    Serial
    USB
End Enum

Public Enum ImageSplittingOpticsType
    None
    Quad
    DualLeftRight
    DualTopBottom
    DualCamera
End Enum

Public Enum PVActivityTypeEnum
    ''' <summary>
    ''' Default has value 0, so an unassigned activity field reads as Default. Members without a
    ''' Description attribute, such as Photoactivation and Maintenance, have no display text.
    ''' </summary>
    [Default]

    <ComponentModel.Description("Point Scan")> PointScan
    <ComponentModel.Description("Point Scan")> FLIMPointScan

    <ComponentModel.Description("Mark Points")> MarkPoints
    <ComponentModel.Description("Mark Stage")> MarkStage

    <ComponentModel.Description("Uncaging Calibration")> UncagingGalvoCalibration
    <ComponentModel.Description("SLM Calibration")> SLMCalibration

    <ComponentModel.Description("Line Profile")> LineProfileTool
    <ComponentModel.Description("Line Scan")> LineScan

    <ComponentModel.Description("MIP")> MaximumIntensityProjection
    Photoactivation
    <ComponentModel.Description("Objective Calibration")> ObjectiveLensCalibration
    <ComponentModel.Description("Spiral Activation")> SpiralActivation
    <ComponentModel.Description("Rectangle Activation")> RectangleActivation

    <ComponentModel.Description("BOT")> BrightnessOverTime
    <ComponentModel.Description("ROI")> RegionOfInterest
    <ComponentModel.Description("Plane Scanning")> PlaneScanning
    Maintenance

    <ComponentModel.Description("XZ/YZ")> XZYZScanning
    <ComponentModel.Description("Atlas")> AtlasImaging

    <ComponentModel.Description("Spectral Unmixing")> SpectralUnmixing

    <ComponentModel.Description("Voltage Output")> VoltageOutput
    <ComponentModel.Description("Voltage Recording")> VoltageRecording

    <ComponentModel.Description("Seal Test")> SealTest

End Enum

Public Enum PVListItemActionEnum
    Added
    Removed
    Renamed
    Replaced
End Enum

Public Enum PVServoControllerType
    TripleServo
    QuadServo
    ActiveX
End Enum

Public Enum PVSynchronizedTriggerMode
    ''' <summary>
    ''' The values are explicit and not contiguous, so stored or cast settings map to these numbers
    ''' rather than to member positions. None is 0.
    ''' </summary>
    None = 0
    <ComponentModel.Description("Start with next scan (PFI0)")> PFI0 = 10
    <ComponentModel.Description("Start with external trigger (PFI1)")> PFI1 = 11
    <ComponentModel.Description("Start after N frame triggers (PFI8)")> TTLCount = 28
    <ComponentModel.Description("Start with external trigger (Trig In)")> TrigIn = 30
End Enum

Public Enum StepSizeEnum
    Fine
    Medium
    Coarse
End Enum

Public Enum SwitchState
    ''' <summary>
    ''' Off is 0, so a default-initialized switch is Off. On is bracketed because it is a Visual
    ''' Basic keyword.
    ''' </summary>
    Off
    [On]
End Enum
