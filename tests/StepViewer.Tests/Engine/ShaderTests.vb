Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports DX11Engine
Imports SlimDX.D3DCompiler

''' <summary>
''' The engine's HLSL, checked with Debian's glslangValidator (the SlimDX stand-in compiles nothing).
''' Includes are resolved by the engine's ShaderInclude through ShaderBytecode.Compile, as
''' ShaderManagement does.
''' </summary>
Public Class ShaderTests
    Private Shared ReadOnly Engine As Reflection.Assembly = GetType(ShaderManagement).Assembly

    ''' <summary>Resolves the includes of source, writes it to file and runs glslangValidator on it.</summary>
    Private Shared Function Validate(source As String, file As String, stage As String, entry As String, Optional extra As String = "") As Tuple(Of Integer, String)
        Dim code = ShaderBytecode.Compile(source, entry, "", ShaderFlags.None, EffectFlags.None, Nothing, New ShaderInclude(Engine))
        IO.File.WriteAllText(file, code.Source)
        Dim psi As New ProcessStartInfo("glslangValidator", $"-D -S {stage} -e {entry} -V {extra} -o ""{file}.spv"" ""{file}""") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p = Process.Start(psi)
            Dim out = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return Tuple.Create(p.ExitCode, out)
        End Using
    End Function

    ''' <summary>
    ''' Every shader the engine's code asks ShaderManagement for is embedded and compiles with its
    ''' entry point for its stage.
    ''' </summary>
    <Fact>
    Public Sub EveryShaderTheEngineLoadsCompiles()
        Dim stages As New Dictionary(Of String, String()) From {
            {"Vertex", {"vert", "VShader"}}, {"Pixel", {"frag", "PShader"}}, {"Geometry", {"geom", "GShader"}}}
        Dim names As New Dictionary(Of String, String)
        For Each vb In Directory.GetFiles(Path.Combine(RootDir, "001_DX11Engine", "src"), "*.vb")
            For Each m As Match In Regex.Matches(File.ReadAllText(vb), "Get(Vertex|Pixel|Geometry)ShaderByName\(""(\w+)""\)")
                names(m.Groups(2).Value) = m.Groups(1).Value
            Next
        Next
        Assert.Equal({55, 30, 2}, {"Vertex", "Pixel", "Geometry"}.Select(Function(s) names.Where(Function(kv) kv.Value = s).Count()).ToArray())

        Dim dir = NewTempDir()
        Dim failures As New List(Of String)
        For Each kv In names
            Dim s = stages(kv.Value)
            Try
                Dim r = Validate(New ShaderInclude(Engine).GetShaderFromResource(kv.Key), Path.Combine(dir, kv.Key & ".hlsl"), s(0), s(1))
                ' A missing entry point is only a warning to glslang.
                If r.Item1 <> 0 OrElse r.Item2.Contains("WARNING") Then failures.Add(kv.Key & ": " & r.Item2)
            Catch ex As Exception
                failures.Add(kv.Key & ": " & ex.Message)
            End Try
        Next
        Assert.Empty(failures)
    End Sub

    ''' <summary>
    ''' The cbuffers ShaderInclude gives for FRAME, OBJECT, MATERIAL, LIGHTS and VIEWPORT have the
    ''' size, slot and field offsets of their buffer classes' structures.
    ''' </summary>
    <Fact>
    Public Sub ConstantBufferIncludesMatchTheirBufferClasses()
        ' One member of each buffer is read, so that glslang reports the buffer.
        Dim probe = "#include ""FRAME""" & vbLf & "#include ""OBJECT""" & vbLf & "#include ""MATERIAL""" & vbLf &
            "#include ""LIGHTS""" & vbLf & "#include ""VIEWPORT""" & vbLf &
            "float4 PShader() : SV_Target { return ViewProj[0] + World[0] + MatAmbient + DirLight1.Ambient + ViewportSize.xyxy; }" & vbLf
        Dim r = Validate(probe, Path.Combine(NewTempDir(), "probe.hlsl"), "frag", "PShader", "-q --reflect-all-block-variables")
        Assert.True(r.Item1 = 0, r.Item2)
        For Each b In {Tuple.Create("PerFrame", GetType(PerFrameBuffer), 0), Tuple.Create("PerObject", GetType(PerObjectBuffer), 1),
                       Tuple.Create("PerMaterial", GetType(PerMaterialBuffer), 2), Tuple.Create("BasicLights", GetType(BasicLightsBuffer), 4),
                       Tuple.Create("ViewportData", GetType(ViewportDataBuffer), 5)}
            Dim struct = b.Item2.GetNestedType("CBufferStructure", Reflection.BindingFlags.NonPublic)
            Assert.Matches($"(?m)^{b.Item1}: .* size {Marshal.SizeOf(struct)}, index \d+, binding {b.Item3},", r.Item2)
            For Each f In struct.GetFields()
                Dim m = Regex.Match(r.Item2, $"(?m)^{f.Name}: offset (\d+),")
                ' Reflecting all members, glslang rounds the float2 MatPad0 (packoffset c4.y, byte 68) to 72.
                If m.Success AndAlso f.Name <> "MatPad0" Then Assert.True(Marshal.OffsetOf(struct, f.Name).ToInt32() = CInt(m.Groups(1).Value), b.Item1 & "." & f.Name)
            Next
        Next
    End Sub
End Class
