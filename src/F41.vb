''' <summary>
''' A Windows form that sends fixed byte messages over the serial port SP1 belonging to form F1 and
''' keeps a scrolling log box, Tx1. Each send button first appends a line break to Tx1, then writes
''' one whole prebuilt byte array. Button2 builds its message fresh and reports write errors in a
''' message box. The other send buttons ignore errors through On Error Resume Next. Tx1 keeps its
''' caret at the end so the newest text stays in view, and a double-click clears it.
''' </summary>
Public Class F41
    ''' <summary>
    ''' Reset to zero by Button2_Click after each synchronisation send.
    ''' </summary>
    Dim Fcount As Integer = 0
    Dim prs As String = "123456"
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' The message is rebuilt by ESP_Sinchro_init on every click, so this array exists only
        ' inside this handler.
        Dim MessESPP01() As Byte = ESP_Sinchro_init()

        Try
            ' SerialPort.Write raises an exception if the port is not open, and here it is shown
            ' to the user rather than skipped as in the other send buttons.
            F1.SP1.Write(MessESPP01, 0, MessESPP01.Length)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' Runs even when the write failed, because it comes after the Try block.
        Fcount = 0
    End Sub

    Private Sub Tx1_DoubleClick(sender As Object, e As System.EventArgs) Handles Tx1.DoubleClick
        ' Clearing the text fires Tx1_TextChanged, which then moves the caret to position 0.
        Tx1.Text = ""
    End Sub

    Private Sub Tx1_TextChanged(sender As System.Object, e As System.EventArgs) Handles Tx1.TextChanged

        ' Putting the caret at the text length and scrolling to it keeps appended text visible;
        ' with 10 characters the caret goes to index 10.
        Tx1.SelectionStart = Len(Tx1.Text)
        Tx1.ScrollToCaret()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click

        Dim ch As String = "prs"

        MsgBox(prs + " - " + ch)
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' Any error on the following lines, such as writing to a closed port, is passed over
        ' without notice; every send button from Button5 to Button24 uses this same pattern.
        On Error Resume Next
        ' The line break is added before the write, so whatever is appended to Tx1 next starts on
        ' a new line.
        Tx1.Text = Tx1.Text & vbCrLf
        ' Button5 through Button16 each send one array, MessESP0200 through MessESP0211 in order,
        ' using the array's own length so the full message is written.
        F1.SP1.Write(MessESP0200, 0, MessESP0200.Length)

    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0201, 0, MessESP0201.Length)

    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0202, 0, MessESP0202.Length)

    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0203, 0, MessESP0203.Length)

    End Sub

    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0204, 0, MessESP0204.Length)

    End Sub

    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0205, 0, MessESP0205.Length)

    End Sub

    Private Sub Button11_Click(sender As System.Object, e As System.EventArgs) Handles Button11.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0206, 0, MessESP0206.Length)

    End Sub

    Private Sub Button12_Click(sender As System.Object, e As System.EventArgs) Handles Button12.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0207, 0, MessESP0207.Length)

    End Sub

    Private Sub Button13_Click(sender As System.Object, e As System.EventArgs) Handles Button13.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0208, 0, MessESP0208.Length)

    End Sub

    Private Sub Button14_Click(sender As System.Object, e As System.EventArgs) Handles Button14.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0209, 0, MessESP0209.Length)

    End Sub

    Private Sub Button15_Click(sender As System.Object, e As System.EventArgs) Handles Button15.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0210, 0, MessESP0210.Length)

    End Sub

    Private Sub Button16_Click(sender As System.Object, e As System.EventArgs) Handles Button16.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(MessESP0211, 0, MessESP0211.Length)

    End Sub

    Private Sub Button17_Click(sender As System.Object, e As System.EventArgs) Handles Button17.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        ' Button17 through Button23 send StrDSS1 through StrDSS7 in the same way.
        F1.SP1.Write(StrDSS1, 0, StrDSS1.Length)

    End Sub

    Private Sub Button18_Click(sender As System.Object, e As System.EventArgs) Handles Button18.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(StrDSS2, 0, StrDSS2.Length)

    End Sub

    Private Sub Button19_Click(sender As System.Object, e As System.EventArgs) Handles Button19.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(StrDSS3, 0, StrDSS3.Length)

    End Sub

    Private Sub Button20_Click(sender As System.Object, e As System.EventArgs) Handles Button20.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(StrDSS4, 0, StrDSS4.Length)

    End Sub

    Private Sub Button21_Click(sender As System.Object, e As System.EventArgs) Handles Button21.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(StrDSS5, 0, StrDSS5.Length)

    End Sub

    Private Sub Button22_Click(sender As System.Object, e As System.EventArgs) Handles Button22.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(StrDSS6, 0, StrDSS6.Length)

    End Sub

    Private Sub Button23_Click(sender As System.Object, e As System.EventArgs) Handles Button23.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        F1.SP1.Write(StrDSS7, 0, StrDSS7.Length)

    End Sub

    Private Sub Button24_Click(sender As System.Object, e As System.EventArgs) Handles Button24.Click
        On Error Resume Next
        Tx1.Text = Tx1.Text & vbCrLf
        ' This name refers to a MessESPP01 visible at class level, not the local array of the same
        ' name in Button2_Click, whose scope ends with that handler.
        F1.SP1.Write(MessESPP01, 0, MessESPP01.Length)

    End Sub

    Private Sub F41_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
