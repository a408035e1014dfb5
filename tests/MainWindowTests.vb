''' <summary>F1 and the settings it keeps in conf.dd.</summary>
Public Class MainWindowTests

    <Fact>
    Sub F1_loads_with_FormStart_defaults_and_the_port_list()
        OnUi(Sub()
                 ' A fresh start closes a visible F1 and deletes conf.dd, so only FormStart's
                 ' defaults apply.
                 Dim f As F1 = Program(fresh:=True)
                 ' ESP_PORT is the program's end of the pty pair, so GetPortNames must list it.
                 Assert.Contains(Environ("ESP_PORT"), f.ComPort.Items.Cast(Of String)())
                 Assert.Equal(0, f.ComPort.SelectedIndex)
                 Assert.Equal("115200", f.ComBAUD.Text)
                 Assert.Equal("ESP8266", f.ComboType.Text)
                 Assert.Equal("QIO", f.ComboSPIWM.Text)
                 Assert.Equal("32Mb", f.ComboFlashSize.Text)
                 Assert.Equal("40MHz", f.ComboFlashSpeed.Text)
                 Assert.Equal("Automatic &ReStart", f.ChSingle.Text)
                 Assert.True(M4.SetStart)
                 ' Loading changed every combo, yet no conf.dd was written: SetStart held back
                 ' each save during load.
                 Assert.False(IO.File.Exists(Application.StartupPath & "/conf.dd"))
             End Sub)
    End Sub

    <Fact>
    Sub Settings_saved_on_each_change_come_back_at_the_next_start()
        OnUi(Sub()
                 Dim f As F1 = Program(fresh:=True)
                 ' Header &H3F with mode 1: the high digit 3 gives 16Mb, the low digit F gives
                 ' 80MHz, and mode 1 gives QOUT, as checked after the restart.
                 Dim name As String = Image(300, &H3F, 1)
                 ' This is checked before choosing, so the save done by Button2 already records
                 ' the file to be remembered.
                 f.ChRememberFile.Checked = True
                 Choose(name)
                 f.ComPort.SelectedIndex = f.ComPort.Items.Count - 1
                 ' Index 5 is 460800.
                 f.ComBAUD.SelectedIndex = 5
                 ' The size and speed chosen here are saved, but after the restart the remembered
                 ' image's header replaces them.
                 f.ComboFlashSize.SelectedIndex = 2
                 f.ComboFlashSpeed.SelectedIndex = 1
                 f.ChSingle.Checked = True
                 ' F21's timer closes the hidden terminal while the port is closed, and the next
                 ' instance starts empty: the terminal's text is set just before the last change.
                 Forms.F21.CBox1.Text = "ZECEA400005EA999999"
                 f.ChProgSet.Checked = True
                 ' This is cleared so that the name checked after the restart can only come from
                 ' conf.dd.
                 ESPd.OpenFile = ""

                 f = Program(fresh:=True, keepSettings:=True)
                 Assert.Equal(f.ComPort.Items.Count - 1, f.ComPort.SelectedIndex)
                 ' Restoring the port selection also sets SP1.PortName, because the port is
                 ' closed.
                 Assert.Equal(f.ComPort.Text, f.SP1.PortName)
                 Assert.Equal("460800", f.ComBAUD.Text)
                 Assert.True(f.ChSingle.Checked And f.ChProgSet.Checked And f.ChRememberFile.Checked)
                 Assert.Equal("ZECEA400005EA999999", Forms.F21.CBox1.Text)
                 ' The remembered image is opened again, and its header sets mode, size and speed.
                 Assert.Equal(name, ESPd.OpenFile)
                 Assert.Equal(Microsoft.VisualBasic.Right(name, 36), f.LSelFile.Text)
                 Assert.Equal("QOUT", f.ComboSPIWM.Text)
                 Assert.Equal("16Mb", f.ComboFlashSize.Text)
                 Assert.Equal("80MHz", f.ComboFlashSpeed.Text)
             End Sub)
    End Sub

    <Fact>
    Sub LoadConfFile_skips_comments_lines_without_the_closing_marks_and_ports_not_in_the_list()
        OnUi(Sub()
                 ' Both BAUD lines are skipped: the first is a comment and the second lacks the
                 ' closing marks. So 115200 stays, while text after a closing mark, as in the
                 ' Single line, is ignored.
                 Dim f As F1 = Program(fresh:=True)
                 Dim port As String = f.SP1.PortName
                 ' No port chosen (-1) and a port that is gone (99) leave the port name, and loading goes on.
                 IO.File.WriteAllLines(Application.StartupPath & "/conf.dd",
                                       {"//BAUD===0===", "BAUD===1", "COMPort===-1===", "FlashSpeed===2===", "COMPort===99===", "Single===1===trailing"})
                 M4.LoadConfFile()
                 Assert.Equal("115200", f.ComBAUD.Text)
                 ' FlashSpeed index 2 is 20MHz.
                 Assert.Equal("20MHz", f.ComboFlashSpeed.Text)
                 Assert.True(f.ChSingle.Checked)
                 Assert.Equal(port, f.SP1.PortName)
             End Sub)
    End Sub

    <Fact>
    Sub Choosing_an_image_takes_its_SPI_mode_size_and_speed()
        OnUi(Sub()
                 Dim f As F1 = Program(fresh:=True)
                 ' Header &H1F with mode 3: 1 gives 2Mb, F gives 80MHz and mode 3 gives DOUT.
                 Dim name As String = Image(300, &H1F, 3)
                 Choose(name)
                 Assert.Equal(name, ESPd.OpenFile)
                 Assert.Equal("DOUT", f.ComboSPIWM.Text)
                 Assert.Equal("2Mb", f.ComboFlashSize.Text)
                 Assert.Equal("80MHz", f.ComboFlashSpeed.Text)
                 ' Choosing the file saved conf.dd, and RememberFile is stored as 0 because it was
                 ' left unchecked.
                 Assert.Contains("RememberFile===0===", IO.File.ReadAllText(Application.StartupPath & "/conf.dd"))
                 Assert.Empty(Boxes)
             End Sub)
    End Sub

    <Fact>
    Sub An_image_with_an_unknown_header_code_is_refused()
        OnUi(Sub()
                 Dim f As F1 = Program(fresh:=True)
                 ESPd.OpenFile = ""
                 ' Header &H20 is valid, so mode 7 alone makes ESPOpenFile refuse the image.
                 Choose(Image(300, &H20, 7))
                 Assert.Equal("", ESPd.OpenFile)
                 Assert.Contains("Warning!: Open file is not correct", Boxes(0))
                 ' An unknown size code and an unknown speed code: the header check says 0.
                 Assert.Equal(0, ESPOpenFile(Image(300, &H50, 0), False))
                 Assert.Equal(0, ESPOpenFile(Image(300, &H23, 0), False))
                 ' &H42 is accepted because both size 4 and speed 2 are known codes.
                 Assert.Equal(-1, ESPOpenFile(Image(300, &H42, 0), False))
             End Sub)
    End Sub
End Class
