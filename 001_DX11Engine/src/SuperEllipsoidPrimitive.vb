' Builds the triangle mesh of a superellipsoid centered at the origin, with its poles on the Z
' axis, for the Primitive3D base. CreateSuperEllipsoid samples latitude rings between a top and a
' bottom pole vertex. It raises the cosine and sine of each angle to n1 for latitude and n2 for
' longitude while keeping their sign. It then indexes a top fan, bands of quads and a bottom fan
' and stores one face normal per triangle. The constructor uses segments for both the column and
' row counts, then calls CreateContentObject.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class SuperEllipsoidPrimitive
    Inherits Primitive3D

    Public Sub New(ByVal dX11Device As DX11Device, ByVal radius As Single, ByVal n1 As Single, ByVal n2 As Single, ByVal segments As Integer, ByVal smooth As Boolean)
        MyBase.New(dX11Device)
        If LastError <> EngineResultType.EngineResult.OK Then Exit Sub

        CreateSuperEllipsoid(Vector3.Zero, radius, n1, n2, segments, segments)

        CreateContentObject(smooth)
    End Sub


    Private Sub CreateSuperEllipsoid(ByVal position As Vector3, ByVal radius As Single, ByVal n1 As Single, ByVal n2 As Single, ByVal columns As Integer, ByVal rows As Integer)

        'Create some constants
        Dim thetaStep As Single = CSng(Math.PI / rows)
        Dim phiStep As Single = CSng(Math.PI * 2.0 / columns)

        Dim sinPhi As Double
        Dim cosPhi As Double
        Dim cosPhiPow As Double
        Dim sinPhiPow As Double

        Dim sinTheta As Double
        Dim cosTheta As Double
        Dim cosThetaPow As Double
        Dim sinThetaPow As Double

        Dim phi As Single = 0.0F
        Dim theta As Single

        Dim tmpAngle As Single = (CSng(Math.PI) / 2)

        'Vertices
        Dim vertexCount As Integer = (rows - 1) * columns + 2
        ReDim VertexArray(vertexCount - 1)

        Dim j As Integer
        Dim v As Integer
        v = 0

        'First vertex (top)
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z + radius
        v += 1
        For i As Integer = 1 To rows - 1
            ' theta runs from pi/2 - thetaStep down to -pi/2 + thetaStep, so every ring lies
            ' strictly between the poles; with 4 rows the rings sit at pi/4, 0 and -pi/4.
            theta = tmpAngle - i * thetaStep

            cosTheta = Math.Cos(theta)
            ' This is a signed power, because Math.Pow with a negative base and a non-integer
            ' exponent returns NaN; the magnitude is raised and the sign put back, so -0.5 with n1
            ' = 2 gives -0.25.
            If cosTheta > 0.0F Then
                cosThetaPow = Math.Pow(cosTheta, n1)
            ElseIf cosTheta = 0.0F Then
                cosThetaPow = 0.0F
            Else
                cosThetaPow = -Math.Pow(-cosTheta, n1)
            End If

            sinTheta = Math.Sin(theta)
            If sinTheta > 0.0F Then
                sinThetaPow = Math.Pow(sinTheta, n1)
            ElseIf sinTheta = 0.0F Then
                sinThetaPow = 0.0F
            Else
                sinThetaPow = -Math.Pow(-sinTheta, n1)
            End If
            For j = 0 To columns - 1
                phi = j * phiStep

                cosPhi = Math.Cos(phi)
                If cosPhi > 0.0F Then
                    cosPhiPow = Math.Pow(cosPhi, n2)
                ElseIf cosPhi = 0.0F Then
                    cosPhiPow = 0.0F
                Else
                    cosPhiPow = -Math.Pow(-cosPhi, n2)
                End If

                sinPhi = Math.Sin(phi)
                If sinPhi > 0.0F Then
                    sinPhiPow = Math.Pow(sinPhi, n2)
                ElseIf sinPhi = 0.0F Then
                    sinPhiPow = 0.0F
                Else
                    sinPhiPow = -Math.Pow(-sinPhi, n2)
                End If

                'PositionTextured.Position
                VertexArray(v).X = position.X + CSng(radius * cosThetaPow * cosPhiPow)
                VertexArray(v).Y = position.Y + CSng(radius * cosThetaPow * sinPhiPow)
                VertexArray(v).Z = position.Z + CSng(radius * sinThetaPow)
                v += 1
            Next 'For j
        Next 'For i

        'Last vertex (bottom)
        VertexArray(v).X = position.X
        VertexArray(v).Y = position.Y
        VertexArray(v).Z = position.Z - radius

        'Indices
        Dim indexCount As Integer = (rows - 1) * columns * 6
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

        IndexArray(v) = 0
        IndexArray(v + 1) = columns
        IndexArray(v + 2) = 1
        v += 3

        secondIndex = columns
        'Sphere middle (2 triangle column)
        For i As Integer = 0 To rows - 3
            ' This is the first vertex of ring i; the matching vertex in ring i + 1 is secondIndex
            ' (columns) further on.
            firstIndex = i * secondIndex + 1

            For j = 0 To columns - 2
                IndexArray(v) = firstIndex + j
                IndexArray(v + 1) = firstIndex + secondIndex + j
                IndexArray(v + 2) = firstIndex + (j + 1)

                IndexArray(v + 3) = firstIndex + secondIndex + (j + 1)
                IndexArray(v + 4) = firstIndex + (j + 1)
                IndexArray(v + 5) = firstIndex + secondIndex + j
                v += 6
            Next
            ' The last quad of each band wraps back to column 0 in both rings.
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
        ReDim NormalArray(primitiveCount - 1)
        Dim a As Vector3
        Dim b As Vector3

        v = 0
        For i As Integer = 0 To IndexArray.Length - 1 Step 3
            a = Vector3.Subtract(VertexArray(IndexArray(i + 1)), VertexArray(IndexArray(i)))
            b = Vector3.Subtract(VertexArray(IndexArray(i + 2)), VertexArray(IndexArray(i)))
            NormalArray(v) = Vector3.Normalize(Vector3.Cross(a, b))
            v += 1
        Next 'For i
    End Sub

End Class
