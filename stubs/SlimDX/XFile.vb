' Part of the stand-in for SlimDX.Direct3D9: the text DirectX .x reader behind Mesh.FromFile.
' It reads the Mesh objects of a text .x file (also inside Frames, whose FrameTransformMatrix is
' applied), with their MeshNormals, MeshTextureCoords and MeshMaterialList (Material objects,
' inline or referenced by name, and TextureFilename). Polygons are split into triangle fans;
' a position that its faces give different normals becomes several vertices. Faces are sorted
' by material, which gives the attribute table. The vertex buffer holds per vertex: position
' (3 floats), then the normal (3 floats) and the texture coordinate (2 floats) when the file has
' them; indices are 16 bit, or 32 bit above 65535 vertices. Binary and compressed files are refused.
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text

Namespace SlimDX.Direct3D9

    Friend Module XFile

        ''' <summary>A data object: its type, name, numbers and strings in order, and child objects.</summary>
        Private Class XObject
            Public Type As String
            Public Name As String
            Public ReadOnly Values As New List(Of Object)
            Public ReadOnly Children As New List(Of XObject)
            Public Function Number(i As Integer) As Double
                Return CDbl(Values(i))
            End Function
        End Class

        Private Class MeshPart
            Public Positions As New List(Of Vector3)
            Public Faces As New List(Of Integer())
            Public Normals As List(Of Vector3)
            Public NormalFaces As List(Of Integer())
            Public UVs As List(Of Vector2)
            Public FaceMaterials As Integer()
            Public Materials As New List(Of ExtendedMaterial)
        End Class

        Public Function Load(fileName As String) As Mesh
            Dim bytes = File.ReadAllBytes(fileName)
            Dim header = If(bytes.Length >= 16, Encoding.ASCII.GetString(bytes, 0, 16), "")
            If Not header.StartsWith("xof ") Then Throw New InvalidDataException("Mesh.FromFile: not a DirectX .x file: " & fileName)
            ' The .x loader of D3DX also reads the binary ("bin ") and compressed ("tzip", "bzip")
            ' forms of the format, which this one turns away with NotSupportedException.
            If header.Substring(8, 4) <> "txt " Then Throw New NotSupportedException("Mesh.FromFile: only text .x files are read by the SlimDX stand-in (this one is '" & header.Substring(8, 4).Trim() & "').")

            Dim tokens = Tokenize(Encoding.ASCII.GetString(bytes, 16, bytes.Length - 16))
            Dim pos = 0
            Dim top As New List(Of XObject)
            While pos < tokens.Count
                Dim t = tokens(pos)
                If t = "template" Then
                    pos += 2
                    SkipBlock(tokens, pos)
                ElseIf t = "{" Then
                    SkipBlock(tokens, pos)
                Else
                    top.Add(ParseObject(tokens, pos))
                End If
            End While

            Dim named As New Dictionary(Of String, XObject)(StringComparer.Ordinal)
            For Each o In top
                If o.Name IsNot Nothing Then named(o.Name) = o
            Next

            Dim parts As New List(Of MeshPart)
            CollectMeshes(top, Matrix.Identity, named, parts)
            If parts.Count = 0 Then Throw New InvalidDataException("Mesh.FromFile: the file holds no Mesh: " & fileName)
            Return BuildMesh(parts)
        End Function

        Private Function Tokenize(text As String) As List(Of String)
            Dim tokens As New List(Of String)
            Dim i = 0
            Dim n = text.Length
            While i < n
                Dim c = text(i)
                If Char.IsWhiteSpace(c) OrElse c = ","c OrElse c = ";"c Then
                    i += 1
                ElseIf c = "/"c AndAlso i + 1 < n AndAlso text(i + 1) = "/"c OrElse c = "#"c Then
                    While i < n AndAlso text(i) <> vbLf
                        i += 1
                    End While
                ElseIf c = "{"c OrElse c = "}"c Then
                    tokens.Add(c.ToString())
                    i += 1
                ElseIf c = "<"c Then
                    Dim e = text.IndexOf(">"c, i)
                    i = If(e < 0, n, e + 1)
                ElseIf c = """"c Then
                    Dim e = text.IndexOf(""""c, i + 1)
                    If e < 0 Then e = n
                    tokens.Add(text.Substring(i, e - i))
                    i = e + 1
                Else
                    Dim s = i
                    While i < n AndAlso Not Char.IsWhiteSpace(text(i)) AndAlso ",;{}""".IndexOf(text(i)) < 0
                        i += 1
                    End While
                    tokens.Add(text.Substring(s, i - s))
                End If
            End While
            Return tokens
        End Function

        Private Sub SkipBlock(tokens As List(Of String), ByRef pos As Integer)
            While pos < tokens.Count AndAlso tokens(pos) <> "{"
                pos += 1
            End While
            Dim depth = 0
            Do While pos < tokens.Count
                If tokens(pos) = "{" Then depth += 1
                If tokens(pos) = "}" Then depth -= 1
                pos += 1
                If depth = 0 Then Exit Do
            Loop
        End Sub

        Private Function IsNumber(t As String) As Boolean
            Return t.Length > 0 AndAlso (Char.IsDigit(t(0)) OrElse t(0) = "-"c OrElse t(0) = "+"c OrElse t(0) = "."c)
        End Function

        ''' <summary>Type [name] { values and children }, or the reference { name }.</summary>
        Private Function ParseObject(tokens As List(Of String), ByRef pos As Integer) As XObject
            Dim o As New XObject
            If tokens(pos) = "{" Then
                ' A reference to a named object.
                o.Type = ""
                o.Name = tokens(pos + 1)
                pos += 1
                While pos < tokens.Count AndAlso tokens(pos) <> "}"
                    pos += 1
                End While
                pos += 1
                Return o
            End If
            o.Type = tokens(pos)
            pos += 1
            If pos < tokens.Count AndAlso tokens(pos) <> "{" Then
                o.Name = tokens(pos)
                pos += 1
            End If
            If pos >= tokens.Count OrElse tokens(pos) <> "{" Then Throw New InvalidDataException("Mesh.FromFile: '{' expected after " & o.Type & ".")
            pos += 1
            While pos < tokens.Count AndAlso tokens(pos) <> "}"
                Dim t = tokens(pos)
                If t.StartsWith("""") Then
                    o.Values.Add(t.Substring(1))
                    pos += 1
                ElseIf IsNumber(t) Then
                    o.Values.Add(Double.Parse(t, NumberStyles.Float, CultureInfo.InvariantCulture))
                    pos += 1
                Else
                    ' A child object: Type [name] { ... } or a reference { name }.
                    o.Children.Add(ParseObject(tokens, pos))
                End If
            End While
            If pos >= tokens.Count Then Throw New InvalidDataException("Mesh.FromFile: '}' missing at the end of " & o.Type & ".")
            pos += 1
            Return o
        End Function

        Private Sub CollectMeshes(objects As List(Of XObject), transform As Matrix, named As Dictionary(Of String, XObject), parts As List(Of MeshPart))
            For Each o In objects
                Select Case o.Type
                    Case "Frame"
                        Dim local = Matrix.Identity
                        Dim ftm = o.Children.Find(Function(c) c.Type = "FrameTransformMatrix")
                        If ftm IsNot Nothing Then
                            local = New Matrix With {
                                .M11 = CSng(ftm.Number(0)), .M12 = CSng(ftm.Number(1)), .M13 = CSng(ftm.Number(2)), .M14 = CSng(ftm.Number(3)),
                                .M21 = CSng(ftm.Number(4)), .M22 = CSng(ftm.Number(5)), .M23 = CSng(ftm.Number(6)), .M24 = CSng(ftm.Number(7)),
                                .M31 = CSng(ftm.Number(8)), .M32 = CSng(ftm.Number(9)), .M33 = CSng(ftm.Number(10)), .M34 = CSng(ftm.Number(11)),
                                .M41 = CSng(ftm.Number(12)), .M42 = CSng(ftm.Number(13)), .M43 = CSng(ftm.Number(14)), .M44 = CSng(ftm.Number(15))}
                        End If
                        CollectMeshes(o.Children, local * transform, named, parts)
                    Case "Mesh"
                        parts.Add(ReadMesh(o, transform, named))
                    Case ""
                        ' A reference at file level or in a frame: a named Mesh or Frame.
                        Dim target As XObject = Nothing
                        If named.TryGetValue(o.Name, target) AndAlso (target.Type = "Mesh" OrElse target.Type = "Frame") Then
                            CollectMeshes(New List(Of XObject) From {target}, transform, named, parts)
                        End If
                End Select
            Next
        End Sub

        Private Function ReadFaces(o As XObject, ByRef i As Integer) As List(Of Integer())
            Dim count = CInt(o.Number(i))
            i += 1
            Dim faces As New List(Of Integer())(count)
            For f = 0 To count - 1
                Dim n = CInt(o.Number(i))
                i += 1
                Dim face(n - 1) As Integer
                For k = 0 To n - 1
                    face(k) = CInt(o.Number(i))
                    i += 1
                Next
                faces.Add(face)
            Next
            Return faces
        End Function

        Private Function ReadMesh(o As XObject, transform As Matrix, named As Dictionary(Of String, XObject)) As MeshPart
            Dim m As New MeshPart
            Dim i = 0
            Dim nv = CInt(o.Number(i))
            i += 1
            For v = 0 To nv - 1
                m.Positions.Add(Vector3.TransformCoordinate(New Vector3(CSng(o.Number(i)), CSng(o.Number(i + 1)), CSng(o.Number(i + 2))), transform))
                i += 3
            Next
            m.Faces = ReadFaces(o, i)

            For Each c In o.Children
                Select Case c.Type
                    Case "MeshNormals"
                        Dim j = 0
                        Dim nn = CInt(c.Number(j))
                        j += 1
                        m.Normals = New List(Of Vector3)(nn)
                        For v = 0 To nn - 1
                            m.Normals.Add(Vector3.Normalize(Vector3.TransformNormal(New Vector3(CSng(c.Number(j)), CSng(c.Number(j + 1)), CSng(c.Number(j + 2))), transform)))
                            j += 3
                        Next
                        m.NormalFaces = ReadFaces(c, j)
                    Case "MeshTextureCoords"
                        Dim nt = CInt(c.Number(0))
                        m.UVs = New List(Of Vector2)(nt)
                        For v = 0 To nt - 1
                            m.UVs.Add(New Vector2(CSng(c.Number(1 + 2 * v)), CSng(c.Number(2 + 2 * v))))
                        Next
                    Case "MeshMaterialList"
                        Dim nIdx = CInt(c.Number(1))
                        ReDim m.FaceMaterials(m.Faces.Count - 1)
                        For f = 0 To m.Faces.Count - 1
                            ' Fewer indices than faces: the last one holds for the rest.
                            m.FaceMaterials(f) = CInt(c.Number(2 + Math.Min(f, nIdx - 1)))
                        Next
                        For Each mc In c.Children
                            Dim mat = mc
                            If mc.Type = "" Then named.TryGetValue(mc.Name, mat)
                            If mat IsNot Nothing AndAlso mat.Type = "Material" Then m.Materials.Add(ReadMaterial(mat))
                        Next
                End Select
            Next
            Return m
        End Function

        ''' <summary>Material { faceColor RGBA; power; specular RGB; emissive RGB; [TextureFilename] };
        ''' the .x material has no ambient colour, so Ambient stays black.</summary>
        Private Function ReadMaterial(o As XObject) As ExtendedMaterial
            Dim mat As New Material With {
                .Diffuse = New Color4(CSng(o.Number(3)), CSng(o.Number(0)), CSng(o.Number(1)), CSng(o.Number(2))),
                .Power = CSng(o.Number(4)),
                .Specular = New Color4(1.0F, CSng(o.Number(5)), CSng(o.Number(6)), CSng(o.Number(7))),
                .Emissive = New Color4(1.0F, CSng(o.Number(8)), CSng(o.Number(9)), CSng(o.Number(10))),
                .Ambient = New Color4()}
            Dim texture As String = Nothing
            Dim tf = o.Children.Find(Function(c) c.Type = "TextureFilename" OrElse c.Type = "TextureFileName")
            If tf IsNot Nothing AndAlso tf.Values.Count > 0 Then texture = CStr(tf.Values(0))
            Return New ExtendedMaterial With {.MaterialD3D = mat, .TextureFileName = texture}
        End Function

        Private Function BuildMesh(parts As List(Of MeshPart)) As Mesh
            Dim hasNormals = parts.TrueForAll(Function(p) p.Normals IsNot Nothing)
            Dim hasUV = parts.TrueForAll(Function(p) p.UVs IsNot Nothing)
            Dim hasMaterials = parts.Exists(Function(p) p.FaceMaterials IsNot Nothing)

            Dim positions As New List(Of Vector3)
            Dim normals As New List(Of Vector3)
            Dim uvs As New List(Of Vector2)
            Dim triangles As New List(Of Integer())   ' three vertex indices and the attribute id
            Dim materials As New List(Of ExtendedMaterial)

            For Each p In parts
                Dim baseVertex = positions.Count
                Dim baseMaterial = materials.Count
                ' Vertex v first takes the normal of the first corner that uses it; a corner with
                ' another normal gets an added vertex.
                Dim assigned(p.Positions.Count - 1) As Integer
                For v = 0 To p.Positions.Count - 1
                    assigned(v) = -1
                    positions.Add(p.Positions(v))
                    normals.Add(New Vector3())
                    uvs.Add(If(hasUV AndAlso v < p.UVs.Count, p.UVs(v), New Vector2()))
                Next
                Dim extra As New Dictionary(Of Long, Integer)
                For f = 0 To p.Faces.Count - 1
                    Dim face = p.Faces(f)
                    Dim corners(face.Length - 1) As Integer
                    For k = 0 To face.Length - 1
                        Dim v = face(k)
                        Dim vertex = baseVertex + v
                        If hasNormals Then
                            Dim nIndex = p.NormalFaces(f)(k)
                            If assigned(v) = -1 Then
                                assigned(v) = nIndex
                                normals(vertex) = p.Normals(nIndex)
                            ElseIf assigned(v) <> nIndex Then
                                Dim key = CLng(v) * &H100000000L + nIndex
                                If Not extra.TryGetValue(key, vertex) Then
                                    vertex = positions.Count
                                    positions.Add(p.Positions(v))
                                    normals.Add(p.Normals(nIndex))
                                    uvs.Add(uvs(baseVertex + v))
                                    extra(key) = vertex
                                End If
                            End If
                        End If
                        corners(k) = vertex
                    Next
                    Dim attribute = If(p.FaceMaterials Is Nothing, 0, baseMaterial + p.FaceMaterials(f))
                    For k = 1 To face.Length - 2
                        triangles.Add(New Integer() {corners(0), corners(k), corners(k + 1), attribute})
                    Next
                Next
                materials.AddRange(p.Materials)
            Next

            ' Faces sorted by attribute (OrderBy is stable), then one attribute range per attribute id.
            Dim sorted = triangles.OrderBy(Function(t) t(3)).ToList()
            Dim table As New List(Of AttributeRange)
            Dim s = 0
            While s < sorted.Count
                Dim e = s
                Dim lo = Integer.MaxValue, hi = -1
                While e < sorted.Count AndAlso sorted(e)(3) = sorted(s)(3)
                    For k = 0 To 2
                        lo = Math.Min(lo, sorted(e)(k))
                        hi = Math.Max(hi, sorted(e)(k))
                    Next
                    e += 1
                End While
                table.Add(New AttributeRange With {.AttribId = sorted(s)(3), .FaceStart = s, .FaceCount = e - s, .VertexStart = lo, .VertexCount = hi - lo + 1})
                s = e
            End While

            ' Vertex declaration and buffer.
            Dim decl As New List(Of VertexElement)
            Dim fvf = VertexFormat.Position
            decl.Add(New VertexElement(0, 0, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Position, 0))
            Dim stride As Short = 12
            If hasNormals Then
                decl.Add(New VertexElement(0, stride, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Normal, 0))
                stride += 12S
                fvf = fvf Or VertexFormat.Normal
            End If
            If hasUV Then
                decl.Add(New VertexElement(0, stride, DeclarationType.Float2, DeclarationMethod.Default, DeclarationUsage.TextureCoordinate, 0))
                stride += 8S
                fvf = fvf Or VertexFormat.Texture1
            End If
            decl.Add(VertexElement.VertexDeclarationEnd)

            Dim vb As New MemoryStream()
            Dim w As New BinaryWriter(vb)
            For v = 0 To positions.Count - 1
                w.Write(positions(v).X) : w.Write(positions(v).Y) : w.Write(positions(v).Z)
                If hasNormals Then w.Write(normals(v).X) : w.Write(normals(v).Y) : w.Write(normals(v).Z)
                If hasUV Then w.Write(uvs(v).X) : w.Write(uvs(v).Y)
            Next
            w.Flush()

            ' In D3DX the index size follows the MeshFlags given to Mesh.FromFile (Use32Bit). Here
            ' only the vertex count decides, so 65535 vertices still get 16-bit indices and 65536
            ' get 32-bit ones.
            Dim use32 = positions.Count > 65535
            Dim ib As New MemoryStream()
            Dim wi As New BinaryWriter(ib)
            For Each t In sorted
                For k = 0 To 2
                    If use32 Then wi.Write(CUInt(t(k))) Else wi.Write(CUShort(t(k)))
                Next
            Next
            wi.Flush()

            Return New Mesh(sorted.Count, positions.Count, decl.ToArray(), fvf, vb.ToArray(), ib.ToArray(),
                            If(use32, Format.Index32, Format.Index16), table.ToArray(),
                            If(hasMaterials AndAlso materials.Count > 0, materials.ToArray(), Nothing))
        End Function

    End Module

End Namespace
