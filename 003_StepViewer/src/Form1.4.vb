' Drives the viewer's animations and a rubber-band rectangle on the render panel. Each Timer5 tick
' walks the table animations_felder, where row 3 picks translation (2) or rotation (1), row 4 the
' axis, row 6 the step and rows 9 and 10 the limits. Translations shift din8 columns directly and
' rotations go through xyzdr. Both change only the din8 rows that ibe_ani marks for that
' animation. Translation totals are kept in shared fields, and later rotations add them to their
' pivot, so a rotating part follows one that has moved.
Imports SlimDX.Direct3D11
Imports SlimDX
Imports SlimDX.DXGI

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    ''' <summary>
    ''' Runs once per tick for every animation switched on, then redraws the scene once after all of
    ''' them have stepped.
    ''' </summary>
    Private Sub Timer5_Tick_1(ByVal sender As Object, ByVal e As EventArgs) Handles Timer5.Tick
        ' The tick counter is only raised here; row 15 measures its start delay against it.
        timer5_laufzeit = timer5_laufzeit + 1
        Dim winkel As Single
        Dim winkel_sin As Single
        Dim winkel_cos As Single
        Dim feldnummer As Integer
        For feldnummer = 1 To anzahl_animationen
            ' Row 11 is -1 for an animation switched off in Animation > Select.
            If Val(animations_felder(11, feldnummer)) = -1 Then GoTo nchste
            ' Row 15 is a start delay in ticks. With 0 the animation runs at once; otherwise it
            ' waits until the counter reaches the value. With 20 and a counter starting at 0,
            ' ticks 1 to 19 are skipped.
            If Val(animations_felder(15, feldnummer)) = 0 Then
            Else
                If timer5_laufzeit < Val(animations_felder(15, feldnummer)) Then
                    GoTo nchste
                End If
            End If
            If Val(animations_felder(3, feldnummer)) = 2 Then
                Dim wert_min As Integer
                Dim wert_max As Integer
                wert_min = Val(animations_felder(9, feldnummer))
                wert_max = Val(animations_felder(10, feldnummer))
                Dim schrittweite As Single
                Dim translationsrichtung As Integer
                schrittweite = Val(animations_felder(6, feldnummer))
                translationsrichtung = Val(animations_felder(4, feldnummer))
                If translationsrichtung = 1 Then
                    ' The limit is tested before the step is added, so the total can pass wert_max
                    ' by one step. With step 2 and max 5 the total goes 2, 4, 6, then stops. The
                    ' total is shared by every x translation.
                    If xzent_weg > 0 Then
                        If xzent_weg > wert_max Then
                            GoTo nchste
                        End If
                    End If
                    If xzent_weg < 0 Then
                        If xzent_weg < -Math.Abs(wert_max) Then
                            GoTo nchste
                        End If
                    End If
                    Dim re As Integer
                    ' Only rows that ibe_ani marks for this animation move, but the total below
                    ' rises once per tick.
                    For re = 1 To neck
                        If ibe_ani(re, feldnummer) > 0 Then din8(re, 1) = din8(re, 1) + schrittweite
                    Next
                    xzent_weg = xzent_weg + schrittweite
                    ' Keeps the x shift so that rotation pivots follow the moved part.
                    schrittweite_x_translation = xzent_weg
                End If
                ' Same as the x case, on din8 column 2 with yzent_weg.
                If translationsrichtung = 2 Then
                    If yzent_weg > 0 Then
                        If yzent_weg > wert_max Then
                            GoTo nchste
                        End If
                    End If
                    If yzent_weg < 0 Then
                        If yzent_weg < -Math.Abs(wert_max) Then
                            GoTo nchste
                        End If
                    End If
                    Dim re As Integer
                    For re = 1 To neck
                        If ibe_ani(re, feldnummer) > 0 Then din8(re, 2) = din8(re, 2) + schrittweite
                    Next
                    yzent_weg = yzent_weg + schrittweite
                    schrittweite_y_translation = yzent_weg
                End If
                ' Same again, on column 3 with zzent_weg.
                If translationsrichtung = 3 Then
                    If zzent_weg > 0 Then
                        If zzent_weg > wert_max Then
                            GoTo nchste
                        End If
                    End If
                    If zzent_weg < 0 Then
                        If zzent_weg < -Math.Abs(wert_max) Then
                            GoTo nchste
                        End If
                    End If
                    Dim re As Integer
                    For re = 1 To neck
                        If ibe_ani(re, feldnummer) > 0 Then din8(re, 3) = din8(re, 3) + schrittweite
                    Next
                    zzent_weg = zzent_weg + schrittweite
                    schrittweite_z_translation = zzent_weg
                End If
            End If
            If Val(animations_felder(3, feldnummer)) = 1 Then
                winkel = Val(animations_felder(6, feldnummer))
                ' The angle total grows before the limit test, so it keeps growing on skipped
                ' ticks and the part stops for good once past the limit. With step 5, min 0 and
                ' max 90, totals 5 to 90 turn the part and 95 onward skip it.
                zzz_drehen(feldnummer) = zzz_drehen(feldnummer) + winkel
                Dim wert_min As Integer
                Dim wert_max As Integer
                wert_min = Val(animations_felder(9, feldnummer))
                wert_max = Val(animations_felder(10, feldnummer))
                ' A negative total is checked against the mirrored range, -wert_max to -wert_min,
                ' so negative steps use the same limits.
                If zzz_drehen(feldnummer) < 0 Then
                    If zzz_drehen(feldnummer) < -wert_max Then
                        GoTo nchste
                    End If
                    If zzz_drehen(feldnummer) > -wert_min Then
                        GoTo nchste
                    End If
                Else
                    If zzz_drehen(feldnummer) > wert_max Then
                        GoTo nchste
                    End If
                    If zzz_drehen(feldnummer) < wert_min Then
                        GoTo nchste
                    End If
                End If
                Label2.Text = Str(zzz_drehen(1))
                ' Only the step is applied, not the total, because din8 already holds the earlier
                ' turns. It is converted from degrees to radians here.
                winkel = winkel * 3.14159265 / 180
                winkel_cos = Math.Cos(winkel)
                Winkel_sin = Math.Sin(winkel)
                ' The pivot is this animation's stored rotation point, shifted by the translations
                ' done so far.
                xzent = drehpunkte(1, 1, feldnummer) + schrittweite_x_translation
                yzent = drehpunkte(1, 2, feldnummer) + schrittweite_y_translation
                zzent = drehpunkte(1, 3, feldnummer) + schrittweite_z_translation
                ' Row 4 picks the axis. 1 turns columns 2 and 3 about x, 2 turns columns 1 and 3
                ' about y, and 3 turns columns 1 and 2 about z.
                If Val(animations_felder(4, feldnummer)) = 1 Then xyzdr(2, 3, winkel, yzent, zzent, feldnummer)
                If Val(animations_felder(4, feldnummer)) = 2 Then xyzdr(1, 3, winkel, xzent, zzent, feldnummer)
                If Val(animations_felder(4, feldnummer)) = 3 Then xyzdr(1, 2, winkel, xzent, yzent, feldnummer)
            End If
nchste:
        Next
        ' The scene is redrawn once per tick, even when every animation was skipped.
        eg_modus = 0
        Render2()
    End Sub
    ''' <summary>
    ''' Rotates columns k1 and k2 of each din8 row marked in ibe_ani for animation ii by XYZ radians
    ''' around (XZ1, XZ2). A quarter turn moves a point one unit along k1 from the pivot to one unit
    ''' along k2.
    ''' </summary>
    Sub xyzdr(ByVal k1, ByVal k2, ByVal XYZ, ByVal XZ1, ByVal XZ2, ByVal ii)
        Dim winkel_cos As Single
        Dim Winkel_sin As Single
        winkel_cos = Math.Cos(XYZ)
        Winkel_sin = Math.Sin(XYZ)
        Dim feldnummer As Integer
        Dim x1 As Single
        Dim y1 As Single
        For feldnummer = 1 To neck
            If ibe_ani(feldnummer, ii) > 0 Then
                ' Both offsets are read before either column is written, because the second
                ' formula needs the old k1 value.
                x1 = din8(feldnummer, k1) - XZ1
                y1 = din8(feldnummer, k2) - XZ2
                din8(feldnummer, k1) = (winkel_cos * x1 - Winkel_sin * y1) + XZ1
                din8(feldnummer, k2) = (Winkel_sin * x1 + winkel_cos * y1) + XZ2
            End If
        Next
    End Sub
    Private Sub RenderPanel_Paint(sender As Object, e As PaintEventArgs) Handles RenderPanel.Paint

    End Sub
    Private Sub RenderPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles RenderPanel.MouseMove
        'Code for: Rechteck aufziehen 
        '------------------------------------------------------
        If rechteck_aufziehen = 2 Then
            ' Render runs first, so each move draws on a fresh frame and earlier outlines don't
            ' pile up.
            Render()
            Dim myRectangle As Rectangle
            Dim myGraphics As Graphics
            Dim MyPen As Pen
            Dim x As Integer
            Dim y As Integer
            x = e.X
            y = e.Y
            myRectangle = New Rectangle(startx, starty, x - startx, y - starty)
            ' The outline goes straight onto the panel with GDI+ and is not kept. The pen and
            ' graphics are disposed on each move to free their handles.
            myGraphics = Me.RenderPanel.CreateGraphics()
            MyPen = New Pen(System.Drawing.Color.Blue, 1)
            myGraphics.DrawRectangle(MyPen, myRectangle)
            MyPen.Dispose()
            myGraphics.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' End stops the whole application as soon as the form closes.
    ''' </summary>
    Private Sub Form1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosed
        End
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
