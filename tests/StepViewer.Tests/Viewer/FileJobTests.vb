' Drives the viewer's file loading, saving and export through its forms and ribbon controls, using
' small files that each test writes. After each job it checks the model's global arrays: node,
' element, facet and group counts, corner lists, group numbers and colour columns. Every test
' works in the folder Einrichten gives, and most start from teil.mup through MupLaden. Laden with
' hinzu:=True appends a file to the model already held. Export shows the dxf_save form, clicks one
' of its buttons and returns the messages raised. Several coordinate checks add xe_z or ze_z back
' to the stored value before comparing with the file's number.
Imports System.Windows.Forms
Imports M = StepViewer.Module1

''' <summary>
''' The viewer's file jobs through the import and export forms, the File tab and the
''' Subs they call, on files made here: load MUP, STL (ASCII, binary), OBJ, DXF; add a MUP; save;
''' export STL, OBJ, DXF; reopen from Last open File; the error paths.
''' </summary>
Public Class FileJobTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so this initializer runs again before each one.
    ''' </summary>
    Private ReadOnly dir As String = Einrichten()

    ''' <summary>
    ''' Joins columns 7, 8 and 9 of group g's row in in5 with commas, so a colour compares as one
    ''' string such as "255,255,0".
    ''' </summary>
    Private Shared Function Farbe(g As Integer) As String
        Return M.in5(g, 7) & "," & M.in5(g, 8) & "," & M.in5(g, 9)
    End Function

    <Fact>
    Public Sub LoadMup_FillsNodesElementsGroupsAndColours()
        MupLaden(dir)
        Assert.Equal({4, 2, 2, 2}, {M.neck, M.nel, M.nfla, M.ngrup})
        ' The stored coordinate plus ze_z gives back the file's value: node 4 has z -5 in
        ' teil.mup.
        Assert.Equal(-5.0F, M.din8(4, 3) + M.ze_z)
        Assert.Equal(10.0F, M.din8(2, 1) + M.xe_z)
        Assert.Equal({2, 4, 3}, {M.in7(2, 1), M.in7(2, 2), M.in7(2, 3)})
        Assert.Equal({2, 4, 3}, {M.kfl(2, 1), M.kfl(2, 2), M.kfl(2, 3)})
        Assert.Equal({1, 2}, {M.le(1), M.le(2)})
        Assert.Equal("255,255,0", Farbe(1))
        Assert.Equal("0,0,255", Farbe(2))
        Assert.Equal(-1, M.in5(2, 4))
        ' Backslashes and doubled separators are folded to "/" so the path compares equal to the
        ' Path.Combine form.
        Assert.Equal(Path.Combine(dir, "teil.mup"), M.meansdatei.Replace("\", "/").Replace("//", "/"))
    End Sub

    <Fact>
    Public Sub AddMup_AppendsTheFileAsFurtherGroups()
        MupLaden(dir)
        Laden(Path.Combine(dir, "teil.mup"), hinzu:=True)
        ' Loading the same file twice doubles every count: 4 to 8 nodes, 2 to 4 elements and 2 to
        ' 4 groups.
        Assert.Equal({8, 4, 4}, {M.neck, M.nel, M.ngrup})
        ' The appended copy of element 2, {2, 4, 3}, is renumbered past the first 4 nodes, giving
        ' {6, 8, 7}.
        Assert.Equal({6, 8, 7}, {M.in7(4, 1), M.in7(4, 2), M.in7(4, 3)})
        ' Group numbers are shifted past the 2 groups already held, so 1 and 2 become 3 and 4.
        Assert.Equal({3, 4}, {M.le(3), M.le(4)})
        Assert.Equal("0,0,255", Farbe(4))
    End Sub

    <Fact>
    Public Sub SaveThenLoad_KeepsNodesElementsGroupsAndColours()
        MupLaden(dir)
        M.meansdatei = dir & "\gesichert.mup"
        M.markup_anzahl = 1
        ReDim M.markup_felder(8, 1)
        M.markup_felder(1, 1) = "Bohrung"
        Klick(F1.RibbonButton14)
        ' Clearing the coordinates and group 1's first colour column after saving means the values
        ' checked next can only come from the saved file.
        Dim din8 = CType(M.din8.Clone(), Single(,))
        Array.Clear(M.din8, 0, M.din8.Length)
        M.in5(1, 7) = 0
        Laden(Path.Combine(dir, "gesichert.mup"))
        Assert.Equal({4, 2, 2}, {M.neck, M.nel, M.ngrup})
        For i = 1 To 4
            For k = 1 To 3
                Assert.Equal(din8(i, k), M.din8(i, k))
            Next
        Next
        Assert.Equal({2, 4, 3, 2}, {M.in7(2, 1), M.in7(2, 2), M.in7(2, 3), M.le(2)})
        Assert.Equal("255,255,0", Farbe(1))
        Assert.Equal("0,0,255", Farbe(2))
        Assert.Equal(-1, M.in5(2, 4))
        Assert.Equal({1, 1}, {M.markup_anzahl, M.markup_erstellen})
        Assert.Equal("Bohrung", M.markup_felder(1, 1))
    End Sub

    ''' <summary>
    ''' Builds ASCII STL text with one facet for each 9 numbers, read as three x y z corners.
    ''' Invariant culture keeps the decimal point independent of the locale.
    ''' </summary>
    Private Shared Function Stl(ParamArray ecken As Single()) As String
        Dim s = "solid t" & vbLf
        For i = 0 To ecken.Length - 1 Step 9
            s &= " facet normal 0 0 1" & vbLf & "  outer loop" & vbLf
            For j = i To i + 8 Step 3
                s &= "   vertex " & ecken(j).ToString(Globalization.CultureInfo.InvariantCulture) & " " & ecken(j + 1).ToString(Globalization.CultureInfo.InvariantCulture) & " " & ecken(j + 2).ToString(Globalization.CultureInfo.InvariantCulture) & vbLf
            Next
            s &= "  endloop" & vbLf & " endfacet" & vbLf
        Next
        Return s & "endsolid t" & vbLf
    End Function

    <Fact>
    Public Sub LoadAsciiStl_AddedPartsGetGroupsAndColours()
        File.WriteAllText(Path.Combine(dir, "a.stl"), Stl(0, 0, 0, 1, 0, 0, 0, 1, 0))
        ' Two facets that together make the square from 5 to 6 in x and 0 to 1 in y.
        File.WriteAllText(Path.Combine(dir, "b.stl"), Stl(5, 0, 0, 6, 0, 0, 5, 1, 0, 6, 0, 0, 6, 1, 0, 5, 1, 0))
        Laden(Path.Combine(dir, "a.stl"), Function(f) f.RadioButton1)
        Laden(Path.Combine(dir, "b.stl"), Function(f) f.RadioButton1, hinzu:=True)
        Assert.Equal({3, 3, 2}, {M.nel, M.nfla, M.ngrup})
        Assert.Equal({1, 2, 2}, {M.le(1), M.le(2), M.le(3)})
        ' Triangle 2 is b.stl's first facet, whose second corner is (6, 0, 0), so its x plus xe_z
        ' is 6.
        Assert.Equal(6.0F, M.din8(M.kfl(2, 2), 1) + M.xe_z)
        Assert.Equal("255,255,0", Farbe(1))
        Assert.Equal("255,0,0", Farbe(2))
        ' A third part keeps the colours of the first two.
        File.WriteAllText(Path.Combine(dir, "c.stl"), Stl(9, 0, 0, 10, 0, 0, 9, 1, 0))
        ' Adding the third file must only append group 3 (green) and leave groups 1 and 2 with
        ' their colours.
        Laden(Path.Combine(dir, "c.stl"), Function(f) f.RadioButton1, hinzu:=True)
        Assert.Equal({4, 3}, {M.nfla, M.ngrup})
        Assert.Equal("255,255,0", Farbe(1))
        Assert.Equal("255,0,0", Farbe(2))
        Assert.Equal("0,255,0", Farbe(3))
    End Sub

    <Fact>
    Public Sub LoadBinaryStl_AddedAsSecondPart()
        File.WriteAllText(Path.Combine(dir, "a.stl"), Stl(0, 0, 0, 1, 0, 0, 0, 1, 0))
        ' Binary STL layout: an 80-byte header, a UInt32 facet count of 2, then for each facet 12
        ' singles (normal and three corners) and a 2-byte attribute.
        Using w As New BinaryWriter(File.Create(Path.Combine(dir, "bin.stl")))
            w.Write(New Byte(79) {})
            w.Write(2UI)
            For Each v In {New Single() {0, 0, 1, 2, 0, 0, 3, 0, 0, 2, 1, 0}, New Single() {0, 0, 1, 3, 0, 0, 3, 1, 0, 2, 1, 7}}
                For Each x In v : w.Write(x) : Next
                w.Write(0S)
            Next
        End Using
        Laden(Path.Combine(dir, "a.stl"), Function(f) f.RadioButton1)
        Laden(Path.Combine(dir, "bin.stl"), Function(f) f.RadioButton1, hinzu:=True)
        Assert.Equal({3, 2}, {M.nfla, M.ngrup})
        Assert.Equal({1, 2, 2}, {M.le(1), M.le(2), M.le(3)})
        ' Triangle 3 is the binary file's second facet, whose third corner is (2, 1, 7).
        Assert.Equal(7.0F, M.din8(M.kfl(3, 3), 3) + M.ze_z)
        Assert.Equal("255,0,0", Farbe(2))
    End Sub

    <Fact>
    Public Sub LoadStl_NeitherAsciiNorBinary_IsReported()
        File.WriteAllText(Path.Combine(dir, "kaputt.stl"), "this is no stl")
        Dim meldungen = Laden(Path.Combine(dir, "kaputt.stl"), Function(f) f.RadioButton1)
        Assert.Contains(meldungen, Function(t) t.Contains("No valid STL"))
        ' The unreadable file leaves the node count at 0.
        Assert.Equal(0, M.neck)
    End Sub

    <Fact>
    Public Sub LoadObj_GroupsBecomeParts()
        ' Two groups with one face each; the second face uses v/vt pairs, and only the number
        ' before the slash selects the node.
        File.WriteAllLines(Path.Combine(dir, "m.obj"), {"v 0 0 0", "v 1 0 0", "v 0 1 0", "v 1 1 2", "g eins", "f 1 2 3", "g zwei", "f 2/1 4/2 3/3"})
        Laden(Path.Combine(dir, "m.obj"), Function(f) f.RadioButton13)
        Assert.Equal({4, 2, 2, 2}, {M.neck, M.nel, M.nfla, M.ngrup})
        Assert.Equal({2, 4, 3, 2}, {M.kfl(2, 1), M.kfl(2, 2), M.kfl(2, 3), M.le(2)})
        Assert.Equal(2.0F, M.din8(4, 3))
        Assert.Equal("255,0,0", Farbe(2))
    End Sub

    <Fact>
    Public Sub LoadDxf_LineTriplesAndFacesBecomeTrianglesPerLayer()
        ' Writes one LINE entity with layer code 8, start point 10/20/30 and end point 11/21.
        ' Three such lines close the triangle (0,0), (1,0), (0,1).
        Dim l = Function(layer As String, a As String, b As String) $"0{vbLf}LINE{vbLf}8{vbLf}{layer}{vbLf}10{vbLf}{a.Split(" "c)(0)}{vbLf}20{vbLf}{a.Split(" "c)(1)}{vbLf}30{vbLf}0{vbLf}11{vbLf}{b.Split(" "c)(0)}{vbLf}21{vbLf}{b.Split(" "c)(1)}{vbLf}"
        ' The two layer spellings are expected in group 1. The 3DFACE on layer 2 repeats its third
        ' corner, so it yields one triangle on nodes 2, 4, 3, with node 4 at (1, 1).
        File.WriteAllText(Path.Combine(dir, "z.dxf"), $"0{vbLf}SECTION{vbLf}2{vbLf}ENTITIES{vbLf}" &
            l(" 1", "0 0", "1 0") & l("NETZ EG=  1", "1 0", "0 1") & l("NETZ EG=  1", "0 1", "0 0") &
            $"0{vbLf}3DFACE{vbLf}8{vbLf}2{vbLf}10{vbLf}1{vbLf}20{vbLf}0{vbLf}30{vbLf}0{vbLf}11{vbLf}1{vbLf}21{vbLf}1{vbLf}31{vbLf}0{vbLf}12{vbLf}0{vbLf}22{vbLf}1{vbLf}32{vbLf}0{vbLf}13{vbLf}0{vbLf}23{vbLf}1{vbLf}33{vbLf}0{vbLf}" &
            $"0{vbLf}ENDSEC{vbLf}0{vbLf}EOF{vbLf}")
        Laden(Path.Combine(dir, "z.dxf"), Function(f) f.RadioButton2)
        Assert.Equal({4, 2, 2}, {M.neck, M.nfla, M.ngrup})
        Assert.Equal({1, 2}, {M.le(1), M.le(2)})
        Assert.Equal({2, 4, 3}, {M.kfl(2, 1), M.kfl(2, 2), M.kfl(2, 3)})
        Assert.Equal("255,0,0", Farbe(2))
    End Sub

    Private Function Export(knopf As Func(Of StepViewer.dxf_save, Button)) As List(Of String)
        Dim ex = CType(Std("dxf_save"), StepViewer.dxf_save)
        Return MitMeldungen(Sub()
                                ex.Show()
                                knopf(ex).PerformClick()
                            End Sub)
    End Function

    <Fact>
    Public Sub ExportStl_WritesVisibleFacetsAndEndsolid()
        MupLaden(dir)
        ' Group 2 loads with -1 here. Set to 1, its triangle is exported as well, giving two
        ' facets, whereas the OBJ export below writes only group 1's face.
        M.in5(2, 4) = 1
        Dim meldungen = Export(Function(f) f.Button2)
        Dim zeilen = File.ReadAllLines(Path.Combine(dir, "file.stl"))
        Assert.Equal(2, zeilen.Count(Function(z) z.Contains("outer loop")))
        Assert.Equal("endsolid", zeilen.Last())
        ' teil.mup's node (10, 20, -5) is written in exponent form.
        Assert.Contains(zeilen, Function(z) z.Trim() = "vertex   1.000000e+001 2.000000e+001 -5.000000e+000")
        Assert.Contains(meldungen, Function(t) t.Contains("Triangles=  2"))
    End Sub

    <Fact>
    Public Sub ExportObj_WritesNodesGroupsAndVisibleFaces()
        MupLaden(dir)
        Export(Function(f) f.Button3)
        Dim zeilen = File.ReadAllLines(Path.Combine(dir, "file.obj"))
        Assert.Equal(4, zeilen.Count(Function(z) z.StartsWith("v ")))
        Assert.Equal({"g 1", "f  1  2  3"}, zeilen.Where(Function(z) z.StartsWith("g") Or z.StartsWith("f")).ToArray())
        Assert.Contains("v  10  20 -5", zeilen)
    End Sub

    <Fact>
    Public Sub ExportDxf_WritesTablesAndThreeLinesPerTriangle()
        MupLaden(dir)
        M.in5(2, 4) = 1
        M.kantenmodell_modus = 0
        ' Export DXF, START, the file picked in Mono's dialog (a "/" path); the next DXF import lists it.
        MitDatei(dir & "/neu.dxf", Sub()
                                      Export(Function(f) f.Button1)
                                      Export(Function(f) f.Button1)
                                  End Sub)
        Dim imp = CType(Std("import"), StepViewer.import)
        imp.Show()
        imp.RadioButton2.Checked = True
        Assert.Equal({"neu.dxf"}, imp.lstFiles.Items.Cast(Of String)())
        imp.Close()
        Dim zeilen = File.ReadAllLines(Path.Combine(dir, "neu.dxf"))
        Dim t = Array.IndexOf(zeilen, "TABLES")
        ' TABLES is the third of these seven lines, so the slice starts two lines before it.
        Assert.Equal({"SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER"}, zeilen.Skip(t - 2).Take(7).ToArray())
        ' Two triangles with three edge lines each give 6 LINE entities.
        Assert.Equal(6, zeilen.Count(Function(z) z = "LINE"))
        Assert.Equal("EOF", zeilen.Last())
    End Sub

    <Fact>
    Public Sub LastOpenFile_ReopensTheFileItShows()
        Dim datei = MupLaden(dir)
        ' netzwerk_einladen reads %APPDATA%\net3ds.ini, the file netzwerk_sichern wrote on loading.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", dir)
        Try
            F1.netzwerk_einladen()
        Finally
            ' Finally restores the variable so later tests do not read configuration from this
            ' folder.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
        End Try
        ' Zeroing the counts means the values checked after the click must come from the reopened
        ' file.
        M.neck = 0
        M.ngrup = 0
        MitMeldungen(Sub() Klick(F1.RibbonLabel5))
        Assert.Equal({4, 2}, {M.neck, M.ngrup})
        Assert.Equal(datei, M.meansdatei.Replace("\", "/").Replace("//", "/"))
    End Sub

    <Fact>
    Public Sub LastOpenFile_MissingFile_IsReported()
        MupLaden(dir)
        ' The label text follows the recent-file form, a number prefix then the path, but names a
        ' file that does not exist.
        F1.RibbonLabel6.Text = " 2.   " & dir & "\weg.mup"
        Dim meldungen = MitMeldungen(Sub() Klick(F1.RibbonLabel6))
        Assert.Contains(meldungen, Function(t) t.Contains("File not found"))
        ' The failed reopen keeps the model already loaded.
        Assert.Equal(4, M.neck)
    End Sub
End Class
