<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.lstStatus = New System.Windows.Forms.ListBox()
        Me.lblGain = New System.Windows.Forms.Label()
        Me.lblPMT1Gain = New System.Windows.Forms.Label()
        Me.lblPMT1 = New System.Windows.Forms.Label()
        Me.lblFWVersion = New System.Windows.Forms.Label()
        Me.lblFWVersionValue = New System.Windows.Forms.Label()
        Me.lblPower = New System.Windows.Forms.Label()
        Me.lblPMT2Gain = New System.Windows.Forms.Label()
        Me.lblPMT2 = New System.Windows.Forms.Label()
        Me.lblPMT3 = New System.Windows.Forms.Label()
        Me.lblPMT3Gain = New System.Windows.Forms.Label()
        Me.lblPMT4 = New System.Windows.Forms.Label()
        Me.lblPMT4Gain = New System.Windows.Forms.Label()
        Me.btnPMT1Power = New System.Windows.Forms.Button()
        Me.ctxInputControl = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SoftwareControlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RearPanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrontPanelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnPMT2Power = New System.Windows.Forms.Button()
        Me.btnPMT3Power = New System.Windows.Forms.Button()
        Me.btnPMT4Power = New System.Windows.Forms.Button()
        Me.trackPMT1Gain = New System.Windows.Forms.TrackBar()
        Me.trackPMT2Gain = New System.Windows.Forms.TrackBar()
        Me.trackPMT3Gain = New System.Windows.Forms.TrackBar()
        Me.trackPMT4Gain = New System.Windows.Forms.TrackBar()
        Me.lblFan = New System.Windows.Forms.Label()
        Me.btnPMT4Fan = New System.Windows.Forms.Button()
        Me.btnPMT3Fan = New System.Windows.Forms.Button()
        Me.btnPMT2Fan = New System.Windows.Forms.Button()
        Me.btnPMT1Fan = New System.Windows.Forms.Button()
        Me.btnPMT4Peltier = New System.Windows.Forms.Button()
        Me.btnPMT3Peltier = New System.Windows.Forms.Button()
        Me.btnPMT2Peltier = New System.Windows.Forms.Button()
        Me.btnPMT1Peltier = New System.Windows.Forms.Button()
        Me.lblPeltier = New System.Windows.Forms.Label()
        Me.lblGlobalInput = New System.Windows.Forms.Label()
        Me.rbInputControlUSB = New System.Windows.Forms.RadioButton()
        Me.rbInputControlRear = New System.Windows.Forms.RadioButton()
        Me.rbInputControlFront = New System.Windows.Forms.RadioButton()
        Me.lblResetAfterAlarm = New System.Windows.Forms.Label()
        Me.numResetAfterAlarm = New System.Windows.Forms.NumericUpDown()
        Me.lblResetTimeUnits = New System.Windows.Forms.Label()
        Me.chkMuteAlarm = New System.Windows.Forms.CheckBox()
        Me.lblAudibleAlarm = New System.Windows.Forms.Label()
        Me.ctxInputControl.SuspendLayout()
        CType(Me.trackPMT1Gain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackPMT2Gain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackPMT3Gain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackPMT4Gain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numResetAfterAlarm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstStatus
        '
        Me.lstStatus.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstStatus.FormattingEnabled = True
        Me.lstStatus.ItemHeight = 15
        Me.lstStatus.Location = New System.Drawing.Point(12, 326)
        Me.lstStatus.Name = "lstStatus"
        Me.lstStatus.Size = New System.Drawing.Size(506, 64)
        Me.lstStatus.TabIndex = 0
        Me.lstStatus.TabStop = False
        '
        'lblGain
        '
        Me.lblGain.AutoSize = True
        Me.lblGain.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblGain.Location = New System.Drawing.Point(40, 58)
        Me.lblGain.Name = "lblGain"
        Me.lblGain.Size = New System.Drawing.Size(31, 15)
        Me.lblGain.TabIndex = 1
        Me.lblGain.Text = "Gain"
        '
        'lblPMT1Gain
        '
        Me.lblPMT1Gain.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT1Gain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPMT1Gain.Location = New System.Drawing.Point(88, 47)
        Me.lblPMT1Gain.Name = "lblPMT1Gain"
        Me.lblPMT1Gain.Size = New System.Drawing.Size(80, 16)
        Me.lblPMT1Gain.TabIndex = 2
        Me.lblPMT1Gain.Text = "0"
        Me.lblPMT1Gain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPMT1
        '
        Me.lblPMT1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblPMT1.Location = New System.Drawing.Point(89, 19)
        Me.lblPMT1.Name = "lblPMT1"
        Me.lblPMT1.Size = New System.Drawing.Size(79, 13)
        Me.lblPMT1.TabIndex = 3
        Me.lblPMT1.Text = "PMT 1"
        Me.lblPMT1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFWVersion
        '
        Me.lblFWVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFWVersion.AutoSize = True
        Me.lblFWVersion.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFWVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblFWVersion.Location = New System.Drawing.Point(408, 397)
        Me.lblFWVersion.Name = "lblFWVersion"
        Me.lblFWVersion.Size = New System.Drawing.Size(69, 15)
        Me.lblFWVersion.TabIndex = 4
        Me.lblFWVersion.Text = "FW Version:"
        '
        'lblFWVersionValue
        '
        Me.lblFWVersionValue.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFWVersionValue.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFWVersionValue.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFWVersionValue.Location = New System.Drawing.Point(483, 397)
        Me.lblFWVersionValue.Name = "lblFWVersionValue"
        Me.lblFWVersionValue.Size = New System.Drawing.Size(35, 15)
        Me.lblFWVersionValue.TabIndex = 5
        Me.lblFWVersionValue.Text = "?"
        Me.lblFWVersionValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPower
        '
        Me.lblPower.AutoSize = True
        Me.lblPower.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPower.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblPower.Location = New System.Drawing.Point(40, 123)
        Me.lblPower.Name = "lblPower"
        Me.lblPower.Size = New System.Drawing.Size(40, 15)
        Me.lblPower.TabIndex = 6
        Me.lblPower.Text = "Power"
        '
        'lblPMT2Gain
        '
        Me.lblPMT2Gain.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT2Gain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPMT2Gain.Location = New System.Drawing.Point(192, 47)
        Me.lblPMT2Gain.Name = "lblPMT2Gain"
        Me.lblPMT2Gain.Size = New System.Drawing.Size(80, 16)
        Me.lblPMT2Gain.TabIndex = 7
        Me.lblPMT2Gain.Text = "0"
        Me.lblPMT2Gain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPMT2
        '
        Me.lblPMT2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblPMT2.Location = New System.Drawing.Point(193, 19)
        Me.lblPMT2.Name = "lblPMT2"
        Me.lblPMT2.Size = New System.Drawing.Size(79, 15)
        Me.lblPMT2.TabIndex = 8
        Me.lblPMT2.Text = "PMT 2"
        Me.lblPMT2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPMT3
        '
        Me.lblPMT3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblPMT3.Location = New System.Drawing.Point(297, 19)
        Me.lblPMT3.Name = "lblPMT3"
        Me.lblPMT3.Size = New System.Drawing.Size(79, 15)
        Me.lblPMT3.TabIndex = 12
        Me.lblPMT3.Text = "PMT 3"
        Me.lblPMT3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPMT3Gain
        '
        Me.lblPMT3Gain.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT3Gain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPMT3Gain.Location = New System.Drawing.Point(296, 47)
        Me.lblPMT3Gain.Name = "lblPMT3Gain"
        Me.lblPMT3Gain.Size = New System.Drawing.Size(80, 16)
        Me.lblPMT3Gain.TabIndex = 11
        Me.lblPMT3Gain.Text = "0"
        Me.lblPMT3Gain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPMT4
        '
        Me.lblPMT4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblPMT4.Location = New System.Drawing.Point(401, 19)
        Me.lblPMT4.Name = "lblPMT4"
        Me.lblPMT4.Size = New System.Drawing.Size(79, 15)
        Me.lblPMT4.TabIndex = 15
        Me.lblPMT4.Text = "PMT 4"
        Me.lblPMT4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPMT4Gain
        '
        Me.lblPMT4Gain.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMT4Gain.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPMT4Gain.Location = New System.Drawing.Point(400, 47)
        Me.lblPMT4Gain.Name = "lblPMT4Gain"
        Me.lblPMT4Gain.Size = New System.Drawing.Size(80, 16)
        Me.lblPMT4Gain.TabIndex = 14
        Me.lblPMT4Gain.Text = "0"
        Me.lblPMT4Gain.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPMT1Power
        '
        Me.btnPMT1Power.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT1Power.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT1Power.Location = New System.Drawing.Point(88, 119)
        Me.btnPMT1Power.Name = "btnPMT1Power"
        Me.btnPMT1Power.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT1Power.TabIndex = 4
        Me.btnPMT1Power.Text = "On"
        Me.btnPMT1Power.UseVisualStyleBackColor = True
        '
        'ctxInputControl
        '
        Me.ctxInputControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SoftwareControlToolStripMenuItem, Me.RearPanelToolStripMenuItem, Me.FrontPanelToolStripMenuItem})
        Me.ctxInputControl.Name = "ctxInputControl"
        Me.ctxInputControl.Size = New System.Drawing.Size(164, 70)
        '
        'SoftwareControlToolStripMenuItem
        '
        Me.SoftwareControlToolStripMenuItem.Name = "SoftwareControlToolStripMenuItem"
        Me.SoftwareControlToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.SoftwareControlToolStripMenuItem.Text = "Software Control"
        '
        'RearPanelToolStripMenuItem
        '
        Me.RearPanelToolStripMenuItem.Name = "RearPanelToolStripMenuItem"
        Me.RearPanelToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.RearPanelToolStripMenuItem.Text = "Rear Panel"
        '
        'FrontPanelToolStripMenuItem
        '
        Me.FrontPanelToolStripMenuItem.Name = "FrontPanelToolStripMenuItem"
        Me.FrontPanelToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.FrontPanelToolStripMenuItem.Text = "Front Panel"
        '
        'btnPMT2Power
        '
        Me.btnPMT2Power.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT2Power.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT2Power.Location = New System.Drawing.Point(192, 119)
        Me.btnPMT2Power.Name = "btnPMT2Power"
        Me.btnPMT2Power.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT2Power.TabIndex = 5
        Me.btnPMT2Power.Text = "On"
        Me.btnPMT2Power.UseVisualStyleBackColor = True
        '
        'btnPMT3Power
        '
        Me.btnPMT3Power.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT3Power.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT3Power.Location = New System.Drawing.Point(296, 119)
        Me.btnPMT3Power.Name = "btnPMT3Power"
        Me.btnPMT3Power.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT3Power.TabIndex = 6
        Me.btnPMT3Power.Text = "On"
        Me.btnPMT3Power.UseVisualStyleBackColor = True
        '
        'btnPMT4Power
        '
        Me.btnPMT4Power.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT4Power.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT4Power.Location = New System.Drawing.Point(400, 119)
        Me.btnPMT4Power.Name = "btnPMT4Power"
        Me.btnPMT4Power.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT4Power.TabIndex = 7
        Me.btnPMT4Power.Text = "On"
        Me.btnPMT4Power.UseVisualStyleBackColor = True
        '
        'trackPMT1Gain
        '
        Me.trackPMT1Gain.ContextMenuStrip = Me.ctxInputControl
        Me.trackPMT1Gain.LargeChange = 100
        Me.trackPMT1Gain.Location = New System.Drawing.Point(88, 66)
        Me.trackPMT1Gain.Maximum = 900
        Me.trackPMT1Gain.Name = "trackPMT1Gain"
        Me.trackPMT1Gain.Size = New System.Drawing.Size(80, 45)
        Me.trackPMT1Gain.TabIndex = 0
        Me.trackPMT1Gain.TickFrequency = 100
        Me.trackPMT1Gain.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'trackPMT2Gain
        '
        Me.trackPMT2Gain.ContextMenuStrip = Me.ctxInputControl
        Me.trackPMT2Gain.LargeChange = 100
        Me.trackPMT2Gain.Location = New System.Drawing.Point(192, 66)
        Me.trackPMT2Gain.Maximum = 900
        Me.trackPMT2Gain.Name = "trackPMT2Gain"
        Me.trackPMT2Gain.Size = New System.Drawing.Size(80, 45)
        Me.trackPMT2Gain.TabIndex = 1
        Me.trackPMT2Gain.TickFrequency = 100
        Me.trackPMT2Gain.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'trackPMT3Gain
        '
        Me.trackPMT3Gain.ContextMenuStrip = Me.ctxInputControl
        Me.trackPMT3Gain.LargeChange = 100
        Me.trackPMT3Gain.Location = New System.Drawing.Point(296, 66)
        Me.trackPMT3Gain.Maximum = 900
        Me.trackPMT3Gain.Name = "trackPMT3Gain"
        Me.trackPMT3Gain.Size = New System.Drawing.Size(80, 45)
        Me.trackPMT3Gain.TabIndex = 2
        Me.trackPMT3Gain.TickFrequency = 100
        Me.trackPMT3Gain.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'trackPMT4Gain
        '
        Me.trackPMT4Gain.ContextMenuStrip = Me.ctxInputControl
        Me.trackPMT4Gain.LargeChange = 100
        Me.trackPMT4Gain.Location = New System.Drawing.Point(400, 66)
        Me.trackPMT4Gain.Maximum = 900
        Me.trackPMT4Gain.Name = "trackPMT4Gain"
        Me.trackPMT4Gain.Size = New System.Drawing.Size(80, 45)
        Me.trackPMT4Gain.TabIndex = 3
        Me.trackPMT4Gain.TickFrequency = 100
        Me.trackPMT4Gain.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'lblFan
        '
        Me.lblFan.AutoSize = True
        Me.lblFan.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblFan.Location = New System.Drawing.Point(40, 160)
        Me.lblFan.Name = "lblFan"
        Me.lblFan.Size = New System.Drawing.Size(26, 15)
        Me.lblFan.TabIndex = 25
        Me.lblFan.Text = "Fan"
        '
        'btnPMT4Fan
        '
        Me.btnPMT4Fan.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT4Fan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT4Fan.Location = New System.Drawing.Point(400, 156)
        Me.btnPMT4Fan.Name = "btnPMT4Fan"
        Me.btnPMT4Fan.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT4Fan.TabIndex = 11
        Me.btnPMT4Fan.Text = "On"
        Me.btnPMT4Fan.UseVisualStyleBackColor = True
        '
        'btnPMT3Fan
        '
        Me.btnPMT3Fan.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT3Fan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT3Fan.Location = New System.Drawing.Point(296, 156)
        Me.btnPMT3Fan.Name = "btnPMT3Fan"
        Me.btnPMT3Fan.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT3Fan.TabIndex = 10
        Me.btnPMT3Fan.Text = "On"
        Me.btnPMT3Fan.UseVisualStyleBackColor = True
        '
        'btnPMT2Fan
        '
        Me.btnPMT2Fan.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT2Fan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT2Fan.Location = New System.Drawing.Point(192, 156)
        Me.btnPMT2Fan.Name = "btnPMT2Fan"
        Me.btnPMT2Fan.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT2Fan.TabIndex = 9
        Me.btnPMT2Fan.Text = "On"
        Me.btnPMT2Fan.UseVisualStyleBackColor = True
        '
        'btnPMT1Fan
        '
        Me.btnPMT1Fan.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT1Fan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT1Fan.Location = New System.Drawing.Point(88, 156)
        Me.btnPMT1Fan.Name = "btnPMT1Fan"
        Me.btnPMT1Fan.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT1Fan.TabIndex = 8
        Me.btnPMT1Fan.Text = "On"
        Me.btnPMT1Fan.UseVisualStyleBackColor = True
        '
        'btnPMT4Peltier
        '
        Me.btnPMT4Peltier.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT4Peltier.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT4Peltier.Location = New System.Drawing.Point(400, 192)
        Me.btnPMT4Peltier.Name = "btnPMT4Peltier"
        Me.btnPMT4Peltier.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT4Peltier.TabIndex = 15
        Me.btnPMT4Peltier.Text = "On"
        Me.btnPMT4Peltier.UseVisualStyleBackColor = True
        '
        'btnPMT3Peltier
        '
        Me.btnPMT3Peltier.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT3Peltier.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT3Peltier.Location = New System.Drawing.Point(296, 192)
        Me.btnPMT3Peltier.Name = "btnPMT3Peltier"
        Me.btnPMT3Peltier.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT3Peltier.TabIndex = 14
        Me.btnPMT3Peltier.Text = "On"
        Me.btnPMT3Peltier.UseVisualStyleBackColor = True
        '
        'btnPMT2Peltier
        '
        Me.btnPMT2Peltier.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT2Peltier.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT2Peltier.Location = New System.Drawing.Point(192, 192)
        Me.btnPMT2Peltier.Name = "btnPMT2Peltier"
        Me.btnPMT2Peltier.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT2Peltier.TabIndex = 13
        Me.btnPMT2Peltier.Text = "On"
        Me.btnPMT2Peltier.UseVisualStyleBackColor = True
        '
        'btnPMT1Peltier
        '
        Me.btnPMT1Peltier.ContextMenuStrip = Me.ctxInputControl
        Me.btnPMT1Peltier.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPMT1Peltier.Location = New System.Drawing.Point(88, 192)
        Me.btnPMT1Peltier.Name = "btnPMT1Peltier"
        Me.btnPMT1Peltier.Size = New System.Drawing.Size(80, 23)
        Me.btnPMT1Peltier.TabIndex = 12
        Me.btnPMT1Peltier.Text = "On"
        Me.btnPMT1Peltier.UseVisualStyleBackColor = True
        '
        'lblPeltier
        '
        Me.lblPeltier.AutoSize = True
        Me.lblPeltier.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeltier.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblPeltier.Location = New System.Drawing.Point(40, 196)
        Me.lblPeltier.Name = "lblPeltier"
        Me.lblPeltier.Size = New System.Drawing.Size(40, 15)
        Me.lblPeltier.TabIndex = 30
        Me.lblPeltier.Text = "Peltier"
        '
        'lblGlobalInput
        '
        Me.lblGlobalInput.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGlobalInput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblGlobalInput.Location = New System.Drawing.Point(23, 235)
        Me.lblGlobalInput.Name = "lblGlobalInput"
        Me.lblGlobalInput.Size = New System.Drawing.Size(215, 15)
        Me.lblGlobalInput.TabIndex = 32
        Me.lblGlobalInput.Text = "Global Input Control"
        Me.lblGlobalInput.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbInputControlUSB
        '
        Me.rbInputControlUSB.AutoSize = True
        Me.rbInputControlUSB.Checked = True
        Me.rbInputControlUSB.Location = New System.Drawing.Point(244, 235)
        Me.rbInputControlUSB.Name = "rbInputControlUSB"
        Me.rbInputControlUSB.Size = New System.Drawing.Size(67, 17)
        Me.rbInputControlUSB.TabIndex = 16
        Me.rbInputControlUSB.TabStop = True
        Me.rbInputControlUSB.Text = "Software"
        Me.rbInputControlUSB.UseVisualStyleBackColor = True
        '
        'rbInputControlRear
        '
        Me.rbInputControlRear.AutoSize = True
        Me.rbInputControlRear.Location = New System.Drawing.Point(317, 235)
        Me.rbInputControlRear.Name = "rbInputControlRear"
        Me.rbInputControlRear.Size = New System.Drawing.Size(78, 17)
        Me.rbInputControlRear.TabIndex = 17
        Me.rbInputControlRear.Text = "Rear Panel"
        Me.rbInputControlRear.UseVisualStyleBackColor = True
        '
        'rbInputControlFront
        '
        Me.rbInputControlFront.AutoSize = True
        Me.rbInputControlFront.Location = New System.Drawing.Point(401, 235)
        Me.rbInputControlFront.Name = "rbInputControlFront"
        Me.rbInputControlFront.Size = New System.Drawing.Size(79, 17)
        Me.rbInputControlFront.TabIndex = 18
        Me.rbInputControlFront.Text = "Front Panel"
        Me.rbInputControlFront.UseVisualStyleBackColor = True
        '
        'lblResetAfterAlarm
        '
        Me.lblResetAfterAlarm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResetAfterAlarm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblResetAfterAlarm.Location = New System.Drawing.Point(28, 266)
        Me.lblResetAfterAlarm.Name = "lblResetAfterAlarm"
        Me.lblResetAfterAlarm.Size = New System.Drawing.Size(210, 15)
        Me.lblResetAfterAlarm.TabIndex = 36
        Me.lblResetAfterAlarm.Text = "Reset After Overcurrent Protection"
        Me.lblResetAfterAlarm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'numResetAfterAlarm
        '
        Me.numResetAfterAlarm.Location = New System.Drawing.Point(244, 265)
        Me.numResetAfterAlarm.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numResetAfterAlarm.Name = "numResetAfterAlarm"
        Me.numResetAfterAlarm.Size = New System.Drawing.Size(67, 20)
        Me.numResetAfterAlarm.TabIndex = 19
        Me.numResetAfterAlarm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblResetTimeUnits
        '
        Me.lblResetTimeUnits.AutoSize = True
        Me.lblResetTimeUnits.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResetTimeUnits.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblResetTimeUnits.Location = New System.Drawing.Point(313, 266)
        Me.lblResetTimeUnits.Name = "lblResetTimeUnits"
        Me.lblResetTimeUnits.Size = New System.Drawing.Size(122, 15)
        Me.lblResetTimeUnits.TabIndex = 38
        Me.lblResetTimeUnits.Text = "ms (0 = manual reset)"
        '
        'chkMuteAlarm
        '
        Me.chkMuteAlarm.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkMuteAlarm.AutoSize = True
        Me.chkMuteAlarm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkMuteAlarm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMuteAlarm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.chkMuteAlarm.Location = New System.Drawing.Point(244, 291)
        Me.chkMuteAlarm.Name = "chkMuteAlarm"
        Me.chkMuteAlarm.Size = New System.Drawing.Size(45, 25)
        Me.chkMuteAlarm.TabIndex = 20
        Me.chkMuteAlarm.Text = "Mute"
        Me.chkMuteAlarm.UseVisualStyleBackColor = True
        '
        'lblAudibleAlarm
        '
        Me.lblAudibleAlarm.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudibleAlarm.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.lblAudibleAlarm.Location = New System.Drawing.Point(23, 296)
        Me.lblAudibleAlarm.Name = "lblAudibleAlarm"
        Me.lblAudibleAlarm.Size = New System.Drawing.Size(215, 15)
        Me.lblAudibleAlarm.TabIndex = 40
        Me.lblAudibleAlarm.Text = "Overcurrent Protection Audible Alarm"
        Me.lblAudibleAlarm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(530, 416)
        Me.Controls.Add(Me.rbInputControlFront)
        Me.Controls.Add(Me.btnPMT4Peltier)
        Me.Controls.Add(Me.lblResetTimeUnits)
        Me.Controls.Add(Me.btnPMT3Peltier)
        Me.Controls.Add(Me.lblResetAfterAlarm)
        Me.Controls.Add(Me.numResetAfterAlarm)
        Me.Controls.Add(Me.lblAudibleAlarm)
        Me.Controls.Add(Me.chkMuteAlarm)
        Me.Controls.Add(Me.rbInputControlRear)
        Me.Controls.Add(Me.rbInputControlUSB)
        Me.Controls.Add(Me.btnPMT2Peltier)
        Me.Controls.Add(Me.lblGlobalInput)
        Me.Controls.Add(Me.btnPMT1Peltier)
        Me.Controls.Add(Me.lblPeltier)
        Me.Controls.Add(Me.btnPMT4Fan)
        Me.Controls.Add(Me.btnPMT3Fan)
        Me.Controls.Add(Me.btnPMT2Fan)
        Me.Controls.Add(Me.btnPMT1Fan)
        Me.Controls.Add(Me.lblFan)
        Me.Controls.Add(Me.trackPMT4Gain)
        Me.Controls.Add(Me.trackPMT3Gain)
        Me.Controls.Add(Me.trackPMT2Gain)
        Me.Controls.Add(Me.trackPMT1Gain)
        Me.Controls.Add(Me.btnPMT4Power)
        Me.Controls.Add(Me.btnPMT3Power)
        Me.Controls.Add(Me.btnPMT2Power)
        Me.Controls.Add(Me.btnPMT1Power)
        Me.Controls.Add(Me.lblPMT4)
        Me.Controls.Add(Me.lblPMT4Gain)
        Me.Controls.Add(Me.lblPMT3)
        Me.Controls.Add(Me.lblPMT3Gain)
        Me.Controls.Add(Me.lblPMT2)
        Me.Controls.Add(Me.lblPMT2Gain)
        Me.Controls.Add(Me.lblPower)
        Me.Controls.Add(Me.lblFWVersionValue)
        Me.Controls.Add(Me.lblPMT1)
        Me.Controls.Add(Me.lblPMT1Gain)
        Me.Controls.Add(Me.lblFWVersion)
        Me.Controls.Add(Me.lblGain)
        Me.Controls.Add(Me.lstStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Quad GaAsP Control"
        Me.ctxInputControl.ResumeLayout(False)
        CType(Me.trackPMT1Gain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackPMT2Gain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackPMT3Gain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackPMT4Gain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numResetAfterAlarm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstStatus As System.Windows.Forms.ListBox
    Friend WithEvents lblGain As System.Windows.Forms.Label
    Friend WithEvents lblPMT1Gain As System.Windows.Forms.Label
    Friend WithEvents lblPMT1 As System.Windows.Forms.Label
    Friend WithEvents lblFWVersion As System.Windows.Forms.Label
    Friend WithEvents lblFWVersionValue As System.Windows.Forms.Label
    Friend WithEvents lblPower As System.Windows.Forms.Label
    Friend WithEvents lblPMT2Gain As System.Windows.Forms.Label
    Friend WithEvents lblPMT2 As System.Windows.Forms.Label
    Friend WithEvents lblPMT3 As System.Windows.Forms.Label
    Friend WithEvents lblPMT3Gain As System.Windows.Forms.Label
    Friend WithEvents lblPMT4 As System.Windows.Forms.Label
    Friend WithEvents lblPMT4Gain As System.Windows.Forms.Label
    Friend WithEvents btnPMT1Power As System.Windows.Forms.Button
    Friend WithEvents btnPMT2Power As System.Windows.Forms.Button
    Friend WithEvents btnPMT3Power As System.Windows.Forms.Button
    Friend WithEvents btnPMT4Power As System.Windows.Forms.Button
    Friend WithEvents trackPMT1Gain As System.Windows.Forms.TrackBar
    Friend WithEvents trackPMT2Gain As System.Windows.Forms.TrackBar
    Friend WithEvents trackPMT3Gain As System.Windows.Forms.TrackBar
    Friend WithEvents trackPMT4Gain As System.Windows.Forms.TrackBar
    Friend WithEvents lblFan As System.Windows.Forms.Label
    Friend WithEvents btnPMT4Fan As System.Windows.Forms.Button
    Friend WithEvents btnPMT3Fan As System.Windows.Forms.Button
    Friend WithEvents btnPMT2Fan As System.Windows.Forms.Button
    Friend WithEvents btnPMT1Fan As System.Windows.Forms.Button
    Friend WithEvents btnPMT4Peltier As System.Windows.Forms.Button
    Friend WithEvents btnPMT3Peltier As System.Windows.Forms.Button
    Friend WithEvents btnPMT2Peltier As System.Windows.Forms.Button
    Friend WithEvents btnPMT1Peltier As System.Windows.Forms.Button
    Friend WithEvents lblPeltier As System.Windows.Forms.Label
    Friend WithEvents ctxInputControl As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SoftwareControlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RearPanelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FrontPanelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblGlobalInput As System.Windows.Forms.Label
    Friend WithEvents rbInputControlUSB As System.Windows.Forms.RadioButton
    Friend WithEvents rbInputControlRear As System.Windows.Forms.RadioButton
    Friend WithEvents rbInputControlFront As System.Windows.Forms.RadioButton
    Friend WithEvents lblResetAfterAlarm As System.Windows.Forms.Label
    Friend WithEvents numResetAfterAlarm As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblResetTimeUnits As System.Windows.Forms.Label
    Friend WithEvents chkMuteAlarm As System.Windows.Forms.CheckBox
    Friend WithEvents lblAudibleAlarm As System.Windows.Forms.Label

End Class
