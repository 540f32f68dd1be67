Partial Public Class counter

    Private Sub counter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Top = 100
        ' The left edge sits 300 pixels short of Form1.RenderPanel's width, so a 1200-pixel panel
        ' gives Left = 900; the panel's own position on Form1 is not added.
        Me.Left = Form1.RenderPanel.Width - 300
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' This handler keeps no state and passes all the work to animation_drehen.
        animation_drehen.starten_drehpunkte_undteilbewegungen_berechnen()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Keep this order: the coordinates are saved before Form1.original_einstellen runs.
        original_koordinaten_sichern()
        Form1.original_einstellen()
    End Sub
End Class
