' Finds one USB HID board by vendor and product ID, opens a read/write stream to it, and swaps
' fixed-layout reports with it on a background worker while a Windows Forms window shows and edits
' the board's settings. On the UI thread, WndProc reacts to device arrival and removal, FindTheHid
' opens the device, and DeviceConnected or DeviceDisconnected enable or disable the controls.
' Buttons, the timer and the mode radios only set shared flags, which the worker loop polls. In
' each exchange, DeviceWrite pulls control values through FormInputUpdate and packs an output
' report; the reply is read and decoded by DeviceReadUpdate and pushed back to the controls
' through FormOutputUpdate. FindTheHid runs before the worker starts, so the capabilities and the
' stream exist before any exchange is attempted.
Imports System.ComponentModel
Imports DigitalBuckConverter.DeviceManagement
Imports System.Threading
Imports DigitalBuckConverter.FileIO
Imports System.IO
Imports Microsoft.Win32.SafeHandles
Imports System.Windows.Forms
Imports System.Runtime.InteropServices


''' <summary>
''' The form owns the device handle, the stream and every field below; the UI thread and the
''' ReadWriteThread worker both read and write these fields.
''' </summary>
Public Class Project
    Inherits Form

    'Constants
    Const VendorID As Integer = &H1234
    Const ProductID As Integer = &H3

    'Global Variables     
    Dim USBInDataLength As Byte
    Dim USBOutDataLength As Byte
    ''' <summary>
    ''' High byte is the major number and low byte the minor; for example 258 (&amp;H0102) is shown
    ''' as 1.02.
    ''' </summary>
    Dim VersionNumber As UShort
    ''' <summary>
    ''' Holds one 126-byte unmanaged block, reused for the manufacturer, product and serial queries
    ''' and freed right after them.
    ''' </summary>
    Dim StringBuffer As IntPtr
    Dim ManufacturerString As String = Nothing
    Dim ProductString As String = Nothing
    Dim SerialString As String = Nothing
    ''' <summary>
    ''' Returned by RegisterDeviceNotification and handed back to StopReceivingDeviceNotifications
    ''' when the form closes.
    ''' </summary>
    Dim DeviceNotificationHandle As IntPtr
    ''' <summary>
    ''' Set when the read/write open fails after the board was matched.
    ''' </summary>
    Dim ExclusiveAccess As Boolean
    Dim FileStreamDeviceData As FileStream
    Dim HIDHandle As SafeFileHandle
    Dim HIDUsage As String
    Dim DeviceDetected As Boolean
    Dim DevicePathName As String
    Dim TransferInProgress As Boolean = False
    ''' <summary>
    ''' Set by every FindTheHid call; the closing handler releases the device and notifications only
    ''' when it is True.
    ''' </summary>
    Private ConnectionTried As Boolean = False
    Dim MyDeviceManagement As New DeviceManagement
    Dim MyHid As New Hid
    Dim HIDGuid As Guid
    ''' <summary>
    ''' Stays True until the first input report has been decoded. While it is True, DeviceWrite
    ''' sends only command bytes 0,0, so the board's stored values reach the form before any form
    ''' values are sent back. DeviceDisconnected sets it True again.
    ''' </summary>
    Dim FirstCommunication As Boolean = True
    Dim FirstSettings As Boolean = True
    Dim DeviceAttached As Boolean = False
    ''' <summary>
    ''' One-shot command flags set by the buttons and cleared by DeviceWrite when it packs them.
    ''' Reset wins over bootloader, and bootloader wins over read.
    ''' </summary>
    Dim EnterBootloader As Boolean = False
    Dim ReadDevice As Boolean = False
    Dim ResetDevice As Boolean = False
    ''' <summary>
    ''' Requests one exchange. The worker replaces it with ContinousUSBWrite as soon as it starts an
    ''' exchange, so it stays set only in continuous mode.
    ''' </summary>
    Dim EnableUSBWrite As Boolean = False
    Dim ContinousUSBWrite As Boolean = False


    'Data IN variables
    Dim Device As UShort
    Dim Revision As UShort
    'Data IN/OUT variables
    Dim OperatingMode As Byte
    Dim VIncrement As UShort
    Dim VSet As UShort
    Dim VSetMax As UShort
    Dim VSetMin As UShort
    Dim VInADCFactor As UShort
    Dim PGain As Short
    Dim IGain As Short
    Dim DGain As Short
    'Data OUT variables
    Dim VIn As Short
    Dim VOffset As Short
    Dim PWMDuty As UShort
    Dim PWMDutyMax As UShort
    Dim Vdd As UShort
    Dim VRef As UShort

    ''' <summary>
    ''' Guards that stop FormInputUpdate and FormOutputUpdate from running their body again while it
    ''' is already running.
    ''' </summary>
    Dim FormInRunning As Boolean = False
    Dim FormOutRunning As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Used to re-run the form update methods on the UI thread when the worker calls them.
    ''' </summary>
    Public Delegate Sub UpdateFormIn()
    Public Delegate Sub UpdateFormOut()

    ''' <summary>
    ''' Registers for notifications first so a board plugged in later is noticed. It then searches
    ''' for a board, which sets the capabilities and stream the worker uses, and only then starts
    ''' the worker.
    ''' </summary>
    Private Sub Project_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RegisterDeviceChanges()
        Try
            FindTheHid()
        Catch ex As Exception
            Throw
        End Try
        ReadWriteThread.RunWorkerAsync()
        FormStarup()
    End Sub
    ''' <summary>
    ''' Builds a device-interface filter for the HID class GUID and copies it into unmanaged memory.
    ''' It then registers this window's handle, so arrival and removal messages for HID interfaces
    ''' come to WndProc. The copy is freed right after the call.
    ''' </summary>
    Private Sub RegisterDeviceChanges()
        Hid.HidD_GetHidGuid(HIDGuid)
        Dim DeviceBroadcastHeader As New DEV_BROADCAST_DEVICEINTERFACE()
        DeviceBroadcastHeader.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE
        ' dbcc_size must be the marshalled size of the structure.
        DeviceBroadcastHeader.dbcc_size = Marshal.SizeOf(DeviceBroadcastHeader)
        DeviceBroadcastHeader.dbcc_reserved = 0 '(Leave reserved at 0.)
        DeviceBroadcastHeader.dbcc_classguid = HIDGuid
        Dim DeviceBroadcastHeaderPointer As System.IntPtr = IntPtr.Zero '(Not a field of the returned header structure.)
        DeviceBroadcastHeaderPointer = Marshal.AllocHGlobal(Marshal.SizeOf(DeviceBroadcastHeader))
        Marshal.StructureToPtr(DeviceBroadcastHeader, DeviceBroadcastHeaderPointer, False)
        DeviceNotificationHandle = RegisterDeviceNotification(Handle, DeviceBroadcastHeaderPointer, DEVICE_NOTIFY_WINDOW_HANDLE)
        Marshal.FreeHGlobal(DeviceBroadcastHeaderPointer)
    End Sub
    ''' <summary>
    ''' A removal whose path matches the open device closes the stream and handle and resets the UI.
    ''' Any arrival while no board is detected runs a full search again. Every message still goes to
    ''' the base form.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            If (m.Msg = WM_DEVICECHANGE) And _
                ((m.WParam.ToInt32 = DBT_DEVICEARRIVAL) _
                Or (m.WParam.ToInt32 = DBT_DEVICEREMOVECOMPLETE)) Then
                If m.WParam.ToInt32 = DBT_DEVICEREMOVECOMPLETE Then
                    'If WM_DEVICECHANGE then message is DBT_DEVICEARRIVAL or DBT_DEVICEREMOVECOMPLETE.
                    'If DBT_DEVICEREMOVECOMPLETE then device has been disconnected.
                    'Checks whether the removed device is the one in use and if so, disconnects the USB
                    If MyDeviceManagement.DeviceNameMatch(m, DevicePathName) Then
                        'The device was disconnected: its stream is closed with the handle.
                        DisconnectHID()
                        DeviceDisconnected()
                    End If
                Else
                    ' Arrivals are ignored while a board is already in use, so a second matching
                    ' board does not replace the first.
                    If (Not DeviceDetected) Then
                        FindTheHid()
                    End If
                End If
            End If
            ' Let the base form process the message.
            MyBase.WndProc(m)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Only updates the UI state on a matching path; unlike WndProc, it opens and closes nothing.
    ''' </summary>
    Friend Sub OnDeviceChange(ByVal m As Message)
        Try
            If m.WParam.ToInt32 = DBT_DEVICEARRIVAL Then
                If MyDeviceManagement.DeviceNameMatch(m, DevicePathName) Then
                    DeviceConnected()
                End If
            ElseIf (m.WParam.ToInt32 = DBT_DEVICEREMOVECOMPLETE) Then
                If MyDeviceManagement.DeviceNameMatch(m, DevicePathName) Then
                    DeviceDetected = False
                    DeviceDisconnected()
                End If
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Enumerates HID interface paths into a 128-slot array. It opens each path with no access,
    ''' only to query attributes and strings, and keeps the first one whose vendor and product IDs
    ''' match. It then reopens that path for reading and writing, builds the stream and updates the
    ''' UI. Returns whether a usable board was found.
    ''' </summary>
    Private Function FindTheHid() As Boolean
        Dim DeviceFound As Boolean
        Dim Devices(0 To 127) As String
        Dim MemberIndex As Int32
        Dim ReadBufferArray() As Byte = Nothing
        Dim WriteBufferArray() As Byte = Nothing
        Try
            ConnectionTried = True
            DeviceDetected = False
            Hid.HidD_GetHidGuid(HIDGuid)
            DeviceFound = MyDeviceManagement.FindDeviceFromGuid(HIDGuid, Devices)
            If DeviceFound Then
                MemberIndex = 0
                Do
                    HIDHandle = FileIO.CreateFile(Devices(MemberIndex), _
                    0, _
                    FileIO.FILE_SHARE_READ Or _
                    FileIO.FILE_SHARE_WRITE, _
                    IntPtr.Zero, _
                    FileIO.OPEN_EXISTING, _
                    0, _
                    0)
                    If Not (HIDHandle.IsInvalid) Then
                        ' The attributes Size must be filled in before HidD_GetAttributes will
                        ' accept the structure.
                        MyHid.DeviceAttributes.Size = Marshal.SizeOf(MyHid.DeviceAttributes)
                        If (Hid.HidD_GetAttributes(HIDHandle, MyHid.DeviceAttributes)) Then
                            If (MyHid.DeviceAttributes.VendorID = VendorID) And (MyHid.DeviceAttributes.ProductID = ProductID) Then
                                DeviceDetected = True
                                VersionNumber = MyHid.DeviceAttributes.VersionNumber
                                StringBuffer = Marshal.AllocHGlobal(126)
                                If (Hid.HidD_GetManufacturerString(HIDHandle, StringBuffer, 126)) Then
                                    ManufacturerString = Marshal.PtrToStringAuto(StringBuffer)
                                End If
                                If (Hid.HidD_GetProductString(HIDHandle, StringBuffer, 126)) Then
                                    ProductString = Marshal.PtrToStringAuto(StringBuffer)
                                End If
                                If (Hid.HidD_GetSerialNumberString(HIDHandle, StringBuffer, 126)) Then
                                    SerialString = Marshal.PtrToStringAuto(StringBuffer)
                                End If
                                Marshal.FreeHGlobal(StringBuffer)
                                ' A failed string query leaves the field as it was, and an unset
                                ' field is shown as N/A.
                                If ManufacturerString = Nothing Then
                                    ManufacturerString = "N/A"
                                End If
                                If ProductString = Nothing Then
                                    ProductString = "N/A"
                                End If
                                If SerialString = Nothing Then
                                    SerialString = "N/A"
                                End If
                                DevicePathName = Devices(MemberIndex)
                            Else
                                DeviceDetected = False
                                HIDHandle.Close()
                            End If
                        Else
                            DeviceDetected = False
                            HIDHandle.Close()
                        End If
                    End If
                    ' The loop ends at the first empty path slot or on a match; the matching
                    ' handle is left open for the capability query.
                    MemberIndex = MemberIndex + 1
                Loop Until ((Devices(MemberIndex) = Nothing) Or (MemberIndex = Devices.Length) Or (DeviceDetected = True))
            End If
            If DeviceDetected Then
                ' Capabilities are read through the query handle before it is closed; they fix the
                ' report sizes used by the worker.
                MyHid.Capabilities = MyHid.GetDeviceCapabilities(HIDHandle)
                HIDUsage = MyHid.GetHidUsage(MyHid.Capabilities)
                USBInDataLength = MyHid.Capabilities.InputReportByteLength
                USBOutDataLength = MyHid.Capabilities.OutputReportByteLength
                HIDHandle.Close()
                ' Reopened with read and write access for the report exchanges, after the query
                ' handle is closed.
                HIDHandle = FileIO.CreateFile(DevicePathName, _
                FileIO.GENERIC_READ Or FileIO.GENERIC_WRITE, _
                FileIO.FILE_SHARE_READ Or FileIO.FILE_SHARE_WRITE, _
                IntPtr.Zero, _
                FileIO.OPEN_EXISTING, _
                0, _
                0)
                'Flush any waiting reports in the input buffer.
                If HIDHandle.IsInvalid Then
                    ' Another program holds the board, so it cannot be used and shows as
                    ' disconnected.
                    ExclusiveAccess = True
                    DeviceDetected = False
                Else
                    ' The stream is created only when the board has an input report, with a buffer
                    ' one report long; ReadBufferArray is used only for that length.
                    If MyHid.Capabilities.InputReportByteLength > 0 Then
                        ReDim Preserve ReadBufferArray(MyHid.Capabilities.InputReportByteLength - 1)
                        FileStreamDeviceData = New FileStream(HIDHandle, FileAccess.ReadWrite, ReadBufferArray.Length, False)
                    End If
                    If MyHid.Capabilities.OutputReportByteLength > 0 Then
                        ReDim Preserve WriteBufferArray(MyHid.Capabilities.OutputReportByteLength - 1)
                    End If
                    ' Discards reports already queued by the driver, so the first read returns a
                    ' fresh report.
                    MyHid.FlushQueue(HIDHandle)
                End If
            End If
            ' Runs on the UI thread here, since FindTheHid is called from Load and WndProc.
            If DeviceDetected Then
                DeviceConnected()
            Else
                DeviceDisconnected()
            End If
            Return DeviceDetected
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Endless worker loop. When the board is attached and an exchange is requested, it writes one
    ''' output report and then reads one input report; otherwise it sleeps 5 ms.
    ''' </summary>
    Private Sub ReadWriteThread_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles ReadWriteThread.DoWork
        Dim USBInDataArray() As Byte = Nothing
        Dim USBOutDataArray() As Byte = Nothing
        Dim i As Integer

        Do While True
            ' Any exception in an exchange is discarded and the loop keeps running after the idle
            ' wait; the worker never returns.
            Try
                If DeviceAttached And EnableUSBWrite Then
                    ' Clears the request after one exchange unless continuous mode is on.
                    EnableUSBWrite = ContinousUSBWrite
                    ' The length is ANDed bitwise with the Boolean, where True is -1, so the test
                    ' passes when the length is nonzero and the stream can write; for example 65
                    ' And -1 gives 65.
                    If (MyHid.Capabilities.OutputReportByteLength And FileStreamDeviceData.CanWrite) Then
                        ReDim Preserve USBOutDataArray(0 To MyHid.Capabilities.OutputReportByteLength - 1)
                        DeviceWrite(USBOutDataArray)
                        FileStreamDeviceData.Write(USBOutDataArray, 0, USBOutDataArray.Length)
                    End If
                    If (MyHid.Capabilities.InputReportByteLength And FileStreamDeviceData.CanRead) Then
                        ReDim Preserve USBInDataArray(0 To MyHid.Capabilities.InputReportByteLength - 1)
                        ' Byte 0 is the report ID and the rest is prefilled with 255 before the
                        ' read overwrites it.
                        USBInDataArray(0) = 0
                        For i = 1 To USBInDataArray.Length - 1
                            USBInDataArray(i) = 255
                        Next
                        FileStreamDeviceData.Read(USBInDataArray, 0, USBInDataArray.Length)
                        ' Decoding runs on the worker; only the control update inside it is
                        ' marshalled to the UI thread.
                        DeviceReadUpdate(USBInDataArray)
                    End If
                Else
                    Thread.Sleep(5)
                End If
            Catch ex As Exception
                ' After DisconnectHID has closed the stream, the next Write or Read throws and
                ' ends up here.
                Thread.Sleep(5)
            End Try
        Loop
    End Sub
    ''' <summary>
    ''' Closes the stream before its handle and clears DeviceDetected, so the next arrival message
    ''' starts a new search.
    ''' </summary>
    Private Sub DisconnectHID()
        If FileStreamDeviceData IsNot Nothing Then
            FileStreamDeviceData.Close()
        End If
        If (HIDHandle IsNot Nothing) AndAlso Not (HIDHandle.IsInvalid) Then
            HIDHandle.Close()
        End If
        DeviceDetected = False
    End Sub
    ''' <summary>
    ''' Releases the device and the notification registration only if a connection was ever
    ''' attempted.
    ''' </summary>
    Private Sub Project_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FormClose()
        If ConnectionTried Then
            Try
                Try
                    DisconnectHID()
                    MyDeviceManagement.StopReceivingDeviceNotifications(DeviceNotificationHandle)
                Catch ex As Exception
                    Throw
                End Try
            Catch ex As Exception
                Throw
            End Try
        End If
    End Sub

    Public Sub FormStarup()

    End Sub
    Private Sub FormClose()

    End Sub
    ''' <summary>
    ''' DeviceAttached is set before USBWriteModeSelectionUpdate runs, so in manual mode the update
    ''' button is enabled. Setting it also lets the worker start exchanging.
    ''' </summary>
    Private Sub DeviceConnected()
        DeviceAttached = True
        BootloaderButton.Enabled = True
        ResetButton.Enabled = True
        ReadButton.Enabled = True
        USBWriteModeSelectionUpdate()
        GroupBoxDeviceInformation.BackColor = Color.DarkGreen
        LabelStatus.Text = "Status: Connected"
        LabelInputDataLength.Text = "Input Data Length: " + (USBInDataLength - 1).ToString
        LabelOutputDataLength.Text = "Output Data Length: " + (USBOutDataLength - 1).ToString
        ' Integer division and Mod split the version, and D2 pads the minor part; 258 shows as
        ' 1.02.
        LabelVersion.Text = "Version: " + (VersionNumber \ 256).ToString + "." + (VersionNumber Mod 256).ToString("D2")
        LabelManufacturer.Text = "Manufacturer: " + ManufacturerString
        LabelProduct.Text = "Product: " + ProductString
        LabelSerial.Text = "Serial: " + SerialString
        VIncrementBox.Enabled = True
        VOffsetBox.Enabled = True
        VInADCFactorBox.Enabled = True
        VSetMaxBox.Enabled = True
        VSetMinBox.Enabled = True
        VSetBox.Enabled = True
        PGainBox.Enabled = True
        IGainBox.Enabled = True
        DGainBox.Enabled = True
        VInBox.Enabled = True
        PWMDutyBox.Enabled = True
        VRefBox.Enabled = True

    End Sub
    ''' <summary>
    ''' Clearing DeviceAttached stops the worker's exchanges, and FirstCommunication is set again so
    ''' the next connection starts by reading the board's settings.
    ''' </summary>
    Private Sub DeviceDisconnected()
        DeviceAttached = False
        BootloaderButton.Enabled = False
        ResetButton.Enabled = False
        ReadButton.Enabled = False
        USBWriteModeSelectionUpdate()
        FirstCommunication = True
        GroupBoxDeviceInformation.BackColor = Color.DarkRed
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
        VddLabel.Text = "Vdd: N/A"

        VIncrementBox.Enabled = False
        VOffsetBox.Enabled = False
        VInADCFactorBox.Enabled = False
        VSetMaxBox.Enabled = False
        VSetMinBox.Enabled = False
        VSetBox.Enabled = False
        PGainBox.Enabled = False
        IGainBox.Enabled = False
        DGainBox.Enabled = False
        VInBox.Enabled = False
        PWMDutyBox.Enabled = False
        VRefBox.Enabled = False
    End Sub
    ''' <summary>
    ''' In interval mode, each tick requests one exchange.
    ''' </summary>
    Private Sub USBUpdateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USBUpdateTimer.Tick
        EnableUSBWrite = True
    End Sub
    ''' <summary>
    ''' Decodes one input report. Byte 0 is the report ID, bytes 1-2 hold the part ID and revision,
    ''' bytes 3-30 are big-endian 16-bit fields and byte 31 is the operating mode. The report must
    ''' be at least 32 bytes long.
    ''' </summary>
    Private Sub DeviceReadUpdate(ByVal USBInData() As Byte)
        If FirstCommunication Then
            ' And binds after +, so the 16-bit value is masked as a whole: bytes &H47,&H63 give
            ' Device &H4760 and Revision 3.
            Device = USBInData(1) * 256 + USBInData(2) And &HFFF0
            Revision = USBInData(2) And &HF
        End If
        ' Unsigned fields are high byte times 256 plus low byte; bytes 12,228 give 3300.
        VIncrement = USBInData(3) * 256 + USBInData(4)
        ' Signed fields shift a Short, which wraps without an overflow error: bytes &HFF,&H38 give
        ' &HFF00 Or &H38, which is -200.
        VOffset = CShort(USBInData(5)) << 8 Or USBInData(6)
        VInADCFactor = USBInData(7) * 256 + USBInData(8)
        VSetMax = USBInData(9) * 256 + USBInData(10)
        VSetMin = USBInData(11) * 256 + USBInData(12)
        VSet = USBInData(13) * 256 + USBInData(14)
        PGain = CShort(USBInData(15)) << 8 Or USBInData(16)
        IGain = CShort(USBInData(17)) << 8 Or USBInData(18)
        DGain = CShort(USBInData(19)) << 8 Or USBInData(20)
        PWMDuty = USBInData(21) * 256 + USBInData(22)
        Vdd = USBInData(23) * 256 + USBInData(24)
        VIn = CShort(USBInData(25)) << 8 Or USBInData(26)
        VRef = USBInData(27) * 256 + USBInData(28)
        PWMDutyMax = USBInData(29) * 256 + USBInData(30)
        OperatingMode = USBInData(31)
        ' Cleared only after a full decode, so later writes carry the form's settings.
        If FirstCommunication Then
            FirstCommunication = False
        End If
        FormOutputUpdate()
    End Sub
    ''' <summary>
    ''' Packs one output report in place. It first pulls the control values, then sets every byte to
    ''' 255, byte 0 to report ID 0 and bytes 1-2 to a command. Settings go into bytes 3-20 and the
    ''' mode into byte 31, while bytes 21-30 stay 255. The array must be at least 32 bytes long.
    ''' </summary>
    Private Sub DeviceWrite(ByRef USBOutData() As Byte)
        FormInputUpdate()
        For i As Integer = 0 To USBOutData.Length - 1
            USBOutData(i) = 255
        Next
        USBOutData(0) = 0
        ' Before the first decode, only command 0,0 is sent, with every other byte left at 255.
        If FirstCommunication = False Then
            If ResetDevice Then
                ResetDevice = False
                USBOutData(1) = &HAA
                USBOutData(2) = &H55
            ElseIf EnterBootloader Then
                EnterBootloader = False
                USBOutData(1) = &HAA
                USBOutData(2) = &H64
            ElseIf ReadDevice Then
                ReadDevice = False
                USBOutData(1) = &H0
                USBOutData(2) = &H0
            Else
                USBOutData(1) = &HAA
                USBOutData(2) = &HAA
            End If
            ' High byte by shift and low byte by Mod 256; 3300 gives 12 and 228.
            USBOutData(3) = VIncrement >> 8
            USBOutData(4) = VIncrement Mod 256
            ' Masking with &HFF keeps each byte in range for a negative value: -200 gives 255 and
            ' 56 (&H38).
            USBOutData(5) = (VOffset >> 8) And &HFF
            USBOutData(6) = VOffset And &HFF
            USBOutData(7) = VInADCFactor >> 8
            USBOutData(8) = VInADCFactor Mod 256
            USBOutData(9) = VSetMax >> 8
            USBOutData(10) = VSetMax Mod 256
            USBOutData(11) = VSetMin >> 8
            USBOutData(12) = VSetMin Mod 256
            USBOutData(13) = VSet >> 8
            USBOutData(14) = VSet Mod 256
            USBOutData(15) = (PGain >> 8) And &HFF
            USBOutData(16) = PGain And &HFF
            USBOutData(17) = (IGain >> 8) And &HFF
            USBOutData(18) = IGain And &HFF
            USBOutData(19) = (DGain >> 8) And &HFF
            USBOutData(20) = DGain And &HFF
            USBOutData(31) = OperatingMode
        Else
            USBOutData(1) = &H0
            USBOutData(2) = &H0
        End If

    End Sub
    ''' <summary>
    ''' Applies the selected communication mode. Disabled stops all requests. Manual requests one
    ''' exchange now and enables the button only when the board is attached. Interval starts the
    ''' timer. Continuous sets ContinousUSBWrite so the worker keeps the request flag set.
    ''' </summary>
    Private Sub USBWriteModeSelectionUpdate()
        If CommunicationDisabled.Checked Then
            EnableUSBWrite = False
            DataUpdateButton.Enabled = False
            USBCommunicationInterval.Enabled = False
            USBUpdateTimer.Enabled = False
            ContinousUSBWrite = False
        ElseIf ManualCommunication.Checked Then
            EnableUSBWrite = True
            DataUpdateButton.Enabled = DeviceAttached
            USBCommunicationInterval.Enabled = False
            USBUpdateTimer.Enabled = False
            ContinousUSBWrite = False
        ElseIf IntervalCommunication.Checked Then
            EnableUSBWrite = True
            DataUpdateButton.Enabled = False
            USBCommunicationInterval.Enabled = True
            ' The interval is changed only when the box is nonzero, because a Forms timer rejects
            ' an interval of 0.
            If CBool(USBCommunicationInterval.Value) Then
                USBUpdateTimer.Interval = USBCommunicationInterval.Value
            End If
            USBUpdateTimer.Enabled = True
            ContinousUSBWrite = False
        ElseIf ContinousCommunication.Checked Then
            EnableUSBWrite = True
            DataUpdateButton.Enabled = False
            USBUpdateTimer.Enabled = False
            ContinousUSBWrite = True
        End If
    End Sub

    ''' <summary>
    ''' When the worker calls this, Invoke blocks it until the UI thread has copied the control
    ''' values into the fields, so DeviceWrite packs current values. The guard is cleared at the end
    ''' in every case.
    ''' </summary>
    Public Sub FormInputUpdate()
        If Me.InvokeRequired Then
            Dim d As New UpdateFormIn(AddressOf FormInputUpdate)
            Me.Invoke(d)
            Return
        End If
        If Not FormInRunning Then
            FormInRunning = True
            VIncrement = CUShort(VIncrementBox.Value)
            VOffset = CShort(VOffsetBox.Value)
            VInADCFactor = CUShort(VInADCFactorBox.Value)
            VSetMax = CUShort(VSetMaxBox.Value)
            VSetMin = CUShort(VSetMinBox.Value)
            VSet = CUShort(VSetBox.Value)
            PGain = CShort(PGainBox.Value)
            IGain = CShort(IGainBox.Value)
            DGain = CShort(DGainBox.Value)
            ' If no mode radio is checked, OperatingMode keeps its last value.
            If NormalModeRadioButton.Checked Then
                OperatingMode = 0
            ElseIf IncrementModeRadioButton.Checked Then
                OperatingMode = 10
            ElseIf PIDModeRadioButton.Checked Then
                OperatingMode = 20
            End If
        End If
        FormInRunning = False
    End Sub
    ''' <summary>
    ''' Shows the decoded values on the UI thread; if called from the worker, Invoke runs it there
    ''' and waits. A part ID that is not listed shows as N/A.
    ''' </summary>
    Public Sub FormOutputUpdate()
        If Me.InvokeRequired Then
            Dim d As New UpdateFormOut(AddressOf FormOutputUpdate)
            Me.Invoke(d)
            Return
        End If
        If Not FormOutRunning Then
            FormOutRunning = True
            Dim PartName As String = "N/A"
            Select Case Device
                Case &H4700
                    PartName = "PIC18LF13K50"
                Case &H4720
                    PartName = "PIC18LF14K50"
                Case &H4740
                    PartName = "PIC18F13K50"
                Case &H4760
                    PartName = "PIC18F14K50"
            End Select
            Microcontroller.Text = "Microcontroller: " + PartName
            MicrocontrollerRevision.Text = "Microcontroller Revision: " + Revision.ToString
            VddLabel.Text = "Vdd: " + Vdd.ToString + " mV"
            ' A value outside a box's Minimum or Maximum makes the Value setter throw, and Invoke
            ' passes that exception back to the worker's catch.
            VIncrementBox.Value = VIncrement
            VOffsetBox.Value = VOffset
            VInADCFactorBox.Value = VInADCFactor
            VSetMaxBox.Value = VSetMax
            VSetMinBox.Value = VSetMin
            VSetBox.Value = VSet
            PGainBox.Value = PGain
            IGainBox.Value = IGain
            DGainBox.Value = DGain
            ' The three voltage setpoint boxes step by the board's own increment.
            VSetBox.Increment = VIncrement
            VSetMinBox.Increment = VIncrement
            VSetMaxBox.Increment = VIncrement
            ' Percentage of the maximum duty; 512 of 1023 shows as 50.05.
            PWMDutyBox.Text = (100.0 * PWMDuty / PWMDutyMax).ToString("F2")
            VInBox.Text = VIn.ToString
            VRefBox.Text = VRef.ToString
            ' Checking a different radio raises CheckedChanged, which runs DataUpdateButton_Click
            ' and requests another exchange.
            If OperatingMode = 0 Then
                NormalModeRadioButton.Checked = True
            ElseIf OperatingMode = 10 Then
                IncrementModeRadioButton.Checked = True
            ElseIf OperatingMode = 20 Then
                PIDModeRadioButton.Checked = True
            End If

        End If
        FormOutRunning = False
        FirstSettings = False
    End Sub

    ''' <summary>
    ''' Runs for the radio being unchecked as well as the one being checked; both calls read the
    ''' same final state.
    ''' </summary>
    Private Sub CommunicationMethod_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommunicationDisabled.CheckedChanged, ManualCommunication.CheckedChanged, IntervalCommunication.CheckedChanged, ContinousCommunication.CheckedChanged
        USBWriteModeSelectionUpdate()
    End Sub

    ''' <summary>
    ''' Changing the mode radio requests a write just as the button does.
    ''' </summary>
    Private Sub DataUpdateButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataUpdateButton.Click, NormalModeRadioButton.CheckedChanged, IncrementModeRadioButton.CheckedChanged, PIDModeRadioButton.CheckedChanged
        EnableUSBWrite = True
    End Sub

    ''' <summary>
    ''' Keeps the timer period in step with the box, in milliseconds.
    ''' </summary>
    Private Sub USBCommunicationInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles USBCommunicationInterval.ValueChanged
        USBUpdateTimer.Interval = USBCommunicationInterval.Value
    End Sub

    ''' <summary>
    ''' The flag is packed only after the first report has been decoded; until then, DeviceWrite
    ''' sends command 0,0.
    ''' </summary>
    Private Sub BootloaderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BootloaderButton.Click
        EnterBootloader = True
        EnableUSBWrite = True
    End Sub

    ''' <summary>
    ''' Same one-shot pattern; in DeviceWrite, reset takes priority over any other pending command.
    ''' </summary>
    Private Sub ResetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetButton.Click
        ResetDevice = True
        EnableUSBWrite = True
    End Sub

    ''' <summary>
    ''' Requests command 0,0, which returns the board's values without sending the form's settings
    ''' as a command.
    ''' </summary>
    Private Sub ReadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReadButton.Click
        ReadDevice = True
        EnableUSBWrite = True
    End Sub
End Class
