' Small form that moves itself to a fixed screen position on load and drives Timer5 on Form1's
' default instance: one button toggles the timer, another only switches it on.
Imports System.Windows.Forms
Public Class animation_iconleiste

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click

    End Sub

    Private Sub animation_iconleiste_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Top = 90
        Me.Left = 600

    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        ' Flipping the flag means repeated clicks alternate between stopping and starting the
        ' timer.
        If Form1.Timer5.Enabled = True Then
            Form1.Timer5.Enabled = False
        Else
            Form1.Timer5.Enabled = True
        End If


    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Form1.Timer5.Enabled = True
    End Sub
End Class
