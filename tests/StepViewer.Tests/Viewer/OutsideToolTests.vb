Imports System.Windows.Forms
Imports M = StepViewer.Module1

''' <summary>
''' The viewer's jobs that hand their work to outside programs, with the stand-ins
''' from bin/ put where the viewer looks for them (its own folder, here the tests' folder):
''' MeshSimplify (meshlib\meshsim.exe), Check Numbering (meakonxp.exe), Editor (editor.exe).
''' </summary>
Public Class OutsideToolTests
    ' Sets up Form1 and the folders (MUP folder = its temp folder).
    Private ReadOnly dir As String = Einrichten()
    Private ReadOnly app As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly cwd As String = Directory.GetCurrentDirectory()

    Private Sub ObjLaden(zeilen As IEnumerable(Of String))
        File.WriteAllLines(Path.Combine(dir, "m.obj"), zeilen)
        Laden(Path.Combine(dir, "m.obj"), Function(f) f.RadioButton13)
    End Sub

    ' Copies bin/<name> into the folder the viewer starts it from.
    Private Sub StandIn(name As String, ordner As String)
        Directory.CreateDirectory(ordner)
        File.Copy(Path.Combine(BinDir, name), Path.Combine(ordner, Path.GetFileName(name)), True)
    End Sub

    <Fact>
    Public Sub MeshSimplify_HalfTheTrianglesAreReloaded()
        ' A 10 x 10 grid of squares, 200 triangles on 121 nodes.
        Dim zeilen As New List(Of String)
        For j = 0 To 10
            For i = 0 To 10
                zeilen.Add($"v {i} {j} {(i * j) Mod 3}")
            Next
        Next
        For j = 0 To 9
            For i = 0 To 9
                Dim a = j * 11 + i + 1
                zeilen.Add($"f {a} {a + 1} {a + 12}")
                zeilen.Add($"f {a} {a + 12} {a + 11}")
            Next
        Next
        ObjLaden(zeilen)
        ' The viewer forms its folder as BaseDirectory + "meshlib" (under xunit BaseDirectory has no
        ' closing slash, unlike in the program).
        StandIn("meshlib/meshsim.exe", app & "meshlib")
        Dim ms = CType(Std("meshsimplify"), StepViewer.meshsimplify)
        Try
            MitMeldungen(Sub()
                             ms.Show()
                             ms.TextBox1.Text = "0.5"
                             ms.Button2.PerformClick()
                         End Sub)
            ' Back in the program's folder, where File > Editor starts editor.exe on the reloaded file.
            Assert.Equal(app, Directory.GetCurrentDirectory())
        Finally
            ChDir(cwd)
        End Try
        Assert.True(File.Exists(M.datei_name))
        Assert.InRange(M.nel, 70, 130)
        Assert.True(M.neck < 121)
        Assert.Equal("Old Number of Polygons:    200", ms.Label2.Text)
        Assert.Equal("New Number of Polygons: " & Str(M.nel), ms.Label3.Text)
        Dim differenz = ms.Label6.Text
        ms.Close()
        ' Opened again, the window shows the same share.
        ms = CType(Std("meshsimplify"), StepViewer.meshsimplify)
        ms.Show()
        Assert.Equal(differenz, ms.Label6.Text)
        ms.Close()
    End Sub

    <Fact>
    Public Sub CheckNumbering_MeakonxpMergesDuplicatedNodes()
        ' Two triangles that share an edge, each with its own copy of the edge's nodes.
        ObjLaden({"v 0 0 0", "v 1 0 0", "v 0 1 0", "v 1 0 0", "v 1 1 0", "v 0 1 0", "f 1 2 3", "f 4 5 6"})
        StandIn("meakonxp.exe", app)
        M.kantenmodell_modus = 0
        Dim sb = CType(Std("sauber"), StepViewer.sauber)
        Try
            MitMeldungen(Sub()
                             sb.Show()
                             sb.CheckBox1.Checked = True
                             sb.Button2.PerformClick()
                             ' sauber's timer reads the result marker.
                             Dim bis = Date.Now.AddSeconds(20)
                             Do While Not sb.Label6.Text.Contains("nodal points") And Date.Now < bis
                                 Application.DoEvents()
                                 Threading.Thread.Sleep(20)
                             Loop
                         End Sub)
        Finally
            ChDir(cwd)
        End Try
        Assert.Equal({4, 2, 2}, {M.neck, M.nel, M.nfla})
        Assert.Equal({2, 4, 3}, {M.in7(2, 1), M.in7(2, 2), M.in7(2, 3)})
        Assert.Equal("Structure model has  4 nodal points and  2 elements and  1 element groups", sb.Label6.Text)
        Assert.False(File.Exists(Path.Combine(app, "means.yes")))
        sb.Close()
    End Sub

    ' The editor processes running now: their ids and command lines.
    Private Shared Function Editoren() As Dictionary(Of Integer, String)
        Dim d As New Dictionary(Of Integer, String)
        For Each p In Directory.GetDirectories("/proc")
            Dim id As Integer
            If Not Integer.TryParse(Path.GetFileName(p), id) Then Continue For
            Try
                Dim zeile = File.ReadAllText(Path.Combine(p, "cmdline")).Replace(vbNullChar, " ")
                If zeile.Contains("editor.exe") Then d(id) = zeile
            Catch ex As IOException
            End Try
        Next
        Return d
    End Function

    <Fact>
    Public Sub Editor_OpensTheModelFile()
        ObjLaden({"v 0 0 0", "v 1 0 0", "v 0 1 0", "f 1 2 3"})
        Dim vorher = Editoren()
        ChDir(BinDir)
        Try
            Klick(F1.RibbonLabel2)
        Finally
            ChDir(cwd)
        End Try
        Dim neu As KeyValuePair(Of Integer, String) = Nothing
        Dim bis = Date.Now.AddSeconds(10)
        Do While neu.Key = 0 And Date.Now < bis
            neu = Editoren().FirstOrDefault(Function(e) Not vorher.ContainsKey(e.Key))
            Threading.Thread.Sleep(100)
        Loop
        Assert.NotEqual(0, neu.Key)
        Process.GetProcessById(neu.Key).Kill()
        Assert.EndsWith("editor.exe " & M.datei_name & " ", neu.Value)
    End Sub
End Class
