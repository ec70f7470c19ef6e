' Stand-in for Windows' device manager (System.Management's WMI classes), compiled into the
' program off Windows: Win32_PnPEntity lists one port device a stand-in scanner in the device table.

Friend Class ManagementClass
    Private ReadOnly _className As String

    Public Sub New(ByVal className As String)
        _className = className
    End Sub

    Public Function GetInstances() As ManagementObjectCollection
        Dim devices As New ManagementObjectCollection
        If _className = "Win32_PnPEntity" Then
            For Each entry As Dictionary(Of String, String) In DeviceTable.Entries()
                devices.Add(New ManagementObject(entry))
            Next
        End If
        Return devices
    End Function

    ''' <summary>
    ''' Holds nothing to release.
    ''' </summary>
    Public Sub Dispose()
    End Sub
End Class

Friend Class ManagementObjectCollection
    Inherits List(Of ManagementObject)

    Public Sub Dispose()
    End Sub
End Class

Friend Class ManagementObject
    ''' <summary>
    ''' The Ports device class, as Windows reports it for a COM port.
    ''' </summary>
    Private Const Ports_GUID As String = "{4d36e978-e325-11ce-bfc1-08002be10318}"
    Private ReadOnly _entry As Dictionary(Of String, String)

    Public Sub New(ByVal entry As Dictionary(Of String, String))
        _entry = entry
    End Sub

    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Select Case name
                Case "ClassGuid"
                    Return Ports_GUID
                Case "HardwareID"
                    Return New String() {_entry("HardwareID")}
                Case Else
                    Return _entry(name)
            End Select
        End Get
    End Property
End Class
