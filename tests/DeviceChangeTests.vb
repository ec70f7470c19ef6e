Imports System.Runtime.InteropServices

Public Class DeviceChangeTests
    Private Const WM_DEVICECHANGE As Integer = &H219

    ''' <summary>
    ''' A DEV_BROADCAST_PORT for the port: size, device type 3 (port), reserved, the name in UTF-16.
    ''' </summary>
    Private Shared Function PortBroadcast(ByVal port As String) As IntPtr
        ' Padding "COM7" with nulls to eight characters gives 16 UTF-16 bytes, so the name is
        ' null-terminated inside the structure.
        Dim name As Byte() = System.Text.Encoding.Unicode.GetBytes(port.PadRight(8, ControlChars.NullChar))
        Dim p As IntPtr = Marshal.AllocHGlobal(12 + name.Length)
        ' The first field is the whole structure's size with the 12-byte header included: 12 + 16
        ' = 28 for "COM7".
        Marshal.WriteInt32(p, 0, 12 + name.Length)
        Marshal.WriteInt32(p, 4, 3)
        Marshal.WriteInt32(p, 8, 0)
        Marshal.Copy(name, 0, p + 12, name.Length)
        Return p
    End Function

    <Fact>
    Public Sub RemovalClosesThePortAndArrivalOpensItAgain()
        Dim broadcast As IntPtr = PortBroadcast("COM7")
        Try
            WithUsbScanner(Sub(frm, scanner)
                               ' wParam &H8004 is DBT_DEVICEREMOVECOMPLETE, so the form treats
                               ' COM7 as unplugged and must close it.
                               SendMessage(frm, WM_DEVICECHANGE, New IntPtr(&H8004), broadcast)
                               WaitFor(Function() scanner.Closed(), "port closed on removal")
                               WaitFor(Function() Not frm.LabelConnect.Enabled, "disconnected on removal")

                               ' &H8000 is DBT_DEVICEARRIVAL; the program opens the port again,
                               ' which is a new connection the peer must Accept before the label
                               ' can turn on.
                               SendMessage(frm, WM_DEVICECHANGE, New IntPtr(&H8000), broadcast)
                               scanner.Accept()
                               WaitFor(Function() frm.LabelConnect.Enabled, "connected on arrival")
                           End Sub)
        Finally
            ' Freed only after both messages, which SendMessage hands to WndProc directly and so
            ' are handled before it returns.
            Marshal.FreeHGlobal(broadcast)
        End Try
    End Sub
End Class
