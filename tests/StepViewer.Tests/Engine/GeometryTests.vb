Imports DX11Engine
Imports SlimDX

''' <summary>Primitives and shapes: the vertex data they write, read back from the stand-in's buffers.</summary>
Public Class GeometryTests
    ''' <summary>Smooth: one vertex per position with averaged normals; flat: three per triangle with the face normal.</summary>
    <Fact>
    Public Sub PrimitivesBuildSmoothAndFlatPositionNormalBuffers()
        Dim dev = NewDevice()
        ' Sphere of radius 2 with 4 segments: 3 rings of 4 plus the poles, 24 triangles.
        Dim smooth As New SpherePrimitive(dev, 2, 4, True)
        Assert.Equal(EngineResult.OK, smooth.LastError)
        Assert.Equal(VertexLayout.PositionNormal, smooth.Layout)
        Dim v = BufferFloats(smooth)
        Assert.Equal(14 * 6, v.Length)
        Assert.Equal({0.0F, 0.0F, 2.0F, 0.0F, 0.0F, 1.0F}, v.Take(6).Select(Function(x) CSng(Math.Round(x, 5))).ToArray())
        ' Every smooth normal of a sphere points outward: normal · position > 0, and is unit length.
        For i = 0 To 13
            Dim p As New Vector3(v(i * 6), v(i * 6 + 1), v(i * 6 + 2))
            Dim n As New Vector3(v(i * 6 + 3), v(i * 6 + 4), v(i * 6 + 5))
            Assert.True(Vector3.Dot(p, n) > 0)
            Assert.Equal(1.0F, n.Length(), 4)
        Next
        Assert.Equal(72, BufferIndices(smooth).Length)

        Dim flat As New SpherePrimitive(dev, 2, 4, False)
        Dim f = BufferFloats(flat)
        Assert.Equal(72 * 6, f.Length)
        Assert.Equal(Enumerable.Range(0, 72).ToArray(), BufferIndices(flat))
        For t = 0 To 23
            ' The three corners of a triangle share its normal, which is perpendicular to its edges.
            Dim a As New Vector3(f(t * 18), f(t * 18 + 1), f(t * 18 + 2))
            Dim b As New Vector3(f(t * 18 + 6), f(t * 18 + 7), f(t * 18 + 8))
            Dim n As New Vector3(f(t * 18 + 3), f(t * 18 + 4), f(t * 18 + 5))
            Assert.Equal(n.X, f(t * 18 + 15)) : Assert.Equal(n.Z, f(t * 18 + 17))
            Assert.Equal(0.0F, Vector3.Dot(n, b - a), 4)
        Next

        ' The other primitives build on the same base.
        For Each p As Primitive3D In {New ConePrimitive(dev, 3, 1, 8, True), New CylinderPrimitive(dev, 3, 1, 8, False),
                                      New SuperEllipsoidPrimitive(dev, 1, 0.5, 0.5, 8, True)}
            Assert.Equal(EngineResult.OK, p.LastError)
            Assert.True(BufferFloats(p).Length > 0)
            p.Apply()
            p.Draw()
            Assert.Equal(EngineResult.OK, p.LastError)
        Next
        Assert.Equal(EngineResult.InvalidDevice, New SpherePrimitive(Nothing, 1, 4, True).LastError)
    End Sub

    <Fact>
    Public Sub ShapesWriteTheirVertexData()
        Dim dev = NewDevice()
        ' Ground 4 x 2 with 2 x 2 cells: PNT (8 floats), first vertex at (-2, 0, 1), normal up, UV (0, 0).
        Dim g = BufferFloats(New GroundPrimitive(dev, 4, 2, 2, 2))
        Assert.Equal(9 * 8, g.Length)
        Assert.Equal({-2.0F, 0, 1, 0, 1, 0, 0, 0}, g.Take(8).ToArray())
        Assert.Equal({2.0F, 0, -1, 0, 1, 0, 1, 1}, g.Skip(64).ToArray())
        ' Axis arrows, scale 3: PC, X axis from -3 to 3.
        Dim a = BufferFloats(New AxisArrows(dev, 3))
        Assert.Equal(18 * 6, a.Length)
        Assert.Equal({-3.0F, 0, 0}, a.Take(3).ToArray())
        Assert.Equal({3.0F, 0, 0}, a.Skip(6).Take(3).ToArray())
        ' UCS icon: 1188 flat PNC vertices, arrow tips at 25 x scale.
        Dim ucs As New UcsIcon(dev, 0.2F)
        Assert.Equal(1188 * 9, BufferFloats(ucs).Length)
        Assert.Equal(New Vector3(5, 0, 0), ucs.ArrowX)
        ' Environment sphere: Y is the pole axis.
        Dim env = BufferFloats(New EnvironmentSphere(dev, 8, 10))
        Assert.Equal({0.0F, 10, 0}, env.Take(3).ToArray())
        ' Background: gradient quad, top colour on the upper corners.
        Dim bg = BufferFloats(New Background(dev, Drawing.Color.Red, Drawing.Color.Blue))
        Assert.Equal({-1.0F, 1, 1, 1, 0, 0}, bg.Take(6).ToArray())
        Assert.Equal({-1.0F, -1, 1, 0, 0, 1}, bg.Skip(12).Take(6).ToArray())
        Assert.True(BufferFloats(New AxisSphere(dev, 1, 16)).Length > 0)
        Assert.True(BufferFloats(New Backdrop(dev)).Length > 0)
    End Sub
End Class
