Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Plays the scanner's end of a stand-in serial link: its device table entry and the loopback
''' listener that the program's port connects to.
''' </summary>
Friend Class ScannerPeer
    Implements IDisposable

    Public Shared ReadOnly Ack As Byte() = {&HFF, &HFF, &H0, &H0, &HFE, &HFF}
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

    ''' <summary>
    ''' A record: word count, sequence, PSW, tick (48 bits from V2 on), text in code page 437
    ''' padded with NUL to an even length.
    ''' </summary>
    Public Shared Function Record(ByVal seq As UInteger, ByVal psw As UShort, ByVal tick As ULong, ByVal text As String, ByVal wideTick As Boolean) As Byte()
        Dim body As New List(Of Byte)
        body.AddRange(BitConverter.GetBytes(seq))
        body.AddRange(BitConverter.GetBytes(psw))
        body.AddRange(BitConverter.GetBytes(CUInt(tick And &HFFFFFFFFUL)))
        If wideTick Then body.AddRange(BitConverter.GetBytes(CUShort(tick >> 32)))
        body.AddRange(System.Text.Encoding.GetEncoding(437).GetBytes(text))
        If body.Count Mod 2 = 1 Then body.Add(0)
        Return BitConverter.GetBytes(CShort(body.Count \ 2)).Concat(body).ToArray()
    End Function

    ''' <summary>
    ''' A frame: FA FB FC, FD + version, the terminal ID from V2 on, the payload's length in words,
    ''' the payload, FE FF.
    ''' </summary>
    Public Shared Function Frame(ByVal version As Integer, ByVal terminalId As UShort, ByVal ParamArray records As Byte()()) As Byte()
        Dim payload As Byte() = records.SelectMany(Function(r) r).ToArray()
        Dim f As New List(Of Byte) From {&HFA, &HFB, &HFC, CByte(&HFD + version)}
        If version >= 2 Then f.AddRange(BitConverter.GetBytes(terminalId))
        f.AddRange(BitConverter.GetBytes(CUShort(payload.Length \ 2)))
        f.AddRange(payload)
        f.AddRange({CByte(&HFE), CByte(&HFF)})
        Return f.ToArray()
    End Function
End Class
