Imports SlimDX.D3DCompiler
Imports SlimDX.D3DCompiler.ShaderFlags
Imports SlimDX.Direct3D11
Imports SlimDX.DXGI


''' <summary>
''' Full-screen resolve pass for weighted blended order-independent transparency.
''' </summary>
''' <remarks> </remarks>
Public Class WBOITResolveShaderWrapper

    ''' <summary>
    ''' Starts as the immediate context. Apply(context) replaces it for later Apply and Draw calls.
    ''' </summary>
    Private _D3D11Context As DeviceContext
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    'Vertex Shader
    Private _VsFullScreenQuad As VertexShader
    Private _PsWBOITResolve As PixelShader

    Public Sub New(ByVal management As ShaderManagement)

        If management Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("WBOITResolveShaderWrapper.New: Invalid management.")
        Else
            'Get device context
            _D3D11Context = management.D3D11Device.ImmediateContext

            'VertexShader
            _VsFullScreenQuad = management.GetVertexShaderByName("VsFullScreenQuad")
            _PsWBOITResolve = management.GetPixelShaderByName("PsWBOITResolveC")

        End If

    End Sub

    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property


    ''' <summary>
    ''' Apply the shader on the current context.
    ''' </summary>
    ''' <param name="context">The Context where the shader will be applied.</param>
    ''' <remarks>Use this method only if the context has changed since the last call of Apply, if not, use the method without parameter.</remarks>
    Public Sub Apply(ByVal context As DeviceContext)

        ' LastError keeps the failure, and the pipeline is not touched.
        If context Is Nothing Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("WBOITResolveShaderWrapper.Apply: Invalid context.")
        Else
            _D3D11Context = context
            Apply()
        End If

    End Sub

    ''' <summary>
    ''' Apply the shader on the current context.
    ''' </summary>
    ''' <remarks> </remarks>
    Public Sub Apply()
        'No vertex and index to bind
        _D3D11Context.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(Nothing, 0, 0))
        ' With no buffers and no input layout, the vertex shader gets no vertex data. It has to
        ' build the quad from the vertex index alone.
        _D3D11Context.InputAssembler.SetIndexBuffer(Nothing, SlimDX.DXGI.Format.Unknown, 0)
        _D3D11Context.InputAssembler.InputLayout = Nothing
        ' Draw relies on this topology: four strip vertices form the two triangles of one quad.
        _D3D11Context.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleStrip

        'Simple Vertex Shader
        _D3D11Context.VertexShader.Set(_VsFullScreenQuad)
        _D3D11Context.GeometryShader.Set(Nothing)
        _D3D11Context.PixelShader.Set(_PsWBOITResolve)

    End Sub
    ''' <summary>
    ''' Draw call without binding.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Draw()
        ' Nothing is bound here, so Apply must have run on this context first.
        _D3D11Context.Draw(4, 0)
    End Sub

End Class
