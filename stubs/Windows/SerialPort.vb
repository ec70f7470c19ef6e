' Stand-in (see the README) for the serial-port driver, compiled into the program off Windows.
Imports System.IO
Imports System.IO.Ports
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

''' <summary>
''' Stand-in for System.IO.Ports.SerialPort, compiled into the program off Windows, where Mono's
''' SerialPort raises neither DataReceived nor PinChanged. The virtual COM port is the loopback
''' link to the stand-in scanner that the device table lists for the port name. DSR holds while
''' the link is up.
''' </summary>
Friend Class SerialPort
    Public Event DataReceived As SerialDataReceivedEventHandler
    Public Event PinChanged As SerialPinChangedEventHandler

    Public Property PortName As String
    Public Property ReadBufferSize As Integer
    Public Property DtrEnable As Boolean

    Private _client As TcpClient
    Private _stream As NetworkStream
    Private _closing As Boolean
    Private _linkUp As Boolean
    Private ReadOnly _received As New Queue(Of Byte)

    ''' <summary>
    ''' Connects to the scanner; raises no event here, the reader thread does.
    ''' </summary>
    Public Sub Open()
        Dim entry As Dictionary(Of String, String) = DeviceTable.Find(PortName)
        If entry Is Nothing Then
            Throw New IOException("The port '" & PortName & "' does not exist.")
        End If
        _client = New TcpClient("127.0.0.1", CInt(entry("TcpPort")))
        _stream = _client.GetStream()
        _linkUp = True
        Dim reader As New Thread(AddressOf ReadLink)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Public Sub Close()
        _closing = True
        _linkUp = False
        If _client IsNot Nothing Then _client.Close()
    End Sub

    Public ReadOnly Property DsrHolding As Boolean
        Get
            Return _linkUp
        End Get
    End Property

    Public Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
        _stream.Write(buffer, offset, count)
    End Sub

    ''' <summary>
    ''' Writes go out at once.
    ''' </summary>
    Public ReadOnly Property BytesToWrite As Integer
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property BytesToRead As Integer
        Get
            SyncLock _received
                Return _received.Count
            End SyncLock
        End Get
    End Property

    Public Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
        SyncLock _received
            Dim n As Integer = Math.Min(count, _received.Count)
            For i As Integer = 0 To n - 1
                buffer(offset + i) = _received.Dequeue()
            Next
            Return n
        End SyncLock
    End Function

    Private Sub ReadLink()
        RaiseEvent PinChanged(Me, NewEventArgs(Of SerialPinChangedEventArgs)(SerialPinChange.DsrChanged))
        Dim chunk(4095) As Byte
        Try
            Do
                Dim n As Integer = _stream.Read(chunk, 0, chunk.Length)
                If n = 0 Then Exit Do
                SyncLock _received
                    For i As Integer = 0 To n - 1
                        _received.Enqueue(chunk(i))
                    Next
                End SyncLock
                RaiseEvent DataReceived(Me, NewEventArgs(Of SerialDataReceivedEventArgs)(SerialData.Chars))
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
        _linkUp = False
        If Not _closing Then
            ' The scanner closed the link.
            RaiseEvent PinChanged(Me, NewEventArgs(Of SerialPinChangedEventArgs)(SerialPinChange.DsrChanged))
        End If
    End Sub

    ''' <summary>
    ''' System.IO.Ports' event-args types have only an internal constructor taking the event type.
    ''' </summary>
    Private Shared Function NewEventArgs(Of T)(ByVal eventType As Object) As T
        Return CType(Activator.CreateInstance(GetType(T), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {eventType}, Nothing), T)
    End Function
End Class
