<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormCapture
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormCapture))
        Me.PictureBoxScreen = New System.Windows.Forms.PictureBox()
        Me.BT_Play = New System.Windows.Forms.Button()
        Me.BT_Minus = New System.Windows.Forms.Button()
        Me.BT_Plus = New System.Windows.Forms.Button()
        Me.Button_Camera = New System.Windows.Forms.Button()
        Me.Button_Movie = New System.Windows.Forms.Button()
        Me.Button_MovieRec = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        CType(Me.PictureBoxScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBoxScreen
        '
        Me.PictureBoxScreen.Location = New System.Drawing.Point(22, 52)
        Me.PictureBoxScreen.Name = "PictureBoxScreen"
        Me.PictureBoxScreen.Size = New System.Drawing.Size(128, 160)
        Me.PictureBoxScreen.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxScreen.TabIndex = 0
        Me.PictureBoxScreen.TabStop = False
        '
        'BT_Play
        '
        Me.BT_Play.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BT_Play.BackColor = System.Drawing.SystemColors.Control
        Me.BT_Play.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BT_Play.ForeColor = System.Drawing.Color.Blue
        Me.BT_Play.Location = New System.Drawing.Point(3, 3)
        Me.BT_Play.Name = "BT_Play"
        Me.BT_Play.Size = New System.Drawing.Size(24, 24)
        Me.BT_Play.TabIndex = 4
        Me.BT_Play.Text = "A"
        Me.BT_Play.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BT_Play.UseVisualStyleBackColor = True
        '
        'BT_Minus
        '
        Me.BT_Minus.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BT_Minus.BackColor = System.Drawing.SystemColors.Control
        Me.BT_Minus.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BT_Minus.ForeColor = System.Drawing.Color.Blue
        Me.BT_Minus.Location = New System.Drawing.Point(28, 3)
        Me.BT_Minus.Name = "BT_Minus"
        Me.BT_Minus.Size = New System.Drawing.Size(24, 24)
        Me.BT_Minus.TabIndex = 5
        Me.BT_Minus.Text = "-"
        Me.BT_Minus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BT_Minus.UseVisualStyleBackColor = True
        '
        'BT_Plus
        '
        Me.BT_Plus.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BT_Plus.BackColor = System.Drawing.SystemColors.Control
        Me.BT_Plus.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BT_Plus.ForeColor = System.Drawing.Color.Blue
        Me.BT_Plus.Location = New System.Drawing.Point(53, 3)
        Me.BT_Plus.Name = "BT_Plus"
        Me.BT_Plus.Size = New System.Drawing.Size(24, 24)
        Me.BT_Plus.TabIndex = 6
        Me.BT_Plus.Text = "+"
        Me.BT_Plus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.BT_Plus.UseVisualStyleBackColor = True
        '
        'Button_Camera
        '
        Me.Button_Camera.BackColor = System.Drawing.SystemColors.Control
        Me.Button_Camera.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_Camera.ForeColor = System.Drawing.Color.Blue
        Me.Button_Camera.Image = CType(resources.GetObject("Button_Camera.Image"), System.Drawing.Image)
        Me.Button_Camera.Location = New System.Drawing.Point(78, 3)
        Me.Button_Camera.Name = "Button_Camera"
        Me.Button_Camera.Size = New System.Drawing.Size(30, 24)
        Me.Button_Camera.TabIndex = 7
        Me.Button_Camera.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button_Camera.UseVisualStyleBackColor = True
        '
        'Button_Movie
        '
        Me.Button_Movie.BackColor = System.Drawing.SystemColors.Control
        Me.Button_Movie.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_Movie.ForeColor = System.Drawing.Color.Blue
        Me.Button_Movie.Image = CType(resources.GetObject("Button_Movie.Image"), System.Drawing.Image)
        Me.Button_Movie.Location = New System.Drawing.Point(110, 3)
        Me.Button_Movie.Name = "Button_Movie"
        Me.Button_Movie.Size = New System.Drawing.Size(30, 24)
        Me.Button_Movie.TabIndex = 8
        Me.Button_Movie.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button_Movie.UseVisualStyleBackColor = True
        '
        'Button_MovieRec
        '
        Me.Button_MovieRec.BackColor = System.Drawing.SystemColors.Control
        Me.Button_MovieRec.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button_MovieRec.ForeColor = System.Drawing.Color.Blue
        Me.Button_MovieRec.Image = CType(resources.GetObject("Button_MovieRec.Image"), System.Drawing.Image)
        Me.Button_MovieRec.Location = New System.Drawing.Point(110, 3)
        Me.Button_MovieRec.Name = "Button_MovieRec"
        Me.Button_MovieRec.Size = New System.Drawing.Size(30, 24)
        Me.Button_MovieRec.TabIndex = 9
        Me.Button_MovieRec.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button_MovieRec.UseVisualStyleBackColor = True
        Me.Button_MovieRec.Visible = False
        '
        'Button1
        '
        Me.Button1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Red
        Me.Button1.Location = New System.Drawing.Point(143, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(24, 24)
        Me.Button1.TabIndex = 10
        Me.Button1.TabStop = False
        Me.Button1.Text = "X"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FormCapture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(170, 229)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button_Camera)
        Me.Controls.Add(Me.BT_Plus)
        Me.Controls.Add(Me.BT_Minus)
        Me.Controls.Add(Me.BT_Play)
        Me.Controls.Add(Me.PictureBoxScreen)
        Me.Controls.Add(Me.Button_Movie)
        Me.Controls.Add(Me.Button_MovieRec)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormCapture"
        Me.Text = "Screen capture"
        CType(Me.PictureBoxScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PictureBoxScreen As PictureBox
    Friend WithEvents BT_Play As Button
    Friend WithEvents BT_Minus As Button
    Friend WithEvents BT_Plus As Button
    Friend WithEvents Button_Camera As Button
    Friend WithEvents Button_Movie As Button
    Friend WithEvents Button_MovieRec As Button
    Friend WithEvents Button1 As Button
End Class
