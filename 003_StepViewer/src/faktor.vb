''' <summary>
''' Edits the shared node coordinate array din8 in place, either shifting every node so that a
''' chosen node becomes the origin or applying a typed factor to the X, Y and Z columns. Stored
''' coordinates are relative to the offsets xe_z, ye_z and ze_z, so each step adds the offset, works
''' on the absolute value and subtracts the offset again. Command1_Click first runs any checked axis
''' swaps and then the multiply, divide, add or replace step over either the from/to node range or
''' the selected nodes in ibe. Load fills the range and factor fields from neck and coor_faktor
''' before the user clicks.
''' </summary>
Public Class faktor
    ''' <summary>
    ''' Set from o13 on each click and shown again by Load; the starting value of 1 makes multiply
    ''' and divide leave coordinates unchanged.
    ''' </summary>
    Dim coor_faktor As Single = 1

    ''' <summary>
    ''' The origin shift and the factor path exclude each other, and both end by closing the form
    ''' and redrawing through Form1.Render2.
    ''' </summary>
    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click

        Dim i, j, k, nn As Integer
        Dim kontr As Integer
        Dim faktor_text As String

        If CheckBox2.Checked = True Then
            j = Val(TextBox1.Text)
            ' Absolute position of node j; for example, din8(j,1)=4 with xe_z=1 gives 5.
            Dim xn_n As Single = din8(j, 1) + xe_z
            Dim xy_n As Single = din8(j, 2) + ye_z
            Dim xz_n As Single = din8(j, 3) + ze_z
            ' Subtracting that absolute position moves node j to a stored value of -xe_z, so its
            ' absolute X becomes 0 (4-5=-1, plus 1 gives 0); every other node keeps its distance
            ' to node j.
            For i = 1 To neck
                din8(i, 1) = din8(i, 1) - xn_n
                din8(i, 2) = din8(i, 2) - xy_n
                din8(i, 3) = din8(i, 3) - xz_n
            Next
            Me.Close()
        Else

            ' Only the first comma becomes a point, because Val reads only points as decimal
            ' separators; "2,5" gives 2.5, and text Val cannot read gives 0.
            faktor_text = o13.Text
            j = Len(o13.Text)
            For i = 1 To j     ' Nachschauen , ob als Komma - Punkt oder Komma eingegeben wurde
                If (Mid$(o13.Text, i, 1) = ",") Then
                    Mid$(faktor_text, i, 1) = "."
                    Exit For
                End If
            Next
            coor_faktor = Val(faktor_text)
            ' Leaving here keeps the form open and also skips the axis swaps, so nothing in din8
            ' changes.
            If o2.Checked = True And coor_faktor = 0 Then Exit Sub

            Dim xn_n As Single

            ' Each swap exchanges absolute values and then converts back; with xe_z=2, ye_z=0 and
            ' stored x=1, y=5, the node ends at stored x=3, y=3, which is absolute x=5, y=3.
            If o5.Checked = True Then
                If CheckBox1.Checked = False Then
                    For i = 1 To neck
                        din8(i, 1) = din8(i, 1) + xe_z
                        din8(i, 2) = din8(i, 2) + ye_z
                        din8(i, 3) = din8(i, 3) + ze_z
                        xn_n = din8(i, 2)
                        din8(i, 2) = din8(i, 1)
                        din8(i, 1) = xn_n
                        din8(i, 1) = din8(i, 1) - xe_z
                        din8(i, 2) = din8(i, 2) - ye_z
                        din8(i, 3) = din8(i, 3) - ze_z
                    Next i
                Else
                    ' With CheckBox1 on, only the nodes in ibe(1..nber) are swapped; without it,
                    ' every node is swapped, because the from/to range applies only to the factor
                    ' step below.
                    For nn = 1 To nber
                        i = ibe(nn)
                        din8(i, 1) = din8(i, 1) + xe_z
                        din8(i, 2) = din8(i, 2) + ye_z
                        din8(i, 3) = din8(i, 3) + ze_z
                        xn_n = din8(i, 2)
                        din8(i, 2) = din8(i, 1)
                        din8(i, 1) = xn_n
                        din8(i, 1) = din8(i, 1) - xe_z
                        din8(i, 2) = din8(i, 2) - ye_z
                        din8(i, 3) = din8(i, 3) - ze_z
                    Next nn
                End If
            End If

            ' Same pattern for X and Z; each swap block runs whenever its option is checked,
            ' independently of the other blocks and before the factor step.
            If o6.Checked = True Then
                If CheckBox1.Checked = False Then
                    For i = 1 To neck
                        din8(i, 1) = din8(i, 1) + xe_z
                        din8(i, 2) = din8(i, 2) + ye_z
                        din8(i, 3) = din8(i, 3) + ze_z
                        xn_n = din8(i, 1)
                        din8(i, 1) = din8(i, 3)
                        din8(i, 3) = xn_n
                        din8(i, 1) = din8(i, 1) - xe_z
                        din8(i, 2) = din8(i, 2) - ye_z
                        din8(i, 3) = din8(i, 3) - ze_z
                    Next i
                Else
                    For nn = 1 To nber
                        i = ibe(nn)
                        din8(i, 1) = din8(i, 1) + xe_z
                        din8(i, 2) = din8(i, 2) + ye_z
                        din8(i, 3) = din8(i, 3) + ze_z
                        xn_n = din8(i, 1)
                        din8(i, 1) = din8(i, 3)
                        din8(i, 3) = xn_n
                        din8(i, 1) = din8(i, 1) - xe_z
                        din8(i, 2) = din8(i, 2) - ye_z
                        din8(i, 3) = din8(i, 3) - ze_z
                    Next nn
                End If
            End If

            ' Same pattern for Y and Z.
            If o7.Checked = True Then
                If CheckBox1.Checked = False Then
                    For i = 1 To neck
                        din8(i, 1) = din8(i, 1) + xe_z
                        din8(i, 2) = din8(i, 2) + ye_z
                        din8(i, 3) = din8(i, 3) + ze_z
                        xn_n = din8(i, 2)
                        din8(i, 2) = din8(i, 3)
                        din8(i, 3) = xn_n
                        din8(i, 1) = din8(i, 1) - xe_z
                        din8(i, 2) = din8(i, 2) - ye_z
                        din8(i, 3) = din8(i, 3) - ze_z
                    Next i
                Else
                    For nn = 1 To nber
                        i = ibe(nn)
                        din8(i, 1) = din8(i, 1) + xe_z
                        din8(i, 2) = din8(i, 2) + ye_z
                        din8(i, 3) = din8(i, 3) + ze_z
                        xn_n = din8(i, 2)
                        din8(i, 2) = din8(i, 3)
                        din8(i, 3) = xn_n
                        din8(i, 1) = din8(i, 1) - xe_z
                        din8(i, 2) = din8(i, 2) - ye_z
                        din8(i, 3) = din8(i, 3) - ze_z
                    Next nn
                End If
            End If

            ' With CheckBox1 on, only the nodes listed in ibe(1..nber) are changed. Otherwise
            ' the nodes from the from/to fields are changed.
            Dim j_start As Integer = 1
            nn = neck
            If CheckBox1.Checked = True Then
                nn = nber
            Else
                ' The range is clamped to 1..neck; an empty to-field reads as 0, so the loop below
                ' does not run.
                j_start = Math.Max(CInt(Val(o11.Text)), 1)
                nn = Math.Min(CInt(Val(o12.Text)), neck)
            End If

            For j = j_start To nn
                i = j
                If CheckBox1.Checked = True Then i = ibe(j)
                kontr = 0
                ' The element scan below is needed only if at least one group has a negative
                ' fourth in5 value.
                For k = 1 To ngrup
                    If in5(k, 4) < 0 Then kontr = 1
                Next
                If kontr = 1 Then
                    For k = 1 To nel
                        ' Element k's three nodes are in in7(k,1..3) and its group is le(k); a
                        ' node touching an element of such a group is skipped entirely, so no
                        ' offset is added to it and none is removed.
                        If i = in7(k, 1) Or i = in7(k, 2) Or i = in7(k, 3) Then
                            If in5(le(k), 4) < 0 Then GoTo rr1
                        End If
                    Next
                End If

                If o1.Checked = True Then
                    ' Example: stored x=1, xe_z=3 and factor 2.5 give (1+3)*2.5=10, which the
                    ' later subtraction stores as 7.
                    If o8.Checked = True Then din8(i, 1) = (din8(i, 1) + xe_z) * coor_faktor
                    If o9.Checked = True Then din8(i, 2) = (din8(i, 2) + ye_z) * coor_faktor
                    If o10.Checked = True Then din8(i, 3) = (din8(i, 3) + ze_z) * coor_faktor
                End If
                ' A factor of 0, which includes empty or unreadable text, is not accepted for
                ' division above.
                If o2.Checked = True Then
                    If o8.Checked = True Then din8(i, 1) = (din8(i, 1) + xe_z) / coor_faktor
                    If o9.Checked = True Then din8(i, 2) = (din8(i, 2) + ye_z) / coor_faktor
                    If o10.Checked = True Then din8(i, 3) = (din8(i, 3) + ze_z) / coor_faktor
                End If
                If o3.Checked = True Then
                    ' Add shifts the absolute value; the same numbers give 1+3+2.5, stored back as
                    ' 3.5.
                    If o8.Checked = True Then din8(i, 1) = din8(i, 1) + xe_z + coor_faktor
                    If o9.Checked = True Then din8(i, 2) = din8(i, 2) + ye_z + coor_faktor
                    If o10.Checked = True Then din8(i, 3) = din8(i, 3) + ze_z + coor_faktor
                End If
                If o4.Checked = True Then
                    ' Replace writes the factor as an absolute value, so with xe_z=3 the later
                    ' subtraction stores 2.5-3=-0.5.
                    If o8.Checked = True Then din8(i, 1) = coor_faktor
                    If o9.Checked = True Then din8(i, 2) = coor_faktor
                    If o10.Checked = True Then din8(i, 3) = coor_faktor
                End If

                ' Removes the offset again for each checked axis, whatever the operation, so din8
                ' holds relative values once more.
                If o8.Checked = True Then din8(i, 1) = din8(i, 1) - xe_z
                If o9.Checked = True Then din8(i, 2) = din8(i, 2) - ye_z
                If o10.Checked = True Then din8(i, 3) = din8(i, 3) - ze_z
rr1:
            Next j

        End If

        Me.Close()
        ' Redraws so the display shows the changed shared coordinates.
        Form1.Render2()
        ' The shared file-name variables now point to netz.fem, prefixed by meansstruktur.
        meansdatei = meansstruktur & "netz.fem"
        meansfile = "netz.fem"
        datei_name = meansdatei

    End Sub

    Private Sub faktor_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        ' The range defaults to all nodes, 1..neck.
        o11.Text = Str("1")
        o12.Text = Str(neck)
        o13.Text = coor_faktor
        ' More than two selected nodes turns on the selection mode before the user clicks.
        If nber > 2 Then CheckBox1.Checked = True

        ' Any language value above -1 switches the captions to English.
        If language > -1 Then
            Me.Text = "Coordinate Factor"
            o1.Text = "Multiply"
            o2.Text = "Divide"
            o3.Text = "Add"
            o4.Text = "Replace"
            o5.Text = "Change X-Values with Y-Values"
            o6.Text = "Change X-Values with Z-Values"
            o7.Text = "Change Y-Values with Z-Values"
            Frame3.Text = "Set X/Y/Z Factor"
            o8.Text = "X Coordinates"
            o9.Text = "Y Coordinates"
            o10.Text = "Z Coordinates"
            Label1.Text = "from node:"
            Label2.Text = "to node:"
            Label3.Text = "Coordinate Factor:"
            Frame1.Text = "Input Factor"
            Frame2.Text = "Change Axis"
            Frame3.Text = "Change Coordinates"
            CheckBox1.Text = "Using the selected nodes"
            CheckBox2.Text = "Moving point 0 / 0 / 0 through the node:"
            Command1.Text = "Change Coordinates with a Factor"
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Closes without changing din8.
        Me.Close()
    End Sub

End Class
