Imports System.Windows.Forms
Imports DX11Engine
Imports SlimDX.Direct3D11

''' <summary>The README's example of the library, as written there.</summary>
Public Class ReadmeExampleTests
    ' --- README example: begin ---
    Class StlModel
        Inherits STLReader
        Public Sub Load(file As String)
            ReadSTLFile(file, True)        ' compact: equal vertices are merged
        End Sub
    End Class

    Shared Function DrawOneFrame(stlFile As String, panel As Control) As Scene5
        Dim model As New StlModel()
        model.Load(stlFile)
        Console.WriteLine("{0} vertices, {1} x {2} x {3}", model.Vertices,
                          model.Metrics.DimX, model.Metrics.DimY, model.Metrics.DimZ)

        Dim device As New DX11Device({FeatureLevel.Level_11_0}, DeviceCreationFlags.None, True)
        Dim scene As New Scene5(device, panel)
        Dim sphere As New SpherePrimitive(device, model.Metrics.DimX / 2, 16, True)
        scene.Clear()
        scene.Begin3D()
        scene.SetMaterial(Drawing.Color.SteelBlue)
        scene.SetShader(sphere.Layout, ShaderPreset.DiffuseColor)
        sphere.Apply()
        sphere.Draw()
        scene.End3D()
        scene.Present()
        Return scene
    End Function
    ' --- README example: end ---

    <Fact>
    Public Sub ExampleLoadsAModelAndDrawsAFrame()
        Dim stl = Path.Combine(NewTempDir(), "tri.stl")
        File.WriteAllText(stl, "solid t" & vbLf &
            " facet normal 0 0 1" & vbLf & "  outer loop" & vbLf &
            "   vertex 0 0 0" & vbLf & "   vertex 4 0 0" & vbLf & "   vertex 0 2 0" & vbLf &
            "  endloop" & vbLf & " endfacet" & vbLf & "endsolid t" & vbLf)
        Using f As New Form With {.ClientSize = New Drawing.Size(320, 240)}
            Dim p As New Panel With {.Dock = DockStyle.Fill}
            f.Controls.Add(p)
            f.Show()
            Dim scene = DrawOneFrame(stl, p)
            Assert.Equal(EngineResult.OK, scene.LastError)
            Dim ray = scene.GetCameraRay(p.ClientSize.Width \ 2, p.ClientSize.Height \ 2)
            Assert.Equal(1.0F, ray.Direction.Length(), 3)
        End Using
    End Sub
End Class
