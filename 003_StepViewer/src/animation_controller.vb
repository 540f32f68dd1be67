' Shows the animations from the shared animations_felder table as a checklist and keeps each
' entry's on/off field in step with the checkboxes. It also reads and writes that table as .ani
' text files. A click writes the checkbox states into the table and rebuilds the list; if the
' click handler fails, a one-shot timer re-reads the checkboxes on its next tick, redraws Form1
' and enables Form1.Timer5. animationen_schritt advances the first two animations by one step,
' rotating or moving the points in din8 that ibe_ani assigns to each animation. Loading and saving
' use one text line per value: a name line, a count line, then the fields of each animation in
' order.
Imports System.IO
Imports DX11Engine
Imports System.Math
''' <summary>
''' Form listing the animations with checkboxes. In this form, field 11 of animation i,
''' animations_felder(11, i), is the on/off flag of animation i: 1 is on, -1 is off.
''' </summary>
Public Class animation_controller

    Dim text_node As String

    Private px As Integer
    Private py As Integer
    ''' <summary>
    ''' Class-level counter used by the click and timer loops, so the row number and the animation
    ''' number stay aligned: row 1 maps to animation 1, and so on.
    ''' </summary>
    Private j As Integer
    Private nfarb As Integer
    Dim welche_zeile_alt As Integer = 1
    Dim welche_zeile As Integer = 1
    ''' <summary>
    ''' Animation number taken from the clicked row's label by neu_listview's text layout (see
    ''' ListView2_MouseClick).
    ''' </summary>
    Dim welche_eg As Integer = 1
    Dim maus_in_listbox As Integer = 0
    ''' <summary>
    ''' Set to 1 only by the click handler's error path; Timer1_Tick re-reads the checkboxes only
    ''' while it is 1, then clears it.
    ''' </summary>
    Dim timer_auswerten As Integer = 0
    ''' <summary>
    ''' Keeps the form above other windows without taking focus, docks it at the left edge and
    ''' builds the list; the caption shows ngrup, not anzahl_animationen.
    ''' </summary>
    Private Sub eg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowLayout.WindowBringToTopAbsoluteNoActivate(Me)
        Me.Left = 0
        Me.Top = 150
        Call neu_listview()
        Me.Text = "Animationen =" + Str(ngrup)
    End Sub
    ''' <summary>
    ''' Switches every animation on and rebuilds the list so all boxes appear checked, which also
    ''' triggers a redraw.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim i As Integer
        For i = 1 To anzahl_animationen
            animations_felder(11, i) = 1
        Next
        Call neu_listview()
    End Sub

    ''' <summary>
    ''' Sets every animation off; the list is not rebuilt here, so the boxes keep their marks until
    ''' neu_listview next runs.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim i As Integer
        For i = 1 To anzahl_animationen
            animations_felder(11, i) = -1
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the list from scratch: row i (0-based) shows animation i+1 and is checked only when
    ''' field 11 equals 1, so -1 or any other value shows unchecked. Ends with Form1.Render2 so the
    ''' scene is redrawn after every rebuild.
    ''' </summary>
    Sub neu_listview()
        Dim item_ As ListViewItem
        Dim i As Integer

        ListView2.Items.Clear()
        ListView2.Columns.Clear()
        ListView2.View = View.Details
        With ListView2
            .LabelEdit = True
            .AllowColumnReorder = True
            .CheckBoxes = True
            .FullRowSelect = True
            .GridLines = True
        End With
        ListView2.Columns.Add("", 100)
        ListView2.Columns.Add("", 65)

        ' New String(4) holds five entries (0 to 4) but only the first is filled, so each row
        ' carries blank subitems.
        Dim itm As String() = New String(4) {}
        For i = 0 To anzahl_animationen - 1
            ' Str puts a leading space before positive numbers, so the text reads "Animation  3"
            ' with two spaces; the click handler relies on this layout.
            itm(0) = "Animation " + Str(i + 1)
            item_ = New ListViewItem(itm)
            ListView2.Items.Add(item_)
            If animations_felder(11, i + 1) = 1 Then
                item_.Checked = True
            End If
        Next
        Form1.Render2()
    End Sub

    Private Sub ListView2_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListView2.MouseClick
        Dim lvhti As ListViewHitTestInfo = ListView2.HitTest(e.Location)
        Dim itm As ListViewItem
        Dim text As String
        Dim zeile As Integer
        Dim column As Integer
        If (Not lvhti.Item Is Nothing) Then
            zeile = 1
            itm = lvhti.Item
            ' Subitem 0's bounds span the whole row, so the search starts at subitem 1; a click in
            ' the second column gives column = 1 and zeile = 2.
            For column = 1 To itm.SubItems.Count - 1
                If itm.SubItems(column).Bounds.Contains(e.X, e.Y) Then
                    zeile = column + 1
                    Exit For
                End If
            Next
            ' If nothing is selected, SelectedItems(0) throws, and a non-numeric label fails the
            ' conversion; either way control jumps to man2.
            On Error GoTo man2
            text = ListView2.SelectedItems(0).SubItems(0).Text
            ' Characters 10 to 13 of "Animation  3" are "  3", which converts to 3.
            welche_eg = Mid(text, 10, 4)
            j = 0
            ' Each field is first set to -1; a checked row then finds -1 and sets 1, so the result
            ' is 1 for checked rows and -1 for unchecked ones.
            For Each thing As ListViewItem In ListView2.Items
                j = j + 1
                animations_felder(11, j) = -1
                If thing.Checked Then
                    If animations_felder(11, j) = -1 Then
                        animations_felder(11, j) = 1
                    Else
                        animations_felder(11, j) = -1
                    End If
                End If
            Next
            Label6.Text = "eg " + Str(welche_eg)
            Label7.Text = zeile
            itm = Nothing
        End If
        ' Rebuilding resets the checkboxes from the table just written and redraws through
        ' Form1.Render2.
        Call neu_listview()
        Exit Sub
man2:

        ' Defers the checkbox read to Timer1 instead of leaving the table unchanged after a failed
        ' click.
        timer_auswerten = 1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' One-shot handler: applies the checkbox states when requested, then always clears the flag,
    ''' stops itself and enables Form1.Timer5.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If timer_auswerten = 1 Then
            Dim thing As ListViewItem
            j = 0
            For Each thing In ListView2.Items
                j = j + 1
                ' Same mapping as the click handler: 1 for checked and -1 for unchecked, by row
                ' order.
                animations_felder(11, j) = 1
                If thing.Checked = False Then
                    animations_felder(11, j) = -1
                End If
            Next
            Form1.Render2()
        End If
        timer_auswerten = 0
        Timer1.Enabled = False
        Form1.Timer5.Enabled = True
    End Sub

    ''' <summary>
    ''' The dialog accepts names of files that do not exist (CheckFileExists is False), so the Dir
    ''' test below ends the load quietly when the file is absent.
    ''' </summary>
    Sub animation_einladen()
        Dim Openfiledialog1 As New OpenFileDialog()
        With Openfiledialog1
            .InitialDirectory = meansanimation
            .FileName = "neu.ani"
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "*.ani"
            .Filter = "Animation-File (*.ani)|*.ani|All Files (*.*)|*.*"

            Dim result As DialogResult = .ShowDialog()
            If result = DialogResult.Cancel Then
                Exit Sub
            Else
                meansfile = .FileName

            End If
        End With
        If Dir(meansfile) = "" Then
            Exit Sub
        End If
        Dim origdatei As New FileInfo(meansfile)

        Dim myReader As StreamReader
        Dim dummy As String

        ' Try/Finally closes the reader even when reading fails; the exception still reaches the
        ' caller.
        myReader = New StreamReader(meansfile)
        Try

            dummy = myReader.ReadLine()
            datei_name = dummy

            dummy = myReader.ReadLine()

            ' Val gives 0 for a non-numeric count line, which skips the record loop.
            anzahl_animationen = Val(dummy)

            Dim j, k As Integer
            For j = 1 To anzahl_animationen
                ' Fourteen lines are read into fields 1 to 14 of each animation.
                For k = 1 To 14
                    dummy = myReader.ReadLine()
                    animations_felder(k, j) = dummy
                Next
                ' animation_sichern writes "N" as the 14th line followed by fields 14 and 15, so
                ' the marker is replaced by the two real values. Records from animation_sichern2q
                ' have field 14 in place and no marker, so field 15 keeps its previous content.
                If animations_felder(14, j) = "N" Then
                    dummy = myReader.ReadLine()
                    animations_felder(14, j) = dummy
                    dummy = myReader.ReadLine()
                    animations_felder(15, j) = dummy
                End If
            Next j

        Finally
            myReader.Close()
        End Try

        ' Runs only after the table is filled and the reader closed, so the following calls see
        ' the loaded animations.
        wert = 1
        Call sichern_.einladen()
        original_koordinaten_sichern()
    End Sub
    ''' <summary>
    ''' animation_erststart and sichern_.sichern are handled before the dialog, so they take effect
    ''' even when the user cancels.
    ''' </summary>
    Sub animation_sichern()
        animation_erststart = 0
        Call sichern_.sichern()
        Dim SaveFileDialog1 As New SaveFileDialog()
        With SaveFileDialog1
            .InitialDirectory = meansanimation
            .FileName = "neu.ani"
            .CheckFileExists = False
            .CheckPathExists = True
            .DefaultExt = "*.ani"
            .Filter = "Animation-File (*.ani)|*.ani|All Files (*.*)|*.*"

            Dim result As DialogResult = .ShowDialog()
            If result = DialogResult.Cancel Then
                Exit Sub
            Else
                meansfile = .FileName

            End If
        End With

        Dim origdatei As New FileInfo(meansfile)

        Dim myWriter As StreamWriter

        ' A new StreamWriter replaces any existing file of that name.
        myWriter = New StreamWriter(meansfile)

        myWriter.WriteLine(datei_name)

        myWriter.WriteLine(Str(anzahl_animationen))

        Dim j, k As Integer
        For j = 1 To anzahl_animationen
            For k = 1 To 13
                myWriter.WriteLine(animations_felder(k, j))
            Next
            ' Marker telling animation_einladen to read two more lines for fields 14 and 15.
            myWriter.WriteLine("N")
            myWriter.WriteLine(animations_felder(14, j))
            ' An empty field 15 is set to "0" in the table itself, not just in the file, so a
            ' saved file always holds a value there.
            If animations_felder(15, j) = "" Then
                animations_felder(15, j) = "0"
            End If
            myWriter.WriteLine(animations_felder(15, j))
        Next j

        myWriter.Close()
    End Sub
    ''' <summary>
    ''' Writes to animation.ani in the application folder. ChDrive takes the drive letter from the
    ''' base path, and ChDir makes the relative name resolve there; the process working directory
    ''' stays changed afterwards.
    ''' </summary>
    Sub animation_sichern2q()
        sAppPath1 = System.AppDomain.CurrentDomain.BaseDirectory
        Dim ichh As String
        ichh = Mid(sAppPath1, 1, 1)
        ChDrive(ichh)
        ChDir(sAppPath1)
        meansfile = "animation.ani"

        Dim origdatei As New FileInfo(meansfile)
        Dim myWriter As StreamWriter
        myWriter = New StreamWriter(meansfile)
        myWriter.WriteLine(datei_name)
        myWriter.WriteLine(Str(anzahl_animationen))

        Dim j, k As Integer
        For j = 1 To anzahl_animationen
            ' Writes only fields 1 to 14 with no "N" marker, so field 15 is not stored in this
            ' file.
            For k = 1 To 14
                myWriter.WriteLine(animations_felder(k, j))
            Next
        Next j

        myWriter.Close()
    End Sub
    ''' <summary>
    ''' Advances animations 1 and 2 only. Field 3 picks the kind of motion ("-1" or "1" rotate, "2"
    ''' translates), field 4 picks the axis, and field 6 holds the angle in degrees or the step
    ''' size.
    ''' </summary>
    Sub animationen_schritt()
        Dim x As Single
        Dim y As Single
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        For k = 1 To 2
            ' An animation is skipped only when field 11 is the text "0".
            If animations_felder(11, k) = "0" Then
                'nichht aktiv
            Else
                If animations_felder(3, k) = "-1" Then
                    ' anzahl_drehpunkte is shared state, reloaded here from the per-animation
                    ' pivot count before each use.
                    anzahl_drehpunkte = anzahl_drehpunkte2(k)
                    If anzahl_drehpunkte = 0 Then
                    Else
                        ' Axis "1" turns points in the y-z plane around a pivot line parallel to
                        ' x. The pivot's z is shifted by schrittweite_von_translation, the total
                        ' movement collected by translation steps. Only points whose ibe_ani entry
                        ' equals pivot number j move.
                        If animations_felder(4, k) = "1" Then
                            For j = 1 To anzahl_drehpunkte
                                Dim u As Single
                                Dim v As Single
                                xzent = drehpunkte(j, 1, k)
                                yzent = drehpunkte(j, 2, k)
                                zzent = drehpunkte(j, 3, k) + schrittweite_von_translation
                                Dim uu As Single
                                uu = Val(animations_felder(6, k))
                                ' Degrees to radians: 90 becomes about 1.5708, giving sw of about
                                ' 0 and nsw of 1.
                                uu = uu * 3.14159265 / 180
                                Dim sw As Single = Cos(uu)
                                Dim nsw As Single = Sin(uu)
                                For i = 1 To neck

                                    If ibe_ani(i, k) = j Then

                                        u = din8(i, 2) - yzent
                                        v = din8(i, 3) - zzent
                                        ' Standard 2D rotation about the pivot. At 90 degrees, a
                                        ' point with u = 1 and v = 0 moves to y = yzent and z =
                                        ' zzent + 1.
                                        din8(i, 2) = sw * u - nsw * v + yzent
                                        din8(i, 3) = nsw * u + sw * v + zzent
                                    End If
                                Next
                            Next
                        End If
                        ' Axis "2" turns points in the x-z plane around a pivot line parallel to
                        ' y, with no translation offset.
                        If animations_felder(4, k) = "2" Then
                            For j = 1 To anzahl_drehpunkte
                                Dim u As Single
                                Dim v As Single
                                xzent = drehpunkte(j, 1, k)
                                yzent = drehpunkte(j, 2, k)
                                zzent = drehpunkte(j, 3, k)
                                Dim uu As Single
                                uu = Val(animations_felder(6, k))
                                uu = uu * 3.14159265 / 180
                                Dim sw As Single = Cos(uu)
                                Dim nsw As Single = Sin(uu)
                                For i = 1 To neck

                                    If ibe_ani(i, k) = j Then
                                        u = din8(i, 1) - xzent
                                        v = din8(i, 3) - zzent
                                        din8(i, 1) = sw * u - nsw * v + xzent
                                        din8(i, 3) = nsw * u + sw * v + zzent

                                    End If
                                Next i
                            Next j
                        End If
                        ' Axis "3" turns points in the x-y plane around a pivot line parallel to
                        ' z.
                        If animations_felder(4, k) = "3" Then
                            For j = 1 To anzahl_drehpunkte
                                Dim u As Single
                                Dim v As Single
                                xzent = drehpunkte(j, 1, k)
                                yzent = drehpunkte(j, 2, k)
                                zzent = drehpunkte(j, 3, k)

                                Dim uu As Single
                                uu = Val(animations_felder(6, k))
                                uu = uu * 3.14159265 / 180
                                Dim sw As Single = Cos(uu)
                                Dim nsw As Single = Sin(uu)
                                For i = 1 To neck
                                    If ibe_ani(i, k) = j Then
                                        u = din8(i, 1) - xzent
                                        v = din8(i, 2) - yzent
                                        din8(i, 1) = sw * u - nsw * v + xzent
                                        din8(i, 2) = nsw * u + sw * v + yzent

                                    End If
                                Next i
                            Next j
                        End If
                    End If
                ElseIf animations_felder(3, k) = "1" Then
                    anzahl_drehpunkte = anzahl_drehpunkte2(k)
                    If anzahl_drehpunkte = 0 Then
                    Else
                        ' For field 3 "1", only axis "2" is handled; other axis values leave the
                        ' points unchanged.
                        If animations_felder(4, k) = "2" Then
                            For j = 1 To anzahl_drehpunkte
                                Dim u As Single
                                Dim v As Single
                                xzent = drehpunkte(j, 1, k)
                                yzent = drehpunkte(j, 2, k)
                                zzent = drehpunkte(j, 3, k)
                                Dim uu As Single
                                uu = Val(animations_felder(6, k))
                                uu = uu * 3.14159265 / 180
                                Dim sw As Single = Cos(uu)
                                Dim nsw As Single = Sin(uu)
                                For i = 1 To neck

                                    If ibe_ani(i, k) = j Then

                                        u = din8(i, 1) - xzent
                                        v = din8(i, 3) - zzent
                                        din8(i, 1) = sw * u - nsw * v + xzent
                                        din8(i, 3) = nsw * u + sw * v + zzent
                                    End If
                                Next
                            Next
                            ' With more than one pivot, the same points are turned a second time
                            ' by the same angle around the fixed point set below. Each step
                            ' therefore applies two rotations to them.
                            If anzahl_drehpunkte > 1 Then
                                For j = 1 To anzahl_drehpunkte
                                    Dim u As Single
                                    Dim v As Single
                                    xzent = 312.244
                                    yzent = 40
                                    zzent = -51.99

                                    Dim uu As Single
                                    uu = Val(animations_felder(6, k))
                                    uu = uu * 3.14159265 / 180
                                    Dim sw As Single = Cos(uu)
                                    Dim nsw As Single = Sin(uu)
                                    For i = 1 To neck
                                        If ibe_ani(i, k) = j Then
                                            u = din8(i, 1) - xzent
                                            v = din8(i, 3) - zzent
                                            din8(i, 1) = sw * u - nsw * v + xzent
                                            din8(i, 3) = nsw * u + sw * v + zzent

                                        End If
                                    Next i
                                Next j
                            End If
                        End If

                    End If
                ElseIf animations_felder(3, k) = "2" Then
                    ' Translation: x is the step from field 6 and y is the axis from field 4. Only
                    ' points whose ibe_ani entry is negative move.
                    x = Val(animations_felder(6, k))
                    y = Val(animations_felder(4, k))
                    If y = 1 Then
                        For j = 1 To neck
                            If ibe_ani(j, k) < 0 Then
                                din8(j, 1) = din8(j, 1) + x
                            End If
                        Next
                    End If
                    If y = 2 Then
                        Dim zaehler As Integer = 0
                        For j = 1 To neck
                            If ibe_ani(j, k) < 0 Then
                                din8(j, 2) = din8(j, 2) + x
                                ' Flags the step when any moved point leaves the range given by
                                ' fields 9 and 10.
                                If din8(j, 2) < Val(animations_felder(9, k)) Or din8(j, 2) > Val(animations_felder(10, k)) Then
                                    zaehler = 1
                                End If
                            End If

                        Next
                        ' Reverses the direction for the next step by negating field 6, so the
                        ' motion bounces. Example: step 2 with limits 0 to 10 moves a point from 9
                        ' to 11, field 6 becomes -2, and the next step brings it back to 9.
                        If zaehler = 1 Then
                            Dim uuu As Single
                            uuu = (Val(animations_felder(6, k)))
                            uuu = uuu * -1
                            animations_felder(6, k) = Str(uuu)
                        End If
                    End If
                    If y = 3 Then
                        For j = 1 To neck
                            If ibe_ani(j, k) < 0 Then
                                din8(j, 3) = din8(j, 3) + x
                            End If
                        Next
                    End If
                    ' Added for every translation axis; the axis "1" rotation uses this total to
                    ' offset its pivot's z.
                    schrittweite_von_translation = schrittweite_von_translation + x
                End If

            End If

        Next k
        ' eg_modus is reset after every step, whichever branches ran.
        eg_modus = 0
    End Sub

End Class
