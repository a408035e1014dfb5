''' <summary>
''' The main window of a serial-port programmer for ESP8266 modules: it lists ports, opens and
''' closes SP1, accepts an image file and starts jobs. The click handlers do not run jobs
''' themselves. Button7 and Button3 only set the shared T1Mode, and TimerFunct does the work on each
''' Timer1 tick. The port combo and each settings control call M4.SaveConfFile as soon as they
''' change.
''' </summary>
Public Class F1

    Private Sub F1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ports are listed only here, so a port plugged in later appears only after a restart.
        ComPort.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
        ' Latin-1 passes every byte 0 to 255 through a String unchanged, so the frames' C0 and DB
        ' survive ReadExisting.
        SP1.Encoding = System.Text.Encoding.GetEncoding(28591)
        FormStart()
        ' SaveConfFile writes nothing before this, so loading the settings does not rewrite them.
        M4.SetStart = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        TimerFunct()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            If SP1.IsOpen Then
                SP1.Close()
                Button1.Text = "Open"
            Else
                ' The name is read from the combo just before opening. The caption changes only
                ' after Open succeeds, so a failed open leaves it at Open.
                SP1.PortName = ComPort.Text
                SP1.Open()
                Button1.Text = "Close"
            End If
        Catch ex As Exception
            MsgBox("Error:" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Error!")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' ESPOpenFile gives -1 for an accepted header and 0 for an unknown size or speed code.
            ' With True, as the tests show, the image's SPI mode, size and speed are copied into
            ' the combos.
            If ESPOpenFile(OFD.FileName, True) = -1 Then
                ' A refused file leaves the earlier choice in ESPd.OpenFile.
                ESPd.OpenFile = OFD.FileName
                ' The label shows at most the last 36 characters, as LoadConfFile shows them.
                LSelFile.Text = Microsoft.VisualBasic.Right(OFD.FileName, 36)
                M4.SaveConfFile()
            Else
                MsgBox("Open file is not correct", MsgBoxStyle.Critical, "Warning!")
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Start begins a write at TimerFunct case 1; during a write the same button stops it.
        If T1Mode = 0 Then
            T1Mode = 1
        Else
            T1Mode = 0
            Button7.Text = "Start"
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Like Button7, this only sets the state that TimerFunct reads on its next tick.
        T1Mode = 50
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        F21.Show()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        F2.ShowDialog()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        F41.Show()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        FormFact01()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        FormFact02()
    End Sub

    Private Sub ComPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComPort.SelectedIndexChanged
        ' SerialPort refuses a PortName change while the port is open, so an open port keeps its
        ' name; the new choice is saved and applies at the next open.
        If SP1.IsOpen = False Then SP1.PortName = ComPort.Text
        M4.SaveConfFile()
    End Sub

    Private Sub Settings_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComBAUD.SelectedIndexChanged, _
            ComboFlashSize.SelectedIndexChanged, ComboFlashSpeed.SelectedIndexChanged, ChSingle.CheckedChanged, _
            ChRememberFile.CheckedChanged, ChProgSet.CheckedChanged
        M4.SaveConfFile()
    End Sub
End Class
