' Two grid forms let the user edit shared model arrays in place: one shows nodal coordinates from
' din8 shifted by xe_z, ye_z and ze_z, and the other shows each element's group le and its node
' numbers from in7. On load, each form builds a DataTable from the arrays, wraps it in a DataView
' and binds it to DataGridView1. Each cell edit is written straight back to the matching array
' entry. The grid's zero-based row and column are mapped to the arrays' one-based indices.
Partial Public Class dbCOOR
    Dim dt As New DataTable()
    Dim dr As DataRow
    Dim i As Integer
    ''' <summary>
    ''' zeile and spalte hold the one-based row and column of the most recently edited cell.
    ''' </summary>
    Dim zeile As Integer
    Dim spalte As Integer

    Private Sub dbCOOR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 151
        DataGridView1.DataSource = CreateDataSource()

        ' The English title replaces the designer title only when language is above 0.
        If language > 0 Then Me.Text = "Edit Nodal Coordinates"
    End Sub

    Function CreateDataSource() As ICollection

        Dim dt As DataTable
        ' Language 0 gives German headers and any other value gives English ones; the coordinate
        ' columns are String because their values are built with Str.
        If language = 0 Then
            dt = New DataTable()
            dt.Columns.Add(New DataColumn("Nr.", GetType(Integer)))
            dt.Columns.Add(New DataColumn("X-Koordinaten", GetType(String)))
            dt.Columns.Add(New DataColumn("Y-Koordinaten", GetType(String)))
            dt.Columns.Add(New DataColumn("Z-Koordinaten", GetType(String)))
        Else
            dt = New DataTable()
            dt.Columns.Add(New DataColumn("No", GetType(Integer)))
            dt.Columns.Add(New DataColumn("X Coordinates", GetType(String)))
            dt.Columns.Add(New DataColumn("Y Coordinates", GetType(String)))
            dt.Columns.Add(New DataColumn("Z Coordinates", GetType(String)))
        End If
        Dim dr As DataRow
        Dim i As Integer

        ' Grid rows mirror din8 rows 1 to neck, so grid row k-1 holds node k. The shift is added
        ' for display and subtracted again on edit; for din8(i,1)=2 and xe_z=10, Str gives " 12".
        For i = 1 To neck
            dr = dt.NewRow()
            dr(0) = i
            dr(1) = Str(din8(i, 1) + xe_z)
            dr(2) = Str(din8(i, 2) + ye_z)
            dr(3) = Str(din8(i, 3) + ze_z)
            dt.Rows.Add(dr)
        Next

        Return New DataView(dt)

    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        ' Grid indices start at 0 while the arrays start at 1, so row 0 edits node 1 and the X
        ' column becomes spalte 2.
        zeile = e.RowIndex + 1
        spalte = e.ColumnIndex + 1
        Dim schl As Integer = 0
        Dim i As Integer


        ' schl counts cells from 1, so only the edited cell is handled; edits in the number column
        ' match no branch and are dropped.
        For Each r As DataGridViewCell In DataGridView1.Rows(e.RowIndex).Cells
            schl = schl + 1
            If spalte = schl Then

                If spalte = 2 Then
                    Dim j_len As Integer
                    j_len = Len(r.Value)
                    ' Val reads only '.' as a decimal point, so commas are swapped first; "1,5"
                    ' then gives 1.5 instead of 1.
                    For i = 1 To j_len
                        If Mid(r.Value, i, 1) = "," Then Mid(r.Value, i, 1) = "."
                    Next i

                    ' Subtracting the shift restores the stored value: entering 15 with xe_z=10
                    ' stores 5.
                    din8(zeile, 1) = Val(r.Value) - xe_z
                End If
                If spalte = 3 Then
                    Dim j_len As Integer
                    j_len = Len(r.Value)
                    For i = 1 To j_len
                        If Mid(r.Value, i, 1) = "," Then Mid(r.Value, i, 1) = "."
                    Next i
                    din8(zeile, 2) = Val(r.Value) - ye_z
                End If
                If spalte = 4 Then
                    Dim j_len As Integer
                    j_len = Len(r.Value)
                    For i = 1 To j_len
                        If Mid(r.Value, i, 1) = "," Then Mid(r.Value, i, 1) = "."
                    Next i
                    din8(zeile, 3) = Val(r.Value) - ze_z
                End If
            End If
        Next

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        faktor.Show()
    End Sub
End Class

Partial Public Class dbekn
    Dim dt As New DataTable()
    Dim dr As DataRow
    Dim i As Integer
    Dim zeile As Integer
    Dim spalte As Integer

    Private Sub dbCOOR_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 151
        DataGridView1.DataSource = CreateDataSource()

        If language > 0 Then Me.Text = "Edit Element Nodes"
    End Sub

    Function CreateDataSource() As ICollection
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add(New DataColumn("Nr.", GetType(Integer)))
        dt.Columns.Add(New DataColumn("NGR", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK1", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK2", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK3", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK4", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK5", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK6", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK7", GetType(Integer)))
        dt.Columns.Add(New DataColumn("EK8", GetType(Integer)))
        Dim dr As DataRow
        Dim i As Integer
        ' Grid rows mirror elements 1 to nel; only EK1 to EK4 are filled from in7, so EK5 to EK8
        ' start empty.
        For i = 1 To nel
            dr = dt.NewRow()
            dr(0) = i
            dr(1) = le(i)
            dr(2) = in7(i, 1)
            dr(3) = in7(i, 2)
            dr(4) = in7(i, 3)
            dr(5) = in7(i, 4)
            dt.Rows.Add(dr)
        Next
        Return New DataView(dt)
    End Function

    Private Sub DataGridView1_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        Dim zeilencheck As Boolean = True
        Dim schl As Integer = 0
        ' Any failed conversion, such as text typed into an Integer cell, jumps to L0 and ends the
        ' handler without writing to the arrays.
        On Error GoTo L0

        For Each r As DataGridViewCell In DataGridView1.Rows(e.RowIndex).Cells
            zeile = e.RowIndex + 1
            spalte = e.ColumnIndex + 1
            schl = schl + 1
            If spalte = schl Then
                If spalte = 2 Then
                    le(zeile) = r.Value
                End If
                ' This check runs for the edited cell whatever its column, so ngrup only grows:
                ' setting a group to 7 when ngrup is 5 makes it 7, while lowering a group never
                ' reduces ngrup.
                If le(zeile) > ngrup Then ngrup = le(zeile)
                If spalte = 3 Then
                    ' Columns 3 to 10 map to in7 node slots 1 to 8 of element zeile.
                    in7(zeile, 1) = r.Value
                End If
                If spalte = 4 Then
                    in7(zeile, 2) = r.Value
                End If
                If spalte = 5 Then
                    in7(zeile, 3) = r.Value
                End If
                If spalte = 6 Then
                    in7(zeile, 4) = r.Value
                End If
                If spalte = 7 Then
                    in7(zeile, 5) = r.Value
                End If
                If spalte = 8 Then
                    in7(zeile, 6) = r.Value
                End If
                If spalte = 9 Then
                    in7(zeile, 7) = r.Value
                End If
                If spalte = 10 Then
                    in7(zeile, 8) = r.Value
                End If
            End If
        Next
L0:
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
