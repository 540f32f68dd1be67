' Builds the triangle mesh of a closed cone along the Z axis, centered at the origin, for the
' Primitive3D base. CreateCone fills VertexArray, IndexArray and one face normal per triangle in
' NormalArray. Only after that does the constructor call CreateContentObject. Construction stops
' early if the base constructor reported an error.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class ConePrimitive
    Inherits Primitive3D

    Public Sub New(ByVal dX11Device As DX11Device, ByVal height As Single, ByVal radius As Single, ByVal segments As Integer, ByVal smooth As Boolean)
        MyBase.New(dX11Device)
        If LastError <> EngineResultType.EngineResult.OK Then Exit Sub

        CreateCone(Vector3.Zero, height, radius, segments)

        CreateContentObject(smooth)
    End Sub


    Private Sub CreateCone(ByVal position As Vector3, ByVal height As Single, ByVal radius As Single, ByVal columns As Integer)
        Dim y1 As Single = height * 0.5F
        Dim s As Integer = columns
        Dim x As Single = 0.0F
        Dim phiStep As Single = CSng(Math.PI * 2.0 / columns)
        Dim cosPhi As Double
        Dim sinPhi As Double

        'Vertices
        Dim vertexCount As Integer = columns + 2
        ' The apex is at index 0, the base ring at 1..columns and the base center at columns + 1;
        ' 4 columns give 6 vertices.
        ReDim VertexArray(vertexCount - 1)

        Dim i As Integer
        Dim v As Integer = 0

        'Infinity of normals at the cone top
        'we need unique vertex to describe exact cone top.
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z + y1
        v += 1

        For j As Integer = 0 To columns - 1
            x = j * phiStep
            cosPhi = Math.Cos(x)
            sinPhi = Math.Sin(x)

            VertexArray(v).X = position.X + CSng(radius * cosPhi)
            VertexArray(v).Y = position.Y + CSng(radius * sinPhi)
            VertexArray(v).Z = position.Z - y1
            v += 1
        Next 'For j
        ' Bottom center
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z - y1

        'Indices
        Dim indexCount As Integer = columns * 6
        ReDim IndexArray(indexCount - 1)
        v = 0

        Dim firstIndex As Integer

        For j As Integer = 0 To columns - 2
            firstIndex = j + 1
            IndexArray(v) = 0
            IndexArray(v + 1) = firstIndex
            IndexArray(v + 2) = firstIndex + 1
            v += 3
        Next 'For j

        ' The closing side triangle wraps the last ring vertex back to vertex 1, for example (0,
        ' 4, 1) with 4 columns.
        IndexArray(v) = 0
        IndexArray(v + 1) = columns
        IndexArray(v + 2) = 1
        v += 3

        'Cone bottom (triangle column)
        firstIndex = 1
        For i = 0 To columns - 2
            IndexArray(v) = firstIndex + i
            ' firstIndex + s is columns + 1, the base center.
            IndexArray(v + 1) = firstIndex + s
            IndexArray(v + 2) = firstIndex + (i + 1)
            v += 3
        Next 'For i

        i = columns - 1
        IndexArray(v) = firstIndex + i
        IndexArray(v + 1) = firstIndex + s
        IndexArray(v + 2) = firstIndex
        v += 3

        'Normals
        Dim primitiveCount As Integer = v \ 3
        ReDim NormalArray(primitiveCount - 1)
        Dim a As Vector3
        Dim b As Vector3

        v = 0
        For j As Integer = 0 To IndexArray.Length - 1 Step 3
            a = Vector3.Subtract(VertexArray(IndexArray(j + 1)), VertexArray(IndexArray(j)))
            b = Vector3.Subtract(VertexArray(IndexArray(j + 2)), VertexArray(IndexArray(j)))
            ' The ring runs counterclockwise seen from +Z, so this cross product points outward;
            ' with 4 columns, side triangle (0, 1, 2) gives a normal with positive X, Y and Z.
            NormalArray(v) = Vector3.Normalize(Vector3.Cross(a, b))
            v += 1
        Next 'For j
    End Sub


End Class
