Imports SlimDX
Imports SlimDX.Direct3D11

''' <summary>
''' Covers lit, textured meshes, and only the two layouts carrying both normals and texture
''' coordinates are accepted. Besides the shaders it binds an anisotropic sampler to pixel shader
''' slot 0.
''' </summary>
Public Class DiffuseTextureShaderWrapper

    ' This class holds reference to vertex, geometry and pixel shaders
    ' that are used whenever an object is lit and textured.
    ' It setups the graphic pipeline and sets the input layout.

    'I'll focus on having correct library material properties when shading,
    ' assuming the client will load and setup correct attenuation and color values for materials.
    ' This means ignoring any specular reflexion or attenuation for this standard shader.

    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    Private _LastError As EngineResultType.EngineResult


    ' Input layouts for lit meshes that use texture.
    Private _PNT As SlimDX.Direct3D11.InputLayout
    Private _PNCT As SlimDX.Direct3D11.InputLayout

    ' Static vertex shaders
    Private _VsPNT_pHnWt As SlimDX.Direct3D11.VertexShader
    Private _VsPNCT_pHnWt As SlimDX.Direct3D11.VertexShader

    ' World transform vertex shaders
    Private _VswPNT_pHnWt As SlimDX.Direct3D11.VertexShader
    Private _VswPNCT_pHnWt As SlimDX.Direct3D11.VertexShader

    ' Pixel shaders
    Private _PsLambertTexture As SlimDX.Direct3D11.PixelShader

    ' Static object that defines the properties of our sampler.
    Private _Anisotropic As SlimDX.Direct3D11.SamplerState

    ''' <summary>
    ''' With management Nothing the constructor stops before the context, shaders and sampler are
    ''' set.
    ''' </summary>
    Sub New(ByVal management As ShaderManagement)

        Me._LastError = EngineResultType.EngineResult.OK

        If management Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("DiffuseTextureShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        ' Setup default context.
        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Setup the vertex shaders.

        Me._VsPNT_pHnWt = management.GetVertexShaderByName("VsPNT_pHnWt")
        ' Built against the static shader and reused with its world transform counterpart, so both
        ' must declare the same vertex inputs.
        Me._PNT = management.GetInputLayoutByName("PNT", "VsPNT_pHnWt", VertexLayoutType.VertexLayout.PositionNormalTextured)

        Me._VsPNCT_pHnWt = management.GetVertexShaderByName("VsPNCT_pHnWt")
        Me._PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHnWt", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        Me._VswPNT_pHnWt = management.GetVertexShaderByName("VswPNT_pHnWt")
        Me._VswPNCT_pHnWt = management.GetVertexShaderByName("VswPNCT_pHnWt")

        ' Setup the pixel shaders.
        Me._PsLambertTexture = management.GetPixelShaderByName("PsLambertTexture")

        ' Setup sampler.

        Dim descSampler As SlimDX.Direct3D11.SamplerDescription
        descSampler = New SlimDX.Direct3D11.SamplerDescription

        'I think 4 is pretty good and can be reasonably used/given to user.
        'Low quality is 2 while high quality is 16
        descSampler.Filter = SlimDX.Direct3D11.Filter.Anisotropic
        ' Direct3D 11 accepts 1 to 16 here. The value is read only because Filter is Anisotropic.
        descSampler.MaximumAnisotropy = 4

        ' Wrap repeats coordinates outside 0 to 1. For example u = 1.25 samples at 0.25 and u =
        ' -0.25 at 0.75.
        descSampler.AddressU = SlimDX.Direct3D11.TextureAddressMode.Wrap
        descSampler.AddressV = SlimDX.Direct3D11.TextureAddressMode.Wrap
        descSampler.AddressW = SlimDX.Direct3D11.TextureAddressMode.Wrap
        ' Only comparison filters read this field; the anisotropic filter ignores it.
        descSampler.ComparisonFunction = SlimDX.Direct3D11.Comparison.Never
        ' Together with MaximumLod this leaves every mip level of a texture available to the
        ' sampler.
        descSampler.MinimumLod = 0
        descSampler.MaximumLod = Single.MaxValue

        ' The sampler is requested by name together with the description built above.
        Me._Anisotropic = management.GetSamplerStateByName("Anisotropic", descSampler)

    End Sub

    Public ReadOnly Property LastError() As EngineResultType.EngineResult
        Get
            Return Me._LastError
        End Get
    End Property

    ''' <summary>
    ''' The given context is kept for later calls of the two-argument overload. A Nothing context
    ''' sets InvalidContext and changes nothing else.
    ''' </summary>
    Public Sub Apply(ByVal context As SlimDX.Direct3D11.DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Change the device context if necessary and apply shaders.

        If context Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("DiffuseTextureShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        Me._D3D11Context = context

        Apply(layout, objToWorld)

    End Sub

    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Sets the shaders according to the given layout.

        Me._LastError = EngineResultType.EngineResult.OK

        If objToWorld = False Then

            ' Local to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNT
                    Me._D3D11Context.VertexShader.Set(Me._VsPNT_pHnWt)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VsPNCT_pHnWt)
                ' The previous input layout, vertex shader and sampler stay bound; only the
                ' geometry and pixel shaders are cleared.
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("DiffuseTextureShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        Else

            ' Object to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormalTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNT
                    Me._D3D11Context.VertexShader.Set(Me._VswPNT_pHnWt)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VswPNCT_pHnWt)
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("DiffuseTextureShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        End If

        ' Set geometry shader and pixel shader.
        Me._D3D11Context.GeometryShader.Set(Nothing)
        Me._D3D11Context.PixelShader.Set(Me._PsLambertTexture)
        ' Slot 0 must match the sampler register PsLambertTexture reads from. The sampler is
        ' rebound on every call because another wrapper may have changed that slot.
        Me._D3D11Context.PixelShader.SetSampler(Me._Anisotropic, 0)

    End Sub


End Class
