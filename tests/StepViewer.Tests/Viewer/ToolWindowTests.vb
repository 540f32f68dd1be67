Imports System.Reflection
Imports System.Windows.Forms
Imports M = StepViewer.Module1

''' <summary>
''' The viewer's tool windows through their own handlers, on the two-triangle model
''' ViewerKit.Mup (nodes 0/0/0, 10/0/0, 0/20/0, 10/20/-5; triangle 1-2-3 in part 1, triangle
''' 2-4-3 in the hidden part 2), the cuts and node checks on a three-part grid (GitterLaden): the
''' six new windows and the existing ones they work with.
''' </summary>
Public Class ToolWindowTests
    Private ReadOnly dir As String = Einrichten()

    ''' <summary>
    ''' Module1 keeps these counters and modes in shared fields that outlive a test, so they are
    ''' zeroed to keep an earlier test's animations, markups, cut or edge mode out of this one.
    ''' </summary>
    Public Sub New()
        M.anzahl_animationen = 0
        M.markup_anzahl = 0
        M.reduce_modell = 0
        M.neck_sim = 0
        M.kantenmodell_modus = 0
        M.edge_modus_an = 0
    End Sub

    Private Function ModellLaden(Optional xe As Single = 0) As String
        ' Set before loading, because the tests read real coordinates as din8 plus xe_z. An offset
        ' of 100 therefore shows whether a window adds it back. Returns the path of teil.mup.
        M.xe_z = xe
        Return MupLaden(dir)
    End Function

    ' A model of our own: 6 x 3 nodes 10 apart (x 0..50, y 0..20), two triangles a cell, row by
    ' row; part 1 x 0..10, part 2 x 10..30, part 3 x 30..50 (18 nodes, 20 triangles).
    Private Sub GitterLaden()
        ' The header follows ViewerKit.Mup's layout, with the same placeholder "x" lines between
        ' the counts and the table.
        Dim t = "$NGR" & vbLf & "ANZAHL ELEMENTE: 20" & vbLf & "ANZAHL ELEMENTGRUPPEN: 3" & vbLf & "x" & vbLf & "x" & vbLf
        For g = 1 To 3
            ' There is one group line per part, padded to Mup's columns. The colour field is 255 *
            ' g, giving 255, 510 and 765.
            t &= String.Format("{0,6}     6     3    1SHEL3        ISOTROP         {1,19}", g, 255 * g) & vbLf
        Next
        t &= "$EKN" & vbLf & "x" & vbLf & "x" & vbLf
        For c = 0 To 9
            ' a is the first node of cell c. Cells 0 to 4 lie in row 0 (a = 1..5) and cells 5 to 9
            ' in row 1 (a = 7..11); for c = 6, a = 6 + 1 + 1 = 8.
            Dim a = (c \ 5) * 6 + c Mod 5 + 1
            ' Element 2c+1 takes a, a+1, a+6 and element 2c+2 takes a+1, a+7, a+6. (c Mod 5 + 1) \
            ' 2 + 1 maps columns 0 to 4 to parts 1, 2, 2, 3, 3. For c = 1 (a = 2), triangle 3 is
            ' 2-3-8 and triangle 4 is 3-9-8.
            t &= String.Format("{0,6}{1,4} {2,6} {3,6} {4,6}" & vbLf & "{5,6}{1,4} {3,6} {6,6} {4,6}" & vbLf, 2 * c + 1, (c Mod 5 + 1) \ 2 + 1, a, a + 1, a + 6, 2 * c + 2, a + 7)
        Next
        t &= "$COOR" & vbLf & "ANZAHL GESAMTKNOTEN:  18" & vbLf & "x" & vbLf & "x" & vbLf & "x" & vbLf
        For n = 0 To 17
            ' Node n+1 sits at x = (n Mod 6) * 10 and y = (n \ 6) * 10, so node 8 (n = 7) is at
            ' 10/10.
            t &= String.Format("{0,16}{1,14} {2,14} {3,14}", n + 1, (n Mod 6) * 10, (n \ 6) * 10, 0) & vbLf
        Next
        File.WriteAllText(Path.Combine(dir, "gitter.mup"), t & "-ENDE-" & vbLf)
        Laden(Path.Combine(dir, "gitter.mup"))
    End Sub

    ' A control of a form that both programs name alike (Form3), by reflection.
    Private Shared Function Teil(form As Object, name As String) As Object
        ' The control is read as a property of the runtime type and returned as Object, so the
        ' callers' .Text and .PerformClick are late-bound.
        Return form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(form)
    End Function
    Private Shared Sub Privat(ziel As Object, name As String)
        ' Calls a private (sender, e) handler directly. The tests use it to run Timer5_Tick_1 one
        ' tick at a time while the timer itself is switched off.
        ziel.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ziel, {Nothing, EventArgs.Empty})
    End Sub

    ' Runs act, answering its colour dialog with the given colour.
    Private Shared Sub MitFarbe(farbe As Drawing.Color, act As Action)
        ' MitMeldungen passes every open window that is not a message box here on each 50 ms tick,
        ' so anything but a colour dialog is skipped. Clicking the dialog's own OK button ends it
        ' as a user's choice would.
        MitMeldungen(act, Sub(dlg)
                              If Not TypeOf dlg Is ColorDialog Then Exit Sub
                              CType(dlg, ColorDialog).Color = farbe
                              CType(GetType(ColorDialog).GetField("okButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), Button).PerformClick()
                          End Sub)
    End Sub

    <Fact>
    Public Sub Parts_ListsGroups_ColoursPicksAndHidesOne_AllInPartOne()
        ModellLaden()
        Klick(F1.RibbonButton13)
        Dim eg = CType(Std("eg"), StepViewer.eg)
        Assert.Equal(2, eg.ListView2.Items.Count)
        ' Part 2 is Mup's hidden group, so only the first row is ticked.
        Assert.Equal({True, False}, {eg.ListView2.Items(0).Checked, eg.ListView2.Items(1).Checked})
        Assert.Equal(Drawing.Color.FromArgb(255, 255, 0).ToArgb(), eg.ListView2.Items(0).SubItems(1).BackColor.ToArgb())
        ' Part 1 green (Colour), then part 2 picked: part 1 is drawn green.
        eg.ListView2.Items(0).Selected = True
        MitFarbe(Drawing.Color.FromArgb(0, 255, 0), Sub() eg.Button2.PerformClick())
        ' Row 1 of in5 holds the picked colour both as one RGB value (column 6) and as its three
        ' components (columns 7 to 9).
        Assert.Equal({RGB(0, 255, 0), 0, 255, 0}, {M.in5(1, 6), M.in5(1, 7), M.in5(1, 8), M.in5(1, 9)})
        Assert.Equal(Drawing.Color.FromArgb(0, 255, 0).ToArgb(), eg.ListView2.Items(0).SubItems(1).BackColor.ToArgb())
        eg.ListView2.Items(1).Selected = True
        ' Selecting a row makes that part the current one, and both eg_ngr and TextBox1 take its
        ' number.
        Assert.Equal(2, M.eg_ngr)
        Assert.Equal(" 2", eg.TextBox1.Text)
        Assert.Equal("0,1,0", Farbe(1))
        ' Create/Change Parts, "all elements in part 1": the window lists part 1 alone, both triangles drawn green.
        eg.Button1.PerformClick()
        CType(Std("eg2"), StepViewer.eg2).Button3.PerformClick()
        ' The eg window is fetched again after eg2's action. Triangle 2, now in part 1, is drawn
        ' in part 1's green.
        eg = CType(Std("eg"), StepViewer.eg)
        Assert.Equal(1, eg.ListView2.Items.Count)
        Assert.Equal("0,1,0", Farbe(2))
        ' Unticking the only row marks part 1 hidden with -1 in in5(1, 4).
        eg.ListView2.Items(0).Checked = False
        Assert.Equal(-1, M.in5(1, 4))
        eg.Close()
    End Sub

    <Fact>
    Public Sub Dimensions_ShowLengthWidthHeightAndRealLimits()
        ' With xe 100 the stored x values are shifted, so extents of 10, 20 and 5 and an x range
        ' of 0 .. 10 show that the offset is added back. z runs from node 4's -5 to 0.
        ModellLaden(100)
        Klick(F1.RibbonLabel65)
        Dim ab = CType(Std("abmessungen"), StepViewer.abmessungen)
        Assert.Equal({" 10", " 20", " 5"}, {ab.Label4.Text, ab.Label5.Text, ab.Label6.Text})
        Assert.Equal(" 0 .. 10", ab.Label7.Text)
        Assert.Equal("-5 .. 0", ab.Label9.Text)
        ab.Close()
    End Sub

    <Fact>
    Public Sub CoordinateCuts_CutThenOutsideNodesThenPartsAndEdgesBringTheModelBack()
        GitterLaden()
        Klick(F1.RibbonButton24)
        Dim kn = CType(Std("knotenmodus"), StepViewer.knotenmodus)
        kn.Button4.PerformClick()
        Dim cut As Object = Std("Form3")
        ' The corners of a face; the cut keeps faces 1-4 and 11-14.
        Dim ecken As Func(Of Integer, String) = Function(f) String.Join(" ", From k In {1, 2, 3} From a In {1, 2} Select M.din8(M.kfl(f, k), a))
        ' ecken lists x and y of a face's three nodes through kfl and din8. It is taken before the
        ' cut, since the cut renumbers faces. Faces 1-4 and 11-14 are cells 0, 1, 5 and 6, the
        ' ones with x at most 20.
        Dim behalten = {1, 2, 3, 4, 11, 12, 13, 14}.Select(ecken).ToArray()
        Assert.Equal({" 0", " 50"}, {Teil(cut, "TextBox1").Text, Teil(cut, "TextBox2").Text})
        Teil(cut, "TextBox2").Text = "20"
        Teil(cut, "Button1").PerformClick()
        ' Keeping x 0..20 leaves 3 columns by 3 rows, that is 9 nodes and 8 faces, and sets
        ' reduce_modell.
        Assert.Equal({9, 8, 1}, {M.neck, M.nfla, M.reduce_modell})
        ' The kept faces are renumbered 1 to 8 in their old order, with the same corners.
        Assert.Equal(behalten, Enumerable.Range(1, 8).Select(ecken))
        ' Groups follow the cells: cell 0 is in part 1 and cell 1 in part 2, in both rows.
        Assert.Equal({1, 1, 2, 2, 1, 1, 2, 2}, M.le.Skip(1).Take(8))
        kn.Button1.PerformClick()
        ' The outline of the 2 x 2 cell block is 8 segments of length 10.
        Assert.Equal(8, M.nelka)
        ' DXF export with the edge lines preselected and the edge model picked instead: the 8 lines and the faces' 24 outlines.
        Dim ex = CType(Std("dxf_save"), StepViewer.dxf_save)
        ex.Show()
        ex.Button1.PerformClick()
        ex.RadioButton2.Checked = True
        MitDatei(dir & "/kanten.dxf", Sub() ex.Button1.PerformClick())
        Assert.Equal(32, File.ReadAllLines(Path.Combine(dir, "kanten.dxf")).Count(Function(z) z = "LINE"))
        kn.Button2.PerformClick()
        Dim sa = CType(Std("sauber"), StepViewer.sauber)
        sa.TextBox1.Text = "100"
        ' At tolerance 100 every node is bad; 9 nodes * 0.8 gives the 7.2 in the message, and
        ' nothing is merged.
        Assert.Equal({"Model has more than  7.2 bad Nodes!"}, MitMeldungen(Sub() sa.Button2.PerformClick()))
        ' A node moved onto its neighbour collapses a face; a second check keeps the count.
        M.din8(M.kfl(1, 2), 1) = M.din8(M.kfl(1, 1), 1) : M.din8(M.kfl(1, 2), 2) = M.din8(M.kfl(1, 1), 2)
        sa.TextBox1.Text = "0.000001"
        sa.Button2.PerformClick()
        sa.Button2.PerformClick()
        Assert.Equal({7, 7}, {M.nfla, M.nel})
        sa.Close()
        kn.Button5.PerformClick()
        ' Button5 brings back the whole grid and clears the edge lines and outside mode.
        Assert.Equal({18, 20, 20, 0, 0}, {M.neck, M.nfla, M.nel, M.nelka, M.outside_modus})
        Assert.Equal({2, 1}, {M.le(5), M.le(11)})
        ' Face 20 is cell 9 (a = 11), so its nodes are 12, 18 and 17, as GitterLaden wrote them.
        Assert.Equal({12, 18, 17}, {M.kfl(20, 1), M.kfl(20, 2), M.kfl(20, 3)})
        ' The cut faces stay marked in le_ngr; cleared for the tests that follow.
        Array.Clear(M.le_ngr, 0, M.le_ngr.Length)
        cut.Close()
        kn.Close()
    End Sub

    ' Part 1 turns 90 degrees a tick about z through the pivot 0/0/0, at most 90.
    Private Function AnimationDefinieren() As StepViewer.animation_drehen
        Klick(F1.RibbonLabel12)
        Dim an = CType(Std("animation_drehen"), StepViewer.animation_drehen)
        an.TextBox1.Text = "1"
        an.RadioButton1.Checked = True
        an.RadioButton5.Checked = True
        an.TextBox2.Text = "1"
        an.TextBox3.Text = "90"
        an.TextBox4.Text = "0"
        an.TextBox5.Text = "90"
        an.TextBox6.Text = "0"
        an.TextBox7.Text = "0" : an.TextBox8.Text = "0" : an.TextBox9.Text = "0"
        ' Button1 stores the fields filled above as the animation read from animations_felder and
        ' ibe_ani.
        an.Button1.PerformClick()
        Return an
    End Function

    <Fact>
    Public Sub Animation_DefinedStartedSteppedByTimer5_QuitRestores()
        ModellLaden()
        Dim an = AnimationDefinieren()
        Assert.Equal(1, M.anzahl_animationen)
        Assert.Equal({"1", "3", "90", "90", "1"}, {M.animations_felder(3, 1), M.animations_felder(4, 1), M.animations_felder(6, 1), M.animations_felder(10, 1), M.animations_felder(11, 1)})
        Assert.Equal({1, 1, 1, 0}, {M.ibe_ani(1, 1), M.ibe_ani(2, 1), M.ibe_ani(3, 1), M.ibe_ani(4, 1)})
        Klick(F1.RibbonLabel76)
        Assert.True(F1.Timer5.Enabled)
        F1.Timer5.Enabled = False
        ' One tick turns node 2 from 10/0/0 by 90 degrees about z to 0/10. The check uses 4
        ' decimals because the turn goes through floating-point trigonometry.
        Privat(F1, "Timer5_Tick_1")
        Assert.Equal(0.0F, M.din8(2, 1), 4)
        Assert.Equal(10.0F, M.din8(2, 2), 4)
        ' Node 4 lies only in triangle 2 of the hidden part 2, so the turn leaves it at z -5.
        Assert.Equal(-5.0F, M.din8(4, 3))
        Privat(F1, "Timer5_Tick_1")
        ' The limit of 90 is reached after the first tick, so the second tick leaves node 2 in
        ' place.
        Assert.Equal(10.0F, M.din8(2, 2), 4)
        Klick(F1.RibbonLabel75)
        ' Stopping puts node 2 back at 10/0.
        Assert.Equal({10.0F, 0.0F}, {M.din8(2, 1), M.din8(2, 2)})
        Assert.False(F1.Timer5.Enabled)

        ' Moved along x by -5 a tick, at most 20 away: three ticks move it by 15.
        an.RadioButton2.Checked = True
        an.RadioButton3.Checked = True
        an.TextBox3.Text = "-5"
        an.TextBox5.Text = "20"
        an.Button1.PerformClick()
        Klick(F1.RibbonLabel76)
        F1.Timer5.Enabled = False
        For t = 1 To 3
            Privat(F1, "Timer5_Tick_1")
        Next
        ' Node 2 starts at x 10, and 10 - 15 gives -5.
        Assert.Equal(-5.0F, M.din8(2, 1), 4)
        Klick(F1.RibbonLabel75)
        an.Close()
    End Sub

    <Fact>
    Public Sub Animation_SavedLoadedSelectedAndStarted()
        Dim modell = ModellLaden()
        AnimationDefinieren().Close()
        Dim ac = CType(Std("animation_controller"), StepViewer.animation_controller)
        Dim ani = Path.Combine(dir, "dreh.ani")
        MitDatei(ani, Sub() Klick(F1.RibbonLabel74))
        Dim zeilen = File.ReadAllLines(ani)
        Assert.Equal({" 1", "1", "0", "1", "3"}, zeilen.Skip(1).Take(5).ToArray())
        Assert.Equal({"N", "0", "0"}, zeilen.Skip(15).ToArray())
        ' Both are cleared so the load must restore them. neck back at 4 shows that loading the
        ' .ani brings the model back too.
        M.anzahl_animationen = 0
        M.neck = 0
        MitDatei(ani, Sub() Klick(F1.RibbonLabel73))
        Assert.Equal({1, 4}, {M.anzahl_animationen, M.neck})
        Assert.Equal("90", M.animations_felder(6, 1))
        Klick(F1.RibbonLabel77)
        Assert.Equal(1, ac.ListView2.Items.Count)
        Klick(F1.RibbonLabel76)
        F1.Timer5.Enabled = False
        ' Switched off in Select (box unticked, row clicked), Timer5 leaves part 1; on again, it turns it.
        For Each an In {False, True}
            Dim zeile = ac.ListView2.Items(0)
            Assert.Equal(Not an, zeile.Checked)
            zeile.Checked = an
            zeile.Selected = True
            ' Raises the list's MouseClick at a point inside the row, as a user's click would, so
            ' the controller acts on the selected row's tick state.
            GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ac.ListView2, {New MouseEventArgs(MouseButtons.Left, 1, zeile.Bounds.X + 20, zeile.Bounds.Y + 3, 0)})
            Privat(F1, "Timer5_Tick_1")
            ' Unticked, node 2 stays at y 0; ticked, one tick turns it to y 10.
            Assert.Equal(If(an, 10.0F, 0F), M.din8(2, 2), 4)
        Next
        Klick(F1.RibbonLabel75)
        ac.Close()
    End Sub

    <Fact>
    Public Sub TextMarkup_AddedAtTheCursorAndSavedWithTheModel()
        ModellLaden()
        Assert.Contains(F1.RibbonButton20, F1.RibbonPanel4.Items)
        Klick(F1.RibbonButton20)
        Dim te = CType(Std("texteingabe"), StepViewer.texteingabe)
        Assert.Equal(1, M.textbox_eingabe_geoeffnet)
        ' The cursor position normally fills these labels, so the test writes them directly.
        te.Label9.Text = "X:  120"
        te.Label8.Text = "Y:  45"
        te.TextBox1.Text = "Bohrung"
        te.ComboBox1.SelectedItem = "red"
        te.Button1.PerformClick()
        Assert.Equal({1, 1}, {M.markup_anzahl, M.markup_erstellen})
        Assert.Equal({"Bohrung", "120", "45", "red"}, {M.markup_felder(1, 1), M.markup_felder(2, 1), M.markup_felder(3, 1), M.markup_felder(4, 1)})
        te.Close()
        Assert.Equal(0, M.textbox_eingabe_geoeffnet)
        M.meansdatei = dir & "\markup.mup"
        Klick(F1.RibbonButton14)
        Dim zeilen = File.ReadAllLines(Path.Combine(dir, "markup.mup")).ToList()
        Dim i = zeilen.IndexOf("$MARKUP")
        Assert.True(i > 0)
        ' After $MARKUP one line is skipped, then text, x, y and colour follow, one line each.
        Assert.Equal({"Bohrung", "120", "45", "red"}, zeilen.Skip(i + 2).Take(4).ToArray())
    End Sub

    <Fact>
    Public Sub Pathes_EditedFoldersAreSavedInNet3dsIni()
        Klick(F1.RibbonButton18)
        Dim pf = CType(Std("pfade"), StepViewer.pfade)
        pf.TextBox2.Text = dir & "\stl"
        pf.Button1.PerformClick()
        ' The edited folder gains a closing backslash. It is saved as the third line of
        ' net3ds.ini, the file Einrichten set as netzwerk_path.
        Assert.Equal(dir & "\stl\", M.meansstl)
        Assert.Equal(M.meansstl, File.ReadAllLines(Path.Combine(dir, "net3ds.ini"))(2))
    End Sub

    <Fact>
    Public Sub CheckNodes_Mode_OutsideNodesOnlyOnACutModel()
        ModellLaden()
        Klick(F1.RibbonButton24)
        Dim kn = CType(Std("knotenmodus"), StepViewer.knotenmodus)
        Assert.True(kn.Visible)
        Assert.Equal({1, 0}, {M.knoten_modus, M.eg_modus})
        Dim meldungen = MitMeldungen(Sub() kn.Button1.PerformClick())
        ' Without a cut (reduce_modell 0) the outside-node check refuses and asks for the model to
        ' be reduced.
        Assert.Contains(meldungen, Function(t) t.Contains("Reduce Modell"))
        kn.Close()
    End Sub

    <Fact>
    Public Sub CoordinateFactor_ReplacePutsTheNodeAtTheValue()
        ModellLaden(100)
        Klick(F1.RibbonLabel20)
        Dim fk = CType(Std("faktor"), StepViewer.faktor)
        fk.o4.Checked = True
        fk.o8.Checked = True
        fk.o9.Checked = False
        fk.o10.Checked = False
        fk.o13.Text = "7"
        fk.Command1.PerformClick()
        ' Node 1 gets x 7 in real coordinates, and its y stays 0.
        Assert.Equal(7.0F, M.din8(1, 1) + M.xe_z)
        Assert.Equal(0.0F, M.din8(1, 2) + M.ye_z)
        ' Node 2 is also a node of the hidden part 2: left as it was.
        Assert.Equal(10.0F, M.din8(2, 1) + M.xe_z)
        ' From node 2 on: node 1 is left as it was.
        Klick(F1.RibbonLabel20)
        fk = CType(Std("faktor"), StepViewer.faktor)
        fk.o4.Checked = True
        fk.o8.Checked = True
        fk.o9.Checked = False
        fk.o10.Checked = False
        fk.o11.Text = "2"
        fk.o13.Text = "9"
        fk.Command1.PerformClick()
        ' With start node 2 (o11), node 1 keeps the 7 from the first run instead of 9.
        Assert.Equal(7.0F, M.din8(1, 1) + M.xe_z)
    End Sub

    <Fact>
    Public Sub CoordinateAndTriangleTables_ShowRealCoordinatesAndNodes()
        ModellLaden(100)
        Klick(F1.RibbonLabel19)
        Dim co = CType(Std("dbCOOR"), StepViewer.dbCOOR)
        ' Row 1 is node 2. Its x shows as the real 10 although xe_z is 100.
        Dim zelle = co.DataGridView1.Rows(1).Cells(1)
        Assert.Equal(" 10", CStr(zelle.Value))
        zelle.Value = " 10"
        ' The written value is stored minus the offset, so the real x stays 10.
        Assert.Equal(10.0F, M.din8(2, 1) + M.xe_z)
        co.DataGridView1.Rows(1).Cells(2).Value = "3,5"
        ' The value typed with a decimal comma reads as 3.5.
        Assert.Equal(3.5F, M.din8(2, 2) + M.ye_z)
        co.Close()
        Klick(F1.RibbonLabel36)
        Dim ek = CType(Std("dbekn"), StepViewer.dbekn)
        Dim zeile = ek.DataGridView1.Rows(1).Cells
        ' Row 1 is triangle 2: group 2 and nodes 2, 4, 3.
        Assert.Equal({2, 2, 4, 3}, {CInt(zeile(1).Value), CInt(zeile(2).Value), CInt(zeile(3).Value), CInt(zeile(4).Value)})
        ek.Close()
    End Sub

    <Fact>
    Public Sub MeasureAndModelInfos_ShowDistanceAndCounts()
        ModellLaden(100)
        ReDim M.messpunkte(2)
        ' Nodes 2 and 3 are at 10/0/0 and 0/20/0, so sqrt(100 + 400) = 22.36068.
        M.messpunkte(1) = 2
        M.messpunkte(2) = 3
        Klick(F1.RibbonButton21)
        Dim me1 = CType(Std("messen"), StepViewer.messen)
        Assert.Equal(1, M.knoten_modus)
        Assert.Contains(String.Format("{0:0.00000}", 22.36068F), me1.Label11.Text)
        Assert.EndsWith(" 10", me1.Label1.Text)
        me1.Close()
        Klick(F1.RibbonLabel37)
        Dim mi = CType(Std("modell_infos"), StepViewer.modell_infos)
        Assert.Equal({" 2", " 4", " 2"}, {mi.Label8.Text, mi.Label9.Text, mi.Label10.Text})
        mi.Close()

        ' The arrow built for one point, then rebuilt for the other, between nodes either side of
        ' the origin (x 5 and -5): it keeps the same two helper nodes, at real coordinates.
        ModellLaden(5)
        M.messpunkte(1) = 2
        M.messpunkte(2) = 3
        M.messpunkte_erstellen = 1
        M.bemassung_an = 0
        M.neck_mess_alt = 0
        For Each punkt In {1, 2}
            M.neck_mess = punkt
            F1.text_und_masspfeil_anzeigen()
        Next
        Assert.Equal(6, M.neck)
        Assert.False(Single.IsNaN(M.din8(6, 1)))
        M.messpunkte_erstellen = 0
        M.bemassung_an = 0
    End Sub

    <Fact>
    Public Sub Colours_GradientIsSavedToTheColorFile()
        Klick(F1.RibbonButton22)
        Dim fa = CType(Std("Farben"), StepViewer.Farben)
        fa.Button5.PerformClick()
        fa.Button1.PerformClick()
        Assert.True(CType(Std("eg"), Form).Visible)
        fa.Button2.PerformClick()
        ' The colour file lies in the program folder, not the temp folder. The gradient is saved
        ' from its fourth line on.
        Dim zeilen = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "color"))
        Assert.Equal({"-2", "-2", "-2"}, zeilen.Skip(3).Select(Function(z) z.Trim()).ToArray())
    End Sub

    <Fact>
    Public Sub CheckBadNodes_MergesADoubleNode()
        GitterLaden()
        Klick(F1.RibbonButton24)
        CType(Std("knotenmodus"), StepViewer.knotenmodus).Button2.PerformClick()
        Dim sa = CType(Std("sauber"), StepViewer.sauber)
        ' When this box is ticked, the same button runs meakonxp.exe, as in OutsideToolTests.
        sa.CheckBox1.Checked = False
        ' Every node within the tolerance: more than 18 * 0.8 bad nodes, nothing changed.
        sa.TextBox1.Text = "100"
        Assert.Equal({"Model has more than  14.4 bad Nodes!"}, MitMeldungen(Sub() sa.Button2.PerformClick()))
        Assert.Equal({18, 20}, {M.neck, M.nfla})
        ' Node 8 moved onto node 2: triangles 2 (2-8-7) and 3 (2-3-8) collapse.
        M.din8(8, 1) = 10 : M.din8(8, 2) = 0
        ' Node 8 now sits exactly on node 2, so even a tiny tolerance merges them.
        sa.TextBox1.Text = "0.000001"
        MitMeldungen(Sub() sa.Button2.PerformClick())
        Assert.Equal({17, 18, 18}, {M.neck, M.nfla, M.nel})
        ' Old triangle 4 (3-9-8) becomes triangle 2. With node 8 merged into 2 and node 9
        ' renumbered to 8 it reads 3-8-2, still in part 2 in both le and kfl column 10.
        Assert.Equal({3, 8, 2, 2, 2}, {M.in7(2, 1), M.in7(2, 2), M.in7(2, 3), M.le(2), M.kfl(2, 10)})
        ' After the merge, the element table in7 and the face table kfl agree on the first node of
        ' every face.
        Assert.Equal(Enumerable.Range(1, 18).Select(Function(i) M.in7(i, 1)), Enumerable.Range(1, 18).Select(Function(i) M.kfl(i, 4)))
        sa.Close()
    End Sub
End Class
