''' <summary>
''' The parts window: one row per group 1..ngrup (in edge mode one per edge group) with its colour
''' (in5 columns 7-9) and a checkbox for its visibility (in5 column 4: 1 shown, -1 hidden). A
''' clicked row becomes the picked part eg_ngr, shown in TextBox1, which Form1 also writes when a
''' part is double-clicked.
''' </summary>
Public Class eg

    ' While the list is filled, checking the rows must not change in5.
    Dim liste_fuellen As Integer = 0

    Private Sub eg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 150
        Call neu_listview()
        If edge_modus_an = 1 Then
            Me.Text = "Edges =" + Str(ngrup)
        Else
            Me.Text = "Parts =" + Str(ngrup)
        End If
        TextBox1.Text = Str(eg_ngr)
        Form1.Render2()
    End Sub

    ''' <summary>
    ''' Rebuilds the list: row g-1 is group g, checked when the group is shown, its second column
    ''' painted in the group's colour.
    ''' </summary>
    Sub neu_listview()
        Dim item_ As ListViewItem
        Dim i As Integer

        liste_fuellen = 1
        ListView2.Items.Clear()
        ListView2.Columns.Clear()
        ListView2.View = View.Details
        With ListView2
            .CheckBoxes = True
            .FullRowSelect = True
            .GridLines = True
        End With
        ListView2.Columns.Add("", 110)
        ListView2.Columns.Add("", 60)

        For i = 1 To ngrup
            If edge_modus_an = 1 Then
                item_ = New ListViewItem(New String() {"Edge " + Str(i), ""})
            Else
                item_ = New ListViewItem(New String() {"Part " + Str(i), ""})
            End If
            item_.UseItemStyleForSubItems = False
            item_.SubItems(1).BackColor = Color.FromArgb(in5(i, 7), in5(i, 8), in5(i, 9))
            item_.Checked = in5(i, 4) <> -1
            ListView2.Items.Add(item_)
        Next
        liste_fuellen = 0
    End Sub

    Private Sub ListView2_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles ListView2.ItemChecked
        If liste_fuellen = 1 Then Exit Sub
        If e.Item.Checked Then
            in5(e.Item.Index + 1, 4) = 1
        Else
            in5(e.Item.Index + 1, 4) = -1
        End If
        Form1.Render2()
    End Sub

    ' The clicked row is the picked part; Render2 draws it red.
    Private Sub ListView2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView2.SelectedIndexChanged
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        eg_ngr = ListView2.SelectedItems(0).Index + 1
        TextBox1.Text = Str(eg_ngr)
        Form1.Render2()
    End Sub

    ''' <summary>
    ''' New colour for the picked part: columns 7-9 hold red, green and blue, column 6 the same
    ''' colour packed with RGB(), as the imports keep it.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If eg_ngr < 1 Or eg_ngr > ngrup Then Exit Sub
        Dim Dialog As New ColorDialog
        Dialog.Color = Color.FromArgb(in5(eg_ngr, 7), in5(eg_ngr, 8), in5(eg_ngr, 9))
        If Dialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            in5(eg_ngr, 7) = Dialog.Color.R
            in5(eg_ngr, 8) = Dialog.Color.G
            in5(eg_ngr, 9) = Dialog.Color.B
            in5(eg_ngr, 6) = RGB(in5(eg_ngr, 7), in5(eg_ngr, 8), in5(eg_ngr, 9))
            Call neu_listview()
            Form1.Render2()
        End If
    End Sub

    ' "Baugruppen erzeugen": eg2 makes a new part or changes the groups.
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        eg2.Show()
    End Sub
End Class
