Imports System.Reflection
Imports System.Windows.Forms
Imports SlimDX
Imports M = StepViewer.Module1

''' <summary>
''' The main window's jobs through Form1's own handlers, on a plate of 2 x 2 squares in the
''' x-z plane, which the first view (Top) faces (8 triangles, 9 nodes, 20 x 20 units; group 1 at
''' z 0..10, group 2 at z 10..20), loaded by
''' sichern_.einladen. Nothing is drawn under the SlimDX stand-in: the tests check the scene's
''' camera, the picked node or triangle, the arrays and flags, and the bytes in the buffers.
''' </summary>
Public Class Form1Tests
    Private Shared ReadOnly Viewer As Assembly = GetType(StepViewer.Form1).Assembly
    Private ReadOnly f1 As StepViewer.Form1
    Private ReadOnly dir As String = NewTempDir()

    Public Sub New()
        f1 = CType(Std("Form1"), StepViewer.Form1)
        If Not f1.Visible Then f1.Show()
        M.netzwerk_path = Path.Combine(dir, "net3ds.ini")
        M.xe_z = 0 : M.ye_z = 0 : M.ze_z = 0
        M.knoten_modus = 0 : M.flaechen_modus = 0 : M.eg_modus = 0 : M.edge_modus_an = 0
        M.outside_modus = 0 : M.aktion = 0 : M.rechteck_aufziehen = 0 : M.pan_wieder_einschalten = 0
        M.messpunkte_erstellen = 0 : M.markup_erstellen = 0 : M.knoten_skalierung = 1
        f1.RibbonCheckBox3.Checked = True : f1.RibbonCheckBox4.Checked = False
        f1.RibbonCheckBox5.Checked = False : f1.RibbonCheckBox6.Checked = False
        Dim z As New List(Of String) From {"$NGR", "ANZAHL ELEMENTE: 8", "ANZAHL ELEMENTGRUPPEN: 2", "x", "x",
            "     1     6     3    1SHEL3        ISOTROP" & "16776960".PadLeft(28),
            "     2     6     3    1SHEL3        ISOTROP" & "255".PadLeft(28), "$EKN", "x", "x"}
        Dim e = 0
        For r = 0 To 1
            For c = 0 To 1
                Dim a = r * 3 + c + 1
                For Each t In {({a, a + 1, a + 4}), ({a, a + 4, a + 3})}
                    e += 1
                    z.Add(e.ToString().PadLeft(6) & (r + 1).ToString().PadLeft(4) & String.Concat(t.Select(Function(n) n.ToString().PadLeft(7))))
                Next
            Next
        Next
        z.AddRange({"$COOR", "ANZAHL GESAMTKNOTEN:  9", "ANZAHL ECKKNOTEN:  9", "ANZAHL CADKNOTEN:  9", "x"})
        For n = 0 To 8
            z.Add((n + 1).ToString().PadLeft(16) & CStr(10 * (n Mod 3)).PadLeft(14) & " " & "0".PadLeft(14) & " " & CStr(10 * (n \ 3)).PadLeft(14))
        Next
        z.Add("-ENDE-")
        M.datei_name = Path.Combine(dir, "platte.mup")
        File.WriteAllLines(M.datei_name, z)
        Viewer.GetType("StepViewer.sichern_").GetMethod("einladen").Invoke(Nothing, Nothing)
    End Sub

    Private Function Feld(name As String) As Object
        Return GetType(StepViewer.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f1)
    End Function

    Private ReadOnly Property Szene As DX11Engine.Scene5
        Get
            Return CType(Feld("_Scene"), DX11Engine.Scene5)
        End Get
    End Property

    ' Where model point (x, y, z) is on RenderPanel.
    Private Function Bildpunkt(x As Single, y As Single, z As Single) As Drawing.Point
        Dim v As New Vector3((x - M.xe_za) / M.xmaxver, (y - M.ye_za) / M.xmaxver, (z - M.ze_za) / M.xmaxver)
        Dim p = Vector3.Project(v, 0, 0, f1.RenderPanel.Width, f1.RenderPanel.Height, 0, 1, Szene.ViewProjection)
        Return New Drawing.Point(CInt(p.X), CInt(p.Y))
    End Function

    ' A mouse event on RenderPanel (OnMouseMove, OnMouseDown, ...), as the control raises it.
    Private Sub Maus(art As String, knopf As MouseButtons, p As Drawing.Point, Optional delta As Integer = 0)
        GetType(Control).GetMethod(art, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f1.RenderPanel, {New MouseEventArgs(knopf, 1, p.X, p.Y, delta)})
    End Sub

    Private Sub Doppelklick(p As Drawing.Point)
        Maus("OnMouseMove", MouseButtons.None, p)
        Maus("OnMouseDoubleClick", MouseButtons.Left, p)
    End Sub

    ' The centroid of triangle i on the screen.
    Private Function Mitte(i As Integer) As Drawing.Point
        Dim s(2) As Single
        For k = 1 To 3
            For j = 0 To 2
                s(j) += M.din8(M.kfl(i, k), j + 1) / 3
            Next
        Next
        Return Bildpunkt(s(0), s(1), s(2))
    End Function

    <Fact>
    Public Sub Start_MakesTheEngineObjects_AndTheModelGeometry()
        For Each n In {"_DX11Device", "_Scene", "_MouseProvider", "_UcsIcon", "_AxisSphere", "_DWFont1", "_DWLabelX", "_DWLabelY", "_DWLabelZ"}
            Assert.NotNull(Feld(n))
        Next
        Assert.Equal(DX11Engine.EngineResultType.EngineResult.OK, Szene.LastError)
        Assert.Equal(f1.ClientSize.Width - 2 * f1.RenderPanel.Left, f1.RenderPanel.Width)
        ' Centre (10, 0, 10), scale 20: 8 triangles, 24 vertices from -0.5 to 0.5, the main view saved.
        Assert.Equal(20.0F, M.xmaxver)
        Assert.Equal(20.0F, M.gedrehte_ansicht(10))
        Assert.Equal(Szene.Zoom, M.gedrehte_ansicht(4))
        Dim f = Puffer(Feld("_ModelGeometry"))
        Assert.Equal(24 * 9, f.Length)
        Assert.Equal(-0.5F, Enumerable.Range(0, 24).Min(Function(v) f(v * 9)))
        Assert.Equal(0.5F, Enumerable.Range(0, 24).Max(Function(v) f(v * 9 + 2)))
        Assert.Equal("1,1,0", Farbe(1))
        Assert.Equal("0,0,1", Farbe(8))
    End Sub

    <Fact>
    Public Sub DisplayStyle_Edges_Shading()
        Klick(f1.RibbonCheckBox4)
        Assert.Equal({False, True, False}, {f1.RibbonCheckBox3.Checked, f1.RibbonCheckBox4.Checked, f1.RibbonCheckBox5.Checked})
        Klick(f1.RibbonCheckBox5)
        Assert.Equal({False, False, True}, {f1.RibbonCheckBox3.Checked, f1.RibbonCheckBox4.Checked, f1.RibbonCheckBox5.Checked})
        Klick(f1.RibbonCheckBox3)
        Assert.Equal({True, False, False}, {f1.RibbonCheckBox3.Checked, f1.RibbonCheckBox4.Checked, f1.RibbonCheckBox5.Checked})

        ' "with Edges" through the check box control the ribbon shows: the edge lines
        ' hidden_line.kanten_bestimmen finds (in7ka), black, all on the plate's outer border (the
        ' inner edges lie in the plane).
        Dim kasten = CType(GetType(RibbonCheckBox).GetField("kasten", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f1.RibbonCheckBox6), CheckBox)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(kasten, {EventArgs.Empty})
        Assert.True(f1.RibbonCheckBox6.Checked)
        Dim n = Enumerable.Range(1, M.nelka).Count(Function(i) M.in7ka(i, 1) <> M.in7ka(i, 2))
        Assert.Equal(8, n)
        Dim f = Puffer(Feld("_ModelKanten1"), GetType(StepViewer.LineListData))
        Assert.Equal(n * 2 * 6, f.Length)
        For v = 0 To 2 * n - 1
            Assert.Equal(0.5F, Math.Max(Math.Abs(f(v * 6)), Math.Abs(f(v * 6 + 2))))
            Assert.Equal(0F, f(v * 6 + 3) + f(v * 6 + 4) + f(v * 6 + 5))
        Next

        ' Shading 40 %: ambient 0.6 * 0.3, white light.
        Klick(f1.RibbonLabel16)
        Assert.Equal(0.18F, Szene.AmbientIntensity, 5)
        Assert.Equal(Drawing.Color.FromArgb(255, 255, 255), Szene.LightColor)
    End Sub

    <Fact>
    Public Sub PartMode_EdgeMode_DoubleClickPicks()
        Klick(f1.RibbonButton26)
        Assert.Equal("Part-Modus", f1.ToolStripStatusLabel1.Text)
        Doppelklick(Mitte(6))
        Assert.Equal(2, M.eg_ngr)
        Assert.Equal("Part  2", f1.ToolStripStatusLabel1.Text)
        Assert.Equal("1,0,0", Farbe(5))
        Assert.Equal("1,1,0", Farbe(4))

        ' Edge mode: each face is its own edge group; a double-click marks the face's edge.
        Klick(f1.RibbonButton25)
        Assert.Equal(1, M.edge_modus_an)
        Assert.Equal(3, M.le(3))
        ' A second press keeps the edge groups.
        Klick(f1.RibbonButton25)
        Assert.Equal(3, M.le(3))
        Doppelklick(Mitte(3))
        Assert.Equal("Edge  3", f1.ToolStripStatusLabel1.Text)
        Assert.Equal(1, M.le_ngr(3))
        Assert.Equal("1,0,0", Farbe(3))
        Klick(f1.RibbonButton26)
        Assert.Equal(0, M.edge_modus_an)
        Assert.Equal(1, M.le(3))
    End Sub

    <Fact>
    Public Sub NodeMode_PickSizeNumbering()
        Klick(f1.RibbonButton24)
        Assert.Equal(1, M.knoten_modus)
        Assert.Equal(9 * 6 * 6, Puffer(Feld("_NodeMarker"), GetType(StepViewer.LineListData)).Length)
        ' Node 6 is (20, 0, 10); its cross turns red.
        Dim p = Bildpunkt(20, 0, 10)
        Doppelklick(New Drawing.Point(p.X + 3, p.Y - 2))
        Assert.Equal(6, Feld("_SelectedVertex"))
        Assert.Equal(6, M.iface2)
        Assert.StartsWith("Node  6:  X= 20  Y= 0  Z= 10", f1.ToolStripStatusLabel1.Text)
        Dim f = Puffer(Feld("_NodeMarker"), GetType(StepViewer.LineListData))
        Assert.Equal({1.0F, 0F, 0F}, {f(5 * 36 + 3), f(5 * 36 + 4), f(5 * 36 + 5)})
        Assert.Equal({0F, 0F, 0.5F}, {f(3), f(4), f(5)})

        ' Node Size 100 of 1000: scale 2, crosses 0.02 long; Node Numbering on.
        Dim kn = CType(Std("knotenmodus"), StepViewer.knotenmodus)
        kn.TrackBar1.Value = 100
        GetType(TrackBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(kn.TrackBar1, {EventArgs.Empty})
        Assert.Equal(2.0F, M.knoten_skalierung)
        f = Puffer(Feld("_NodeMarker"), GetType(StepViewer.LineListData))
        Assert.Equal(0.02F, f(6) - f(0), 5)
        kn.CheckBox1.Checked = True
        Assert.Equal(1, M.knoten_numerierung_einschalten)
        kn.CheckBox1.Checked = False
        kn.Close()
    End Sub

    <Fact>
    Public Sub TriangleMode_PickAndNewPart()
        Klick(f1.RibbonLabel35)
        Assert.Equal(1, M.flaechen_modus)
        Doppelklick(Mitte(7))
        Assert.Equal(7, Feld("_SelectedFacet"))
        Assert.Equal("Triangle 7", f1.ToolStripStatusLabel1.Text)

        ' As eg2 starts it: the picked triangles become part 3 on the next middle-button press,
        ' and the parts window, opened anew, draws the model with it (no longer part 2's blue).
        M.aktion = 5 : M.ngr_neu = 3 : M.pan_wieder_einschalten = 1
        ReDim M.ibe(M.nfla)
        Doppelklick(Mitte(5))
        Doppelklick(Mitte(6))
        Assert.Equal({1, 1, 0}, {M.ibe(5), M.ibe(6), M.ibe(7)})
        Maus("OnMouseDown", MouseButtons.Middle, Mitte(5))
        Maus("OnMouseUp", MouseButtons.Middle, Mitte(5))
        Assert.Equal({3, 3, 2}, {M.le(5), M.le(6), M.le(7)})
        Assert.Equal(3, M.ngrup)
        Assert.NotEqual("0,0,1", Farbe(5))

        ' Part 1 hidden in the parts window: triangle 7 is the third drawn, red in the next frame.
        Dim eg = CType(Std("eg"), StepViewer.eg)
        eg.ListView2.Items(0).Checked = False
        Klick(f1.RibbonLabel35)
        Doppelklick(Mitte(7))
        f1.Render()
        Assert.Contains({6, 3}, CType(Feld("_DX11Device"), DX11Engine.DX11Device).D3D11Device.ImmediateContext.DrawnIndexed)
        eg.Close()
    End Sub

    <Fact>
    Public Sub Views_Presets_Handedness_ZoomBox()
        ' Presets 3..12 each set the preset their label names, and no two are alike.
        Dim labels = {f1.RibbonLabel21, f1.RibbonLabel22, f1.RibbonLabel23, f1.RibbonLabel24, f1.RibbonLabel25, f1.RibbonLabel26, f1.RibbonLabel27, f1.RibbonLabel28, f1.RibbonLabel29, f1.RibbonLabel30}
        Dim VP = GetType(DX11Engine.ViewPresetType.ViewPreset)
        Dim presets = {"Bottom", "Top", "Rear", "Front", "Left", "Right", "IsoTopSE", "IsoTopSW", "IsoTopNW", "IsoTopNE"}
        Dim gesehen As New List(Of Quaternion)
        For i = 0 To 9
            Klick(labels(i))
            Dim q = Szene.Rotation
            Szene.SetView(CType([Enum].Parse(VP, presets(i)), DX11Engine.ViewPresetType.ViewPreset))
            Assert.Equal(Szene.Rotation, q)
            Assert.DoesNotContain(q, gesehen)
            gesehen.Add(q)
        Next
        Klick(f1.RibbonLabel31)
        Assert.True(Szene.RightHanded)
        Klick(f1.RibbonLabel32)
        Assert.False(Szene.RightHanded)

        ' Main-View and Last-View bring back the saved slots.
        Klick(f1.RibbonButton23)
        Assert.Equal(New Quaternion(M.gedrehte_ansicht(6), M.gedrehte_ansicht(7), M.gedrehte_ansicht(8), M.gedrehte_ansicht(5)), Szene.Rotation)
        Dim vorher = Szene.Rotation
        Klick(f1.RibbonLabel26)
        Klick(f1.RibbonButton4)
        Assert.Equal(vorher, Szene.Rotation)

        ' Zoom box around the centroid of triangle 1 (0,0,0 10,0,0 10,0,10): centre (5, 0, 5), scale 10.
        Klick(f1.RibbonButton15)
        Dim m1 = Mitte(1)
        Maus("OnMouseMove", MouseButtons.None, New Drawing.Point(m1.X - 4, m1.Y - 4))
        Maus("OnMouseDown", MouseButtons.Left, New Drawing.Point(m1.X - 4, m1.Y - 4))
        Maus("OnMouseMove", MouseButtons.None, New Drawing.Point(m1.X + 4, m1.Y + 4))
        Maus("OnMouseUp", MouseButtons.Left, New Drawing.Point(m1.X + 4, m1.Y + 4))
        Assert.Equal({5.0F, 0F, 5.0F, 10.0F}, {M.xe_za, M.ye_za, M.ze_za, M.xmaxver})
        Assert.Equal(0, M.rechteck_aufziehen)
        ' Overall view with group 1's third attribute at 70: the isometric main view is shown and saved.
        M.in5(1, 3) = 70
        Klick(f1.RibbonLabel13)
        Dim iso As New Quaternion(-0.1329F, 0.519F, 0.815F, -0.218F)
        Assert.Equal(iso, Szene.Rotation)
        Assert.Equal(iso, New Quaternion(M.gedrehte_ansicht(6), M.gedrehte_ansicht(7), M.gedrehte_ansicht(8), M.gedrehte_ansicht(5)))
    End Sub

    <Fact>
    Public Sub Mouse_RotatePanWheel()
        Dim p0 = Bildpunkt(10, 0, 10)
        Dim q0 = Szene.Rotation
        Maus("OnMouseMove", MouseButtons.None, p0)
        Maus("OnMouseDown", MouseButtons.Left, p0)
        Threading.Thread.Sleep(200)
        Maus("OnMouseMove", MouseButtons.Left, New Drawing.Point(p0.X + 5, p0.Y))
        Maus("OnMouseMove", MouseButtons.Left, New Drawing.Point(p0.X + 60, p0.Y + 30))
        Maus("OnMouseUp", MouseButtons.Left, New Drawing.Point(p0.X + 60, p0.Y + 30))
        Assert.NotEqual(q0, Szene.Rotation)
        Assert.Equal(Szene.Rotation.W, M.gedrehte_ansicht(19))

        Dim t0 = Szene.Target
        Maus("OnMouseDown", MouseButtons.Middle, p0)
        Threading.Thread.Sleep(200)
        Maus("OnMouseMove", MouseButtons.Middle, New Drawing.Point(p0.X + 5, p0.Y))
        Maus("OnMouseMove", MouseButtons.Middle, New Drawing.Point(p0.X + 50, p0.Y))
        Maus("OnMouseUp", MouseButtons.Middle, New Drawing.Point(p0.X + 50, p0.Y))
        Assert.NotEqual(t0, Szene.Target)

        Maus("OnMouseWheel", MouseButtons.None, p0, -120)
        Assert.Equal(19.8F, M.xmaxver, 4)
        Assert.Equal(19.8F, M.gedrehte_ansicht(24), 4)
    End Sub

    ' Quit (the quick-access button) and closing the window end the process, so each runs in a
    ' child test run (Kind_BeendetDasProgramm); Quit saves the recent-file list on the way out.
    <Fact>
    Public Sub Quit_And_WindowClose_EndTheProgram()
        For Each art In {"quit", "close"}
            Dim aus = NewTempDir()
            Dim psi As New ProcessStartInfo("mono", $"""{Environment.GetCommandLineArgs()(0)}"" ""{GetType(Form1Tests).Assembly.Location}"" -method StepViewer.Tests.Form1Tests.Kind_BeendetDasProgramm") With {
                .UseShellExecute = False, .RedirectStandardOutput = True}
            psi.EnvironmentVariables("SV_KIND") = art
            psi.EnvironmentVariables("SV_DIR") = aus
            Using p = Process.Start(psi)
                Dim text = p.StandardOutput.ReadToEnd()
                Assert.True(p.WaitForExit(60000))
                Assert.Equal(0, p.ExitCode)
                Assert.DoesNotContain("Finished:", text)
                Dim ini = Path.Combine(aus, "net3ds.ini")
                If art = "quit" Then Assert.EndsWith("platte.mup", File.ReadAllLines(ini).Last()) Else Assert.False(File.Exists(ini))
            End Using
        Next
    End Sub

    <KindFact>
    Public Sub Kind_BeendetDasProgramm()
        M.netzwerk_path = Path.Combine(Environment.GetEnvironmentVariable("SV_DIR"), "net3ds.ini")
        If Environment.GetEnvironmentVariable("SV_KIND") = "quit" Then Klick(f1.RibbonButton5) Else f1.Close()
    End Sub
End Class

''' <summary>A test that runs only as the child run Quit_And_WindowClose_EndTheProgram starts.</summary>
Public Class KindFactAttribute
    Inherits FactAttribute
    Public Sub New()
        If Environment.GetEnvironmentVariable("SV_KIND") Is Nothing Then Skip = "child run of Quit_And_WindowClose_EndTheProgram"
    End Sub
End Class
