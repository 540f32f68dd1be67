''' <summary>
''' "Coordinate Cuts" of the Check Nodes window: the faces whose three nodes lie inside the given
''' ranges (real coordinates) are marked in le_ngr, and the model is cut down to them with
''' knotenmodus.reduziert_modell_auf_die_aktivierten_rote_flaechen. "Parts + Edges" in Check
''' Nodes brings the whole model back.
''' </summary>
Public Class Form3
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 480
        Dim kmin(3), kmax(3) As Single
        If neck < 1 Then Exit Sub
        ' The ranges start as the model's box.
        abmessungen.box_berechnen(kmin, kmax)
        TextBox1.Text = Str(kmin(1) + xe_z)
        TextBox2.Text = Str(kmax(1) + xe_z)
        TextBox3.Text = Str(kmin(2) + ye_z)
        TextBox4.Text = Str(kmax(2) + ye_z)
        TextBox5.Text = Str(kmin(3) + ze_z)
        TextBox6.Text = Str(kmax(3) + ze_z)
    End Sub

    ' Val reads only a period as decimal point.
    Private Function zahl(ByVal text As String) As Single
        Return Val(Replace(text, ",", "."))
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim f, m, n, anzahl As Integer
        Dim von(3), bis(3) As Single
        von(1) = zahl(TextBox1.Text) - xe_z
        bis(1) = zahl(TextBox2.Text) - xe_z
        von(2) = zahl(TextBox3.Text) - ye_z
        bis(2) = zahl(TextBox4.Text) - ye_z
        von(3) = zahl(TextBox5.Text) - ze_z
        bis(3) = zahl(TextBox6.Text) - ze_z
        anzahl = 0
        If UBound(le_ngr) < nfla Then ReDim Preserve le_ngr(nfla)
        For f = 1 To nfla
            le_ngr(f) = 1
            For m = 1 To 3
                n = kfl(f, m)
                If din8(n, 1) < von(1) Or din8(n, 1) > bis(1) Or din8(n, 2) < von(2) Or din8(n, 2) > bis(2) _
                    Or din8(n, 3) < von(3) Or din8(n, 3) > bis(3) Then le_ngr(f) = 0
            Next m
            If le_ngr(f) = 1 Then anzahl = anzahl + 1
        Next f
        Label6.Text = "Triangles:" + Str(anzahl)
        If anzahl = 0 Then Exit Sub
        knotenmodus.reduziert_modell_auf_die_aktivierten_rote_flaechen()
        kantenmodell_modus = 1
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
