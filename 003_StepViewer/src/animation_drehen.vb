''' <summary>
''' Defines animation n in animations_felder(field, n), the fields Timer5 and animation_controller
''' read: 3 kind (1 rotate, 2 move), 4 axis (1 x, 2 y, 3 z), 6 step per tick, 9/10 min/max, 11
''' on (1), 15 start delay in ticks; and the fields kept here for the start: 1 the part that moves,
''' 12/13/14 the pivot (real coordinates). The other fields stay "0".
''' </summary>
Public Class animation_drehen

    Private Sub animation_drehen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 150
        Label8.Text = "Animations =" + Str(anzahl_animationen)
        ' A new animation starts with the picked part, and with the picked node as pivot.
        TextBox2.Text = Str(eg_ngr)
        If iface2 > 0 And iface2 <= neck Then
            TextBox7.Text = Str(din8(iface2, 1) + xe_z)
            TextBox8.Text = Str(din8(iface2, 2) + ye_z)
            TextBox9.Text = Str(din8(iface2, 3) + ze_z)
        End If
        ' Animation 1, or the first new one.
        TextBox1.Text = Str(1)
    End Sub

    ' Shows the fields of an animation that exists.
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        Dim n As Integer = Val(TextBox1.Text)
        If n < 1 Or n > anzahl_animationen Then Exit Sub
        RadioButton1.Checked = Val(animations_felder(3, n)) <> 2
        RadioButton2.Checked = Val(animations_felder(3, n)) = 2
        RadioButton3.Checked = Val(animations_felder(4, n)) = 1
        RadioButton4.Checked = Val(animations_felder(4, n)) = 2
        RadioButton5.Checked = Val(animations_felder(4, n)) = 3
        TextBox2.Text = animations_felder(1, n)
        TextBox3.Text = animations_felder(6, n)
        TextBox4.Text = animations_felder(9, n)
        TextBox5.Text = animations_felder(10, n)
        TextBox6.Text = animations_felder(15, n)
        TextBox7.Text = animations_felder(12, n)
        TextBox8.Text = animations_felder(13, n)
        TextBox9.Text = animations_felder(14, n)
    End Sub

    ''' <summary>
    ''' Apply: writes the boxes into animation n (a number past the last adds one) and computes
    ''' its moving nodes and pivot.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim n, k As Integer
        n = Val(TextBox1.Text)
        If n < 1 Then Exit Sub
        If n > anzahl_animationen Then n = anzahl_animationen + 1
        ' Form1 makes room for 20 animations; one more widens the array.
        If UBound(animations_felder, 2) < n Then ReDim Preserve animations_felder(15, n)
        For k = 1 To 15
            animations_felder(k, n) = "0"
        Next k
        animations_felder(1, n) = Trim(TextBox2.Text)
        animations_felder(3, n) = "1"
        If RadioButton2.Checked Then animations_felder(3, n) = "2"
        animations_felder(4, n) = "1"
        If RadioButton4.Checked Then animations_felder(4, n) = "2"
        If RadioButton5.Checked Then animations_felder(4, n) = "3"
        animations_felder(6, n) = Trim(TextBox3.Text)
        animations_felder(9, n) = Trim(TextBox4.Text)
        animations_felder(10, n) = Trim(TextBox5.Text)
        animations_felder(11, n) = "1"
        animations_felder(12, n) = Trim(TextBox7.Text)
        animations_felder(13, n) = Trim(TextBox8.Text)
        animations_felder(14, n) = Trim(TextBox9.Text)
        animations_felder(15, n) = Trim(TextBox6.Text)
        If n > anzahl_animationen Then anzahl_animationen = n
        Label8.Text = "Animations =" + Str(anzahl_animationen)
        TextBox1.Text = Str(n)
        Call drehpunkte_undteilbewegungen_berechnen()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        starten_drehpunkte_undteilbewegungen_berechnen()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' For every animation: the nodes of its part's faces move (ibe_ani(node, n) = 1), and its
    ''' pivot (drehpunkte(1, x/y/z, n), stored like din8, minus the offsets) is its single pivot
    ''' (anzahl_drehpunkte2(n) = 1).
    ''' </summary>
    Sub drehpunkte_undteilbewegungen_berechnen()
        Dim n, f, m, teil As Integer
        ReDim ibe_ani(neck, anzahl_animationen)
        ReDim drehpunkte(1, 3, anzahl_animationen)
        ReDim anzahl_drehpunkte2(anzahl_animationen)
        ReDim Preserve zzz_drehen(anzahl_animationen)
        For n = 1 To anzahl_animationen
            teil = Val(animations_felder(1, n))
            For f = 1 To nfla
                If le(kfl(f, 10)) = teil Then
                    For m = 1 To 3
                        ibe_ani(kfl(f, m), n) = 1
                    Next m
                End If
            Next f
            drehpunkte(1, 1, n) = Val(animations_felder(12, n)) - xe_z
            drehpunkte(1, 2, n) = Val(animations_felder(13, n)) - ye_z
            drehpunkte(1, 3, n) = Val(animations_felder(14, n)) - ze_z
            anzahl_drehpunkte2(n) = 1
        Next n
        anzahl_drehpunkte = 1
    End Sub

    ''' <summary>
    ''' Animation > Start and the counter window: computes the moving nodes and pivots and starts
    ''' Timer5. A start from rest keeps the coordinates for Quit and counts the turns and moves
    ''' from zero.
    ''' </summary>
    Public Sub starten_drehpunkte_undteilbewegungen_berechnen()
        Dim n As Integer
        If anzahl_animationen < 1 Then Exit Sub
        Call drehpunkte_undteilbewegungen_berechnen()
        If Form1.Timer5.Enabled = False Then
            original_koordinaten_sichern()
            For n = 1 To anzahl_animationen
                zzz_drehen(n) = 0
            Next n
            timer5_laufzeit = 0
            xzent_weg = 0
            yzent_weg = 0
            zzent_weg = 0
            schrittweite_x_translation = 0
            schrittweite_y_translation = 0
            schrittweite_z_translation = 0
        End If
        Form1.Timer5.Enabled = True
    End Sub
End Class
