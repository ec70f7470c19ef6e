' Stand-in (see the README): a console program that plays one handheld scanner.
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Stand-in scanner: plays one handheld scanner on a virtual COM port of the stand-in device table.
''' Arguments: PORT USB|BT SERIAL VERSION [TERMINALID, for version 2] RECORDS [IMAGE, for BT].
''' RECORDS has a record a line, SEQ TAB PSW(hex) TAB TICK TAB TEXT; consecutive lines make one
''' frame and a blank line ends it. Lines typed afterwards are sent the same way. Ctrl+C unplugs it.
''' </summary>
Module Scanner
    Private version As Integer
    Private terminalId As Integer
    Private imageFile As String
    ''' <summary>
    ''' Log frames in order; the first <c>acknowledged</c> of them are not sent again.
    ''' </summary>
    Private ReadOnly frames As New List(Of Byte())
    Private acknowledged As Integer

    Function Main(ByVal args As String()) As Integer
        If args.Length < 5 Then
            Console.Error.WriteLine("usage: Scanner PORT USB|BT SERIAL VERSION [TERMINALID] RECORDS [IMAGE]")
            Return 2
        End If
        Dim port As String = args(0)
        Dim linkType As String = args(1).ToUpperInvariant()
        Dim serial As String = args(2)
        version = CInt(args(3))
        Dim rest As Integer = 4
        If version = 2 Then
            terminalId = CInt(args(4))
            rest = 5
        End If
        Dim recordsFile As String = args(rest)
        If args.Length > rest + 1 Then imageFile = args(rest + 1)
        ReadFrames(New StreamReader(recordsFile))

        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        DeviceTable.Write(port, linkType, serial, CType(listener.LocalEndpoint, IPEndPoint).Port)
        AddHandler Console.CancelKeyPress, Sub(sender, e)
                                               DeviceTable.Remove(port)
                                           End Sub
        Console.WriteLine("Plugged in on " & port & "; Ctrl+C unplugs.")

        Dim typed As New Thread(Sub() ReadFrames(Console.In))
        typed.IsBackground = True
        typed.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client, linkType)
                Catch ex As IOException
                End Try
            End Using
            Console.WriteLine("Link closed.")
        Loop
    End Function

    Private Sub ReadFrames(ByVal reader As TextReader)
        Dim records As New List(Of Byte)
        Do
            Dim line As String = reader.ReadLine()
            If line Is Nothing OrElse line = "" Then
                If records.Count > 0 Then
                    SyncLock frames
                        frames.Add(EncodeFrame(records.ToArray()))
                        Monitor.PulseAll(frames)
                    End SyncLock
                    records.Clear()
                End If
                If line Is Nothing Then Return
            Else
                Dim fields As String() = line.Split({ControlChars.Tab}, 4)
                records.AddRange(Record(CUInt(fields(0)), Convert.ToUInt16(fields(1), 16), CULng(fields(2)), fields(3), version = 2))
            End If
        Loop
    End Sub

    Private Sub Serve(ByVal client As TcpClient, ByVal linkType As String)
        Dim stream As NetworkStream = client.GetStream()
        Dim capture As Boolean = False
        If linkType = "BT" Then
            ' The start command: ESC "XLT", then &H1E for capture or &H1F for log, then CR.
            Dim last As Integer = 0
            Do
                Dim b As Integer = stream.ReadByte()
                If b < 0 Then Return
                If b = &HD Then Exit Do
                last = b
            Loop
            capture = (last = &H1E)
        End If
        Console.WriteLine("Link up, " & If(capture, "capture", "log") & " mode.")
        Do
            Dim frame As Byte()
            If capture Then
                Thread.Sleep(1000)
                frame = EncodeFrame(CaptureRecord())
            Else
                SyncLock frames
                    Do While acknowledged >= frames.Count
                        Monitor.Wait(frames, 200)
                        If client.Client.Poll(0, SelectMode.SelectRead) AndAlso client.Available = 0 Then Return
                    Loop
                    frame = frames(acknowledged)
                End SyncLock
            End If
            stream.Write(frame, 0, frame.Length)
            Dim reply(Ack.Length - 1) As Byte
            Dim got As Integer = 0
            Do While got < reply.Length
                Dim n As Integer = stream.Read(reply, got, reply.Length - got)
                If n = 0 Then Return
                got += n
            Loop
            If Not reply.SequenceEqual(Ack) Then Return
            If Not capture Then acknowledged += 1
        Loop
    End Sub

    Private Function EncodeFrame(ByVal payload As Byte()) As Byte()
        Return ScannerFrames.Frame(version, CUShort(terminalId), payload)
    End Function

    Private captureCount As UShort

    ''' <summary>
    ''' A capture record (PSW &amp;HFFFF): a running count, the segment count, then segments of
    ''' start row, row count and the rows' pixels, 128 a row in RGB byte order.
    ''' </summary>
    Private Function CaptureRecord() As Byte()
        Const Rows As Integer = 160, SegmentRows As Integer = 40
        Dim body As New List(Of Byte)
        captureCount = CUShort((captureCount + 1) And &HFFFF)
        body.AddRange(BitConverter.GetBytes(captureCount))
        body.AddRange(BitConverter.GetBytes(CUShort(Rows \ SegmentRows)))
        body.AddRange(BitConverter.GetBytes(&HFFFFUS))
        Using source As New Bitmap(imageFile), image As New Bitmap(source, 128, Rows)
            For top As Integer = 0 To Rows - 1 Step SegmentRows
                body.AddRange(BitConverter.GetBytes(CUShort(top)))
                body.AddRange(BitConverter.GetBytes(CUShort(SegmentRows)))
                For y As Integer = top To top + SegmentRows - 1
                    For x As Integer = 0 To 127
                        Dim c As Color = image.GetPixel(x, y)
                        body.AddRange({c.R, c.G, c.B})
                    Next
                Next
            Next
        End Using
        Dim record As New List(Of Byte)(BitConverter.GetBytes(CShort(body.Count \ 2)))
        record.AddRange(body)
        Return record.ToArray()
    End Function
End Module
