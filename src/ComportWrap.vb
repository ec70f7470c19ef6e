' Wraps a serial port that receives framed messages: bytes from each DataReceived event pile up in
' a fixed buffer until a start mark, header, payload and end mark are all present, then the frame
' is acknowledged and its payload raised through _ReceivedEvent. The parse state (ByteBuf,
' StartDone, StartMarkVersion, TerminalID, DataLength) persists between events under lockObject,
' so one frame can span many reads. Bluetooth ports are sent a command on Open, chosen by a shared
' set of port names, and report DSR changes through _BTChangedEvent. ProcessClass finds the main
' window of a running "Appload" process through Win32 window enumeration.
Imports System
Imports System.Threading
Imports System.Collections
Imports System.Text
Imports System.IO.Ports

Public Class Comport

    ''' <summary>
    ''' Caps both the serial driver's read buffer and ByteBuf, and bounds the largest frame the
    ''' parser accepts.
    ''' </summary>
    Public Const MAXPACKETLENGTH As Integer = &H10000
    ''' <summary>
    ''' Serialises DataReceived calls so the parse state below is changed by one event at a time.
    ''' </summary>
    Private lockObject As New Object()

#Region "Properties of Class Comport."
    Private WithEvents portObj As SerialPort
    Private bRaiseEventInUiThread As Boolean

    ' Port information
    Private _PortType As ComportManager.PortType

    Private Shared SharedLockObject As New Object()
    ''' <summary>
    ''' Port names used as keys only; Open checks membership to pick which command it sends to a
    ''' Bluetooth port.
    ''' </summary>
    Private Shared portForCaputure As New Hashtable()

#End Region

#Region "The constructor and destructor"

    Public Sub New(ByVal portName As String, ByVal type As ComportManager.PortType)
        portObj = New SerialPort
        portObj.PortName = portName
        _PortType = type
        bRaiseEventInUiThread = True

        ' The buffer outlives single reads, so a frame split across several DataReceived events is
        ' reassembled here.
        ByteBuf = New ByteBuffer(MAXPACKETLENGTH)
    End Sub


#End Region

#Region "Properties"

    Public ReadOnly Property portName() As String
        Get
            Return portObj.PortName
        End Get
    End Property

    Public ReadOnly Property PortType() As ComportManager.PortType
        Get
            Return _PortType
        End Get
    End Property

    Public Property raiseEventInUiThread() As Boolean
        Get
            Return bRaiseEventInUiThread
        End Get
        Set(ByVal value As Boolean)
            bRaiseEventInUiThread = value
        End Set
    End Property

    ''' <summary>
    ''' Hashtable.Add throws if the name is already registered, so each port name may be added only
    ''' once until removed.
    ''' </summary>
    Public Shared Sub AddCaputurePort(ByVal portName As String)
        SyncLock SharedLockObject
            portForCaputure.Add(portName, "")
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removing a name that is not registered does nothing.
    ''' </summary>
    Public Shared Sub RemoveCaputurePort(ByVal portName As String)
        SyncLock SharedLockObject
            portForCaputure.Remove(portName)
        End SyncLock
    End Sub

#End Region

#Region "Functions for receive Message."

    Public Event _ReceivedEvent(ByVal e As ReceivedEventArgs)
    Public Event _BTChangedEvent(ByVal e As BTChangedEventArgs)

    Private ByteBuf As ByteBuffer
    ''' <summary>
    ''' True once a full header has been consumed and DataLength is known; the parser then only
    ''' waits for payload plus end mark.
    ''' </summary>
    Private StartDone As Boolean = False
    Private StartMarkVersion As ProtocolVersion = ProtocolVersion.UNKNOWN
    Private TerminalID As Integer
    Private DataLength As Integer



    ''' <summary>
    ''' Fixed-size byte queue: data is appended at the end and dropped from the front by shifting
    ''' the remainder down.
    ''' </summary>
    Private Class ByteBuffer
        Private _buf() As Byte
        Private _length As Integer

        Public Sub New(ByVal length As Integer)
            ' ReDim takes an upper bound, so the array holds length + 1 bytes; with
            ' MAXPACKETLENGTH that is 65537.
            ReDim _buf(length)
            _length = 0
        End Sub

        Public ReadOnly Property Length() As Integer
            Get
                Return _length
            End Get
        End Property

        Public Sub Add(ByVal buf() As Byte)
            ' A chunk that would fill or pass the array's end is discarded whole and the existing
            ' contents stay; e.g. 65000 stored plus 600 arriving gives 65600 >= 65537, so all 600
            ' bytes are lost.
            If (_length + buf.Length) >= _buf.Length Then
                Return
            End If
            Array.Copy(buf, 0, _buf, _length, buf.Length)
            _length += buf.Length
        End Sub

        Public Sub Remove(ByVal len As Integer)
            If len <= 0 Then
                Return
            End If
            ' Shifts the bytes after the first len down to index 0; a zero or negative len leaves
            ' the buffer unchanged.
            Array.Copy(_buf, len, _buf, 0, _length - len)
            _length -= len
        End Sub

        Public Sub Clear()
            _length = 0
        End Sub

        Public Function Read(ByVal pos As Integer, ByVal length As Integer) As Byte()
            Dim buf(length - 1) As Byte
            Array.Copy(_buf, pos, buf, 0, length)
            Return buf
        End Function

        ''' <summary>
        ''' Searches only the filled part, so stale bytes left past _length after Clear or Remove
        ''' are never matched.
        ''' </summary>
        Public Function IndexOf(ByVal dat As Byte) As Integer
            Return Array.IndexOf(_buf, dat, 0, _length)
        End Function

    End Class

#End Region

#Region "Private functions for internal use."
    ''' <summary>
    ''' The read buffer size is set before Open because SerialPort does not allow changing it on an
    ''' open port. Any failure is rethrown to the caller.
    ''' </summary>
    Public Sub Open()
        Try
            portObj.ReadBufferSize = MAXPACKETLENGTH
            portObj.DtrEnable = True
            portObj.Open()

            If PortType = ComportManager.PortType.PORT_BLUETOOTH Then
                Dim Buf() As Byte
                Dim KeepAlive() As Byte

                ' The shared lock guards portForCaputure against concurrent Add/Remove while the
                ' command bytes are chosen.
                SyncLock SharedLockObject
                    If portForCaputure.Contains(portObj.PortName) Then
                        Buf = System.Text.Encoding.UTF8.GetBytes(ChrW(&H1B) & "XLT" & ChrW(&H1E))
                    Else
                        Buf = System.Text.Encoding.UTF8.GetBytes(ChrW(&H1B) & "XLT" & ChrW(&H1F))
                    End If
                End SyncLock
                portObj.Write(Buf, 0, Buf.Length)
                ' Polls every 10 ms until the driver has sent the whole command, then pauses 100
                ' ms before the single carriage-return byte.
                Do While (portObj.BytesToWrite <> 0)
                    System.Threading.Thread.Sleep(10)
                Loop
                System.Threading.Thread.Sleep(100)
                KeepAlive = {&HD}
                portObj.Write(KeepAlive, 0, 1)
            End If
        Catch e As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Errors from closing are swallowed, so Close can be called on a port that never opened.
    ''' </summary>
    Public Sub Close()
        Try
            portObj.Close()
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Frame layout after the 0xFA: FB FC then FD, FE or FF selecting V0, V1 or V2; V2 adds a
    ''' 2-byte little-endian terminal ID; all versions then carry a 2-byte little-endian DataLength,
    ''' DataLength*2 payload bytes and the end mark FE FF. Any exception while parsing ends the call
    ''' without raising an event.
    ''' </summary>
    Private Sub portObj_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles portObj.DataReceived
        Dim myBuf(-1) As Byte
        Dim bytes As Integer
        Dim tempBuf() As Byte
        Dim Ev As ReceivedEventArgs
        SyncLock lockObject
            If Not e Is Nothing AndAlso e.EventType = SerialData.Eof Then
                Return
            End If
            Try
                bytes = portObj.BytesToRead
                If bytes = 0 Then
                    Return
                End If
                ReDim tempBuf(bytes - 1)
                portObj.Read(tempBuf, 0, bytes)
                ByteBuf.Add(tempBuf)

                If StartDone = False Then
                    ' Searching for the start byte discards leading noise: bytes before it are
                    ' dropped, and a buffer with no 0xFA is cleared.
                    Dim pos As Integer = ByteBuf.IndexOf(&HFA)
                    If pos >= 0 Then
                        ByteBuf.Remove(pos)
                        ' With fewer than 4 bytes the call returns and waits; the next event finds
                        ' the 0xFA again at position 0 and retries.
                        If ByteBuf.Length >= 4 Then
                            Dim tmp() As Byte = ByteBuf.Read(1, 3)
                            If tmp(0) = &HFB And tmp(1) = &HFC And tmp(2) = &HFD Then
                                StartMarkVersion = ProtocolVersion.V0
                            ElseIf tmp(0) = &HFB And tmp(1) = &HFC And tmp(2) = &HFE Then
                                StartMarkVersion = ProtocolVersion.V1
                            ElseIf tmp(0) = &HFB And tmp(1) = &HFC And tmp(2) = &HFF Then
                                StartMarkVersion = ProtocolVersion.V2
                            Else
                                ' An unknown mark drops 0xFA and the three bytes after it, so
                                ' scanning restarts past them on the next event.
                                ByteBuf.Remove(4)
                                Return
                            End If
                            ' V2 headers are 8 bytes (mark, ID, length) and the others 6; a
                            ' partial header returns and is parsed again from the mark later.
                            If StartMarkVersion >= ProtocolVersion.V2 Then
                                If ByteBuf.Length < 8 Then
                                    Return
                                End If
                                Dim tmpid() As Byte = ByteBuf.Read(4, 2)
                                ' Little-endian: bytes 0x34 0x12 give 0x34 + 0x12 * 256 = 0x1234.
                                TerminalID = tmpid(0) + tmpid(1) * &H100
                                Dim lentmp() As Byte = ByteBuf.Read(6, 2)
                                DataLength = lentmp(0) + lentmp(1) * &H100
                                ByteBuf.Remove(8)
                            Else
                                If ByteBuf.Length < 6 Then
                                    Return
                                End If
                                TerminalID = 0
                                Dim lentmp() As Byte = ByteBuf.Read(4, 2)
                                DataLength = lentmp(0) + lentmp(1) * &H100
                                ByteBuf.Remove(6)
                            End If
                        Else
                            Return
                        End If
                    ElseIf pos < 0 Then
                        ByteBuf.Clear()
                        Return
                    End If
                End If
                ' Reached either after a fresh header or on a later event while the header is
                ' already consumed, so ByteBuf now starts at the payload.
                StartDone = True

                ' A length that could never fit the buffer (line noise) is dropped like a frame
                ' without its end mark.
                If (DataLength + 1) * 2 > MAXPACKETLENGTH Then
                    StartDone = False
                    StartMarkVersion = ProtocolVersion.UNKNOWN
                    ByteBuf.Clear()
                    Return
                End If

                ' Payload plus end mark take (DataLength + 1) * 2 bytes; DataLength = 3 needs 8
                ' bytes, with FE FF expected at offsets 6 and 7.
                If ByteBuf.Length < (DataLength + 1) * 2 Then
                    Return
                End If

                Dim tmp2() As Byte = ByteBuf.Read(DataLength * 2, 2)
                ' A wrong end mark throws away the whole buffer, including any bytes of a
                ' following frame already received.
                If tmp2(0) <> &HFE OrElse tmp2(1) <> &HFF Then
                    StartDone = False
                    StartMarkVersion = ProtocolVersion.UNKNOWN
                    ByteBuf.Clear()
                    Return
                End If

                ' The acknowledgement goes out before the event is raised, inside the lock.
                Dim ACK() As Byte = {&HFF, &HFF, &H0, &H0, &HFE, &HFF}
                portObj.Write(ACK, 0, ACK.Length)


                ' Clear also drops any bytes that arrived after this frame's end mark in the same
                ' read.
                myBuf = ByteBuf.Read(0, DataLength * 2)
                ByteBuf.Clear()
                StartDone = False
                ' The frame's version and terminal ID are taken under the lock, before the next
                ' header can change them.
                Ev = New ReceivedEventArgs
                Ev.Version = StartMarkVersion
                Ev.TerminalID = TerminalID
                StartMarkVersion = ProtocolVersion.UNKNOWN
            Catch
                Return
            End Try
        End SyncLock
        ' These fields and the event are set outside the lock, so handlers run without blocking
        ' the next DataReceived call.
        Ev.Port = Me
        Ev.EventInUiThread = bRaiseEventInUiThread
        Ev.Message = myBuf
        RaiseEvent _ReceivedEvent(Ev)
    End Sub

    ''' <summary>
    ''' Only Bluetooth ports report; a DSR change is read as a connect or disconnect, taken from the
    ''' pin's state when the event fires.
    ''' </summary>
    Private Sub portObj_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles portObj.PinChanged
        If PortType = ComportManager.PortType.PORT_BLUETOOTH Then
            If e.EventType = IO.Ports.SerialPinChange.DsrChanged Then
                Dim Ev As BTChangedEventArgs = New BTChangedEventArgs
                Ev.Port = Me
                If CType(sender, SerialPort).DsrHolding Then
                    Ev.bConnected = True
                Else
                    Ev.bConnected = False
                End If
                RaiseEvent _BTChangedEvent(Ev)
            End If
        End If
    End Sub

#End Region

End Class

''' <summary>
''' Message holds DataLength * 2 payload bytes with the header and end mark removed; Version and
''' TerminalID are 0-based defaults unless a V2 header set the ID.
''' </summary>
Public Class ReceivedEventArgs
    Inherits System.EventArgs
    Public Port As Comport
    Public TerminalID As Integer
    Public Version As ProtocolVersion
    Public EventInUiThread As Boolean
    Public Message() As Byte
End Class

Public Class ConnectedEventArgs
    Inherits System.EventArgs
    Public Number As Integer
    Public Port As Comport
    Public Description As String
    Public SerialNumber As String
End Class

Public Class DisconnectedEventArgs
    Inherits System.EventArgs
    Public Number As Integer
    Public Port As Comport
End Class

Public Class BTChangedEventArgs
    Inherits System.EventArgs
    Public Port As Comport
    Public bConnected As Boolean
End Class

#Region "Class ProcessClassCommand"

''' <summary>
''' The shared fields pass state from GetAppLoadWindowHandle to the enumeration callback, so the
''' callback only works during that call.
''' </summary>
Public Class ProcessClass

    ' P/Invokes.
    Public Const WM_CLOSE = &H10
    Private Shared hWndTop As System.IntPtr
    Private Shared commProc As Process

    Private Enum GWL
        GWL_WNDPROC = (-4)
        GWL_HINSTANCE = (-6)
        GWL_HWNDPARENT = (-8)
        GWL_STYLE = (-16)
        GWL_EXSTYLE = (-20)
        GWL_USERDATA = (-21)
        GWL_ID = (-12)
    End Enum

    Private Delegate Function EnumWindowsDelegate(ByVal hWnd As System.IntPtr, ByVal lparam As System.IntPtr) As Boolean

    Private Declare Auto Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As EnumWindowsDelegate, ByVal lParam As IntPtr) As Boolean

    Private Declare Function GetWindowLong Lib "user32.dll" (ByVal hWnd As System.IntPtr, ByVal nIndex As GWL) As System.IntPtr

    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

    Private Declare Auto Function GetWindowTextLength Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer

    Private Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer

    Public Declare Auto Function PostMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    Public Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean

    ''' <summary>
    ''' Returns the first matching process, or Nothing if none runs.
    ''' </summary>
    Public Shared Function GetAppLoadProc() As Process
        Dim ReturnProc As Process = Nothing

        Dim LoadProc() As Process = System.Diagnostics.Process.GetProcessesByName("Appload")
        If LoadProc.Length > 0 Then
            ReturnProc = LoadProc(0)
        End If
        Return ReturnProc
    End Function

    Public Shared Function GetAppLoadProcesses() As Process()
        Return System.Diagnostics.Process.GetProcessesByName("Appload")
    End Function

    ''' <summary>
    ''' Tries up to 10 enumerations, sleeping 300 ms after each miss, so it waits about 3 s before
    ''' returning IntPtr.Zero. A Nothing proc falls back to the first "Appload" process found.
    ''' </summary>
    Public Shared Function GetAppLoadWindowHandle(proc As Process) As System.IntPtr
        Dim retry As Integer = 0
        Dim ret As IntPtr = IntPtr.Zero

        If proc Is Nothing Then
            proc = GetAppLoadProc()
        End If
        commProc = proc
        If commProc Is Nothing = False Then
            Do
                ' Refresh discards cached process data before each attempt.
                commProc.Refresh()
                hWndTop = System.IntPtr.Zero
                If EnumWindows(AddressOf EnumWindowCallBack, System.IntPtr.Zero) = True Then
                    If hWndTop <> System.IntPtr.Zero Then
                        ret = hWndTop
                        Exit Do
                    Else
                        System.Threading.Thread.Sleep(300)
                    End If
                Else
                    System.Threading.Thread.Sleep(300)
                End If
                retry += 1
            Loop While retry <= 9
        End If
        Return ret
    End Function

    Private Shared Function EnumWindowCallBack(ByVal hWnd As System.IntPtr, ByVal lparam As System.IntPtr) As Boolean
        Dim windowPID As Integer
        ' Only windows with no owner are considered; the title must begin with "Appload (".
        If GetWindowLong(hWnd, GWL.GWL_HWNDPARENT) = IntPtr.Zero Then
            GetWindowThreadProcessId(hWnd, windowPID)
            If windowPID = commProc.Id Then
                If GetWindowTextLength(hWnd) > 0 Then
                    Dim sb As New System.Text.StringBuilder(256)
                    GetWindowText(hWnd, sb, sb.Capacity)
                    If sb.ToString().StartsWith("Appload (") Then
                        hWndTop = hWnd
                    End If
                End If
            End If
        End If
        ' Returning True keeps enumeration going, so when several windows match, the last one
        ' enumerated is kept.
        Return True
    End Function
End Class

#End Region
