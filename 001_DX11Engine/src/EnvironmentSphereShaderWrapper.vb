Imports SlimDX.Direct3D11

''' <summary>
''' Shader for the environment sphere.
''' </summary>
Public Class EnvironmentSphereShaderWrapper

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
    Private _P As InputLayout

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VsP_pHpW As VertexShader

    ''' <summary>
    ''' Vertex shader for shader.
    ''' </summary>
    Private _VswP_pHpW As VertexShader

    ''' <summary>
    ''' Pixel shader for shader.
    ''' </summary>
    Private _PsCubeMap As PixelShader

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
        If (management Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("EnvironmentSphereShaderWrapper.New: Invalid management.")
            Return
        End If

        'grab context from device
        _D3D11Context = management.D3D11Device.ImmediateContext

        'grab shader and input layout from management
        _VsP_pHpW = management.GetVertexShaderByName("VsP_pHpW_Z1")
        _P = management.GetInputLayoutByName("P", "VsP_pHpW_Z1", VertexLayoutType.VertexLayout.PositionOnly)
        _VswP_pHpW = management.GetVertexShaderByName("VswP_pHpW_Z1")
        _PsCubeMap = management.GetPixelShaderByName("PsCubeMap2")

        ' grab sampler state from management
        Dim sd = New SamplerDescription()
        ' Trilinear filtering with wrapping on all three axes; an LOD range from 0 to
        ' Single.MaxValue leaves every mip level usable. ComparisonFunction only matters for
        ' comparison filters, which this is not.
        sd.Filter = SlimDX.Direct3D11.Filter.MinMagMipLinear
        sd.AddressU = TextureAddressMode.Wrap
        sd.AddressV = TextureAddressMode.Wrap
        sd.AddressW = TextureAddressMode.Wrap
        sd.ComparisonFunction = SlimDX.Direct3D11.Comparison.Never
        sd.MinimumLod = 0.0F
        sd.MaximumLod = Single.MaxValue
        ' SRVtoScreenQuadShaderWrapper requests the same name with identical settings; keep both
        ' descriptions equal so the name never stands for two different states.
        _Linear = management.GetSamplerStateByName("Linear", sd)
    End Sub

    ''' <summary>
    ''' Applies shader used to draw the environment sphere.
    ''' </summary>
    ''' <param name="context">Device context.</param>
    ''' <param name="layout">Layout of the object's vertices.</param>
    ''' <param name="objToWorld">Use objToWorld matrix as shader input.</param>
    Public Sub Apply(context As DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        If (context Is Nothing) Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("EnvironmentSphereShaderWrapper.Apply: Invalid context.")
            Return
        End If

        _D3D11Context = context
        Apply(layout, objToWorld)
    End Sub

    ''' <summary>
    ''' Apply shader used to draw the environment sphere.
    ''' </summary>
    ''' <param name="layout">Layout of the object's vertices.</param>
    ''' <param name="objToWorld">Use objToWorld matrix as shader input.</param>
    Public Sub Apply(layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)
        ' Reset first so LastError reports only this call.
        _LastError = EngineResultType.EngineResult.OK

        ' Only PositionOnly vertices are supported, in both matrix modes.
        If (Not objToWorld) Then
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionOnly
                    _D3D11Context.InputAssembler.InputLayout = _P
                    _D3D11Context.VertexShader.Set(_VsP_pHpW)
                    _D3D11Context.PixelShader.Set(_PsCubeMap)
                    _D3D11Context.PixelShader.SetSampler(_Linear, 0)
                    ' Cleared because pipeline state persists and a line wrapper may have left its
                    ' geometry shader bound.
                    _D3D11Context.GeometryShader.Set(Nothing)
                Case Else
                    ' Unsupported layout: the P layout and vertex shader are still bound, but the
                    ' pixel shader is cleared and no sampler is set.
                    _D3D11Context.InputAssembler.InputLayout = _P
                    _D3D11Context.VertexShader.Set(_VsP_pHpW)
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("EnvironmentSphereShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        Else
            ' Same as above, except for the Vsw vertex shader, which takes the objToWorld matrix.
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionOnly
                    _D3D11Context.InputAssembler.InputLayout = _P
                    _D3D11Context.VertexShader.Set(_VswP_pHpW)
                    _D3D11Context.PixelShader.Set(_PsCubeMap)
                    _D3D11Context.PixelShader.SetSampler(_Linear, 0)
                    _D3D11Context.GeometryShader.Set(Nothing)
                Case Else
                    _D3D11Context.InputAssembler.InputLayout = _P
                    _D3D11Context.VertexShader.Set(_VswP_pHpW)
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("EnvironmentSphereShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        End If
    End Sub

#End Region
End Class
