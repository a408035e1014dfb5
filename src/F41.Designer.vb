<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F41
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Tx1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Tx1
        '
        Me.Tx1.Location = New System.Drawing.Point(10, 35)
        Me.Tx1.Multiline = True
        Me.Tx1.Name = "Tx1"
        Me.Tx1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Tx1.Size = New System.Drawing.Size(442, 392)
        Me.Tx1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(10, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(201, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "OpenFile"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(458, 35)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(108, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Init"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(458, 65)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(108, 24)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Init prew"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(458, 95)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(108, 24)
        Me.Button4.TabIndex = 4
        Me.Button4.Text = "Init"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(572, 6)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(108, 20)
        Me.Button5.TabIndex = 5
        Me.Button5.Text = "Position 1"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(572, 32)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(108, 20)
        Me.Button6.TabIndex = 6
        Me.Button6.Text = "Position 1"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(572, 58)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(108, 20)
        Me.Button7.TabIndex = 7
        Me.Button7.Text = "Position 1"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(572, 84)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(108, 20)
        Me.Button8.TabIndex = 8
        Me.Button8.Text = "Position 1"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(572, 110)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(108, 20)
        Me.Button9.TabIndex = 9
        Me.Button9.Text = "Position 1"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(572, 136)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(108, 20)
        Me.Button10.TabIndex = 10
        Me.Button10.Text = "Position 1"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(572, 162)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(108, 20)
        Me.Button11.TabIndex = 11
        Me.Button11.Text = "Position 1"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(572, 188)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(108, 20)
        Me.Button12.TabIndex = 12
        Me.Button12.Text = "Position 1"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(572, 214)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(108, 20)
        Me.Button13.TabIndex = 13
        Me.Button13.Text = "Position 1"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(572, 240)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(108, 20)
        Me.Button14.TabIndex = 14
        Me.Button14.Text = "Position 1"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(572, 266)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(108, 20)
        Me.Button15.TabIndex = 15
        Me.Button15.Text = "Position 1"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(572, 292)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(108, 20)
        Me.Button16.TabIndex = 16
        Me.Button16.Text = "Position 1"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(458, 136)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(108, 20)
        Me.Button17.TabIndex = 17
        Me.Button17.Text = "Init"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(458, 162)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(108, 20)
        Me.Button18.TabIndex = 18
        Me.Button18.Text = "Init"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(458, 188)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(108, 20)
        Me.Button19.TabIndex = 19
        Me.Button19.Text = "Init"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(458, 214)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(108, 20)
        Me.Button20.TabIndex = 20
        Me.Button20.Text = "Init"
        Me.Button20.UseVisualStyleBackColor = True
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(458, 240)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(108, 20)
        Me.Button21.TabIndex = 21
        Me.Button21.Text = "Init"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(458, 266)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(108, 20)
        Me.Button22.TabIndex = 22
        Me.Button22.Text = "Init"
        Me.Button22.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(458, 292)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(108, 20)
        Me.Button23.TabIndex = 23
        Me.Button23.Text = "Init"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(686, 292)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(108, 20)
        Me.Button24.TabIndex = 24
        Me.Button24.Text = "Init"
        Me.Button24.UseVisualStyleBackColor = True
        '
        'F41
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(848, 427)
        Me.Controls.Add(Me.Button24)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.Button22)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.Button20)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Tx1)
        Me.Name = "F41"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tx1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
End Class
