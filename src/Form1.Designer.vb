<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.groupBox4 = New System.Windows.Forms.GroupBox
        Me.comboBox_format = New System.Windows.Forms.ComboBox
        Me.comboBox_color = New System.Windows.Forms.ComboBox
        Me.comboBox_channel = New System.Windows.Forms.ComboBox
        Me.groupBox6 = New System.Windows.Forms.GroupBox
        Me.groupBox1 = New System.Windows.Forms.GroupBox
        Me.label1 = New System.Windows.Forms.Label
        Me.textBox_C = New System.Windows.Forms.TextBox
        Me.button_continue = New System.Windows.Forms.Button
        Me.groupBox5 = New System.Windows.Forms.GroupBox
        Me.radioButton_callback = New System.Windows.Forms.RadioButton
        Me.groupBox2 = New System.Windows.Forms.GroupBox
        Me.comboBox_port = New System.Windows.Forms.ComboBox
        Me.groupBox3 = New System.Windows.Forms.GroupBox
        Me.button_one = New System.Windows.Forms.Button
        Me.button_save = New System.Windows.Forms.Button
        Me.button_stop = New System.Windows.Forms.Button
        Me.saveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.pictureBox1 = New System.Windows.Forms.PictureBox
        Me.groupBox4.SuspendLayout()
        Me.groupBox6.SuspendLayout()
        Me.groupBox1.SuspendLayout()
        Me.groupBox5.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.comboBox_format)
        Me.groupBox4.Location = New System.Drawing.Point(8, 120)
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.Size = New System.Drawing.Size(104, 48)
        Me.groupBox4.TabIndex = 0
        Me.groupBox4.TabStop = False
        Me.groupBox4.Text = "Format"
        '
        'comboBox_format
        '
        Me.comboBox_format.Items.AddRange(New Object() {"NTSC", "PAL", "CIF NTSC", "CIF PAL", "QCIF NTSC", "QCIF PAL"})
        Me.comboBox_format.Location = New System.Drawing.Point(16, 18)
        Me.comboBox_format.Name = "comboBox_format"
        Me.comboBox_format.Size = New System.Drawing.Size(80, 20)
        Me.comboBox_format.TabIndex = 0
        '
        'comboBox_color
        '
        Me.comboBox_color.Items.AddRange(New Object() {"Y8", "RGB15", "RGB16", "RGB24", "RGB32"})
        Me.comboBox_color.Location = New System.Drawing.Point(16, 18)
        Me.comboBox_color.Name = "comboBox_color"
        Me.comboBox_color.Size = New System.Drawing.Size(72, 20)
        Me.comboBox_color.TabIndex = 0
        '
        'comboBox_channel
        '
        Me.comboBox_channel.Items.AddRange(New Object() {"0", "1", "2", "3"})
        Me.comboBox_channel.Location = New System.Drawing.Point(16, 18)
        Me.comboBox_channel.Name = "comboBox_channel"
        Me.comboBox_channel.Size = New System.Drawing.Size(72, 20)
        Me.comboBox_channel.TabIndex = 0
        '
        'groupBox6
        '
        Me.groupBox6.Controls.Add(Me.comboBox_color)
        Me.groupBox6.Location = New System.Drawing.Point(8, 248)
        Me.groupBox6.Name = "groupBox6"
        Me.groupBox6.Size = New System.Drawing.Size(96, 48)
        Me.groupBox6.TabIndex = 0
        Me.groupBox6.TabStop = False
        Me.groupBox6.Text = "Color Format"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Controls.Add(Me.textBox_C)
        Me.groupBox1.Controls.Add(Me.button_continue)
        Me.groupBox1.Controls.Add(Me.groupBox5)
        Me.groupBox1.Controls.Add(Me.groupBox2)
        Me.groupBox1.Controls.Add(Me.groupBox3)
        Me.groupBox1.Controls.Add(Me.groupBox6)
        Me.groupBox1.Controls.Add(Me.groupBox4)
        Me.groupBox1.Controls.Add(Me.button_one)
        Me.groupBox1.Controls.Add(Me.button_save)
        Me.groupBox1.Controls.Add(Me.button_stop)
        Me.groupBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.groupBox1.Location = New System.Drawing.Point(838, 0)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(120, 550)
        Me.groupBox1.TabIndex = 3
        Me.groupBox1.TabStop = False
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(16, 448)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(88, 16)
        Me.label1.TabIndex = 4
        Me.label1.Text = "Interrupt Count:"
        '
        'textBox_C
        '
        Me.textBox_C.Location = New System.Drawing.Point(16, 464)
        Me.textBox_C.Name = "textBox_C"
        Me.textBox_C.Size = New System.Drawing.Size(88, 22)
        Me.textBox_C.TabIndex = 3
        '
        'button_continue
        '
        Me.button_continue.Location = New System.Drawing.Point(8, 304)
        Me.button_continue.Name = "button_continue"
        Me.button_continue.Size = New System.Drawing.Size(96, 24)
        Me.button_continue.TabIndex = 2
        Me.button_continue.Text = "Continuous Grab"
        '
        'groupBox5
        '
        Me.groupBox5.Controls.Add(Me.radioButton_callback)
        Me.groupBox5.Location = New System.Drawing.Point(8, 176)
        Me.groupBox5.Name = "groupBox5"
        Me.groupBox5.Size = New System.Drawing.Size(96, 64)
        Me.groupBox5.TabIndex = 1
        Me.groupBox5.TabStop = False
        Me.groupBox5.Text = "Interrupt"
        '
        'radioButton_callback
        '
        Me.radioButton_callback.Location = New System.Drawing.Point(16, 24)
        Me.radioButton_callback.Name = "radioButton_callback"
        Me.radioButton_callback.Size = New System.Drawing.Size(64, 16)
        Me.radioButton_callback.TabIndex = 0
        Me.radioButton_callback.Text = "Callback"
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.comboBox_port)
        Me.groupBox2.Location = New System.Drawing.Point(8, 8)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(96, 48)
        Me.groupBox2.TabIndex = 0
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Port"
        '
        'comboBox_port
        '
        Me.comboBox_port.Items.AddRange(New Object() {"0", "1", "2", "3"})
        Me.comboBox_port.Location = New System.Drawing.Point(16, 18)
        Me.comboBox_port.Name = "comboBox_port"
        Me.comboBox_port.Size = New System.Drawing.Size(72, 20)
        Me.comboBox_port.TabIndex = 0
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.comboBox_channel)
        Me.groupBox3.Location = New System.Drawing.Point(8, 64)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(96, 48)
        Me.groupBox3.TabIndex = 0
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "Channel"
        '
        'button_one
        '
        Me.button_one.Location = New System.Drawing.Point(8, 336)
        Me.button_one.Name = "button_one"
        Me.button_one.Size = New System.Drawing.Size(96, 24)
        Me.button_one.TabIndex = 2
        Me.button_one.Text = "One Shot Grab"
        '
        'button_save
        '
        Me.button_save.Location = New System.Drawing.Point(8, 400)
        Me.button_save.Name = "button_save"
        Me.button_save.Size = New System.Drawing.Size(96, 24)
        Me.button_save.TabIndex = 2
        Me.button_save.Text = "Save Image"
        '
        'button_stop
        '
        Me.button_stop.Location = New System.Drawing.Point(8, 368)
        Me.button_stop.Name = "button_stop"
        Me.button_stop.Size = New System.Drawing.Size(96, 24)
        Me.button_stop.TabIndex = 2
        Me.button_stop.Text = "Stop"
        '
        'pictureBox1
        '
        Me.pictureBox1.Location = New System.Drawing.Point(4, 8)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(768, 480)
        Me.pictureBox1.TabIndex = 2
        Me.pictureBox1.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(958, 550)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.pictureBox1)
        Me.Name = "Form1"
        Me.Text = "Sample"
        Me.groupBox4.ResumeLayout(False)
        Me.groupBox6.ResumeLayout(False)
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        Me.groupBox5.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox3.ResumeLayout(False)
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents groupBox4 As System.Windows.Forms.GroupBox
    Private WithEvents comboBox_format As System.Windows.Forms.ComboBox
    Private WithEvents comboBox_color As System.Windows.Forms.ComboBox
    Private WithEvents comboBox_channel As System.Windows.Forms.ComboBox
    Private WithEvents groupBox6 As System.Windows.Forms.GroupBox
    Private WithEvents groupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents textBox_C As System.Windows.Forms.TextBox
    Private WithEvents button_continue As System.Windows.Forms.Button
    Private WithEvents groupBox5 As System.Windows.Forms.GroupBox
    Private WithEvents radioButton_callback As System.Windows.Forms.RadioButton
    Private WithEvents groupBox2 As System.Windows.Forms.GroupBox
    Private WithEvents comboBox_port As System.Windows.Forms.ComboBox
    Private WithEvents groupBox3 As System.Windows.Forms.GroupBox
    Private WithEvents button_one As System.Windows.Forms.Button
    Private WithEvents button_save As System.Windows.Forms.Button
    Private WithEvents button_stop As System.Windows.Forms.Button
    Private WithEvents saveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Private WithEvents pictureBox1 As System.Windows.Forms.PictureBox

End Class
