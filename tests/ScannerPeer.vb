Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Plays the scanner's end of a stand-in serial link: its device table entry and the loopback
''' listener that the program's port connects to.
''' </summary>
Friend Class ScannerPeer
    Implements IDisposable

    Public ReadOnly Port As String
    Private ReadOnly listener As TcpListener
    Private client As TcpClient
    Public Stream As NetworkStream

    Public Sub New(ByVal port As String, ByVal type As String, ByVal serial As String)
        Me.Port = port
        listener = New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        DeviceTable.Write(port, type, serial, CType(listener.LocalEndpoint, IPEndPoint).Port)
    End Sub

    ''' <summary>
    ''' Waits, pumping the UI, until the program opens the port.
    ''' </summary>
    Public Sub Accept()
        Dim pending = listener.AcceptTcpClientAsync()
        WaitFor(Function() pending.IsCompleted, "the program opens " & Port)
        client = pending.Result
        Stream = client.GetStream()
    End Sub

    ''' <summary>
    ''' Reads what the program writes, pumping the UI meanwhile so that its handlers run.
    ''' </summary>
    Public Function Read(ByVal count As Integer) As Byte()
        Dim buf(count - 1) As Byte
        Dim got As Integer = 0
        WaitFor(Function()
                    If Stream.DataAvailable Then got += Stream.Read(buf, got, count - got)
                    Return got = count
                End Function, count & " bytes from the program")
        Return buf
    End Function

    Public Sub Send(ByVal bytes As Byte())
        Stream.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>
    ''' Sends a whole frame and returns what the program answers.
    ''' </summary>
    Public Function SendFrame(ByVal frame As Byte()) As Byte()
        Send(frame)
        Return Read(Ack.Length)
    End Function

    ''' <summary>
    ''' Sends one V0 frame of records numbered from firstSeq, ticks a second apart, and checks that
    ''' it is acknowledged.
    ''' </summary>
    Public Sub SendLog(ByVal firstSeq As UInteger, ByVal ParamArray texts As String())
        Dim records = texts.Select(Function(t, k) Record(firstSeq + CUInt(k), 1, 1000UL * CULng(k + 1), t, False)).ToArray()
        Assert.Equal(Ack, SendFrame(Frame(0, 0, records)))
    End Sub

    ''' <summary>
    ''' True once the program has closed its end of the link.
    ''' </summary>
    Public Function Closed() As Boolean
        Return client.Client.Poll(0, SelectMode.SelectRead) AndAlso client.Available = 0
    End Function

    ''' <summary>
    ''' Unplugs the scanner.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        DeviceTable.Remove(Port)
        If client IsNot Nothing Then client.Close()
        listener.Stop()
    End Sub
End Class
