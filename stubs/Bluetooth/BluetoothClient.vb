' Stand-in for the Bluetooth radio (the old 32feet.NET API in namespace InTheHand.Net.Sockets):
' the scanners it discovers are the Bluetooth entries of the stand-in device table.
Namespace InTheHand.Net.Sockets
    Public Class BluetoothClient
        ''' <summary>
        ''' One device a Bluetooth scanner in the table, at most maxDevices.
        ''' </summary>
        Public Function DiscoverDevices(ByVal maxDevices As Integer, ByVal authenticated As Boolean, ByVal remembered As Boolean, ByVal unknown As Boolean) As BluetoothDeviceInfo()
            Dim found As New List(Of BluetoothDeviceInfo)
            For Each entry As Dictionary(Of String, String) In DeviceTable.Entries()
                If found.Count < maxDevices AndAlso entry("Type") = "BT" Then
                    found.Add(New BluetoothDeviceInfo(entry("DeviceName")))
                End If
            Next
            Return found.ToArray()
        End Function

        ''' <summary>
        ''' Holds no radio to release.
        ''' </summary>
        Public Sub Dispose()
        End Sub
    End Class

    Public Class BluetoothDeviceInfo
        Private ReadOnly _deviceName As String

        Friend Sub New(ByVal deviceName As String)
            _deviceName = deviceName
        End Sub

        Public ReadOnly Property DeviceName As String
            Get
                Return _deviceName
            End Get
        End Property

        ''' <summary>
        ''' A scanner in the table is plugged in, so it is connected.
        ''' </summary>
        Public ReadOnly Property Connected As Boolean
            Get
                Return True
            End Get
        End Property
    End Class
End Namespace
