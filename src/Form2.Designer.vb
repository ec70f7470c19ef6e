<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.BT_Close = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BT_Continue = New System.Windows.Forms.Button()
        Me.BT_Cancel = New System.Windows.Forms.Button()
        Me.RB_Agree = New System.Windows.Forms.RadioButton()
        Me.RB_Disagree = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        resources.ApplyResources(Me.WebBrowser1, "WebBrowser1")
        Me.WebBrowser1.Name = "WebBrowser1"
        '
        'BT_Close
        '
        resources.ApplyResources(Me.BT_Close, "BT_Close")
        Me.BT_Close.ForeColor = System.Drawing.Color.Blue
        Me.BT_Close.Name = "BT_Close"
        Me.BT_Close.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'BT_Continue
        '
        resources.ApplyResources(Me.BT_Continue, "BT_Continue")
        Me.BT_Continue.Name = "BT_Continue"
        Me.BT_Continue.UseVisualStyleBackColor = True
        '
        'BT_Cancel
        '
        resources.ApplyResources(Me.BT_Cancel, "BT_Cancel")
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.UseVisualStyleBackColor = True
        '
        'RB_Agree
        '
        resources.ApplyResources(Me.RB_Agree, "RB_Agree")
        Me.RB_Agree.Name = "RB_Agree"
        Me.RB_Agree.TabStop = True
        Me.RB_Agree.UseVisualStyleBackColor = True
        '
        'RB_Disagree
        '
        resources.ApplyResources(Me.RB_Disagree, "RB_Disagree")
        Me.RB_Disagree.Name = "RB_Disagree"
        Me.RB_Disagree.TabStop = True
        Me.RB_Disagree.UseVisualStyleBackColor = True
        '
        'Form2
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BT_Close)
        Me.Controls.Add(Me.RB_Disagree)
        Me.Controls.Add(Me.RB_Agree)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_Continue)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form2"
        Me.ShowIcon = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents BT_Close As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BT_Continue As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button
    Friend WithEvents RB_Agree As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Disagree As System.Windows.Forms.RadioButton
End Class
