''' <summary>
''' A small dialog where Button1 sets M1.T1Mode to 300 and leaves the form open, while Button2,
''' Escape or Enter closes it.
''' </summary>
Public Class F2

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        M1.T1Mode = 300
    End Sub

    Private Sub F2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' Escape and Enter both just close the form without changing any value.
        If e.KeyChar = ChrW(Keys.Escape) Then Me.Close()
        If e.KeyChar = ChrW(Keys.Enter) Then Me.Close()
    End Sub

    Private Sub F2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()

    End Sub
End Class
