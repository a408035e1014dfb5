''' <summary>
''' Sends commands and shows a start message: loading clears CBox1, calls M4.LoadConfFile and writes
''' a start message into Tx1. Button1, or Enter in CBox1, writes CBox1's text to F1.SP1, and edits
''' in CBox1 call M4.SaveConfFile. Timer T1 closes the form once F1.SP1 is no longer open.
''' </summary>
Public Class F21

    Private Sub Tx1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tx1.DoubleClick
        Tx1.Text = ""
    End Sub

    Private Sub Tx1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tx1.TextChanged

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Tx1.Text = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try

            ' Only a carriage return is appended, so each sent line ends in CR with no line feed.
            F1.SP1.Write(Me.CBox1.Text + vbCr)

        Catch ex As Exception
            ' Any exception from the write is shown in a message box, and the form stays open.
            MsgBox("Error:" & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Error!")
        End Try

    End Sub

    Private Sub F21_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub F21_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Private Sub F21_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Select Case e.KeyChar

            Case Chr(Keys.Escape)

                Me.Close()

        End Select


    End Sub

    Private Sub F21_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.CBox1.Items.Clear()
        M4.LoadConfFile()

        Me.Tx1.Text = "Starting " & vbNewLine & "terminal"

    End Sub

    Private Sub CBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CBox1.KeyPress

        ' Enter reuses the Button1 handler, so both ways of sending behave the same.
        If e.KeyChar = ChrW(Keys.Enter) Then Button1_Click(sender, e)

    End Sub

    Private Sub CBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBox1.LostFocus
        M4.SaveConfFile()

    End Sub

    Private Sub CBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBox1.SelectedIndexChanged
        ' Saving on both lost focus and selection change stores CBox1 however the user leaves it.
        M4.SaveConfFile()
    End Sub

    Private Sub T1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1.Tick

        ' While T1 ticks, the form closes as soon as F1.SP1 reports that it is not open.
        If F1.SP1.IsOpen = False Then
            Me.Close()
        End If

    End Sub
End Class
