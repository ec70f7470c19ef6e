<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ButtonPause = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Port_Seq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Color = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LabelCount = New System.Windows.Forms.Label()
        Me.LabelConnect = New System.Windows.Forms.Label()
        Me.ButtonSrchUp1 = New System.Windows.Forms.Button()
        Me.ButtonSrchDown1 = New System.Windows.Forms.Button()
        Me.CB_Case1 = New System.Windows.Forms.CheckBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ButtonSrchAll1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonSrchAll2 = New System.Windows.Forms.Button()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.CB_Case2 = New System.Windows.Forms.CheckBox()
        Me.ButtonSrchDown2 = New System.Windows.Forms.Button()
        Me.ButtonSrchUp2 = New System.Windows.Forms.Button()
        Me.ButtonSrchAll3 = New System.Windows.Forms.Button()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.CB_Case3 = New System.Windows.Forms.CheckBox()
        Me.ButtonSrchDown3 = New System.Windows.Forms.Button()
        Me.ButtonSrchUp3 = New System.Windows.Forms.Button()
        Me.ButtonColor1 = New System.Windows.Forms.Button()
        Me.ButtonColor2 = New System.Windows.Forms.Button()
        Me.ButtonColor3 = New System.Windows.Forms.Button()
        Me.ButtonColor6 = New System.Windows.Forms.Button()
        Me.ButtonColor5 = New System.Windows.Forms.Button()
        Me.ButtonColor4 = New System.Windows.Forms.Button()
        Me.ButtonSrchAll6 = New System.Windows.Forms.Button()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.CB_Case6 = New System.Windows.Forms.CheckBox()
        Me.ButtonSrchDown6 = New System.Windows.Forms.Button()
        Me.ButtonSrchUp6 = New System.Windows.Forms.Button()
        Me.ButtonSrchAll5 = New System.Windows.Forms.Button()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.CB_Case5 = New System.Windows.Forms.CheckBox()
        Me.ButtonSrchDown5 = New System.Windows.Forms.Button()
        Me.ButtonSrchUp5 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonSrchAll4 = New System.Windows.Forms.Button()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.CB_Case4 = New System.Windows.Forms.CheckBox()
        Me.ButtonSrchDown4 = New System.Windows.Forms.Button()
        Me.ButtonSrchUp4 = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonHideWhite = New System.Windows.Forms.Button()
        Me.ButtonClearColor = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonAppLoad = New System.Windows.Forms.Button()
        Me.CB_Bluetooth = New System.Windows.Forms.CheckBox()
        Me.CB_Usb = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonCapture = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPause
        '
        Me.ButtonPause.BackColor = System.Drawing.Color.DarkOrange
        Me.ButtonPause.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPause.ForeColor = System.Drawing.Color.White
        Me.ButtonPause.Location = New System.Drawing.Point(135, 58)
        Me.ButtonPause.Name = "ButtonPause"
        Me.ButtonPause.Size = New System.Drawing.Size(64, 29)
        Me.ButtonPause.TabIndex = 1
        Me.ButtonPause.Text = "PAUSE"
        Me.ButtonPause.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Red
        Me.Button2.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(336, 14)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 29)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "CLEAR"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Green
        Me.Button3.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(336, 58)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(64, 29)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "SAVE"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.DataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Port_Seq, Me.Column5, Me.Column3, Me.Color, Me.Column2})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.Location = New System.Drawing.Point(12, 96)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(1171, 519)
        Me.DataGridView1.TabIndex = 5
        '
        'Column1
        '
        Me.Column1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column1.DataPropertyName = "Number"
        Me.Column1.HeaderText = "No"
        Me.Column1.MinimumWidth = 54
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 54
        '
        'Port_Seq
        '
        Me.Port_Seq.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Port_Seq.DataPropertyName = "Port_Seq"
        Me.Port_Seq.HeaderText = "ID_Seq"
        Me.Port_Seq.MinimumWidth = 94
        Me.Port_Seq.Name = "Port_Seq"
        Me.Port_Seq.ReadOnly = True
        Me.Port_Seq.Width = 110
        '
        'Column5
        '
        Me.Column5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column5.DataPropertyName = "Psw"
        Me.Column5.HeaderText = "PSW"
        Me.Column5.MinimumWidth = 54
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.Width = 54
        '
        'Column3
        '
        Me.Column3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column3.DataPropertyName = "Tick"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopRight
        DataGridViewCellStyle4.Format = "N3"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.Column3.DefaultCellStyle = DataGridViewCellStyle4
        Me.Column3.HeaderText = "Tick"
        Me.Column3.MinimumWidth = 110
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Width = 110
        '
        'Color
        '
        Me.Color.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Color.HeaderText = "Color"
        Me.Color.MinimumWidth = 40
        Me.Color.Name = "Color"
        Me.Color.ReadOnly = True
        Me.Color.Width = 40
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Column2.DataPropertyName = "Message"
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.DefaultCellStyle = DataGridViewCellStyle5
        Me.Column2.HeaderText = "Message"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 5000
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ColorToolStripMenuItem, Me.CopyToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(103, 70)
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetColorToolStripMenuItem, Me.ClearColorToolStripMenuItem})
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.ColorToolStripMenuItem.Text = "Color"
        '
        'SetColorToolStripMenuItem
        '
        Me.SetColorToolStripMenuItem.Name = "SetColorToolStripMenuItem"
        Me.SetColorToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.SetColorToolStripMenuItem.Text = "Set Color"
        '
        'ClearColorToolStripMenuItem
        '
        Me.ClearColorToolStripMenuItem.Name = "ClearColorToolStripMenuItem"
        Me.ClearColorToolStripMenuItem.Size = New System.Drawing.Size(131, 22)
        Me.ClearColorToolStripMenuItem.Text = "Clear Color"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(102, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'LabelCount
        '
        Me.LabelCount.AutoSize = True
        Me.LabelCount.BackColor = System.Drawing.SystemColors.Control
        Me.LabelCount.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LabelCount.Location = New System.Drawing.Point(192, 38)
        Me.LabelCount.Name = "LabelCount"
        Me.LabelCount.Size = New System.Drawing.Size(15, 15)
        Me.LabelCount.TabIndex = 7
        Me.LabelCount.Text = "0"
        '
        'LabelConnect
        '
        Me.LabelConnect.AutoSize = True
        Me.LabelConnect.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelConnect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelConnect.Enabled = False
        Me.LabelConnect.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelConnect.ForeColor = System.Drawing.Color.Blue
        Me.LabelConnect.Location = New System.Drawing.Point(121, 14)
        Me.LabelConnect.Name = "LabelConnect"
        Me.LabelConnect.Size = New System.Drawing.Size(100, 20)
        Me.LabelConnect.TabIndex = 8
        Me.LabelConnect.Text = "CONNECTED"
        '
        'ButtonSrchUp1
        '
        Me.ButtonSrchUp1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchUp1.Location = New System.Drawing.Point(234, 15)
        Me.ButtonSrchUp1.Name = "ButtonSrchUp1"
        Me.ButtonSrchUp1.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchUp1.TabIndex = 10
        Me.ButtonSrchUp1.Text = "<"
        Me.ButtonSrchUp1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchUp1.UseVisualStyleBackColor = True
        '
        'ButtonSrchDown1
        '
        Me.ButtonSrchDown1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchDown1.Location = New System.Drawing.Point(258, 15)
        Me.ButtonSrchDown1.Name = "ButtonSrchDown1"
        Me.ButtonSrchDown1.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchDown1.TabIndex = 11
        Me.ButtonSrchDown1.Text = ">"
        Me.ButtonSrchDown1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchDown1.UseVisualStyleBackColor = True
        '
        'CB_Case1
        '
        Me.CB_Case1.AutoSize = True
        Me.CB_Case1.Location = New System.Drawing.Point(212, 18)
        Me.CB_Case1.Name = "CB_Case1"
        Me.CB_Case1.Size = New System.Drawing.Size(15, 14)
        Me.CB_Case1.TabIndex = 12
        Me.CB_Case1.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.White
        Me.ComboBox1.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(6, 15)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(197, 22)
        Me.ComboBox1.TabIndex = 14
        '
        'ButtonSrchAll1
        '
        Me.ButtonSrchAll1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchAll1.Location = New System.Drawing.Point(286, 15)
        Me.ButtonSrchAll1.Name = "ButtonSrchAll1"
        Me.ButtonSrchAll1.Size = New System.Drawing.Size(25, 19)
        Me.ButtonSrchAll1.TabIndex = 17
        Me.ButtonSrchAll1.Text = "*"
        Me.ButtonSrchAll1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchAll1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(205, 2)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 12)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Case"
        '
        'ButtonSrchAll2
        '
        Me.ButtonSrchAll2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchAll2.Location = New System.Drawing.Point(286, 41)
        Me.ButtonSrchAll2.Name = "ButtonSrchAll2"
        Me.ButtonSrchAll2.Size = New System.Drawing.Size(25, 19)
        Me.ButtonSrchAll2.TabIndex = 23
        Me.ButtonSrchAll2.Text = "*"
        Me.ButtonSrchAll2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchAll2.UseVisualStyleBackColor = True
        '
        'ComboBox2
        '
        Me.ComboBox2.BackColor = System.Drawing.Color.White
        Me.ComboBox2.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(6, 41)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(197, 22)
        Me.ComboBox2.TabIndex = 22
        '
        'CB_Case2
        '
        Me.CB_Case2.AutoSize = True
        Me.CB_Case2.Location = New System.Drawing.Point(212, 44)
        Me.CB_Case2.Name = "CB_Case2"
        Me.CB_Case2.Size = New System.Drawing.Size(15, 14)
        Me.CB_Case2.TabIndex = 21
        Me.CB_Case2.UseVisualStyleBackColor = True
        '
        'ButtonSrchDown2
        '
        Me.ButtonSrchDown2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchDown2.Location = New System.Drawing.Point(258, 41)
        Me.ButtonSrchDown2.Name = "ButtonSrchDown2"
        Me.ButtonSrchDown2.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchDown2.TabIndex = 20
        Me.ButtonSrchDown2.Text = ">"
        Me.ButtonSrchDown2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchDown2.UseVisualStyleBackColor = True
        '
        'ButtonSrchUp2
        '
        Me.ButtonSrchUp2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchUp2.Location = New System.Drawing.Point(234, 41)
        Me.ButtonSrchUp2.Name = "ButtonSrchUp2"
        Me.ButtonSrchUp2.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchUp2.TabIndex = 19
        Me.ButtonSrchUp2.Text = "<"
        Me.ButtonSrchUp2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchUp2.UseVisualStyleBackColor = True
        '
        'ButtonSrchAll3
        '
        Me.ButtonSrchAll3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchAll3.Location = New System.Drawing.Point(286, 67)
        Me.ButtonSrchAll3.Name = "ButtonSrchAll3"
        Me.ButtonSrchAll3.Size = New System.Drawing.Size(25, 19)
        Me.ButtonSrchAll3.TabIndex = 28
        Me.ButtonSrchAll3.Text = "*"
        Me.ButtonSrchAll3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchAll3.UseVisualStyleBackColor = True
        '
        'ComboBox3
        '
        Me.ComboBox3.BackColor = System.Drawing.Color.White
        Me.ComboBox3.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Location = New System.Drawing.Point(6, 67)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(197, 22)
        Me.ComboBox3.TabIndex = 27
        '
        'CB_Case3
        '
        Me.CB_Case3.AutoSize = True
        Me.CB_Case3.Location = New System.Drawing.Point(212, 70)
        Me.CB_Case3.Name = "CB_Case3"
        Me.CB_Case3.Size = New System.Drawing.Size(15, 14)
        Me.CB_Case3.TabIndex = 26
        Me.CB_Case3.UseVisualStyleBackColor = True
        '
        'ButtonSrchDown3
        '
        Me.ButtonSrchDown3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchDown3.Location = New System.Drawing.Point(258, 67)
        Me.ButtonSrchDown3.Name = "ButtonSrchDown3"
        Me.ButtonSrchDown3.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchDown3.TabIndex = 25
        Me.ButtonSrchDown3.Text = ">"
        Me.ButtonSrchDown3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchDown3.UseVisualStyleBackColor = True
        '
        'ButtonSrchUp3
        '
        Me.ButtonSrchUp3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchUp3.Location = New System.Drawing.Point(234, 67)
        Me.ButtonSrchUp3.Name = "ButtonSrchUp3"
        Me.ButtonSrchUp3.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchUp3.TabIndex = 24
        Me.ButtonSrchUp3.Text = "<"
        Me.ButtonSrchUp3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchUp3.UseVisualStyleBackColor = True
        '
        'ButtonColor1
        '
        Me.ButtonColor1.BackColor = System.Drawing.Color.PaleTurquoise
        Me.ButtonColor1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonColor1.Location = New System.Drawing.Point(312, 15)
        Me.ButtonColor1.Name = "ButtonColor1"
        Me.ButtonColor1.Size = New System.Drawing.Size(24, 19)
        Me.ButtonColor1.TabIndex = 29
        Me.ButtonColor1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColor1.UseVisualStyleBackColor = False
        '
        'ButtonColor2
        '
        Me.ButtonColor2.BackColor = System.Drawing.Color.Khaki
        Me.ButtonColor2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonColor2.Location = New System.Drawing.Point(312, 41)
        Me.ButtonColor2.Name = "ButtonColor2"
        Me.ButtonColor2.Size = New System.Drawing.Size(24, 19)
        Me.ButtonColor2.TabIndex = 30
        Me.ButtonColor2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColor2.UseVisualStyleBackColor = False
        '
        'ButtonColor3
        '
        Me.ButtonColor3.BackColor = System.Drawing.Color.LightPink
        Me.ButtonColor3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonColor3.Location = New System.Drawing.Point(312, 67)
        Me.ButtonColor3.Name = "ButtonColor3"
        Me.ButtonColor3.Size = New System.Drawing.Size(24, 19)
        Me.ButtonColor3.TabIndex = 31
        Me.ButtonColor3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColor3.UseVisualStyleBackColor = False
        '
        'ButtonColor6
        '
        Me.ButtonColor6.BackColor = System.Drawing.Color.FromArgb(CType(CType(183, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonColor6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonColor6.Location = New System.Drawing.Point(661, 67)
        Me.ButtonColor6.Name = "ButtonColor6"
        Me.ButtonColor6.Size = New System.Drawing.Size(24, 19)
        Me.ButtonColor6.TabIndex = 53
        Me.ButtonColor6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColor6.UseVisualStyleBackColor = False
        '
        'ButtonColor5
        '
        Me.ButtonColor5.BackColor = System.Drawing.Color.Yellow
        Me.ButtonColor5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonColor5.Location = New System.Drawing.Point(661, 41)
        Me.ButtonColor5.Name = "ButtonColor5"
        Me.ButtonColor5.Size = New System.Drawing.Size(24, 19)
        Me.ButtonColor5.TabIndex = 52
        Me.ButtonColor5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColor5.UseVisualStyleBackColor = False
        '
        'ButtonColor4
        '
        Me.ButtonColor4.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ButtonColor4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonColor4.Location = New System.Drawing.Point(661, 15)
        Me.ButtonColor4.Name = "ButtonColor4"
        Me.ButtonColor4.Size = New System.Drawing.Size(24, 19)
        Me.ButtonColor4.TabIndex = 51
        Me.ButtonColor4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonColor4.UseVisualStyleBackColor = False
        '
        'ButtonSrchAll6
        '
        Me.ButtonSrchAll6.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchAll6.Location = New System.Drawing.Point(635, 67)
        Me.ButtonSrchAll6.Name = "ButtonSrchAll6"
        Me.ButtonSrchAll6.Size = New System.Drawing.Size(25, 19)
        Me.ButtonSrchAll6.TabIndex = 50
        Me.ButtonSrchAll6.Text = "*"
        Me.ButtonSrchAll6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchAll6.UseVisualStyleBackColor = True
        '
        'ComboBox6
        '
        Me.ComboBox6.BackColor = System.Drawing.Color.White
        Me.ComboBox6.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Location = New System.Drawing.Point(354, 67)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(197, 22)
        Me.ComboBox6.TabIndex = 49
        '
        'CB_Case6
        '
        Me.CB_Case6.AutoSize = True
        Me.CB_Case6.Location = New System.Drawing.Point(561, 70)
        Me.CB_Case6.Name = "CB_Case6"
        Me.CB_Case6.Size = New System.Drawing.Size(15, 14)
        Me.CB_Case6.TabIndex = 48
        Me.CB_Case6.UseVisualStyleBackColor = True
        '
        'ButtonSrchDown6
        '
        Me.ButtonSrchDown6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchDown6.Location = New System.Drawing.Point(607, 67)
        Me.ButtonSrchDown6.Name = "ButtonSrchDown6"
        Me.ButtonSrchDown6.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchDown6.TabIndex = 47
        Me.ButtonSrchDown6.Text = ">"
        Me.ButtonSrchDown6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchDown6.UseVisualStyleBackColor = True
        '
        'ButtonSrchUp6
        '
        Me.ButtonSrchUp6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchUp6.Location = New System.Drawing.Point(583, 67)
        Me.ButtonSrchUp6.Name = "ButtonSrchUp6"
        Me.ButtonSrchUp6.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchUp6.TabIndex = 46
        Me.ButtonSrchUp6.Text = "<"
        Me.ButtonSrchUp6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchUp6.UseVisualStyleBackColor = True
        '
        'ButtonSrchAll5
        '
        Me.ButtonSrchAll5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchAll5.Location = New System.Drawing.Point(635, 41)
        Me.ButtonSrchAll5.Name = "ButtonSrchAll5"
        Me.ButtonSrchAll5.Size = New System.Drawing.Size(25, 19)
        Me.ButtonSrchAll5.TabIndex = 45
        Me.ButtonSrchAll5.Text = "*"
        Me.ButtonSrchAll5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchAll5.UseVisualStyleBackColor = True
        '
        'ComboBox5
        '
        Me.ComboBox5.BackColor = System.Drawing.Color.White
        Me.ComboBox5.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Location = New System.Drawing.Point(354, 41)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(197, 22)
        Me.ComboBox5.TabIndex = 44
        '
        'CB_Case5
        '
        Me.CB_Case5.AutoSize = True
        Me.CB_Case5.Location = New System.Drawing.Point(561, 44)
        Me.CB_Case5.Name = "CB_Case5"
        Me.CB_Case5.Size = New System.Drawing.Size(15, 14)
        Me.CB_Case5.TabIndex = 43
        Me.CB_Case5.UseVisualStyleBackColor = True
        '
        'ButtonSrchDown5
        '
        Me.ButtonSrchDown5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchDown5.Location = New System.Drawing.Point(607, 41)
        Me.ButtonSrchDown5.Name = "ButtonSrchDown5"
        Me.ButtonSrchDown5.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchDown5.TabIndex = 42
        Me.ButtonSrchDown5.Text = ">"
        Me.ButtonSrchDown5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchDown5.UseVisualStyleBackColor = True
        '
        'ButtonSrchUp5
        '
        Me.ButtonSrchUp5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchUp5.Location = New System.Drawing.Point(583, 41)
        Me.ButtonSrchUp5.Name = "ButtonSrchUp5"
        Me.ButtonSrchUp5.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchUp5.TabIndex = 41
        Me.ButtonSrchUp5.Text = "<"
        Me.ButtonSrchUp5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchUp5.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(554, 2)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 12)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Case"
        '
        'ButtonSrchAll4
        '
        Me.ButtonSrchAll4.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchAll4.Location = New System.Drawing.Point(635, 15)
        Me.ButtonSrchAll4.Name = "ButtonSrchAll4"
        Me.ButtonSrchAll4.Size = New System.Drawing.Size(25, 19)
        Me.ButtonSrchAll4.TabIndex = 39
        Me.ButtonSrchAll4.Text = "*"
        Me.ButtonSrchAll4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchAll4.UseVisualStyleBackColor = True
        '
        'ComboBox4
        '
        Me.ComboBox4.BackColor = System.Drawing.Color.White
        Me.ComboBox4.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Location = New System.Drawing.Point(354, 15)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(197, 22)
        Me.ComboBox4.TabIndex = 38
        '
        'CB_Case4
        '
        Me.CB_Case4.AutoSize = True
        Me.CB_Case4.Location = New System.Drawing.Point(561, 18)
        Me.CB_Case4.Name = "CB_Case4"
        Me.CB_Case4.Size = New System.Drawing.Size(15, 14)
        Me.CB_Case4.TabIndex = 37
        Me.CB_Case4.UseVisualStyleBackColor = True
        '
        'ButtonSrchDown4
        '
        Me.ButtonSrchDown4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchDown4.Location = New System.Drawing.Point(607, 15)
        Me.ButtonSrchDown4.Name = "ButtonSrchDown4"
        Me.ButtonSrchDown4.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchDown4.TabIndex = 36
        Me.ButtonSrchDown4.Text = ">"
        Me.ButtonSrchDown4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchDown4.UseVisualStyleBackColor = True
        '
        'ButtonSrchUp4
        '
        Me.ButtonSrchUp4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ButtonSrchUp4.Location = New System.Drawing.Point(583, 15)
        Me.ButtonSrchUp4.Name = "ButtonSrchUp4"
        Me.ButtonSrchUp4.Size = New System.Drawing.Size(24, 19)
        Me.ButtonSrchUp4.TabIndex = 35
        Me.ButtonSrchUp4.Text = "<"
        Me.ButtonSrchUp4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ButtonSrchUp4.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonHideWhite)
        Me.GroupBox1.Controls.Add(Me.ButtonClearColor)
        Me.GroupBox1.Controls.Add(Me.ButtonColor6)
        Me.GroupBox1.Controls.Add(Me.ButtonColor5)
        Me.GroupBox1.Controls.Add(Me.ButtonColor4)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchAll6)
        Me.GroupBox1.Controls.Add(Me.ComboBox6)
        Me.GroupBox1.Controls.Add(Me.CB_Case6)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchDown6)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchUp6)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchAll5)
        Me.GroupBox1.Controls.Add(Me.ComboBox5)
        Me.GroupBox1.Controls.Add(Me.CB_Case5)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchDown5)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchUp5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchAll4)
        Me.GroupBox1.Controls.Add(Me.ComboBox4)
        Me.GroupBox1.Controls.Add(Me.CB_Case4)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchDown4)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchUp4)
        Me.GroupBox1.Controls.Add(Me.ButtonColor3)
        Me.GroupBox1.Controls.Add(Me.ButtonColor2)
        Me.GroupBox1.Controls.Add(Me.ButtonColor1)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchAll3)
        Me.GroupBox1.Controls.Add(Me.ComboBox3)
        Me.GroupBox1.Controls.Add(Me.CB_Case3)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchDown3)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchUp3)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchAll2)
        Me.GroupBox1.Controls.Add(Me.ComboBox2)
        Me.GroupBox1.Controls.Add(Me.CB_Case2)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchDown2)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchUp2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchAll1)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.CB_Case1)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchDown1)
        Me.GroupBox1.Controls.Add(Me.ButtonSrchUp1)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(407, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(784, 93)
        Me.GroupBox1.TabIndex = 57
        Me.GroupBox1.TabStop = False
        '
        'ButtonHideWhite
        '
        Me.ButtonHideWhite.BackColor = System.Drawing.Color.White
        Me.ButtonHideWhite.Location = New System.Drawing.Point(706, 52)
        Me.ButtonHideWhite.Name = "ButtonHideWhite"
        Me.ButtonHideWhite.Size = New System.Drawing.Size(61, 34)
        Me.ButtonHideWhite.TabIndex = 55
        Me.ButtonHideWhite.Text = "Hide White"
        Me.ButtonHideWhite.UseVisualStyleBackColor = False
        '
        'ButtonClearColor
        '
        Me.ButtonClearColor.BackColor = System.Drawing.Color.White
        Me.ButtonClearColor.Location = New System.Drawing.Point(706, 12)
        Me.ButtonClearColor.Name = "ButtonClearColor"
        Me.ButtonClearColor.Size = New System.Drawing.Size(61, 34)
        Me.ButtonClearColor.TabIndex = 54
        Me.ButtonClearColor.Text = "Clear" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Color"
        Me.ButtonClearColor.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonAppLoad)
        Me.GroupBox2.Controls.Add(Me.CB_Bluetooth)
        Me.GroupBox2.Controls.Add(Me.CB_Usb)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(94, 93)
        Me.GroupBox2.TabIndex = 58
        Me.GroupBox2.TabStop = False
        '
        'ButtonAppLoad
        '
        Me.ButtonAppLoad.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.ButtonAppLoad.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAppLoad.ForeColor = System.Drawing.Color.White
        Me.ButtonAppLoad.Location = New System.Drawing.Point(6, 57)
        Me.ButtonAppLoad.Name = "ButtonAppLoad"
        Me.ButtonAppLoad.Size = New System.Drawing.Size(82, 29)
        Me.ButtonAppLoad.TabIndex = 62
        Me.ButtonAppLoad.Text = "AppLoad"
        Me.ButtonAppLoad.UseVisualStyleBackColor = False
        '
        'CB_Bluetooth
        '
        Me.CB_Bluetooth.AutoSize = True
        Me.CB_Bluetooth.Location = New System.Drawing.Point(15, 36)
        Me.CB_Bluetooth.Name = "CB_Bluetooth"
        Me.CB_Bluetooth.Size = New System.Drawing.Size(73, 16)
        Me.CB_Bluetooth.TabIndex = 1
        Me.CB_Bluetooth.Text = "Bluetooth"
        Me.CB_Bluetooth.UseVisualStyleBackColor = True
        '
        'CB_Usb
        '
        Me.CB_Usb.AutoSize = True
        Me.CB_Usb.Location = New System.Drawing.Point(15, 15)
        Me.CB_Usb.Name = "CB_Usb"
        Me.CB_Usb.Size = New System.Drawing.Size(47, 16)
        Me.CB_Usb.TabIndex = 0
        Me.CB_Usb.Text = "USB"
        Me.CB_Usb.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(118, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 15)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Received:"
        '
        'ButtonCapture
        '
        Me.ButtonCapture.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonCapture.Font = New System.Drawing.Font("Arial Black", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCapture.ForeColor = System.Drawing.Color.White
        Me.ButtonCapture.Location = New System.Drawing.Point(242, 14)
        Me.ButtonCapture.Name = "ButtonCapture"
        Me.ButtonCapture.Size = New System.Drawing.Size(87, 73)
        Me.ButtonCapture.TabIndex = 61
        Me.ButtonCapture.Text = "SCREEN" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CAPTURE"
        Me.ButtonCapture.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1198, 627)
        Me.Controls.Add(Me.ButtonCapture)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabelConnect)
        Me.Controls.Add(Me.LabelCount)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ButtonPause)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "LogReceiverOPH Ver. 2.9.0"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonPause As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents LabelCount As Label
    Friend WithEvents LabelConnect As Label
    Friend WithEvents ButtonSrchUp1 As Button
    Friend WithEvents ButtonSrchDown1 As Button
    Friend WithEvents CB_Case1 As CheckBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents ButtonSrchAll1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents ButtonSrchAll2 As Button
    Friend WithEvents ComboBox2 As ComboBox
    Friend WithEvents CB_Case2 As CheckBox
    Friend WithEvents ButtonSrchDown2 As Button
    Friend WithEvents ButtonSrchUp2 As Button
    Friend WithEvents ButtonSrchAll3 As Button
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents CB_Case3 As CheckBox
    Friend WithEvents ButtonSrchDown3 As Button
    Friend WithEvents ButtonSrchUp3 As Button
    Friend WithEvents ButtonColor1 As Button
    Friend WithEvents ButtonColor2 As Button
    Friend WithEvents ButtonColor3 As Button
    Friend WithEvents ButtonColor6 As Button
    Friend WithEvents ButtonColor5 As Button
    Friend WithEvents ButtonColor4 As Button
    Friend WithEvents ButtonSrchAll6 As Button
    Friend WithEvents ComboBox6 As ComboBox
    Friend WithEvents CB_Case6 As CheckBox
    Friend WithEvents ButtonSrchDown6 As Button
    Friend WithEvents ButtonSrchUp6 As Button
    Friend WithEvents ButtonSrchAll5 As Button
    Friend WithEvents ComboBox5 As ComboBox
    Friend WithEvents CB_Case5 As CheckBox
    Friend WithEvents ButtonSrchDown5 As Button
    Friend WithEvents ButtonSrchUp5 As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents ButtonSrchAll4 As Button
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents CB_Case4 As CheckBox
    Friend WithEvents ButtonSrchDown4 As Button
    Friend WithEvents ButtonSrchUp4 As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ButtonClearColor As Button
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents ColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClearColorToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ButtonHideWhite As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CB_Bluetooth As CheckBox
    Friend WithEvents CB_Usb As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ButtonCapture As Button
    Friend WithEvents ButtonAppLoad As Button
    Friend WithEvents CopyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Port_Seq As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Color As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
End Class
