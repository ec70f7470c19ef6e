''' <summary>
''' Shows the license page in an embedded browser and, until the persisted AcceptEULA setting is
''' true, makes the user agree before going on. On load, the flag picks the controls: while it is
''' false, the Agree and Disagree choices appear with Continue and Cancel, and afterwards only Close
''' appears. Continue stores and saves the flag and returns OK, Cancel returns Cancel, and Close
''' returns OK.
''' </summary>
Public Class Form2

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label1.Visible = Not My.Settings.AcceptEULA
        RB_Agree.Visible = Not My.Settings.AcceptEULA
        RB_Disagree.Visible = Not My.Settings.AcceptEULA
        BT_Continue.Visible = Not My.Settings.AcceptEULA
        BT_Cancel.Visible = Not My.Settings.AcceptEULA
        BT_Close.Visible = My.Settings.AcceptEULA
        ' Continue stays disabled until Agree is checked.
        If My.Settings.AcceptEULA = False Then BT_Continue.Enabled = False

        Dim ExePath As String = Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase

        Dim HtmlPath As String = Mid(ExePath, 1, ExePath.LastIndexOf("/")) + "/" + My.Resources.Resource1.FileLicenseHtml

        WebBrowser1.Navigate(HtmlPath)
    End Sub

    Private Sub BT_Close_Click(sender As Object, e As EventArgs) Handles BT_Close.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BT_Continue_Click(sender As Object, e As EventArgs) Handles BT_Continue.Click
        My.Settings.AcceptEULA = True
        ' Saved now, because the shutdown auto-save runs only when SaveMySettingsOnExit is set.
        My.Settings.Save()

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checking Disagree unchecks Agree, which raises this event and disables Continue.
    ''' </summary>
    Private Sub RB_Agree_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Agree.CheckedChanged
        If RB_Agree.Checked Then
            BT_Continue.Enabled = True
        Else
            BT_Continue.Enabled = False
        End If
    End Sub

    Private Sub BT_Cancel_Click(sender As Object, e As EventArgs) Handles BT_Cancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub Form2_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Releases the embedded browser once the form has closed.
        WebBrowser1.Dispose()
    End Sub


End Class
