''' <summary>
''' Tests Form1's Bluetooth port against a scanner played by ScannerPeer, on a port listed in
''' DeviceTable's folder. It covers opening with the start command that picks log or capture mode,
''' rows labelled with the device's serial, unticking through a window message, and reconnection. It
''' also covers the capture window, which draws image frames, saves them as PNGs and blanks when the
''' link drops. WithBluetoothScanner checks the log start command and the connection before each
''' test body runs.
''' </summary>
Public Class BluetoothTests
    ''' <summary>
    ''' ESC "XLT", then &amp;H1F for log, then CR; the scanner takes the mode from the last byte
    ''' before CR.
    ''' </summary>
    Private Shared ReadOnly LogStart As Byte() = {&H1B, &H58, &H4C, &H54, &H1F, &HD}
    Private Shared ReadOnly CaptureStart As Byte() = {&H1B, &H58, &H4C, &H54, &H1E, &HD}

    ''' <summary>
    ''' Runs a test on the main window with Bluetooth ticked and a stand-in Bluetooth scanner's port
    ''' (COM8) opened with the log start command and connected; closes both afterwards.
    ''' </summary>
    Private Shared Sub WithBluetoothScanner(ByVal test As Action(Of Form1, ScannerPeer))
        WithScanner("BT", Sub(frm, scanner)
                              ' Opening must send exactly the log start command before anything
                              ' else.
                              Assert.Equal(LogStart, scanner.Read(LogStart.Length))
                              ' LabelConnect.Enabled shows the connection; it follows DSR, so it
                              ' is awaited rather than asserted.
                              WaitFor(Function() frm.LabelConnect.Enabled, "connected once DSR rises")
                              test(frm, scanner)
                          End Sub)
    End Sub

    <Fact>
    Public Sub TickingBluetoothOpensThePortLabelsRowsWithTheSerialAndMessage8001UnticksIt()
        ' A headset is connected beside the scanner; it has no COM port.
        Dim headset As String = IO.Path.Combine(DeviceTable.Folder, "HEADSET.txt")
        ' Written only later, with Port and Type alone, so any lookup of its DeviceID, HardwareID
        ' or Name keys fails.
        Dim unreadable As String = IO.Path.Combine(DeviceTable.Folder, "COM9.txt")
        IO.Directory.CreateDirectory(DeviceTable.Folder)
        ' A Bluetooth entry with an empty Port and its own IDs; the scanner's port must still be
        ' chosen over it.
        IO.File.WriteAllLines(headset, {"Port=", "Type=BT", "DeviceID=BTHENUM\{0000111E-0000-1000-8000-00805F9B34FB}_LOCALMFG&0002\7&1&0&112233445566_C00000000", "HardwareID=BTHENUM\{0000111E-0000-1000-8000-00805F9B34FB}_LOCALMFG&0002", "Name=Headset", "DeviceName=Headset"})
        Try
            WithBluetoothScanner(Sub(frm, scanner)
                                     ' Descriptor is DeviceName as DeviceTable.Write builds it,
                                     ' "OPH-5000i[" & serial & "]", so the scanner's serial here
                                     ' is 654321.
                                     Assert.Equal("OPH-5000i[654321]", CType(frm.ComportMngr.openedPorts(0), ComportManager.OpenedPort).Descriptor)
                                     ' Record(5, 1, 1000, "Over the air") has a 22-byte body (4 +
                                     ' 2 + 4 + 12), so its word count is 11. With that count word
                                     ' added, the payload is 24 bytes, giving 12 words in the
                                     ' frame header.
                                     scanner.SendFrame(ScannerFrames.Frame(0, 0, ScannerFrames.Record(5, 1, 1000, "Over the air", False)))
                                     WaitFor(Function() frm.DataGridView1.Rows.Count = 1, "one row")
                                     ' The second column holds the serial, an underscore and
                                     ' sequence 5 padded to seven digits.
                                     Assert.Equal("654321_0000005", GridRows(frm)(0)(1))

                                     ' Form1 unticks Bluetooth on &H8001 before the call returns;
                                     ' the port then closes and the connection drops.
                                     SendMessage(frm, &H8001, IntPtr.Zero, IntPtr.Zero)
                                     Assert.False(frm.CB_Bluetooth.Checked)
                                     WaitFor(Function() scanner.Closed(), "port closed")
                                     WaitFor(Function() Not frm.LabelConnect.Enabled, "disconnected")

                                     ' Ticked again; once the port is open, a device whose properties can't be read
                                     ' makes the search at the connection fail: the connection is still reported.
                                     frm.CB_Bluetooth.Checked = True
                                     ' Waits up to 10 s for the port to open, so COM9's entry
                                     ' appears after opening but before the connection.
                                     Assert.True(Threading.SpinWait.SpinUntil(Function() frm.ComportMngr.openedPorts.Count > 0, 10000))
                                     IO.File.WriteAllLines(unreadable, {"Port=COM9", "Type=USB"})
                                     ' The reconnection triggers the search that meets COM9, and
                                     ' LabelConnect must still become enabled.
                                     scanner.Accept()
                                     WaitFor(Function() frm.LabelConnect.Enabled, "connected again")
                                     ' Closing the scanner's side drops the link, and Form1 must
                                     ' show the disconnection.
                                     scanner.Dispose()
                                     WaitFor(Function() Not frm.LabelConnect.Enabled, "disconnected on unplugging")
                                 End Sub)
        Finally
            ' File.Delete does not throw for a missing file, so cleanup works if the test stopped
            ' before COM9 was written.
            IO.File.Delete(headset)
            IO.File.Delete(unreadable)
        End Try
    End Sub

    <Fact>
    Public Sub CaptureWindowShowsFramesSavesThemAsPngsAndBlanksOnDisconnect()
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
                                 ' The pixel checks read this Bitmap object, so they pass only
                                 ' when frames are drawn into it.
                                 Dim screen = CType(capture.PictureBoxScreen.Image, Bitmap)

                                 ' One segment of all 160 rows, 128 pixels a row in RGB order: top above row 80, bottom below.
                                 Dim sendScreen = Sub(top As Color, bottom As Color)
                                                      Dim body As New List(Of Byte)
                                                      ' Same layout as the scanner's CaptureRecord: count
                                                      ' 1, one segment and PSW &HFFFF, then start row 0
                                                      ' and 160 rows.
                                                      body.AddRange(BitConverter.GetBytes(1US))
                                                      body.AddRange(BitConverter.GetBytes(1US))
                                                      body.AddRange(BitConverter.GetBytes(&HFFFFUS))
                                                      body.AddRange(BitConverter.GetBytes(0US))
                                                      body.AddRange(BitConverter.GetBytes(160US))
                                                      For y As Integer = 0 To 159
                                                          Dim c = If(y < 80, top, bottom)
                                                          For x As Integer = 0 To 127
                                                              body.AddRange({c.R, c.G, c.B})
                                                          Next
                                                      Next
                                                      ' The body is 10 + 160 × 128 × 3 = 61450 bytes, so
                                                      ' the word count is 30725, within CShort's range.
                                                      Dim record = BitConverter.GetBytes(CShort(body.Count \ 2)).Concat(body).ToArray()
                                                      scanner.SendFrame(ScannerFrames.Frame(0, 0, record))
                                                      WaitFor(Function() screen.GetPixel(10, 10).ToArgb() = top.ToArgb(), "top shown")
                                                      ' Checked right after the top appears, so the frame
                                                      ' must already be drawn whole.
                                                      Assert.Equal(bottom.ToArgb(), screen.GetPixel(10, 150).ToArgb())
                                                  End Sub
                                 sendScreen(Color.Red, Color.Blue)
                                 Assert.Equal(0, frm.DataGridView1.Rows.Count)

                                 ' The camera and the movie save into <Pictures>/LogReceiverOPH; here Pictures is a
                                 ' temporary folder named in the XDG user-dirs file that Mono reads.
                                 Dim config = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
                                 Dim pictures = IO.Path.Combine(config, "Pictures")
                                 IO.Directory.CreateDirectory(config)
                                 IO.File.WriteAllText(IO.Path.Combine(config, "user-dirs.dirs"), "XDG_PICTURES_DIR=""" & pictures & """" & vbLf)
                                 Dim oldConfig = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
                                 Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
                                 Try
                                     capture.Button_Camera.PerformClick()
                                     Assert.False(IO.Directory.Exists(pictures), "nothing is saved without a Pictures folder")
                                     IO.Directory.CreateDirectory(pictures)
                                     ' Throws until LogReceiverOPH exists, so it is called only
                                     ' after a save.
                                     Dim saved = Function() IO.Directory.GetFiles(IO.Path.Combine(pictures, "LogReceiverOPH"), "*.png")
                                     capture.Button_Camera.PerformClick()
                                     Using png As New Bitmap(saved().Single())
                                         Assert.Equal(Color.Red.ToArgb(), png.GetPixel(10, 10).ToArgb())
                                         Assert.Equal(Color.Blue.ToArgb(), png.GetPixel(10, 150).ToArgb())
                                     End Using

                                     capture.Button_Movie.PerformClick()
                                     sendScreen(Color.Lime, Color.Red)
                                     ' With the movie on, the frame adds a second PNG.
                                     WaitFor(Function() saved().Length = 2, "a PNG for the update while the movie is on")
                                     capture.Button_MovieRec.PerformClick()
                                     sendScreen(Color.Red, Color.Blue)
                                     ' After Button_MovieRec, sendScreen has waited for the frame
                                     ' to be shown, and still no file is added.
                                     Assert.Equal(2, saved().Length)
                                 Finally
                                     Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", oldConfig)
                                     IO.Directory.Delete(config, True)
                                 End Try

                                 scanner.Dispose()
                                 ' The whole screen turns black, so both halves are checked.
                                 WaitFor(Function() screen.GetPixel(10, 10).ToArgb() = Color.Black.ToArgb(), "blanked on disconnect")
                                 Assert.Equal(Color.Black.ToArgb(), screen.GetPixel(10, 150).ToArgb())
                             End Sub)
    End Sub
End Class
