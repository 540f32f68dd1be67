' Binds a fixed pipeline setup for position-textured geometry: one input layout, one vertex
' shader, one pixel shader and a linear wrapping sampler in slot 0. The constructor fetches every
' object from the ShaderManagement once, and each Apply call only rebinds them on a device
' context. Apply(context) swaps the stored context and then runs the parameterless Apply, which
' later calls keep using.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class BackdropShaderWrapper

    ''' <summary>
    ''' Starts as the device's immediate context and is replaced by any context passed to
    ''' Apply(context).
    ''' </summary>
    Private _D3D11Context As DeviceContext
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    ' Vertex Layouts
    Private _PT As InputLayout
    ' Vertex Shaders
    Private _VsPT_NDC As VertexShader
    ' Pixel Shaders
    Private _PsBackdrop As PixelShader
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
            Console.WriteLine("BackdropShaderWrapper.New: Invalid management.")
            Return
        End If

        ' If management is Nothing the constructor returns before this, leaving every field
        ' Nothing, so LastError must be checked before Apply is used.
        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Vertex shaders
        Me._VsPT_NDC = management.GetVertexShaderByName("VsPT_NDC")

        ' Vertex layouts
        Me._PT = management.GetInputLayoutByName("PT", "VsPT_NDC", VertexLayoutType.VertexLayout.PositionTextured)

        ' Pixel shaders
        Me._PsBackdrop = management.GetPixelShaderByName("PsBackdrop")

        ' Samplers
        Dim sampDesc As SamplerDescription = New SamplerDescription()
        sampDesc.Filter = Filter.MinMagMipLinear
        sampDesc.AddressU = TextureAddressMode.Wrap
        sampDesc.AddressV = TextureAddressMode.Wrap
        sampDesc.AddressW = TextureAddressMode.Wrap
        sampDesc.ComparisonFunction = Comparison.Never
        sampDesc.MinimumLod = 0
        ' MinimumLod 0 with MaximumLod Single.MaxValue lets the sampler use every mip level; Never
        ' is ignored because the filter is not a comparison filter.
        sampDesc.MaximumLod = Single.MaxValue
        _Linear = management.GetSamplerStateByName("Linear", sampDesc)
    End Sub

#End Region

#Region "Methods"

    Public Sub Apply(ByVal context As DeviceContext)
        If IsNothing(context) = True Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("BackdropShaderWrapper.Apply: Invalid context.")
            Return
        End If

        _D3D11Context = context
        Apply()
    End Sub
    Public Sub Apply()
        ' ## LayOuts
        _D3D11Context.InputAssembler.InputLayout = _PT
        ' ## Shaders
        ' Vertex shader
        _D3D11Context.VertexShader.Set(_VsPT_NDC)
        ' Geometry shader
        _D3D11Context.GeometryShader.Set(Nothing)
        ' Pixel shader
        _D3D11Context.PixelShader.Set(_PsBackdrop)
        _D3D11Context.PixelShader.SetSampler(_Linear, 0) ' linear
    End Sub

#End Region

End Class
