Imports SlimDX.Direct3D11

''' <summary>
''' Binds the shaders that draw an SRV onto a screen quad from position-textured vertices, with a
''' linear sampler in pixel-stage slot 0.
''' </summary>
Public Class SRVtoScreenQuadShaderWrapper

#Region "Variables"
    ''' <summary>
    ''' Device context.
    ''' </summary>
    Private _D3D11Context As DeviceContext

    ''' <summary>
    ''' Last error.
    ''' </summary>
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK

    ''' <summary>
    ''' Input layout for shader.
    ''' </summary>
    Private _PT As InputLayout

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsPT_NDC As VertexShader

    ''' <summary>
    ''' Pixel shader for shader.
    ''' </summary>
    Private _PsSRVtoScreen As PixelShader

    ''' <summary>
    ''' Sampler state for the pixel shader.
    ''' </summary>
    Private _Linear As SamplerState
#End Region

#Region "Properties"
    ''' <summary>
    ''' Last error.
    ''' </summary>
    Public ReadOnly Property LastError As EngineResultType.EngineResult
        Get
            Return _LastError
        End Get
    End Property
#End Region

#Region "Functions"

    ''' <summary>
    ''' New instance.
    ''' </summary>
    ''' <param name="management">Shader- and inputlayout management.</param>
    Public Sub New(management As ShaderManagement)
        ' Without management the context, layout, shaders and sampler stay Nothing; only LastError
        ' reports it.
        If (management Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("SRVtoScreenQuadShaderWrapper.New: Invalid management.")
            Return
        End If

        'grab context from device
        _D3D11Context = management.D3D11Device.ImmediateContext

        'grab shader and input layout from management
        _VsPT_NDC = management.GetVertexShaderByName("VsPT_NDC")
        _PT = management.GetInputLayoutByName("PT", "VsPT_NDC", VertexLayoutType.VertexLayout.PositionTextured)
        _PsSRVtoScreen = management.GetPixelShaderByName("PsSRVtoScreen")

        ' grab sampler state from management
        Dim sd = New SamplerDescription()
        ' Must stay identical to the description in EnvironmentSphereShaderWrapper, which requests
        ' the same name Linear.
        sd.Filter = SlimDX.Direct3D11.Filter.MinMagMipLinear
        sd.AddressU = TextureAddressMode.Wrap
        sd.AddressV = TextureAddressMode.Wrap
        sd.AddressW = TextureAddressMode.Wrap
        sd.ComparisonFunction = SlimDX.Direct3D11.Comparison.Never
        sd.MinimumLod = 0.0F
        sd.MaximumLod = Single.MaxValue
        _Linear = management.GetSamplerStateByName("Linear", sd)
    End Sub

    ''' <summary>
    ''' Applies shader used to draw SRV to screen.
    ''' </summary>
    ''' <param name="context">Device context.</param>
    Public Sub Apply(context As DeviceContext)
        If (context Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("SRVtoScreenQuadShaderWrapper.Apply: Invalid context.")
            Return
        End If

        ' The given context replaces the stored one for later calls without a context.
        _D3D11Context = context
        Apply()
    End Sub

    ''' <summary>
    ''' Apply shader used to draw SRV to screen.
    ''' </summary>
    Public Sub Apply()
        ' LastError is not reset here, so an earlier error stays visible after a successful call.
        _D3D11Context.InputAssembler.InputLayout = _PT
        _D3D11Context.VertexShader.Set(_VsPT_NDC)
        ' Cleared so a geometry shader left bound by a line wrapper does not run on the quad.
        _D3D11Context.GeometryShader.Set(Nothing)
        _D3D11Context.PixelShader.Set(_PsSRVtoScreen)
        _D3D11Context.PixelShader.SetSampler(_Linear, 0)
    End Sub

#End Region
End Class
