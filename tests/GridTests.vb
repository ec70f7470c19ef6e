Imports System.IO

Public Class GridTests
    ''' <summary>
    ''' Column 5 of GridRows is the Message cell, so this gives the grid's message texts in row
    ''' order.
    ''' </summary>
    Private Shared Function Messages(ByVal frm As Form1) As String()
        Return GridRows(frm).Select(Function(r) r(5)).ToArray()
    End Function

    ''' <summary>
    ''' Sends one frame numbered from 1 and waits until the grid holds exactly texts.Length rows, so
    ''' it suits only a grid that is empty beforehand, as at the start or right after a clear.
    ''' </summary>
    Private Shared Sub Receive(ByVal frm As Form1, ByVal scanner As ScannerPeer, ByVal ParamArray texts As String())
        scanner.SendLog(1, texts)
        WaitFor(Function() frm.DataGridView1.Rows.Count = texts.Length, texts.Length & " rows")
    End Sub

    <Fact>
    Public Sub PauseBuffersRecordsAndReplaysThemInOrder()
        WithUsbScanner(Sub(frm, scanner)
                           ' While paused, records are counted but held back from the grid.
                           frm.ButtonPause.PerformClick()
                           scanner.SendLog(1, "one", "two")
                           ' The numbers run 1, 2 and then 5, so 3 and 4 never arrive.
                           scanner.SendLog(5, "five")
                           ' The count is 3: the received records only, with no gap marker
                           ' counted.
                           WaitFor(Function() frm.LabelCount.Text = "3", "three counted")
                           Assert.Equal(0, frm.DataGridView1.Rows.Count)

                           frm.ButtonPause.PerformClick()
                           ' Unpausing replays the held records in arrival order, and the jump
                           ' from 2 to 5 becomes a single "## Missing ##" row, not one row for
                           ' each of the missing numbers 3 and 4.
                           Assert.Equal({"one", "two", "## Missing ##", "five"}, Messages(frm))
                       End Sub)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheGridAndForgetsSequenceNumbers()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "one", "two")
                           ' Button2 empties the grid and sets the count back to 0, as the next
                           ' asserts show.
                           frm.Button2.PerformClick()
                           Assert.Equal(0, frm.DataGridView1.Rows.Count)
                           Assert.Equal("0", frm.LabelCount.Text)

                           ' The same payload again, its numbers starting over: no gap row, nothing dropped.
                           Receive(frm, scanner, "one", "two")
                           ' The No column restarts at 1 and no gap row appears, so the clear also
                           ' dropped the last sequence number seen; the resent 1 and 2 are not
                           ' judged against the old last number 2.
                           Assert.Equal({"1", "2"}, GridRows(frm).Select(Function(r) r(0)))
                       End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesUtf16TabSeparatedLinesHiddenRowsIncluded()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "one", "two")
                           ' Neither row is coloured, so both are hidden now; the save must still
                           ' write them.
                           frm.ButtonHideWhite.PerformClick()
                           ' A fresh GUID name in the temp folder keeps repeated runs from sharing
                           ' or leaving behind one file.
                           Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
                           ' The answer timer starts before the click because the Save As dialog
                           ' is modal: Button3's handler does not return until the dialog closes,
                           ' and only the timer's ticks, pumped by the dialog's own loop, can put
                           ' the path into the file-name box that holds "Log.txt" and press the
                           ' accept button.
                           Using Answer(Of Form)(Sub(dlg)
                                                     dlg.Controls.OfType(Of ComboBox)().First(Function(c) c.Text = "Log.txt").Text = file
                                                     CType(dlg.AcceptButton, Button).PerformClick()
                                                 End Sub, "Save As")
                               frm.Button3.PerformClick()
                           End Using
                           Try
                               ' &HFF &HFE is the little-endian UTF-16 byte order mark, which
                               ' Encoding.Unicode writes first.
                               Assert.Equal(New Byte() {&HFF, &HFE}, IO.File.ReadAllBytes(file).Take(2))
                               ' Each line is the six columns joined by tabs, the empty field
                               ' being the blank Color cell; Tick is written as "1" here, while
                               ' Copy gives "1.000" for the same kind of record.
                               Assert.Equal({"1" & vbTab & "COM7_0000001" & vbTab & "0001" & vbTab & "1" & vbTab & vbTab & "one",
                                             "2" & vbTab & "COM7_0000002" & vbTab & "0001" & vbTab & "2" & vbTab & vbTab & "two"},
                                            IO.File.ReadAllLines(file, System.Text.Encoding.Unicode))
                           Finally
                               IO.File.Delete(file)
                           End Try
                       End Sub)
    End Sub

    <Fact>
    Public Sub SearchMovesToTheNextOrPreviousMatchHonouringCase()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "alpha", "Beta", "beta", "gamma", "beta")
                           ' Searches move from the current cell, so they start from row 0.
                           frm.DataGridView1.CurrentCell = frm.DataGridView1(0, 0)
                           frm.ComboBox1.Text = "beta"
                           frm.CB_Case1.Checked = True
                           ' With the case box ticked, "Beta" in row 1 is skipped and the first
                           ' match below row 0 is row 2.
                           frm.ButtonSrchDown1.PerformClick()
                           Assert.Equal(2, frm.DataGridView1.CurrentRow.Index)
                           frm.ButtonSrchDown1.PerformClick()
                           ' From row 2 the next exact "beta" downward is row 4.
                           Assert.Equal(4, frm.DataGridView1.CurrentRow.Index)
                           frm.ButtonSrchUp1.PerformClick()
                           Assert.Equal(2, frm.DataGridView1.CurrentRow.Index)
                           frm.CB_Case1.Checked = False
                           ' With case ignored, searching up from row 2 reaches "Beta" in row 1.
                           frm.ButtonSrchUp1.PerformClick()
                           Assert.Equal(1, frm.DataGridView1.CurrentRow.Index)
                           ' Four searches for the same text leave one history entry, so a repeat
                           ' is not added again.
                           Assert.Equal({"beta"}, frm.ComboBox1.Items.Cast(Of String)())
                       End Sub)
    End Sub

    <Fact>
    Public Sub HistoryPutsTheLatestSearchFirstAndKeepsTwenty()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "alpha", "beta")
                           frm.DataGridView1.CurrentCell = frm.DataGridView1(0, 0)
                           ' Twenty-one different searches overflow the twenty-entry history by
                           ' one, pushing out the oldest, "text 1".
                           For n As Integer = 1 To 21
                               frm.ComboBox2.Text = "text " & n
                               frm.ButtonSrchDown2.PerformClick()
                           Next
                           ' "text 5" is already in the history, so searching it again moves it to
                           ' the front instead of adding it: the list stays at 20, led by "text
                           ' 5", "text 21", "text 20".
                           frm.ComboBox2.Text = "text 5"
                           frm.ButtonSrchDown2.PerformClick()
                           Dim history = frm.ComboBox2.Items.Cast(Of String)().ToList()
                           Assert.Equal(20, history.Count)
                           Assert.Equal({"text 5", "text 21", "text 20"}, history.Take(3))
                           Assert.DoesNotContain("text 1", history)
                       End Sub)
    End Sub

    <Fact>
    Public Sub StarColoursMatchingRowsWithTheRowsColourButton()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "alpha", "Beta", "gamma")
                           ' AnswerColor(0) clicks the dialog's first coloured swatch and keeps
                           ' its colour in PickedColor.
                           Using AnswerColor(0)
                               frm.ButtonColor3.PerformClick()
                           End Using
                           ' The button keeps the chosen colour as its BackColor, which the later
                           ' star search uses.
                           Assert.Equal(PickedColor, frm.ButtonColor3.BackColor)
                           frm.ComboBox3.Text = "beta"
                           ' The case box is left as it is, so "beta" marks the row holding
                           ' "Beta".
                           frm.ButtonSrchAll3.PerformClick()
                           Dim rows = GridRows(frm)
                           ' The Color cell holds the colour as Color.ToString() text; rows
                           ' without a match keep an empty cell.
                           Assert.Equal({"", PickedColor.ToString(), ""}, rows.Select(Function(r) r(4)))
                           Assert.Equal(PickedColor, frm.DataGridView1.Rows(1).DefaultCellStyle.BackColor)
                           Assert.Equal(Color.White, frm.DataGridView1.Rows(0).DefaultCellStyle.BackColor)
                       End Sub)
    End Sub

    <Fact>
    Public Sub HideWhiteShowsOnlyColouredRowsAndClearColorWhitensThem()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "alpha", "beta", "gamma")
                           frm.ComboBox4.Text = "beta"
                           ' The match in row 1 is coloured with whatever ButtonColor4 holds,
                           ' which is enough for hide-white to keep it shown.
                           frm.ButtonSrchAll4.PerformClick()
                           frm.ButtonHideWhite.PerformClick()
                           Assert.Equal({False, True, False}, frm.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Visible))
                           ' The same button toggles: its caption becomes "Show All", and a second
                           ' click shows every row again.
                           Assert.Equal("Show All", frm.ButtonHideWhite.Text)
                           frm.ButtonHideWhite.PerformClick()
                           Assert.Equal({True, True, True}, frm.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Visible))

                           ' Clear Color empties every Color cell and turns the rows white again.
                           frm.ButtonClearColor.PerformClick()
                           Assert.Equal({"", "", ""}, GridRows(frm).Select(Function(r) r(4)))
                           Assert.Equal(Color.White, frm.DataGridView1.Rows(1).DefaultCellStyle.BackColor)
                       End Sub)
    End Sub

    <Fact>
    Public Sub ContextMenuColoursClearsAndCopiesTheSelectedRows()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "alpha", "beta", "gamma")
                           ' Rows 2 and 0 are selected, in that order, to show that Copy follows
                           ' grid order rather than selection order.
                           frm.DataGridView1.ClearSelection()
                           frm.DataGridView1.Rows(2).Selected = True
                           frm.DataGridView1.Rows(0).Selected = True
                           Using AnswerColor(1)
                               ' Index 1 picks the second coloured swatch, which sets the colour
                               ' of both selected rows.
                               frm.SetColorToolStripMenuItem.PerformClick()
                           End Using
                           Assert.Equal({PickedColor.ToString(), "", PickedColor.ToString()}, GridRows(frm).Select(Function(r) r(4)))

                           frm.CopyToolStripMenuItem.PerformClick()
                           ' Copy writes the selected rows top to bottom, each ending in CRLF,
                           ' with Tick in three decimals ("1.000", "3.000") unlike the grid's "1"
                           ' and "3".
                           Assert.Equal("1" & vbTab & "COM7_0000001" & vbTab & "0001" & vbTab & "1.000" & vbTab & PickedColor.ToString() & vbTab & "alpha" & vbCrLf &
                                        "3" & vbTab & "COM7_0000003" & vbTab & "0001" & vbTab & "3.000" & vbTab & PickedColor.ToString() & vbTab & "gamma" & vbCrLf,
                                        Clipboard.GetText())

                           ' Row 1 had no colour, so after clearing the two selected rows all
                           ' three Color cells are empty.
                           frm.ClearColorToolStripMenuItem.PerformClick()
                           Assert.Equal({"", "", ""}, GridRows(frm).Select(Function(r) r(4)))
                           Assert.Equal(Color.White, frm.DataGridView1.Rows(2).DefaultCellStyle.BackColor)
                       End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickEditsTheMessageAndColourOnOkOnly()
        WithUsbScanner(Sub(frm, scanner)
                           Receive(frm, scanner, "alpha", "beta")
                           ' OnCellDoubleClick is protected, so reflection raises it directly, as
                           ' a double-click on the Message cell (column 5) of row 1 would.
                           Dim doubleClick = Sub() frm.DataGridView1.GetType().GetMethod("OnCellDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm.DataGridView1, New Object() {New DataGridViewCellEventArgs(5, 1)})
                           Dim shown As String = Nothing
                           ' The edit dialog is modal, so its answer timer must be running before
                           ' the double-click opens it.
                           Using Answer(Of FormEdit)(Sub(dlg)
                                                         shown = dlg.LB_No.Text & "|" & dlg.LB_Tick.Text & "|" & dlg.TextBox1.Text
                                                         dlg.TextBox1.Text = "edited"
                                                         Using AnswerColor(2)
                                                             dlg.ButtonColor.PerformClick()
                                                         End Using
                                                         dlg.ButtonOK.PerformClick()
                                                     End Sub)
                               doubleClick()
                           End Using
                           ' The dialog shows the row's No with a "No:" prefix, its Tick and its
                           ' message.
                           Assert.Equal("No:2|2|beta", shown)
                           ' OK writes the edited text and the picked colour into row 1 and leaves
                           ' the other cells unchanged.
                           Assert.Equal({"2", "COM7_0000002", "0001", "2", PickedColor.ToString(), "edited"}, GridRows(frm)(1))
                           Assert.Equal(PickedColor, frm.DataGridView1.Rows(1).DefaultCellStyle.BackColor)

                           ' This time the dialog is cancelled after its text is changed.
                           Using Answer(Of FormEdit)(Sub(dlg)
                                                         dlg.TextBox1.Text = "discarded"
                                                         dlg.ButtonCancel.PerformClick()
                                                     End Sub)
                               doubleClick()
                           End Using
                           ' Cancel leaves the earlier edit in place.
                           Assert.Equal("edited", GridRows(frm)(1)(5))
                       End Sub)
    End Sub

    <Fact>
    Public Sub SearchHistoriesAreSavedOnCloseAndReloadedAtTheNextStart()
        ' Without keepHistory the saved history is wiped first, so the run starts with none.
        Dim frm As Form1 = ShowMain()
        frm.ComboBox6.Text = "needle"
        frm.ButtonSrchAll6.PerformClick()
        ' Closing the form saves the search histories into the settings.
        frm.Close()

        ' keepHistory leaves in place what the last close saved.
        frm = ShowMain(keepHistory:=True)
        frm.ComboBox6.Text = "thread"
        frm.ButtonSrchAll6.PerformClick()
        frm.Close()

        frm = ShowMain(keepHistory:=True)
        Try
            ' The latest search comes first, and ComboBox1 stays empty, so each search box keeps
            ' its own history.
            Assert.Equal({"thread", "needle"}, frm.ComboBox6.Items.Cast(Of String)())
            Assert.Empty(frm.ComboBox1.Items)
        Finally
            frm.Close()
        End Try
    End Sub
End Class
