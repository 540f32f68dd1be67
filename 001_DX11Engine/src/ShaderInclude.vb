Imports SlimDX.D3DCompiler

''' <summary>
''' Resolves #include directives during shader compilation. Five fixed names map to byte resources,
''' and any other name is looked up as an embedded .hlsl resource of the assembly given to the
''' constructor.
''' </summary>
Public Class ShaderInclude
    Implements SlimDX.D3DCompiler.Include

    ' When compiling shaders which contains '#include' global variables (constants)
    ' defined in the engine, this class should be used to link engine constants
    ' and the hlsl code. Place your own includes in this class.


    Private _Assembly As System.Reflection.Assembly

    Sub New(ByVal assembly As System.Reflection.Assembly)
        Me._Assembly = assembly
    End Sub

    Public Function GetShaderFromResource(ByVal resourceName As String) As String

        ' Returns the code of an hlsl file that has been embedded in the library.
        ' This functions sets the resource path.

        Dim path As String
        ' For example, assembly name MyShaders and resourceName Lighting give
        ' MyShaders.Lighting.hlsl.
        path = String.Concat(Me._Assembly.GetName().Name, ".", resourceName, ".hlsl")
        Dim data As String

        ' GetManifestResourceStream returns Nothing when no resource has that name, and
        ' StreamReader then throws ArgumentNullException.
        Using stream As System.IO.StreamReader = New System.IO.StreamReader(Me._Assembly.GetManifestResourceStream(path))
            data = stream.ReadToEnd()
        End Using

        Return data
    End Function

    ''' <summary>
    ''' The include type and parent stream are ignored, so quoted and angle-bracket includes resolve
    ''' alike.
    ''' </summary>
    Public Overloads Sub Open(type As IncludeType, ressourceName As String, parentStream As System.IO.Stream, ByRef stream As System.IO.Stream) Implements Include.Open

        If ressourceName = "FRAME" Then
            stream = GetPerFrame()
        ElseIf ressourceName = "OBJECT" Then
            stream = GetPerObject()
        ElseIf ressourceName = "MATERIAL" Then
            stream = GetPerMaterial()
        ElseIf ressourceName = "LIGHTS" Then
            stream = GetBasicLights()
        ElseIf ressourceName = "VIEWPORT" Then
            stream = GetViewport()
        Else
            ' If the resource is not declared in this library, look for a custom shader.
            stream = GetHLSLIncludeResource(Me._Assembly, ressourceName)
        End If

    End Sub

    ''' <summary>
    ''' Called for each stream Open returned, including the memory streams wrapping the fixed
    ''' resources.
    ''' </summary>
    Public Overloads Sub Close(stream As System.IO.Stream) Implements Include.Close
        stream.Close()
    End Sub

    Private Function GetPerFrame() As System.IO.Stream

        ' Per frame constant buffer.

        Return New System.IO.MemoryStream(My.Resources.CB_PER_FRAME)
    End Function

    Private Function GetPerObject() As System.IO.Stream

        ' Per object constant buffer.

        Return New System.IO.MemoryStream(My.Resources.CB_PER_OBJECT)
    End Function

    Private Function GetPerMaterial() As System.IO.Stream

        ' Material constant buffer.

        Return New System.IO.MemoryStream(My.Resources.CB_PER_MATERIAL)
    End Function

    Private Function GetBasicLights() As System.IO.Stream

        ' Lights constant buffer.

        Return New System.IO.MemoryStream(My.Resources.CB_BASIC_LIGHTS)
    End Function

    Private Function GetViewport() As System.IO.Stream

        ' Viewport constant buffer.

        Return New System.IO.MemoryStream(My.Resources.CB_VIEWPORT)
    End Function


    Private Function GetHLSLIncludeResource(ByVal assembly As System.Reflection.Assembly, ByVal resourceName As String) As System.IO.Stream

        ' Get a resource from an assembly given its embedded resource name.

        Dim path As String
        path = String.Concat(assembly.GetName().Name, ".", resourceName, ".hlsl")
        Dim stream As System.IO.Stream
        ' Nothing when the assembly has no such resource, and that value is handed back to the
        ' compiler as the include stream.
        stream = assembly.GetManifestResourceStream(path)

        Return stream
    End Function

End Class
