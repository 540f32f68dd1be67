''' <summary>
''' Edits which element group each element belongs to, using shared arrays: le holds each element's
''' group number, in5 holds per-group settings, and ngrup is the number of groups in use. Loading
''' fills the text boxes and sets ngr, the target group. Command2 applies the typed counts and moves
''' or clears a group, Button3 puts every element back into group 1, and Button4 arms a triangle or
''' rectangle selection and clears the selection array ibe. eg_aus_surface moves elements into group
''' ngr, either by triangles linked to selected entries of ibe or by element centroids lying inside
''' the box those triangles span. After each change the eg form is closed and shown again, so it
''' redraws from the updated arrays.
''' </summary>
Public Class eg2
    Dim neck_eg As Integer
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ngrup < 1 Then ngrup = 1
    End Sub

    Private Sub eg2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Text = "EG = " & Str(ngrup)
        If ngr < ngrup Then ngr = ngrup
        If ngrup < 1 Then ngrup = 1 : ngr = 2

        ngr = ngrup ' Neue Elementgr. = bisher höchste Elementgruppe

        ' Proposes the next free group number, for example 4 when ngrup is 3.
        o12.Text = Str(ngr + 1)
        TextBox9.Text = Str(ngrup)  ' Anzahl Elementgruppen
        TextBox10.Text = Str(nel) '  Anzahl d. Elemente

        neck_eg = neck
    End Sub


    Public Sub eg_aus_surface()

        Dim k_w, n1w, n2w, n3w, n4w, i_w, ie_w As Integer
        Dim xrw, yrw, zrw, xminw, xmaxw, yminw, ymaxw, zminw, zmaxw As Single
        Dim m As Integer


        ' The third setting of group 1 chooses the method: below 70, triangles are matched to
        ' elements directly; otherwise a bounding box is used.
        If in5(1, 3) < 70 Then


            For ie_w = 1 To nber

                i_w = ibe(ie_w)
                For n1w = 1 To nfla

                    If kfl(n1w, 5) = i_w Then

                        ' Column 10 of kfl gives the element the triangle came from. Columns 1, 2,
                        ' 3 and 6 of that element's current group settings are copied to group ngr
                        ' before the element is moved.
                        k_w = kfl(n1w, 10)

                        in5(ngr, 1) = in5(le(k_w), 1)
                        in5(ngr, 2) = in5(le(k_w), 2)
                        in5(ngr, 3) = in5(le(k_w), 3)
                        in5(ngr, 6) = in5(le(k_w), 6)
                        le(k_w) = ngr

                    End If

                Next

            Next

            If ngr > ngrup Then ngrup = ngr

        Else

            ' The roles are reversed here: the *minw values start low and keep the largest
            ' coordinate, and the *maxw values start high and keep the smallest. The tests further
            ' down rely on this.
            xminw = -1000000
            yminw = xminw
            zminw = xminw
            xmaxw = -xminw
            ymaxw = xmaxw
            zmaxw = xmaxw

            For n1w = 1 To nfla

                For i_w = 1 To nber

                    If kfl(n1w, 5) = ibe(i_w) Then

                        For m = 1 To 3
                            If xminw < din8(kfl(n1w, m), 1) Then xminw = din8(kfl(n1w, m), 1)
                            If yminw < din8(kfl(n1w, m), 2) Then yminw = din8(kfl(n1w, m), 2)
                            If zminw < din8(kfl(n1w, m), 3) Then zminw = din8(kfl(n1w, m), 3)
                            If xmaxw >= din8(kfl(n1w, m), 1) Then xmaxw = din8(kfl(n1w, m), 1)
                            If ymaxw >= din8(kfl(n1w, m), 2) Then ymaxw = din8(kfl(n1w, m), 2)
                            If zmaxw >= din8(kfl(n1w, m), 3) Then zmaxw = din8(kfl(n1w, m), 3)
                        Next

                    End If

                Next

            Next

            ' The box is shifted by the same offset that is added to each centroid below, so both
            ' are compared in one frame.
            xmaxw = xmaxw + xe_z
            xminw = xminw + xe_z
            ymaxw = ymaxw + ye_z
            yminw = yminw + ye_z
            zmaxw = zmaxw + ze_z
            zminw = zminw + ze_z

            For i_w = 1 To nel
                ' Types below 20 use only two nodes. Each node is counted twice, so the average is
                ' the midpoint: nodes at x=0 and x=2 give (0+2+0+2)/4=1.
                If in5(le(i_w), 3) < 20 Then
                    n1w = in7(i_w, 1) : n2w = in7(i_w, 2) : n3w = in7(i_w, 1) : n4w = in7(i_w, 2)
                Else
                    n1w = in7(i_w, 1) : n2w = in7(i_w, 2) : n3w = in7(i_w, 3) : n4w = in7(i_w, 4)
                    ' A zero fourth node means a three-node element. Node 1 then fills that slot,
                    ' so it counts twice in the centroid.
                    If n4w = 0 Then n4w = n1w
                End If

                xrw = (din8(n1w, 1) + din8(n2w, 1) + din8(n3w, 1) + din8(n4w, 1)) / 4 + xe_z
                yrw = (din8(n1w, 2) + din8(n2w, 2) + din8(n3w, 2) + din8(n4w, 2)) / 4 + ye_z
                zrw = (din8(n1w, 3) + din8(n2w, 3) + din8(n3w, 3) + din8(n4w, 3)) / 4 + ze_z
                ' Only elements whose centroid lies inside the box on all three axes are kept.
                If zrw >= zmaxw And zrw <= zminw Then Else Continue For
                If xrw >= xmaxw And xrw <= xminw Then Else Continue For
                If yrw >= ymaxw And yrw <= yminw Then Else Continue For
                ' When wert is 700, matching elements are removed from every group instead of
                ' being assigned to one.
                If wert = 700 Then le(i_w) = 0 : Continue For
                le(i_w) = ngr
                ' The new group takes all six settings of group 1.
                For k_w = 1 To 6
                    in5(ngr, k_w) = in5(1, k_w)
                Next
                If ngr > ngrup Then ngrup = ngr
            Next


            eg.Close() : eg.Show()

        End If

    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()

        ngrup = 1
        Dim i As Integer

        For i = 1 To nel
            le(i) = 1
        Next

    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub

    Private Sub Rotationssymmetrisch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rotationssymmetrisch.Click
        Me.Close()
    End Sub

    Private Sub Command1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()

    End Sub


    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Me.Close()

        ' Returns to a single group and assigns every element 1..nel to it.
        ngrup = 1
        Dim i As Integer

        For i = 1 To nel
            le(i) = 1
        Next

        eg.Close() : eg.Show()

    End Sub

    Private Sub Command2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2.Click
        Dim k_w, j_w, p_w As Integer


        ' Changing the element count discards the triangle count nfla and nelka.
        ngrup = Val(TextBox9.Text)
        p_w = nel
        nel = Val(TextBox10.Text)

        ' Element-Gruppen wurden verändert
        If nel <> p_w Then nfla = 0 : nelka = 0

        ' The number of groups is capped at 50, and ngr falls back to 1 if it lies outside
        ' 1..ngrup.
        If ngrup > 50 Then ngrup = 50
        If ngr > ngrup Then ngr = 1
        If ngr = 0 Then ngr = 1

        ' Group numbers above ngrup are clamped to ngrup, and ungrouped elements (0) go to ngr.
        For k_w = 1 To nel

            If le(k_w) > ngrup Then le(k_w) = ngrup
            If le(k_w) = 0 Then le(k_w) = ngr

        Next

        ' Every element of source group p_w is moved to target j_w. For example, 3 to 1 merges
        ' group 3 into group 1.
        p_w = Val(TextBox11.Text)
        j_w = Val(TextBox12.Text)

        If j_w > ngrup Then MsgBox("Elementgruppen können nicht vertauscht werden!") : Exit Sub

        For k_w = 1 To nel
            If le(k_w) = p_w Then le(k_w) = j_w
        Next

        ' A target of 0 removes the group's members and wipes all six settings of the source
        ' group.
        If j_w = 0 Then

            For k_w = 1 To 6
                in5(p_w, k_w) = 0
            Next

        End If

        ' Only settings 1 to 5 are carried over to the target group.
        If j_w > 0 Then

            For k_w = 1 To 5
                in5(j_w, k_w) = in5(p_w, k_w)
            Next

        End If

        Me.Close()

        eg.Close() : eg.Show()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        rechteck_aufziehen = 0
        Dim i As Integer
        ' Baugruppe erzeugen durch FME


        If RadioButton2.Checked Then
            ' Triangle-pick mode is selected (aktion 5). The new part number is read from o12.
            knoten_modus = 0 : eg_modus = 0 : flaechen_modus = 1 : aktion = 5
            eg_ngr = 0
            ngr_neu = Val(o12.Text)
            Form1.RibbonPanel4.Text = "Please activate the Triangle to create the part " & Str(ngr_neu) & " Close it with a right Mouseclik"


        End If

        If RadioButton1.Checked Then


            ngr_neu = Val(o12.Text)
            Form1.RibbonPanel4.Text = "Please create with a right Mouseclick a rectangle to create a part of" & Str(ngr_neu)
            ' Rectangle-drag mode is selected (aktion 6).
            rechteck_aufziehen = 1
            aktion = 6
        End If
        ' ibe gets one slot per triangle, and each slot is set to 0, so no triangle starts out
        ' selected.
        ReDim ibe(nfla)
        For i = 1 To nfla ' Alle Dreiecke nicht angezeigt
            ibe(i) = 0
        Next

        Me.Close()


    End Sub
End Class
