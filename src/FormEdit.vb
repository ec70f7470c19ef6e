''' <summary>
''' Lets the user pick a background colour for TextBox1 from a basic colour dialog, with
''' ButtonColor's face mirroring the current colour, starting from the text box's own colour on
''' load.
''' </summary>
Public Class FormEdit
    Private Sub FormEdit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ButtonColor.BackColor = TextBox1.BackColor
    End Sub

    Private Sub ButtonColor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonColor.Click
        Dim cd As New ColorDialog
        cd.AnyColor = False
        cd.AllowFullOpen = False
        cd.FullOpen = False
        cd.Color = ButtonColor.BackColor

        If cd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' 選択された色の取得
            ButtonColor.BackColor = cd.Color
            Me.TextBox1.BackColor = cd.Color
        End If

        Me.TextBox1.Focus()
    End Sub

    Private Sub TextBox1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.Enter
        ' Entering the text box puts the caret at the start with nothing selected, including when
        ' focus returns after the dialog.
        TextBox1.Select(0, 0)
    End Sub
End Class
