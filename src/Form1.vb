' Main window that turns byte messages from ComportMngr into rows of a log grid, and offers
' search, coloring, filtering, export and capture windows around that grid. ReceivedEvent splits
' each message into length-prefixed records and drops a message identical to the previous one from
' the same port. It passes text records to addDataItem, or to DataListPaused while paused, and
' passes records whose PSW is FFFF to that port's capture window. addDataItem numbers rows, keeps
' the last sequence number per row label and inserts a placeholder row when one is skipped. Row
' color acts as the filter key: white means uncolored, and the POS_COLOR cell holds the color name
' or an empty string.
Imports System.Text
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Public Class Form1
    ''' <summary>
    ''' Created at the end of Form1_Load. Its ConnectedEvent, DisconnectedEvent and ReceivedEvent
    ''' drive the handlers below, and the USB, Bluetooth and capture controls read or set its
    ''' members.
    ''' </summary>
    Public WithEvents ComportMngr As ComportManager

    ''' <summary>
    ''' Keyed by port name. Each value is a Hashtable whose "CaptureForm" entry is the FormCapture
    ''' for that port and whose "Capture" entry is a Boolean that gates image updates; entries are
    ''' added by ButtonCapture_Click.
    ''' </summary>
    Public CurrentCaptures As New Hashtable
    ''' <summary>
    ''' Maps a port name to the serial number from ConnectedEvent; a non-empty value replaces the
    ''' port label shown in received rows.
    ''' </summary>
    Public CurrentSerielOfPorts As New Hashtable

    ''' <summary>
    ''' Set by ConnectedEvent and cleared when DisconnectedEvent reports Number zero, in step with
    ''' LabelConnect.Enabled.
    ''' </summary>
    Private NowConnected As Boolean = False
    Private AgreeEULA As Boolean = False
    ''' <summary>
    ''' Maps a port name to the last message array received on it, so an identical repeat of the
    ''' whole message is dropped. Button2 clears it.
    ''' </summary>
    Private prevReceivedMessage As New Hashtable
    ''' <summary>
    ''' Running row number shown in POS_NO; placeholder rows for missing sequence numbers also take
    ''' a number.
    ''' </summary>
    Private LineNumber As Integer = 0
    ''' <summary>
    ''' Keyed by the row label (port name, terminal ID or serial), not by port name, and holds the
    ''' last sequence number added under that label.
    ''' </summary>
    Private PrevSeqNo As New Hashtable
    ''' <summary>
    ''' DataItem records received while NowPaused is set; they are replayed in arrival order when
    ''' the pause ends.
    ''' </summary>
    Private DataListPaused As New ArrayList
    ''' <summary>
    ''' Toggled by ButtonPause_Click; while True, ReceivedEvent buffers text records instead of
    ''' adding rows.
    ''' </summary>
    Private NowPaused As Boolean
    ''' <summary>
    ''' Index-aligned arrays: entry i of ComboBox, CB_Case, ButtonSrchDown, ButtonSrchUp,
    ''' ButtonColor and ButtonSrchAll belong to the same search row, and each click handler finds i
    ''' by locating the sender in its own array.
    ''' </summary>
    Private ComboBox(5) As ComboBox
    Private CB_Case(5) As CheckBox
    Private ButtonSrchDown(5) As Button
    Private ButtonSrchUp(5) As Button
    Private ButtonColor(5) As Button
    Private ButtonSrchAll(5) As Button
    Private ColorInitialised As Boolean = False
    ''' <summary>
    ''' Sixteen entries, the size of the ColorDialog custom color set. It is shared by all six color
    ''' buttons and passed to the dialog only once ColorInitialised is set.
    ''' </summary>
    Private CustomColor(15) As Integer
    Private BitmapCaptureArray(61440 - 1) As Byte
    Private canvas As Image
    Private g As Graphics
    Private AppLoadPath As String

    ''' <summary>
    ''' One decoded text record held in DataListPaused, carrying exactly the arguments addDataItem
    ''' takes.
    ''' </summary>
    Private Class DataItem
        Public port As String
        Public seq As UInteger
        Public psw As UInteger
        Public tick As ULong
        Public msg As String

        Public Sub New(_port As String, _seq As UInteger, _psw As UInteger, _tick As ULong, _msg As String)
            port = _port
            seq = _seq
            psw = _psw
            tick = _tick
            msg = _msg
        End Sub
    End Class

    Private Class screenCapture
        Public portName As String
        Public form As Form

        Public Sub New(name As String, frm As Form)
            portName = name
            form = frm
        End Sub
    End Class

    ''' <summary>
    ''' Column indexes of DataGridView1; export and copy write the columns in this order, tab
    ''' separated.
    ''' </summary>
    Private Const POS_NO = 0
    Private Const POS_PORT_SEQ = 1
    Private Const POS_PSW = 2
    Private Const POS_TICK = 3
    Private Const POS_COLOR = 4
    Private Const POS_MESSAGE = 5
    ''' <summary>
    ''' Windows device-change notification, forwarded by WndProc to ComportMngr.onDeviceChanged.
    ''' </summary>
    Private Const WM_DEVICECHANGE As UInt32 = 537
    ''' <summary>
    ''' Application message id handled in WndProc. It clears CB_Bluetooth, whose CheckedChanged
    ''' handler then turns off EnableBluetooth.
    ''' </summary>
    Private Const WM_APP_DISABLE_BLUETOOTH As UInt32 = 32769

    ''' <summary>
    ''' Native byte comparison used by ByteArrayCompare; it returns 0 when the first count bytes of
    ''' both arrays match.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("msvcrt.dll", EntryPoint:="memcmp", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Private Shared Function memcmp(ByVal b1 As Byte(), ByVal b2 As Byte(), ByVal count As UIntPtr) As Integer
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Until the setting is set, Form2 is shown modally. Any result other than OK closes the
        ' window before ComportMngr is created, so no port is handled.
        If Not My.Settings.AcceptEULA Then
            Dim frm As Form = New Form2()
            frm.ShowDialog()
            If frm.DialogResult <> Windows.Forms.DialogResult.OK Then
                Me.Close()
                Exit Sub
            End If
            frm.Dispose()
        End If
        ' AgreeEULA is set once the agreement is accepted, now or in an earlier run, and it decides
        ' whether search history is saved on close.
        AgreeEULA = True

        ' The AppLoad button is shown only when a path was found, so ButtonAppLoad_Click never
        ' starts a process with a Nothing path.
        AppLoadPath = GetAppLoadPath()
        If AppLoadPath Is Nothing Then
            ButtonAppLoad.Visible = False
        Else
            ButtonAppLoad.Visible = True
        End If

        ' The control arrays must be filled before ReloadSearchSettings, which adds history items
        ' through ComboBox(i).
        Me.ComboBox(0) = ComboBox1
        Me.ComboBox(1) = ComboBox2
        Me.ComboBox(2) = ComboBox3
        Me.ComboBox(3) = ComboBox4
        Me.ComboBox(4) = ComboBox5
        Me.ComboBox(5) = ComboBox6

        Me.CB_Case(0) = CB_Case1
        Me.CB_Case(1) = CB_Case2
        Me.CB_Case(2) = CB_Case3
        Me.CB_Case(3) = CB_Case4
        Me.CB_Case(4) = CB_Case5
        Me.CB_Case(5) = CB_Case6

        Me.ButtonSrchDown(0) = ButtonSrchDown1
        Me.ButtonSrchDown(1) = ButtonSrchDown2
        Me.ButtonSrchDown(2) = ButtonSrchDown3
        Me.ButtonSrchDown(3) = ButtonSrchDown4
        Me.ButtonSrchDown(4) = ButtonSrchDown5
        Me.ButtonSrchDown(5) = ButtonSrchDown6

        Me.ButtonSrchUp(0) = ButtonSrchUp1
        Me.ButtonSrchUp(1) = ButtonSrchUp2
        Me.ButtonSrchUp(2) = ButtonSrchUp3
        Me.ButtonSrchUp(3) = ButtonSrchUp4
        Me.ButtonSrchUp(4) = ButtonSrchUp5
        Me.ButtonSrchUp(5) = ButtonSrchUp6

        Me.ButtonColor(0) = ButtonColor1
        Me.ButtonColor(1) = ButtonColor2
        Me.ButtonColor(2) = ButtonColor3
        Me.ButtonColor(3) = ButtonColor4
        Me.ButtonColor(4) = ButtonColor5
        Me.ButtonColor(5) = ButtonColor6

        Me.ButtonSrchAll(0) = Me.ButtonSrchAll1
        Me.ButtonSrchAll(1) = Me.ButtonSrchAll2
        Me.ButtonSrchAll(2) = Me.ButtonSrchAll3
        Me.ButtonSrchAll(3) = Me.ButtonSrchAll4
        Me.ButtonSrchAll(4) = Me.ButtonSrchAll5
        Me.ButtonSrchAll(5) = Me.ButtonSrchAll6

        ResizeListbox()
        ReloadSearchSettings()

        ' Created last so that the handlers for its events find the arrays and the grid size
        ' already set up.
        ComportMngr = New ComportManager(Me)
    End Sub

    Private Sub Form1_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        If AgreeEULA Then
            SaveSearchSettings()
        End If
    End Sub

    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ResizeListbox()
    End Sub

    ''' <summary>
    ''' Keeps the grid 24 pixels narrower and 140 pixels shorter than the form, leaving a fixed
    ''' margin for the other controls.
    ''' </summary>
    Private Sub ResizeListbox()
        DataGridView1.Width = Me.Width - 24
        DataGridView1.Height = Me.Height - 140
    End Sub

    ''' <summary>
    ''' Serializable holder for one search row's combo box history; XmlSerializer needs the public
    ''' field and the parameterless constructor.
    ''' </summary>
    Public Class SearchSettings
        Public history As ArrayList

        Public Sub New()
            history = New ArrayList
        End Sub
    End Class

    ''' <summary>
    ''' Builds an ArrayList of six SearchSettings, one per search row in index order, and stores it
    ''' as an XML string in My.Settings.SearchHistory. ReloadSearchSettings reads that list back by
    ''' position.
    ''' </summary>
    Private Sub SaveSearchSettings()
        Dim cbs As ArrayList = New ArrayList
        Dim i As Integer, j As Integer
        For i = 0 To 5
            Dim ss As SearchSettings = New SearchSettings
            For j = 0 To ComboBox(i).Items.Count - 1
                ss.history.Add(ComboBox(i).Items(j))
            Next
            cbs.Add(ss)
        Next

        Dim currentTypes() As Type = {GetType(SearchSettings)}
        ' SearchSettings is passed as an extra type so the serializer can write and read the
        ' untyped ArrayList elements.
        Dim SearchSettingsSerializer As XmlSerializer = New XmlSerializer(GetType(ArrayList), currentTypes)
        Dim SerializedBytes As Byte()
        Using Stream As System.IO.MemoryStream = New System.IO.MemoryStream
            SearchSettingsSerializer.Serialize(Stream, cbs)
            SerializedBytes = Stream.ToArray()
        End Using

        ' The XML bytes are turned into a UTF-8 string because the setting holds a string;
        ' ReloadSearchSettings encodes it back with UTF-8 before parsing.
        Dim SerializedString As String = System.Text.Encoding.UTF8.GetString(SerializedBytes)
        My.Settings.SearchHistory = SerializedString
        My.Settings.Save()
    End Sub

    Private Sub ReloadSearchSettings()
        ' Reload rereads the stored settings, dropping any unsaved in-memory value, before the
        ' history is read.
        My.Settings.Reload()

        Dim SerializedString As String = My.Settings.SearchHistory
        ' An empty or missing setting, as on first start, leaves all six combo boxes empty.
        If SerializedString IsNot Nothing AndAlso SerializedString <> "" Then
            Dim SerializedBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(SerializedString)

            Dim currentTypes() As Type = {GetType(SearchSettings)}
            Dim SearchSettingsSerializer As XmlSerializer = New XmlSerializer(GetType(ArrayList), currentTypes)

            Dim AppSearchs As ArrayList

            Using Stream As Stream = New MemoryStream(SerializedBytes)
                Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(Stream)
                    AppSearchs = SearchSettingsSerializer.Deserialize(reader)
                End Using
            End Using

            Dim i As Integer, j As Integer, Count As Integer
            ' Entry i restores ComboBox(i), so the stored list is read as six entries in the order
            ' SaveSearchSettings wrote them. Items keep their saved order, which is most recent
            ' first as updateComboBox keeps it.
            For i = 0 To 5
                Count = AppSearchs(i).history.Count - 1
                For j = 0 To Count
                    Dim element As String = AppSearchs(i).history(j)
                    ComboBox(i).Items.Add(element)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The base handler runs first; the two messages below are handled in addition to it, not
    ''' instead of it.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        ' ComportMngr is Nothing while the agreement is shown at the first start.
        If m.Msg = WM_DEVICECHANGE AndAlso ComportMngr IsNot Nothing Then
            ComportMngr.onDeviceChanged(m)
        ElseIf m.Msg = WM_APP_DISABLE_BLUETOOTH Then
            CB_Bluetooth.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Marks the link as up and records the serial number reported for the port, which
    ''' ReceivedEvent then uses as the row label.
    ''' </summary>
    Private Sub ComportMngr_ConectedEvent(sender As Object, e As ConnectedEventArgs) Handles ComportMngr.ConnectedEvent
        NowConnected = True
        LabelConnect.Enabled = True

        CurrentSerielOfPorts(e.Port.portName) = e.SerialNumber
    End Sub

    Private Sub ComportMngr_DisconectedEvent(sender As Object, e As DisconnectedEventArgs) Handles ComportMngr.DisconnectedEvent
        ' An open capture window for the port is sent an empty port name and an empty byte array
        ' through UpdateImage.
        If e.Port IsNot Nothing AndAlso CurrentCaptures(e.Port.portName) IsNot Nothing Then
            Dim list As Hashtable = CurrentCaptures(e.Port.portName)
            If list("Capture") = True Then
                Dim captureForm As FormCapture = list("CaptureForm")
                Dim currentMessage As Byte() = {}
                captureForm.UpdateImage("", currentMessage)
            End If
        End If
        ' The connection label turns off only when the event's Number is zero; other values leave
        ' it as it is.
        If (e.Number = 0) Then
            NowConnected = False
            LabelConnect.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs for each received message. A message is a run of records, each starting with an Int16
    ''' count n of the 16-bit words that follow, so one record is (n + 1) * 2 bytes. For example,
    ''' with V0 and n = 9 the record is 20 bytes: count (2), sequence number (4), PSW (2), tick (4)
    ''' and 8 bytes of text.
    ''' </summary>
    Private Sub ComportMngr_ReceivedEvent(sender As Object, e As ReceivedEventArgs) Handles ComportMngr.ReceivedEvent
        Dim i As Integer = 0
        Dim NewData As Boolean = False

        ' LabelCount is greyed while the message is processed and enabled again at the end of a
        ' non-duplicate message; Refresh repaints it at once.
        LabelCount.Enabled = False
        LabelCount.Refresh()
        If e.Message IsNot Nothing Then
            ' A message byte-for-byte equal to the last one from the same port is ignored as a
            ' whole, and the first message from a port is always taken.
            If Me.prevReceivedMessage(e.Port.portName) Is Nothing OrElse (Not ByteArrayCompare(Me.prevReceivedMessage(e.Port.portName), e.Message)) Then
                Me.prevReceivedMessage(e.Port.portName) = e.Message
                While i < e.Message.Length
                    Dim port As String = e.Port.portName
                    Dim terminalId As Integer = e.TerminalID
                    ' The label is the port name, replaced from V3 on by the terminal ID as four
                    ' digits (7 becomes "0007"), then by the serial number from ConnectedEvent
                    ' when that is non-empty. A missing serial entry is Nothing, which VB compares
                    ' equal to "", so it keeps the earlier label.
                    If e.Version >= ProtocolVersion.V3 Then
                        port = Format(terminalId, "0000")
                    End If
                    If CurrentSerielOfPorts(e.Port.portName) <> "" Then
                        port = CurrentSerielOfPorts(e.Port.portName)
                    End If
                    Dim byteNumber As Integer = BitConverter.ToInt16(e.Message, i)
                    Dim Psw As UInteger = BitConverter.ToUInt16(e.Message, i + 6)
                    ' A PSW of FFFF marks an image record; any other value is a text record for
                    ' the grid.
                    If Psw <> &HFFFF Then
                        NewData = True

                        Dim seqNo As UInteger = BitConverter.ToUInt32(e.Message, i + 2)
                        Dim str As String = ""
                        Dim tick As ULong

                        ' V0 has a 32-bit tick and text from offset 12, (n - 5) * 2 bytes long. V2
                        ' and later add a 16-bit high part at offset 12 and move the text to
                        ' offset 14, (n - 6) * 2 bytes long. A version that is neither V0 nor V2
                        ' or later leaves tick at 0 and the text empty.
                        If e.Version = ProtocolVersion.V0 Then
                            tick = BitConverter.ToUInt32(e.Message, i + 8)
                            ' Text bytes are decoded with code page 932 when the UI culture is
                            ' ja-JP and with code page 437 otherwise.
                            If System.Threading.Thread.CurrentThread.CurrentUICulture.Name = "ja-JP" Then
                                str = System.Text.Encoding.GetEncoding(932).GetString(e.Message, i + 12, (byteNumber - 5) * 2)
                            Else
                                str = System.Text.Encoding.GetEncoding(437).GetString(e.Message, i + 12, (byteNumber - 5) * 2)
                            End If
                        ElseIf e.Version >= ProtocolVersion.V2 Then
                            tick = BitConverter.ToUInt32(e.Message, i + 8)
                            ' The tick becomes 48 bits wide: a low part of 16 and a high part of 1
                            ' give 4294967296 + 16 = 4294967312.
                            tick = tick + (CULng(BitConverter.ToUInt16(e.Message, i + 12)) << 32)
                            If System.Threading.Thread.CurrentThread.CurrentUICulture.Name = "ja-JP" Then
                                str = System.Text.Encoding.GetEncoding(932).GetString(e.Message, i + 14, (byteNumber - 6) * 2)
                            Else
                                str = System.Text.Encoding.GetEncoding(437).GetString(e.Message, i + 14, (byteNumber - 6) * 2)
                            End If
                        End If
                        ' NUL characters at both ends of the decoded text are removed.
                        str = str.Trim(ControlChars.NullChar)
                        If Not NowPaused Then
                            ' The grid is disabled while rows are added and enabled again after
                            ' the loop, once the last row has been selected.
                            If DataGridView1.Enabled Then
                                DataGridView1.Enabled = False
                            End If
                            addDataItem(port, seqNo, Psw, tick, str)
                        Else
                            ' While paused the record is only buffered; gap checks and row numbers
                            ' are applied when ButtonPause_Click replays it.
                            Dim d As New DataItem(port, seqNo, Psw, tick, str)
                            DataListPaused.Add(d)
                        End If
                    Else
                        ' The whole message array, not only this record, goes to the port's
                        ' capture window, and only while its "Capture" flag is True.
                        If Not CurrentCaptures(e.Port.portName) Is Nothing Then
                            Dim list As Hashtable = CurrentCaptures(e.Port.portName)
                            If list("Capture") = True Then
                                Dim captureForm As FormCapture = list("CaptureForm")
                                captureForm.UpdateImage(port, e.Message)
                            End If
                        End If
                    End If
                    ' Advances past the record, so n = 9 moves i by 20 bytes; the loop ends once i
                    ' reaches the message length.
                    i += (byteNumber + 1) * 2
                End While
                ' Selecting the last row brings the newest entry into view. While paused, the
                ' count shown is the grid rows plus the buffered records.
                If NewData Then
                    If Not NowPaused Then
                        SelectIndex(DataGridView1.Rows.Count - 1)
                        DataGridView1.PerformLayout()
                        DataGridView1.Enabled = True
                        LabelCount.Text = DataGridView1.Rows.Count
                    Else
                        LabelCount.Text = DataGridView1.Rows.Count + DataListPaused.Count
                    End If
                End If
                LabelCount.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when both arguments are the same array, or when both have the same length and
    ''' bytes; Nothing on one side only gives False.
    ''' </summary>
    Private Shared Function ByteArrayCompare(a() As Byte, b() As Byte) As Boolean
        If Object.ReferenceEquals(a, b) Then
            Return True
        End If
        If a Is Nothing OrElse b Is Nothing OrElse a.Length <> b.Length Then
            Return False
        End If
        Return memcmp(a, b, New UIntPtr(CType(a.Length, UInt32))) = 0
    End Function

    ''' <summary>
    ''' Appends one grid row for a text record. When the previous sequence number under the same
    ''' label is not one less than seq, it first adds a placeholder row. For example, after 41 a
    ''' record with seq 43 adds a "## Missing ##" row and then the row for 43, while seq 42 adds
    ''' only its own row.
    ''' </summary>
    Private Sub addDataItem(port As String, seq As UInteger, psw As UInteger, tick As ULong, msgbody As String)
        Dim CRChar As Char = ChrW(13)
        Dim LFChar As Char = ChrW(10)
        Dim TabChar As Char = ChrW(9)

        ' CR, LF and tab are shown as arrows, so each message stays on one grid line and one line
        ' of the export file.
        msgbody = msgbody.Replace(CRChar, "←"c).Replace(LFChar, "↓"c).Replace(TabChar, "→"c)

        ' The first record under a label never gets a placeholder, since there is no previous
        ' number to compare with.
        If Me.PrevSeqNo(port) IsNot Nothing AndAlso
            CType(Me.PrevSeqNo(port), UInteger) + 1UI <> seq Then
            Dim row2 As New DataGridViewRow

            LineNumber += 1
            row2.CreateCells(DataGridView1)
            row2.Height = 15
            row2.Cells(POS_NO).Value = LineNumber
            ' The placeholder has PSW 0000, tick 0 and no color, so it is white and Hide White
            ' hides it like any other uncolored row.
            row2.Cells(POS_PORT_SEQ).Value = port & "_00000000"
            row2.Cells(POS_PSW).Value = "0000"
            row2.Cells(POS_TICK).Value = 0.0
            row2.Cells(POS_COLOR).Value = ""
            row2.Cells(POS_MESSAGE).Value = "## Missing ##"
            row2.DefaultCellStyle.BackColor = Drawing.Color.White
            DataGridView1.Rows.Add(row2)
        End If

        LineNumber += 1
        ' Stored before the row is built, so the next call compares against this record even when
        ' a placeholder came before it.
        Me.PrevSeqNo(port) = seq

        Dim row As New DataGridViewRow

        row.CreateCells(DataGridView1)
        row.Height = 15
        row.Cells(POS_NO).Value = LineNumber
        ' The sequence number is padded to seven digits (42 gives "0000042") and the PSW is shown
        ' as four hex digits (10 gives "000A").
        row.Cells(POS_PORT_SEQ).Value = port & "_" + Format(seq, "0000000")
        row.Cells(POS_PSW).Value = Format(psw, "X4")
        ' The raw tick is divided by 1000 for display, so 12345 shows as 12.345; Copy formats this
        ' value with three decimals.
        row.Cells(POS_TICK).Value = tick / 1000
        row.Cells(POS_COLOR).Value = ""
        row.Cells(POS_MESSAGE).Value = msgbody
        row.DefaultCellStyle.BackColor = Drawing.Color.White
        DataGridView1.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' Makes the first cell of the row current, which scrolls the row into view. A negative index
    ''' or a hidden row leaves the selection unchanged, since DataGridView does not accept an
    ''' invisible row as current.
    ''' </summary>
    Private Sub SelectIndex(SelectedIndex As Integer)
        If SelectedIndex >= 0 AndAlso DataGridView1.Rows(SelectedIndex).Visible Then
            DataGridView1.CurrentCell = DataGridView1.Rows(SelectedIndex).Cells(0)
        End If
    End Sub

    Private Sub ButtonPause_Click(sender As Object, e As EventArgs) Handles ButtonPause.Click
        ' Resuming replays the buffered records in order through addDataItem, so their row numbers
        ' and gap checks come out as if they had arrived unpaused; the button stays disabled
        ' during the replay.
        NowPaused = Not NowPaused
        If NowPaused Then
            ButtonPause.BackColor = Drawing.Color.DarkGray
        Else
            ButtonPause.Enabled = False
            ButtonPause.Refresh()
            ButtonPause.BackColor = Drawing.Color.DarkOrange
            If DataListPaused.Count <> 0 Then
                DataGridView1.Enabled = False

                For Index As Integer = 0 To DataListPaused.Count - 1
                    addDataItem(DataListPaused(Index).port,
                                 DataListPaused(Index).seq,
                                 DataListPaused(Index).psw,
                                 DataListPaused(Index).tick,
                                 DataListPaused(Index).msg)
                Next

                DataListPaused.Clear()
            End If
            SelectIndex(DataGridView1.Rows.Count - 1)
            DataGridView1.PerformLayout()
            DataGridView1.Enabled = True
            ButtonPause.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Starts a fresh log: row numbers restart at 1, gap checks and duplicate detection forget
    ''' every port, and buffered paused records are dropped.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        LineNumber = 0
        PrevSeqNo = New Hashtable
        prevReceivedMessage = New Hashtable
        LabelCount.Text = 0
        DataGridView1.Rows.Clear()
        DataListPaused.Clear()
    End Sub

    ''' <summary>
    ''' Writes every row, hidden ones included, as tab-separated lines in POS_ order to a UTF-16
    ''' text file; the button stays disabled while the dialog and the write run.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Button3.Enabled = False
        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.FileName = "Log.txt"
        If SaveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then

            Dim sw As New System.IO.StreamWriter(SaveFileDialog1.FileName, False, System.Text.Encoding.Unicode)
            Dim Index As Integer

            For Index = 0 To DataGridView1.Rows.Count - 1
                Dim nextRow As DataGridViewRow = DataGridView1.Rows(Index)
                sw.WriteLine(nextRow.Cells(POS_NO).Value.ToString() & vbTab & nextRow.Cells(POS_PORT_SEQ).Value & vbTab & nextRow.Cells(POS_PSW).Value & vbTab & nextRow.Cells(POS_TICK).Value.ToString() & vbTab & nextRow.Cells(POS_COLOR).Value & vbTab & nextRow.Cells(POS_MESSAGE).Value)
            Next

            sw.Close()
        End If
        Button3.Enabled = True
    End Sub

    <Conditional("DEBUG")>
    Private Sub _WriteLog(ByVal msg As String)
    End Sub

    ''' <summary>
    ''' Greys the search group for the length of a grid loop. Refresh repaints it now because the
    ''' loop keeps the UI thread busy until EnableSearchButton runs.
    ''' </summary>
    Private Sub DisableSearchButton()
        GroupBox1.Enabled = False
        GroupBox1.Refresh()
    End Sub

    Private Sub EnableSearchButton()
        GroupBox1.Enabled = True
    End Sub

    ''' <summary>
    ''' Searches upward from the row above the current one for the first message containing the
    ''' combo box text, case-sensitive when CB_Case(i) is checked. Nothing happens with empty text,
    ''' with no current row, or with the current row at the top.
    ''' </summary>
    Private Sub ButtonSrchUp_Click(sender As Object, e As EventArgs) Handles ButtonSrchUp4.Click, ButtonSrchUp6.Click, ButtonSrchUp5.Click, ButtonSrchUp3.Click, ButtonSrchUp2.Click, ButtonSrchUp1.Click
        Dim i As Integer
        For i = 0 To ButtonSrchUp.Length - 1
            If sender.equals(ButtonSrchUp(i)) Then
                Exit For
            End If
        Next
        If ComboBox(i).Text = "" OrElse
                    DataGridView1.CurrentRow Is Nothing OrElse
                    DataGridView1.Rows.Count() < 1 OrElse DataGridView1.CurrentRow.Index <= 0 Then
            Return
        End If

        ' The search text moves to the top of its history before the search starts.
        updateComboBox(ComboBox(i))
        DisableSearchButton()

        Dim comp As StringComparison
        If CB_Case(i).Checked Then
            comp = StringComparison.Ordinal
        Else
            comp = StringComparison.OrdinalIgnoreCase
        End If
        Dim str As String = ComboBox(i).Text
        For Index As Integer = DataGridView1.CurrentRow.Index - 1 To 0 Step -1
            If DataGridView1.Rows(Index).Cells(POS_MESSAGE).Value.ToString().IndexOf(str, comp) >= 0 Then
                SelectIndex(Index)
                Exit For
            End If
        Next

        EnableSearchButton()
    End Sub

    ''' <summary>
    ''' Works like ButtonSrchUp_Click but scans downward from the row below the current one, and
    ''' returns at once when the current row is the last.
    ''' </summary>
    Private Sub ButtonSrchDown_Click(sender As Object, e As EventArgs) Handles ButtonSrchDown4.Click, ButtonSrchDown6.Click, ButtonSrchDown5.Click, ButtonSrchDown3.Click, ButtonSrchDown2.Click, ButtonSrchDown1.Click
        Dim i As Integer
        For i = 0 To ButtonSrchDown.Length - 1
            If sender.equals(ButtonSrchDown(i)) Then
                Exit For
            End If
        Next
        If ComboBox(i).Text = "" OrElse
                    DataGridView1.CurrentRow Is Nothing OrElse
                    DataGridView1.Rows.Count() < 1 OrElse DataGridView1.CurrentRow.Index >= DataGridView1.Rows.Count() - 1 Then
            Return
        End If

        updateComboBox(ComboBox(i))
        DisableSearchButton()

        Dim comp As StringComparison
        If CB_Case(i).Checked Then
            comp = StringComparison.Ordinal
        Else
            comp = StringComparison.OrdinalIgnoreCase
        End If
        Dim str As String = ComboBox(i).Text
        For Index As Integer = DataGridView1.CurrentRow.Index + 1 To DataGridView1.Rows.Count() - 1
            If DataGridView1.Rows(Index).Cells(POS_MESSAGE).Value.ToString().IndexOf(str, comp) >= 0 Then
                SelectIndex(Index)
                Exit For
            End If
        Next

        EnableSearchButton()
    End Sub

    ''' <summary>
    ''' Colors every row whose message contains this search row's text with the BackColor of
    ''' ButtonColor(i).
    ''' </summary>
    Private Sub ButtonSrchAll_Click(sender As Object, e As EventArgs) Handles ButtonSrchAll4.Click, ButtonSrchAll6.Click, ButtonSrchAll5.Click, ButtonSrchAll3.Click, ButtonSrchAll2.Click, ButtonSrchAll1.Click
        Dim i As Integer
        For i = 0 To ButtonSrchAll.Length - 1
            If sender.equals(ButtonSrchAll(i)) Then
                Exit For
            End If
        Next

        updateComboBox(ComboBox(i))
        SetColor(i, False)
    End Sub

    ''' <summary>
    ''' Matches the search text as a substring of the message column in every row, hidden ones
    ''' included, with the same case rule as the search buttons. When clear is True, or the chosen
    ''' color is white, matching rows become white with an empty POS_COLOR cell, which is how Hide
    ''' White and the edit dialog recognize uncolored rows.
    ''' </summary>
    Private Sub SetColor(idx As Integer, clear As Boolean)
        If ComboBox(idx).Text = "" OrElse DataGridView1.Rows.Count() < 1 Then
            Return
        End If
        updateComboBox(ComboBox(idx))
        DisableSearchButton()

        Dim comp As StringComparison
        If CB_Case(idx).Checked Then
            comp = StringComparison.Ordinal
        Else
            comp = StringComparison.OrdinalIgnoreCase
        End If
        Dim str As String = ComboBox(idx).Text
        Dim color As System.Drawing.Color

        If clear Then
            color = System.Drawing.Color.White
        Else
            color = ButtonColor(idx).BackColor
        End If

        Dim colorstr As String = ""
        If Drawing.Color.White <> color Then
            ' Color.ToString gives text such as "Color [Red]"; any non-empty text here marks the
            ' row as colored.
            colorstr = color.ToString()
        End If

        For Index As Integer = 0 To DataGridView1.Rows.Count() - 1
            If DataGridView1.Rows(Index).Cells(POS_MESSAGE).Value.ToString().IndexOf(str, comp) >= 0 Then
                DataGridView1.Rows(Index).DefaultCellStyle.BackColor = color
                DataGridView1(POS_COLOR, Index).Value = colorstr
            End If
        Next

        EnableSearchButton()
    End Sub

    ''' <summary>
    ''' Picks a color for search row i. The dialog starts at the button's current color, the custom
    ''' color set is shared by all six buttons, and Cancel leaves everything unchanged.
    ''' </summary>
    Private Sub ButtonColor_Click(sender As Object, e As EventArgs) Handles ButtonColor4.Click, ButtonColor6.Click, ButtonColor5.Click, ButtonColor3.Click, ButtonColor2.Click, ButtonColor1.Click
        Dim i As Integer
        For i = 0 To ButtonColor.Length - 1
            If sender.equals(ButtonColor(i)) Then
                Exit For
            End If
        Next
        Dim cdlg As New ColorDialog()
        cdlg.FullOpen = True

        If ColorInitialised = True Then
            cdlg.CustomColors = CustomColor
        End If

        cdlg.Color = ButtonColor(i).BackColor

        If cdlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ButtonColor(i).BackColor = cdlg.Color
            CustomColor = cdlg.CustomColors
            ColorInitialised = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps a most-recent-first history: the text moves to index 0 without duplicates, and once
    ''' there are 21 items the last is dropped, so at most 20 remain.
    ''' </summary>
    Private Sub updateComboBox(cb As ComboBox)
        Dim str As String = cb.Text
        If cb.Items.Contains(str) Then
            cb.Items.Remove(str)
        End If
        cb.Items.Insert(0, str)
        cb.Text = str
        If 20 < cb.Items.Count Then
            cb.Items.RemoveAt(cb.Items.Count() - 1)
        End If
    End Sub

    ''' <summary>
    ''' Opens FormEdit for the double-clicked row with its number, tick and message. On OK, the
    ''' edited message and the color of the dialog's ButtonColor replace the row's, and white
    ''' empties POS_COLOR. Header clicks carry a row index of -1 and are ignored.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If e.RowIndex >= 0 Then
            Dim dlg As New FormEdit
            dlg.LB_No.Text = "No:" & DataGridView1(POS_NO, e.RowIndex).Value
            dlg.LB_Tick.Text = DataGridView1(POS_TICK, e.RowIndex).Value
            dlg.TextBox1.Text = DataGridView1(POS_MESSAGE, e.RowIndex).Value
            ' An empty POS_COLOR cell means uncolored, so the text box then starts white whatever
            ' the row style says.
            If DataGridView1(POS_COLOR, e.RowIndex).Value <> "" Then
                dlg.TextBox1.BackColor = DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor
            Else
                dlg.TextBox1.BackColor = Drawing.Color.White
            End If
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                DataGridView1(POS_MESSAGE, e.RowIndex).Value = dlg.TextBox1.Text
                Dim colorstr As String = ""
                If dlg.ButtonColor.BackColor <> Drawing.Color.White Then
                    colorstr = dlg.ButtonColor.BackColor.ToString()
                End If
                Me.DataGridView1.Rows(e.RowIndex).DefaultCellStyle.BackColor = dlg.ButtonColor.BackColor
                DataGridView1(POS_COLOR, e.RowIndex).Value = colorstr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes every row white and empties POS_COLOR, leaving no row for Hide White to keep.
    ''' </summary>
    Private Sub ButtonClearColor_Click(sender As Object, e As EventArgs) Handles ButtonClearColor.Click
        DisableSearchButton()
        For Index As Integer = 0 To DataGridView1.Rows.Count() - 1
            DataGridView1.Rows(Index).DefaultCellStyle.BackColor = Drawing.Color.White
            DataGridView1(POS_COLOR, Index).Value = ""
        Next
        EnableSearchButton()
    End Sub

    ''' <summary>
    ''' Colors the selected rows. The Static locals keep the last chosen color and custom colors
    ''' between calls, separate from the search row colors, and are given to the dialog only after a
    ''' first OK.
    ''' </summary>
    Private Sub SetColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetColorToolStripMenuItem.Click
        If DataGridView1.SelectedRows.Count() > 0 Then
            Static first As Boolean = False
            Static CustomColor2(15) As Integer
            Static color As Color

            Dim cdlg As New ColorDialog()
            cdlg.FullOpen = True

            If first = True Then
                cdlg.CustomColors = CustomColor2
                cdlg.Color = color
            End If

            If cdlg.ShowDialog() = DialogResult.OK Then
                color = cdlg.Color
                CustomColor2 = cdlg.CustomColors
                first = True
                Dim colorstr As String = ""
                ' White empties the POS_COLOR cell, as in SetColor, so the rows count as
                ' uncolored.
                If color <> Drawing.Color.White Then
                    colorstr = color.ToString()
                End If
                For Each line As DataGridViewRow In DataGridView1.SelectedRows
                    line.DefaultCellStyle.BackColor = color
                    line.Cells(POS_COLOR).Value = colorstr
                Next
            End If
            DataGridView1.Refresh()
        End If
    End Sub

    Private Sub ClearColorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ClearColorToolStripMenuItem.Click
        If DataGridView1.SelectedRows.Count() > 0 Then
            For Each line As DataGridViewRow In DataGridView1.SelectedRows
                line.DefaultCellStyle.BackColor = Drawing.Color.White
                line.Cells(POS_COLOR).Value = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the selected rows as tab-separated lines ending in CRLF. The rows are sorted by
    ''' index, so lines follow grid order rather than the order SelectedRows yields, and the tick is
    ''' written with three decimals in the current culture's number format.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If DataGridView1.SelectedRows.Count() > 0 Then
            Dim sb As New StringBuilder()
            For Each line As DataGridViewRow In (From r As DataGridViewRow In DataGridView1.SelectedRows
                                                   Order By r.Index())
                sb.Append(line.Cells(POS_NO).Value.ToString() & vbTab)
                sb.Append(line.Cells(POS_PORT_SEQ).Value & vbTab)
                sb.Append(line.Cells(POS_PSW).Value & vbTab)
                sb.Append(CType(line.Cells(POS_TICK).Value, Double).ToString("N3") & vbTab)
                sb.Append(line.Cells(POS_COLOR).Value & vbTab)
                sb.Append(line.Cells(POS_MESSAGE).Value & ControlChars.CrLf)
            Next
            Dim str As String = sb.ToString()
            ' The clipboard is cleared, then after a 100 ms pause it is set with up to five
            ' attempts 100 ms apart, keeping the data after the program exits; clipboard
            ' exceptions are caught and dropped.
            Try
                Clipboard.Clear()
                System.Threading.Thread.Sleep(100)
                Clipboard.SetDataObject(str, True, 5, 100)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows Form2 again modally; its result is not used here.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        Dim frm As Form = New Form2()
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Toggles on the button caption: one starting with "Hide" hides every white row and switches
    ''' the caption to "Show All", and any other caption shows all rows and restores "Hide White".
    ''' The grid is hidden during the row loop so it is not redrawn for each row.
    ''' </summary>
    Private Sub ButtonHideWhite_Click_1(sender As Object, e As EventArgs) Handles ButtonHideWhite.Click
        Dim currentSelectIndex As Integer = -1
        Dim firstShownIndex As Integer = -1
        Dim isShowIndex As Boolean = False
        DisableSearchButton()

        If ButtonHideWhite.Text.StartsWith("Hide") Then
            If DataGridView1.CurrentRow IsNot Nothing Then
                currentSelectIndex = DataGridView1.CurrentRow.Index
            End If

            DataGridView1.Visible = False
            Me.SuspendLayout()

            For Index As Integer = 0 To DataGridView1.Rows.Count() - 1
                If DataGridView1.Rows(Index).DefaultCellStyle.BackColor = Drawing.Color.White Then
                    DataGridView1.Rows(Index).Visible = False
                Else
                    ' Assigned on every colored row, so after the loop it holds the last colored
                    ' row, used as the fallback when no colored row lies at or after the old
                    ' position.
                    firstShownIndex = Index
                    ' The new current row is the first colored row at or after the previous
                    ' current row; with no current row (-1) that is the first colored row.
                    If isShowIndex = False AndAlso currentSelectIndex <= Index Then
                        currentSelectIndex = Index
                        isShowIndex = True
                    End If
                End If
            Next

            Me.ResumeLayout()

            If isShowIndex = False AndAlso firstShownIndex > 0 Then
                currentSelectIndex = firstShownIndex
            End If

            SelectIndex(currentSelectIndex)
            DataGridView1.PerformLayout()
            DataGridView1.Visible = True
            DataGridView1.Focus()
            ButtonHideWhite.Text = "Show All"
        Else
            If DataGridView1.CurrentRow IsNot Nothing Then
                currentSelectIndex = DataGridView1.CurrentRow.Index
            End If

            DataGridView1.Visible = False
            Me.SuspendLayout()

            ' Only the rows that are not visible are changed, skipping the ones already shown.
            For Each row As DataGridViewRow In DataGridView1.Rows
                If Not row.Visible Then row.Visible = True
            Next

            Me.ResumeLayout()

            ' The current cell is cleared first, then the previous current row is selected again,
            ' now that every row is visible.
            DataGridView1.CurrentCell = Nothing
            SelectIndex(currentSelectIndex)
            DataGridView1.PerformLayout()
            DataGridView1.Visible = True
            DataGridView1.Focus()
            ButtonHideWhite.Text = "Hide White"
        End If
        EnableSearchButton()
    End Sub

    ''' <summary>
    ''' Passes the USB option straight to ComportMngr; ButtonAppLoad_Click clears it before it
    ''' starts or wakes the AppLoad program.
    ''' </summary>
    Private Sub CB_Usb_CheckedChanged(sender As Object, e As EventArgs) Handles CB_Usb.CheckedChanged
        ComportMngr.EnableUsb = CB_Usb.Checked
    End Sub

    ''' <summary>
    ''' Also runs when WndProc clears the box on WM_APP_DISABLE_BLUETOOTH, turning Bluetooth off in
    ''' ComportMngr.
    ''' </summary>
    Private Sub CB_Bluetooth_CheckedChanged(sender As Object, e As EventArgs) Handles CB_Bluetooth.CheckedChanged
        ComportMngr.EnableBluetooth = CB_Bluetooth.Checked
    End Sub


    Private Sub ButtonCapture_Click(sender As Object, e As EventArgs) Handles ButtonCapture.Click
        For Each port As ComportManager.OpenedPort In ComportMngr.openedPorts
            If port.Type = ComportManager.PortType.PORT_BLUETOOTH Then
                ' Only Bluetooth ports get a capture window, one per port name. A second click restores
                ' and activates the existing window.
                If CurrentCaptures(port.Com.portName) Is Nothing Then            'create
                    ' The new window gets the port name and this form, and its entry is stored
                    ' with Capture set to True, which lets ReceivedEvent forward image records to
                    ' it.
                    Dim frmChild As FormCapture = New FormCapture()
                    frmChild.PortName = port.Com.portName
                    frmChild.MainForm = Me
                    Dim tmphash As New Hashtable()
                    tmphash("CaptureForm") = frmChild
                    tmphash("Capture") = True
                    CurrentCaptures(port.Com.portName) = tmphash
                    frmChild.Show()
                Else             'already existed?
                    Dim frmChild As FormCapture = CType(CType(CurrentCaptures(port.Com.portName), Hashtable)("CaptureForm"), FormCapture)
                    If frmChild.WindowState = FormWindowState.Minimized Then
                        frmChild.WindowState = FormWindowState.Normal
                    End If
                    frmChild.Activate()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' USB is turned off first. If IsAppLoadRunning reports the program as running, its window is
    ''' brought forward through WakeupWindow; otherwise the program at AppLoadPath is started.
    ''' </summary>
    Private Sub ButtonAppLoad_Click(sender As Object, e As EventArgs) Handles ButtonAppLoad.Click
        CB_Usb.Checked = False
        If IsAppLoadRunning() Then
            Dim process As System.Diagnostics.Process = ProcessClass.GetAppLoadProc()
            If process IsNot Nothing Then
                WakeupWindow(ProcessClass.GetAppLoadWindowHandle(process))
            End If
        Else
            System.Diagnostics.Process.Start(AppLoadPath)
        End If
    End Sub

    ' ウィンドウがタスク トレイにある場合は、通常の状態に復元する
    Private Shared Sub WakeupWindow(hWnd As IntPtr)
        ' A zero handle does nothing. A hidden window is sent message 1025 with fixed arguments
        ' through ProcessClass.SendMessage and is then left alone. A minimized window is restored
        ' asynchronously and brought to the foreground, and any other window is only brought to
        ' the foreground.
        If (hWnd <> IntPtr.Zero) Then
            If (Not IsWindowVisible(hWnd)) Then
                ProcessClass.SendMessage(hWnd, 1025, New IntPtr(1), New IntPtr(513))
                Return
            End If
            If (IsIconic(hWnd)) Then
                ShowWindowAsync(hWnd, SW_RESTORE)
                SetForegroundWindow(hWnd)
            Else
                SetForegroundWindow(hWnd)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Standard ShowWindow command passed to ShowWindowAsync to restore a minimized window.
    ''' </summary>
    Private Const SW_RESTORE As Integer = 9
    Private Const SW_SHOW As Integer = 5

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="ShowWindowAsync")>
    Private Shared Function ShowWindowAsync(ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="IsIconic")>
    Private Shared Function IsIconic(ByVal hWnd As IntPtr) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="IsWindowVisible")>
    Private Shared Function IsWindowVisible(ByVal hWnd As IntPtr) As Boolean
    End Function

End Class
