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
        Me.USBPollTimeLabel = New System.Windows.Forms.Label()
        Me.IntervalCommunication = New System.Windows.Forms.RadioButton()
        Me.ManualCommunication = New System.Windows.Forms.RadioButton()
        Me.CommunicationDisabled = New System.Windows.Forms.RadioButton()
        Me.GroupBoxDeviceInformation = New System.Windows.Forms.GroupBox()
        Me.ResetButton = New System.Windows.Forms.Button()
        Me.MicrocontrollerRevision = New System.Windows.Forms.Label()
        Me.Microcontroller = New System.Windows.Forms.Label()
        Me.BootloaderButton = New System.Windows.Forms.Button()
        Me.LabelSerial = New System.Windows.Forms.Label()
        Me.LabelProduct = New System.Windows.Forms.Label()
        Me.LabelManufacturer = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelOutputDataLength = New System.Windows.Forms.Label()
        Me.LabelInputDataLength = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.ISetBox = New System.Windows.Forms.NumericUpDown()
        Me.VSetBox = New System.Windows.Forms.NumericUpDown()
        Me.ISetLabel = New System.Windows.Forms.Label()
        Me.VSetLabel = New System.Windows.Forms.Label()
        Me.IOutLabel = New System.Windows.Forms.Label()
        Me.IInBox = New System.Windows.Forms.TextBox()
        Me.VOutBox = New System.Windows.Forms.TextBox()
        Me.VOutLabel = New System.Windows.Forms.Label()
        Me.IInLabel = New System.Windows.Forms.Label()
        Me.IOutBox = New System.Windows.Forms.TextBox()
        Me.CVRadioButton = New System.Windows.Forms.RadioButton()
        Me.CCRadioButton = New System.Windows.Forms.RadioButton()
        Me.OutputEnableDisableButton = New System.Windows.Forms.Button()
        Me.GroupBoxUSBCommunication.SuspendLayout()
        CType(Me.USBCommunicationInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxDeviceInformation.SuspendLayout()
        CType(Me.ISetBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VSetBox, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.GroupBoxUSBCommunication.Controls.Add(Me.USBPollTimeLabel)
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
        Me.USBCommunicationInterval.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'USBPollTimeLabel
        '
        Me.USBPollTimeLabel.AutoSize = True
        Me.USBPollTimeLabel.Location = New System.Drawing.Point(67, 88)
        Me.USBPollTimeLabel.Name = "USBPollTimeLabel"
        Me.USBPollTimeLabel.Size = New System.Drawing.Size(100, 13)
        Me.USBPollTimeLabel.TabIndex = 33
        Me.USBPollTimeLabel.Text = "USB Poll Time (ms):"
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
        'ISetBox
        '
        Me.ISetBox.Enabled = False
        Me.ISetBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.ISetBox.Location = New System.Drawing.Point(15, 298)
        Me.ISetBox.Maximum = New Decimal(New Integer() {1500, 0, 0, 0})
        Me.ISetBox.Name = "ISetBox"
        Me.ISetBox.Size = New System.Drawing.Size(97, 20)
        Me.ISetBox.TabIndex = 42
        '
        'VSetBox
        '
        Me.VSetBox.Enabled = False
        Me.VSetBox.Increment = New Decimal(New Integer() {50, 0, 0, 0})
        Me.VSetBox.Location = New System.Drawing.Point(15, 259)
        Me.VSetBox.Maximum = New Decimal(New Integer() {15000, 0, 0, 0})
        Me.VSetBox.Name = "VSetBox"
        Me.VSetBox.Size = New System.Drawing.Size(97, 20)
        Me.VSetBox.TabIndex = 41
        '
        'ISetLabel
        '
        Me.ISetLabel.AutoSize = True
        Me.ISetLabel.Location = New System.Drawing.Point(12, 282)
        Me.ISetLabel.Name = "ISetLabel"
        Me.ISetLabel.Size = New System.Drawing.Size(91, 13)
        Me.ISetLabel.TabIndex = 39
        Me.ISetLabel.Text = "Max Current (mA):"
        '
        'VSetLabel
        '
        Me.VSetLabel.AutoSize = True
        Me.VSetLabel.Location = New System.Drawing.Point(12, 243)
        Me.VSetLabel.Name = "VSetLabel"
        Me.VSetLabel.Size = New System.Drawing.Size(70, 13)
        Me.VSetLabel.TabIndex = 37
        Me.VSetLabel.Text = "Voltage (mV):"
        '
        'IOutLabel
        '
        Me.IOutLabel.AutoSize = True
        Me.IOutLabel.Location = New System.Drawing.Point(262, 164)
        Me.IOutLabel.Name = "IOutLabel"
        Me.IOutLabel.Size = New System.Drawing.Size(54, 13)
        Me.IOutLabel.TabIndex = 47
        Me.IOutLabel.Text = "IOut (mA):"
        '
        'IInBox
        '
        Me.IInBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.IInBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.IInBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me.IInBox.Location = New System.Drawing.Point(265, 141)
        Me.IInBox.Name = "IInBox"
        Me.IInBox.ReadOnly = True
        Me.IInBox.Size = New System.Drawing.Size(79, 20)
        Me.IInBox.TabIndex = 53
        Me.IInBox.Text = "N/A"
        '
        'VOutBox
        '
        Me.VOutBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.VOutBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.VOutBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me.VOutBox.Location = New System.Drawing.Point(265, 217)
        Me.VOutBox.Name = "VOutBox"
        Me.VOutBox.ReadOnly = True
        Me.VOutBox.Size = New System.Drawing.Size(79, 20)
        Me.VOutBox.TabIndex = 52
        Me.VOutBox.Text = "N/A"
        '
        'VOutLabel
        '
        Me.VOutLabel.AutoSize = True
        Me.VOutLabel.Location = New System.Drawing.Point(262, 201)
        Me.VOutLabel.Name = "VOutLabel"
        Me.VOutLabel.Size = New System.Drawing.Size(58, 13)
        Me.VOutLabel.TabIndex = 51
        Me.VOutLabel.Text = "VOut (mV):"
        '
        'IInLabel
        '
        Me.IInLabel.AutoSize = True
        Me.IInLabel.Location = New System.Drawing.Point(262, 125)
        Me.IInLabel.Name = "IInLabel"
        Me.IInLabel.Size = New System.Drawing.Size(46, 13)
        Me.IInLabel.TabIndex = 50
        Me.IInLabel.Text = "IIn (mA):"
        '
        'IOutBox
        '
        Me.IOutBox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.IOutBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.IOutBox.ForeColor = System.Drawing.SystemColors.InfoText
        Me.IOutBox.Location = New System.Drawing.Point(265, 178)
        Me.IOutBox.Name = "IOutBox"
        Me.IOutBox.ReadOnly = True
        Me.IOutBox.Size = New System.Drawing.Size(78, 20)
        Me.IOutBox.TabIndex = 64
        Me.IOutBox.Text = "N/A"
        '
        'CVRadioButton
        '
        Me.CVRadioButton.AutoSize = True
        Me.CVRadioButton.Checked = True
        Me.CVRadioButton.Location = New System.Drawing.Point(125, 259)
        Me.CVRadioButton.Name = "CVRadioButton"
        Me.CVRadioButton.Size = New System.Drawing.Size(185, 17)
        Me.CVRadioButton.TabIndex = 65
        Me.CVRadioButton.TabStop = True
        Me.CVRadioButton.Text = "Constant Voltage (Current Limited)"
        Me.CVRadioButton.UseVisualStyleBackColor = True
        '
        'CCRadioButton
        '
        Me.CCRadioButton.AutoSize = True
        Me.CCRadioButton.Location = New System.Drawing.Point(125, 298)
        Me.CCRadioButton.Name = "CCRadioButton"
        Me.CCRadioButton.Size = New System.Drawing.Size(185, 17)
        Me.CCRadioButton.TabIndex = 66
        Me.CCRadioButton.Text = "Constant Current (Voltage Limited)"
        Me.CCRadioButton.UseVisualStyleBackColor = True
        '
        'OutputEnableDisableButton
        '
        Me.OutputEnableDisableButton.BackColor = System.Drawing.SystemColors.Control
        Me.OutputEnableDisableButton.Enabled = False
        Me.OutputEnableDisableButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OutputEnableDisableButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutputEnableDisableButton.Location = New System.Drawing.Point(12, 324)
        Me.OutputEnableDisableButton.Name = "OutputEnableDisableButton"
        Me.OutputEnableDisableButton.Size = New System.Drawing.Size(100, 25)
        Me.OutputEnableDisableButton.TabIndex = 67
        Me.OutputEnableDisableButton.Text = "Enable"
        Me.OutputEnableDisableButton.UseVisualStyleBackColor = False
        '
        'Project
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 361)
        Me.Controls.Add(Me.OutputEnableDisableButton)
        Me.Controls.Add(Me.CCRadioButton)
        Me.Controls.Add(Me.CVRadioButton)
        Me.Controls.Add(Me.IOutBox)
        Me.Controls.Add(Me.IInBox)
        Me.Controls.Add(Me.VOutBox)
        Me.Controls.Add(Me.VOutLabel)
        Me.Controls.Add(Me.IInLabel)
        Me.Controls.Add(Me.IOutLabel)
        Me.Controls.Add(Me.ISetBox)
        Me.Controls.Add(Me.VSetBox)
        Me.Controls.Add(Me.ISetLabel)
        Me.Controls.Add(Me.VSetLabel)
        Me.Controls.Add(Me.GroupBoxDeviceInformation)
        Me.Controls.Add(Me.GroupBoxUSBCommunication)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "Project"
        Me.Text = "Digital Buck-Boost Converter"
        Me.GroupBoxUSBCommunication.ResumeLayout(False)
        Me.GroupBoxUSBCommunication.PerformLayout()
        CType(Me.USBCommunicationInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxDeviceInformation.ResumeLayout(False)
        Me.GroupBoxDeviceInformation.PerformLayout()
        CType(Me.ISetBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VSetBox, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents USBPollTimeLabel As System.Windows.Forms.Label
    Friend WithEvents DataUpdateButton As System.Windows.Forms.Button
    Friend WithEvents ContinousCommunication As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxDeviceInformation As System.Windows.Forms.GroupBox
    Friend WithEvents MicrocontrollerRevision As System.Windows.Forms.Label
    Friend WithEvents Microcontroller As System.Windows.Forms.Label
    Friend WithEvents BootloaderButton As System.Windows.Forms.Button
    Friend WithEvents LabelSerial As System.Windows.Forms.Label
    Friend WithEvents LabelProduct As System.Windows.Forms.Label
    Friend WithEvents LabelManufacturer As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelOutputDataLength As System.Windows.Forms.Label
    Friend WithEvents LabelInputDataLength As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents ISetBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents VSetBox As System.Windows.Forms.NumericUpDown
    Friend WithEvents ISetLabel As System.Windows.Forms.Label
    Friend WithEvents VSetLabel As System.Windows.Forms.Label
    Friend WithEvents IOutLabel As System.Windows.Forms.Label
    Friend WithEvents IInBox As System.Windows.Forms.TextBox
    Friend WithEvents VOutBox As System.Windows.Forms.TextBox
    Friend WithEvents VOutLabel As System.Windows.Forms.Label
    Friend WithEvents IInLabel As System.Windows.Forms.Label
    Friend WithEvents ReadButton As System.Windows.Forms.Button
    Friend WithEvents ResetButton As System.Windows.Forms.Button
    Friend WithEvents IOutBox As System.Windows.Forms.TextBox
    Friend WithEvents CVRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents CCRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OutputEnableDisableButton As System.Windows.Forms.Button

End Class
