Imports System.Threading

''' <summary>
''' Drives the program's forms on the test's own thread, as a user would under Xvfb.
''' </summary>
Friend Module Ui
    ''' <summary>
    ''' Pumps this thread's messages until the condition holds; fails after ten seconds.
    ''' </summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String)
        Dim limit As Date = Date.Now.AddSeconds(10)
        Do Until condition()
            If Date.Now > limit Then Throw New TimeoutException(what)
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Pumps messages for the given time, for what must not happen.
    ''' </summary>
    Public Sub Pump(ByVal milliseconds As Integer)
        Dim limit As Date = Date.Now.AddMilliseconds(milliseconds)
        Do While Date.Now < limit
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Answers the next form of type T that is shown (a modal dialog) from a timer.
    ''' </summary>
    Public Function Answer(Of T As Form)(ByVal act As Action(Of T), Optional ByVal title As String = Nothing) As System.Windows.Forms.Timer
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (title Is Nothing OrElse f.Text = title))
                                If frm IsNot Nothing Then
                                    tm.Stop()
                                    act(frm)
                                    ' A dialog left open by a broken job is closed, so the test fails rather than hangs.
                                    If frm.Visible Then frm.Close()
                                End If
                            End Sub
        tm.Start()
        Return tm
    End Function

    Public Sub SetAccepted(ByVal accepted As Boolean)
        Global.LogReceiverOPH.My.MySettings.Default.AcceptEULA = accepted
        Global.LogReceiverOPH.My.MySettings.Default.Save()
    End Sub

    ''' <summary>
    ''' The colour that the last answered colour dialog was given.
    ''' </summary>
    Public PickedColor As Color

    ''' <summary>
    ''' Answers the next colour dialog by clicking its coloured swatch number index, then OK.
    ''' </summary>
    Public Function AnswerColor(ByVal index As Integer) As System.Windows.Forms.Timer
        Return Answer(Of Form)(Sub(dlg)
                                   Dim swatch As Control = dlg.Controls.Cast(Of Control)().First(Function(c) c.GetType().Name = "BaseColorControl").Controls.Cast(Of Control)().Where(Function(c) Not SwatchColor(c).Equals(Color.White)).ElementAt(index)
                                   PickedColor = SwatchColor(swatch)
                                   swatch.GetType().GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(swatch, New Object() {EventArgs.Empty})
                                   dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                               End Sub, "Color")
    End Function

    Private Function SwatchColor(ByVal c As Control) As Color
        Dim colour = c.GetType().GetProperty("InternalColor")
        Return If(colour Is Nothing, Color.White, CType(colour.GetValue(c), Color))
    End Function

    ''' <summary>
    ''' The main window, shown as at a start after the agreement was accepted, with no search
    ''' history unless kept from the last run.
    ''' </summary>
    Public Function ShowMain(Optional ByVal keepHistory As Boolean = False) As Form1
        If Not keepHistory Then Global.LogReceiverOPH.My.MySettings.Default.SearchHistory = ""
        SetAccepted(True)
        Dim frm As New Form1
        frm.Show()
        WaitFor(Function() frm.ComportMngr IsNot Nothing, "main window loaded")
        Return frm
    End Function

    ''' <summary>
    ''' Runs a test on the main window with USB ticked and a stand-in USB scanner's port (COM7)
    ''' opened; closes both afterwards.
    ''' </summary>
    Public Sub WithUsbScanner(ByVal test As Action(Of Form1, ScannerPeer))
        WithScanner("USB", test)
    End Sub

    ''' <summary>
    ''' Runs a test on the main window with a stand-in scanner's port opened, USB on COM7 or BT on
    ''' COM8, by ticking its check box; closes both afterwards.
    ''' </summary>
    Public Sub WithScanner(ByVal type As String, ByVal test As Action(Of Form1, ScannerPeer))
        Dim bluetooth As Boolean = (type = "BT")
        Using scanner As New ScannerPeer(If(bluetooth, "COM8", "COM7"), type, If(bluetooth, "654321", "123456"))
            Dim frm As Form1 = ShowMain()
            Try
                If bluetooth Then frm.CB_Bluetooth.Checked = True Else frm.CB_Usb.Checked = True
                scanner.Accept()
                test(frm, scanner)
            Catch
                ' On a failure the scanner is unplugged while the window is open; otherwise its link would
                ' report to the closed window from the reader thread and end the whole run.
                scanner.Dispose()
                Pump(500)
                Throw
            Finally
                frm.Close()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Hands the form a window message, as Windows or another program would.
    ''' </summary>
    Public Sub SendMessage(ByVal frm As Form, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        Dim m As Message = Message.Create(frm.Handle, msg, wParam, lParam)
        frm.GetType().GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frm, New Object() {m})
    End Sub

    ''' <summary>
    ''' The grid's cells, one row a string array: No, ID_Seq, PSW, Tick, Color, Message.
    ''' </summary>
    Public Function GridRows(ByVal frm As Form1) As List(Of String())
        Return frm.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value, Globalization.CultureInfo.InvariantCulture)).ToArray()).ToList()
    End Function
End Module
