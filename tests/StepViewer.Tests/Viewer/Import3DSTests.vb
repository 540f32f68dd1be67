Imports System.Text
Imports M = StepViewer.Module1

''' <summary>
''' The 3DS import as the user runs it: the _3ds form opens its file dialog on Load,
''' the file picked there is read, listed, turned into the model and saved as netz.fem.
''' </summary>
Public Class Import3DSTests
    ' Sets up Form1 and the folders (MUP folder = its temp folder), as for the other file jobs.
    Private ReadOnly dir As String = Einrichten()

    Private Shared Function Chunk(id As Integer, ParamArray teile As Byte()()) As Byte()
        Dim daten = teile.SelectMany(Function(t) t).ToArray()
        Return BitConverter.GetBytes(CUShort(id)).Concat(BitConverter.GetBytes(CUInt(6 + daten.Length))).Concat(daten).ToArray()
    End Function

    Private Shared Function Netz(name As String, punkte As Single(), dreiecke As Integer()) As Byte()
        Dim v = BitConverter.GetBytes(CUShort(punkte.Length \ 3)).Concat(punkte.SelectMany(Function(p) BitConverter.GetBytes(p))).ToArray()
        Dim f = BitConverter.GetBytes(CUShort(dreiecke.Length \ 3)).Concat(Enumerable.Range(0, dreiecke.Length \ 3).SelectMany(
            Function(i) {dreiecke(3 * i), dreiecke(3 * i + 1), dreiecke(3 * i + 2), 0}.SelectMany(Function(x) BitConverter.GetBytes(CUShort(x))))).ToArray()
        Return Chunk(&H4000, Encoding.ASCII.GetBytes(name & vbNullChar), Chunk(&H4100, Chunk(&H4110, v), Chunk(&H4120, f)))
    End Function

    <Fact>
    Public Sub Import3ds_TwoMeshesBecomeTwoPartsAndAreSaved()
        Dim datei = Path.Combine(dir, "zwei.3ds")
        File.WriteAllBytes(datei, Chunk(&H4D4D, Chunk(&H3D3D,
            Netz("eins", {0, 0, 0, 1, 0, 0, 0, 1, 0}, {0, 1, 2}),
            Netz("zwei", {5, 0, 1, 6, 0, 1, 5, 1, 1, 6, 1, 2}, {0, 1, 2, 1, 3, 2}))))

        Dim f = New StepViewer._3ds()
        Dim gesehen As New List(Of String)
        ' The user picks the file in the dialog Load opens; the lists are read before the form closes.
        AddHandler f.ListBox_Triangle.SelectedIndexChanged, Sub() gesehen.Add(f.ComboBox_SubObjects.Items.Count & " " & f.ListBox_Vertex.Items(0).ToString() & " " & f.ListBox_Triangle.Items.Count)
        MitDatei(datei, Sub() f.Show())

        Assert.Equal("2 V0: (0,00, 0,00, 0,00) 1", gesehen.Single())
        Assert.Equal({7, 3, 3, 2}, {M.neck, M.nel, M.nfla, M.ngrup})
        Assert.Equal({1, 2, 2}, {M.le(1), M.le(2), M.le(3)})
        ' Triangle 2 of mesh 2 (1, 3, 2) on nodes 4 + 1-based index.
        Assert.Equal({5, 7, 6}, {M.in7(3, 1), M.in7(3, 2), M.in7(3, 3)})
        Assert.Equal({5, 7, 6}, {M.kfl(3, 1), M.kfl(3, 2), M.kfl(3, 3)})
        Assert.Equal({6.0F, 1.0F, 2.0F}, {M.din8(7, 1) + M.xe_z, M.din8(7, 2) + M.ye_z, M.din8(7, 3) + M.ze_z})
        Assert.Equal({255, 255, 0}, {M.in5(2, 7), M.in5(2, 8), M.in5(2, 9)})
        Dim gesichert = File.ReadAllLines(Path.Combine(dir, "netz.fem"))
        Assert.Contains(gesichert, Function(z) z.StartsWith("ANZAHL ELEMENTE:") AndAlso Val(z.Substring(16)) = 3)
        Assert.Contains(gesichert, Function(z) z.StartsWith("ANZAHL GESAMTKNOTEN:") AndAlso Val(z.Substring(20)) = 7)
        ' Then a MUP and an STL added to it (Add File): the arrays grow and keep the model.
        File.WriteAllText(Path.Combine(dir, "teil.mup"), Mup)
        Laden(Path.Combine(dir, "teil.mup"), hinzu:=True)
        File.WriteAllText(Path.Combine(dir, "d.stl"), "outer loop" & vbLf & "vertex 9 0 0" & vbLf & "vertex 9 1 0" & vbLf & "vertex 8 0 0" & vbLf)
        Laden(Path.Combine(dir, "d.stl"), Function(s) s.RadioButton1, hinzu:=True)
        Assert.Equal({14, 6, 5}, {M.neck, M.nel, M.ngrup})
        Assert.Equal({5, 7, 6, 4, 5}, {M.in7(3, 1), M.in7(3, 2), M.in7(3, 3), M.le(5), M.le(6)})
        Assert.Equal({6.0F, 9.0F}, {M.din8(7, 1) + M.xe_z, M.din8(12, 1) + M.xe_z})
    End Sub
End Class
