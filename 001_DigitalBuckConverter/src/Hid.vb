Imports System.Runtime.InteropServices
Imports Microsoft.Win32.SafeHandles

''' <summary>
''' The hid.dll calls that identify a HID and give its report lengths, plus the attributes and
''' capabilities of the device last queried.
''' </summary>
Public Class Hid
    ''' <summary>
    ''' The field order and types must match the native attributes structure, since it is marshalled
    ''' field by field; the caller sets Size to the structure's marshalled size before
    ''' HidD_GetAttributes fills the rest.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure HIDD_ATTRIBUTES
        Public Size As Int32
        Public VendorID As UInt16
        Public ProductID As UInt16
        Public VersionNumber As UInt16
    End Structure

    ''' <summary>
    ''' Report lengths include the report ID byte.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure HIDP_CAPS
        Public Usage As Int16
        Public UsagePage As Int16
        Public InputReportByteLength As Int16
        Public OutputReportByteLength As Int16
        Public FeatureReportByteLength As Int16
        ''' <summary>
        ''' The 17 reserved shorts sit between the report lengths and the counts; SizeConst must
        ''' stay 17 or every count after it reads from the wrong offset.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=17)> Public Reserved() As Int16
        Public NumberLinkCollectionNodes As Int16
        Public NumberInputButtonCaps As Int16
        Public NumberInputValueCaps As Int16
        Public NumberInputDataIndices As Int16
        Public NumberOutputButtonCaps As Int16
        Public NumberOutputValueCaps As Int16
        Public NumberOutputDataIndices As Int16
        Public NumberFeatureButtonCaps As Int16
        Public NumberFeatureValueCaps As Int16
        Public NumberFeatureDataIndices As Int16
    End Structure

    Public DeviceAttributes As HIDD_ATTRIBUTES
    Public Capabilities As HIDP_CAPS

    ' hid.dll's HidD_ calls return a one-byte BOOLEAN.
    Public Declare Sub HidD_GetHidGuid Lib "hid.dll" (ByRef HidGuid As Guid)
    Public Declare Function HidD_GetAttributes Lib "hid.dll" (ByVal HidDeviceObject As SafeFileHandle, ByRef Attributes As HIDD_ATTRIBUTES) As <MarshalAs(UnmanagedType.U1)> Boolean
    Public Declare Function HidD_GetManufacturerString Lib "hid.dll" (ByVal HidDeviceObject As SafeFileHandle, ByVal Buffer As IntPtr, ByVal BufferLength As Int32) As <MarshalAs(UnmanagedType.U1)> Boolean
    Public Declare Function HidD_GetProductString Lib "hid.dll" (ByVal HidDeviceObject As SafeFileHandle, ByVal Buffer As IntPtr, ByVal BufferLength As Int32) As <MarshalAs(UnmanagedType.U1)> Boolean
    Public Declare Function HidD_GetSerialNumberString Lib "hid.dll" (ByVal HidDeviceObject As SafeFileHandle, ByVal Buffer As IntPtr, ByVal BufferLength As Int32) As <MarshalAs(UnmanagedType.U1)> Boolean
    ''' <summary>
    ''' hid.dll allocates the preparsed data behind this pointer, and only HidD_FreePreparsedData
    ''' releases it.
    ''' </summary>
    Public Declare Function HidD_GetPreparsedData Lib "hid.dll" (ByVal HidDeviceObject As SafeFileHandle, ByRef PreparsedData As IntPtr) As <MarshalAs(UnmanagedType.U1)> Boolean
    Public Declare Function HidD_FreePreparsedData Lib "hid.dll" (ByVal PreparsedData As IntPtr) As <MarshalAs(UnmanagedType.U1)> Boolean
    Public Declare Function HidD_FlushQueue Lib "hid.dll" (ByVal HidDeviceObject As SafeFileHandle) As <MarshalAs(UnmanagedType.U1)> Boolean
    ''' <summary>
    ''' HidP_GetCaps returns a status code as Int32, not a BOOLEAN, so it is declared without the
    ''' one-byte marshalling.
    ''' </summary>
    Public Declare Function HidP_GetCaps Lib "hid.dll" (ByVal PreparsedData As IntPtr, ByRef Capabilities As HIDP_CAPS) As Int32

    ''' <summary>
    ''' Reads the report lengths and usage from the device's preparsed data, which is freed after.
    ''' </summary>
    Public Function GetDeviceCapabilities(ByVal HidHandle As SafeFileHandle) As HIDP_CAPS
        Dim PreparsedData As IntPtr = IntPtr.Zero
        Dim Caps As New HIDP_CAPS
        ' If the preparsed data cannot be had, the caps come back as a new structure: every length
        ' and count zero and Reserved Nothing, so a caller sees 0-byte reports rather than an
        ' error.
        If HidD_GetPreparsedData(HidHandle, PreparsedData) Then
            HidP_GetCaps(PreparsedData, Caps)
            ' Freed only after HidP_GetCaps has copied the values into Caps, which stays valid
            ' once the data is gone.
            HidD_FreePreparsedData(PreparsedData)
        End If
        Return Caps
    End Function

    Public Function GetHidUsage(ByVal MyCapabilities As HIDP_CAPS) As String
        ' Hex gives uppercase digits with no leading zeros, and a negative Int16 shows as its
        ' 16-bit pattern: UsagePage 1 and Usage -256 give "Usage Page: 1, Usage: FF00".
        Return "Usage Page: " & Hex(MyCapabilities.UsagePage) & ", Usage: " & Hex(MyCapabilities.Usage)
    End Function

    ''' <summary>
    ''' Discards any input reports waiting in the device's buffer.
    ''' </summary>
    Public Function FlushQueue(ByVal HidHandle As SafeFileHandle) As Boolean
        ' Passes on hid.dll's result, False when the flush fails.
        Return HidD_FlushQueue(HidHandle)
    End Function
End Class
