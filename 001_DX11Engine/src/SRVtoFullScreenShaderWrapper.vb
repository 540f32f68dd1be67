' Draws a full-screen quad with no vertex or index data: Apply unbinds the input assembler's
' buffers and layout, sets a triangle-strip topology and binds a vertex shader, a pixel shader and
' a linear sampler, and Draw issues four vertices. Apply must run before Draw, since Draw relies
' on that state and on the stored context.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class SRVtoFullScreenShaderWrapper

    Private _D3D11Context As DeviceContext
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    '@ no vertex layout needed
    ' Vertex Shaders
    Private _VsFullScreenQuad As VertexShader
    ' Pixel Shaders
    Private _PsSRVtoScreen As PixelShader
    ' Samplers
    Private _Linear As SamplerState

#Region "Properties"

    Public ReadOnly Property LastError() As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property

#End Region

#Region "Construction"

    Sub New(ByVal management As ShaderManagement)
        If IsNothing(management) = True Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("SRVtoFullScreenShaderWrapper.New: Invalid management.")
            Return
        End If

        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Vertex shaders
        Me._VsFullScreenQuad = management.GetVertexShaderByName("VsFullScreenQuad")

        '@ no vertex layout needed

        ' Pixel shaders
        Me._PsSRVtoScreen = management.GetPixelShaderByName("PsSRVtoScreen")

        ' Samplers
        Dim sampDesc As SamplerDescription = New SamplerDescription()
        sampDesc.Filter = Filter.MinMagMipLinear
        sampDesc.AddressU = TextureAddressMode.Wrap
        sampDesc.AddressV = TextureAddressMode.Wrap
        sampDesc.AddressW = TextureAddressMode.Wrap
        sampDesc.ComparisonFunction = Comparison.Never
        sampDesc.MinimumLod = 0
        sampDesc.MaximumLod = Single.MaxValue
        _Linear = management.GetSamplerStateByName("Linear", sampDesc)
    End Sub

#End Region

#Region "Methods"

    Public Sub Apply(ByVal context As DeviceContext)
        If IsNothing(context) = True Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("SRVtoFullScreenShaderWrapper.Apply: Invalid context.")
            Return
        End If

        _D3D11Context = context
        Apply()
    End Sub
    Public Sub Apply()
        ' ## LayOuts
        _D3D11Context.InputAssembler.SetVertexBuffers(0, New VertexBufferBinding(Nothing, 0, 0)) ' no vertexbuffer
        _D3D11Context.InputAssembler.SetIndexBuffer(Nothing, SlimDX.DXGI.Format.Unknown, 0) ' no indexbuffer
        _D3D11Context.InputAssembler.InputLayout = Nothing
        ' This topology and the empty buffer slots stay set after the pass, so a later draw of
        ' other geometry must set its own topology and buffers.
        _D3D11Context.InputAssembler.PrimitiveTopology = PrimitiveTopology.TriangleStrip

        ' ## Shaders
        ' Vertex shader
        _D3D11Context.VertexShader.Set(_VsFullScreenQuad)
        ' Geometry shader
        _D3D11Context.GeometryShader.Set(Nothing)
        ' Pixel shader
        _D3D11Context.PixelShader.Set(_PsSRVtoScreen)
        ' No shader resource is bound here; the caller binds whatever the pixel shader samples
        ' before Draw.
        _D3D11Context.PixelShader.SetSampler(_Linear, 0)
    End Sub
    Public Sub Draw()
        ' Four strip vertices 0 to 3 give two triangles, 0-1-2 and 2-1-3, which together cover the
        ' quad.
        _D3D11Context.Draw(4, 0)
    End Sub

#End Region

End Class
