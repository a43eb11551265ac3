<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form1 overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.Home_Pos = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Degree_TextBox = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.COM_Select_Box = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PIC_Answer_Box = New System.Windows.Forms.TextBox()
        Me.LED_rouge = New System.Windows.Forms.PictureBox()
        Me.LED_Verte = New System.Windows.Forms.PictureBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Connect_button = New System.Windows.Forms.Button()
        Me.Turn_off_step_motor = New System.Windows.Forms.Button()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LED_rouge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LED_Verte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SerialPort
        '
        '
        'Home_Pos
        '
        Me.Home_Pos.BackColor = System.Drawing.Color.DarkGray
        Me.Home_Pos.Location = New System.Drawing.Point(117, 16)
        Me.Home_Pos.Name = "Home_Pos"
        Me.Home_Pos.Size = New System.Drawing.Size(88, 36)
        Me.Home_Pos.TabIndex = 0
        Me.Home_Pos.Text = "Set Home Position"
        Me.Home_Pos.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Location = New System.Drawing.Point(267, 338)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Programmeur: Jean D."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(71, 334)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Position:"
        '
        'Degree_TextBox
        '
        Me.Degree_TextBox.Location = New System.Drawing.Point(124, 331)
        Me.Degree_TextBox.Name = "Degree_TextBox"
        Me.Degree_TextBox.Size = New System.Drawing.Size(81, 20)
        Me.Degree_TextBox.TabIndex = 16
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(44, 305)
        Me.ProgressBar1.Maximum = 400
        Me.ProgressBar1.Minimum = 1
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(221, 23)
        Me.ProgressBar1.TabIndex = 8
        Me.ProgressBar1.Value = 1
        '
        'TrackBar1
        '
        Me.TrackBar1.BackColor = System.Drawing.Color.DimGray
        Me.TrackBar1.LargeChange = 15
        Me.TrackBar1.Location = New System.Drawing.Point(45, 283)
        Me.TrackBar1.Maximum = 400
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(221, 45)
        Me.TrackBar1.TabIndex = 7
        Me.TrackBar1.Value = 1
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'COM_Select_Box
        '
        Me.COM_Select_Box.FormattingEnabled = True
        Me.COM_Select_Box.Location = New System.Drawing.Point(251, 25)
        Me.COM_Select_Box.Name = "COM_Select_Box"
        Me.COM_Select_Box.Size = New System.Drawing.Size(121, 21)
        Me.COM_Select_Box.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(250, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Select Com Port:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(248, 59)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Answer from PIC:"
        '
        'PIC_Answer_Box
        '
        Me.PIC_Answer_Box.Location = New System.Drawing.Point(249, 75)
        Me.PIC_Answer_Box.Name = "PIC_Answer_Box"
        Me.PIC_Answer_Box.Size = New System.Drawing.Size(123, 20)
        Me.PIC_Answer_Box.TabIndex = 15
        '
        'LED_rouge
        '
        Me.LED_rouge.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.LED_rouge.Image = Global.Webcam_step_motor.My.Resources.Resources.led_red_black
        Me.LED_rouge.InitialImage = CType(resources.GetObject("LED_rouge.InitialImage"), System.Drawing.Image)
        Me.LED_rouge.Location = New System.Drawing.Point(143, 144)
        Me.LED_rouge.Name = "LED_rouge"
        Me.LED_rouge.Size = New System.Drawing.Size(29, 24)
        Me.LED_rouge.TabIndex = 17
        Me.LED_rouge.TabStop = False
        '
        'LED_Verte
        '
        Me.LED_Verte.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.LED_Verte.Image = Global.Webcam_step_motor.My.Resources.Resources.led_green_black
        Me.LED_Verte.InitialImage = CType(resources.GetObject("LED_Verte.InitialImage"), System.Drawing.Image)
        Me.LED_Verte.Location = New System.Drawing.Point(144, 144)
        Me.LED_Verte.Name = "LED_Verte"
        Me.LED_Verte.Size = New System.Drawing.Size(29, 24)
        Me.LED_Verte.TabIndex = 18
        Me.LED_Verte.TabStop = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(267, 283)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "400"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(26, 283)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "1"
        '
        'Connect_button
        '
        Me.Connect_button.BackColor = System.Drawing.Color.DarkGray
        Me.Connect_button.Location = New System.Drawing.Point(270, 144)
        Me.Connect_button.Name = "Connect_button"
        Me.Connect_button.Size = New System.Drawing.Size(88, 36)
        Me.Connect_button.TabIndex = 21
        Me.Connect_button.Text = "Connect"
        Me.Connect_button.UseVisualStyleBackColor = False
        '
        'Turn_off_step_motor
        '
        Me.Turn_off_step_motor.BackColor = System.Drawing.Color.DarkGray
        Me.Turn_off_step_motor.Location = New System.Drawing.Point(270, 196)
        Me.Turn_off_step_motor.Name = "Turn_off_step_motor"
        Me.Turn_off_step_motor.Size = New System.Drawing.Size(88, 36)
        Me.Turn_off_step_motor.TabIndex = 22
        Me.Turn_off_step_motor.Text = "Turn off step motor"
        Me.Turn_off_step_motor.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.BackgroundImage = Global.Webcam_step_motor.My.Resources.Resources.Webcam_background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(384, 356)
        Me.Controls.Add(Me.Turn_off_step_motor)
        Me.Controls.Add(Me.Connect_button)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LED_Verte)
        Me.Controls.Add(Me.LED_rouge)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.PIC_Answer_Box)
        Me.Controls.Add(Me.COM_Select_Box)
        Me.Controls.Add(Me.Home_Pos)
        Me.Controls.Add(Me.Degree_TextBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "Step Motor Webcam 1.0"
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LED_rouge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LED_Verte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SerialPort As System.IO.Ports.SerialPort
    Friend WithEvents Home_Pos As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents COM_Select_Box As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PIC_Answer_Box As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Degree_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents LED_rouge As System.Windows.Forms.PictureBox
    Friend WithEvents LED_Verte As System.Windows.Forms.PictureBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Connect_button As System.Windows.Forms.Button
    Friend WithEvents Turn_off_step_motor As System.Windows.Forms.Button

End Class
