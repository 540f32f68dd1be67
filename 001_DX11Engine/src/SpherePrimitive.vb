Imports SlimDX
Imports SlimDX.Direct3D11

''' <summary>
''' Sphere around the origin with Z as the polar axis. rows and columns both come from segments.
''' </summary>
Public Class SpherePrimitive
    Inherits Primitive3D


    ''' <summary>
    ''' segments sets both the ring count and the vertices per ring, so segments = 8 gives 7 rings
    ''' of 8 vertices plus two poles, which is 58 vertices and 336 indices.
    ''' </summary>
    Public Sub New(ByVal dX11Device As DX11Device, ByVal radius As Single, ByVal segments As Integer, ByVal smooth As Boolean)
        MyBase.New(dX11Device)
        ' If the base constructor left LastError other than OK, construction stops here and no
        ' geometry arrays are filled.
        If LastError <> EngineResultType.EngineResult.OK Then Exit Sub

        CreateSphere(Vector3.Zero, radius, segments, segments)

        ' Runs only after CreateSphere has filled VertexArray, IndexArray and NormalArray.
        CreateContentObject(smooth)
    End Sub

    ''' <summary>
    ''' Builds a top pole, rows - 1 latitude rings of columns vertices each, and a bottom pole. The
    ''' indices form a triangle fan at each pole and two triangles per quad between rings, and each
    ''' triangle gets one face normal.
    ''' </summary>
    Private Sub CreateSphere(ByVal position As Vector3, ByVal radius As Single, ByVal columns As Integer, ByVal rows As Integer)

        'Create some constants
        Dim thetaStep As Single = CSng(Math.PI / rows)
        ' thetaStep splits the pole-to-pole half turn into rows bands and phiStep splits the full
        ' turn into columns sectors, so rows = columns = 4 gives steps of 45 and 90 degrees.
        Dim phiStep As Single = CSng(Math.PI * 2.0 / columns)
        Dim sinPhi As Double
        Dim cosPhi As Double
        Dim sinTheta As Double
        Dim cosTheta As Double

        Dim phi As Single = 0.0F
        Dim theta As Single

        Dim tmpAngle As Single = (CSng(Math.PI) / 2)

        'Vertices
        Dim vertexCount As Integer = (rows - 1) * columns + 2
        ' No ring vertex is repeated at phi = 2*pi, because index wrap-around closes the seam. For
        ' rows = columns = 4 this gives 3 * 4 + 2 = 14 vertices.
        ReDim VertexArray(vertexCount - 1)

        Dim j As Integer
        Dim v As Integer
        v = 0

        'First vertex (top)
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z + radius
        v += 1
        ' Because i runs from 1 to rows - 1, no pole is generated twice. Ring i, column j lands at
        ' index (i - 1) * columns + j + 1.
        For i As Integer = 1 To rows - 1
            ' theta is latitude, so cosTheta scales the ring radius and sinTheta gives the height.
            theta = tmpAngle - i * thetaStep
            cosTheta = Math.Cos(theta)
            sinTheta = Math.Sin(theta)
            For j = 0 To columns - 1
                phi = j * phiStep
                cosPhi = Math.Cos(phi)
                sinPhi = Math.Sin(phi)
                'PositionTextured.Position
                VertexArray(v).X = position.X + CSng(radius * cosTheta * cosPhi)
                VertexArray(v).Y = position.Y + CSng(radius * cosTheta * sinPhi)
                VertexArray(v).Z = position.Z + CSng(radius * sinTheta)
                v += 1
            Next 'For j
        Next 'For i

        'Last vertex (bottom)
        VertexArray(v).X = position.X
        ' Here v is (rows - 1) * columns + 1, the last slot, which the bottom fan uses for this
        ' pole.
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z - radius

        'Indices
        Dim indexCount As Integer = (rows - 1) * columns * 6
        ' Each pole fan takes 3 * columns indices and the middle bands take 6 * columns * (rows -
        ' 2), which adds up to this size. For rows = columns = 4 that is 72.
        ReDim IndexArray(indexCount - 1)
        v = 0

        'Sphere top (triangle column)
        Dim firstIndex As Integer
        Dim secondIndex As Integer

        For j = 0 To columns - 2
            firstIndex = j + 1
            IndexArray(v) = 0
            IndexArray(v + 1) = firstIndex
            IndexArray(v + 2) = firstIndex + 1
            v += 3
        Next 'For j

        ' This closing triangle wraps from the ring's last vertex, index columns, back to its
        ' first, index 1.
        IndexArray(v) = 0
        IndexArray(v + 1) = columns
        IndexArray(v + 2) = 1
        v += 3

        ' secondIndex is the ring stride, so adding it moves to the vertex directly below in the
        ' next ring. With rows = 2 the middle loop runs zero times.
        secondIndex = columns
        'Sphere middle (2 triangle column)
        For i As Integer = 0 To rows - 3
            ' Ring i (0-based) starts at i * columns + 1, because vertex 0 is the top pole.
            firstIndex = i * secondIndex + 1

            ' Each quad becomes two triangles that share the edge from upper vertex j + 1 to lower
            ' vertex j.
            For j = 0 To columns - 2
                IndexArray(v) = firstIndex + j
                IndexArray(v + 1) = firstIndex + secondIndex + j
                IndexArray(v + 2) = firstIndex + (j + 1)

                IndexArray(v + 3) = firstIndex + secondIndex + (j + 1)
                IndexArray(v + 4) = firstIndex + (j + 1)
                IndexArray(v + 5) = firstIndex + secondIndex + j
                v += 6
            Next
            ' The last quad joins column columns - 1 back to column 0.
            j = columns - 1
            IndexArray(v) = firstIndex + j
            IndexArray(v + 1) = firstIndex + secondIndex + j
            IndexArray(v + 2) = firstIndex

            IndexArray(v + 3) = firstIndex + secondIndex
            IndexArray(v + 4) = firstIndex
            IndexArray(v + 5) = firstIndex + secondIndex + j
            v += 6
        Next 'For i

        'Sphere bottom (triangle column)
        firstIndex = (rows - 2) * secondIndex + 1
        ' firstIndex marks the last ring, so firstIndex + secondIndex is the bottom pole.
        For j = 0 To columns - 2
            IndexArray(v) = firstIndex + j
            IndexArray(v + 1) = firstIndex + secondIndex
            IndexArray(v + 2) = firstIndex + (j + 1)
            v += 3
        Next 'For j
        j = columns - 1
        IndexArray(v) = firstIndex + j
        IndexArray(v + 1) = firstIndex + secondIndex
        IndexArray(v + 2) = firstIndex
        v += 3

        'Normals
        Dim primitiveCount As Integer = v \ 3
        ' v counts the indices written, so v \ 3 is the triangle count. There is one normal per
        ' triangle, not one per vertex.
        ReDim NormalArray(primitiveCount - 1)
        Dim a As Vector3
        Dim b As Vector3

        v = 0
        For i As Integer = 0 To IndexArray.Length - 1 Step 3
            a = Vector3.Subtract(VertexArray(IndexArray(i + 1)), VertexArray(IndexArray(i)))
            b = Vector3.Subtract(VertexArray(IndexArray(i + 2)), VertexArray(IndexArray(i)))
            ' The cross product of the edges from the first vertex follows the index winding, so
            ' swapping two indices flips the normal.
            NormalArray(v) = Vector3.Normalize(Vector3.Cross(a, b))
            v += 1
        Next 'For i
    End Sub


End Class
