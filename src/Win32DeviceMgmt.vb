Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles

''' <summary>
''' Lists the present devices of the Ports class through SetupAPI: each one's port name, from its
''' device registry key, and the description that its bus reports. Where setupapi.dll cannot be
''' loaded the list is empty.
''' </summary>
Public Class Win32DeviceMgmt
    ''' <summary>
    ''' One entry a device. name is "" when the device's key cannot be opened or lacks PortName, and
    ''' bus_description is "" when the property cannot be read.
    ''' </summary>
    Public Structure DeviceInfo
        ''' <summary>
        ''' The COM port name, for example "COM5".
        ''' </summary>
        Public name As String
        Public bus_description As String
    End Structure

    ''' <summary>
    ''' Used alone, it limits the enumeration to present devices of the one class GUID given.
    ''' </summary>
    Private Const DIGCF_PRESENT As Integer = &H2
    ''' <summary>
    ''' With DIREG_DEV, this opens the device's hardware key, which holds PortName, in the global
    ''' scope.
    ''' </summary>
    Private Const DICS_FLAG_GLOBAL As Integer = 1
    Private Const DIREG_DEV As Integer = 1
    Private Const KEY_READ As Integer = &H20019
    ''' <summary>
    ''' SetupDiGetClassDevs and SetupDiOpenDevRegKey both report failure with this value, not with
    ''' zero.
    ''' </summary>
    Private Shared ReadOnly INVALID_HANDLE_VALUE As New IntPtr(-1)
    Private Shared ReadOnly GUID_DEVCLASS_PORTS As New Guid("4d36e978-e325-11ce-bfc1-08002be10318")
    Private Shared ReadOnly DEVPKEY_Device_BusReportedDeviceDesc As New DEVPROPKEY(New Guid("540b947e-8b40-45bc-a8a2-6a0b894cbda2"), 4)

    <StructLayout(LayoutKind.Sequential)>
    Private Structure SP_DEVINFO_DATA
        ''' <summary>
        ''' Must hold the marshalled size before enumerating: 28 bytes in a 32-bit process and 32 in
        ''' a 64-bit one, where the IntPtr field widens to 8 and is padded to 8.
        ''' </summary>
        Public cbSize As Integer
        Public ClassGuid As Guid
        Public DevInst As Integer
        Public Reserved As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure DEVPROPKEY
        Public fmtid As Guid
        Public pid As Integer
        Public Sub New(ByVal _fmtid As Guid, ByVal _pid As Integer)
            fmtid = _fmtid
            pid = _pid
        End Sub
    End Structure

    Private Declare Unicode Function SetupDiGetClassDevs Lib "setupapi.dll" Alias "SetupDiGetClassDevsW" (ByRef ClassGuid As Guid, ByVal Enumerator As IntPtr, ByVal hwndParent As IntPtr, ByVal Flags As Integer) As IntPtr
    Private Declare Function SetupDiEnumDeviceInfo Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByVal MemberIndex As Integer, ByRef DeviceInfoData As SP_DEVINFO_DATA) As Boolean
    Private Declare Function SetupDiOpenDevRegKey Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInfoData As SP_DEVINFO_DATA, ByVal Scope As Integer, ByVal HwProfile As Integer, ByVal KeyType As Integer, ByVal samDesired As Integer) As IntPtr
    ''' <summary>
    ''' Sets RequiredSize to the bytes written, and returns False when the property is absent or too
    ''' large for the buffer.
    ''' </summary>
    Private Declare Unicode Function SetupDiGetDeviceProperty Lib "setupapi.dll" Alias "SetupDiGetDevicePropertyW" (ByVal DeviceInfoSet As IntPtr, ByRef DeviceInfoData As SP_DEVINFO_DATA, ByRef PropertyKey As DEVPROPKEY, ByRef PropertyType As Integer, ByVal PropertyBuffer As Byte(), ByVal PropertyBufferSize As Integer, ByRef RequiredSize As Integer, ByVal Flags As Integer) As Boolean
    Private Declare Function SetupDiDestroyDeviceInfoList Lib "setupapi.dll" (ByVal DeviceInfoSet As IntPtr) As Boolean

    ''' <summary>
    ''' Returns an ArrayList of DeviceInfo, one a present port device.
    ''' </summary>
    Public Shared Function GetAllCOMPorts() As ArrayList
        Dim devices As New ArrayList
        Dim classGuid As Guid = GUID_DEVCLASS_PORTS
        Dim hDevInfo As IntPtr
        ' setupapi.dll is loaded at this first call; where loading fails, the empty list is
        ' returned.
        Try
            hDevInfo = SetupDiGetClassDevs(classGuid, IntPtr.Zero, IntPtr.Zero, DIGCF_PRESENT)
        Catch ex As DllNotFoundException
            Return devices
        End Try
        ' A failed call leaves no list to destroy, so this returns before the Finally.
        If hDevInfo = INVALID_HANDLE_VALUE Then
            Return devices
        End If
        Try
            Dim data As New SP_DEVINFO_DATA
            ' Set once, because each enumeration call refills the other fields of the same
            ' structure.
            data.cbSize = Marshal.SizeOf(GetType(SP_DEVINFO_DATA))
            Dim index As Integer = 0
            ' Stops at the first False, whether at the end of the list or on any other failure.
            Do While SetupDiEnumDeviceInfo(hDevInfo, index, data)
                Dim info As New DeviceInfo
                info.name = GetPortName(hDevInfo, data)
                info.bus_description = GetBusReportedDescription(hDevInfo, data)
                devices.Add(info)
                index += 1
            Loop
        Finally
            ' Runs even when a helper throws.
            SetupDiDestroyDeviceInfoList(hDevInfo)
        End Try
        Return devices
    End Function

    Private Shared Function GetPortName(ByVal hDevInfo As IntPtr, ByRef data As SP_DEVINFO_DATA) As String
        Dim hKey As IntPtr = SetupDiOpenDevRegKey(hDevInfo, data, DICS_FLAG_GLOBAL, 0, DIREG_DEV, KEY_READ)
        If hKey = INVALID_HANDLE_VALUE Then
            Return ""
        End If
        ' ownsHandle True makes disposing the RegistryKey close hKey.
        Using key As RegistryKey = RegistryKey.FromHandle(New SafeRegistryHandle(hKey, True))
            Return CStr(key.GetValue("PortName", ""))
        End Using
    End Function

    Private Shared Function GetBusReportedDescription(ByVal hDevInfo As IntPtr, ByRef data As SP_DEVINFO_DATA) As String
        Dim propertyType As Integer
        Dim size As Integer
        ' 1024 bytes fit 511 UTF-16 characters plus the terminator; a longer description makes the
        ' call fail and gives "".
        Dim buffer(1023) As Byte
        If Not SetupDiGetDeviceProperty(hDevInfo, data, DEVPKEY_Device_BusReportedDeviceDesc, propertyType, buffer, buffer.Length, size, 0) Then
            Return ""
        End If
        ' size counts the NUL: "USB Serial Device" comes back as 36 bytes, which decode to 18
        ' characters and become 17 after TrimEnd.
        Return System.Text.Encoding.Unicode.GetString(buffer, 0, size).TrimEnd(ControlChars.NullChar)
    End Function
End Class
