''' <summary>
''' Shows the coordinates of two picked measuring points, their differences on each axis and the
''' straight-line distance between them. It also builds a blue marker of two triangles between the
''' points inside the shared model arrays. All state is shared: the node table din8 with its count
''' neck, the faces kfl with count nfla, the face-to-group list le, the group table in5 with count
''' ngrup, and the picked indices in messpunkte. The marker is appended at the end of these arrays
''' and removed by lowering the counts again, so this holds only while nothing else is appended
''' after it.
''' </summary>
Public Class messen
    Private Sub messpunkte_auflisten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Keeps the window above others without taking focus, and pins it at the left edge, 152
        ' pixels down.
        Call WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 152

        Label14.Text = "Number of Nodes = " & Str(neck)

        ' Flips neck_mess between 1 and 2 each time the form loads; any value other than 2,
        ' including 0, becomes 2.
        If neck_mess = 2 Then
            neck_mess = 1
        Else
            neck_mess = 2
        End If

        ' If the button was not already checked, its CheckedChanged handler runs and writes the
        ' same value back to neck_mess.
        If neck_mess = 1 Then
            RadioButton1.Checked = True
        Else
            RadioButton2.Checked = True
        End If

        ' These placeholder texts stay for any point not yet picked; an index of 0 in messpunkte
        ' means no point has been chosen.
        Label1.Text = "X-Koord.=  0.0000"
        Label2.Text = "Y-Koord.=  0.0000"
        Label3.Text = "Z-Koord.=  0.0000"

        Label6.Text = "X-Koord.=  0.0000"
        Label5.Text = "Y-Koord.=  0.0000"
        Label4.Text = "Z-Koord.=  0.0000"

        Label9.Text = "X-Abstand=  0.0000"
        Label8.Text = "Y-Abstand=  0.0000"
        Label7.Text = "Z-Abstand=  0.0000"

        Label11.Text = "L-Gesamt= 0.0000"

        If messpunkte(1) > 0 Then
            GroupBox1.Text = "Erster Messpunkt " & Str(messpunkte(1))

            ' The displayed coordinates add the offsets xe_z, ye_z and ze_z to the stored node
            ' values; Str puts a leading space before positive numbers.
            Label1.Text = "X-Koord.= " & Str(din8(messpunkte(1), 1) + xe_z)
            Label2.Text = "Y-Koord.= " & Str(din8(messpunkte(1), 2) + ye_z)
            Label3.Text = "Z-Koord.= " & Str(din8(messpunkte(1), 3) + ze_z)
        End If

        If messpunkte(2) > 0 Then
            GroupBox2.Text = "Zweiter Messpunkt " & Str(messpunkte(2))

            Label6.Text = "X-Koord.= " & Str(din8(messpunkte(2), 1) + xe_z)
            Label5.Text = "Y-Koord.= " & Str(din8(messpunkte(2), 2) + ye_z)
            Label4.Text = "Z-Koord.= " & Str(din8(messpunkte(2), 3) + ze_z)
        End If

        If (messpunkte(1) > 0) And (messpunkte(2) > 0) Then
            GroupBox3.Text = "Abstand "
            ' The axis differences use the stored values without the offsets, because the offsets
            ' cancel in a difference; each sign is first point minus second.
            Label9.Text = "X-Abstand= " & Str(din8(messpunkte(1), 1) - din8(messpunkte(2), 1))
            Label8.Text = "Y-Abstand= " & Str(din8(messpunkte(1), 2) - din8(messpunkte(2), 2))
            Label7.Text = "Z-Abstand= " & Str(din8(messpunkte(1), 3) - din8(messpunkte(2), 3))

            Dim ax As Single, ay As Single, az As Single
            Dim abstand As Single
            ' Worked example: points at (3,0,0) and (0,4,0) give 9 + 16 + 0 = 25, which is shown
            ' as a distance of 5.00000.
            ax = (din8(messpunkte(1), 1) - din8(messpunkte(2), 1)) ^ 2
            ay = (din8(messpunkte(1), 2) - din8(messpunkte(2), 2)) ^ 2
            az = (din8(messpunkte(1), 3) - din8(messpunkte(2), 3)) ^ 2
            abstand = Math.Sqrt(ax + ay + az)
            Dim messwert As String = String.Format("{0:0.00000}", abstand)
            Label11.Text = "L-Abstand= " & messwert
        End If

        ' For language 0, the German texts written above are replaced by English ones with the
        ' same values, so both blocks must be kept in step when a label changes.
        If language = 0 Then
            Label1.Text = "X-Coord.=  0.0000"
            Label2.Text = "Y-Coord.=  0.0000"
            Label3.Text = "Z-Coord.=  0.0000"

            Label6.Text = "X-Coord.=  0.0000"
            Label5.Text = "Y-Coord.=  0.0000"
            Label4.Text = "Z-Coord.=  0.0000"

            Label9.Text = "X-Distance=  0.0000"
            Label8.Text = "Y-Distance=  0.0000"
            Label7.Text = "Z-Distance=  0.0000"

            Label11.Text = "L-Total= 0.0000"

            If messpunkte(1) > 0 Then
                GroupBox1.Text = "First Point " & Str(messpunkte(1))

                Label1.Text = "X-Coord.= " & Str(din8(messpunkte(1), 1) + xe_z)
                Label2.Text = "Y-Coord.= " & Str(din8(messpunkte(1), 2) + ye_z)
                Label3.Text = "Z-Coord.= " & Str(din8(messpunkte(1), 3) + ze_z)
            End If

            If messpunkte(2) > 0 Then
                GroupBox2.Text = "Second Point " & Str(messpunkte(2))
                Label6.Text = "X-Coord.= " & Str(din8(messpunkte(2), 1) + xe_z)
                Label5.Text = "Y-Coord.= " & Str(din8(messpunkte(2), 2) + ye_z)
                Label4.Text = "Z-Coord.= " & Str(din8(messpunkte(2), 3) + ze_z)
            End If

            If (messpunkte(1) > 0) And (messpunkte(2) > 0) Then
                GroupBox3.Text = "Distance "
                Label9.Text = "X-Distance= " & Str(din8(messpunkte(1), 1) - din8(messpunkte(2), 1))
                Label8.Text = "Y-Distance= " & Str(din8(messpunkte(1), 2) - din8(messpunkte(2), 2))
                Label7.Text = "Z-Distance= " & Str(din8(messpunkte(1), 3) - din8(messpunkte(2), 3))

                Dim ax As Single, ay As Single, az As Single
                Dim abstand As Single
                ax = (din8(messpunkte(1), 1) - din8(messpunkte(2), 1)) ^ 2
                ay = (din8(messpunkte(1), 2) - din8(messpunkte(2), 2)) ^ 2
                az = (din8(messpunkte(1), 3) - din8(messpunkte(2), 3)) ^ 2
                abstand = Math.Sqrt(ax + ay + az)
                Dim messwert As String = String.Format("{0:0.00000}", abstand)
                Label11.Text = "L-Total= " & messwert
            End If
        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        neck_mess = 1
    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        neck_mess = 2
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        ' Leaves measuring mode: drops the marker faces, nodes and group if one is shown, resets
        ' the modes and the picked points, closes the form and redraws.
        messpunkte_erstellen = 0
        knoten_modus = 0
        If bemassung_an = 1 Then
            nfla = nfla - 2
            ngrup = ngrup - 1
            neck = neck - 2
        End If
        bemassung_an = 0

        flaechen_modus = 0
        eg_modus = 1
        messpunkte(1) = 0
        messpunkte(2) = 0
        Me.Close()
        Form1.Render2()
    End Sub

    Public Sub bemassungspfeil_erzeugen()
        ' Rebuilds the marker only when neck_mess differs from the value the current marker was
        ' built for, which neck_mess_alt remembers.
        If neck_mess = neck_mess_alt Then Exit Sub
        neck_mess_alt = neck_mess

        Dim punkt1 As Integer = messpunkte(1)
        Dim punkt2 As Integer = messpunkte(2)
        ' The previous arrow's two faces, two helper nodes and one group are dropped by lowering
        ' the counts, which holds only while they are still the last entries.
        If bemassung_an = 1 Then
            nfla = nfla - 2
            ngrup = ngrup - 1
            neck = neck - 2
        End If

        bemassung_an = 1
        Dim fak6 As Single
        ' The scale is the square root of the absolute dot product of the two point vectors divided
        ' by 300; a dot product of 90000 gives an offset of 1 on each axis.
        fak6 = Math.Sqrt(Math.Abs(din8(punkt1, 1) * din8(punkt2, 1) + din8(punkt1, 2) * din8(punkt2, 2) + din8(punkt1, 3) * din8(punkt2, 3))) / 20
        fak6 = fak6 / 15

        ' Two helper nodes are appended, each point shifted by minus fak6 on every axis; each
        ' serves as the third corner of one triangle.
        neck = neck + 1
        din8(neck, 1) = din8(punkt1, 1) - fak6
        din8(neck, 2) = din8(punkt1, 2) - fak6
        din8(neck, 3) = din8(punkt1, 3) - fak6
        neck = neck + 1
        din8(neck, 1) = din8(punkt2, 1) - fak6
        din8(neck, 2) = din8(punkt2, 2) - fak6
        din8(neck, 3) = din8(punkt2, 3) - fak6

        ' ReDim without Preserve clears le, so its entries are first copied into ibe and then
        ' copied back after le is enlarged to hold the two new faces.
        ReDim ibe(nfla)

        For x As Integer = 1 To nfla
            ibe(x) = le(x)
        Next x
        ReDim le(nfla + 2)

        For x As Integer = 1 To nfla
            le(x) = ibe(x)
        Next x

        ngrup = ngrup + 1
        ' The new group gets blue, and columns 7 to 9 are set to 0, 0 and 255, the red, green and
        ' blue parts of that same colour.
        in5(ngrup, 6) = RGB(0, 0, 255)
        in5(ngrup, 7) = 0
        in5(ngrup, 8) = 0
        in5(ngrup, 9) = 255

        nfla = nfla + 1
        ' The two faces use the same two points in opposite order (point 1, point 2, helper 1 and
        ' point 2, point 1, helper 2), so there are triangles wound both ways.
        kfl(nfla, 1) = punkt1
        kfl(nfla, 2) = punkt2
        kfl(nfla, 3) = neck - 1
        le(nfla) = ngrup

        nfla = nfla + 1
        kfl(nfla, 1) = punkt2
        kfl(nfla, 2) = punkt1
        kfl(nfla, 3) = neck
        le(nfla) = ngrup

        Form1.Render2()
    End Sub
    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll

        ' The slider value is divided by 50, so 50 gives a node scale of 1 and 25 gives 0.5.
        knoten_skalierung = TrackBar1.Value / 50
        Label12.Text = Str(knoten_skalierung)

        Form1.Render2()
    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub RadioButton4_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        ' Node numbering is stored as 1 for on and 0 for off, and the view is redrawn at once.
        If CheckBox1.Checked = True Then
            knoten_numerierung_einschalten = 1
        Else
            knoten_numerierung_einschalten = 0
        End If
        Form1.Render2()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Opens the sauber form without closing this one.
        sauber.Show()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs)
        ' Sets the edge-model mode to 1; Button1_Click_1 sets it back to 0, and neither handler
        ' redraws the view.
        kantenmodell_modus = 1
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs)
        kantenmodell_modus = 0
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub
End Class
