' Handles rectangle picks on the rendered mesh, the switch between part, edge, node and triangle
' modes, and the saving and loading of colours, folders and a recent-file list. A pick projects
' each element's centre to panel pixels and tests it against the dragged rectangle. The centre is
' the mean of the din8 coordinates of the element's in7 nodes, shifted by xe_za, ye_za and ze_za
' and divided by xmaxver. The pick then either re-centres the view or writes ngr_neu for the
' elements inside. Edge mode swaps le with column 4 of in7 and keeps in5 in in55, and part mode
' swaps them back; edge_modus_an makes sure each swap happens once. netzwerk_einladen fills the
' labels that the label click handlers read back, and netzwerk_sichern writes net3ds.ini in the
' same line order.
Imports DX11Engine
Imports System.Drawing.Drawing2D
Imports SlimDX

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the rectangle dragged over the panel, in pixels from xmin_reck to xmax_reck and
    ''' ymin_reck to ymax_reck, with each minimum included and each maximum excluded. With
    ''' rechteck_aufziehen at 10 it zooms to the elements whose centre falls inside. Otherwise it
    ''' writes ngr_neu into le for those elements. Both paths place an element through the scene's
    ''' ViewProjection matrix after centring by xe_za, ye_za, ze_za and scaling by xmaxver.
    ''' </summary>
    Public Sub ibe_erstellen()
        Dim g1c As SlimDX.Matrix = _Scene.ViewProjection
        Dim ssp As Vector3
        Dim xv, yv, zv, xsp, ysp, zsp As Single
        Dim i, n, N1, n2, n3, rgbint, rrot, bblau, ggruen As Integer
        Dim vect As Vector3

        If rechteck_aufziehen = 10 Then
            ' The flag is cleared at once, so the next call takes the other path unless it is set
            ' to 10 again.
            rechteck_aufziehen = 0
            nber = 0
            ' ibe collects picked element numbers from index 1, and neck + nel leaves room for
            ' every element.
            ReDim ibe(neck + nel)
            nber = 0
            ' Any run-time error in the loop jumps to label 111, which then works with the
            ' elements collected so far.
            On Error GoTo 111
            For i = 1 To nel
                n = in7(i, 1)
                N1 = in7(i, 2)
                n2 = in7(i, 3)

                ' A positive third node marks a triangle, whose centre is the mean of three nodes.
                ' Otherwise the element has two nodes and its centre is their midpoint. Example:
                ' nodes at x 0, 3 and 6 give 3, minus xe_za.
                If n2 > 0 Then
                    xv = (din8(n, 1) + din8(N1, 1) + din8(n2, 1)) / 3 - xe_za
                    yv = (din8(n, 2) + din8(N1, 2) + din8(n2, 2)) / 3 - ye_za
                    zv = (din8(n, 3) + din8(N1, 3) + din8(n2, 3)) / 3 - ze_za
                Else
                    xv = (din8(n, 1) + din8(N1, 1)) / 2 - xe_za
                    yv = (din8(n, 2) + din8(N1, 2)) / 2 - ye_za
                    zv = (din8(n, 3) + din8(N1, 3)) / 2 - ze_za
                End If

                ' After a zoom, xmaxver is the largest extent of the picked nodes' box and the
                ' centre is that box's middle, so the picked part then spans at most -0.5 to 0.5.
                xv = xv / xmaxver
                yv = yv / xmaxver
                zv = zv / xmaxver

                vect.X = xv
                vect.Y = yv
                vect.Z = zv

                ' Vector3.Project maps the point to RenderPanel pixel coordinates (origin top
                ' left, depth 0 to 1), and the rectangle bounds are compared in that space.
                ssp = Vector3.Project(vect, 0, 0, RenderPanel.Width, RenderPanel.Height, 0, 1, g1c)

                startx = ssp.X
                starty = ssp.Y

                If startx >= xmin_reck And startx < xmax_reck Then
                    If starty >= ymin_reck And starty < ymax_reck Then
                        nber = nber + 1
                        ibe(nber) = i
                    End If
                End If
            Next
111:
            ' With nothing inside the rectangle the scale is halved, so coordinates divided by it
            ' come out twice as large around the unchanged centre.
            If nber = 0 Then
                xmaxver = xmaxver / 2
            Else
                Dim xmin, xmax, ymin, ymax, zmin, zmax As Single
                ' The bounds start at plus and minus 10,000,000, so the first node read replaces
                ' them.
                xmin = 10000000
                xmax = -xmin
                ymin = xmin
                ymax = xmax
                zmin = xmin
                zmax = xmax

                If nber = 0 Then Exit Sub
                For n = 1 To nber
                    i = ibe(n)
                    If i = 0 Then Continue For
                    ' Columns 1 to 3 of in7 hold the element's node numbers. The zero third node
                    ' of a two-node element is skipped, so node 0 never enters the box.
                    For rrot = 1 To 3
                        n2 = in7(i, rrot)
                        If n2 = 0 Then Continue For
                        xsp = din8(n2, 1)
                        ysp = din8(n2, 2)
                        zsp = din8(n2, 3)

                        If xmin > xsp Then xmin = xsp
                        If xmax < xsp Then xmax = xsp
                        If ymin > ysp Then ymin = ysp
                        If ymax < ysp Then ymax = ysp
                        If zmin > zsp Then zmin = zsp
                        If zmax < zsp Then zmax = zsp

                    Next
                Next

                ' The middle of the node box becomes the new view centre: x from 2 to 12 gives
                ' xe_za 7.
                xsp = (xmin + xmax) / 2
                ysp = (ymin + ymax) / 2
                zsp = (zmin + zmax) / 2

                xe_za = xsp
                ye_za = ysp
                ze_za = zsp


                ' The largest box extent becomes the new scale. Extents of 10, 4 and 2 give
                ' xmaxver 10.
                xsp = Math.Abs(xmin - xmax)
                ysp = Math.Abs(ymin - ymax)
                zsp = Math.Abs(zmin - zmax)

                xmaxver = Math.Abs(xsp)
                If xmaxver < Math.Abs(ysp) Then xmaxver = Math.Abs(ysp)
                If xmaxver < Math.Abs(zsp) Then xmaxver = Math.Abs(zsp)

            End If

            rechteck_aufziehen = 0
            vorige_ansicht_sichern()
            Render2()
        Else
            Dim anzahl As Integer
            anzahl = 0
            For i = 1 To nel
                ' Elements whose current in5 row has -1 in column 4 are skipped and keep their
                ' value.
                If in5(le(i), 4) = -1 Then Continue For
                n = in7(i, 1)
                N1 = in7(i, 2)
                n2 = in7(i, 3)
                ' This path treats two-node elements like the zoom path does, and it applies the
                ' same centre and scale as the zoom path.
                If n2 > 0 Then
                    xv = (din8(n, 1) + din8(N1, 1) + din8(n2, 1)) / 3 - xe_za
                    yv = (din8(n, 2) + din8(N1, 2) + din8(n2, 2)) / 3 - ye_za
                    zv = (din8(n, 3) + din8(N1, 3) + din8(n2, 3)) / 3 - ze_za
                Else
                    xv = (din8(n, 1) + din8(N1, 1)) / 2 - xe_za
                    yv = (din8(n, 2) + din8(N1, 2)) / 2 - ye_za
                    zv = (din8(n, 3) + din8(N1, 3)) / 2 - ze_za
                End If

                xv = xv / xmaxver
                yv = yv / xmaxver
                zv = zv / xmaxver

                vect.X = xv
                vect.Y = yv
                vect.Z = zv

                ssp = Vector3.Project(vect, 0, 0, RenderPanel.Width, RenderPanel.Height, 0, 1, g1c)

                startx = ssp.X
                starty = ssp.Y

                If startx >= xmin_reck And startx < xmax_reck Then
                    If starty >= ymin_reck And starty < ymax_reck Then
                        ' Each picked element gets ngr_neu, and anzahl counts them for the status
                        ' text.
                        le(i) = ngr_neu
                        anzahl = anzahl + 1
                    End If
                End If
            Next
            RibbonPanel4.Text = "Neue oder alte Baugruppe " & Str(ngr_neu) & " mit " & Str(anzahl) & " neuen Triangles wurde erzeugt"
            ' ngrup only grows, so a new number extends the range of in5 rows in use, while
            ' reusing an existing number leaves it unchanged.
            If ngr_neu > ngrup Then ngrup = ngr_neu
            ' Row ngr_neu starts as a copy of row 1 in columns 1 to 6; columns 7 to 9 are rebuilt
            ' below.
            For i = 1 To 6
                in5(ngr_neu, i) = in5(1, i)
            Next
            ' Column 6 is split as red*65536 + green*256 + blue, with Int flooring each quotient,
            ' and then stored again through RGB, which puts red in the low byte. Example: 66051
            ' gives red 1, green 2 and blue 3, and RGB(1, 2, 3) stores 197121. Columns 7 to 9 keep
            ' the three parts.
            rgbint = in5(ngr_neu, 6)
            rrot = Int(rgbint / 65536)
            ggruen = Int((rgbint - 65536 * rrot) / 256)
            bblau = CInt(rgbint - (65536 * rrot + 256 * ggruen))
            in5(ngr_neu, 6) = RGB(rrot, ggruen, bblau)
            in5(ngr_neu, 7) = rrot
            in5(ngr_neu, 8) = ggruen
            in5(ngr_neu, 9) = bblau
            eg.Close()
            eg.Show()
            Render2()

        End If
    End Sub
    ''' <summary>
    ''' Pixel distance from (x1, y1) to (X2, Y2). Points outside the panel return Integer.MaxValue
    ''' so they compare as farthest. Differences are rounded to whole pixels and the root is rounded
    ''' back to Integer: (3, 4) against (0, 0) gives 5. If an error occurs, the function returns 0.
    ''' </summary>
    Private Function ScreenDistance(ByVal x1 As Single, ByVal y1 As Single, X2 As Integer, Y2 As Integer) As Integer
        If x1 < 0 Or y1 < 0 Then Return Integer.MaxValue
        If x1 > RenderPanel.Width Or y1 > RenderPanel.Height Then Return Integer.MaxValue
        On Error GoTo 101
        Dim dx As Integer = x1 - X2
        Dim dy As Integer = y1 - Y2
        Return Math.Sqrt(dx * dx + dy * dy)
101:
    End Function
    Private Function WorldDistance(ByVal vec1 As Vector3, ByVal vec2 As Vector3) As Single
        Dim diff As Vector3 = Vector3.Subtract(vec1, vec2)
        Return Math.Sqrt(diff.X * diff.X + diff.Y * diff.Y + diff.Z * diff.Z)
    End Function


    ''' <summary>
    ''' Takes the light colour from the BackColor of the clicked item, so the sender must be a
    ''' ToolStripMenuItem.
    ''' </summary>
    Private Sub LightColorClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        _Scene.LightColor = item.BackColor
    End Sub


    Private Sub tsbCamLight_Click(ByVal sender As Object, ByVal e As EventArgs)
        Render()


    End Sub

    ''' <summary>
    ''' Reads the six numbers that color_sichern writes, in the same order: three model values, then
    ''' three background values. ChDrive and ChDir make the application folder current, so the bare
    ''' name "color" resolves there. If the file is missing, the values stay as they are, and Val
    ''' gives 0 for a line that is not a number.
    ''' </summary>
    Public Sub color_einlesen()
        Dim pfad As String = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(pfad, 1, 1))
        ChDir(pfad)
        Dim filecolor As String = "color"
        If Dir(filecolor) <> "" Then
            Dim fi1 As New System.IO.FileInfo(filecolor)
            Dim objReader2 As New System.IO.StreamReader(filecolor)
            i1_modell = Val(objReader2.ReadLine())
            i2_modell = Val(objReader2.ReadLine())
            i3_modell = Val(objReader2.ReadLine())

            i1_hintergrund = Val(objReader2.ReadLine())
            i2_hintergrund = Val(objReader2.ReadLine())
            i3_hintergrund = Val(objReader2.ReadLine())
            objReader2.Close()
        End If
    End Sub
    ''' <summary>
    ''' Sets the node and element limits, derives default folders from the parent of the application
    ''' folder, and reads net3ds.ini from the user's ApplicationData folder, where netzwerk_sichern
    ''' writes it.
    ''' </summary>
    Public Sub netzwerk_einladen()
        ' means_version is fixed at 5 here, so only the third branch runs and the limits come from
        ' din8zulaessig and in7zulaessig.
        means_version = 5
        If means_version = 2 Then
            nmin_zul = 90000
            nmi_zul = 90000
        End If
        If means_version = 3 Then
            nmin_zul = 100000
            nmi_zul = 150000
        End If
        If means_version = 5 Then
            nmin_zul = din8zulaessig
            nmi_zul = in7zulaessig
        End If
        Dim pfad As String = System.AppDomain.CurrentDomain.BaseDirectory
        Dim n, laenge As Integer
        ChDrive(Mid(pfad, 1, 1))
        ChDir(pfad)
        netzwerk_path = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
          & "\net3ds.ini"

        ' BaseDirectory ends with a backslash (a slash under Mono on Linux), so the search starts
        ' before it and cuts back to the parent folder. C:\App\bin\ becomes C:\App.
        laenge = Len(pfad) - 1
        For n = laenge To 1 Step -1
            If Mid(pfad, n, 1) = "\" Or Mid(pfad, n, 1) = "/" Then Exit For
        Next
        pfad = Mid(pfad, 1, n - 1)
        ' Without net3ds.ini, every folder is a subfolder of the parent folder found above.
        If Dir(netzwerk_path) = "" Then
            meansstruktur = pfad & "\MUP\"
            meansprinter = pfad & "\MUP\"
            meansstl = pfad & "\STL\"
            meansdxf = pfad & "\DXF\"
            meansstep = pfad & "\STEP\"
            means3ds = pfad & "\3DS\"
            meansanimation = pfad & "\Animationen\"
            meansobj = pfad & "\OBJ\"
        Else
            Dim fi3 As New System.IO.FileInfo(netzwerk_path)
            Dim objReader3 As New System.IO.StreamReader(netzwerk_path)
            ' The seven folder lines are read in the order netzwerk_sichern writes them, and then
            ' trimmed of spaces.
            meansstruktur = objReader3.ReadLine()
            meansprinter = objReader3.ReadLine()
            meansstl = objReader3.ReadLine()
            meansdxf = objReader3.ReadLine()
            meansstep = objReader3.ReadLine()
            means3ds = objReader3.ReadLine()
            meansobj = objReader3.ReadLine()
            meansstruktur = Trim(meansstruktur)
            meansprinter = Trim(meansprinter)
            meansstl = Trim(meansstl)
            meansdxf = Trim(meansdxf)
            meansstep = Trim(meansstep)
            means3ds = Trim(means3ds)
            meansobj = Trim(meansobj)
            ' The animation folder is not stored in the file and always comes from the parent
            ' folder.
            meansanimation = pfad & "\Animationen\"
            ' This line holds the value that netzwerk_sichern writes as 0.001.
            wert = objReader3.ReadLine()
            ' If the count line cannot be read or converted, the handler at 121 falls back to
            ' three entries.
            On Error GoTo 121
            meintrag = objReader3.ReadLine()
            GoTo 122
121:
            meintrag = 3
122:
            ' A negative count ends as zero: Math.Abs makes it positive and the next line resets
            ' any positive value, so no names are read.
            If meintrag < 0 Then
                meintrag = Math.Abs(meintrag)
                If meintrag > 0 Then meintrag = 0
            End If
            For n = 1 To meintrag
                meineintrag(n) = objReader3.ReadLine()
            Next
            ' Entries are shown newest first, since netzwerk_sichern appends the latest file at
            ' the end. With three entries, label 1 shows entry 3 and label 3 shows entry 1. Only
            ' the first five positions have labels, and label 1's text also goes into
            ' RibbonComboBox2.
            For n = 1 To meintrag

                laenge = meintrag - n + 1
                If n = 1 Then RibbonComboBox2.TextBoxText = " 1.   " & meineintrag(laenge)
                If n = 1 Then RibbonLabel5.Text = " 1.   " & meineintrag(laenge)
                If n = 2 Then RibbonLabel6.Text = " 2.   " & meineintrag(laenge)
                If n = 3 Then RibbonLabel7.Text = " 3.   " & meineintrag(laenge)
                If n = 4 Then RibbonLabel8.Text = " 4.   " & meineintrag(laenge)
                If n = 5 Then RibbonLabel9.Text = " 5.   " & meineintrag(laenge)

            Next
            On Error GoTo 123
            GoTo 123
123:        objReader3.Close()
        End If

    End Sub
    ''' <summary>
    ''' Rewrites net3ds.ini in the layout netzwerk_einladen reads: seven folders, the 0.001 line,
    ''' the entry count and the names. If the writer cannot be created, a message is shown and
    ''' nothing is written.
    ''' </summary>
    Public Sub netzwerk_sichern()
        Dim i As Integer
        On Error GoTo 111
        Dim fi3 As New System.IO.FileInfo(netzwerk_path)
        Dim fs3 As New System.IO.StreamWriter(netzwerk_path)
        GoTo 112
111:    MsgBox("path failed")
        Exit Sub
112:
        fs3.WriteLine(meansstruktur)
        fs3.WriteLine(meansprinter)
        fs3.WriteLine(meansstl)
        fs3.WriteLine(meansdxf)
        fs3.WriteLine(meansstep)
        fs3.WriteLine(means3ds)
        fs3.WriteLine(meansobj)
        fs3.WriteLine("0.001")
        ' With neck at zero, the recent-file list is written back unchanged.
        If neck = 0 Then GoTo 113
        ' With five entries and a file not yet listed, the oldest one is dropped, so at most five
        ' are kept.
        If meintrag = 5 AndAlso Not eintrag_vorhanden() Then
            meintrag = 4
            For i = 1 To 4
                meineintrag(i) = meineintrag(i + 1)
            Next
        End If
        If meintrag < 5 And meintrag >= 0 Then

            Dim e1, e2, e3, e4, j, namlen As Integer

            ' A name counts as listed when it matches an entry after each string skips as many
            ' leading characters as it has spaces before its last character. e1, the length of the
            ' newest entry, bounds the scan and comparison of every entry. Example: "a b.stp" has
            ' one space, so its comparison starts at character 2.
            namlen = Len(meansdatei)
            e1 = Len(meineintrag(meintrag))
            e2 = 0
            For i = 1 To namlen - 1
                If Mid(meansdatei, i, 1) = " " Then e2 = e2 + 1
            Next
            e3 = 0
            For j = 1 To meintrag

                e4 = 0
                For i = 1 To e1 - 1
                    If Mid(meineintrag(j), i, 1) = " " Then e4 = e4 + 1
                Next

                If Mid(meansdatei, e2 + 1, namlen) = Mid(meineintrag(j), e4 + 1, e1) Then e3 = 1
            Next
            ' An unlisted name is appended, so the file just used is last.
            If e3 = 0 Then
                meintrag = meintrag + 1
                meineintrag(meintrag) = meansdatei
            End If
        End If
        If meintrag = 0 Then
            meintrag = 1
            meineintrag(meintrag) = meansdatei
        End If
113:

        fs3.WriteLine(meintrag)
        If meintrag > 0 Then
            For i = 1 To meintrag
                fs3.WriteLine(meineintrag(i))
            Next
        End If

        fs3.Close()
    End Sub
    ''' <summary>
    ''' Returns True when meansdatei matches a stored entry once leading and trailing spaces are
    ''' ignored; netzwerk_sichern uses this to decide whether the oldest entry is dropped.
    ''' </summary>
    Private Function eintrag_vorhanden() As Boolean
        Dim j As Integer
        For j = 1 To meintrag
            If Trim(meineintrag(j)) = Trim(meansdatei) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Writes the six colour values to "color" in the application folder, in the order
    ''' color_einlesen reads them. Str puts a space before non-negative numbers, which Val skips
    ''' when reading back.
    ''' </summary>
    Public Sub color_sichern()

        Dim pfad As String = System.AppDomain.CurrentDomain.BaseDirectory
        ChDrive(Mid(pfad, 1, 1))
        ChDir(pfad)
        Dim filecolor As String = "color"
        Dim s As System.IO.FileInfo
        s = New System.IO.FileInfo(filecolor)

        Dim objWriter1 As New System.IO.StreamWriter(filecolor)

        objWriter1.WriteLine(Str(i1_modell))
        objWriter1.WriteLine(Str(i2_modell))
        objWriter1.WriteLine(Str(i3_modell))

        objWriter1.WriteLine(Str(i1_hintergrund))
        objWriter1.WriteLine(Str(i2_hintergrund))
        objWriter1.WriteLine(Str(i3_hintergrund))

        objWriter1.Close()

    End Sub
    Private Sub RibbonButton20_Click(sender As Object, e As EventArgs) Handles RibbonButton20.Click
        texteingabe.Show()
    End Sub
    Private Sub RibbonButton12_Click(sender As Object, e As EventArgs) Handles RibbonButton12.Click
        step2stl_umwandeln = 0
        import.Show()
    End Sub
    Private Sub RibbonButton14_Click(sender As Object, e As EventArgs) Handles RibbonButton14.Click
        sichern_.sichern()
        Render()
    End Sub
    Private Sub Ribbonlabel2_Click(sender As Object, e As EventArgs) Handles RibbonLabel2.Click
        ' Opens datei_name in editor.exe, quoted so a path with spaces stays one argument. Dir
        ' checks the current folder, which color_einlesen and netzwerk_einladen set to the
        ' application folder.
        Dim p As New System.Diagnostics.Process()
        With p.StartInfo
            .FileName = "editor.exe"
            .Arguments = """" & datei_name & """"
            .UseShellExecute = True
            .Verb = "open"
        End With

        If Dir("editor.exe") <> "" Then
            p.Start()
        Else
            MsgBox("Editor.exe oder Datei nicht gefunden: " & datei_name)
        End If
    End Sub
    Private Sub RibbonButton5_Click(sender As Object, e As EventArgs) Handles RibbonButton5.Click
        ' The recent-file list is saved first, because End then stops the process immediately.
        netzwerk_sichern()
        Application.Exit()
        End
    End Sub
    ''' <summary>
    ''' Checkboxes 3, 4 and 5 act as one choice. A box found unchecked becomes the only checked one,
    ''' and a checked box stays as it is. The view is redrawn in either case.
    ''' </summary>
    Private Sub RibbonCheckbox3_Click(sender As Object, e As EventArgs) Handles RibbonCheckBox3.Click
        If RibbonCheckBox3.Checked = False Then
            RibbonCheckBox3.Checked = True
            RibbonCheckBox4.Checked = False
            RibbonCheckBox5.Checked = False
        End If
        Render2()
    End Sub
    Private Sub RibbonCheckbox4_Click(sender As Object, e As EventArgs) Handles RibbonCheckBox4.Click
        If RibbonCheckBox4.Checked = False Then
            RibbonCheckBox4.Checked = True
            RibbonCheckBox3.Checked = False
            RibbonCheckBox5.Checked = False
        End If
        Render2()
    End Sub
    Private Sub Ribbonbutton26_Click(sender As Object, e As EventArgs) Handles RibbonButton26.Click
        baugruppen_modus_aktivieren()
    End Sub
    Private Sub Ribbonbutton25_Click(sender As Object, e As EventArgs) Handles RibbonButton25.Click
        edge_modus_aktivieren()
    End Sub
    Private Sub Ribbonbuton24_Click(sender As Object, e As EventArgs) Handles RibbonButton24.Click
        knoten_modus_aktivieren()
        eg.Close()
        knotenmodus.Show()
    End Sub
    ''' <summary>
    ''' Each mode routine here sets exactly one of flaechen_modus, knoten_modus and eg_modus to 1
    ''' before redrawing.
    ''' </summary>
    Public Sub knoten_modus_aktivieren()
        flaechen_modus = 0
        knoten_modus = 1
        eg_modus = 0
        Render2()
    End Sub
    Private Sub RibbonCheckbox9_Click(sender As Object, e As EventArgs)
        baugruppen_modus_aktivieren()
    End Sub
    ''' <summary>
    ''' If edge mode is active, this undoes what edge_modus_aktivieren did. le and column 4 of in7
    ''' swap back, ngrup becomes the largest restored value, and in5 rows 1 to ngrup are copied back
    ''' from in55. Any error skips the rest of that restore but still switches to part mode.
    ''' </summary>
    Public Sub baugruppen_modus_aktivieren()
        On Error GoTo 111
        Dim i, i1, i2 As Integer

        If edge_modus_an = 1 Then
            edge_modus_an = 0
            For i = 1 To nel
                i1 = le(i)
                le(i) = in7(i, 4)
                in7(i, 4) = i1
            Next
            ngrup = 0
            For i = 1 To nel
                If le(i) > ngrup Then ngrup = le(i)
            Next
            For i = 1 To ngrup
                For i2 = 1 To 9
                    in5(i, i2) = in55(i, i2)
                Next
            Next
        End If
111:
        flaechen_modus = 0
        knoten_modus = 0
        eg_modus = 1
        ToolStripStatusLabel1.Text = "Part-Modus"

        eg.Close()
        eg.Show()
        Render2()

    End Sub
    ''' <summary>
    ''' Runs its main work only when not already in edge mode. It moves each face's number from in7
    ''' column 4 into le and keeps the old value in column 4. It then saves in5 into in55 and gives
    ''' each new row the colour of the row its face used before.
    ''' </summary>
    Public Sub edge_modus_aktivieren()
        Dim i, i1, i2, i3, i5, i6 As Integer

        If edge_modus_an <> 1 Then

            ' If the first and last faces have column 4 equal to their first node, column 4 is
            ' filled with the face number, so each face gets its own number: face 7 gets 7.
            If in7(1, 1) = in7(1, 4) And in7(nfla, 1) = in7(nfla, 4) Then
                For i5 = 1 To nfla
                    in7(i5, 4) = i5
                Next
            End If
            edge_modus_an = 1
            For i = 1 To nfla
                i1 = le(i)
                le(i) = in7(i, 4)
                in7(i, 4) = i1
            Next
            ' The copy is made before ngrup is recomputed, since in55 is sized by the old count
            ' and filled up to it.
            ReDim in55(ngrup, 9)
            For i5 = 1 To ngrup
                For i6 = 1 To 9
                    in55(i5, i6) = in5(i5, i6)
                Next
            Next
            ngrup = 0
            For i = 1 To nel
                If le(i) > ngrup Then ngrup = le(i)
            Next
            ' Columns 6 to 9 (the RGB value and its red, green and blue parts) go from the face's
            ' old row in in55 to its new row in in5. When several faces share a new row, the last
            ' face sets its colour.
            For i = 1 To nfla
                i3 = in7(i, 4)
                i2 = le(i)

                in5(i2, 7) = in55(i3, 7)
                in5(i2, 8) = in55(i3, 8)
                in5(i2, 9) = in55(i3, 9)
                in5(i2, 6) = in55(i3, 6)

            Next
        End If
        flaechen_modus = 0
        knoten_modus = 0
        eg_modus = 1
        ToolStripStatusLabel1.Text = "Edge-Modus"

        eg.Close()
        eg.Show()
        Render2()
    End Sub
    ''' <summary>
    ''' Triangle mode: this is the only handler here that sets flaechen_modus.
    ''' </summary>
    Private Sub Ribbonlabel35_Click(sender As Object, e As EventArgs) Handles RibbonLabel35.Click
        flaechen_modus = 1
        knoten_modus = 0
        eg_modus = 0
        ToolStripStatusLabel1.Text = "Triangle-Modus"
        Render2()
    End Sub
    Private Sub RibbonCheckbox5_Click(sender As Object, e As EventArgs) Handles RibbonCheckBox5.Click
        If RibbonCheckBox5.Checked = False Then
            RibbonCheckBox5.Checked = True
            RibbonCheckBox3.Checked = False
            RibbonCheckBox4.Checked = False
        End If
        Render2()
    End Sub
    ''' <summary>
    ''' Inverts the state the box shows when the handler runs, then redraws.
    ''' </summary>
    Private Sub RibbonCheckbox6_Click(sender As Object, e As EventArgs) Handles RibbonCheckBox6.Click
        If RibbonCheckBox6.Checked = False Then
            RibbonCheckBox6.Checked = True
        Else
            RibbonCheckBox6.Checked = False
        End If
        Render2()

    End Sub
    Private Sub RibbonButton18_Click(sender As Object, e As EventArgs) Handles RibbonButton18.Click
        pfade.Show()
        Render()

    End Sub
    Private Sub RibbonButton8_Click(sender As Object, e As EventArgs) Handles RibbonButton8.Click
        dxf_save.Show()
        Render()

    End Sub
    Private Sub Ribbonlabel5_Click(sender As Object, e As EventArgs) Handles RibbonLabel5.Click
        ' Starting at character 7 removes the six-character rank prefix (" 1.   ") that
        ' netzwerk_einladen puts before each name.
        datei_name = Mid(RibbonLabel5.Text, 7, Len(RibbonLabel5.Text))
        wert_2 = 1

        ' A label text of six characters or fewer yields an empty name, so such a label loads
        ' nothing.
        If datei_name = "" Then Exit Sub
        sichern_.einladen()

    End Sub
    Private Sub Ribbonlabel6_Click(sender As Object, e As EventArgs) Handles RibbonLabel6.Click
        datei_name = Mid(RibbonLabel6.Text, 7, Len(RibbonLabel6.Text))
        wert_2 = 1

        If datei_name = "" Then Exit Sub
        sichern_.einladen()

    End Sub
    Private Sub Ribbonlabel7_Click(sender As Object, e As EventArgs) Handles RibbonLabel7.Click
        datei_name = Mid(RibbonLabel7.Text, 7, Len(RibbonLabel7.Text))
        wert_2 = 1

        If datei_name = "" Then Exit Sub
        sichern_.einladen()

    End Sub
    Private Sub Ribbonlabel8_Click(sender As Object, e As EventArgs) Handles RibbonLabel8.Click
        datei_name = Mid(RibbonLabel8.Text, 7, Len(RibbonLabel8.Text))
        wert_2 = 1

        If datei_name = "" Then Exit Sub
        sichern_.einladen()
    End Sub
    Private Sub Ribbonlabel9_Click(sender As Object, e As EventArgs) Handles RibbonLabel9.Click
        datei_name = Mid(RibbonLabel9.Text, 7, Len(RibbonLabel9.Text))
        wert_2 = 1

        If datei_name = "" Then Exit Sub
        sichern_.einladen()
    End Sub
End Class
