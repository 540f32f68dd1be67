Imports System.Text
Imports DX11Engine
Imports SlimDX

''' <summary>The model readers, each through a class derived from it as a caller writes one, on files the tests make.</summary>
Public Class ReaderTests
    Class Mup
        Inherits MUPReader
        Public Sub New(file As String)
            ReadMUPFile(file)
        End Sub
        Public Function Triangles() As Integer()
            Return EKNData.SelectMany(Function(e) {e.ek1, e.ek2, e.ek3}).ToArray()
        End Function
        Public Function GroupStarts() As Integer()
            Return EKNOffset.ToArray()
        End Function
        Public Function ErrorText() As String
            Return ErrorDescription(1)
        End Function
    End Class

    Class Stl
        Inherits STLReader
        Public Sub New(file As String, compact As Boolean)
            ReadSTLFile(file, compact)
        End Sub
    End Class

    Class Studio
        Inherits StudioReader
        Public Sub New(file As String)
            Read3DSFile(file)
        End Sub
        Public ReadOnly Property Objects As List(Of StudioObject)
            Get
                Return StudioObjectList
            End Get
        End Property
    End Class

    Class XModel
        Inherits XFileReader
        Public Sub New(file As String)
            ReadXFile(file)
            CreateRawData()
        End Sub
        Public ReadOnly Property Indices As Integer()
            Get
                Return RawIndex
            End Get
        End Property
        Public ReadOnly Property Positions As Vector3()
            Get
                Return RawPosition
            End Get
        End Property
        Public ReadOnly Property Normals As Vector3()
            Get
                Return RawNormal
            End Get
        End Property
        Public ReadOnly Property UVs As Vector2()
            Get
                Return RawUV
            End Get
        End Property
    End Class

    ' X runs 5, 3, 4, 0: the first value is a new minimum and must still count as the maximum.
    Private Shared ReadOnly Points As Vector3() = {New Vector3(5, 0, 0), New Vector3(3, 1, 0), New Vector3(4, 0, 2), New Vector3(0, -1, 1)}

    Private Shared Sub BoxIs(m As ModelMetrics, minX!, maxX!, minY!, maxY!, minZ!, maxZ!)
        Assert.Equal({minX, maxX, minY, maxY, minZ, maxZ}, {m.MinX, m.MaxX, m.MinY, m.MaxY, m.MinZ, m.MaxZ})
        Assert.Equal({maxX - minX, maxY - minY, maxZ - minZ}, {m.DimX, m.DimY, m.DimZ})
        Assert.Equal((minX + maxX) / 2, m.OffX)
    End Sub

    ''' <summary>Text placed at 1-based columns, as the MUP format's fixed columns want it.</summary>
    Private Shared Function Cols(ParamArray parts As Object()) As String
        Dim sb As New StringBuilder()
        For i = 0 To parts.Length - 1 Step 2
            sb.Append(" "c, Math.Max(0, CInt(parts(i)) - 1 - sb.Length)).Append(parts(i + 1))
        Next
        Return sb.ToString()
    End Function

    Private Shared Function MupFile(types As String(), colors As Integer()) As String
        Dim l As New List(Of String) From {"$NGR", "ANZAHL ELEMENTE: 2", "ANZAHL ELEMENTGRUPPEN: " & types.Length, "", ""}
        For g = 0 To types.Length - 1
            l.Add(Cols(1, g + 1, 24, types(g), 37, "ISOTROP", 57, colors(g)))
        Next
        l.AddRange({"$EKN", "", "", Cols(7, 1, 12, 1, 19, 2, 26, 3), Cols(7, types.Length, 12, 1, 19, 3, 26, 4)})
        l.AddRange({"$COOR", "GESAMTKNOTEN:  4", "ECKKNOTEN:  4", "CADKNOTEN:  4", ""})
        For Each p In Points
            l.Add(Cols(1, 1, 17, p.X, 32, p.Y, 47, p.Z))
        Next
        l.Add("-ENDE-")
        Dim f = Path.Combine(NewTempDir(), "m.mup")
        File.WriteAllLines(f, l)
        Return f
    End Function

    <Fact>
    Public Sub MupGivesTrianglesColoursAndMetrics()
        Dim m As New Mup(MupFile({"SHEL3", "SHEL3"}, {&HFF0000, &HFF}))
        Assert.True(m.IsValid)
        Assert.False(m.Is2D)
        Assert.Equal(Points, m.GetVertices())
        Assert.Equal({0, 1, 2, 0, 2, 3}, m.Triangles())
        Assert.Equal({0, 1, 2}, m.GroupStarts())
        Assert.Equal({Drawing.Color.FromArgb(255, 0, 0), Drawing.Color.FromArgb(0, 0, 255)}, m.GetColors())
        BoxIs(m.Metrics, 0, 5, -1, 1, 0, 2)
        Assert.True(New Mup(MupFile({"LINE2"}, {0})).Is2D)
        ' A $ZOOM block that ends after its six values, or after its two flag lines, leaves the next block to be read.
        For Each zoomEnd In {"", " 0| 1|"}
            Dim f = MupFile({"SHEL3"}, {0})
            Dim zoom = ("$ZOOM|0|0|0|0|0|0|" & zoomEnd).Split("|"c).Where(Function(s) s <> "")
            File.WriteAllLines(f, File.ReadAllLines(f).SelectMany(Function(s) If(s = "$COOR", zoom.Append(s), {s})))
            Dim zoomed As New Mup(f)
            Assert.True(zoomed.IsValid)
            Assert.Equal(Points, zoomed.GetVertices())
        Next
    End Sub

    <Fact>
    Public Sub MupRejectsMixedUnknownAndIncompleteFiles()
        Dim mixed As New Mup(MupFile({"SHEL3", "LINE2"}, {0, 0}))
        Assert.False(mixed.IsValid)
        Assert.Equal(EngineResult.UnsupportedFileFormat, mixed.LastError)
        Assert.Equal(EngineResult.UnsupportedFileFormat, New Mup(MupFile({"QUAD4"}, {0})).LastError)
        Dim f = MupFile({"SHEL3"}, {0})
        File.WriteAllLines(f, File.ReadAllLines(f).TakeWhile(Function(s) s <> "$COOR"))
        Dim noCoor As New Mup(f)
        Assert.Equal(EngineResult.InvalidFileFormat, noCoor.LastError)
        Assert.False(noCoor.IsValid)
        Assert.NotEqual("", noCoor.ErrorText())
        Assert.Equal(EngineResult.FileNotFound, New Mup(f & ".none").LastError)
        Dim noGroup As New Mup(MupFile(New String() {}, New Integer() {}))
        Assert.Equal(EngineResult.InvalidFileFormat, noGroup.LastError)
        Assert.False(noGroup.IsValid)
    End Sub

    ' Two facets sharing an edge: (p0 p1 p2) and (p0 p2 p3).
    Private Shared Function StlAscii() As String
        Dim sb As New StringBuilder("solid two" & vbLf)
        For Each t In {New Integer() {0, 1, 2}, New Integer() {0, 2, 3}, New Integer() {0, 0, 1}}
            sb.Append(" facet normal 0 0 1" & vbLf & "  outer loop" & vbLf)
            For k = 0 To 2
                Dim p = Points(t(k))
                sb.Append(FormattableString.Invariant($"   vertex {p.X} {p.Y} {p.Z}") & vbLf)
            Next
            sb.Append("  endloop" & vbLf & " endfacet" & vbLf)
        Next
        Dim f = Path.Combine(NewTempDir(), "a.stl")
        File.WriteAllText(f, sb.Append("endsolid two" & vbLf).ToString())
        Return f
    End Function

    Private Shared Function StlBinary(facets As Integer, written As Integer, Optional header As String = "") As String
        Dim f = Path.Combine(NewTempDir(), "b.stl")
        Using w As New BinaryWriter(File.Create(f))
            w.Write(Encoding.ASCII.GetBytes(header.PadRight(80, ChrW(0))))
            w.Write(CUInt(facets))
            For Each t In {New Integer() {0, 1, 2}, New Integer() {0, 2, 3}}.Take(written)
                w.Write(0F) : w.Write(0F) : w.Write(1.0F)
                For Each k In t
                    w.Write(Points(k).X) : w.Write(Points(k).Y) : w.Write(Points(k).Z)
                Next
                w.Write(CUShort(0))
            Next
        End Using
        Return f
    End Function

    <Fact>
    Public Sub StlAsciiAndBinaryWithAndWithoutCompact()
        ' ASCII, compact: shared corners merged, the degenerate third facet dropped.
        Dim a As New Stl(StlAscii(), True)
        Assert.True(a.IsValid)
        Assert.Equal("ASCII", a.FileFormat)
        Assert.Equal(Points, a.GetVertices())
        Assert.Equal({0, 1, 2, 0, 2, 3}, a.GetIndices())
        Assert.Equal({New Vector3(0, 0, 1), New Vector3(0, 0, 1)}, a.GetNormals())
        BoxIs(a.Metrics, 0, 5, -1, 1, 0, 2)
        ' Binary without compact: every corner is its own vertex.
        Dim b As New Stl(StlBinary(2, 2), False)
        Assert.True(b.IsValid)
        Assert.Equal("Binary", b.FileFormat)
        Assert.Equal(6, b.GetVertices().Length)
        Assert.Equal({0, 1, 2, 3, 4, 5}, b.GetIndices())
        Assert.Equal(Points(3), b.GetVertices()(5))
        BoxIs(b.Metrics, 0, 5, -1, 1, 0, 2)
        ' Binary with compact, its header beginning "solid" as many exporters write it: the same four points as the ASCII file.
        Assert.Equal(Points, New Stl(StlBinary(2, 2, "solid part"), True).GetVertices())
    End Sub

    <Fact>
    Public Sub StlTruncatedBinaryIsInvalid()
        Dim t As New Stl(StlBinary(2, 1), True)
        Assert.False(t.IsValid)
        Assert.Equal(EngineResult.Exception, t.LastError)
    End Sub

    Private Shared Function Chunk(id As Integer, ParamArray body As Byte()()) As Byte()
        Dim data = body.SelectMany(Function(b) b).ToArray()
        Return BitConverter.GetBytes(CUShort(id)).Concat(BitConverter.GetBytes(CUInt(6 + data.Length))).Concat(data).ToArray()
    End Function

    Private Shared Function Studio3ds(withVersion As Boolean) As String
        Dim verts = BitConverter.GetBytes(CUShort(4)).Concat(Points.SelectMany(Function(p) BitConverter.GetBytes(p.X).Concat(BitConverter.GetBytes(p.Y)).Concat(BitConverter.GetBytes(p.Z)))).ToArray()
        Dim faces = BitConverter.GetBytes(CUShort(2)).Concat(New Integer() {0, 1, 2, 0, 0, 2, 3, 0}.SelectMany(Function(i) BitConverter.GetBytes(CUShort(i)))).ToArray()
        Dim mesh = Chunk(&H4000, Encoding.ASCII.GetBytes("box" & vbNullChar), Chunk(&H4100, Chunk(&H4110, verts), Chunk(&H4120, faces)))
        Dim main = Chunk(&H3D3D, mesh)
        Dim root = If(withVersion, Chunk(&H4D4D, Chunk(2, BitConverter.GetBytes(3UI)), main), Chunk(&H4D4D, main))
        Dim f = Path.Combine(NewTempDir(), "m.3ds")
        File.WriteAllBytes(f, root)
        Return f
    End Function

    <Fact>
    Public Sub StudioReadsObjectsAndMetrics()
        For Each withVersion In {False, True}
            Dim s As New Studio(Studio3ds(withVersion))
            Assert.True(s.IsValid, "version chunk: " & withVersion)
            Assert.Equal("box", s.Objects.Single().Name)
            Assert.Equal(Points, s.Objects(0).VertexBuffer)
            Assert.Equal({0, 1, 2, 0, 2, 3}, s.Objects(0).IndexBuffer)
            BoxIs(s.Objects(0).Metrics, 0, 5, -1, 1, 0, 2)
            BoxIs(s.Metrics, 0, 5, -1, 1, 0, 2)
        Next
        ' The root chunk's length must be the file's.
        Dim f = Studio3ds(False)
        File.WriteAllBytes(f, File.ReadAllBytes(f).Concat({0, 0}).ToArray())
        Assert.False(New Studio(f).IsValid)
    End Sub

    ''' <summary>The .x reader's bounding box (its parsing is tested with the SlimDX stand-in).</summary>
    <Fact>
    Public Sub XFileMetricsTakeEveryPoint()
        Dim f = Path.Combine(NewTempDir(), "t.x")
        File.WriteAllText(f, "xof 0303txt 0032" & vbLf & "Mesh T { 4; 5.0;0.0;0.0;, 3.0;1.0;0.0;, 4.0;0.0;2.0;, 0.0;-1.0;1.0;;" & vbLf &
                          " 2; 3;0,1,2;, 3;0,2,3;; }" & vbLf)
        Using x As New XModel(f)
            Assert.True(x.RawDataExists, x.LastError.ToString())
            BoxIs(x.Metrics, 0, 5, -1, 1, 0, 2)
        End Using
    End Sub
End Class
