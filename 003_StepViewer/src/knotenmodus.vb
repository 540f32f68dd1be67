''' <summary>
''' Lets the user view the model's nodes and can shrink the shared model arrays to the faces marked
''' in le_ngr, renumbering their corner nodes into a compact range. The counts, face list and node
''' count are saved first, so original_model_return can rebuild the full model from in7, le_sicher
''' and din8_sicher. The other handlers switch node display, node numbering and node scaling, and
''' run the hidden_line outside-face search, which Button1_Click allows only after a reduction. Most
''' handlers end with form1.Render2 to redraw.
''' </summary>
Public Class knotenmodus
    Private Sub knotenmodus_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Left = 0
        Me.Top = 152
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
    End Sub
    Private Sub Button5_Click(sender As Object, e As EventArgs)
    End Sub
    Sub reduziert_modell_auf_die_aktivierten_rote_flaechen()
        Dim j, q, k As Integer
        Dim le_ngr_aktiv As Integer = 0
        ' If no face is marked, the reduction is skipped and the model stays unchanged.
        For j = 1 To nfla
            If le_ngr(j) <> 0 Then
                le_ngr_aktiv = 1
                Exit For
            End If
        Next j
        If le_ngr_aktiv = 0 Then

            Exit Sub
        End If

        ' Marks of 1 become -1 so original_model_return can turn them back into 1.
        For j = 1 To nfla
            If le_ngr(j) = 1 Then le_ngr(j) = -1
        Next j
        Dim jj As Integer = 0
        Dim neck_neu As Integer
        Dim n1, n2, n3 As Integer

        Dim k1 As Integer
        ' nnn maps an old node number to a new one, with 0 meaning not yet used.
        Dim nnn(neck) As Integer
        Dim kfl_neu(nfla, 3) As Integer
        Dim neck_kor(neck, 3) As Single
        For j = 1 To neck
            nnn(j) = 0
        Next j
        ' Nodes are numbered in order of first use by a kept face, e.g. kept faces (7,3,9) and
        ' (3,9,12) give 7→1, 3→2, 9→3, 12→4.
        For k = 1 To nfla
            k1 = le(k)

            If in5(k1, 4) = -1 Then GoTo 105
            If le_ngr(k) = 0 Then GoTo 105
            n1 = kfl(k, 1)
            n2 = kfl(k, 2)
            n3 = kfl(k, 3)
            If nnn(n1) = 0 Then
                neck_neu = neck_neu + 1
                nnn(n1) = neck_neu
            End If
            If nnn(n2) = 0 Then
                neck_neu = neck_neu + 1
                nnn(n2) = neck_neu
            End If
            If nnn(n3) = 0 Then
                neck_neu = neck_neu + 1
                nnn(n3) = neck_neu
            End If
105:
        Next k
        jj = 0
        ' le_sicher holds the full face order before le is compacted in place below.
        le_sicher = le.Clone()
        For k = 1 To nfla
            k1 = le(k)

            ' This skip test must match the one in the first pass, or kfl_neu would point at nodes
            ' that nnn never numbered.
            If in5(k1, 4) = -1 Then GoTo 106
            If le_ngr(k) = 0 Then GoTo 106

            jj = jj + 1
            le(jj) = k1
            n1 = kfl(k, 1)
            n2 = kfl(k, 2)
            n3 = kfl(k, 3)
            kfl_neu(jj, 1) = nnn(n1)
            kfl_neu(jj, 2) = nnn(n2)
            kfl_neu(jj, 3) = nnn(n3)

106:
        Next k
        nfla = jj
        For k = 1 To nfla
            kfl(k, 1) = kfl_neu(k, 1)
            kfl(k, 2) = kfl_neu(k, 2)
            kfl(k, 3) = kfl_neu(k, 3)
            kfl(k, 10) = k
        Next k

        ' nel and ngrup are saved for original_model_return, and the reduced model becomes one
        ' group.
        nel_sim = nel
        ngrup1 = ngrup

        nel = nfla
        ngrup = 1
        koordinaten_sichern = 0
        Call original_koordinaten_sichern()

        ' Coordinates are gathered in neck_kor first because a new index can be larger than its
        ' old one, so writing straight into din8 could overwrite entries not yet read.
        For j = 1 To neck
            k = nnn(j)
            If k > 0 Then
                neck_kor(k, 1) = din8(j, 1)
                neck_kor(k, 2) = din8(j, 2)
                neck_kor(k, 3) = din8(j, 3)
            End If
        Next j

        ' A nonzero neck_sim later tells Button5_Click_1 that a reduced model exists to restore.
        neck_sim = neck
        neck = neck_neu

        For j = 1 To neck
            din8(j, 1) = neck_kor(j, 1)
            din8(j, 2) = neck_kor(j, 2)
            din8(j, 3) = neck_kor(j, 3)
        Next j
        reduce_modell = 1

        form1.Render2()
    End Sub
    Sub original_model_return()
        Dim k, i As Integer

        For k = 1 To nfla
            If le_ngr(k) = -1 Then le_ngr(k) = 1
        Next k
        kantenmodell_modus = 0
        nel = nel_sim
        ngrup = ngrup1
        le = le_sicher


        ' Columns 1 to 4 of kfl come back from in7 for all restored elements.
        For k = 1 To nel
            For i = 1 To 4
                kfl(k, i) = in7(k, i)
            Next i
            kfl(k, 10) = k
        Next k
        nfla = nel
        neck = neck_sim
        For k = 1 To neck
            For i = 1 To 3
                din8(k, i) = din8_sicher(k, i)
            Next i
        Next k
        form1.Render2()

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        sauber.Show()

        Exit Sub
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If reduce_modell = 0 Then
            MsgBox("At time only possible for a Reduce Modell!")

            Exit Sub
        End If
        If kantenmodell_modus = 0 Then
            ' With edge mode off, nfla_fuer_2d_elemente_neu runs before the outside-face search.
            hidden_line.nfla_fuer_2d_elemente_neu()
        End If
        outside_modus = 1

        Call hidden_line.fla_search2c_2d()

        ' If the search leaves nelka at zero, node mode and outside mode are both switched off.
        If nelka = 0 Then
            knoten_modus = 0
            outside_modus = 0

        End If
        form1.Render2()

        Exit Sub
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll

        ' The slider value is divided by 50, so a value of 100 gives a node scale of 2.0.
        knoten_skalierung = CSng(TrackBar1.Value / 50.0)
        Label12.Text = Str(knoten_skalierung)
        form1.Render2()

        Exit Sub
    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        nelka = 0
        outside_modus = 0
        form1.knoten_modus_aktivieren()
        form1.Render2()
        Exit Sub
    End Sub
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.Checked = True Then
            knoten_numerierung_einschalten = 1
        Else
            knoten_numerierung_einschalten = 0
        End If
        form1.Render2()

        Exit Sub
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Form3.Show()
        Exit Sub
    End Sub

    Private Sub Button5_Click_1(sender As Object, e As EventArgs) Handles Button5.Click
        Dim i As Integer
        kantenmodell_modus = 0
        nelka = 0
        outside_modus = 0
        ' Clears the node display modes and restores the full model only if a reduction has
        ' happened.
        If neck_sim > 0 Then
            Call original_model_return()
        End If
        ' Every nonzero mark, including -1, is set back to 1 before switching to group mode.
        For i = 1 To nfla
            If le_ngr(i) = 0 Then
                GoTo 105
            End If
            le_ngr(i) = 1
105:
        Next i
        form1.baugruppen_modus_aktivieren()

    End Sub
End Class
