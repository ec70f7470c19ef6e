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
    Public Function Answer(Of T As Form)(ByVal act As Action(Of T)) As System.Windows.Forms.Timer
        Dim tm As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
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
    ''' The main window, shown as at a start after the agreement was accepted.
    ''' </summary>
    Public Function ShowMain() As Form1
        SetAccepted(True)
        Dim frm As New Form1
        frm.Show()
        WaitFor(Function() frm.ComportMngr IsNot Nothing, "main window loaded")
        Return frm
    End Function
End Module
