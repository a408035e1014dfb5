<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F21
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
        Me.Tx1 = New System.Windows.Forms.TextBox()
        Me.CBox1 = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.T1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Tx1
        '
        Me.Tx1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Tx1.Location = New System.Drawing.Point(3, 4)
        Me.Tx1.Multiline = True
        Me.Tx1.Name = "Tx1"
        Me.Tx1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Tx1.Size = New System.Drawing.Size(509, 303)
        Me.Tx1.TabIndex = 1
        '
        'CBox1
        '
        Me.CBox1.FormattingEnabled = True
        Me.CBox1.Items.AddRange(New Object() {"ZECEA400005EA400008", "ZECEA400005EA600008", "ZECEA400005EA700008", "ZECEA400005EA800008"})
        Me.CBox1.Location = New System.Drawing.Point(3, 314)
        Me.CBox1.Name = "CBox1"
        Me.CBox1.Size = New System.Drawing.Size(347, 21)
        Me.CBox1.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(360, 314)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 21)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Send"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(442, 315)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(70, 20)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "CLR"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'T1
        '
        Me.T1.Enabled = True
        Me.T1.Interval = 220
        '
        'F21
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(515, 340)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.CBox1)
        Me.Controls.Add(Me.Tx1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "F21"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Terminal"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tx1 As System.Windows.Forms.TextBox
    Friend WithEvents CBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents T1 As System.Windows.Forms.Timer
End Class
