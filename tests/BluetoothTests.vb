Public Class BluetoothTests
    Private Shared ReadOnly LogStart As Byte() = {&H1B, &H58, &H4C, &H54, &H1F, &HD}
    Private Shared ReadOnly CaptureStart As Byte() = {&H1B, &H58, &H4C, &H54, &H1E, &HD}

    ''' <summary>
    ''' Runs a test on the main window with Bluetooth ticked and a stand-in Bluetooth scanner's port
    ''' (COM8) opened with the log start command and connected; closes both afterwards.
    ''' </summary>
    Private Shared Sub WithBluetoothScanner(ByVal test As Action(Of Form1, ScannerPeer))
        WithScanner("BT", Sub(frm, scanner)
                              Assert.Equal(LogStart, scanner.Read(LogStart.Length))
                              WaitFor(Function() frm.LabelConnect.Enabled, "connected once DSR rises")
                              test(frm, scanner)
                          End Sub)
    End Sub

    <Fact>
    Public Sub TickingBluetoothOpensThePortLabelsRowsWithTheSerialAndMessage8001UnticksIt()
        WithBluetoothScanner(Sub(frm, scanner)
                                 scanner.SendFrame(ScannerPeer.Frame(0, 0, ScannerPeer.Record(5, 1, 1000, "Over the air", False)))
                                 WaitFor(Function() frm.DataGridView1.Rows.Count = 1, "one row")
                                 Assert.Equal("654321_0000005", GridRows(frm)(0)(1))

                                 SendMessage(frm, &H8001, IntPtr.Zero, IntPtr.Zero)
                                 Assert.False(frm.CB_Bluetooth.Checked)
                                 WaitFor(Function() scanner.Closed(), "port closed")
                             End Sub)
    End Sub

    <Fact>
    Public Sub CaptureWindowShowsFramesAndBlanksOnDisconnect()
        WithBluetoothScanner(Sub(frm, scanner)
                                 ' The capture window reopens the port with the capture start command.
                                 frm.ButtonCapture.PerformClick()
                                 WaitFor(Function() scanner.Closed(), "port closed for the capture start")
                                 ' The capture window starts its close and reopen updates on two threads in no fixed
                                 ' order; one more forced update, as its own buttons issue, leaves the port open.
                                 frm.ComportMngr.UpdatePorts(New ComportManager.UpdatePortParams(True, False, ""))
                                 scanner.Accept()
                                 Assert.Equal(CaptureStart, scanner.Read(CaptureStart.Length))
                                 Dim capture As FormCapture = Application.OpenForms.OfType(Of FormCapture)().Single()

                                 ' One segment of all 160 rows, 128 pixels a row in RGB order: red above, blue below.
                                 Dim body As New List(Of Byte)
                                 body.AddRange(BitConverter.GetBytes(1US))
                                 body.AddRange(BitConverter.GetBytes(1US))
                                 body.AddRange(BitConverter.GetBytes(&HFFFFUS))
                                 body.AddRange(BitConverter.GetBytes(0US))
                                 body.AddRange(BitConverter.GetBytes(160US))
                                 For y As Integer = 0 To 159
                                     For x As Integer = 0 To 127
                                         body.AddRange(If(y < 80, {CByte(255), CByte(0), CByte(0)}, {CByte(0), CByte(0), CByte(255)}))
                                     Next
                                 Next
                                 Dim record = BitConverter.GetBytes(CShort(body.Count \ 2)).Concat(body).ToArray()
                                 scanner.SendFrame(ScannerPeer.Frame(0, 0, record))
                                 Dim screen = CType(capture.PictureBoxScreen.Image, Bitmap)
                                 WaitFor(Function() screen.GetPixel(10, 10).ToArgb() = Color.Red.ToArgb(), "red shown")
                                 Assert.Equal(Color.Blue.ToArgb(), screen.GetPixel(10, 150).ToArgb())
                                 Assert.Equal(0, frm.DataGridView1.Rows.Count)

                                 scanner.Dispose()
                                 WaitFor(Function() screen.GetPixel(10, 10).ToArgb() = Color.Black.ToArgb(), "blanked on disconnect")
                                 Assert.Equal(Color.Black.ToArgb(), screen.GetPixel(10, 150).ToArgb())
                             End Sub)
    End Sub
End Class
