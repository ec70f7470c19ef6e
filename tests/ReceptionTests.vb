Public Class ReceptionTests
    <Fact>
    Public Sub TickingUsbOpensTheScannerPortAndShowsConnected()
        WithUsbScanner(Sub(frm, scanner)
                           WaitFor(Function() frm.LabelConnect.Enabled, "CONNECTED shown")
                           ' Only COM7 is connected.
                           Assert.Equal(1, frm.ComportMngr.connectedPortCount)

                           frm.CB_Usb.Checked = False
                           WaitFor(Function() scanner.Closed(), "port closed")
                           WaitFor(Function() Not frm.LabelConnect.Enabled, "CONNECTED cleared")
                           Assert.Empty(frm.ComportMngr.openedPorts)

                           ' Ticked again while the window reads the opened ports without pumping, as SCREEN
                           ' CAPTURE does: the update must not hold the list while it waits on the window.
                           frm.CB_Usb.Checked = True
                           Dim ui As Threading.Thread = Threading.Thread.CurrentThread
                           ' SpinUntil gives up by itself after ten seconds; the watchdog covers a
                           ' block inside the check itself, such as waiting on a lock, which
                           ' Interrupt ends with ThreadInterruptedException instead of hanging the
                           ' run.
                           Using watchdog As New Threading.Timer(Sub() ui.Interrupt(), Nothing, 10000, Threading.Timeout.Infinite)
                               ' No messages are pumped here, so the opened-ports list must fill
                               ' without this thread handling any window message.
                               Assert.True(Threading.SpinWait.SpinUntil(Function() frm.ComportMngr.openedPorts.Count > 0, 10000))
                           End Using
                           ' The reopened port is a new connection, so the peer accepts it before
                           ' the label can turn on again.
                           scanner.Accept()
                           WaitFor(Function() frm.LabelConnect.Enabled, "CONNECTED shown again")
                       End Sub)
    End Sub

    <Fact>
    Public Sub FramesBecomeRowsAndAreAcknowledged()
        WithUsbScanner(Sub(frm, scanner)
                           Dim v2 = ScannerFrames.Frame(2, &H1234US,
                               ScannerFrames.Record(41, &H12US, (1UL << 32) + 123456UL, "First", True),
                               ScannerFrames.Record(42, &HABCDUS, 2000, "Second", True))
                           Assert.Equal(ScannerFrames.Ack, scanner.SendFrame(v2))
                           Dim v0 = ScannerFrames.Frame(0, 0, ScannerFrames.Record(43, 1, 5500, "Third", False))
                           Assert.Equal(ScannerFrames.Ack, scanner.SendFrame(v0))
                           WaitFor(Function() frm.DataGridView1.Rows.Count = 3, "three rows")

                           Dim rows = GridRows(frm)
                           ' The ID is the port and the sequence number padded to seven digits (41
                           ' gives "COM7_0000041"), PSW is four hex digits (&H12 gives "0012"),
                           ' and Tick is divided by 1000: 2^32 + 123456 = 4295090752 gives
                           ' "4295090.752".
                           Assert.Equal({"1", "COM7_0000041", "0012", "4295090.752", "", "First"}, rows(0))
                           Assert.Equal({"2", "COM7_0000042", "ABCD", "2", "", "Second"}, rows(1))
                           ' A tick of 5500 shows as "5.5", and the V0 frame's record takes the
                           ' next No, 3.
                           Assert.Equal({"3", "COM7_0000043", "0001", "5.5", "", "Third"}, rows(2))
                           Assert.Equal("3", frm.LabelCount.Text)
                       End Sub)
    End Sub

    <Fact>
    Public Sub SplitFramesAreJoinedAndBrokenFramesAreDropped()
        WithUsbScanner(Sub(frm, scanner)
                           ' A frame in three reads.
                           Dim frame = ScannerFrames.Frame(0, 0, ScannerFrames.Record(1, 1, 1000, "Split", False))
                           ' The frame arrives as 3 bytes, then 10, then the rest; only the last
                           ' part completes it and brings the acknowledgement.
                           scanner.Send(frame.Take(3).ToArray())
                           Pump(200)
                           scanner.Send(frame.Skip(3).Take(10).ToArray())
                           Pump(200)
                           Assert.Equal(ScannerFrames.Ack, scanner.SendFrame(frame.Skip(13).ToArray()))

                           ' An unknown start mark and a frame whose end mark is wrong are dropped unanswered.
                           scanner.Send({&HFA, &HFB, &HFC, &H1})
                           Pump(200)
                           Dim broken = ScannerFrames.Frame(0, 0, ScannerFrames.Record(2, 1, 1000, "Broken", False))
                           ' Zeroing the last byte spoils the end mark, so the whole frame is
                           ' discarded.
                           broken(broken.Length - 1) = 0
                           scanner.Send(broken)
                           Pump(300)
                           ' So is a header whose length could never fit the buffer, as line noise gives.
                           scanner.Send({&HFA, &HFB, &HFC, &HFD, &HFF, &HFF})
                           Pump(200)
                           ' A good frame is still acknowledged after the junk, and its number 2
                           ' follows the joined frame's 1, so no gap row appears.
                           Assert.Equal(ScannerFrames.Ack, scanner.SendFrame(ScannerFrames.Frame(0, 0, ScannerFrames.Record(2, 1, 1000, "Next", False))))
                           WaitFor(Function() frm.DataGridView1.Rows.Count = 2, "two rows")
                           Assert.Equal({"Split", "Next"}, GridRows(frm).Select(Function(r) r(5)))
                           ' No bytes are left unread, so none of the dropped frames was answered.
                           Assert.False(scanner.Stream.DataAvailable)
                       End Sub)
    End Sub

    <Fact>
    Public Sub TextIsCleanedRepeatsAreDroppedAndGapsAreMarked()
        WithUsbScanner(Sub(frm, scanner)
                           Dim first = ScannerFrames.Frame(0, 0, ScannerFrames.Record(7, 1, 1000, "A" & vbCr & "B" & vbLf & "C" & vbTab & "D", False))
                           scanner.SendFrame(first)
                           ' The repeat of number 7 is still answered, since SendFrame waits for a
                           ' reply, but it adds no row.
                           scanner.SendFrame(first)
                           scanner.SendFrame(ScannerFrames.Frame(0, 0, ScannerFrames.Record(9, 1, 1000, "After", False)))
                           WaitFor(Function() frm.DataGridView1.Rows.Count = 3, "three rows")
                           Dim rows = GridRows(frm)
                           ' CR becomes "←", LF "↓" and Tab "→", keeping the message on one line.
                           Assert.Equal({"1", "COM7_0000007", "0001", "1", "", "A←B↓C→D"}, rows(0))
                           ' Number 9 after 7 leaves 8 missing, marked by a row with a zero ID,
                           ' PSW and Tick.
                           Assert.Equal({"2", "COM7_00000000", "0000", "0", "", "## Missing ##"}, rows(1))
                           Assert.Equal({"3", "COM7_0000009", "0001", "1", "", "After"}, rows(2))
                       End Sub)
    End Sub
End Class
