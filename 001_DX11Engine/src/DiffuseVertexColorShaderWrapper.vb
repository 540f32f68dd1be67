Imports SlimDX
Imports SlimDX.Direct3D11

''' <summary>
''' Covers lit meshes colored per vertex. Only layouts with both normals and color are accepted, and
''' no sampler is bound.
''' </summary>
Public Class DiffuseVertexColorShaderWrapper

    ' This class holds reference to vertex, geometry and pixel shaders
    ' that are used whenever an object is lit and its color is defined by vertex color value.
    ' It setups the graphic pipeline and sets the input layout.

    'I'll focus on having correct library material properties when shading,
    ' assuming the client will load and setup correct attenuation and color values for materials.
    ' This means ignoring any specular reflexion or attenuation for this standard shader.

    Private _D3D11Context As SlimDX.Direct3D11.DeviceContext
    Private _LastError As EngineResultType.EngineResult

    ' Input layouts for lit meshes that use vertex color.
    Private _PNC As SlimDX.Direct3D11.InputLayout
    Private _PNCT As SlimDX.Direct3D11.InputLayout


    ' Static vertex shaders
    Private _VsPNC_pHnWc As SlimDX.Direct3D11.VertexShader
    Private _VsPNCT_pHnWc As SlimDX.Direct3D11.VertexShader

    ' World transform vertex shaders
    Private _VswPNC_pHnWc As SlimDX.Direct3D11.VertexShader
    Private _VswPNCT_pHnWc As SlimDX.Direct3D11.VertexShader

    ' Pixel shaders
    Private _PsLambertVertexColor As SlimDX.Direct3D11.PixelShader

    ''' <summary>
    ''' When management is Nothing, nothing past this check runs, so the context and shaders stay
    ''' unset.
    ''' </summary>
    Sub New(ByVal management As ShaderManagement)

        Me._LastError = EngineResultType.EngineResult.OK

        If management Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidManagement
            Console.WriteLine("DiffuseVertexColorShaderWrapper.New: Invalid management.")
            Exit Sub
        End If

        ' Setup default context.
        Me._D3D11Context = management.D3D11Device.ImmediateContext

        ' Setup the vertex shaders.

        Me._VsPNC_pHnWc = management.GetVertexShaderByName("VsPNC_pHnWc")
        ' Each layout is validated against a static shader and then shared with its world
        ' transform counterpart, so both must take identical vertex inputs.
        Me._PNC = management.GetInputLayoutByName("PNC", "VsPNC_pHnWc", VertexLayoutType.VertexLayout.PositionNormalColored)

        Me._VsPNCT_pHnWc = management.GetVertexShaderByName("VsPNCT_pHnWc")
        Me._PNCT = management.GetInputLayoutByName("PNCT", "VsPNCT_pHnWc", VertexLayoutType.VertexLayout.PositionNormalColoredTextured)

        Me._VswPNC_pHnWc = management.GetVertexShaderByName("VswPNC_pHnWc")
        Me._VswPNCT_pHnWc = management.GetVertexShaderByName("VswPNCT_pHnWc")

        ' Setup the pixel shaders.
        Me._PsLambertVertexColor = management.GetPixelShaderByName("PsLambertVertexColor")

    End Sub

    Public ReadOnly Property LastError() As EngineResultType.EngineResult
        Get
            Return Me._LastError
        End Get
    End Property

    ''' <summary>
    ''' A Nothing context only sets InvalidContext. Any other context becomes the stored one for
    ''' later calls as well.
    ''' </summary>
    Public Sub Apply(ByVal context As SlimDX.Direct3D11.DeviceContext, layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Change the device context if necessary and apply shaders.

        If context Is Nothing Then
            Me._LastError = EngineResultType.EngineResult.InvalidContext
            Console.WriteLine("DiffuseVertexColorShaderWrapper.Apply: Invalid context.")
            Exit Sub
        End If

        Me._D3D11Context = context

        Apply(layout, objToWorld)

    End Sub

    ''' <summary>
    ''' Depends on a stored context. LastError is reset here so it reports this call alone.
    ''' </summary>
    Public Sub Apply(ByVal layout As VertexLayoutType.VertexLayout, objToWorld As Boolean)

        ' Sets the shaders according to the given layout.

        Me._LastError = EngineResultType.EngineResult.OK

        ' The flag switches only the vertex shader between the static and world transform set.
        If objToWorld = False Then

            ' Local to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNC
                    Me._D3D11Context.VertexShader.Set(Me._VsPNC_pHnWc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VsPNCT_pHnWc)
                ' The stale input layout and vertex shader are left in place, while the geometry
                ' and pixel stages are emptied.
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("DiffuseVertexColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        Else

            ' Object to world transform.

            Select Case layout
                Case VertexLayoutType.VertexLayout.PositionNormalColored
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNC
                    Me._D3D11Context.VertexShader.Set(Me._VswPNC_pHnWc)
                Case VertexLayoutType.VertexLayout.PositionNormalColoredTextured
                    Me._D3D11Context.InputAssembler.InputLayout = Me._PNCT
                    Me._D3D11Context.VertexShader.Set(Me._VswPNCT_pHnWc)
                Case Else
                    Me._D3D11Context.GeometryShader.Set(Nothing)
                    Me._D3D11Context.PixelShader.Set(Nothing)
                    Me._LastError = EngineResultType.EngineResult.UnsupportedLayout
                    Console.WriteLine("DiffuseVertexColorShaderWrapper.Apply: Unsupported layout.")
                    Exit Sub
            End Select

        End If

        ' Set geometry shader and pixel shader.
        Me._D3D11Context.GeometryShader.Set(Nothing)
        Me._D3D11Context.PixelShader.Set(Me._PsLambertVertexColor)

    End Sub


End Class
