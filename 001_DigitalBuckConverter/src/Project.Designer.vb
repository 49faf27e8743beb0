<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Project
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
        Me.ReadWriteThread = New System.ComponentModel.BackgroundWorker()
        Me.USBUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBoxUSBCommunication = New System.Windows.Forms.GroupBox()
        Me.ReadButton = New System.Windows.Forms.Button()
        Me.ContinousCommunication = New System.Windows.Forms.RadioButton()
        Me.DataUpdateButton = New System.Windows.Forms.Button()
        Me.USBCommunicationInterval = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.IntervalCommunication = New System.Windows.Forms.RadioButton()
        Me.ManualCommunication = New System.Windows.Forms.RadioButton()
        Me.CommunicationDisabled = New System.Windows.Forms.RadioButton()
        Me.GroupBoxDeviceInformation = New System.Windows.Forms.GroupBox()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.MicrocontrollerRevision = New System.Windows.Forms.Label()
        Me.Microcontroller = New System.Windows.Forms.Label()
        Me.BootloaderButton = New System.Windows.Forms.Button()
        Me.VddLabel = New System.Windows.Forms.Label()
        Me.LabelSerial = New System.Windows.Forms.Label()
        Me.LabelProduct = New System.Windows.Forms.Label()
        Me.LabelManufacturer = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelOutputDataLength = New System.Windows.Forms.Label()
        Me.LabelInputDataLength = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.VOffsetBox = New System.Windows.Forms.NumericUpDown()
        Me.VSetMaxBox = New System.Windows.Forms.NumericUpDown()
        Me.VSetMinBox = New System.Windows.Forms.NumericUpDown()
        Me.VSetBox = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.VIncrementBox = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PWMDutyBox = New System.Windows.Forms.TextBox()
        Me.VInBox = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PGainBox = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IGainBox = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DGainBox = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.VInADCFactorBox = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.VRefBox = New System.Windows.Forms.TextBox()
        Me.NormalModeRadioButton = New System.Windows.Forms.RadioButton()
        Me.IncrementModeRadioButton = New System.Windows.Forms.RadioButton()
        Me.PIDModeRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBoxUSBCommunication.SuspendLayout()
        CType(Me.USBCommunicationInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxDeviceInformation.SuspendLayout()
        CType(Me.VOffsetBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VSetMaxBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VSetMinBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VSetBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VIncrementBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PGainBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IGainBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGainBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VInADCFactorBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ReadWriteThread
        '
        '
        'USBUpdateTimer
        '
        '
        'GroupBoxUSBCommunication
        '
        Me.GroupBoxUSBCommunication.Controls.Add(Me.ReadButton)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.ContinousCommunication)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.DataUpdateButton)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.USBCommunicationInterval)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.Label6)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.IntervalCommunication)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.ManualCommunication)
        Me.GroupBoxUSBCommunication.Controls.Add(Me.CommunicationDisabled)
        Me.GroupBoxUSBCommunication.Location = New System.Drawing.Point(12, 128)
        Me.GroupBoxUSBCommunication.Name = "GroupBoxUSBCommunication"
        Me.GroupBoxUSBCommunication.Size = New System.Drawing.Size(229, 112)
        Me.GroupBoxUSBCommunication.TabIndex = 36
        Me.GroupBoxUSBCommunication.TabStop = False
        Me.GroupBoxUSBCommunication.Text = "USB Communication Method"
        '
        'ReadButton
        '
        Me.ReadButton.Location = New System.Drawing.Point(113, 31)
        Me.ReadButton.Name = "ReadButton"
        Me.ReadButton.Size = New System.Drawing.Size(110, 23)
        Me.ReadButton.TabIndex = 50
        Me.ReadButton.Text = "Read Data"
        Me.ReadButton.UseVisualStyleBackColor = True
        '
        'ContinousCommunication
        '
        Me.ContinousCommunication.AutoSize = True
        Me.ContinousCommunication.Location = New System.Drawing.Point(6, 42)
        Me.ContinousCommunication.Name = "ContinousCommunication"
        Me.ContinousCommunication.Size = New System.Drawing.Size(78, 17)
        Me.ContinousCommunication.TabIndex = 36
        Me.ContinousCommunication.Text = "Continuous"
        Me.ContinousCommunication.UseVisualStyleBackColor = True
        '
        'DataUpdateButton
        '
        Me.DataUpdateButton.Location = New System.Drawing.Point(113, 60)
        Me.DataUpdateButton.Name = "DataUpdateButton"
        Me.DataUpdateButton.Size = New System.Drawing.Size(110, 23)
        Me.DataUpdateButton.TabIndex = 35
        Me.DataUpdateButton.Text = "Send Data\Update"
        Me.DataUpdateButton.UseVisualStyleBackColor = True
        '
        'USBCommunicationInterval
        '
        Me.USBCommunicationInterval.Location = New System.Drawing.Point(173, 86)
        Me.USBCommunicationInterval.Maximum = New Decimal(New Integer() {88888, 0, 0, 0})
        Me.USBCommunicationInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.USBCommunicationInterval.Name = "USBCommunicationInterval"
        Me.USBCommunicationInterval.Size = New System.Drawing.Size(50, 20)
        Me.USBCommunicationInterval.TabIndex = 34
        Me.USBCommunicationInterval.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(67, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "USB Poll Time (ms):"
        '
        'IntervalCommunication
        '
        Me.IntervalCommunication.AutoSize = True
        Me.IntervalCommunication.Location = New System.Drawing.Point(6, 86)
        Me.IntervalCommunication.Name = "IntervalCommunication"
        Me.IntervalCommunication.Size = New System.Drawing.Size(60, 17)
        Me.IntervalCommunication.TabIndex = 2
        Me.IntervalCommunication.Text = "Interval"
        Me.IntervalCommunication.UseVisualStyleBackColor = True
        '
        'ManualCommunication
        '
        Me.ManualCommunication.AutoSize = True
        Me.ManualCommunication.Checked = True
        Me.ManualCommunication.Location = New System.Drawing.Point(6, 63)
        Me.ManualCommunication.Name = "ManualCommunication"
        Me.ManualCommunication.Size = New System.Drawing.Size(60, 17)
        Me.ManualCommunication.TabIndex = 1
        Me.ManualCommunication.TabStop = True
        Me.ManualCommunication.Text = "Manual"
        Me.ManualCommunication.UseVisualStyleBackColor = True
        '
        'CommunicationDisabled
        '
        Me.CommunicationDisabled.AutoSize = True
        Me.CommunicationDisabled.Location = New System.Drawing.Point(6, 19)
        Me.CommunicationDisabled.Name = "CommunicationDisabled"
        Me.CommunicationDisabled.Size = New System.Drawing.Size(66, 17)
        Me.CommunicationDisabled.TabIndex = 0
        Me.CommunicationDisabled.Text = "Disabled"
        Me.CommunicationDisabled.UseVisualStyleBackColor = True
        '
        'GroupBoxDeviceInformation
        '
        Me.GroupBoxDeviceInformation.BackColor = System.Drawing.Color.DarkRed
        Me.GroupBoxDeviceInformation.Controls.Add(Me.ResetButton)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.MicrocontrollerRevision)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.Microcontroller)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.BootloaderButton)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.VddLabel)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelSerial)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelProduct)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelManufacturer)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelVersion)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelOutputDataLength)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelInputDataLength)
        Me.GroupBoxDeviceInformation.Controls.Add(Me.LabelStatus)
        Me.GroupBoxDeviceInformation.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.GroupBoxDeviceInformation.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxDeviceInformation.Name = "GroupBoxDeviceInformation"
        Me.GroupBoxDeviceInformation.Size = New System.Drawing.Size(332, 110)
        Me.GroupBoxDeviceInformation.TabIndex = 36
        Me.GroupBoxDeviceInformation.TabStop = False
        Me.GroupBoxDeviceInformation.Text = "Device Information"
        '
        'ResetButton
        '
        Me.ResetButton.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ResetButton.Location = New System.Drawing.Point(168, 80)
        Me.ResetButton.Name = "ResetButton"
        Me.ResetButton.Size = New System.Drawing.Size(52, 23)
        Me.ResetButton.TabIndex = 52
        Me.ResetButton.Text = "Reset"
        Me.ResetButton.UseVisualStyleBackColor = True
        '
        'MicrocontrollerRevision
        '
        Me.MicrocontrollerRevision.AutoSize = True
        Me.MicrocontrollerRevision.BackColor = System.Drawing.Color.Transparent
        Me.MicrocontrollerRevision.Location = New System.Drawing.Point(170, 42)
        Me.MicrocontrollerRevision.Name = "MicrocontrollerRevision"
        Me.MicrocontrollerRevision.Size = New System.Drawing.Size(146, 13)
        Me.MicrocontrollerRevision.TabIndex = 51
        Me.MicrocontrollerRevision.Text = "Microcontroller Revision: N/A"
        '
        'Microcontroller
        '
        Me.Microcontroller.AutoSize = True
        Me.Microcontroller.BackColor = System.Drawing.Color.Transparent
        Me.Microcontroller.Location = New System.Drawing.Point(170, 29)
        Me.Microcontroller.Name = "Microcontroller"
        Me.Microcontroller.Size = New System.Drawing.Size(102, 13)
        Me.Microcontroller.TabIndex = 50
        Me.Microcontroller.Text = "Microcontroller: N/A"
        '
        'BootloaderButton
        '
        Me.BootloaderButton.BackColor = System.Drawing.SystemColors.Control
        Me.BootloaderButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BootloaderButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BootloaderButton.Location = New System.Drawing.Point(226, 79)
        Me.BootloaderButton.Name = "BootloaderButton"
        Me.BootloaderButton.Size = New System.Drawing.Size(100, 25)
        Me.BootloaderButton.TabIndex = 49
        Me.BootloaderButton.Text = "Enter Bootloader"
        Me.BootloaderButton.UseVisualStyleBackColor = False
        '
        'VddLabel
        '
        Me.VddLabel.AutoSize = True
        Me.VddLabel.Location = New System.Drawing.Point(170, 16)
        Me.VddLabel.Name = "VddLabel"
        Me.VddLabel.Size = New System.Drawing.Size(74, 13)
        Me.VddLabel.TabIndex = 28
        Me.VddLabel.Text = "Vdd: 8888 mV"
        '
        'LabelSerial
        '
        Me.LabelSerial.AutoSize = True
        Me.LabelSerial.Location = New System.Drawing.Point(6, 94)
        Me.LabelSerial.Name = "LabelSerial"
        Me.LabelSerial.Size = New System.Drawing.Size(59, 13)
        Me.LabelSerial.TabIndex = 6
        Me.LabelSerial.Text = "Serial: N/A"
        '
        'LabelProduct
        '
        Me.LabelProduct.AutoSize = True
        Me.LabelProduct.Location = New System.Drawing.Point(6, 81)
        Me.LabelProduct.Name = "LabelProduct"
        Me.LabelProduct.Size = New System.Drawing.Size(70, 13)
        Me.LabelProduct.TabIndex = 5
        Me.LabelProduct.Text = "Product: N/A"
        '
        'LabelManufacturer
        '
        Me.LabelManufacturer.AutoSize = True
        Me.LabelManufacturer.Location = New System.Drawing.Point(6, 68)
        Me.LabelManufacturer.Name = "LabelManufacturer"
        Me.LabelManufacturer.Size = New System.Drawing.Size(96, 13)
        Me.LabelManufacturer.TabIndex = 4
        Me.LabelManufacturer.Text = "Manufacturer: N/A"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(6, 55)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(68, 13)
        Me.LabelVersion.TabIndex = 3
        Me.LabelVersion.Text = "Version: N/A"
        '
        'LabelOutputDataLength
        '
        Me.LabelOutputDataLength.AutoSize = True
        Me.LabelOutputDataLength.Location = New System.Drawing.Point(6, 42)
        Me.LabelOutputDataLength.Name = "LabelOutputDataLength"
        Me.LabelOutputDataLength.Size = New System.Drawing.Size(127, 13)
        Me.LabelOutputDataLength.TabIndex = 2
        Me.LabelOutputDataLength.Text = "Output Data Length: N/A"
        '
        'LabelInputDataLength
        '
        Me.LabelInputDataLength.AutoSize = True
        Me.LabelInputDataLength.Location = New System.Drawing.Point(6, 29)
        Me.LabelInputDataLength.Name = "LabelInputDataLength"
        Me.LabelInputDataLength.Size = New System.Drawing.Size(119, 13)
        Me.LabelInputDataLength.TabIndex = 1
        Me.LabelInputDataLength.Text = "Input Data Length: N/A"
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Location = New System.Drawing.Point(6, 16)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(109, 13)
        Me.LabelStatus.TabIndex = 0
        Me.LabelStatus.Text = "Status: Disconnected"
        '
        'VOffsetBox
        '
        Me.VOffsetBox.Enabled = False
        Me.VOffsetBox.Location = New System.Drawing.Point(96, 298)
        Me.VOffsetBox.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.VOffsetBox.Minimum = New Decimal(New Integer() {32768, 0, 0, -2147483648})
        Me.VOffsetBox.Name = "VOffsetBox"
        Me.VOffsetBox.Size = New System.Drawing.Size(75, 20)
        Me.VOffsetBox.TabIndex = 44
        '
        'VSetMaxBox
        '
        Me.VSetMaxBox.Enabled = False
        Me.VSetMaxBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.VSetMaxBox.Location = New System.Drawing.Point(15, 337)
        Me.VSetMaxBox.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.VSetMaxBox.Name = "VSetMaxBox"
        Me.VSetMaxBox.Size = New System.Drawing.Size(75, 20)
        Me.VSetMaxBox.TabIndex = 43
        '
        'VSetMinBox
        '
        Me.VSetMinBox.Enabled = False
        Me.VSetMinBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.VSetMinBox.Location = New System.Drawing.Point(15, 298)
        Me.VSetMinBox.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.VSetMinBox.Name = "VSetMinBox"
        Me.VSetMinBox.Size = New System.Drawing.Size(75, 20)
        Me.VSetMinBox.TabIndex = 42
        '
        'VSetBox
        '
        Me.VSetBox.Enabled = False
        Me.VSetBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.VSetBox.Location = New System.Drawing.Point(15, 259)
        Me.VSetBox.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.VSetBox.Name = "VSetBox"
        Me.VSetBox.Size = New System.Drawing.Size(75, 20)
        Me.VSetBox.TabIndex = 41
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(93, 281)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "VOffset (mV):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 282)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "VSetMin (mV):"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 321)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "VSetMax (mV):"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 243)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "VSet (mV):"
        '
        'VIncrementBox
        '
        Me.VIncrementBox.Enabled = False
        Me.VIncrementBox.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.VIncrementBox.Location = New System.Drawing.Point(96, 259)
        Me.VIncrementBox.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.VIncrementBox.Name = "VIncrementBox"
        Me.VIncrementBox.Size = New System.Drawing.Size(75, 20)
        Me.VIncrementBox.TabIndex = 46
        Me.VIncrementBox.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(93, 243)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 13)
        Me.Label7.TabIndex = 45
        Me.Label7.Text = "VIncrement (mV):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(267, 322)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 47
        Me.Label8.Text = "VRef (mV):"
        '
        'PWMDutyBox
        '
        Me.PWMDutyBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PWMDutyBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.PWMDutyBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me.PWMDutyBox.Location = New System.Drawing.Point(265, 259)
        Me.PWMDutyBox.Name = "PWMDutyBox"
        Me.PWMDutyBox.ReadOnly = True
        Me.PWMDutyBox.Size = New System.Drawing.Size(79, 20)
        Me.PWMDutyBox.TabIndex = 53
        Me.PWMDutyBox.Text = "N/A"
        '
        'VInBox
        '
        Me.VInBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.VInBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.VInBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me.VInBox.Location = New System.Drawing.Point(265, 299)
        Me.VInBox.Name = "VInBox"
        Me.VInBox.ReadOnly = True
        Me.VInBox.Size = New System.Drawing.Size(79, 20)
        Me.VInBox.TabIndex = 52
        Me.VInBox.Text = "N/A"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(267, 283)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(50, 13)
        Me.Label11.TabIndex = 51
        Me.Label11.Text = "VIn (mV):"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(267, 243)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(76, 13)
        Me.Label10.TabIndex = 50
        Me.Label10.Text = "PWMDuty (%):"
        '
        'PGainBox
        '
        Me.PGainBox.BackColor = System.Drawing.SystemColors.Window
        Me.PGainBox.Enabled = False
        Me.PGainBox.Location = New System.Drawing.Point(183, 259)
        Me.PGainBox.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.PGainBox.Minimum = New Decimal(New Integer() {32768, 0, 0, -2147483648})
        Me.PGainBox.Name = "PGainBox"
        Me.PGainBox.Size = New System.Drawing.Size(79, 20)
        Me.PGainBox.TabIndex = 57
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(180, 243)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 13)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Proportional Gain:"
        '
        'IGainBox
        '
        Me.IGainBox.Enabled = False
        Me.IGainBox.Location = New System.Drawing.Point(183, 297)
        Me.IGainBox.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.IGainBox.Minimum = New Decimal(New Integer() {32768, 0, 0, -2147483648})
        Me.IGainBox.Name = "IGainBox"
        Me.IGainBox.Size = New System.Drawing.Size(79, 20)
        Me.IGainBox.TabIndex = 59
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(180, 281)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 13)
        Me.Label9.TabIndex = 58
        Me.Label9.Text = "Integral Gain:"
        '
        'DGainBox
        '
        Me.DGainBox.Enabled = False
        Me.DGainBox.Location = New System.Drawing.Point(183, 336)
        Me.DGainBox.Maximum = New Decimal(New Integer() {32767, 0, 0, 0})
        Me.DGainBox.Minimum = New Decimal(New Integer() {32768, 0, 0, -2147483648})
        Me.DGainBox.Name = "DGainBox"
        Me.DGainBox.Size = New System.Drawing.Size(79, 20)
        Me.DGainBox.TabIndex = 61
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(180, 320)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 13)
        Me.Label12.TabIndex = 60
        Me.Label12.Text = "Derivative Gain:"
        '
        'VInADCFactorBox
        '
        Me.VInADCFactorBox.Enabled = False
        Me.VInADCFactorBox.Location = New System.Drawing.Point(96, 337)
        Me.VInADCFactorBox.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.VInADCFactorBox.Name = "VInADCFactorBox"
        Me.VInADCFactorBox.Size = New System.Drawing.Size(75, 20)
        Me.VInADCFactorBox.TabIndex = 63
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(93, 321)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(78, 13)
        Me.Label13.TabIndex = 62
        Me.Label13.Text = "VInADCFactor:"
        '
        'VRefBox
        '
        Me.VRefBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.VRefBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.VRefBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me.VRefBox.Location = New System.Drawing.Point(265, 336)
        Me.VRefBox.Name = "VRefBox"
        Me.VRefBox.ReadOnly = True
        Me.VRefBox.Size = New System.Drawing.Size(78, 20)
        Me.VRefBox.TabIndex = 64
        Me.VRefBox.Text = "N/A"
        '
        'NormalModeRadioButton
        '
        Me.NormalModeRadioButton.AutoSize = True
        Me.NormalModeRadioButton.Checked = True
        Me.NormalModeRadioButton.Location = New System.Drawing.Point(247, 128)
        Me.NormalModeRadioButton.Name = "NormalModeRadioButton"
        Me.NormalModeRadioButton.Size = New System.Drawing.Size(88, 17)
        Me.NormalModeRadioButton.TabIndex = 65
        Me.NormalModeRadioButton.TabStop = True
        Me.NormalModeRadioButton.Text = "Normal Mode"
        Me.NormalModeRadioButton.UseVisualStyleBackColor = True
        '
        'IncrementModeRadioButton
        '
        Me.IncrementModeRadioButton.AutoSize = True
        Me.IncrementModeRadioButton.Location = New System.Drawing.Point(247, 151)
        Me.IncrementModeRadioButton.Name = "IncrementModeRadioButton"
        Me.IncrementModeRadioButton.Size = New System.Drawing.Size(102, 17)
        Me.IncrementModeRadioButton.TabIndex = 66
        Me.IncrementModeRadioButton.Text = "Increment Mode"
        Me.IncrementModeRadioButton.UseVisualStyleBackColor = True
        '
        'PIDModeRadioButton
        '
        Me.PIDModeRadioButton.AutoSize = True
        Me.PIDModeRadioButton.Location = New System.Drawing.Point(247, 174)
        Me.PIDModeRadioButton.Name = "PIDModeRadioButton"
        Me.PIDModeRadioButton.Size = New System.Drawing.Size(97, 17)
        Me.PIDModeRadioButton.TabIndex = 67
        Me.PIDModeRadioButton.Text = "PID Test Mode"
        Me.PIDModeRadioButton.UseVisualStyleBackColor = True
        '
        'Project
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 368)
        Me.Controls.Add(Me.PIDModeRadioButton)
        Me.Controls.Add(Me.IncrementModeRadioButton)
        Me.Controls.Add(Me.NormalModeRadioButton)
        Me.Controls.Add(Me.VRefBox)
        Me.Controls.Add(Me.VInADCFactorBox)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.DGainBox)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.IGainBox)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PGainBox)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PWMDutyBox)
        Me.Controls.Add(Me.VInBox)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.VIncrementBox)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.VOffsetBox)
        Me.Controls.Add(Me.VSetMaxBox)
        Me.Controls.Add(Me.VSetMinBox)
        Me.Controls.Add(Me.VSetBox)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBoxDeviceInformation)
        Me.Controls.Add(Me.GroupBoxUSBCommunication)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "Project"
        Me.Text = "Digital Buck Converter"
        Me.GroupBoxUSBCommunication.ResumeLayout(False)
        Me.GroupBoxUSBCommunication.PerformLayout()
        CType(Me.USBCommunicationInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxDeviceInformation.ResumeLayout(False)
        Me.GroupBoxDeviceInformation.PerformLayout()
        CType(Me.VOffsetBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VSetMaxBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VSetMinBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VSetBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VIncrementBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PGainBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IGainBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGainBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VInADCFactorBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ReadWriteThread As System.ComponentModel.BackgroundWorker
    Friend WithEvents USBUpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents GroupBoxUSBCommunication As System.Windows.Forms.GroupBox
    Friend WithEvents IntervalCommunication As System.Windows.Forms.RadioButton
    Friend WithEvents ManualCommunication As System.Windows.Forms.RadioButton
    Friend WithEvents CommunicationDisabled As System.Windows.Forms.RadioButton
    Friend WithEvents USBCommunicationInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DataUpdateButton As System.Windows.Forms.Button
    Friend WithEvents ContinousCommunication As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxDeviceInformation As System.Windows.Forms.GroupBox
    Friend WithEvents MicrocontrollerRevision As System.Windows.Forms.Label
    Friend WithEvents Microcontroller As System.Windows.Forms.Label
    Friend WithEvents BootloaderButton As System.Windows.Forms.Button
    Friend WithEvents VddLabel As System.Windows.Forms.Label
    Friend WithEvents LabelSerial As System.Windows.Forms.Label
    Friend WithEvents LabelProduct As System.Windows.Forms.Label
    Friend WithEvents LabelManufacturer As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelOutputDataLength As System.Windows.Forms.Label
    Friend WithEvents LabelInputDataLength As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents VOffsetBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents VSetMaxBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents VSetMinBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents VSetBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VIncrementBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PWMDutyBox As System.Windows.Forms.TextBox
    Friend WithEvents VInBox As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PGainBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ReadButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents IGainBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DGainBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents VInADCFactorBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents VRefBox As System.Windows.Forms.TextBox
    Friend WithEvents NormalModeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents IncrementModeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PIDModeRadioButton As System.Windows.Forms.RadioButton

End Class
