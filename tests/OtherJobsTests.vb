''' <summary>The terminal, the serial-number dialog, the debug panel and the dump converters, from F1.</summary>
Public Class OtherJobsTests

    <Fact>
    Sub Terminal_sends_lines_shows_the_answers_and_keeps_the_command()
        OnUi(Sub()
                 Dim f As F1 = OpenPort()
                 f.Button4.PerformClick()
                 Dim t As F21 = Forms.F21
                 Ticks(2)
                 Dim mark As Integer = LogMark()
                 t.CBox1.Text = "AT+GMR"
                 t.Button1.PerformClick()
                 ' The answer's CR is widened to CR LF, so each answer stands on its own line.
                 TickUntil(Function() t.Tx1.Text.EndsWith("AT+GMR" & vbCrLf), 300)
                 t.CBox1.Text = ""
                 t.Button1.PerformClick()
                 TickUntil(Function() t.Tx1.Text.EndsWith("AT+GMR" & vbCrLf & vbCrLf), 300)
                 Assert.Equal({"text line: AT+GMR", "text line: "}, Logged(mark))
                 t.Button2.PerformClick()
                 Assert.Equal("", t.Tx1.Text)
                 t.Tx1.Text = "x"
                 ' A double-click on the output clears it, as Button2 does.
                 Raise(t.Tx1, "OnDoubleClick", EventArgs.Empty)
                 Assert.Equal("", t.Tx1.Text)
                 ' The command typed is saved when the box loses focus and comes back with the terminal.
                 t.CBox1.Text = "AT+RST"
                 ' The command is stored on LostFocus, so the box must lose focus before the form
                 ' hides.
                 Raise(t.CBox1, "OnLostFocus", EventArgs.Empty)
                 ' Escape reaches the form through KeyPreview and hides the terminal.
                 Press(t, Keys.Escape)
                 Assert.False(t.Visible)
                 f.Button4.PerformClick()
                 ' The default instance is read again because F21 may have been recreated.
                 t = Forms.F21
                 Assert.Equal("AT+RST", t.CBox1.Text)
                 ' Closing the port closes the terminal.
                 f.Button1.PerformClick()
                 ' TickUntil pumps messages between ticks, which lets F21's own timer run and
                 ' close the form.
                 TickUntil(Function() Not t.Visible, 300)
             End Sub)
    End Sub

    <Fact>
    Sub Serial_number_dialog_sends_ZEQ_and_the_serial_then_says_OK()
        OnUi(Sub()
                 Dim f As F1 = OpenPort()
                 Dim mark As Integer = LogMark()
                 ' Rig's timer runs this action once F2 is modal. It picks the second serial,
                 ' sends it with Button1, and Enter on the dialog ends it.
                 Dialogs.Enqueue(Sub(d)
                                     Forms.F2.Combo1.SelectedIndex = 1
                                     Forms.F2.Button1.PerformClick()
                                     Press(d, Keys.Enter)
                                 End Sub)
                 f.Button5.PerformClick()
                 ' The sending runs through TimerFunct, which sets T1Mode back to 0 when it is
                 ' done.
                 TickUntil(Function() T1Mode = 0, 300)
                 Assert.Contains(Boxes, Function(b) b.StartsWith("Set: OK"))
                 Assert.Contains("text line: ZEQEA600008", Logged(mark))
                 ' Cansel closes it without sending.
                 Dialogs.Enqueue(Sub(d) Forms.F2.Button2.PerformClick())
                 f.Button5.PerformClick()
                 ' Cancel starts no job, so T1Mode never leaves 0.
                 Assert.Equal(0, T1Mode)
             End Sub)
    End Sub

    <Fact>
    Sub Debug_panel_buttons_send_their_frames_to_the_module()
        OnUi(Sub()
                 Dim f As F1 = OpenPort()
                 f.Button6.PerformClick()
                 Dim d As F41 = Forms.F41
                 Dim mark As Integer = LogMark()
                 ' Init's eight frames are logged as eight SYNC lines. The twenty buttons then
                 ' send one frame each: twelve register reads, StrDSS1 to StrDSS7 (the seven
                 ' RamLoad lines) and one SYNC, so 8 + 20 = 28 lines.
                 d.Button2.PerformClick()
                 For Each b As Button In {d.Button5, d.Button6, d.Button7, d.Button8, d.Button9, d.Button10, d.Button11, d.Button12,
                                          d.Button13, d.Button14, d.Button15, d.Button16, d.Button17, d.Button18, d.Button19,
                                          d.Button20, d.Button21, d.Button22, d.Button23, d.Button24}
                     b.PerformClick()
                 Next
                 TickUntil(Function() Logged(mark).Length >= 28, 500)
                 Dim log() As String = Logged(mark)
                 Assert.Equal(Enumerable.Repeat("SYNC: ok", 8), log.Take(8))
                 Assert.Equal(Enumerable.Range(0, 12).Select(Function(i) "READ_REG " & Hex(&H3FF00050 + 4 * i)), log.Skip(8).Take(12).Select(Function(l) l.Substring(0, 17)))
                 Assert.Equal(RamLoad.Concat({"SYNC: ok"}), log.Skip(20))
                 d.Button3.PerformClick()
                 Assert.Contains("123456 - prs", Boxes.Last())
                 ' With the port closed a Position button adds a line and sends nothing; Init says why.
                 f.Button1.PerformClick()
                 mark = LogMark()
                 Dim text As String = d.Tx1.Text
                 d.Button5.PerformClick()
                 Assert.Equal(text & vbCrLf, d.Tx1.Text)
                 d.Button2.PerformClick()
                 ' There are two boxes: Button3's and Init's refusal with the port closed.
                 Assert.Equal(2, Boxes.Count)
                 Threading.Thread.Sleep(200)
                 Assert.Empty(Logged(mark))
             End Sub)
    End Sub

    <Fact>
    Sub Dump_converters_write_VB_byte_arrays()
        OnUi(Sub()
                 Dim f As F1 = Program()
                 Dim dump As String = IO.Path.Combine(Folder, "dump.txt")
                 ' Two arrays; the second is headed by two lines, and one data line ends in an odd digit.
                 IO.File.WriteAllLines(dump, {"Frame one", " C0 00 08 24", " 00 00 0", "Frame two", "second heading", " DB 55"})
                 Dim arrays As String = IO.Path.Combine(Folder, "arrays.vb"), table As String = IO.Path.Combine(Folder, "table")
                 IO.File.Delete(arrays)
                 IO.File.Delete(table & ".txt")
                 ' The first name answers the open dialog and the second answers the save dialog.
                 Files.Enqueue(dump) : Files.Enqueue(arrays)
                 f.Button8.PerformClick()
                 ' Each array ends at its last item and is closed, the last one too.
                 Assert.Equal(vbCrLf & "Friend StrDSS1 As Byte() = {  &HC0, &H00, &H08, &H24, _" & vbCrLf & " &H00, &H00 } " & vbCrLf &
                              "Friend StrDSS2 As Byte() = {  &HDB, &H55 }" & vbCrLf, IO.File.ReadAllText(arrays))
                 Files.Enqueue(dump) : Files.Enqueue(table)
                 ' FormFact02 appends .txt to the chosen name and ends each row with a 0 item. It
                 ' writes the same text to the file and to Tx1.
                 f.Button9.PerformClick()
                 Dim expected As String = "Friend MessESP as Byte(,) = { _" & vbCrLf & "{ &HC0, &H00, &H08, &H24, _" & vbCrLf &
                     " &H00, &H00, _" & vbCrLf & " 0 }, _ " & vbCrLf & "{ &HDB, &H55, _" & vbCrLf & " 0 } _" & vbCrLf & "}"
                 Assert.Equal(expected, IO.File.ReadAllText(table & ".txt"))
                 Assert.Equal(expected, f.Tx1.Text)
                 Assert.Empty(Boxes)
             End Sub)
    End Sub

    <Fact>
    Sub CompressGZip_gives_what_DecompressGZip_reads()
        ' The string round-trips as UTF-16 text, so decompressed bytes are decoded with
        ' Encoding.Unicode.
        Assert.Equal("ESP Prog", Text.Encoding.Unicode.GetString(DecompressGZip(CompressGZip("ESP Prog"))))
    End Sub
End Class
