<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F1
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComPort = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComBAUD = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboType = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboSPIWM = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboFlashSize = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboFlashSpeed = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.LSelFile = New System.Windows.Forms.Label()
        Me.ChRememberFile = New System.Windows.Forms.CheckBox()
        Me.ChSingle = New System.Windows.Forms.CheckBox()
        Me.ChProgSet = New System.Windows.Forms.CheckBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.Status = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Tx1 = New System.Windows.Forms.TextBox()
        Me.SP1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.SFD = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Port"
        '
        'ComPort
        '
        Me.ComPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComPort.FormattingEnabled = True
        Me.ComPort.Location = New System.Drawing.Point(90, 12)
        Me.ComPort.Name = "ComPort"
        Me.ComPort.Size = New System.Drawing.Size(150, 21)
        Me.ComPort.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(250, 11)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Open"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Speed"
        '
        'ComBAUD
        '
        Me.ComBAUD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComBAUD.FormattingEnabled = True
        Me.ComBAUD.Items.AddRange(New Object() {"9600", "19200", "57600", "115200", "230400", "460800", "3000000"})
        Me.ComBAUD.Location = New System.Drawing.Point(90, 40)
        Me.ComBAUD.Name = "ComBAUD"
        Me.ComBAUD.Size = New System.Drawing.Size(150, 21)
        Me.ComBAUD.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(250, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Type"
        '
        'ComboType
        '
        Me.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboType.FormattingEnabled = True
        Me.ComboType.Items.AddRange(New Object() {"ESP8266"})
        Me.ComboType.Location = New System.Drawing.Point(300, 40)
        Me.ComboType.Name = "ComboType"
        Me.ComboType.Size = New System.Drawing.Size(110, 21)
        Me.ComboType.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "SPI mode"
        '
        'ComboSPIWM
        '
        Me.ComboSPIWM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboSPIWM.FormattingEnabled = True
        Me.ComboSPIWM.Items.AddRange(New Object() {"QIO", "QOUT", "DIO", "DOUT"})
        Me.ComboSPIWM.Location = New System.Drawing.Point(90, 68)
        Me.ComboSPIWM.Name = "ComboSPIWM"
        Me.ComboSPIWM.Size = New System.Drawing.Size(70, 21)
        Me.ComboSPIWM.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(170, 71)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Flash size"
        '
        'ComboFlashSize
        '
        Me.ComboFlashSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFlashSize.FormattingEnabled = True
        Me.ComboFlashSize.Items.AddRange(New Object() {"2Mb", "4Mb", "8Mb", "16Mb", "32Mb"})
        Me.ComboFlashSize.Location = New System.Drawing.Point(240, 68)
        Me.ComboFlashSize.Name = "ComboFlashSize"
        Me.ComboFlashSize.Size = New System.Drawing.Size(70, 21)
        Me.ComboFlashSize.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(320, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Flash speed"
        '
        'ComboFlashSpeed
        '
        Me.ComboFlashSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFlashSpeed.FormattingEnabled = True
        Me.ComboFlashSpeed.Items.AddRange(New Object() {"40MHz", "26MHz", "20MHz", "80MHz"})
        Me.ComboFlashSpeed.Location = New System.Drawing.Point(400, 68)
        Me.ComboFlashSpeed.Name = "ComboFlashSpeed"
        Me.ComboFlashSpeed.Size = New System.Drawing.Size(75, 21)
        Me.ComboFlashSpeed.TabIndex = 12
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 98)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 23)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "Open file"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'LSelFile
        '
        Me.LSelFile.AutoSize = True
        Me.LSelFile.Location = New System.Drawing.Point(100, 103)
        Me.LSelFile.Name = "LSelFile"
        Me.LSelFile.TabIndex = 14
        Me.LSelFile.Text = "No file"
        '
        'ChRememberFile
        '
        Me.ChRememberFile.AutoSize = True
        Me.ChRememberFile.Location = New System.Drawing.Point(12, 130)
        Me.ChRememberFile.Name = "ChRememberFile"
        Me.ChRememberFile.TabIndex = 15
        Me.ChRememberFile.Text = "Remember file"
        Me.ChRememberFile.UseVisualStyleBackColor = True
        '
        'ChSingle
        '
        Me.ChSingle.AutoSize = True
        Me.ChSingle.Location = New System.Drawing.Point(150, 130)
        Me.ChSingle.Name = "ChSingle"
        Me.ChSingle.TabIndex = 16
        Me.ChSingle.Text = "Automatic restart"
        Me.ChSingle.UseVisualStyleBackColor = True
        '
        'ChProgSet
        '
        Me.ChProgSet.AutoSize = True
        Me.ChProgSet.Location = New System.Drawing.Point(330, 130)
        Me.ChProgSet.Name = "ChProgSet"
        Me.ChProgSet.TabIndex = 17
        Me.ChProgSet.Text = "Auto reset"
        Me.ChProgSet.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 158)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 30)
        Me.Button7.TabIndex = 18
        Me.Button7.Text = "Start"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(120, 158)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 30)
        Me.Button3.TabIndex = 19
        Me.Button3.Text = "Reset"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PB
        '
        Me.PB.Location = New System.Drawing.Point(205, 162)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(300, 22)
        Me.PB.TabIndex = 20
        '
        'Status
        '
        Me.Status.AutoSize = True
        Me.Status.Location = New System.Drawing.Point(12, 198)
        Me.Status.Name = "Status"
        Me.Status.TabIndex = 21
        Me.Status.Text = "Status: Ready"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 222)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(95, 24)
        Me.Button4.TabIndex = 22
        Me.Button4.Text = "Terminal"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(111, 222)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(95, 24)
        Me.Button5.TabIndex = 23
        Me.Button5.Text = "Serial number"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(210, 222)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(95, 24)
        Me.Button6.TabIndex = 24
        Me.Button6.Text = "Debug"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(309, 222)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(95, 24)
        Me.Button8.TabIndex = 25
        Me.Button8.Text = "Dump to StrDSS"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(408, 222)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(95, 24)
        Me.Button9.TabIndex = 26
        Me.Button9.Text = "Dump to MessESP"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Tx1
        '
        Me.Tx1.Location = New System.Drawing.Point(12, 255)
        Me.Tx1.Multiline = True
        Me.Tx1.Name = "Tx1"
        Me.Tx1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Tx1.Size = New System.Drawing.Size(491, 120)
        Me.Tx1.TabIndex = 27
        '
        'SP1
        '
        Me.SP1.ReadTimeout = 200
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 10
        '
        'OFD
        '
        '
        'SFD
        '
        '
        'F1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(515, 387)
        Me.Controls.Add(Me.Tx1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.ChProgSet)
        Me.Controls.Add(Me.ChSingle)
        Me.Controls.Add(Me.ChRememberFile)
        Me.Controls.Add(Me.LSelFile)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.ComboFlashSpeed)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.ComboFlashSize)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.ComboSPIWM)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComboType)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ComBAUD)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComPort)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "F1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ESP programmer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComPort As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComBAUD As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboSPIWM As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboFlashSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboFlashSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents LSelFile As System.Windows.Forms.Label
    Friend WithEvents ChRememberFile As System.Windows.Forms.CheckBox
    Friend WithEvents ChSingle As System.Windows.Forms.CheckBox
    Friend WithEvents ChProgSet As System.Windows.Forms.CheckBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents Status As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Tx1 As System.Windows.Forms.TextBox
    Friend WithEvents SP1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SFD As System.Windows.Forms.SaveFileDialog
End Class
