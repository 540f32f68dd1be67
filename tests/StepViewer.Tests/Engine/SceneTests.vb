Imports System.Reflection
Imports System.Windows.Forms
Imports DX11Engine
Imports SlimDX

''' <summary>Scenes created on a control, a frame drawn and picked; render targets and WBOIT.</summary>
Public Class SceneTests
    Private Shared Function Field(obj As Object, name As String) As Object
        Return obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    ''' <summary>The centre pixel's ray, taken 5 units along, projects back onto the centre pixel.</summary>
    Private Shared Sub RayHitsPixel(ray As Ray, viewProj As Matrix, w As Integer, h As Integer)
        Dim p = Vector3.Project(ray.Position + ray.Direction * 5, 0, 0, w, h, 0, 1, viewProj)
        Assert.Equal(w / 2, p.X, 1)
        Assert.Equal(h / 2, p.Y, 1)
    End Sub

    <Fact>
    Public Sub EverySceneDrawsAFrameAndPicks()
        Using f As New Form With {.ClientSize = New Drawing.Size(320, 240)}
            Dim p As New Panel With {.Dock = DockStyle.Fill}
            f.Controls.Add(p)
            f.Show()
            Dim w = p.ClientSize.Width, h = p.ClientSize.Height
            Dim dev = NewDevice()
            Dim sphere As New SpherePrimitive(dev, 1, 8, True)

            Dim s0 As New Scene(dev, p)
            s0.Clear() : s0.Begin() : s0.SetShader(sphere.Layout, ShaderPreset.DiffuseColor) : sphere.Apply() : sphere.Draw() : s0.Present()
            Assert.Equal(EngineResult.OK, s0.LastError)
            RayHitsPixel(s0.GetCameraRay(w \ 2, h \ 2), s0.ViewProjection, w, h)

            Dim s1 As New Scene1(dev, p)
            s1.Clear() : s1.Begin3D() : s1.SetShader(sphere.Layout, ShaderPreset1.DiffuseColor) : sphere.Draw() : s1.End3D() : s1.Present()
            Assert.Equal(EngineResult.OK, s1.LastError)
            RayHitsPixel(s1.GetCameraRay(w \ 2, h \ 2), s1.ViewProjection, w, h)

            Dim s2 As New Scene2(dev, p)
            s2.Clear() : s2.Begin3D() : s2.SetShader(sphere.Layout, ShaderPreset2.DiffuseColor) : sphere.Draw() : s2.End3D() : s2.Present()
            Assert.Equal(EngineResult.OK, s2.LastError)

            ' Scene3 picks with its first-person camera: the ray starts at the eye.
            Dim s3 As New Scene3(dev, p)
            s3.Clear() : s3.Begin3D() : s3.SetShader(sphere.Layout, ShaderPreset3.DiffuseColor) : sphere.Draw() : s3.End3D() : s3.Present()
            Assert.Equal(EngineResult.OK, s3.LastError)
            s3.Yaw(30)
            Dim r3 = s3.GetCameraRay(w \ 2, h \ 2)
            Assert.True((r3.Position - s3.Position).Length() < 0.001F)
            RayHitsPixel(r3, s3.ViewProjection, w, h)

            Dim s4 As New Scene4(dev, p)
            s4.Clear() : s4.Begin3D() : s4.SetShader(sphere.Layout, ShaderPreset4.BasicPhong) : sphere.Draw() : s4.End3D() : s4.Present()
            Assert.Equal(EngineResult.OK, s4.LastError)
            ' A light set on Scene4 is uploaded: DirLight2's direction sits at bytes 112..123 of b4.
            Dim light = s4.DirLight2
            light.Direction = New Vector3(0, 0, 1)
            s4.DirLight2 = light
            Assert.Equal(New Vector3(0, 0, 1), s4.DirLight2.Direction)
            Assert.Equal({0.0F, 0, 1}, BufferFloats(Field(s4, "_BasicLights"), "_CBuffer").Skip(28).Take(3).ToArray())

            Dim s5 As New Scene5(dev, p)
            s5.SetView(ViewPreset.Top)
            s5.Clear() : s5.Begin3D() : s5.SetShader(sphere.Layout, ShaderPreset.DiffuseColor) : sphere.Draw() : s5.End3D()
            s5.Begin2D() : s5.End2D() : s5.Present()
            Assert.Equal(EngineResult.OK, s5.LastError)
            ' Begin3D uploads the camera's view-projection to b0.
            Dim vp = s5.ViewProjection
            Assert.Equal({vp.M11, vp.M12, vp.M13, vp.M14, vp.M21}, BufferFloats(Field(s5, "_PerFrame"), "_CBuffer").Take(5).ToArray())
            RayHitsPixel(s5.GetCameraRay(w \ 2, h \ 2), vp, w, h)
        End Using
    End Sub

    <Fact>
    Public Sub RenderTargetsAndWboitConstruct()
        Dim dev = NewDevice()
        Dim wboit As New WBOITTarget(dev, 320, 240)
        Assert.Equal(EngineResult.OK, wboit.LastError)
        Assert.NotNull(wboit.WeightedColorSRV) : Assert.NotNull(wboit.OpacityRTV) : Assert.NotNull(wboit.ResolveBS)
        wboit.Clear()
        ' The shaders come from the embedded .hlsl with the constant-buffer includes resolved.
        Dim shaders As New ShaderManagement(dev, SlimDX.D3DCompiler.ShaderFlags.None, ShaderManagement.ShaderModel.Model_4_1)
        Dim resolve As New WBOITResolveShaderWrapper(shaders)
        Dim plain As New WBOITPlainColorShaderWrapper(shaders)
        resolve.Apply() : resolve.Draw()
        plain.Apply(VertexLayout.PositionNormal, False)
        Assert.Equal(EngineResult.OK, shaders.LastError)
        ' The inset quad: its corners in NDC, bottom-left 100 x 100 of a 400 x 400 view.
        Dim child As New ChildViewTarget(dev, New Drawing.Point(0, 300), New Drawing.Size(100, 100), New Direct3D11.Viewport(0, 0, 400, 400))
        Assert.Equal(EngineResult.OK, child.LastError)
        Assert.Equal(100, child.Width)
        Assert.Contains(-1.0F, BufferFloats(child))
    End Sub
End Class
