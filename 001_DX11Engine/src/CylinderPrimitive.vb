' Builds the triangle mesh of a closed cylinder along the Z axis, centered at the origin, for the
' Primitive3D base. CreateCylinder lays out a top center, a top ring, a bottom ring and a bottom
' center. It indexes them as a top fan, a side band of quads and a bottom fan, then stores one
' face normal per triangle. The constructor calls CreateContentObject only after these arrays are
' filled.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class CylinderPrimitive
    Inherits Primitive3D

    Public Sub New(ByVal dX11Device As DX11Device, ByVal height As Single, ByVal radius As Single, ByVal segments As Integer, ByVal smooth As Boolean)
        MyBase.New(dX11Device)
        If LastError <> EngineResultType.EngineResult.OK Then Exit Sub

        CreateCylinder(Vector3.Zero, height, radius, segments)

        CreateContentObject(smooth)
    End Sub

    Private Sub CreateCylinder(ByVal position As Vector3, ByVal height As Single, ByVal radius As Single, ByVal columns As Integer)
        ' Fixed at 3, so there are exactly two rings and the middle loop runs once, for i = 0.
        Dim rowsCount As Integer = 3
        Dim y1 As Single = height * 0.5F
        Dim dist As Integer
        Dim x As Single = 0.0F
        Dim phiStep As Single = CSng(Math.PI * 2.0 / columns)
        Dim cosPhi As Double
        Dim sinPhi As Double


        'Cylinder top and Bottom circles
        Dim vertexCount As Integer = (rowsCount - 1) * columns + 2
        ReDim VertexArray(vertexCount - 1)

        Dim j As Integer
        Dim v As Integer
        v = 0

        'Top step
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z + y1
        v += 1
        For j = 0 To columns - 1
            x = j * phiStep
            cosPhi = Math.Cos(x)
            sinPhi = Math.Sin(x)

            VertexArray(v).X = position.X + CSng(radius * cosPhi)
            VertexArray(v).Y = position.Y + CSng(radius * sinPhi)
            VertexArray(v).Z = position.Z + y1
            v += 1
        Next 'For j

        'Middle, cylinder bottom and top
        For j = 0 To columns - 1
            x = j * phiStep
            cosPhi = Math.Cos(x)
            sinPhi = Math.Sin(x)

            VertexArray(v).X = position.X + CSng(radius * cosPhi)
            VertexArray(v).Y = position.Y + CSng(radius * sinPhi)
            VertexArray(v).Z = position.Z - y1
            v += 1
        Next 'For j

        'Bottom
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z - y1

        'Indices, triangle list
        Dim indexCount As Integer = (rowsCount - 1) * columns * 6
        ReDim IndexArray(indexCount - 1)
        v = 0

        'Top of the cylinder (triangle column)
        Dim firstIndex As Integer

        For j = 0 To columns - 2
            firstIndex = j + 1
            IndexArray(v) = 0
            IndexArray(v + 1) = firstIndex
            IndexArray(v + 2) = firstIndex + 1
            v += 3
        Next 'For j

        IndexArray(v) = 0
        IndexArray(v + 1) = columns
        IndexArray(v + 2) = 1
        v += 3

        'Middle of the cylinder (2 triangle columns)
        dist = columns
        For i As Integer = 0 To rowsCount - 3
            firstIndex = i * dist + 1

            For j = 0 To columns - 2
                ' Each quad between top vertex firstIndex + j and the bottom vertex below it,
                ' firstIndex + dist + j, is split into two triangles with the same outward
                ' winding.
                IndexArray(v) = firstIndex + j
                IndexArray(v + 1) = firstIndex + dist + j
                IndexArray(v + 2) = firstIndex + (j + 1)

                IndexArray(v + 3) = firstIndex + dist + (j + 1)
                IndexArray(v + 4) = firstIndex + (j + 1)
                IndexArray(v + 5) = firstIndex + dist + j
                v += 6
            Next 'For j

            ' The last quad wraps from column columns - 1 back to column 0, at firstIndex and
            ' firstIndex + dist.
            j = columns - 1
            IndexArray(v) = firstIndex + j
            IndexArray(v + 1) = firstIndex + dist + j
            IndexArray(v + 2) = firstIndex

            IndexArray(v + 3) = firstIndex + dist
            IndexArray(v + 4) = firstIndex
            IndexArray(v + 5) = firstIndex + dist + j
            v += 6
        Next 'For i

        'Bottom of the cylinder (triangle column)
        firstIndex = (rowsCount - 2) * dist + 1
        For j = 0 To columns - 2
            IndexArray(v) = firstIndex + j
            IndexArray(v + 1) = firstIndex + dist
            IndexArray(v + 2) = firstIndex + (j + 1)
            v += 3
        Next 'For j
        j = columns - 1
        IndexArray(v) = firstIndex + j
        IndexArray(v + 1) = firstIndex + dist
        IndexArray(v + 2) = firstIndex
        v += 3

        'Normals
        Dim primitiveCount As Integer = v \ 3
        ReDim NormalArray(primitiveCount - 1)
        Dim a As Vector3
        Dim b As Vector3

        v = 0
        For i As Integer = 0 To IndexArray.Length - 1 Step 3
            a = Vector3.Subtract(VertexArray(IndexArray(i + 1)), VertexArray(IndexArray(i)))
            b = Vector3.Subtract(VertexArray(IndexArray(i + 2)), VertexArray(IndexArray(i)))
            ' Each normal comes from the two edges leaving the triangle's first vertex. The index
            ' orders above make it point away from the axis or the caps; with 4 columns, side
            ' triangle (1, 5, 2) gives a normal along +X+Y.
            NormalArray(v) = Vector3.Normalize(Vector3.Cross(a, b))
            v += 1
        Next 'For i
    End Sub


End Class
