' Binds a layout, a vertex shader and a texturing pixel shader with an anisotropic sampler in slot
' 0, for the three vertex formats that carry texture coordinates. The constructor loads six vertex
' shaders, a _pHt set and a Vsw set, builds each layout against the _pHt shader of its format, and
' creates the sampler; the Vsw shaders reuse those layouts. Apply(layout, objToWorld) picks the
' set from the flag and the shader from the layout, and Apply(context, …) first redirects the
' stored context.
Imports SlimDX
Imports SlimDX.Direct3D11

Public Class PlainTextureShaderWrapper

    ''' <summary>
    ''' Defaults to the device's immediate context; Apply(context, …) replaces it for all later
    ''' calls.
    ''' </summary>
    Private _D3D11Context As DeviceContext
    Private _LastError As EngineResultType.EngineResult = EngineResultType.EngineResult.OK
    ' Vertex Layouts
    Private _PT As InputLayout
    Private _PNT As InputLayout
    Private _PNCT As InputLayout
    ' Vertex Shaders
    Private _VsPT_pHt As VertexShader
    Private _VsPNT_pHt As VertexShader
    Private _VsPNCT_pHt As VertexShader
    Private _VswPT_pHt As VertexShader
    Private _VswPNT_pHt As VertexShader
    Private _VswPNCT_pHt As VertexShader
    ' Pixel Shaders
    Private _PsPlainTexture As PixelShader
    ' Samplers
    Private _Anisotropic As SamplerState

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
            Console.WriteLine("PlainTextureShaderWrapper.New: Invalid management.")
            Return
        End If

        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Vertex shaders and vertex layouts
        Me._VsPT_pHt = management.GetVertexShaderByName("VsPT_pHt")
        ' Built against VsPT_pHt's input signature; Direct3D 11 requires the bound vertex shader's
        ' inputs to match, so VswPT_pHt must accept the same inputs to share this layout.
        Me._PT = management.GetInputLayoutByName("PT", "VsPT_pHt", VertexLayoutType.VertexLayout.PositionTextured)
        Me._VsPNT_pHt = management.GetVertexShaderByName("VsPNT_pHt")
        Me._PNT = management.GetInputLayoutByName("PNT", "VsPNT_pHt", VertexLayoutType.VertexLayout.PositionNormalTextured)
        Me._VsPNCT_pHt = management.GetVertexShaderByName("VsPNCT_pHt")
        Me._PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHt", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)
        Me._VswPT_pHt = management.GetVertexShaderByName("VswPT_pHt")
        Me._VswPNT_pHt = management.GetVertexShaderByName("VswPNT_pHt")
        Me._VswPNCT_pHt = management.GetVertexShaderByName("VswPNCT_pHt")

        ' Pixel shaders
        Me._PsPlainTexture = management.GetPixelShaderByName("PsPlainTexture")

        ' Samplers
        Dim sampDesc As SamplerDescription = New SamplerDescription()
        sampDesc.Filter = Filter.Anisotropic
        ' Direct3D 11 accepts values from 1 to 16; this caps the anisotropic filtering degree at
        ' 4.
        sampDesc.MaximumAnisotropy = 4
        sampDesc.AddressU = TextureAddressMode.Wrap
        sampDesc.AddressV = TextureAddressMode.Wrap
        sampDesc.AddressW = TextureAddressMode.Wrap
        sampDesc.ComparisonFunction = Comparison.Never
        sampDesc.MinimumLod = 0
        ' The mip range is open from level 0 upward, and Never is ignored because Anisotropic is
        ' not a comparison filter.
        sampDesc.MaximumLod = Single.MaxValue
        _Anisotropic = management.GetSamplerStateByName("Anisotropic", sampDesc)
    End Sub

#End Region

#Region "Methods"

    Public Sub Apply(ByVal context As DeviceContext, ByVal layout As VertexLayoutType.VertexLayout, ByVal objToWorld As Boolean)
        ' A Nothing context leaves the stored context unchanged and skips the inner Apply, so
        ' InvalidContext is not reset.
        If IsNothing(context) = True Then
            _LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("PlainTextureShaderWrapper.Apply: Invalid context.")
            Return
        End If

        _D3D11Context = context
        Apply(layout, objToWorld)
    End Sub
    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, ByVal objToWorld As Boolean)
        ' Clearing first lets LastError describe only this call.
        _LastError = EngineResultType.EngineResult.OK ' reset no error at this stage

        ' ## LayOuts and Vertex Shaders
        If objToWorld = False Then ' use for picking
            ' Only the three textured formats are accepted; e.g. PositionNormalTextured binds _PNT
            ' with _VsPNT_pHt when objToWorld is False and _PNT with _VswPNT_pHt when True.
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionTextured
                    _D3D11Context.InputAssembler.InputLayout = _PT
                    _D3D11Context.VertexShader.Set(_VsPT_pHt)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VsPNT_pHt)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VsPNCT_pHt)
                ' PositionOnly, PositionColored, PositionNormal or PositionNormalColored land
                ' here: the geometry and pixel stages are cleared, an earlier layout and vertex
                ' shader stay bound, and the sampler is not set.
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainTextureShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        Else
            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionTextured
                    _D3D11Context.InputAssembler.InputLayout = _PT
                    _D3D11Context.VertexShader.Set(_VswPT_pHt)
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNT
                    _D3D11Context.VertexShader.Set(_VswPNT_pHt)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    _D3D11Context.InputAssembler.InputLayout = _PNCT
                    _D3D11Context.VertexShader.Set(_VswPNCT_pHt)
                Case Else
                    _D3D11Context.GeometryShader.Set(Nothing)
                    _D3D11Context.PixelShader.Set(Nothing)
                    _LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("PlainTextureShaderWrapper.Apply: Unsupported layout.")
                    Return
            End Select
        End If
        ' Geometry shader
        _D3D11Context.GeometryShader.Set(Nothing)
        ' Pixel shader
        _D3D11Context.PixelShader.Set(_PsPlainTexture)
        ' No texture is bound here, so the caller supplies the shader resource the pixel shader
        ' reads.
        _D3D11Context.PixelShader.SetSampler(_Anisotropic, 0) ' linear or anisotropic (linear for square textures)
    End Sub

#End Region

End Class
