' Stand-in (see the README): the device table of plugged-in stand-in scanners.
Imports System.IO

''' <summary>
''' Stand-in: the device table that the stand-ins share in place of Windows' device manager. One
''' file a plugged-in stand-in scanner, &lt;temp&gt;/standin-devices/&lt;PORT&gt;.txt, of Key=Value lines
''' (Port, Type, TcpPort, DeviceID, HardwareID, Name, DeviceName).
''' </summary>
Friend Class DeviceTable
    Public Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "standin-devices")

    ''' <summary>
    ''' Every plugged-in entry, in port name order.
    ''' </summary>
    Public Shared Function Entries() As List(Of Dictionary(Of String, String))
        Dim list As New List(Of Dictionary(Of String, String))
        If Directory.Exists(Folder) Then
            Dim files As String() = Directory.GetFiles(Folder, "*.txt")
            Array.Sort(files, StringComparer.Ordinal)
            For Each file As String In files
                Dim entry As Dictionary(Of String, String) = Read(file)
                If entry IsNot Nothing Then list.Add(entry)
            Next
        End If
        Return list
    End Function

    ''' <summary>
    ''' The entry of a port, or Nothing when no scanner is plugged in there.
    ''' </summary>
    Public Shared Function Find(ByVal port As String) As Dictionary(Of String, String)
        Return Read(Path.Combine(Folder, port & ".txt"))
    End Function

    ''' <summary>
    ''' Plugs in a scanner: its entry, as Windows' device manager and its radio would report it.
    ''' </summary>
    Public Shared Sub Write(ByVal port As String, ByVal type As String, ByVal serial As String, ByVal tcpPort As Integer)
        Dim lines As New List(Of String) From {"Port=" & port, "Type=" & type, "TcpPort=" & tcpPort}
        If type = "BT" Then
            lines.Add("DeviceID=BTHENUM\{00001101-0000-1000-8000-00805F9B34FB}_LOCALMFG&0002\7&1A2B3C4D&0&000000000000_00000001")
            lines.Add("HardwareID=BTHENUM\{00001101-0000-1000-8000-00805F9B34FB}_LOCALMFG&0002")
            lines.Add("Name=Standard Serial over Bluetooth link (" & port & ")")
        Else
            lines.Add("DeviceID=USB\VID_065A&PID_A002\" & serial)
            lines.Add("HardwareID=USB\VID_065A&PID_A002&REV_5000")
            lines.Add("Name=USB Serial Device (" & port & ")")
        End If
        lines.Add("DeviceName=OPH-5000i[" & serial & "]")
        Directory.CreateDirectory(Folder)
        File.WriteAllLines(Path.Combine(Folder, port & ".txt"), lines)
    End Sub

    Public Shared Sub Remove(ByVal port As String)
        File.Delete(Path.Combine(Folder, port & ".txt"))
    End Sub

    Private Shared Function Read(ByVal file As String) As Dictionary(Of String, String)
        Dim lines As String()
        Try
            lines = IO.File.ReadAllLines(file)
        Catch ex As IOException
            ' Unplugged, or removed while it was being read.
            Return Nothing
        End Try
        Dim entry As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each line As String In lines
            Dim eq As Integer = line.IndexOf("="c)
            If eq > 0 Then entry(line.Substring(0, eq)) = line.Substring(eq + 1)
        Next
        Return entry
    End Function
End Class
