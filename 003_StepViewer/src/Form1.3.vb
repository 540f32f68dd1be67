' Part of Form1 that turns ribbon clicks and mouse events into changes of the shared scene state,
' then redraws through Render or Render2. MouseInput dispatches on the event type, and plain
' integer flags decide what each gesture does: knoten_modus, flaechen_modus, eg_modus,
' rechteck_aufziehen, aktion and pan_wieder_einschalten. Camera state goes into the
' gedrehte_ansicht array. Slots 1 to 13 hold the main view, written by hauptansicht_sichern. Slots
' 15 to 28 hold the previous view, written by vorige_ansicht_sichern. Regrouping is a sequence:
' flaechen_modus double-clicks with aktion 5 flag triangles in ibe, and a later middle press
' commits them once pan_wieder_einschalten is 1.
Imports SlimDX
Imports SlimDX.Windows
Imports System.Math
Imports DX11Engine.DX11Device
Imports DX11Engine.MouseProvider
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region



#Region "Mouse Events"


    ''' <summary>
    ''' Strength 0 matches none of the cases in beleuchtung_ausschalten, so the factor stays 1.0 and
    ''' the ambient intensity becomes 0.3.
    ''' </summary>
    Private Sub Ribbonlabel4_Click(sender As Object, e As EventArgs) Handles RibbonLabel4.Click
        beleuchtungs_staerke = 0
        beleuchtung_ausschalten()
        Render2()
    End Sub
    Private Sub Ribbonlabel10_Click(sender As Object, e As EventArgs) Handles RibbonLabel10.Click
        beleuchtungs_staerke = 10
        beleuchtung_ausschalten()
    End Sub
    Private Sub Ribbonlabel11_Click(sender As Object, e As EventArgs) Handles RibbonLabel11.Click
        beleuchtungs_staerke = 20
        beleuchtung_ausschalten()
    End Sub
    Private Sub Ribbonlabel15_Click(sender As Object, e As EventArgs) Handles RibbonLabel15.Click
        beleuchtungs_staerke = 30
        beleuchtung_ausschalten()
    End Sub
    Private Sub Ribbonlabel16_Click(sender As Object, e As EventArgs) Handles RibbonLabel16.Click
        beleuchtungs_staerke = 40
        beleuchtung_ausschalten()
    End Sub
    Private Sub Ribbonlabel17_Click(sender As Object, e As EventArgs) Handles RibbonLabel17.Click
        beleuchtungs_staerke = 50
        beleuchtung_ausschalten()
    End Sub
    Private Sub Ribbonlabel18_Click(sender As Object, e As EventArgs) Handles RibbonLabel18.Click
        beleuchtungs_staerke = 60
        beleuchtung_ausschalten()
    End Sub
    Private Sub Ribbonlabel34_Click(sender As Object, e As EventArgs) Handles RibbonLabel34.Click
        beleuchtungs_staerke = 70
        beleuchtung_ausschalten()
    End Sub


    ''' <summary>
    ''' Maps beleuchtungs_staerke to a factor and scales the ambient intensity from a base of 0.3.
    ''' For example, 40 gives 0.6 × 0.3 = 0.18 and 70 gives 0.25 × 0.3 = 0.075. Any value other than
    ''' 10 to 70 in steps of 10 keeps the factor at 1.0.
    ''' </summary>
    Public Sub beleuchtung_ausschalten()
        Dim beleuchtungsfaktor As Single = 1.0
        If beleuchtungs_staerke = 10 Then beleuchtungsfaktor = 0.92
        If beleuchtungs_staerke = 20 Then beleuchtungsfaktor = 0.8
        If beleuchtungs_staerke = 30 Then beleuchtungsfaktor = 0.7
        If beleuchtungs_staerke = 40 Then beleuchtungsfaktor = 0.6
        If beleuchtungs_staerke = 50 Then beleuchtungsfaktor = 0.5
        If beleuchtungs_staerke = 60 Then beleuchtungsfaktor = 0.4
        If beleuchtungs_staerke = 70 Then beleuchtungsfaktor = 0.25
        _Scene.AmbientIntensity = beleuchtungsfaktor * 0.3
        ' The light colour is reset to white on every call, so a colour set elsewhere is
        ' overwritten whenever a strength is chosen.
        _Scene.LightColor = Color.FromArgb(255, 255, 255)
        Render2()
    End Sub
    ''' <summary>
    ''' Central mouse dispatcher; each branch reads or changes the mode flags that the ribbon
    ''' handlers set.
    ''' </summary>
    Private Sub MouseInput(ByVal Data As MouseData)
        Dim f1, f2, f3 As Integer
        Select Case Data.MouseEvent
            Case MouseEvents.DoubleClick
                ' The ElseIf chain gives the modes a priority: if several flags are 1,
                ' knoten_modus wins, then flaechen_modus, then eg_modus.
                If knoten_modus = 1 Then
                    _SelectedVertex = FindVertex(_MouseProvider.Data.Position.X, _MouseProvider.Data.Position.Y)
                    ' Only a positive vertex index is treated as a hit; zero or negative results
                    ' leave everything unchanged.
                    If _SelectedVertex > 0 Then
                        knoten_modus_ausgabe()
                        If messpunkte_erstellen = 1 Then
                            ' A point is recorded only when iface2 is positive and differs from
                            ' iface_alt, so double-clicking the same point twice in a row stores
                            ' it once. iface_alt is updated after storing.
                            If iface2 > 0 And iface2 <> iface_alt Then
                                ' neck_mess chooses the slot: 1 writes messpunkte(1), any other
                                ' value writes messpunkte(2). messen is then closed and shown
                                ' again.
                                If neck_mess = 1 Then
                                    messpunkte(1) = iface2
                                Else
                                    messpunkte(2) = iface2
                                End If
                                messen.Close()
                                messen.Show()
                                iface_alt = iface2
                            End If
                        End If
                    End If
                ElseIf flaechen_modus = 1 Then
                    _SelectedFacet = FindFacet(_MouseProvider.Data.Position.X, _MouseProvider.Data.Position.Y)
                    If _SelectedFacet > 0 Then
                        ToolStripStatusLabel1.Text = "Triangle " + CStr(_SelectedFacet)
                        RibbonPanel4.Text = "Triangle " + CStr(_SelectedFacet)
                        RibbonPanel3.Text = "Triangle " + CStr(_SelectedFacet)
                        ' With aktion 5, each double-clicked triangle is flagged in ibe; the flags
                        ' are consumed later by the middle-button commit.
                        If aktion = 5 Then
                            ibe(_SelectedFacet) = 1.0
                        End If
                    End If
                ElseIf eg_modus = 1 Then
                    _SelectedFacet = FindFacet(_MouseProvider.Data.Position.X, _MouseProvider.Data.Position.Y)
                    If _SelectedFacet > 0 Then
                        ' Column 10 of kfl for the picked facet yields an index into le, whose
                        ' entry is the group number shown as "Part" or "Edge".
                        ngr = kfl(_SelectedFacet, 10)
                        eg_ngr = le(ngr)
                        If eg_ngr > 0 Then
                            If edge_modus_an = 0 Then
                                ToolStripStatusLabel1.Text = "Part " + Str(eg_ngr)
                                RibbonPanel4.Text = "Part " + Str(eg_ngr)
                                RibbonPanel3.Text = "Part " + Str(eg_ngr)
                            Else
                                ToolStripStatusLabel1.Text = "Edge " + Str(eg_ngr)
                                RibbonPanel4.Text = "Edge " + Str(eg_ngr)
                                RibbonPanel3.Text = "Edge " + Str(eg_ngr)
                                ' In edge mode every index from 1 to nfla in group eg_ngr has its
                                ' le_ngr flag flipped between 0 and 1. Double-clicking the same
                                ' group twice therefore restores the original flags.
                                For iedge2 = 1 To nfla
                                    If le(iedge2) = eg_ngr Then
                                        If le_ngr(iedge2) = 1 Then
                                            le_ngr(iedge2) = 0
                                        Else
                                            le_ngr(iedge2) = 1
                                        End If
                                    End If
                                Next
                            End If
                            eg.TextBox1.Text = Str(eg_ngr)
                        End If
                    End If
                    ' This is set even when no facet was hit. It arms the pan_wieder_einschalten
                    ' branch of the next middle-button press.
                    pan_wieder_einschalten = 1
                    Render2()
                End If


            Case MouseEvents.LeftDown
                ' The armed state 1 is checked before state 0. The first press only records the
                ' start corner and moves to 2, so it never starts a rotation.
                If rechteck_aufziehen = 1 Then
                    startx = _MouseProvider.Data.Position.X
                    starty = _MouseProvider.Data.Position.Y
                    rechteck_aufziehen = 2
                End If
                If rechteck_aufziehen = 0 Then
                    ' Rotation starts only while no rectangle is pending; states 1, 2 and 10 all
                    ' suppress it.
                    _Scene.RotateByMouseStart(Data.Position)
                End If
            Case MouseEvents.MiddleDown
                ' Panning starts on every middle press; the extra work below runs only when
                ' pan_wieder_einschalten is 1.
                _Scene.PanByMouseStart(Data.Position)
                RenderPanel.Cursor = Cursors.SizeAll
                If pan_wieder_einschalten = 1 Then
                    If aktion = 5 Then
                        ' All three picking modes are cleared, so later double-clicks do nothing
                        ' until a ribbon button sets a mode again.
                        eg_modus = 0
                        knoten_modus = 0
                        flaechen_modus = 0
                        Dim i, ie As Integer
                        ie = 0
                        ' Every element flagged in ibe joins group ngr_neu and all flags are
                        ' cleared, so a second scroll press finds nothing left to move.
                        For iall = 1 To nel
                            If ibe(iall) = 1 Then
                                le(iall) = ngr_neu
                                ie = ie + 1
                            End If
                            ibe(iall) = 0
                        Next
                        RibbonPanel4.Text = "Neue oder alte Baugruppe " + Str(ngr_neu) + " mit " + Str(ie) + " neuen Triangles wurde erzeugt"
                        ' Resetting aktion sends the next armed middle press to the Else branch
                        ' instead of committing again.
                        aktion = 0
                        ' ngrup keeps the highest group number in use, so it only grows here.
                        If ngr_neu > ngrup Then
                            ngrup = ngr_neu
                        End If
                        ' The new group copies columns 1 to 6 of group 1. Column 6 is therefore
                        ' re-read from row 1 each time, so repeated commits do not stack the
                        ' conversion below.
                        For i = 1 To 6
                            in5(ngr_neu, i) = in5(1, i)
                        Next i
                        Dim ifarbe, faktor_m17, faktor_m8, faktor_m1 As Integer
                        ' Splits the integer colour into three bytes, high byte first, and
                        ' rebuilds it with RGB, which puts its first argument in the low byte. For
                        ' example, 1193046 gives 18, 52 and 86, and RGB(18, 52, 86) = 18 + 52×256
                        ' + 86×65536 = 5649426. The high and low bytes thus trade places. Columns
                        ' 7 to 9 keep the three parts.
                        ifarbe = in5(ngr_neu, 6)
                        faktor_m17 = Int(ifarbe / (256 * 256))
                        faktor_m8 = Int((ifarbe - 65536 * faktor_m17) / 256)
                        faktor_m1 = Int(ifarbe - (65536 * faktor_m17 + 256 * faktor_m8))
                        in5(ngr_neu, 6) = RGB(faktor_m17, faktor_m8, faktor_m1)
                        in5(ngr_neu, 7) = faktor_m17
                        in5(ngr_neu, 8) = faktor_m8
                        in5(ngr_neu, 9) = faktor_m1
                        eg.Close()
                        eg.Show()
                    Else
                        Dim x2, y2, z2, ax2, ay2, az2 As Single
                        Dim ax3(3), ay3(3), az3(3) As Single
                        Dim flact, a2, b2, c2 As Single
                        flact = 0.0
                        For iedge = 1 To 1
                            If le(iedge) = eg_ngr Then
                                f1 = in7(iedge, 1)
                                f2 = in7(iedge, 2)
                                f3 = in7(iedge, 3)


                                ax3(1) = din8(f1, 1)
                                ay3(1) = din8(f1, 2)
                                az3(1) = din8(f1, 3)
                                ax3(2) = din8(f2, 1)
                                ay3(2) = din8(f2, 2)
                                az3(2) = din8(f2, 3)
                                ax3(3) = din8(f3, 1)
                                ay3(3) = din8(f3, 2)
                                az3(3) = din8(f3, 3)

                                x2 = ax3(1) - ax3(3)
                                y2 = ay3(1) - ay3(3)
                                z2 = az3(1) - az3(3)
                                ax2 = ax3(1) - ax3(2)
                                ay2 = ay3(1) - ay3(2)
                                az2 = az3(1) - az3(2)
                                a2 = y2 * az2 - z2 * ay2
                                b2 = z2 * ax2 - x2 * az2
                                c2 = x2 * ay2 - y2 * ax2
                                flact = flact + Sqrt(a2 * a2 + b2 * b2 + c2 * c2) * 0.5
                            End If
                        Next iedge
                        ' Outside the commit, an eg_modus middle press re-picks the facet under
                        ' the cursor. It updates ToolStripStatusLabel1, RibbonPanel4 and
                        ' eg.TextBox1 and renders only on a hit; unlike a double-click, it leaves
                        ' RibbonPanel3 and le_ngr untouched.
                        If eg_modus = 1 Then
                            _SelectedFacet = FindFacet(_MouseProvider.Data.Position.X, _MouseProvider.Data.Position.Y)
                            If _SelectedFacet > 0 Then
                                ngr = kfl(_SelectedFacet, 10)
                                eg_ngr = le(ngr)
                                If eg_ngr > 0 Then
                                    If edge_modus_an = 0 Then
                                        ToolStripStatusLabel1.Text = "Part " + Str(eg_ngr)
                                        RibbonPanel4.Text = "Part " + Str(eg_ngr)
                                    Else
                                        ToolStripStatusLabel1.Text = "Edge " + Str(eg_ngr)
                                        RibbonPanel4.Text = "Edge " + Str(eg_ngr)
                                    End If
                                    eg.TextBox1.Text = Str(eg_ngr)
                                    Render2()
                                End If
                            End If
                        End If
                    End If


                End If

            Case MouseEvents.LeftDrag
                ' Drag rotation uses the same rule as LeftDown; while a rectangle is pending,
                ' dragging draws nothing until release.
                If rechteck_aufziehen = 0 Then
                    _Scene.RotateByMouseDrag(Data.Position)
                    Render()
                End If
            Case MouseEvents.MiddleDrag
                _Scene.PanByMouseDrag(Data.Position)
                Render()
            Case MouseEvents.Wheel
                ' Each wheel event changes xmaxver by 1%: 200 becomes 198 or 202. The steps are
                ' not exact inverses, since 200 → 198 → 199.98. A delta of exactly 0 counts as
                ' growth.
                If Data.WheelDelta < 0 Then
                    xmaxver = xmaxver - xmaxver * 0.01
                Else
                    xmaxver = xmaxver + xmaxver * 0.01
                End If
                ' The view is saved after every wheel step, so vorige_ansicht_wiederherstellen
                ' brings back the latest xmaxver.
                vorige_ansicht_sichern()
                Render2()
            Case MouseEvents.LeftUp

                ' Rotation is ended and the view saved on every left release, including one that
                ' finishes a rectangle.
                _Scene.RotateByMouseEnd()
                vorige_ansicht_sichern()
                text_und_masspfeil_anzeigen()
                If rechteck_aufziehen = 2 Then
                    ToolStripStatusLabel1.Text = "Info"
                    ' Width and height come from release minus start. For example, start (100, 50)
                    ' and release (300, 200) give a 200 by 150 rectangle.
                    Dim myRect As New Rectangle(startx, starty, _MouseProvider.Data.Position.X - startx, _MouseProvider.Data.Position.Y - starty)
                    Dim myGraphics As Graphics = RenderPanel.CreateGraphics()
                    Dim myPen As New Pen(Color.Blue, 1)
                    myGraphics.DrawRectangle(myPen, myRect)
                    myPen.Dispose()
                    myGraphics.Dispose()
                    ' Start and release positions are stored as they are, not sorted; dragging
                    ' leftward gives xmin_reck greater than xmax_reck.
                    xmin_reck = startx
                    xmax_reck = _MouseProvider.Data.Position.X
                    ymin_reck = starty
                    ymax_reck = _MouseProvider.Data.Position.Y
                    ' With aktion 6 the state stays 2. The next left release then builds another
                    ' rectangle from the same stored start, and LeftDown neither records a new
                    ' start nor rotates. Otherwise state 10 keeps rotation off until the flag is
                    ' set back to 0.
                    If aktion <> 6 Then
                        rechteck_aufziehen = 10
                    End If
                    ' ibe_erstellen runs before aktion is cleared, so it still sees the aktion
                    ' value that was active during the drag.
                    ibe_erstellen()
                    aktion = 0
                End If
            Case MouseEvents.MiddleUp
                _Scene.PanByMouseEnd()
                RenderPanel.Cursor = Cursors.Default
            Case MouseEvents.Move
                ' A wert_m8 of 5 acts as a one-shot request: the next mouse move clears it and
                ' restores the main view.
                If wert_m8 = 5.0 Then
                    wert_m8 = 0
                    hauptansicht_wiederherstellen()
                End If
                ' The raw panel pixel coordinates are echoed into texteingabe only while
                ' textbox_eingabe_geoeffnet is 1.
                If textbox_eingabe_geoeffnet = 1 Then
                    texteingabe.Label9.Text = "X: " + Str(_MouseProvider.Data.Position.X)
                    texteingabe.Label8.Text = "Y: " + Str(_MouseProvider.Data.Position.Y)
                End If

        End Select


    End Sub
#End Region


#Region "Routinen"
    ''' <summary>
    ''' Reads back the slots written by vorige_ansicht_sichern: 15 to 17 target, 18 zoom, 19 to 22
    ''' rotation W, X, Y, Z, 23 handedness, 24 xmaxver and 25 to 27 xe_za, ye_za, ze_za.
    ''' </summary>
    Public Sub vorige_ansicht_wiederherstellen()
        Dim a1 As Single
        Dim axis1 As New SlimDX.Vector3
        Dim q1 As SlimDX.Quaternion
        axis1.X = gedrehte_ansicht(15)
        axis1.Y = gedrehte_ansicht(16)
        axis1.Z = gedrehte_ansicht(17)
        a1 = gedrehte_ansicht(18)
        q1.W = gedrehte_ansicht(19)
        q1.X = gedrehte_ansicht(20)
        q1.Y = gedrehte_ansicht(21)
        q1.Z = gedrehte_ansicht(22)
        xmaxver = gedrehte_ansicht(24)
        xe_za = gedrehte_ansicht(25)
        ye_za = gedrehte_ansicht(26)
        ze_za = gedrehte_ansicht(27)
        ' RestoreView takes rotation, zoom and target in that order, as in the other calls in this
        ' file.
        _Scene.RestoreView(q1, a1, axis1)
        ' A stored 1 means the scene was not right-handed; any other value restores right-handed.
        If gedrehte_ansicht(23) = 1 Then
            _Scene.RightHanded = False
        Else
            _Scene.RightHanded = True
        End If
        Render2()
    End Sub

    ''' <summary>
    ''' Writes the current camera into slots 15 to 28, apart from the main-view slots 1 to 13, and
    ''' unlike hauptansicht_sichern does not render. Slot 28 is cleared and is not read by
    ''' vorige_ansicht_wiederherstellen.
    ''' </summary>
    Public Sub vorige_ansicht_sichern()
        gedrehte_ansicht(15) = _Scene.Target.X
        gedrehte_ansicht(16) = _Scene.Target.Y
        gedrehte_ansicht(17) = _Scene.Target.Z
        gedrehte_ansicht(18) = _Scene.Zoom
        gedrehte_ansicht(19) = _Scene.Rotation.W
        gedrehte_ansicht(20) = _Scene.Rotation.X
        gedrehte_ansicht(21) = _Scene.Rotation.Y
        gedrehte_ansicht(22) = _Scene.Rotation.Z
        gedrehte_ansicht(23) = 0
        If _Scene.RightHanded = False Then
            gedrehte_ansicht(23) = 1
        End If
        gedrehte_ansicht(24) = xmaxver
        gedrehte_ansicht(25) = xe_za
        gedrehte_ansicht(26) = ye_za
        gedrehte_ansicht(27) = ze_za
        gedrehte_ansicht(28) = 0
    End Sub

    Public Sub ansicht_einstellen()
        ' The current view is saved before the preset is applied, so RibbonButton4 returns to the
        ' view that preceded the preset. A code outside 3 to 12 leaves the camera unchanged but
        ' still saves and renders.
        vorige_ansicht_sichern()
        ' Codes 3 to 12 pick the preset their label names (" 3.   Bottom" ... "12.  North-East-View").
        If data1(1, 1) = 3 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Bottom)
        End If
        If data1(1, 1) = 4 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Top)
        End If
        If data1(1, 1) = 5 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Rear)
        End If
        If data1(1, 1) = 6 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Front)
        End If
        If data1(1, 1) = 7 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Left)
        End If
        If data1(1, 1) = 8 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Right)
        End If
        If data1(1, 1) = 9 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.IsoTopSE)
        End If
        If data1(1, 1) = 10 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.IsoTopSW)
        End If
        If data1(1, 1) = 11 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.IsoTopNW)
        End If
        If data1(1, 1) = 12 Then
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.IsoTopNE)
        End If
        Render2()
    End Sub

    Private Sub RibbonLabel14_Click(sender As Object, e As EventArgs) Handles RibbonLabel14.Click
        ' data1(1, 1) is cleared so a later ansicht_einstellen call with no new code does not
        ' reapply the last preset.
        data1(1, 1) = 0
        hauptansicht_sichern()
    End Sub

    Private Sub Ribbonbutton4_Click(sender As Object, e As EventArgs) Handles RibbonButton4.Click
        data1(1, 1) = 0
        vorige_ansicht_wiederherstellen()
    End Sub

    Private Sub Ribbonbutton15_Click(sender As Object, e As EventArgs) Handles RibbonButton15.Click
        ToolStripStatusLabel1.Text = "Mit gedrückter linker Maustaste ein Rechteck über dem Modell aufpannen um diesen Modellbereich zu vergrößern!"
        ' State 1 arms the rectangle: the next left press records the start corner instead of
        ' rotating.
        rechteck_aufziehen = 1
    End Sub

    Private Sub Ribbonbutton22_Click(sender As Object, e As EventArgs) Handles RibbonButton22.Click
        Farben.Show()
        Render2()
    End Sub

    Public Sub gesamtansicht_view()
        gesamtansicht_module1()
        ' Column 3 of group 1 chooses the overview. At 70 or more, a fixed tilted rotation is used
        ' with a right-handed scene; below 70, the Top preset is used with a left-handed scene.
        If in5(1, 3) >= 70 Then
            gedrehte_ansicht(5) = -0.218
            gedrehte_ansicht(6) = -0.1329
            gedrehte_ansicht(7) = 0.519
            gedrehte_ansicht(8) = 0.815
            _Scene.RightHanded = True
            ' SlimDX's Quaternion constructor takes X, Y, Z, W, so slots 6 to 8 are X, Y, Z and
            ' slot 5 is W, matching the layout used by hauptansicht_sichern.
            _Scene.RestoreView(New SlimDX.Quaternion(gedrehte_ansicht(6), gedrehte_ansicht(7), gedrehte_ansicht(8), gedrehte_ansicht(5)), _Scene.Zoom, _Scene.Target)
        Else
            gedrehte_ansicht(5) = 0
            gedrehte_ansicht(6) = 0
            gedrehte_ansicht(7) = 1
            gedrehte_ansicht(8) = 0
            gedrehte_ansicht(9) = 1
            _Scene.RightHanded = False
            _Scene.SetView(DX11Engine.ViewPresetType.ViewPreset.Top)
        End If
        ' The resulting camera is stored as the main view, so RibbonButton23 and the wert_m8
        ' request return to this overview.
        hauptansicht_sichern()
    End Sub
    Private Sub RibbonLabel13_Click(sender As Object, e As EventArgs) Handles RibbonLabel13.Click
        gesamtansicht_view()
    End Sub

    Private Sub Ribbonbutton23_Click(sender As Object, e As EventArgs) Handles RibbonButton23.Click
        hauptansicht_wiederherstellen()
    End Sub

    ''' <summary>
    ''' Slot layout of the main view: 1 to 3 target, 4 zoom, 5 to 8 rotation W, X, Y, Z, 9
    ''' handedness (1 means not right-handed), 10 xmaxver and 11 to 13 xe_za, ye_za, ze_za.
    ''' </summary>
    Public Sub hauptansicht_sichern()
        gedrehte_ansicht(1) = _Scene.Target.X
        gedrehte_ansicht(2) = _Scene.Target.Y
        gedrehte_ansicht(3) = _Scene.Target.Z
        gedrehte_ansicht(4) = _Scene.Zoom
        gedrehte_ansicht(5) = _Scene.Rotation.W
        gedrehte_ansicht(6) = _Scene.Rotation.X
        gedrehte_ansicht(7) = _Scene.Rotation.Y
        gedrehte_ansicht(8) = _Scene.Rotation.Z
        gedrehte_ansicht(9) = 0
        If _Scene.RightHanded = False Then
            gedrehte_ansicht(9) = 1
        End If
        gedrehte_ansicht(11) = xe_za
        gedrehte_ansicht(12) = ye_za
        gedrehte_ansicht(13) = ze_za
        gedrehte_ansicht(10) = xmaxver
        Render2()
    End Sub
    Public Sub hauptansicht_wiederherstellen()
        Dim a1 As Single
        Dim axis1 As New SlimDX.Vector3
        Dim q1 As SlimDX.Quaternion
        axis1.X = gedrehte_ansicht(1)
        axis1.Y = gedrehte_ansicht(2)
        axis1.Z = gedrehte_ansicht(3)
        a1 = gedrehte_ansicht(4)
        ' A stored zoom of 0 is replaced by 5, so a main view that was never saved still restores
        ' with a nonzero zoom.
        If a1 = 0 Then a1 = 5
        q1.W = gedrehte_ansicht(5)
        q1.X = gedrehte_ansicht(6)
        q1.Y = gedrehte_ansicht(7)
        q1.Z = gedrehte_ansicht(8)
        xmaxver = gedrehte_ansicht(10)
        xe_za = gedrehte_ansicht(11)
        ye_za = gedrehte_ansicht(12)
        ze_za = gedrehte_ansicht(13)
        ' Here handedness is set before RestoreView, whereas vorige_ansicht_wiederherstellen sets
        ' it after.
        If gedrehte_ansicht(9) = 1 Then
            _Scene.RightHanded = False
        Else
            _Scene.RightHanded = True
        End If
        _Scene.RestoreView(q1, a1, axis1)
        Render2()
    End Sub

    Private Sub RibbonLabel21_Click(sender As Object, e As EventArgs) Handles RibbonLabel21.Click
        data1(1, 1) = 3
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel22_Click(sender As Object, e As EventArgs) Handles RibbonLabel22.Click
        data1(1, 1) = 4
        ansicht_einstellen()
    End Sub
    Private Sub RibbonLabel23_Click(sender As Object, e As EventArgs) Handles RibbonLabel23.Click
        data1(1, 1) = 5
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel24_Click(sender As Object, e As EventArgs) Handles RibbonLabel24.Click
        data1(1, 1) = 6
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel25_Click(sender As Object, e As EventArgs) Handles RibbonLabel25.Click
        data1(1, 1) = 7
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel26_Click(sender As Object, e As EventArgs) Handles RibbonLabel26.Click
        data1(1, 1) = 8
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel27_Click(sender As Object, e As EventArgs) Handles RibbonLabel27.Click
        data1(1, 1) = 9
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel28_Click(sender As Object, e As EventArgs) Handles RibbonLabel28.Click
        data1(1, 1) = 10
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel29_Click(sender As Object, e As EventArgs) Handles RibbonLabel29.Click
        data1(1, 1) = 11
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel30_Click(sender As Object, e As EventArgs) Handles RibbonLabel30.Click
        data1(1, 1) = 12
        ansicht_einstellen()
    End Sub

    Private Sub RibbonLabel31_Click(sender As Object, e As EventArgs) Handles RibbonLabel31.Click
        _Scene.RightHanded = True
        Render2()
    End Sub

    Private Sub RibbonLabel32_Click(sender As Object, e As EventArgs) Handles RibbonLabel32.Click
        _Scene.RightHanded = False
        Render2()
    End Sub
    Public Sub means_beenden()
        ' The DirectX device is disposed before netzwerk_sichern runs, and End then stops the
        ' process right after Application.Exit without further form events.
        CType(_DX11Device, DX11Engine.IsDisposable).Dispose()
        netzwerk_sichern()
        Application.Exit()
        End
    End Sub
    Private Sub Ribbonlabel19_Click(sender As Object, e As EventArgs) Handles RibbonLabel19.Click
        dbCOOR.Show()
        Render()

    End Sub

    Private Sub Ribbonlabel36_Click(sender As Object, e As EventArgs) Handles RibbonLabel36.Click
        dbekn.Show()
        Render()
    End Sub

    Private Sub Ribbonlabel33_Click(sender As Object, e As EventArgs) Handles RibbonLabel33.Click
        meshsimplify.Show()
    End Sub
    Private Sub Ribbonlabel20_Click(sender As Object, e As EventArgs) Handles RibbonLabel20.Click
        faktor.Show()
        Render()
    End Sub
    Private Sub Ribbonbutton13_Click(sender As Object, e As EventArgs) Handles RibbonButton13.Click
        messen.Close()
        eg.Show()
    End Sub
    Private Sub Ribbonbutton6_Click(sender As Object, e As EventArgs) Handles RibbonButton6.Click
        ' step2stl_umwandeln is set to 2 before import is shown.
        step2stl_umwandeln = 2
        import.Show()
    End Sub
    Private Sub Ribbonbutton9_Click(sender As Object, e As EventArgs) Handles RibbonButton9.Click
        wert = 100
        Form2.Show()
    End Sub
    Private Sub RibbonLabel37_Click(sender As Object, e As EventArgs) Handles RibbonLabel37.Click
        modell_infos.Show()
    End Sub
    Private Sub RibbonLabel65_Click(sender As Object, e As EventArgs) Handles RibbonLabel65.Click
        abmessungen.Show()
    End Sub
    Private Sub Ribbonbutton21_Click(sender As Object, e As EventArgs) Handles RibbonButton21.Click
        ' Entering vertex mode clears the facet and group modes and turns on measurement, so
        ' double-clicks now feed messpunkte.
        knoten_modus = 1
        flaechen_modus = 0
        eg_modus = 0
        messpunkte_erstellen = 1
        messen.Show()
        Render2()
    End Sub

    Public Sub original_einstellen()
        wieder_oringal_koordinaten()
        ' All rotation counters from 1 to anzahl_animationen are zeroed; with no animations the
        ' loop does nothing. Timers 2 to 5 are stopped, so no animation step runs after the reset.
        For animationsnummer = 1 To anzahl_animationen
            zzz_drehen(animationsnummer) = 0
        Next animationsnummer
        timer5_laufzeit = 0
        Timer2.Enabled = False
        Timer3.Enabled = False
        Timer4.Enabled = False
        Timer5.Enabled = False
        Render2()
    End Sub

    Private Sub RibbonLabel75_Click(sender As Object, e As EventArgs) Handles RibbonLabel75.Click
        original_einstellen()
    End Sub

    Private Sub RibbonLabel76_Click(sender As Object, e As EventArgs) Handles RibbonLabel76.Click
        animation_drehen.starten_drehpunkte_undteilbewegungen_berechnen()
    End Sub

    Private Sub RibbonLabel77_Click(sender As Object, e As EventArgs) Handles RibbonLabel77.Click
        animation_controller.Show()
    End Sub
    Private Sub RibbonLabel78_Click(sender As Object, e As EventArgs)
        Timer5.Enabled = False
    End Sub
    Private Sub RibbonLabel12_Click(sender As Object, e As EventArgs) Handles RibbonLabel12.Click
        animation_drehen.Show()
    End Sub
    Private Sub RibbonLabel73_Click(sender As Object, e As EventArgs) Handles RibbonLabel73.Click
        animation_controller.animation_einladen()
    End Sub

    Private Sub RibbonLabel74_Click(sender As Object, e As EventArgs) Handles RibbonLabel74.Click
        animation_controller.animation_sichern()
    End Sub
#End Region

End Class
