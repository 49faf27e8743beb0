Imports System.Runtime.InteropServices

''' <summary>
''' Finds the device interfaces of a class through setupapi.dll, and registers a window for the
''' WM_DEVICECHANGE notifications of their arrival and removal through user32.dll.
''' </summary>
Public Class DeviceManagement
    Public Const WM_DEVICECHANGE As Int32 = &H219
    Public Const DBT_DEVICEARRIVAL As Int32 = &H8000
    Public Const DBT_DEVICEREMOVECOMPLETE As Int32 = &H8004
    Public Const DBT_DEVTYP_DEVICEINTERFACE As Int32 = 5
    Public Const DEVICE_NOTIFY_WINDOW_HANDLE As Int32 = 0
    Const DIGCF_PRESENT As Int32 = &H2
    Const DIGCF_DEVICEINTERFACE As Int32 = &H10

    ''' <summary>
    ''' A broadcast's device name starts after the size, type, reserved word and class GUID.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure DEV_BROADCAST_DEVICEINTERFACE
        Public dbcc_size As Int32
        Public dbcc_devicetype As Int32
        Public dbcc_reserved As Int32
        Public dbcc_classguid As Guid
        Public dbcc_name As Int16
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SP_DEVICE_INTERFACE_DATA
        Public cbSize As Int32
        Public InterfaceClassGuid As Guid
        Public Flags As Int32
        Public Reserved As IntPtr
    End Structure

    Public Declare Auto Function RegisterDeviceNotification Lib "user32.dll" (ByVal hRecipient As IntPtr, ByVal NotificationFilter As IntPtr, ByVal Flags As Int32) As IntPtr
    Public Declare Function UnregisterDeviceNotification Lib "user32.dll" (ByVal Handle As IntPtr) As Boolean
    Public Declare Auto Function SetupDiGetClassDevs Lib "setupapi.dll" (ByRef ClassGuid As Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Int32) As IntPtr
    Public Declare Function SetupDiEnumDeviceInterfaces Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByVal DeviceInfoData As IntPtr, ByRef InterfaceClassGuid As Guid, ByVal MemberIndex As Int32, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean
    Public Declare Auto Function SetupDiGetDeviceInterfaceDetail Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, ByVal DeviceInterfaceDetailData As IntPtr, ByVal DeviceInterfaceDetailDataSize As Int32, ByRef RequiredSize As Int32, ByVal DeviceInfoData As IntPtr) As Boolean
    Public Declare Function SetupDiDestroyDeviceInfoList Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr) As Boolean

    ''' <summary>
    ''' Fills DevicePathName with the path of every present interface of the class, in order, and
    ''' returns whether there was any.
    ''' </summary>
    Public Function FindDeviceFromGuid(ByVal MyGuid As Guid, ByRef DevicePathName() As String) As Boolean
        Dim DeviceInfoSet As IntPtr = SetupDiGetClassDevs(MyGuid, IntPtr.Zero, IntPtr.Zero, DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE)
        Dim MemberIndex As Int32 = 0
        Dim InterfaceData As New SP_DEVICE_INTERFACE_DATA
        InterfaceData.cbSize = Marshal.SizeOf(InterfaceData)
        Do While MemberIndex < DevicePathName.Length AndAlso SetupDiEnumDeviceInterfaces(DeviceInfoSet, IntPtr.Zero, MyGuid, MemberIndex, InterfaceData)
            ' The first call only asks for the size of the detail structure.
            Dim BufferSize As Int32 = 0
            SetupDiGetDeviceInterfaceDetail(DeviceInfoSet, InterfaceData, IntPtr.Zero, 0, BufferSize, IntPtr.Zero)
            Dim DetailData As IntPtr = Marshal.AllocHGlobal(BufferSize)
            ' cbSize is the size of the fixed part: 8 on 64-bit Windows, 4 plus one character on
            ' 32-bit. The path follows the 4-byte cbSize.
            Marshal.WriteInt32(DetailData, If(IntPtr.Size = 8, 8, 4 + Marshal.SystemDefaultCharSize))
            If SetupDiGetDeviceInterfaceDetail(DeviceInfoSet, InterfaceData, DetailData, BufferSize, BufferSize, IntPtr.Zero) Then
                DevicePathName(MemberIndex) = Marshal.PtrToStringAuto(New IntPtr(DetailData.ToInt64 + 4))
            End If
            Marshal.FreeHGlobal(DetailData)
            MemberIndex = MemberIndex + 1
        Loop
        SetupDiDestroyDeviceInfoList(DeviceInfoSet)
        Return MemberIndex > 0
    End Function

    ''' <summary>
    ''' Whether a WM_DEVICECHANGE message's device-interface broadcast names MyDevicePathName,
    ''' case aside.
    ''' </summary>
    Public Function DeviceNameMatch(ByVal m As Message, ByVal MyDevicePathName As String) As Boolean
        If m.LParam = IntPtr.Zero OrElse Marshal.ReadInt32(m.LParam, 4) <> DBT_DEVTYP_DEVICEINTERFACE Then
            Return False
        End If
        Dim DeviceName As String = Marshal.PtrToStringAuto(New IntPtr(m.LParam.ToInt64 + 28))
        Return String.Compare(DeviceName, MyDevicePathName, True) = 0
    End Function

    Public Sub StopReceivingDeviceNotifications(ByVal DeviceNotificationHandle As IntPtr)
        UnregisterDeviceNotification(DeviceNotificationHandle)
    End Sub
End Class
