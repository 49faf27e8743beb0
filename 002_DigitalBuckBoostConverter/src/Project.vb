Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Control panel form. It finds the converter over HID, exchanges one output report and one input
''' report per request on a background worker, and mirrors the device's settings and readings into
''' the controls.
''' </summary>
Public Class Project
    ''' <summary>
    ''' These delegates let the worker thread marshal form updates onto the UI thread.
    ''' </summary>
    Delegate Sub UpdateFormIn()
    Delegate Sub UpdateFormOut()

#Region "Form Flags"
    ''' <summary>
    ''' True until the first input report after a connection has been parsed. While it is set,
    ''' writes are read-only and the device ID is captured.
    ''' </summary>
    Dim FirstCommunication As Boolean = True
    Dim FirstSettings As Boolean = True

    Dim DeviceAttached As Boolean = False
    Dim EnterBootloader As Boolean = False
    Dim ReadDevice As Boolean = False
    Dim ResetDevice As Boolean = False
    Dim EnableUSBWrite As Boolean = False
    Dim ContinousUSBWrite As Boolean = False
#End Region

#Region "Device Data"
    'Device Data
    Dim Device As UShort
    Dim Revision As UShort

    'Output Data
    Dim OutputEnable As Byte = 170
    Dim IOutSet As UShort
    Dim VOutDesired As UShort

    'Input Data
    Dim IIn As UShort
    Dim IOut As UShort
    Dim VOut As UShort
#End Region

#Region "Mutex States"
    ''' <summary>
    ''' Guard flags that keep the UI-thread update routines from running re-entrantly.
    ''' </summary>
    Dim FormInRunning As Boolean = False
    Dim FormOutRunning As Boolean = False
#End Region

#Region " Declarations for USB "

    'The name of the HID
    Const VendorID As Integer = &H1234     'The vendor ID in hexadecimal. Use the VID for your device.
    Const ProductID As Integer = &H4       'The product ID in hexadecimal. Use the PID for your device.

    Dim USBInDataLength As Byte          'Use the USBInDataLength for your device.
    Dim USBOutDataLength As Byte         'Use the USBOutDataLength for your device.

    Dim VersionNumber As UShort             'Assigned from device

    'Create a Buffer for reading string descriptors
    Dim StringBuffer As IntPtr              'For the DeviceIOControl method

    'Strings for the string descriptors
    Dim ManufacturerString As String = Nothing
    Dim ProductString As String = Nothing
    Dim SerialString As String = Nothing

    'Create a handle for Device notifications:
    Dim DeviceNotificationHandle As IntPtr ' for receiving device notifications

    'Open a handle to the device
    Dim ExclusiveAccess As Boolean

    'Information used in API calls:
    Dim FileStreamDeviceData As FileStream

    'These strings will be used later for identifying the device
    Dim HIDHandle As Microsoft.Win32.SafeHandles.SafeFileHandle
    Dim HIDUsage As String
    Dim DeviceDetected As Boolean                  'Indicates if the USB device is attached
    Dim DevicePathName As String                   'For information used in API calls.

    Dim TransferInProgress As Boolean = False  'Used to prevent a transfer from starting if one has not returned.
    Dim ConnectionTried As Boolean = False     'Used to prevent disconnection before we ever made a connection

    Dim MyDeviceManagement As New DeviceManagement
    Dim MyHid As New Hid
    Dim HIDGuid As Guid
#End Region

#Region " Forms Initialization "
    Private Sub Project_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim Ex As Exception

        ' This must run after the window handle exists. Me.Handle is the target for the
        ' notifications that arrive in WndProc.
        RegisterDeviceChanges()
        Try
            FindTheHid()
        Catch Ex
            Throw
        End Try
        ' The worker runs for the life of the form, even without a device. It idles until
        ' DeviceAttached and EnableUSBWrite are both set.
        ReadWriteThread.RunWorkerAsync()

        FormStarup()
    End Sub
#End Region

#Region " Detect USB Device Attachment and Removal "

    Private Sub RegisterDeviceChanges()
        'Request to receive a notification when a device is attached or removed.
        'Use Hid to obtain the necessary GUID

        Dim DeviceBroadcastHeader As New DeviceManagement.DEV_BROADCAST_DEVICEINTERFACE
        Dim DeviceBroadcastHeaderPointer As IntPtr = IntPtr.Zero

        Hid.HidD_GetHidGuid(HIDGuid)
        ' Set the parameters in the DEV_BROADCAST_DEVICEINTERFACE structure.

        ' Set the size.
        DeviceBroadcastHeader.dbcc_size = Marshal.SizeOf(DeviceBroadcastHeader)

        ' Request to receive notifications about a class of devices.
        DeviceBroadcastHeader.dbcc_devicetype = DeviceManagement.DBT_DEVTYP_DEVICEINTERFACE

        DeviceBroadcastHeader.dbcc_reserved = 0

        'Specify the interface class to receive.
        DeviceBroadcastHeader.dbcc_classguid = HIDGuid

        ' Allocate memory for the buffer that holds the DEV_BROADCAST_DEVICEINTERFACE structure.

        'Store the structure in the buffer.
        ' This is the handle you'll use in UnregisterDeviceNotification() 
        DeviceBroadcastHeaderPointer = Marshal.AllocHGlobal(Marshal.SizeOf(DeviceBroadcastHeader))

        Marshal.StructureToPtr(DeviceBroadcastHeader, DeviceBroadcastHeaderPointer, False)

        DeviceNotificationHandle = DeviceManagement.RegisterDeviceNotification(Me.Handle, DeviceBroadcastHeaderPointer, DeviceManagement.DEVICE_NOTIFY_WINDOW_HANDLE)

        ' Free the memory allocated previously by AllocHGlobal.

        Marshal.FreeHGlobal(DeviceBroadcastHeaderPointer)
    End Sub

    ''' <summary>
    ''' Watches WM_DEVICECHANGE for arrival and removal before passing every message on to the base
    ''' form.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim Result As Boolean
        Dim Ex As Exception

        Try
            '  Trap and process device attach/removal messages:

            If m.Msg = DeviceManagement.WM_DEVICECHANGE And _
            (m.WParam.ToInt32() = DeviceManagement.DBT_DEVICEREMOVECOMPLETE Or _
             m.WParam.ToInt32() = DeviceManagement.DBT_DEVICEARRIVAL) Then
                '  Device Attached or Removed.

                ' Find out if it's one of the devices this program is looking for. Notify with a function appropriate to whether it's being added or removed.
                If (m.WParam.ToInt32() = DeviceManagement.DBT_DEVICEREMOVECOMPLETE) Then
                    ' A device has been removed.
                    Result = MyDeviceManagement.DeviceNameMatch(m, DevicePathName)

                    ' Only removal of the device at DevicePathName disconnects. Other HIDs are
                    ' ignored.
                    If Result = True Then
                        ' Device removed was the target device: its stream is closed with the handle.
                        DisconnectHID()
                        DeviceDisconnected()
                    End If
                Else
                    ' Any arrival while disconnected triggers a full rescan. Arrivals while
                    ' connected are ignored.
                    If (DeviceDetected = False) Then FindTheHid()
                End If
            End If

            '  Let the base form process the message.

            MyBase.WndProc(m)

        Catch Ex
            Throw
        End Try
    End Sub

    Friend Sub OnDeviceChange(ByVal m As Message)

        Dim Ex As Exception
        Dim Result As Boolean

        Try
            Select Case m.WParam.ToInt32
                Case DeviceManagement.DBT_DEVICEARRIVAL
                    Result = MyDeviceManagement.DeviceNameMatch(m, DevicePathName)
                    If (Result = True) Then DeviceConnected()

                Case DeviceManagement.DBT_DEVICEREMOVECOMPLETE
                    ' Find out if it's one of the devices this program is looking for. Notify with a function appropriate to whether it's being added or removed.
                    Result = MyDeviceManagement.DeviceNameMatch(m, DevicePathName)
                    If (Result = True) Then
                        ' Device removed was the target device.
                        DeviceDetected = False
                        DeviceDisconnected()
                    End If
            End Select

        Catch Ex
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Scans all HIDs for the vendor and product ID, reads descriptors and report lengths, and
    ''' reopens the match for read and write. It updates the form either way and returns whether a
    ''' match was found.
    ''' </summary>
    Private Function FindTheHid() As Boolean
        Dim Results As Boolean
        Dim DevicePathNames(127) As String
        Dim Ex As Exception
        Dim Result As Boolean
        Dim Index As Integer
        Dim InputBuffer() As Byte = Nothing
        Dim OutputBuffer() As Byte = Nothing

        Try
            ' Tells FormClosed that there are handles to clean up.
            ConnectionTried = True
            DeviceDetected = False


            Hid.HidD_GetHidGuid(HIDGuid)

            'Fills an array with the device path names of all attached HIDs.
            Results = MyDeviceManagement.FindDeviceFromGuid(HIDGuid, DevicePathNames)

            'If there is at least one HID, attempt to read the Vendor ID and Product ID
            'of each device until there is a match or all devices have been examined.

            If Results = True Then
                ' Up to 128 paths are examined, and an empty entry ends the list.
                Index = 0

                Do
                    'Get a handle to the device
                    HIDHandle = FileIO.CreateFile(DevicePathNames(Index), 0, FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, IntPtr.Zero, FileIO.OPEN_EXISTING, 0, 0)

                    If (HIDHandle.IsInvalid = False) Then

                        'The returned handle is valid, 
                        'so find out if this is the device we're looking for. 

                        'Set the Size property of DeviceAttributes to the number of bytes in the structure.
                        MyHid.DeviceAttributes.Size = Marshal.SizeOf(MyHid.DeviceAttributes)

                        Result = Hid.HidD_GetAttributes(HIDHandle, MyHid.DeviceAttributes)

                        If (Result = True) Then

                            'Find out if the device matches the one we're looking for.
                            If ((MyHid.DeviceAttributes.VendorID = VendorID) And (MyHid.DeviceAttributes.ProductID = ProductID)) Then
                                'Device detected
                                DeviceDetected = True
                                VersionNumber = MyHid.DeviceAttributes.VersionNumber

                                'Create a Buffer for reading string descriptors
                                StringBuffer = Marshal.AllocHGlobal(126)

                                'Display String Descriptors

                                Result = Hid.HidD_GetManufacturerString(HIDHandle, StringBuffer, 126)
                                If (Result = True) Then
                                    ManufacturerString = Marshal.PtrToStringAuto(StringBuffer)
                                End If
                                Result = Hid.HidD_GetProductString(HIDHandle, StringBuffer, 126)
                                If (Result = True) Then
                                    ProductString = Marshal.PtrToStringAuto(StringBuffer)
                                End If
                                Result = Hid.HidD_GetSerialNumberString(HIDHandle, StringBuffer, 126)
                                If (Result = True) Then
                                    SerialString = Marshal.PtrToStringAuto(StringBuffer)
                                End If
                                Marshal.FreeHGlobal(StringBuffer)

                                ' A VB comparison with Nothing is also True for an empty string,
                                ' so empty descriptors show as "N/A" too.
                                If (ManufacturerString = Nothing) Then
                                    ManufacturerString = "N/A"
                                End If
                                If (ProductString = Nothing) Then
                                    ProductString = "N/A"
                                End If
                                If (SerialString = Nothing) Then
                                    SerialString = "N/A"
                                End If

                                DevicePathName = DevicePathNames(Index)
                                'DevicePathName is used to identify which HIDs are detected.
                            Else
                                DeviceDetected = False
                                HIDHandle.Close()
                                'The device wasn't the one were looking for, so close the handle.
                            End If
                        Else
                            DeviceDetected = False
                            HIDHandle.Close()
                            'There was a problem in retrieving the information, so close the handle.
                        End If
                    End If
                    'Keep looking until we find the device or there are no devices left to examine.

                    Index = Index + 1
                Loop Until ((DevicePathNames(Index) = "") Or (Index = DevicePathNames.Length) Or (DeviceDetected = True))

            End If


            If (DeviceDetected = True) Then

                'Get the preparsed data needed to find out the report lengths.
                MyHid.Capabilities = MyHid.GetDeviceCapabilities(HIDHandle)

                ' Get the HID Usage from the device
                HIDUsage = MyHid.GetHidUsage(MyHid.Capabilities)

                ' These lengths include the report ID byte.
                USBInDataLength = MyHid.Capabilities.InputReportByteLength

                USBOutDataLength = MyHid.Capabilities.OutputReportByteLength

                'Close the handle and reopen it with read/write access. 
                HIDHandle.Close()

                HIDHandle = FileIO.CreateFile(DevicePathName, FileIO.GENERIC_READ Or FileIO.GENERIC_WRITE, FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, IntPtr.Zero, FileIO.OPEN_EXISTING, 0, 0)

                ' An invalid handle here means no stream is created, so the device is reported as
                ' disconnected.
                If (HIDHandle.IsInvalid) Then
                    ' The device is in use by another application.
                    ExclusiveAccess = True
                    DeviceDetected = False
                Else

                    ' Create a buffer for an input report and create a FileStream that can use it.
                    If MyHid.Capabilities.InputReportByteLength > 0 Then
                        Array.Resize(InputBuffer, CType(MyHid.Capabilities.InputReportByteLength, Integer))

                        ' The stream buffer is one input report long, and the handle is used
                        ' synchronously.
                        FileStreamDeviceData = New FileStream(HIDHandle, FileAccess.ReadWrite, InputBuffer.Length, False)
                    End If

                    ' Create a buffer for an output report.

                    If MyHid.Capabilities.OutputReportByteLength > 0 Then
                        Array.Resize(OutputBuffer, CType(MyHid.Capabilities.OutputReportByteLength, Integer))
                    End If

                    'Flush any waiting reports in the input buffer. 
                    MyHid.FlushQueue(HIDHandle)
                End If

            End If

            'Do stuff that needs to get done when a device is connected or removed.

            If (DeviceDetected = True) Then
                DeviceConnected()
            Else
                DeviceDisconnected()
            End If

            Return DeviceDetected

        Catch Ex
            Throw
        End Try
    End Function
#End Region

#Region "USB IO"

    ''' <summary>
    ''' Worker loop that never ends. Each cycle builds and writes one output report, then reads one
    ''' input report. Exceptions are swallowed and the loop continues after the idle wait.
    ''' </summary>
    Private Sub ReadWriteThread_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles ReadWriteThread.DoWork
        Dim InputBuffer() As Byte = Nothing
        Dim OutputBuffer() As Byte = Nothing
        Dim Index As Integer
        Do While True
            Try
                If (DeviceAttached And EnableUSBWrite) Then
                    ' In every mode except continuous, the request is consumed here, so one
                    ' request gives one write and one read. Because it is cleared before the
                    ' transfer, a request made during the transfer causes another cycle.
                    EnableUSBWrite = ContinousUSBWrite

                    ' CShort(True) is -1, so this And keeps the full report length when CanWrite
                    ' is True and gives 0 when False. For example, 65 And -1 = 65 and 65 And 0 =
                    ' 0. A nonzero result counts as True.
                    If (MyHid.Capabilities.OutputReportByteLength And CShort(FileStreamDeviceData.CanWrite)) Then
                        Array.Resize(OutputBuffer, CType(MyHid.Capabilities.OutputReportByteLength, Integer))
                        ' Fills the buffer, blocking while the form's settings are read on the UI
                        ' thread.
                        DeviceWrite(OutputBuffer)
                        FileStreamDeviceData.Write(OutputBuffer, 0, OutputBuffer.Length)
                    End If

                    If (MyHid.Capabilities.InputReportByteLength And CShort(FileStreamDeviceData.CanRead)) Then
                        Array.Resize(InputBuffer, CType(MyHid.Capabilities.InputReportByteLength, Integer))
                        ' Byte 0 is the report ID, and the other bytes start at 0xFF before each
                        ' read.
                        InputBuffer(0) = 0      'First byte is tested for the Reportcode.
                        For Index = 1 To InputBuffer.Length - 1
                            InputBuffer(Index) = 255
                        Next

                        FileStreamDeviceData.Read(InputBuffer, 0, InputBuffer.Length)
                        DeviceReadUpdate(InputBuffer)
                    End If
                Else
                    ' Polls every 5 ms while nothing is requested.
                    System.Threading.Thread.Sleep(5)
                End If
            Catch ex As Exception
                System.Threading.Thread.Sleep(5)
            End Try
        Loop
    End Sub

#End Region

#Region " Disconnect The Device "
    Private Sub DisconnectHID()
        If (FileStreamDeviceData IsNot Nothing) Then FileStreamDeviceData.Close()
        ' Skips a missing or already invalid handle.
        If ((HIDHandle IsNot Nothing) AndAlso (HIDHandle.IsInvalid = False)) Then HIDHandle.Close()
        DeviceDetected = False
    End Sub
#End Region

    Private Sub Project_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Dim Ex As Exception

        FormClose()

        ' FindTheHid always sets this during load.
        If (ConnectionTried = True) Then    'A connection was never tried if FindTheHid was never called
            Try
                ' ----- Device Removed (attempt to disconnect) -----

                Try
                    Call DisconnectHID()

                    MyDeviceManagement.StopReceivingDeviceNotifications(DeviceNotificationHandle)
                    ' -------------------------------------------------
                Catch Ex
                    Throw
                End Try

            Catch Ex
                Throw
            End Try
        End If
    End Sub

#Region " Interface with the Form "

    Sub FormStarup()
    End Sub

    Private Sub FormClose()
    End Sub

    ''' <summary>
    ''' Enables the controls and shows the descriptors. It then requests one exchange, which is
    ''' read-only because FirstCommunication is still set.
    ''' </summary>
    Private Sub DeviceConnected()


        'Enable buttons
        DeviceAttached = True
        BootloaderButton.Enabled = True
        ResetButton.Enabled = True
        ReadButton.Enabled = True

        USBWriteModeSelectionUpdate()

        'Update color
        GroupBoxDeviceInformation.BackColor = Color.DarkGreen

        'Update status variables
        LabelStatus.Text = "Status: Connected"
        ' Report lengths include the report ID byte, so one is subtracted. For example, 65 shows
        ' as 64.
        LabelInputDataLength.Text = "Input Data Length: " & (USBInDataLength - 1).ToString
        LabelOutputDataLength.Text = "Output Data Length: " & (USBOutDataLength - 1).ToString
        ' The high byte is the major number and the low byte is two-digit minor. For example,
        ' 0x0102 shows as "1.02".
        LabelVersion.Text = "Version: " & (VersionNumber \ &H100).ToString & "." & (VersionNumber Mod &H100).ToString("D2")
        LabelManufacturer.Text = "Manufacturer: " & ManufacturerString
        LabelProduct.Text = "Product: " & ProductString
        LabelSerial.Text = "Serial: " & SerialString

        'Enable form controls
        ISetBox.Enabled = True
        VSetBox.Enabled = True
        OutputEnableDisableButton.Enabled = True
        VOutBox.Enabled = True
        IInBox.Enabled = True
        IOutBox.Enabled = True

        'Enable communication
        ReadDevice = True
        EnableUSBWrite = True

    End Sub

    Private Sub DeviceDisconnected()

        DeviceAttached = False

        'Disable buttons
        BootloaderButton.Enabled = False
        ResetButton.Enabled = False
        ReadButton.Enabled = False

        USBWriteModeSelectionUpdate()
        ' The next connection reads the device ID and settings again before any settings are
        ' written.
        FirstCommunication = True

        'Update color
        GroupBoxDeviceInformation.BackColor = Color.DarkRed

        'Update status variables
        Microcontroller.Text = "Microcontroller: N/A"
        MicrocontrollerRevision.Text = "Microcontroller Revision: N/A"

        LabelStatus.Text = "Status: Disconnected"
        LabelInputDataLength.Text = "Input Data Length: N/A"
        LabelOutputDataLength.Text = "Output Data Length: N/A"
        LabelVersion.Text = "Version: N/A"
        LabelManufacturer.Text = "Manufacturer: N/A"
        LabelProduct.Text = "Product: N/A"
        LabelSerial.Text = "Serial: N/A"
        ManufacturerString = "N/A"
        ProductString = "N/A"
        SerialString = "N/A"

        'Disable form controls
        ISetBox.Enabled = False
        VSetBox.Enabled = False
        OutputEnableDisableButton.Enabled = False
        VOutBox.Enabled = False
        IInBox.Enabled = False
        IOutBox.Enabled = False

    End Sub

    Private Sub USBUpdateTimer_Tick(sender As System.Object, e As System.EventArgs) Handles USBUpdateTimer.Tick
        If IntervalCommunication.Checked Then
            ' In interval mode the Read and Send buttons act as a toggle. Ticks request readings
            ' while ReadButton is disabled. After Send is pressed, ticks send settings without
            ' asking for readings.
            If ReadButton.Enabled = False And DataUpdateButton.Enabled = True Then   'Data write needs to happen after read
                ReadDevice = True
            Else
                ReadDevice = False   'If timer has run faster than a read-write cycle then disable input data request
            End If
        End If
        ' Each tick requests exactly one report.
        EnableUSBWrite = True
    End Sub

    ''' <summary>
    ''' Parses one input report on the worker thread. The layout is big-endian word pairs starting
    ''' at byte 1.
    ''' </summary>
    Private Sub DeviceReadUpdate(ByVal USBInData() As Byte)
        'Receive Data Byte Protocol (incoming):
        ' Device[15:4], Revision[3:0]                   -microcontroller id and revision
        ' I_Out_Set[15:8], I_Out_Set[7:0]               -output current setting (mA)
        ' V_Out_Desired[15:8], V_Out_Desired[7:0]       -output voltage setting (mV)
        ' I_In[15:8], I_In[7:0]                         -current input current (mA)
        ' I_Out[15:8], I_Out[7:0]                       -current output current (mA)
        ' V_Out[15:8], V_Out[7:0]                       -current output voltage (mV)


        If (FirstCommunication) Then
            ' Communicating with the device for the first time, so acquire device configuration
            Device = (CType(USBInData(1), UShort) * &H100 + CType(USBInData(2), UShort)) And &HFFF0
            Revision = CType(USBInData(2), UShort) And &HF
        End If

        ' Each reading is two bytes, high byte first. For example, 0x05, 0xDC gives 5 * 256 + 220
        ' = 1500.
        IOutSet = CType(USBInData(3), UShort) * &H100 + CType(USBInData(4), UShort)
        VOutDesired = CType(USBInData(5), UShort) * &H100 + CType(USBInData(6), UShort)
        IIn = CType(USBInData(7), UShort) * &H100 + CType(USBInData(8), UShort)
        IOut = CType(USBInData(9), UShort) * &H100 + CType(USBInData(10), UShort)
        VOut = CType(USBInData(11), UShort) * &H100 + CType(USBInData(12), UShort)

        If (FirstCommunication) Then

            'Check if uninitialized
            If ((IOutSet = 0) Or (VOutDesired = 0)) Then
                OutputEnable = 170
                IOutSet = 0
                VOutDesired = 0
            Else
                OutputEnable = 85
            End If

            FirstCommunication = False
        End If
        'Call routine to update the form's controls with this new data.
        FormOutputUpdate()

    End Sub

    ''' <summary>
    ''' Builds one output report in place. Byte 0 is the report ID, bytes 1 and 2 are the command,
    ''' bytes 3 to 6 are current and voltage high byte first, and byte 7 is the enable flag.
    ''' </summary>
    Private Sub DeviceWrite(ByRef USBOutData() As Byte)
        'Send Data Byte Protocol (outgoing):
        ' requested I_Out[15:8], I_Out[7:0]             -maximum output current (mA) (enabled at the same time as V_Out_Desired and then set to zero when disabled for extra safety)
        ' requested V_Out_Desired[15:8], V_Out_Desired[7:0]   -desired output voltage (mV)


        'Get data from the form's controls for the next USB write.
        FormInputUpdate()

        'fill usb write
        For Index As Integer = 0 To USBOutData.Length - 1
            ' Bytes not set below stay 0xFF.
            USBOutData(Index) = &HFF
        Next
        USBOutData(0) = 0      'First byte is the report code (Not used).

        ' Until the first input report has been parsed, only the read command 0,0 goes out and
        ' bytes 3 to 7 stay 0xFF. This keeps the device's settings from being overwritten before
        ' they are known.
        If (FirstCommunication = False) Then
            ' Only one command goes in each report, in the priority order reset, bootloader, read,
            ' then write settings. A lower-priority flag stays set until a later report carries
            ' it.
            If (ResetDevice) Then
                ' One-shot requests are cleared as soon as a report carries them.
                ResetDevice = False      'Reset is a one time event
                USBOutData(1) = &HAA
                USBOutData(2) = &H55
            ElseIf (EnterBootloader) Then
                EnterBootloader = False
                USBOutData(1) = &HAA
                USBOutData(2) = &H64    'd100 or h64
            ElseIf (ReadDevice) Then
                ReadDevice = False      'Received a request for new output data, now this request has been sent, so it resets to false.
                USBOutData(1) = &H0
                USBOutData(2) = &H0
            Else
                USBOutData(1) = &H55
                USBOutData(2) = &HAA
            End If
            ' Split into high and low bytes. For example, 1500 gives 0x05 and 0xDC.
            USBOutData(3) = CType((IOutSet And &HFF00) >> 8, Byte)
            USBOutData(4) = CType(IOutSet Mod &H100, Byte)
            USBOutData(5) = CType((VOutDesired And &HFF00) >> 8, Byte)
            USBOutData(6) = CType(VOutDesired Mod &H100, Byte)
            USBOutData(7) = OutputEnable
        Else
            'First communication to device - don't change any settings (always read-only);
            USBOutData(1) = &H0
            USBOutData(2) = &H0
        End If
    End Sub

    ''' <summary>
    ''' Applies the selected communication mode to the request flags, the buttons and the timer.
    ''' </summary>
    Private Sub USBWriteModeSelectionUpdate()

        If CommunicationDisabled.Checked Then       'No USB communication.
            EnableUSBWrite = False
            DataUpdateButton.Enabled = False
            USBCommunicationInterval.Enabled = False
            USBUpdateTimer.Enabled = False
            ContinousUSBWrite = False
        ElseIf ManualCommunication.Checked Then     'Get new output data every poll if enabled via the read button.
            EnableUSBWrite = True
            ' In manual mode, Send is only available while a device is attached.
            DataUpdateButton.Enabled = DeviceAttached
            USBCommunicationInterval.Enabled = False
            USBUpdateTimer.Enabled = False
            ContinousUSBWrite = False
        ElseIf IntervalCommunication.Checked Then   'Get new output data every poll if enabled by the read button. Constrain the polling rate USBCommunicationInterval.Value +/- the clock change
            EnableUSBWrite = True
            DataUpdateButton.Enabled = True
            ' Interval mode starts in the reading state of the button toggle.
            ReadButton.Enabled = False
            USBCommunicationInterval.Enabled = True
            ' Convert.ToBoolean on a decimal is False only for 0, so a zero interval is never
            ' assigned. Timer.Interval must be at least 1.
            If Convert.ToBoolean(USBCommunicationInterval.Value) Then USBUpdateTimer.Interval = Convert.ToInt32(USBCommunicationInterval.Value)
            USBUpdateTimer.Enabled = True
            ContinousUSBWrite = False
        ElseIf ContinousCommunication.Checked Then  'Get new output data every poll.
            EnableUSBWrite = True
            DataUpdateButton.Enabled = False
            USBUpdateTimer.Enabled = False
            ' Continuous mode keeps EnableUSBWrite set after every cycle.
            ContinousUSBWrite = True
        End If

    End Sub

    Sub FormInputUpdate()
        ' This is called from the worker thread. Invoke runs it on the UI thread and blocks the
        ' worker until it returns, so the report is built from values read in one pass.
        If Me.InvokeRequired Then
            Dim d As New UpdateFormIn(AddressOf FormInputUpdate)
            Me.Invoke(d)
        Else
            If (FormInRunning = False) Then
                FormInRunning = True

                'Update variables with current settings
                If (OutputEnable = &H55) Then
                    IOutSet = Convert.ToUInt16(ISetBox.Value)
                    VOutDesired = Convert.ToUInt16(VSetBox.Value)
                Else
                    IOutSet = 0
                    VOutDesired = 0
                End If
            End If
            FormInRunning = False
        End If
    End Sub

    Sub FormOutputUpdate()
        If Me.InvokeRequired Then
            Dim d As New UpdateFormOut(AddressOf FormOutputUpdate)
            Me.Invoke(d)
        Else
            If (FormOutRunning = False) Then
                FormOutRunning = True
                Dim DeviceString As String = "N/A"
                ' Unknown IDs show "N/A".
                Select Case (Device)
                    Case &H4700
                        DeviceString = "PIC18LF13K50"
                    Case &H4720
                        DeviceString = "PIC18LF14K50"
                    Case &H4740
                        DeviceString = "PIC18F13K50"
                    Case &H4760
                        DeviceString = "PIC18F14K50"
                End Select
                Microcontroller.Text = "Microcontroller: " & DeviceString
                MicrocontrollerRevision.Text = "Microcontroller Revision: " & Revision.ToString

                'Update variables with current settings
                If (OutputEnable = &H55) Then
                    ' A setting above a box's Maximum shows as the Maximum.
                    ISetBox.Value = Math.Min(IOutSet, ISetBox.Maximum)
                    VSetBox.Value = Math.Min(VOutDesired, VSetBox.Maximum)
                    OutputEnableDisableButton.Text = "Disable"
                Else
                    OutputEnableDisableButton.Text = "Enable"
                End If

                IInBox.Text = IIn.ToString
                IOutBox.Text = IOut.ToString
                VOutBox.Text = VOut.ToString

            End If
            FormOutRunning = False
            FirstSettings = False
        End If
    End Sub


#End Region

#Region " Operate the Form Controls "

    Private Sub CommunicationMethod_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles IntervalCommunication.CheckedChanged, CommunicationDisabled.CheckedChanged, ContinousCommunication.CheckedChanged, ManualCommunication.CheckedChanged
        USBWriteModeSelectionUpdate()
    End Sub

    Private Sub OperatingMode_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CVRadioButton.CheckedChanged, CCRadioButton.CheckedChanged

        If CVRadioButton.Checked Then
            'Constant Voltage (Current Limited)
            IOutSet = Convert.ToUInt16(ISetBox.Maximum)
            VSetLabel.Text = "Voltage (mV):"
            ISetLabel.Text = "Max Current (mA):"
        ElseIf CCRadioButton.Checked Then
            'Constant Current (Voltage Limited)
            VOutDesired = Convert.ToUInt16(VSetBox.Maximum)
            VSetLabel.Text = "Max Voltage (mV):"
            ISetLabel.Text = "Current (mA):"
        End If

        'Request new output data
        EnableUSBWrite = True

    End Sub

    Private Sub USBCommunicationInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USBCommunicationInterval.ValueChanged
        ' This has no guard; the control's Minimum of 1 keeps the interval valid.
        USBUpdateTimer.Interval = Convert.ToInt32(USBCommunicationInterval.Value)
    End Sub

    Private Sub BootloaderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BootloaderButton.Click
        EnterBootloader = True
        EnableUSBWrite = True
    End Sub

    Private Sub ResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        ResetDevice = True
        EnableUSBWrite = True
    End Sub

    Private Sub ReadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadButton.Click
        If IntervalCommunication.Checked Then
            ' In interval mode this only flips the toggle, and the timer performs the reads.
            DataUpdateButton.Enabled = True
            ReadButton.Enabled = False
        Else
            ReadDevice = True
            EnableUSBWrite = True
        End If
    End Sub

    Private Sub OutputEnableDisableButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputEnableDisableButton.Click
        'Toggle Output Enable
        If (OutputEnable = &H55) Then
            OutputEnable = &HAA
            IOutSet = 0
            VOutDesired = 0
        Else
            OutputEnable = &H55
            IOutSet = Convert.ToUInt16(ISetBox.Value)
            VOutDesired = Convert.ToUInt16(VSetBox.Value)
        End If
        ' Reading outranks a settings write in DeviceWrite, so this is cleared to make the next
        ' report carry the new enable state.
        ReadDevice = False
        EnableUSBWrite = True
    End Sub

    Private Sub DataUpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataUpdateButton.Click
        If IntervalCommunication.Checked Then
            DataUpdateButton.Enabled = False
            ReadButton.Enabled = True
        Else
            ' In manual mode this sends settings without setting a read request.
            EnableUSBWrite = True
        End If
    End Sub


    Private Sub OutputEnableDisableButton_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputEnableDisableButton.TextChanged
        If (OutputEnableDisableButton.Text = "Enable") Then

        ElseIf (OutputEnableDisableButton.Text = "Disable") Then

        End If
    End Sub

#End Region

End Class
