''' <summary>
''' Tests the licence agreement that Form1 shows through Form2 on start. Each test sets the stored
''' acceptance with SetAccepted, scripts the dialog with a handler given to Answer, shows Form1, and
''' then checks three things: the dialog's buttons, whether Form1 survives, and the AcceptEULA
''' setting. Settings are reloaded before each check, so the assertion reads what was saved rather
''' than only the in-memory value. The handle returned by Answer is disposed once the dialog has
''' been answered.
''' </summary>
Public Class AgreementTests
    <Fact>
    Public Sub FirstStartNeedsAgreeBeforeContinueAndStoresTheAcceptance()
        SetAccepted(False)
        Dim continueBeforeAgree As Boolean = True
        Dim deviceChange As Exception = Nothing
        Dim frm As New Form1
        Dim tm = Answer(Of Form2)(Sub(dlg)
                                      continueBeforeAgree = dlg.BT_Continue.Enabled
                                      ' A device plugged in while the agreement is shown.
                                      Try
                                          ' The device-change message (&H219, with &H8000 for
                                          ' arrival) reaches Form1 while the dialog is still open.
                                          ' An exception is kept and asserted Null afterwards
                                          ' instead of escaping the handler.
                                          SendMessage(frm, &H219, New IntPtr(&H8000), IntPtr.Zero)
                                      Catch ex As Exception
                                          deviceChange = ex
                                      End Try
                                      dlg.RB_Agree.Checked = True
                                      dlg.BT_Continue.PerformClick()
                                  End Sub)
        frm.Show()
        Try
            Assert.False(continueBeforeAgree)
            Assert.Null(deviceChange)
            Assert.False(frm.IsDisposed)
            Global.LogReceiverOPH.My.MySettings.Default.Reload()
            Assert.True(Global.LogReceiverOPH.My.MySettings.Default.AcceptEULA)
        Finally
            tm.Dispose()
            frm.Close()
        End Try

        ' The next start skips the agreement.
        Dim shown As Boolean = False
        ' Acceptance is now stored, so a second Form1 must not show the dialog; if it did, this
        ' handler would set shown and close it.
        tm = Answer(Of Form2)(Sub(dlg)
                                  shown = True
                                  dlg.Close()
                              End Sub)
        frm = New Form1
        frm.Show()
        ' Gives the second Form1 300 ms of message processing, in which the dialog would have
        ' appeared.
        Pump(300)
        tm.Dispose()
        frm.Close()
        Assert.False(shown)
    End Sub

    <Fact>
    Public Sub CancelClosesTheProgramAndStoresNothing()
        SetAccepted(False)
        Dim tm = Answer(Of Form2)(Sub(dlg) dlg.BT_Cancel.PerformClick())
        Dim frm As New Form1
        frm.Show()
        tm.Dispose()
        Assert.True(frm.IsDisposed)
        ' Cancel must close Form1 before its port manager is created.
        Assert.Null(frm.ComportMngr)
        Global.LogReceiverOPH.My.MySettings.Default.Reload()
        Assert.False(Global.LogReceiverOPH.My.MySettings.Default.AcceptEULA)
    End Sub

    <Fact>
    Public Sub DisagreeDisablesContinueAgain()
        SetAccepted(False)
        Dim enabled As New List(Of Boolean)
        Dim tm = Answer(Of Form2)(Sub(dlg)
                                      dlg.RB_Agree.Checked = True
                                      ' Continue's state is recorded after Agree and again after
                                      ' Disagree, giving {True, False}.
                                      enabled.Add(dlg.BT_Continue.Enabled)
                                      dlg.RB_Disagree.Checked = True
                                      enabled.Add(dlg.BT_Continue.Enabled)
                                      dlg.BT_Cancel.PerformClick()
                                  End Sub)
        Dim frm As New Form1
        frm.Show()
        tm.Dispose()
        Assert.Equal({True, False}, enabled)
    End Sub

    <Fact>
    Public Sub HelpShowsTheLicencePageWithOnlyClose()
        Dim frm As Form1 = ShowMain()
        Dim buttons As New List(Of Boolean)
        Dim tm = Answer(Of Form2)(Sub(dlg)
                                      ' The four flags are read in the order of the expected
                                      ' array, in which only Close is visible.
                                      buttons.AddRange({dlg.BT_Close.Visible, dlg.BT_Continue.Visible, dlg.BT_Cancel.Visible, dlg.RB_Agree.Visible})
                                      dlg.BT_Close.PerformClick()
                                  End Sub)
        Try
            frm.HelpToolStripMenuItem.PerformClick()
            Assert.Equal({True, False, False, False}, buttons)
        Finally
            tm.Dispose()
            frm.Close()
        End Try
    End Sub
End Class
